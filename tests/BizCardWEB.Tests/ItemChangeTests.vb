''' <summary>Item changes across chosen cards (search, the transposed card list with its input form, the change).</summary>
Public Class ItemChangeTests

    ''' <summary>
    ''' Signs in as an administrator of organization mst, who may use the item change.
    ''' </summary>
    Private Function SignedInAdministrator() As WebClient
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstadmin", "Mstadmin1")
        Return browser
    End Function

    <Fact>
    Public Sub AdministratorFindsCardsAndChangesAnItemOnAllOfThem()
        Dim browser = SignedInAdministrator()
        Dim search = WebClient.Text(browser.GetPage("ItemChange_Search.aspx"))
        Assert.Contains("name=""selMSD1""", search)
        ' The search form offers both card selection and the lKigawari filter.
        Assert.Contains("NAME=""lKigawari""", search)

        ' The sSyainNo value mst0 is expected to match two cards, one checkbox per card, namely
        ' mst01 and mst02, which are changed below.
        Dim list = WebClient.Text(browser.Post("ItemChange_List.aspx", "Search", "ItemChange_Search.aspx", "sSyainNo", "mst0", "lKigawari", "-1"))
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(list, "name=""chkSentaku""").Count)
        ' The transposed list carries input fields with two prefixes, o_ and u_, one input per
        ' item.
        Assert.Contains("name=""o_sYakuNm1""", list)
        Assert.Contains("name=""u_sFree1""", list)
        Assert.Contains("{ text: '201.", list)

        ' The card keys are sent as parallel comma lists, with one position per card, so the n-th
        ' entry of every list must belong to the same card. The empty o_ and u_ fields are posted
        ' along with the two filled ones.
        Dim result = WebClient.Text(browser.Post("ItemChange_Register.aspx", "sOrgaIDList", "mst,mst", "sSyainNoList", "mst01,mst02", "sMeishiNoList", "1,1",
                                                 "lPrintSideList", "0,0", "lKigawariList", "0,0", "space", "false", "NC_PROCFLG", "0",
                                                 "o_lPatternID", "", "o_sKaisyaNm", "", "o_sBusyoNm1", "", "o_sYakuNm1", "T24role", "u_lPatternID", "", "u_sFree1", "T24message"))
        Assert.Contains("項目の一括変更が完了しました", result)

        list = WebClient.Text(browser.Post("ItemChange_List.aspx", "Search", "ItemChange_Search.aspx", "sSyainNo", "mst0", "lKigawari", "-1"))
        ' The new role shows once for each of the two cards.
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(list, ">T24role<").Count)
        Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(list, ">T24message<").Count)
        ' A department value still shows as numeric character references, although o_sBusyoNm1 was
        ' posted empty.
        Assert.Contains("&#21942;&#26989;&#37096;", list)
    End Sub

    <Fact>
    Public Sub EditButtonOpensTheCardInTheEditPage()
        Dim browser = SignedInAdministrator()
        Dim list = WebClient.Text(browser.Post("ItemChange_List.aspx", "Search", "ItemChange_Search.aspx", "sSyainNo", "mst01", "lKigawari", "-1"))
        ' the values the row's pencil button hands to editMSD, which puts them into the form frmEdit
        Dim args = System.Text.RegularExpressions.Regex.Match(list, "editMSD\('([^']*)','([^']*)','([^']*)','([^']*)','([^']*)','([^']*)'\)").Groups
        ' Posts the frmEdit form of the list page with the six captured values under the names
        ' that editMSD fills in.
        Dim edit = WebClient.Text(browser.Post("Edit.aspx", FormFields(list, "frmEdit", "sOrgaID", args(1).Value, "sSyainNo", args(2).Value,
                                              "sMeishiNo", args(3).Value, "lNewOrOld", args(4).Value, "lKigawari", args(5).Value, "lPrintSide", args(6).Value)))
        Assert.Contains("var default_sNameSei = ""青木"";", edit)
        ' The edit page's back form returns to the item change list.
        Assert.Contains("<form name=""frmBack"" action=""ItemChange_List.aspx""", edit)
    End Sub

    <Fact>
    Public Sub ACardThatIsNotThereIsNotChanged()
        ' A key that names no card is reported as a failure to read the card to update.
        Dim result = WebClient.Text(SignedInAdministrator().Post("ItemChange_Register.aspx", "sOrgaIDList", "mst", "sSyainNoList", "nosuch", "sMeishiNoList", "1",
                                                                  "lPrintSideList", "0", "lKigawariList", "0", "space", "false", "NC_PROCFLG", "0", "o_sYakuNm1", "x"))
        Assert.Contains("更新対象の名刺データの取得に失敗しました", result)
    End Sub

    <Fact>
    Public Sub AnEmployeeIsSentAwayFromTheItemChange()
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mst01", "Mstkanri1")
        ' An employee is redirected with the error key Common_Msg_Err002.
        Assert.Contains("Common_Msg_Err002", browser.GetPage("ItemChange_Search.aspx").Headers.Location.OriginalString)
    End Sub
End Class
