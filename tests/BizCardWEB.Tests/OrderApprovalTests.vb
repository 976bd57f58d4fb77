''' <summary>
''' An approver finds the pending cards of the group, approves one, rejects another, and an
''' applicant cancels an application (Order_SearchMSD, Order_ListMSD, Order_InfomationConfirm,
''' Order_ApprovalMSD, Order_RejectOrCancel), with the refusals these pages check. The cards are the
''' seeded ones of hanbai's group K2 (approver boss02, employees tanaka01 and ito01).
''' </summary>
Public Class OrderApprovalTests

    ''' <summary>boss02's list of pending cards, searched as the search page's form sends it.</summary>
    Private Shared Function PendingList(browser As WebClient) As String
        Dim search As String = WebClient.Text(browser.GetPage("Order_SearchMSD.aspx"))
        Assert.Contains("<form name=""frm"" action=""Order_ListMSD.aspx""", search)
        Return WebClient.Text(browser.Post("Order_ListMSD.aspx", FormFields(search, "frm", "lvCheck", "")))
    End Function

    ''' <summary>The confirmation of one listed card, posted as the list's EditProcMulti posts it.</summary>
    Private Shared Function Confirm(browser As WebClient, list As String, mode As String, syainNo As String, meishiNo As String) As String
        Dim row = RowFields(list, syainNo, meishiNo)
        Return WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", "mode", mode, "backPage", "Order_ListMSD.aspx",
                                           "backPage_search", "Order_ListMSD.aspx", "Search_OrderStatus", "1",
                                           "sOrgaID", row("sOrgaID"), "sSyainNo", row("sSyainNo"), "sMeishiNo", row("sMeishiNo"),
                                           "lKigawari", row("lKigawari"), "lOrderStatus", row("lOrderStatus"),
                                           "lMoskmNum", row("lMoskmNum"), "sBikoHacchu", row("sBikoHacchu")))
    End Function

    <Fact>
    Public Sub ApproverApprovesOnePendingCardAndRejectsAnother()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "boss02", "Admin1234")
        Dim list As String = PendingList(browser)
        Assert.Contains(">tanaka01<", list)
        Assert.DoesNotContain(">sato01<", list)
        Assert.DoesNotMatch(Unreplaced, Shown(list))

        ' approve tanaka01's card 1: the order goes into the history and the owner is told
        Dim page As String = Confirm(browser, list, "approval", "tanaka01", "1")
        Assert.Contains("ApplyProc('approval')", page)
        Assert.DoesNotMatch(Unreplaced, Shown(page))
        page = WebClient.Text(browser.Post("Order_ApprovalMSD.aspx", FormFields(page, "frm", "mode", "approval")))
        Assert.Contains("承認しました。", page)
        Assert.Equal("0", DbValue("select lOrderStatus from MSK where sOrgaID='hanbai' and sSyainNo='tanaka01' and sMeishiNo='1'"))
        Assert.Equal("1", DbValue("select count(*) from RRK_EX where sOrgaID='hanbai' and sSyainNo='tanaka01' and sMeishiNo='1' and sApp_SyainNo='boss02' and dMoskmDate > '2025-01-01'"))
        Assert.Contains("大野 部長 (boss02) さんが次の名刺の注文を承認しました。", LastMailTo("tanaka01@localhost"))
        Assert.Contains("名刺の注文データ[販売株式会社]", LastMailTo("order-hanbai@localhost"))

        ' reject card 2 with a reason: the card is back to a draft and the owner gets the reason
        page = Confirm(browser, PendingList(browser), "reject", "tanaka01", "2")
        Assert.Contains("ApplyProc('reject')", page)
        Assert.Contains("NAME=""sBikoHacchu_text""", page)
        page = WebClient.Text(browser.Post("Order_RejectOrCancel.aspx", FormFields(page, "frm", "mode", "reject", "sBikoHacchu", "役職を直してください")))
        Assert.Contains("名刺申請の却下", page)
        Assert.Equal("0", DbValue("select lOrderStatus from MSK where sOrgaID='hanbai' and sSyainNo='tanaka01' and sMeishiNo='2'"))
        Assert.Equal("", DbValue("select sShinseiSyainNo from MSK where sOrgaID='hanbai' and sSyainNo='tanaka01' and sMeishiNo='2'"))
        Dim mail As String = LastMailTo("tanaka01@localhost")
        Assert.Contains("名刺の申請が却下されました", mail)
        Assert.Contains("却下の理由: 役職を直してください", mail)
        Assert.Contains("処理者: 大野 部長 (boss02)", mail)
    End Sub

    <Fact>
    Public Sub ApplicantCancelsTheApplicationAndTheApproverIsTold()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "ito01", "User1234")
        Dim page As String = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", "mode", "cancel", "backPage", "Edit_ListMSD.aspx",
                                                         "sOrgaID", Encrypt("hanbai"), "sSyainNo", Encrypt("ito01"), "sMeishiNo", Encrypt("1"),
                                                         "lKigawari", Encrypt("0"), "lOrderStatus", "1", "lMoskmNum", "100"))
        Assert.Contains("ApplyProc('cancel')", page)
        page = WebClient.Text(browser.Post("Order_RejectOrCancel.aspx", FormFields(page, "frm", "mode", "cancel", "sBikoHacchu", "部数を変えます")))
        Assert.Contains("名刺申請の取消", page)
        Assert.Equal("0", DbValue("select lOrderStatus from MSK where sOrgaID='hanbai' and sSyainNo='ito01' and sMeishiNo='1'"))
        Assert.Contains("取消の理由: 部数を変えます", LastMailTo("boss02@localhost"))
    End Sub

    <Fact>
    Public Sub ConfirmationRefusesCardsWhoseStatusChangedSinceTheSearch()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "boss02", "Admin1234")
        ' the list was searched for applied cards (1), but the card posted is no longer applied (0)
        Dim answer = browser.Post("Order_InfomationConfirm.aspx", "mode", "approval", "Search_OrderStatus", "1",
                                  "sOrgaID", Encrypt("hanbai"), "sSyainNo", Encrypt("tanaka01"), "sMeishiNo", Encrypt("2"),
                                  "lKigawari", Encrypt("0"), "lOrderStatus", "0")
        Assert.Equal(Net.HttpStatusCode.Found, answer.StatusCode)
        Assert.Contains("ステータスが変更されたデータがあります", browser.Follow(answer))
    End Sub

    <Fact>
    Public Sub ListScriptChecksTheDeliveryCodeOfEachCheckedCardWithWhatItUses()
        ' demo keeps delivery codes (iHaiso 1): the inserted check reads rowNum and adds to errMSG through check_Haiso
        Dim list As String = PendingList(SignedIn("demo", "demo", "kacho01", "Shonin1234"))
        Dim script As String = list.Substring(list.IndexOf("function EditProcMulti("))
        Assert.InRange(script.IndexOf("var rowNum = chkCnt[r];"), script.IndexOf("var errMSG = "), script.IndexOf("[rowNum].value"))
        Assert.Contains("errMSG += check_Haiso(", script)
        Assert.Contains("function check_Haiso(haisoCode)", list)
    End Sub

    <Fact>
    Public Sub AgencyApproverConditionKeepsEachCardWithItsOwner()
        ' with the agency approver condition (Dratatia.DratatiaAgency 1), boss02 of group K2 also gets a K1 card naming him approver, once
        Dim check As New DataCheck_MSD()
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "hanbai"}, {"sSyainNo", "boss02"}, {"iCompetence", "1"}, {"sKanriID", "K2"}},
                        New Dictionary(Of String, String) From {{"sOrgaID", "hanbai"}, {"iGaikinFlg", "0"}}, New Dictionary(Of String, String))
        Dim where As String = OnChangedSettings("<DratatiaAgency>ON<", "<DratatiaAgency>1<", Function() check.admWhere(Nothing))
        Dim connection As clsDBConnection = OpenDatabase()
        Dim table As New Data.DataTable()
        table.Columns.Add("n")
        connection.DBBeginTransaction()
        Try
            connection.QueryExecute("update MSK set sShoninSyainNo='boss02' where sOrgaID='hanbai' and sSyainNo='suzuki01' and sMeishiNo='2'", False)
            connection.QueryExecuteReader("select count(*) as n from MSD, ADM where MSD.sSyainNo='suzuki01' and MSD.sMeishiNo='2' and " & where, table, Nothing, False)
        Finally
            connection.DBRollBack()
        End Try
        Assert.Equal("1", table.Rows(0)("n").ToString())
    End Sub

    <Fact>
    Public Sub EmployeesCannotOpenTheApprovalPages()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "tanaka01", "User1234")
        For Each page As String In {"Order_SearchMSD.aspx", "Order_ListMSD.aspx"}
            Dim answer = browser.Post(page, "Search", "Order_SearchMSD.aspx", "lOrderStatus", "1")
            Assert.Equal(Net.HttpStatusCode.Found, answer.StatusCode)
            Assert.Contains("ErrPage.aspx?msg=%25Common_Msg_Err002%25", answer.Headers.Location.ToString())
        Next
    End Sub
End Class
