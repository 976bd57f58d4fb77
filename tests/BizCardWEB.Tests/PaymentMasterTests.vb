Imports System.Net

''' <summary>The payment number master (search, list, register, edit, delete, export) and its data check.</summary>
Public Class PaymentMasterTests

    ''' <summary>
    ''' Signs in as kanri01 of organization demo, a user these pages let in.
    ''' </summary>
    Private Function SignedInManager() As WebClient
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "kanri01", "Kanri1234")
        Return browser
    End Function

    <Fact>
    Public Sub ManagerSearchesRegistersEditsExportsAndDeletesPaymentNumbers()
        Dim browser = SignedInManager()
        ' Only checks that the search form renders with its payment number field.
        Assert.Contains("name=""sPaymentNumber""", WebClient.Text(browser.GetPage("PaymentMaster_Search.aspx")))

        ' Inserts sID T29A; the edit page is opened in insert mode with the list as backPage.
        Dim registered = EditAndRegister(browser, "PaymentMaster_Edit.aspx", {"Edit_Mode", "I", "backPage", "PaymentMaster_List.aspx"},
                                         "PaymentMaster_Register.aspx", "Edit_Mode", "I", "sOrgaID", "demo", "sID", "T29A", "sPaymentNumber", "PAY-T29A")
        Assert.Contains("データを正常に登録しました", registered)
        ' The update keeps sID T29A and changes only the payment number. The list must then show
        ' PAY-T29B.
        Dim changed = EditAndRegister(browser, "PaymentMaster_Edit.aspx", {"Edit_Mode", "U", "sOrgaID", "demo", "sID", "T29A"},
                                      "PaymentMaster_Register.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sID", "T29A", "sPaymentNumber", "PAY-T29B")
        Assert.Contains("データを正常に登録しました", changed)

        ' Searching by sID T29A shows the changed number and not the stored row P001, so the
        ' search narrows by sID.
        Dim list = WebClient.Text(browser.Post("PaymentMaster_List.aspx", "Search", "PaymentMaster_Search.aspx", "sID", "T29A"))
        Assert.Contains(">PAY-T29B</td>", list)
        Assert.DoesNotContain("P001", list)

        Dim export = WebClient.Text(browser.Post("PaymentMaster_Export.aspx", "Search", "PaymentMaster_Search.aspx", "sID", "T29A"))
        ' Only checks that the export response names a tblPaymentMaster_ file.
        Assert.Contains("tblPaymentMaster_", export)

        Dim deleted = WebClient.Text(browser.Post("PaymentMaster_Delete.aspx", "sOrgaID", "demo", "sID", "T29A"))
        Assert.Contains("正常に削除されました", deleted)
        ' After the delete, the same search reports that no data was found.
        Assert.Contains("該当するデータがありません", WebClient.Text(browser.Post("PaymentMaster_List.aspx", "Search", "PaymentMaster_Search.aspx", "sID", "T29A")))
    End Sub

    <Fact>
    Public Sub ManagerImportsPaymentNumbersFromACsvFile()
        Dim browser = SignedInManager()
        ' The import's own result page is not checked. The list below is the proof that both
        ' quoted rows were stored.
        ImportAndWait(browser, "PaymentMaster_Import.aspx", "payment.csv",
                      "sOrgaID,sID,sPaymentNumber" & vbCrLf & """demo"",""T29I"",""PAY-T29I""" & vbCrLf & """demo"",""T29J"",""PAY-T29J""" & vbCrLf)
        ' The search on "T29" matches part of the sID, so it lists both T29I and T29J.
        Dim list = WebClient.Text(browser.Post("PaymentMaster_List.aspx", "Search", "PaymentMaster_Search.aspx", "sID", "T29"))
        Assert.Contains(">PAY-T29I</td>", list)
        Assert.Contains(">PAY-T29J</td>", list)
    End Sub

    <Fact>
    Public Sub ARowAnotherSessionDeletedFirstIsNotReportedDeleted()
        Dim browser = SignedInManager()
        EditAndRegister(browser, "PaymentMaster_Edit.aspx", {"Edit_Mode", "I", "backPage", "PaymentMaster_List.aspx"},
                        "PaymentMaster_Register.aspx", "Edit_Mode", "I", "sOrgaID", "demo", "sID", "T29D", "sPaymentNumber", "PAY-T29D")
        ' A second, separate session deletes T29D first, so the row is already gone when the first
        ' session asks.
        Assert.Contains("正常に削除されました", WebClient.Text(SignedInManager().Post("PaymentMaster_Delete.aspx", "sOrgaID", "demo", "sID", "T29D")))

        ' A delete that finds no row answers with the cannot-delete message, not with the success
        ' message.
        Dim deleted = WebClient.Text(browser.Post("PaymentMaster_Delete.aspx", "sOrgaID", "demo", "sID", "T29D"))
        Assert.Contains("このデータは削除できません", deleted)
        Assert.DoesNotContain("正常に削除されました", deleted)
    End Sub

    <Fact>
    Public Sub AnExistingIdIsNotRegisteredTwice()
        Dim browser = SignedInManager()
        ' P001 is already stored, so insert mode refuses it whatever payment number is sent.
        Dim page = EditAndRegister(browser, "PaymentMaster_Edit.aspx", {"Edit_Mode", "I"},
                                   "PaymentMaster_Register.aspx", "Edit_Mode", "I", "sOrgaID", "demo", "sID", "P001", "sPaymentNumber", "PAY-X")
        Assert.Contains("既に登録されています", page)
    End Sub

    <Fact>
    Public Sub TheAdministratorIsSentAwayFromTheSearch()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        ' The redirect is not followed: the status is Found, and the Location header names
        ' Common_Msg_Err002.
        Dim response = browser.GetPage("PaymentMaster_Search.aspx")
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("Common_Msg_Err002", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub CheckRefusesFullWidthIdsCommasAndAnotherOrganization()
        ' Three rows break one rule each: a full-width sID gives Err016, a comma in the number
        ' gives Err104, and another organization gives Err005 with the expected organization in
        ' parentheses. The row-number prefixes tie each message to its row.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sID", "Ｐ１"}, {"sPaymentNumber", "1"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sID", "P2"}, {"sPaymentNumber", "1,2"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "other"}, {"sID", "P3"}, {"sPaymentNumber", "3"}}}
        Dim errMSG As String = ""

        Assert.False(Check("tblPaymentMaster", "demo").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("1%DataCheck_str_RowNum%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err016%", errMSG)
        Assert.Contains("2%DataCheck_str_RowNum%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err104%", errMSG)
        Assert.Contains("3%DataCheck_str_RowNum%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err005%(demo)", errMSG)
    End Sub

    <Fact>
    Public Sub CheckPassesHalfWidthRowsOfTheOwnOrganization()
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "DEMO"}, {"sID", "P9"}, {"sPaymentNumber", "PAY-9"}}}
        Dim errMSG As String = ""

        ' errMSG is the assert's message, so a failure shows what the check reported.
        Assert.True(Check("tblPaymentMaster", "demo").registerDataChecklist(rows, errMSG, Nothing, Nothing), errMSG)
    End Sub
End Class
