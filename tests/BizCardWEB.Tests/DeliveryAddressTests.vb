''' <summary>The delivery addresses (tblHaiso) of an organization, kept by the production side.</summary>
Public Class DeliveryAddressTests

    ''' <summary>The production side signed in, with demo chosen on the organization page for the delivery master.</summary>
    Private Shared Function ProductionSideOnDemo() As WebClient
        ' The production side signs in to organization "0".
        Dim browser As WebClient = SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        ' SelectOrga.aspx?md=3 must lead to the delivery search. The search keeps demo in a hidden
        ' field and links back to SelectOrga.aspx?md=3.
        Assert.Contains("action=""Haiso_search.aspx""", WebClient.Text(browser.GetPage("SelectOrga.aspx?md=3")))
        Dim search As String = WebClient.Text(browser.Post("Haiso_search.aspx", "sOrgaID", "demo"))
        Assert.Contains("action=""Haiso_List.aspx""", search)
        Assert.Contains("name=""sOrgaID"" value=""demo""", search)
        Assert.Contains("location.href = ""SelectOrga.aspx?md=3""", search)
        Return browser
    End Function

    ''' <summary>
    ''' fields(1) is read as the code, so callers must put the sHaisoCode pair first. The edit page
    ''' is opened with the same mode only to obtain the Token for the register post.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("Haiso_Edit.aspx", "Edit_Mode", mode, "backPage", "Haiso_List.aspx", "sOrgaID", "demo", "sHaisoCode", fields(1)))
        ' The register post sends the token, the mode, demo and lSort 0, followed by the caller's
        ' pairs.
        Return WebClient.Text(browser.Post("Haiso_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "Haiso_List.aspx", "sOrgaID", "demo", "lSort", "0"}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, code As String) As String
        Return WebClient.Text(browser.Post("Haiso_List.aspx", "Search", "Haiso_search.aspx", "sOrgaID", "demo", "sHaisoCode", code))
    End Function

    <Fact>
    Public Sub ProductionSideRegistersEditsAndDeletesAnOrganizationsDeliveryAddresses()
        Dim browser As WebClient = ProductionSideOnDemo()
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sHaisoCode", "T22A", "sHaisoName", "本社窓口T22", "sYubin", "100-0001", "sAdd1", "千代田区1-1"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sHaisoCode", "T22B", "sHaisoName", "大阪倉庫T22", "sAdd1", "北区2-2"))

        ' Opening T22B with mode U shows the name stored at registration, before it is changed.
        Assert.Contains("value=""大阪倉庫T22""", WebClient.Text(browser.Post("Haiso_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sHaisoCode", "T22B")))
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "sHaisoCode", "T22B", "sHaisoName", "大阪第二倉庫T22", "sAdd1", "北区2-2"))
        Dim listed As String = List(browser, "T22")
        Assert.Contains("本社窓口T22", listed)
        Assert.Contains("大阪第二倉庫T22", listed)

        Dim script As String
        ' The script is fetched with a plain HttpClient, without the signed-in session. After the
        ' update it already holds the new name.
        Using client As New Net.Http.HttpClient()
            script = client.GetStringAsync(New Uri(New Uri(WebClient.BaseUrl), "/js/demo/demo_Haiso.js")).Result
        End Using
        Assert.Contains("haisoName = ""大阪第二倉庫T22"";", script)
        Assert.Contains("function HaisoChange(index)", script)

        ' A delete is keyed only by organization and code. The other address stays listed.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("Haiso_Delete.aspx", "sOrgaID", "demo", "sHaisoCode", "T22A")))
        listed = List(browser, "T22")
        Assert.DoesNotContain("本社窓口T22", listed)
        Assert.Contains("大阪第二倉庫T22", listed)
    End Sub

    <Fact>
    Public Sub CustomerOrganizationCannotOpenTheMaster()
        ' A customer organization posting to the search is redirected to ErrPage.
        Assert.Contains("ErrPage.aspx", SignedIn().Post("Haiso_search.aspx", "sOrgaID", "demo").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub CodeWithASpaceIsRefused()
        ' A code containing a space fails registration, and the page gives both the failure
        ' message and the reason.
        Dim result As String = Register(ProductionSideOnDemo(), "I", "sHaisoCode", "T22 E", "sHaisoName", "誤りT22")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("空白は使用できません。", result)
    End Sub

    <Fact>
    Public Sub ExportWritesTheOrganizationsSearchedAddresses()
        ' Only code T22X is searched, and the export page reports a count of 1.
        Dim page As String = WebClient.Text(ProductionSideOnDemo().Post("Haiso_Export.aspx", "Search", "Haiso_search.aspx", "sOrgaID", "demo", "sHaisoCode", "T22X"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The CSV starts with the header line followed by CRLF. Values are quoted.
        Assert.Contains("sOrgaID,sHaisoCode,sHaisoName,lHaisoType,sSendName,sYubin,sAdd1,sAdd2,sAdd3,sTel,lSort" & vbCrLf, csv)
        Assert.Contains("""demo"",""T22X"",""出力倉庫T22""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersTheOrganizationsAddressesAndRefusesAnotherOrganizations()
        Dim browser As WebClient = ProductionSideOnDemo()
        Dim header As String = "sOrgaID,sHaisoCode,sHaisoName,lHaisoType,sSendName,sYubin,sAdd1,sAdd2,sAdd3,sTel,lSort"
        Dim refused As String = WebClient.Text(browser.PostFile("Haiso_Import.aspx", "userfile", "haiso.csv", Text.Encoding.UTF8.GetBytes(header & vbCrLf & "other,T22I9,他社T22,0,,,,,,,5" & vbCrLf), "sOrgaID", "demo"))
        Assert.Contains("1行目：ログイン中の企業と異なる企業IDのデータは取り込めません。", refused)

        Dim page As String = WebClient.Text(browser.PostFile("Haiso_Import.aspx", "userfile", "haiso.csv", Text.Encoding.UTF8.GetBytes(header & vbCrLf &
            "demo,T22I1,名古屋倉庫T22,0,物流課,460-0001,中区3-3,,,052-111-1111,3" & vbCrLf & "demo,T22I2,福岡倉庫T22,0,,812-0001,博多区4-4,,,,4" & vbCrLf), "sOrgaID", "demo"))
        ' The file name comes from the first answer's hidden field. The page is re-posted with
        ' isSecond true up to 100 times, 300 ms apart (about 30 s), until the completion message
        ' appears.
        Dim file As String = Text.RegularExpressions.Regex.Match(page, "name=""fileName"" value=""([^""]*)""").Groups(1).Value
        For i As Integer = 1 To 100
            If page.Contains("取込処理が完了しました。") Then Exit For
            Threading.Thread.Sleep(300)
            page = WebClient.Text(browser.Post("Haiso_Import.aspx", "isSecond", "true", "fileName", file, "sOrgaID", "demo"))
        Next
        Assert.Contains("取込処理が完了しました。", page)
        Assert.Contains("名古屋倉庫T22", List(browser, "T22I1"))
        Assert.Contains("福岡倉庫T22", List(browser, "T22I2"))
    End Sub

    Private Shared Function CheckMessage(column As String, value As String) As String
        Dim connection As clsDBConnection = OpenDatabase()
        Dim table As New clsDataTable(tblHaiso.tableName, connection)
        ' Every base value passes the check, so the one column changed next decides the message.
        Dim row As Dictionary(Of String, String) = RowOf(table, {"sOrgaID", "demo", "sHaisoCode", "C22", "sHaisoName", "名", "lHaisoType", "0", "lSort", "1", "lPrice", "0"})
        row(column) = value
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblHaiso.tableName)
        ' The check is set up with sOrgaID "0" in both dictionaries before registerDataChecklist
        ' runs on the single row.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "0"}}, New Dictionary(Of String, String) From {{"sOrgaID", "0"}})
        Dim message As String = ""
        Dim passed As Boolean = check.registerDataChecklist(New List(Of Dictionary(Of String, String)) From {row}, message, connection, Nothing)
        connection.DBClose()
        ' passed must be true exactly when the message is empty. The message is returned to the
        ' theory.
        Assert.Equal(message = "", passed)
        Return message
    End Function

    <Theory>
    <InlineData("sHaisoCode", "C22-1", "")>
    <InlineData("sHaisoCode", "A B", "%DataCheck_Msg_Err015%")>
    <InlineData("sHaisoCode", "A,B", "%DataCheck_Msg_Err104%")>
    <InlineData("sHaisoCode", "ＡＢ", "%DataCheck_Msg_Err016%")>
    <InlineData("sHaisoCode", "ABCDEFGHIJKLMNOPQRSTU", "%DataCheck_Msg_Err017%")>
    <InlineData("sHaisoName", "12345678901234567890123456789012345678901", "%DataCheck_Msg_Err017%")>
    Public Sub CheckLimitsTheCodeAndTheLengths(column As String, value As String, expected As String)
        Dim message As String = CheckMessage(column, value)
        ' For "C22-1" the message must be exactly empty. Otherwise it must contain the expected
        ' key: Err015 for a space, Err104 for a comma, Err016 for full-width letters, and Err017
        ' for a 21-character code or a 41-character name.
        If expected = "" Then
            Assert.Equal("", message)
        Else
            Assert.Contains(expected, message)
        End If
    End Sub
End Class
