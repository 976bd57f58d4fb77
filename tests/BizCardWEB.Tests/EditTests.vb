Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' An employee edits a card, previews it and applies for the order (Edit, ZoomPreview,
''' Edit_InputApply, the confirmation, Edit_ResultApply, the order mail), with the attachment upload,
''' and the rules and refusals these pages rest on. The cards are the seeded employee edit01's; the
''' tests of this class run one after the other, as each makes a new card of edit01.
''' </summary>
Public Class EditTests

    ''' <summary>The fields a browser sends with the named form: inputs and selects, buttons left out, with changes.</summary>
    Private Shared Function FormFields(html As String, formName As String, ParamArray changes As String()) As String()
        Dim form As String = Regex.Match(html, "<form name=""" & formName & """.*?</form>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Value
        Dim fields As New List(Of String)
        For Each tag As Match In Regex.Matches(form, "<(input|select)[^>]*>", RegexOptions.IgnoreCase)
            If Regex.IsMatch(tag.Value, "type=""(button|submit|radio|checkbox|file)""", RegexOptions.IgnoreCase) Then Continue For
            Dim name As Match = Regex.Match(tag.Value, "name=""([^""]*)""", RegexOptions.IgnoreCase)
            If Not name.Success Then Continue For
            Dim value As Match = Regex.Match(tag.Value, "value=""([^""]*)""", RegexOptions.IgnoreCase)
            fields.Add(name.Groups(1).Value)
            fields.Add(If(value.Success, WebUtility.HtmlDecode(value.Groups(1).Value), ""))
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            Dim at As Integer = fields.IndexOf(changes(i))
            If at >= 0 AndAlso at Mod 2 = 0 Then
                fields(at + 1) = changes(i + 1)
            Else
                fields.Add(changes(i))
                fields.Add(changes(i + 1))
            End If
        Next
        Return fields.ToArray()
    End Function

    ''' <summary>Signs edit01 in and opens the edit page on a new card of the front side, as the new-card button does.</summary>
    Private Shared Function OpenNewCard(browser As WebClient) As String
        browser.SignIn("demo", "demo", "edit01", "User1234")
        Return WebClient.Text(browser.Post("Edit.aspx", "Edit_Mode", "0", "sOrgaID", Encrypt("demo"), "sSyainNo", Encrypt("edit01"),
                                           "sMeishiNo", "", "lPrintSide", Encrypt("0"), "lKigawari", Encrypt("0"),
                                           "backPage", "Edit_SearchMSD.aspx"))
    End Function

    ''' <summary>Posts the edit form in the given mode with the card's values, as its buttons do.</summary>
    Private Shared Function PostEdit(browser As WebClient, page As String, mode As String, ParamArray values As String()) As String
        Dim changes As New List(Of String) From {"Edit_Mode", mode}
        changes.AddRange(values)
        Return WebClient.Text(browser.Post("Edit.aspx", FormFields(page, "frm", changes.ToArray())))
    End Function

    ''' <summary>The text a page shows: without its scripts, comments and tags.</summary>
    Private Shared Function Shown(html As String) As String
        Return Regex.Replace(html, "<script.*?</script>|<!--.*?-->|<[^>]*>", "", RegexOptions.Singleline)
    End Function

    Private Shared Function SmtpLog() As String
        Using reader As New StreamReader(New FileStream(Path.Combine(RepositoryPath(), ".run", "smtp.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>The body of the last message the sink received for the address (waits a little for it).</summary>
    Private Shared Function LastMailTo(address As String) As String
        For i As Integer = 1 To 50
            Dim message = SmtpLog().Split({"---------- MESSAGE FOLLOWS ----------"}, StringSplitOptions.None).
                LastOrDefault(Function(m) m.Contains(vbLf & "To: " & address & vbLf) AndAlso m.Contains("------------ END MESSAGE"))
            If message IsNot Nothing Then
                Dim body As String = message.Split({vbLf & vbLf}, 2, StringSplitOptions.None)(1).Split({"------------ END MESSAGE"}, StringSplitOptions.None)(0)
                Return Encoding.UTF8.GetString(Convert.FromBase64String(body))
            End If
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    <Fact>
    Public Sub EmployeeEditsPreviewsAndAppliesForACard()
        Dim browser As New WebClient()
        Dim page As String = OpenNewCard(browser)
        Assert.Contains("<form name=""frm"" action=""Edit.aspx""", page)
        Assert.Contains("VALUE=""1"" >標準（おもて）</OPTION>", page)
        Assert.Contains("var default_sRubiSei = """";", page)
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%|@[A-Z_]+@", Shown(page))

        ' redraw the preview from the form, then save and go on to the order
        page = PostEdit(browser, page, "1", "lPatternID", "2", "lPAPR_MODE", "0", "sNameSei", "試験", "sNameMei", "一郎")
        Assert.Contains("var default_lPatternID = ""2"";", page)
        Assert.Contains("var default_sNameSei = ""試験"";", page)
        Assert.Contains("file=../../cgi/ZoomPreview.aspx", page)
        Dim preview = browser.GetPage("ZoomPreview.aspx")
        Assert.Equal("application/pdf", preview.Content.Headers.ContentType.MediaType)
        Assert.StartsWith("%PDF", Encoding.ASCII.GetString(preview.Content.ReadAsByteArrayAsync().Result))

        page = PostEdit(browser, page, "6", "lPatternID", "1", "lPAPR_MODE", "0", "sKaisyaNm", "デモ株式会社",
                        "sNameSei", "試験", "sNameMei", "一郎", "sRubiSei", "しけん", "sRubiMei", "いちろう", "sTelA1", "03-1111-2222")
        Assert.Contains("if (true) {", page)
        Assert.Contains("var check_sRubiSei = ""しけん"";", page)

        ' the order input: quantity and remarks
        Dim order As String = WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(page, "frmApply")))
        Assert.Contains("試験 一郎", order)
        Assert.Contains("<OPTION VALUE=""3""", order)
        Assert.Contains("<img src=""../images/logo.png""", order)
        Assert.Equal("image/png", browser.GetPage("../images/logo.png").Content.Headers.ContentType.MediaType)
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", Shown(order))

        ' the confirmation, then the application
        Dim confirm As String = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx",
                                               FormFields(order, "frm", "mode", "apply", "lMoskmNum", "2", "sBikoHacchu", "試験の申請",
                                                          "sHaisoCode", "T22X", "sKyotenCode", "T0701")))
        Assert.Contains("ApplyProc('apply')", confirm)
        Assert.Contains("T0701", Shown(confirm))
        Dim result As String = WebClient.Text(browser.Post("Edit_ResultApply.aspx", FormFields(confirm, "frm", "mode", "apply")))
        Assert.Contains("処理が完了しました。", result)
        Assert.Contains("edit01", result)

        Dim mail As String = LastMailTo("kacho01@localhost")
        Assert.Contains("編集 次郎 (edit01) さんから次の名刺の申請がありました。", mail)
        Assert.Contains("組織ID: demo / 社員番号: edit01", mail)
        Assert.Contains("発注数: 2 / 備考: 試験の申請", mail)
    End Sub

    <Fact>
    Public Sub EmployeeOfHanbaiStartsANewCardFromTheSearchPage()
        Dim browser As New WebClient()
        browser.SignIn("hanbai", "demo", "sato01", "User1234")
        Dim page As String = WebClient.Text(browser.Post("Edit.aspx", FormFields(WebClient.Text(browser.GetPage("Edit_SearchMSD.aspx")), "frmNew")))
        Assert.Contains("<form name=""frm"" action=""Edit.aspx""", page)
        Assert.Contains("var default_sNameSei = ""佐藤"";", page)
        Assert.DoesNotContain("<h4 class=""""></h4>", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        ' saved, the new card goes on to the order input, which offers hanbai's box quantities
        page = PostEdit(browser, page, "6", "lPatternID", "1", "lPAPR_MODE", "0", "sNameSei", "佐藤", "sNameMei", "一郎")
        Assert.Contains("<OPTION VALUE=""100""", WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(page, "frmApply"))))
    End Sub

    <Fact>
    Public Sub SavedCardIsShownAgainAndItsOtherSideEdited()
        Dim browser As New WebClient()
        Dim page As String = OpenNewCard(browser)

        ' save the front with both sides, then move to the back side
        page = PostEdit(browser, page, "9", "lPatternID", "2", "lPAPR_MODE", "1", "sNameSei", "両面", "sNameMei", "花子")
        Assert.Contains("VALUE=""3"" >標準（うら）</OPTION>", page)
        Assert.Contains("var default_sFree1 = """";", page)
        page = PostEdit(browser, page, "9", "lPatternID", "3", "lPAPR_MODE", "1", "sFree1", "いつもありがとうございます")
        Assert.Contains("var default_sNameSei = ""両面"";", page)
        Assert.Contains("var MSD_count = ""2"";", page)
        Assert.Contains("SetPaperMode(""1"");", page)

        ' back from the order input to the edit page (Edit_Mode 4 keeps the card)
        page = WebClient.Text(browser.Post("Edit.aspx?Edit_Mode=4", "backPage_search", "Edit_SearchMSD.aspx"))
        Assert.Contains("var default_sNameMei = ""花子"";", page)

        ' the search list to go back to keeps its quotes, and a save with none given goes back to the search page
        page = WebClient.Text(browser.Post("Edit.aspx?Edit_Mode=4", "backPage_search", "Edit_ListMSD.aspx?sNameSei=""両面"""))
        Assert.Contains("<form name=""frmBack"" action=""Edit_ListMSD.aspx?sNameSei=&quot;両面&quot;""", page)
        Dim saved = browser.Post("Edit.aspx", FormFields(page, "frm", "Edit_Mode", "8", "lPatternID", "2", "lPAPR_MODE", "1", "backPage", "", "backPage_search", ""))
        Assert.Equal("/cgi/Edit_SearchMSD.aspx", saved.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub ApplyingForTwoCardsOffersToCopyTheFirstOrdersValues()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        Dim list As String = WebClient.Text(browser.Post("Edit_ListMSD.aspx", FormFields(WebClient.Text(browser.GetPage("Edit_SearchMSD.aspx")), "frm")))
        ' the apply button sends the first two checked rows' keys joined with commas
        Dim rows As String = Regex.Match(list, "<form name=""frm"".*?</form>", RegexOptions.Singleline).Value
        Dim keys As New List(Of String)
        For Each key As String In {"sOrgaID", "sSyainNo", "sMeishiNo", "lPrintSide", "lKigawari", "lOrderStatus"}
            keys.AddRange({key, String.Join(",", Regex.Matches(rows, "NAME=""" & key & """ value=""([^""]*)""", RegexOptions.IgnoreCase).Cast(Of Match)().Take(2).Select(Function(m) m.Groups(1).Value))})
        Next
        Dim order As String = WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(list, "input", keys.ToArray())))
        Assert.Contains("for (i = 1; i < document.frm.sOrgaID.length; i++) {", order)
    End Sub

    <Fact>
    Public Sub GaijiOfTheFirstCharacterLeavesTheTenthsEntryAlone()
        Dim browser As New WebClient()
        Dim page As String = OpenNewCard(browser)
        ' a ten-character sei whose 1st character's gaiji is changed: the 10th's entry stays as it is
        page = PostEdit(browser, page, "1", "lPatternID", "1", "lPAPR_MODE", "0", "sNameSei", "一二三四五六七八九十", "sNameMei", "花子",
                        "sGaiji", "sNameSei,1,F040|sNameSei,10,F041", "gaiji1", "F042", "gaiji10", "F041")
        Assert.Contains("var default_sGaiji = ""sNameSei,1,F042|sNameSei,10,F041"";", page)
    End Sub

    <Fact>
    Public Sub EditRefusesWhatItsCodeChecks()
        Dim browser As New WebClient()
        Dim page As String = OpenNewCard(browser)

        ' a pattern that is not a number
        Dim response = browser.Post("Edit.aspx", FormFields(page, "frm", "Edit_Mode", "2", "lPatternID", "abc", "lPAPR_MODE", "0"))
        Assert.Contains("不正なアクセスです。", browser.Follow(response))

        ' a save sent twice: the second carries a used token
        page = OpenNewCard(browser)
        Dim fields As String() = FormFields(page, "frm", "Edit_Mode", "2", "lPatternID", "1", "lPAPR_MODE", "0", "sNameSei", "二重")
        browser.Post("Edit.aspx", fields)
        response = browser.Post("Edit.aspx", fields)
        Assert.Contains("不正な画面遷移です。", browser.Follow(response))

        ' a card key missing
        response = browser.Post("Edit.aspx", "Edit_Mode", "0", "sOrgaID", Encrypt("demo"), "sSyainNo", Encrypt("edit01"), "lPrintSide", Encrypt("0"))
        Assert.Contains("企業IDが正しくありません。", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub AttachmentIsUploadedForTheOrder()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "edit01", "User1234")
        Dim page As String = WebClient.Text(browser.GetPage("Edit_InputTempFile.aspx?sOrgaID=" & Uri.EscapeDataString(Encrypt("demo")) &
                                                             "&sSyainNo=" & Uri.EscapeDataString(Encrypt("edit01")) &
                                                             "&sMeishiNo=" & Uri.EscapeDataString(Encrypt("9")) & "&Token=t"))
        Assert.Contains("value=""Untreated_demo_edit01_9.""", page)

        Dim upload As New Http.MultipartFormDataContent()
        For Each name As String In {"Tmp_OrgaID", "Tmp_SyainNo", "Tmp_MeishiNo"}
            upload.Add(New Http.StringContent(Regex.Match(page, "name=""" & name & """ value=""([^""]*)""").Groups(1).Value), name)
        Next
        upload.Add(New Http.StringContent(""), "Mode")
        upload.Add(New Http.ByteArrayContent(Encoding.ASCII.GetBytes("%PDF-1.4")), "userfile", "map.pdf")
        Dim answer As String = WebClient.Text(browser.PostContent("Edit_InputTempFileUpload.aspx", upload))

        Assert.Contains("正常にアップロードが完了しました。", answer)
        Assert.Contains("frm.hdnUploadFile.value = ""Untreated_demo_edit01_9.map.pdf"";", answer)
        Assert.True(File.Exists(Path.Combine(RepositoryPath(), "src", "upload", "TempFile", "Untreated_demo_edit01_9.map.pdf")))
    End Sub

    <Fact>
    Public Sub EditColumnsFollowTheRubiModeAndThePatternLayout()
        Dim table As New DataTable()
        table.Columns.Add("sColumn")
        For Each column As String In {"lPatternID", "Name", "Rubi", "sEmail"}
            table.Rows.Add(column)
        Next
        BizCardWEB.clsSettingXML.ini(Path.Combine(RepositoryPath(), "src", "Config", "BCPConfig.xml"))

        Assert.Equal({"lPatternID", "sNameSei", "sNameMei", "sRubiSei", "sRubiMei", "sEmail"}, BizCardWEB.clsWebCommon.makeEditColumns(table.Select(), 3))
        Assert.Equal({"lPatternID", "sNameSei", "sNameMei", "Rubi1", "Rubi2"}, BizCardWEB.clsWebCommon.makeEditColumns(table.Select(), 1).Take(5))

        Dim layout As String = Path.Combine(RepositoryPath(), "src", "cgi", "patternstd", "demo", "simple_omote.lof")
        Assert.Equal({"sKaisyaNm", "sNameSei", "sNameMei", "sTelA1", "sEmail"}, BizCardWEB.clsLofCommon.getLofItemList(layout))
    End Sub

    <Fact>
    Public Sub QRCodeTextKeepsOnlyWhatItsKindAllows()
        Assert.Equal("0312345678", BizCardWEB.clsQRCode.makeQRCode_TelConv("０３－１２３４－５６７８"))
        Assert.Equal("09011112222", BizCardWEB.clsQRCode.makeQRCode_TelConv("090(1111)2222"))
    End Sub
End Class
