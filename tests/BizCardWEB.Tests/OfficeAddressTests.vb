Imports System.Text.RegularExpressions

''' <summary>The office-code addresses (tblADMlinkADR) that users' cards link to, of the signed-in organization
''' (office, whose lADMNewADDLink offers them on the menu).</summary>
Public Class OfficeAddressTests

    Private Shared Function Administrator() As WebClient
        Return SignedIn("office", "demo", "ofcadmin", "Admin1234")
    End Function

    Private Shared Function Register(browser As WebClient, mode As String, ParamArray fields As String()) As String
        ' fields(1) is taken as the office code, so callers must pass sOfficeCode as the first
        ' pair.
        Dim edit As String = WebClient.Text(browser.Post("ADMlinkADR_Edit.aspx", "Edit_Mode", mode, "backPage", "ADMlinkADR_List.aspx", "sOrgaID", "office", "sOfficeCode", fields(1)))
        ' The fixed pairs come first and the caller's pairs are appended after them.
        Return WebClient.Text(browser.Post("ADMlinkADR_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "ADMlinkADR_List.aspx", "sOrgaID", "office"}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, officeCode As String) As String
        Return WebClient.Text(browser.Post("ADMlinkADR_List.aspx", "Search", "ADMlinkADR_Search.aspx", "sOfficeCode", officeCode))
    End Function

    <Fact>
    Public Sub AdministratorRegistersEditsAndDeletesOfficeAddresses()
        ' The default demo administrator's menu has no link to this master, while office's menu
        ' offers it.
        Assert.DoesNotContain("ADMlinkADR_Search.aspx", WebClient.Text(SignedIn().GetPage("MenuOrderSystem.aspx")))
        Dim browser As WebClient = Administrator()
        Dim link As Match = Regex.Match(WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")), "<a href=""([^""]+)""><h4 class="""">オフィスコードマスタ</h4>")
        Assert.True(link.Success, "the menu offers no office-code addresses")
        Assert.Contains("action=""ADMlinkADR_List.aspx""", WebClient.Text(browser.GetPage(link.Groups(1).Value)))
        ' The first insert sets only the first set of Japanese address fields. The second also
        ' sets an sU_ field.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sOfficeCode", "T17A", "sAddressNm1", "本社T17", "sYubin1", "100-0001"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sOfficeCode", "T17B", "sAddressNm1", "大阪T17", "sU_AddressNm1", "Osaka"))

        ' Opening T17B in update mode shows the stored name before it is changed.
        Assert.Contains("value=""大阪T17""", WebClient.Text(browser.Post("ADMlinkADR_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "office", "sOfficeCode", "T17B")))
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "sOfficeCode", "T17B", "sAddressNm1", "大阪支社T17", "sU_AddressNm1", "Osaka"))

        ' Searching "T17" lists both T17A and T17B, so the test needs the search to match them
        ' both.
        Dim listed As String = List(browser, "T17")
        Assert.Contains("本社T17", listed)
        Assert.Contains("大阪支社T17", listed)

        ' A delete names only the organization and the office code.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("ADMlinkADR_Delete.aspx", "sOrgaID", "office", "sOfficeCode", "T17A")))
        listed = List(browser, "T17")
        Assert.DoesNotContain("本社T17", listed)
        Assert.Contains("大阪支社T17", listed)
    End Sub

    <Fact>
    Public Sub OfficeCodeInFullWidthIsRefused()
        ' A full-width office code is refused with both the failure message and the half-width
        ' message.
        Dim result As String = Register(Administrator(), "I", "sOfficeCode", "Ｔ１７", "sAddressNm1", "全角T17")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("半角文字で入力してください。", result)
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedAddressesToTheConfiguredFileKind()
        ' The export expects exactly one stored address with code T17X, which this test does not
        ' create.
        Dim page As String = WebClient.Text(Administrator().Post("ADMlinkADR_Export.aspx", "Search", "ADMlinkADR_Search.aspx", "sOfficeCode", "T17X"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The export header lists the columns in this order, and each value is quoted.
        Assert.Contains("sOrgaID,sOfficeCode,sAddressNm1,sYubin1,sAddressA1,sAddressB1,sTelA1,sTelB1,sU_AddressNm1,", csv)
        Assert.Contains("""office"",""T17X"",""出力T17""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersTheAddressesOfTheUploadedFile()
        Dim browser As WebClient = Administrator()
        Dim header As String = "sOrgaID,sOfficeCode,sAddressNm1,sYubin1,sAddressA1,sAddressB1,sTelA1,sTelB1,sU_AddressNm1,sU_Yubin1,sU_AddressA1,sU_AddressB1,sU_TelA1,sU_TelB1"
        ' Empty fields stay as bare commas, so every row has as many columns as the header.
        Dim page As String = ImportAndWait(browser, "ADMlinkADR_Import.aspx", "alk.csv", header & vbCrLf &
            "office,T17I1,名古屋T17,460-0001,名古屋市中区,,052-111-1111,,,,,,," & vbCrLf &
            "office,T17I2,福岡T17,812-0001,福岡市博多区,,,,Fukuoka,,,,," & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        Assert.Contains("名古屋T17", List(browser, "T17I1"))
        Assert.Contains("福岡T17", List(browser, "T17I2"))

        ' A file whose header has sYubin2 is refused with the column-not-allowed message.
        page = ImportAndWait(browser, "ADMlinkADR_Import.aspx", "alk.csv", "sOrgaID,sOfficeCode,sAddressNm1,sYubin2" & vbCrLf & "office,T17I3,誤りT17,100-0002" & vbCrLf)
        Assert.Contains("この列には値を入力できません。", page)
    End Sub

    Private Shared Function CheckMessage(ParamArray values As String()) As String
        Dim connection As clsDBConnection = OpenDatabase()
        ' The base row is demo's C17 with print side 0 and a one-character name. Each pair given
        ' replaces a column or adds one, so "sAddressNm2","x" adds a second-set field.
        Dim row As New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sOfficeCode", "C17"}, {"lPrintSide", "0"}, {"sAddressNm1", "名"}}
        For i As Integer = 0 To values.Length - 1 Step 2
            row(values(i)) = values(i + 1)
        Next
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblADMlinkADR.tableName)
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}})
        Dim message As String = ""
        Dim passed As Boolean = check.registerDataChecklist(New List(Of Dictionary(Of String, String)) From {row}, message, connection, Nothing)
        connection.DBClose()
        ' The check must fail exactly when it leaves a message.
        Assert.Equal(message = "", passed)
        Return message
    End Function

    <Fact>
    Public Sub CheckPassesAnAddressWithTheFirstSetOfFields()
        Assert.Equal("", CheckMessage("sYubin1", "100-0001", "sU_AddressNm1", "HQ"))
    End Sub

    ''' <summary>
    ''' Each case changes one column and expects the message key in its %...% form. The cases are a
    ''' comma or full-width letters in the code, print side 2 or empty, a filled second-set name,
    ''' and a pipe in the name.
    ''' </summary>
    <Theory>
    <InlineData("sOfficeCode", "A,B", "%DataCheck_Msg_Err104%")>
    <InlineData("sOfficeCode", "ＡＢ", "%DataCheck_Msg_Err016%")>
    <InlineData("lPrintSide", "2", "%DataCheck_Msg_Err111%")>
    <InlineData("lPrintSide", "", "%DataCheck_Msg_Err006%")>
    <InlineData("sAddressNm2", "x", "%DataCheck_Msg_Err128%")>
    <InlineData("sAddressNm1", "a|b", "%Common_Msg_alert013%")>
    Public Sub CheckRefusesAWrongAddress(column As String, value As String, expected As String)
        Assert.Contains(expected, CheckMessage(column, value))
    End Sub
End Class
