Imports System.Text.RegularExpressions

''' <summary>The billing codes (tblSeikyu) that the production side keeps for an organization it chooses.</summary>
Public Class BillingTests

    ''' <summary>
    ''' Every browser test here uses this production-side session, except
    ''' EmployeesOfAnOrganizationAreSentAway.
    ''' </summary>
    Private Shared Function Seisaku() As WebClient
        Return SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
    End Function

    Private Shared Function Register(browser As WebClient, mode As String, ParamArray fields As String()) As String
        ' Only the first two fields (the billing code pair) go to the edit page, so it opens the
        ' right row. The register post gets the token and every field.
        Dim edit As String = WebClient.Text(browser.Post("Seikyu_Edit.aspx", {"Edit_Mode", mode, "backPage", "Seikyu_List.aspx", "sOrgaID", "demo"}.Concat(fields.Take(2)).ToArray()))
        Return WebClient.Text(browser.Post("Seikyu_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "Seikyu_List.aspx", "sOrgaID", "demo"}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, code As String) As String
        ' The code is searched for the given text and the name is left empty, so the name adds no
        ' condition.
        Return WebClient.Text(browser.Post("Seikyu_List.aspx", "Search", "Seikyu_Search.aspx", "sOrgaID", "demo", "sSeikyuCode", code, "sSeikyuName", ""))
    End Function

    <Fact>
    Public Sub ProductionSideRegistersEditsAndDeletesBillingCodesOfTheChosenOrganization()
        Dim browser As WebClient = Seisaku()
        ' The menu link SelectOrga.aspx?md=4 leads to the billing search. Choosing demo there
        ' carries sOrgaID into the search page as a field.
        Assert.Contains("href=""SelectOrga.aspx?md=4""", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        Assert.Contains("action=""Seikyu_search.aspx""", WebClient.Text(browser.GetPage("SelectOrga.aspx?md=4")))
        Dim search As String = WebClient.Text(browser.Post("Seikyu_search.aspx", "sOrgaID", "demo"))
        Assert.Contains("name=""sOrgaID"" value=""demo""", search)

        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sSeikyuCode", "T34A", "sSeikyuName", "本社T34", "lSort", "1"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sSeikyuCode", "T34B", "sSeikyuName", "支店T34", "lSort", "2"))
        Assert.Contains("value=""支店T34""", WebClient.Text(browser.Post("Seikyu_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sSeikyuCode", "T34B")))
        ' The update renames T34B and moves its sort value from 2 to 3.
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "sSeikyuCode", "T34B", "sSeikyuName", "大阪支店T34", "lSort", "3"))
        ' After T34A is deleted, the list searched on T34 shows the renamed branch but not 本社T34.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("Seikyu_Delete.aspx", "sOrgaID", "demo", "sSeikyuCode", "T34A", "backPage", "Seikyu_List.aspx")))

        Dim listed As String = List(browser, "T34")
        Assert.Contains("大阪支店T34", listed)
        Assert.DoesNotContain("本社T34", listed)
    End Sub

    <Fact>
    Public Sub RegisterWithoutNameIsRefusedAndOffersToEditAgain()
        Dim browser As WebClient = Seisaku()
        ' An empty name is refused with the required-field message, and the result page offers a
        ' form to edit again.
        Dim result As String = Register(browser, "I", "sSeikyuCode", "T34E", "sSeikyuName", "", "lSort", "1")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("必須項目が入力されていません。", result)
        Assert.Contains("action=""Seikyu_Edit.aspx""", result)
        Assert.DoesNotContain(">T34E<", List(browser, "T34E"))
        ' A delete with an empty code is refused with the "cannot delete" message.
        Assert.Contains("このデータは削除できません。", WebClient.Text(browser.Post("Seikyu_Delete.aspx", "sOrgaID", "demo", "sSeikyuCode", "")))
    End Sub

    <Fact>
    Public Sub EmployeesOfAnOrganizationAreSentAway()
        ' An employee of an organization gets 302 Found instead of the page, and the redirect
        ' carries the Common_Msg_Err004 key.
        Dim response = SignedIn().Post("Seikyu_Search.aspx", "sOrgaID", "demo")
        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("Common_Msg_Err004", response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub ExportWritesTheChosenOrganizationsCodesAndLeadsBackToIt()
        ' The export on S34X is expected to find one existing row (name 出力T34, sort 9). The result
        ' page keeps demo as a field so the user can return to that organization.
        Dim page As String = WebClient.Text(Seisaku().Post("Seikyu_Export.aspx", "Search", "Seikyu_Search.aspx", "sOrgaID", "demo", "sSeikyuCode", "S34X", "backPage", "Seikyu_List.aspx"))
        Assert.Contains("件数: 1", page)
        Assert.Contains("name=""sOrgaID"" value=""demo""", page)
        Dim csv As String = ExportedFile(page)
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,sSeikyuCode,sSeikyuName,lSort", csv)
        Assert.Contains("""demo"",""S34X"",""出力T34"",""9""", csv)
    End Sub

    ''' <summary>The names and values of the hidden fields of the page's form frmRefresh, which the import page posts to ask again.</summary>
    Private Shared Function RefreshFields(page As String) As String()
        Dim form As String = Regex.Match(page, "<form name=""frmRefresh""(.*?)</form>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(form, "name=""([^""]+)"" value=""([^""]*)""").Cast(Of Match).SelectMany(Function(m) {m.Groups(1).Value, m.Groups(2).Value}).ToArray()
    End Function

    <Fact>
    Public Sub ImportRegistersTheFileAndLeadsBackToTheChosenOrganization()
        Dim browser As WebClient = Seisaku()
        Dim header As String = "sOrgaID,sSeikyuCode,sSeikyuName,lSort" & vbCrLf
        ' The file is sent as UTF-8 without a byte order mark, with demo as the chosen
        ' organization.
        Dim page As String = WebClient.Text(browser.PostFile("Seikyu_Import.aspx", "userfile", "seikyu.csv",
            New Text.UTF8Encoding(False).GetBytes(header & "demo,T34I1,名古屋T34,1" & vbCrLf & "demo,T34I2,福岡T34,2" & vbCrLf), "sOrgaID", "demo"))
        ' Polls up to 100 times, 300 ms apart (about 30 s in all), while the page still holds the
        ' unfinished-state script test, posting the frmRefresh fields each time. If the import is
        ' still running after that, the assertion below fails.
        For i As Integer = 1 To 100
            If Not page.Contains("if (""False"" != ""True"")") Then Exit For
            Threading.Thread.Sleep(300)
            page = WebClient.Text(browser.Post("Seikyu_Import.aspx", RefreshFields(page)))
        Next
        Assert.Contains("取込処理が完了しました。", page)
        ' The finished page leads back to the search with sOrgaID=demo in the query string.
        Assert.Contains("action=""Seikyu_Search.aspx?sOrgaID=demo""", page)
        Assert.Contains("名古屋T34", List(browser, "T34I1"))
        Assert.Contains("福岡T34", List(browser, "T34I2"))
    End Sub

    <Fact>
    Public Sub ImportRefusesAFileWithRowsOfAnotherOrganization()
        Dim browser As WebClient = Seisaku()
        Dim page As String = WebClient.Text(browser.PostFile("Seikyu_Import.aspx", "userfile", "seikyu.csv",
            New Text.UTF8Encoding(False).GetBytes("sOrgaID,sSeikyuCode,sSeikyuName,lSort" & vbCrLf & "demo,T34I3,仙台T34,1" & vbCrLf & "ldap,T34I4,札幌T34,2" & vbCrLf), "sOrgaID", "demo"))
        ' The ldap row is the second data row, so the message names row 2. The demo row of the
        ' same file is not stored either, which shows that the whole file is refused.
        Assert.Contains("2行目：ログイン中の企業と異なる企業IDのデータは取り込めません。", page)
        Assert.DoesNotContain("仙台T34", List(browser, "T34I3"))
    End Sub

    ''' <summary>
    ''' Runs the check with "0" as the signed-in organization, on a complete row in organization
    ''' demo.
    ''' </summary>
    Private Shared Function CheckMessage(ParamArray values As String()) As String
        Return RegisterCheckMessage(tblSeikyu.tableName, "0",
            {"sOrgaID", "demo", "sSeikyuCode", "C34", "sSeikyuName", "名", "lSort", "0"}, values)
    End Function

    <Fact>
    Public Sub CheckPassesACompleteRow()
        Assert.Equal("", CheckMessage())
    End Sub

    ''' <summary>
    ''' An empty name gives Err006, a space in the code Err015, a comma Err104, full-width
    ''' characters Err016, and a non-numeric sort ImportLog_msg002. Each message also names the
    ''' column.
    ''' </summary>
    <Theory>
    <InlineData("sSeikyuName", "", "%DataCheck_Msg_Err006%")>
    <InlineData("sSeikyuCode", "C 34", "%DataCheck_Msg_Err015%")>
    <InlineData("sSeikyuCode", "C,34", "%DataCheck_Msg_Err104%")>
    <InlineData("sSeikyuCode", "Ｃ３４", "%DataCheck_Msg_Err016%")>
    <InlineData("lSort", "x", "%ImportLog_msg002%")>
    Public Sub CheckRefusesARowWithAWrongValue(column As String, value As String, expected As String)
        Dim message As String = CheckMessage(column, value)
        Assert.Contains(expected, message)
        Assert.Contains(column, message)
    End Sub

    <Fact>
    Public Sub ListSearchesCodeAndNameByPartAndTheOrganizationExactly()
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblSeikyu.tableName)
        ' The session is organization "0" but the search form chooses demo. The clause must use
        ' demo exactly, match the code by part, and leave out the empty name.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "0"}}, New Dictionary(Of String, String) From {{"sOrgaID", "0"}},
                        New Dictionary(Of String, String) From {{"Search", "Seikyu_Search.aspx"}, {"sOrgaID", "demo"}, {"sSeikyuCode", "K1"}, {"sSeikyuName", ""}})
        Dim where As String = check.createPageWhere(New clsDataTable(tblSeikyu.tableName, connection))
        connection.DBClose()
        Assert.Contains("sSeikyuCode LIKE N'%K1%'", where)
        Assert.Contains("sOrgaID = N'demo'", where)
        Assert.DoesNotContain("sSeikyuName", where)
    End Sub
End Class
