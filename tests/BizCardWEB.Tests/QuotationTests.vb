Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The quotation items (QuotationTable) of the signed-in organization, a tree of items per card
''' field. The tests use organizations of their own: every register rewrites the organization's quotation
''' script and input forms, the first item of an organization is registered in q32, and the import checks
''' all the rows of q32x.</summary>
Public Class QuotationTests

    ''' <summary>
    ''' Signs in as q32admin of q32 by default. Passing q32x gives that organization's administrator
    ''' with the same password.
    ''' </summary>
    Private Shared Function Administrator(Optional orgaID As String = "q32") As WebClient
        Return SignedIn(orgaID, "Quot3232", "q32admin", "Quot1234")
    End Function

    ''' <summary>
    ''' An empty lID means insert (mode I); any other value means update (mode U). The edit page is
    ''' fetched first for its token.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, lID As String, ParamArray fields As String()) As String
        Dim mode As String = If(lID = "", "I", "U")
        Dim edit As String = WebClient.Text(browser.Post("Quotation_Edit.aspx", "Edit_Mode", mode, "lID", lID, "backPage", "Quotation_List.aspx"))
        ' sOrgaID is always q32 here, so this helper only suits q32 sessions.
        Return WebClient.Text(browser.Post("Quotation_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "Quotation_List.aspx", "sOrgaID", "q32", "lID", lID}.Concat(fields).ToArray()))
    End Function

    ''' <summary>The list's rows of the given display text prefix: lID, parent classes and the decoded cells.</summary>
    Private Shared Function List(browser As WebClient) As String
        ' With all search fields empty and iSide -1, the list includes every item. HTML-decoding
        ' lets the tests compare plain text.
        Return WebUtility.HtmlDecode(WebClient.Text(browser.Post("Quotation_List.aspx", "Search", "Quotation_Search.aspx", "iSide", "-1", "sType", "", "sDisplay", "", "sText", "")))
    End Function

    ''' <summary>
    ''' Finds the parentTr row whose cells include exactly the given display text and returns its
    ''' id. For example, a row with id "12" containing &lt;td&gt;部長T32&lt;/td&gt; gives "12".
    ''' </summary>
    Private Shared Function IDOf(listed As String, display As String) As String
        ' The tempered (?:(?!</tr>).)* keeps the match inside one row, Singleline lets it span
        ' line breaks, and Regex.Escape makes the display text literal.
        Dim row As Match = Regex.Match(listed, "<tr name=""parentTr""\s+id=""(\d+)""[^>]*>(?:(?!</tr>).)*<td>" & Regex.Escape(display) & "</td>", RegexOptions.Singleline)
        Assert.True(row.Success, display & " is not listed")
        Return row.Groups(1).Value
    End Function

    <Fact>
    Public Sub AdministratorRegistersATreeEditsAndDeletesItems()
        Dim browser As WebClient = Administrator()
        Assert.Contains("href=""Quotation_Search.aspx""", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        Assert.Contains("action=""Quotation_List.aspx""", WebClient.Text(browser.GetPage("Quotation_Search.aspx")))

        ' A root item, sent with lParentID0 0. The parent field's suffix follows the side:
        ' lParentID0 for iSide 0, lParentID1 for iSide 1.
        Assert.Contains("データを正常に登録しました。", Register(browser, "", "iSide", "0", "sType", "sYakuNm1", "lSort", "1", "sDisplay", "部長T32", "sText", "部長", "lParentID0", "0"))
        ' The server assigns the lID, so the new parent's ID is read back from the list.
        Dim parent As String = IDOf(List(browser), "部長T32")
        Assert.Contains("データを正常に登録しました。", Register(browser, "", "iSide", "0", "sType", "sYakuNm1", "lSort", "2", "sDisplay", "営業部長T32", "sText", "営業部長", "lParentID0", parent))

        Dim listed As String = List(browser)
        Dim child As String = IDOf(listed, "営業部長T32")
        ' The child row is hidden, carries childItem plus the parent's ID as a class, and has
        ' data-nest 1, one level below the root.
        Assert.Matches("id=""" & child & """ class=""childItem" & parent & "\s+visibleItem"" style=""display:none;"" data-nest=""1""", listed)

        ' The edit page of the child must show its parent's radio as checked.
        Dim edit As String = WebUtility.HtmlDecode(WebClient.Text(browser.Post("Quotation_Edit.aspx", "Edit_Mode", "U", "lID", child)))
        Assert.Contains("name=""lParentID0"" value=""" & parent & """ CHECKED>", edit)
        ' The update changes lSort and sText only; the list then shows the new text.
        Assert.Contains("データを正常に登録しました。", Register(browser, child, "iSide", "0", "sType", "sYakuNm1", "lSort", "3", "sDisplay", "営業部長T32", "sText", "営業本部長", "lParentID0", parent))
        Assert.Contains("<td>営業本部長</td>", List(browser))

        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("Quotation_Delete.aspx", "sOrgaID", "q32", "lID", child)))
        Assert.DoesNotContain("営業部長T32", List(browser))
        ' 部長T32 is part of the child's display text too, so this check only proves that the parent
        ' stayed because the child is already gone.
        Assert.Contains("部長T32", List(browser))
    End Sub

    <Fact>
    Public Sub RegisterWithoutDisplayNameIsRefusedAndTheInputComesBackForEditing()
        Dim browser As WebClient = Administrator()
        ' An empty sDisplay makes the register fail with the required-field message, and the
        ' result posts back to the edit page.
        Dim result As String = Register(browser, "", "iSide", "1", "sType", "sSikakuNm1", "lSort", "1", "sDisplay", "", "sText", "技術士T32", "lParentID1", "0")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("必須項目が入力されていません。", result)
        Assert.Contains("action=""Quotation_Edit.aspx""", result)

        ' Posting the edit page with only sOrgaID redisplays the failed input: the entered text,
        ' the empty lID of an insert, and side 1 checked.
        Dim again As String = WebUtility.HtmlDecode(WebClient.Text(browser.Post("Quotation_Edit.aspx", "sOrgaID", "q32")))
        Assert.Contains("name=""sText"" value=""技術士T32""", again)
        Assert.Contains("name=""lID"" value=""""", again)
        Assert.Contains("id=""rdoSide1"" value=""1"" CHECKED", again)
    End Sub

    <Fact>
    Public Sub ExportWritesTheOrganizationsItems()
        ' The filters on side, type and display narrow q32x to one stored item, so the count is 1.
        Dim page As String = WebClient.Text(Administrator("q32x").Post("Quotation_Export.aspx", "Search", "Quotation_Search.aspx", "iSide", "1", "sType", "sSikakuNm2", "sDisplay", "出力T32", "sText", ""))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The file starts with a byte order mark and the header in this column order. The stored
        ' item appears quoted, with lID 500.
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,lID,iSide,lSort,lParentID,lLevel,sType,sDisplay,sText", csv)
        Assert.Contains("""q32x"",""500"",""1"",""9"",""0"",""1"",""sSikakuNm2"",""出力T32"",""出力用T32""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersATreeAndReportsAWrongSide()
        Dim browser As WebClient = Administrator("q32x")
        ' The header has an extra sTextA column. Child 901 comes before its parent 900, and both
        ' carry lLevel 0.
        Dim header As String = "sOrgaID,lID,iSide,lSort,lParentID,lLevel,sType,sDisplay,sText,sTextA" & vbCrLf
        Dim page As String = ImportAndWait(browser, "Quotation_Import.aspx", "quotation.csv", header &
            "q32x,901,1,2,900,0,sSikakuNm1,機械T32,技術士（機械部門）," & vbCrLf & "q32x,900,1,1,0,0,sSikakuNm1,技術士T32I,技術士," & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        Dim listed As String = List(browser)
        ' The import accepts a parent given after its child, and the list shows 901 under 900.
        Assert.Matches("id=""901"" class=""childItem900\s+visibleItem""", listed)

        ' Side 2 is refused with the side message, and the row is not stored.
        page = ImportAndWait(browser, "Quotation_Import.aspx", "quotation.csv", header & "q32x,902,2,1,0,0,sSikakuNm1,誤りT32,誤り," & vbCrLf)
        Assert.Contains("0または1を入力してください。", page)
        Assert.DoesNotContain("誤りT32", List(browser))
    End Sub

    ''' <summary>
    ''' Checks a complete q32 item row, changed by the given column/value pairs. An empty message
    ''' means the row passed.
    ''' </summary>
    Private Shared Function CheckMessage(ParamArray values As String()) As String
        Return RegisterCheckMessage(QuotationTable.tableName, "q32",
            {"sOrgaID", "q32", "lID", "7", "iSide", "0", "lSort", "1", "lParentID", "0", "lLevel", "1", "sType", "sYakuNm1", "sDisplay", "名", "sText", "名"}, values)
    End Function

    <Fact>
    Public Sub CheckPassesACompleteRow()
        Assert.Equal("", CheckMessage())
    End Sub

    ''' <summary>
    ''' Each case changes one column. The message must name both the expected key and that column.
    ''' </summary>
    <Theory>
    <InlineData("sOrgaID", "other", "%DataCheck_Msg_Err005%")>
    <InlineData("iSide", "2", "%DataCheck_Msg_Err067%")>
    <InlineData("sType", "sNoSuchField", "%DataCheck_Msg_Err068%")>
    <InlineData("sDisplay", "", "%DataCheck_Msg_Err006%")>
    <InlineData("sText", "a|b", "%Common_Msg_alert013%")>
    Public Sub CheckRefusesARowWithAWrongValue(column As String, value As String, expected As String)
        Dim message As String = CheckMessage(column, value)
        Assert.Contains(expected, message)
        Assert.Contains(column, message)
    End Sub

    ''' <summary>checkAllData over the given rows of an organization that has no stored items.</summary>
    Private Shared Function Levels(ByRef rows As List(Of Dictionary(Of String, String))) As String
        ' The check runs for organization none32, so parents can only be found among the given
        ' rows.
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(QuotationTable.tableName)
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "none32"}}, New Dictionary(Of String, String) From {{"sOrgaID", "none32"}})
        ' checkAllData writes the computed lLevel into the dictionaries of the rows passed in.
        Dim message As String = check.checkAllData(rows, connection)
        connection.DBClose()
        Return message
    End Function

    ''' <summary>
    ''' lLevel starts at 0 so the check must fill it in. sDisplay and sText are derived from the
    ''' lID, for example d3 and t3.
    ''' </summary>
    Private Shared Function Item(lID As String, lParentID As String, sType As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"lID", lID}, {"lParentID", lParentID}, {"sType", sType}, {"sDisplay", "d" & lID}, {"sText", "t" & lID}, {"lLevel", "0"}}
    End Function

    <Fact>
    Public Sub AllDataCheckSetsLevelsFromTheParentsInAnyOrder()
        ' The children come first. Trace: 1 has parent 0 and gets level 1, 2 (parent 1) gets 2,
        ' and 3 (parent 2) gets 3. Row 4 names parent 1 but has another sType, and the test
        ' expects level 1 for it.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            Item("3", "2", "sYakuNm1"), Item("2", "1", "sYakuNm1"), Item("1", "0", "sYakuNm1"), Item("4", "1", "sSikakuNm1")}
        Assert.Equal("", Levels(rows))
        Assert.Equal({"3", "2", "1", "1"}, rows.Select(Function(r) r("lLevel")).ToArray())
    End Sub

    <Fact>
    Public Sub AllDataCheckReportsItemsWhoseParentsGoRound()
        ' Item 1 is a root, while 5 and 6 name each other as parents and so never reach one.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            Item("1", "0", "sYakuNm1"), Item("5", "6", "sYakuNm1"), Item("6", "5", "sYakuNm1")}
        Dim message As String = Levels(rows)
        Assert.Contains("%DataCheck_Msg_Err070%", message)
        ' Err070 is reported once, and Err071_0 lists each looping lID after a colon. Row 1 must
        ' not be listed among them.
        Assert.Contains("%DataCheck_Msg_Err071_0%:5", message)
        Assert.Contains("%DataCheck_Msg_Err071_0%:6", message)
        Assert.DoesNotContain("%DataCheck_Msg_Err071_0%:1&", message)
    End Sub
End Class
