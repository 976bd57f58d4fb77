Imports System.Text.RegularExpressions

''' <summary>The input form builder of the production side (the field table of an organization, its
''' registration, and making the organization's card input form from it).</summary>
Public Class MakeInputFormTests

    ''' <summary>
    ''' Tests the production side's card input-form builder for organization mst, print side 1.
    ''' RegisterFields turns the edit page's form into the register post, with chosen per-row
    ''' overrides. The test then checks the redirect, the re-read edit page and the file the form
    ''' maker writes. The fields and the Edit_Form_* files are shared committed data. The test
    ''' snapshots them first, and its Finally block reposts the unedited page and writes the bytes
    ''' back.
    ''' </summary>
    Private Function SignedInProductionSide() As WebClient
        Dim browser As New WebClient()
        browser.SignIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        Return browser
    End Function

    ''' <summary>The fields the edit page's register button posts: every row's inputs in order, the shown
    ''' label boxes copied into their hidden fields and each row checkbox as 1 or 0.</summary>
    Private Shared Function RegisterFields(page As String, changes As Dictionary(Of String, String)) As String()
        ' The form runs from its action attribute to its closing tag, so inputs of other forms are
        ' not posted. If either marker is missing, IndexOf gives -1 and Substring throws.
        Dim form As String = page.Substring(page.IndexOf("action=""MakeInputForm_Register.aspx"""))
        form = form.Substring(0, form.IndexOf("</form>"))
        Dim fields As New List(Of String)
        Dim row As Integer = -1
        ' Matches whole select elements, options and line breaks included, and single input tags
        ' in either case, in document order, which is the order the pairs are posted.
        For Each tag As Match In Regex.Matches(form, "<(?:SELECT|select)\b.*?</(?:SELECT|select)>|<(?:input|INPUT)\b[^>]*>", RegexOptions.Singleline)
            Dim name = Regex.Match(tag.Value, "(?i)name=""([^""]*)""").Groups(1).Value
            ' The select-all boxes and the shown _text label boxes are skipped, so a label reaches
            ' the register page only through its hidden field.
            If name = "" OrElse name.StartsWith("chkAll_") OrElse name.EndsWith("_text") Then Continue For
            Dim value As String
            If tag.Value.StartsWith("<S", StringComparison.OrdinalIgnoreCase) Then
                value = Regex.Match(tag.Value, "<option value=""([^""]*)""[^>]*selected").Groups(1).Value
            ElseIf tag.Value.Contains("type=""checkbox""") Then
                ' An unchecked box is still posted, as 0. A checked one posts its value attribute.
                ' The type test here is case-sensitive.
                value = If(tag.Value.Contains("checked"), Regex.Match(tag.Value, "value=""([^""]*)""").Groups(1).Value, "0")
            Else
                value = Regex.Match(tag.Value, "(?i)value=""([^""]*)""").Groups(1).Value
            End If
            ' Each isHidden input starts a row, so the first row is 0 and the second row's label
            ' key is "1:sViewName". Fields before any isHidden get row -1.
            If name = "isHidden" Then row += 1
            Dim key As String = row & ":" & name
            If changes.ContainsKey(key) Then value = changes(key)
            fields.Add(name)
            ' Names and values alternate in the array. Values are HTML-decoded so the post carries
            ' the text rather than its entities.
            fields.Add(Net.WebUtility.HtmlDecode(value))
        Next
        Return fields.ToArray()
    End Function

    <Fact>
    Public Sub ProductionSideRenamesAFieldAndMakesTheOrganizationsForm()
        Dim browser = SignedInProductionSide()
        Assert.Contains("MakeInputForm_Edit.aspx", WebClient.Text(browser.GetPage("SelectOrga.aspx?md=7")))
        Dim edit = WebClient.Text(browser.GetPage("MakeInputForm_Edit.aspx?sOrgaID=mst&lPrintSide=1"))
        Assert.Contains("name=""sViewName_text"" value=""メッセージ""", edit)
        Assert.Contains("<td id=""sFree1"" nowrap="""" align=""right"">自由項目１</td>", edit)

        ' mst's fields and card edit pages are committed data: they are put back as they were after the check.
        Dim original As String = edit
        Dim folder As String = IO.Path.Combine(SrcDirectory(), "cgi", "html", "mst")
        Dim committed = IO.Directory.GetFiles(folder, "Edit_Form_*").ToDictionary(Function(f) f, Function(f) IO.File.ReadAllBytes(f))
        Try
            ' row 1 is sFree1: a label with a comma (sent as %c) and a required mark
            Dim registered = browser.Post("MakeInputForm_Register.aspx", RegisterFields(edit, New Dictionary(Of String, String) From {
                {"1:sViewName", "T28一言%c挨拶"}, {"1:iNeed", "1"}}))
            Assert.Contains("MakeInputForm_Edit.aspx?sOrgaID=mst&lPrintSide=1", registered.Headers.Location.OriginalString)
            edit = WebClient.Text(browser.GetPage("MakeInputForm_Edit.aspx?sOrgaID=mst&lPrintSide=1"))
            ' The %c sent in the label comes back as a comma, and row 1's required box is now
            ' checked.
            Assert.Contains("name=""sViewName_text"" value=""T28一言,挨拶""", edit)
            Assert.Matches("name=""iNeed"" value=""1""[^>]*checked", edit)

            Assert.Contains("入力フォームを作成しました", WebClient.Text(browser.Post("MakeInputForm_FormMake.aspx", "sOrgaID", "mst")))
            Assert.Contains("T28一言,挨拶", IO.File.ReadAllText(IO.Path.Combine(folder, "Edit_Form_1.html")))
        Finally
            ' An empty change set reposts every field as the unedited page showed it. The result
            ' of this post is not checked.
            browser.Post("MakeInputForm_Register.aspx", RegisterFields(original, New Dictionary(Of String, String)))
            For Each page In committed
                IO.File.WriteAllBytes(page.Key, page.Value)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub AnOrganizationsAdministratorIsSentAwayFromTheBuilder()
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstadmin", "Mstadmin1")
        ' A user of mst who is not on the production side is redirected with the access-error key
        ' instead of getting the builder.
        Assert.Contains("Common_Msg_Err004", browser.GetPage("MakeInputForm_Edit.aspx?sOrgaID=mst&lPrintSide=0").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub TheEditorWithoutAnOrganizationSendsBackToTheChoice()
        Dim response = SignedInProductionSide().GetPage("MakeInputForm_Edit.aspx?lPrintSide=0")
        Assert.Contains("MakeInputForm_Edit_Msg_Error001", response.Headers.Location.OriginalString)
    End Sub
End Class
