Imports System.Text.RegularExpressions

''' <summary>The automatic input rules (tblAutoInsert) of the signed-in organization.</summary>
Public Class AutoInsertTests

    ''' <summary>
    ''' Opens the edit page first to get its token. In insert mode ("I") it also takes the number
    ''' the form offers; when that match fails, lNo becomes "". The caller's name/value pairs are
    ''' added after the fixed fields, with lMode always 1.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, lNo As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("AutoInsert_Edit.aspx", "Edit_Mode", mode, "backPage", "AutoInsert_List.aspx", "sOrgaID", "demo", "lNo", lNo))
        If mode = "I" Then lNo = Regex.Match(edit, "NAME=""lNo"" VALUE=""(\d+)""").Groups(1).Value
        Return WebClient.Text(browser.Post("AutoInsert_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "sOrgaID", "demo", "lNo", lNo, "lMode", "1"}.Concat(fields).ToArray()))
    End Function

    ''' <summary>
    ''' The name/value pairs in fields are added to the posted search form as filters.
    ''' </summary>
    Private Shared Function List(browser As WebClient, ParamArray fields As String()) As String
        Return WebClient.Text(browser.Post("AutoInsert_List.aspx", {"Search", "AutoInsert_Search.aspx"}.Concat(fields).ToArray()))
    End Function

    <Fact>
    Public Sub AdministratorRegistersEditsAndDeletesRules()
        Dim browser As WebClient = SignedIn()
        Assert.Contains("action=""AutoInsert_List.aspx""", FollowMenuLink(browser, "AutoInsert_Search.aspx"))
        ' Both rules carry the R18 marker, so the list filtered on R18 below should find these two
        ' rules and no others.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sDBName", "sBusyoNm1", "sBeforeConvert", "営業R18", "sUpdateDBName", "sYakuNm1", "sAfterConvert", "営業担当R18"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sDBName", "sKaisyaNm", "sBeforeConvert", "総務R18", "sUpdateDBName", "sSosikiNm", "sAfterConvert", "総務部R18"))

        Dim listed As String = List(browser, "sBeforeConvert", "R18")
        ' The list writes its number inputs as NAME="lNo" value=… with a lower-case value, while
        ' the edit page uses VALUE in capitals, so the two patterns differ in case.
        Dim numbers = Regex.Matches(listed, "NAME=""lNo"" value=""(\d+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(2, numbers.Count)
        Assert.Contains("営業担当R18", listed)

        ' The test assumes that the first listed number is the 営業R18 rule; this check confirms it
        ' before that rule is updated.
        Assert.Contains("value=""営業R18""", WebClient.Text(browser.Post("AutoInsert_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "lNo", numbers(0))))
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", numbers(0), "sDBName", "sBusyoNm1", "sBeforeConvert", "営業R18", "sUpdateDBName", "sYakuNm1", "sAfterConvert", "営業主任R18"))
        ' The second number is deleted. After that, 営業担当R18 (replaced by the update) and 総務部R18
        ' (deleted) must both be gone from the list.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("AutoInsert_Delete.aspx", "sOrgaID", "demo", "lNo", numbers(1))))

        listed = List(browser, "sBeforeConvert", "R18")
        Assert.Contains("営業主任R18", listed)
        Assert.DoesNotContain("営業担当R18", listed)
        Assert.DoesNotContain("総務部R18", listed)
        ' the edit form shows a stored text with quotes whole
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", numbers(0), "sDBName", "sBusyoNm1", "sBeforeConvert", "営業R18", "sUpdateDBName", "sYakuNm1", "sAfterConvert", "営業""主任""R18"))
        ' The double quotes stored by the update above come back as &quot; inside the value
        ' attribute, so the text is not cut short at the first quote.
        Assert.Contains("value=""営業&quot;主任&quot;R18""", WebClient.Text(browser.Post("AutoInsert_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "lNo", numbers(0))))
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedRulesToACsvFile()
        ' The search on 出力T18 is expected to find exactly one existing rule, number 800, which the
        ' export shows as "件数: 1".
        Dim page As String = WebClient.Text(SignedIn().Post("AutoInsert_Export.aspx", "Search", "AutoInsert_Search.aspx", "sBeforeConvert", "出力T18"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        Assert.Contains("sOrgaID,lNo,lMode,sDBName,sBeforeConvert,", csv)
        Assert.Contains("""demo"",""800"",""1"",""sBusyoNm1"",""出力T18""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersRulesAndReportsAWrongMode()
        Dim browser As WebClient = SignedIn()
        ' Fifteen columns: number, mode, three match pairs and three update pairs.
        Dim header As String = "sOrgaID,lNo,lMode,sDBName,sBeforeConvert,sDBName2,sBeforeConvert2,sDBName3,sBeforeConvert3,sUpdateDBName,sAfterConvert,sUpdateDBName2,sAfterConvert2,sUpdateDBName3,sAfterConvert3"
        ' Rows 810 (mode 1) and 811 (mode 3) are both accepted; the list filtered on T18 shows
        ' both after-texts.
        Dim page As String = ImportAndWait(browser, "AutoInsert_Import.aspx", "ai.csv", header & vbCrLf &
            "demo,810,1,sBusyoNm1,経理T18,,,,,sYakuNm1,経理担当T18,,,," & vbCrLf &
            "demo,811,3,sKaisyaNm,取込T18,,,,,sSosikiNm,取込支社T18,,,," & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        Dim listed As String = List(browser, "sAfterConvert", "T18")
        Assert.Contains("経理担当T18", listed)
        Assert.Contains("取込支社T18", listed)

        ' Mode 9 is refused with the invalid processing-mode message, and its after-text is never
        ' stored.
        page = ImportAndWait(browser, "AutoInsert_Import.aspx", "ai.csv", header & vbCrLf & "demo,812,9,sBusyoNm1,誤りT18,,,,,sYakuNm1,誤り変換T18,,,," & vbCrLf)
        Assert.Contains("処理モードの値が正しくありません。", page)
        Assert.DoesNotContain("誤り変換T18", List(browser, "sBeforeConvert", "誤りT18"))
    End Sub

    ''' <summary>
    ''' The base row is a complete rule in organization demo (number 5, mode 2). Each test passes
    ''' through values the one column and value it varies.
    ''' </summary>
    Private Shared Function CheckMessage(ParamArray values As String()) As String
        Return RegisterCheckMessage(AutoInsert.tableName, "demo",
            {"sOrgaID", "demo", "lNo", "5", "lMode", "2", "sDBName", "sBusyoNm1", "sBeforeConvert", "a", "sUpdateDBName", "sYakuNm1", "sAfterConvert", "b"}, values)
    End Function

    <Fact>
    Public Sub CheckPassesCompleteRulesAndANumericPattern()
        ' An empty string means the rule passed. lPatternID as the match column passes when the
        ' before-text is numeric ("12").
        Assert.Equal("", CheckMessage())
        Assert.Equal("", CheckMessage("sDBName", "lPatternID", "sBeforeConvert", "12"))
    End Sub

    ''' <summary>
    ''' With the base before-text "a", lPatternID as the match column gives Err143, while "12"
    ''' passes above. lPatternID as an update column gives the same error. Mode 4 gives Err112,
    ''' number 0 gives Err024, and another organization gives Err005.
    ''' </summary>
    <Theory>
    <InlineData("lMode", "4", "%DataCheck_Msg_Err112%")>
    <InlineData("lNo", "0", "%DataCheck_Msg_Err024%")>
    <InlineData("sOrgaID", "other", "%DataCheck_Msg_Err005%")>
    <InlineData("sDBName", "lPatternID", "%DataCheck_Msg_Err143%")>
    <InlineData("sUpdateDBName3", "lPatternID", "%DataCheck_Msg_Err143%")>
    Public Sub CheckRefusesAWrongRule(column As String, value As String, expected As String)
        Assert.Contains(expected, CheckMessage(column, value))
    End Sub

    <Fact>
    Public Sub ListSearchesPartsOfTheTextsWithinTheOwnOrganization()
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(AutoInsert.tableName)
        ' The third dictionary is the posted search form. Its lMode is empty, so that field should
        ' add no condition.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}},
                        New Dictionary(Of String, String) From {{"Search", "AutoInsert_Search.aspx"}, {"sBeforeConvert", "営業"}, {"lMode", ""}})
        Dim where As String = check.createPageWhere(New clsDataTable(AutoInsert.tableName, connection))
        connection.DBClose()
        ' The before-text is matched by part with LIKE and surrounding %, and the organization is
        ' matched exactly.
        Assert.Contains("sBeforeConvert LIKE N'%営業%'", where)
        Assert.Contains("sOrgaID = N'demo'", where)
        Assert.DoesNotContain("lMode", where)
    End Sub
End Class
