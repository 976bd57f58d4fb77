''' <summary>The site code master (tblKyoten: search, list, register, edit, delete, export) and its data check.</summary>
Public Class KyotenMasterMYTests

    <Fact>
    Public Sub ManagerRegistersEditsExportsAndDeletesASiteCode()
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstkanri", "Mstkanri1")
        ' The search page is reached through the menu link and offers the code field.
        Assert.Contains("name=""sKyotenCode""", FollowMenuLink(browser, "KyotenMasterMY_Search.aspx"))

        ' Opens the edit page for a new entry and then posts a new code, T27A, for organization
        ' mst.
        Dim registered = EditAndRegister(browser, "KyotenMasterMY_Edit.aspx", {"Edit_Mode", "I", "IsFirstTime", "1"}, "KyotenMasterMY_Register.aspx",
                                         "Edit_Mode", "I", "backPage", "KyotenMasterMY_Search.aspx", "sOrgaID", "mst", "sKyotenCode", "T27A", "sKyotenName", "T27name")
        Assert.Contains("データを正常に登録しました", registered)
        ' Updating the same code with Edit_Mode U changes only its name.
        Dim changed = EditAndRegister(browser, "KyotenMasterMY_Edit.aspx", {"Edit_Mode", "U", "sOrgaID", "mst", "sKyotenCode", "T27A"}, "KyotenMasterMY_Register.aspx",
                                      "Edit_Mode", "U", "backPage", "KyotenMasterMY_List.aspx", "sOrgaID", "mst", "sKyotenCode", "T27A", "sKyotenName", "T27changed")
        Assert.Contains("データを正常に登録しました", changed)
        Assert.Contains(">T27changed</td>", WebClient.Text(browser.Post("KyotenMasterMY_List.aspx", "Search", "KyotenMasterMY_Search.aspx", "sKyotenCode", "T27A")))
        ' The export answer contains a name beginning with tblKyoten_.
        Assert.Contains("tblKyoten_", WebClient.Text(browser.Post("KyotenMasterMY_Export.aspx", "Search", "KyotenMasterMY_Search.aspx", "sKyotenCode", "T27A")))

        Assert.Contains("正常に削除されました", WebClient.Text(browser.Post("KyotenMasterMY_Delete.aspx", "sOrgaID", "mst", "sKyotenCode", "T27A")))
        ' After the delete, a search for the code finds no data.
        Assert.Contains("該当するデータがありません", WebClient.Text(browser.Post("KyotenMasterMY_List.aspx", "Search", "KyotenMasterMY_Search.aspx", "sKyotenCode", "T27A")))
    End Sub

    <Fact>
    Public Sub AnEmptyCodeIsNotRegistered()
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstadmin", "Mstadmin1")
        ' A register with an empty code fails.
        Dim page = EditAndRegister(browser, "KyotenMasterMY_Edit.aspx", {"Edit_Mode", "I"}, "KyotenMasterMY_Register.aspx",
                                   "Edit_Mode", "I", "sOrgaID", "mst", "sKyotenCode", "", "sKyotenName", "T27empty")
        Assert.Contains("登録に失敗しました", page)
        ' The failed register's name does not appear even in the unfiltered list.
        Assert.DoesNotContain("T27empty", WebClient.Text(browser.Post("KyotenMasterMY_List.aspx", "Search", "KyotenMasterMY_Search.aspx")))
    End Sub

    <Fact>
    Public Sub CheckRefusesCodesWithSpacesOrCommasAndAnotherOrganization()
        ' The first row has a space in the code and the second a comma. The third belongs to
        ' another organization than the checking one, mst.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sKyotenCode", "A 1"}, {"sKyotenName", "a"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sKyotenCode", "A,2"}, {"sKyotenName", "b"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sKyotenCode", "A3"}, {"sKyotenName", "c"}}}
        Dim errMSG As String = ""

        ' Check builds a data check for the table as organization mst. The register check returns
        ' False when a row fails and collects message keys written as %key% in errMSG.
        Assert.False(Check("tblKyoten", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("%DataCheck_Msg_Err015%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err104%", errMSG)
        ' The organization error carries the checking organization in parentheses.
        Assert.Contains("%DataCheck_Msg_Err005%(mst)", errMSG)
    End Sub

    <Fact>
    Public Sub DeleteCheckKeepsOnlyTheOwnOrganizationsRows()
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sKyotenCode", "D1"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sKyotenCode", "D2"}}}
        ' errCsv receives the refused rows.
        Dim errMSG As String = "", errCsv As String = ""

        ' The delete check removes the other organization's row from the list itself, keeps D1 and
        ' returns False.
        Assert.False(Check("tblKyoten", "mst").deleteDataCheck(rows, errMSG, errCsv, Nothing))
        Assert.Single(rows)
        Assert.Equal("D1", rows(0)("sKyotenCode"))
        Assert.Contains("D2", errCsv)
        ' The message names the refused row by its number, 2.
        Assert.Contains("2%DataCheck_str_RowNum%", errMSG)
    End Sub
End Class
