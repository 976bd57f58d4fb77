''' <summary>The organizations master (OGM), kept by the production side (organization "0").</summary>
Public Class OrganizationsTests

    ''' <summary>
    ''' Signs in as user seisaku of organization "0"; the tests below expect this session to reach
    ''' every OGM page.
    ''' </summary>
    Private Shared Function ProductionSide() As WebClient
        Return SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
    End Function

    ''' <summary>
    ''' Opens OGM_Edit.aspx first only to take the Token of its form, then posts OGM_Register.aspx
    ''' with that token. The mode is "I" for a new organization and "U" for a change, as the tests
    ''' use them. The fixed mail, ruby, approval level, password length and box count fields go with
    ''' every post, and the caller's fields are appended after them.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, orgaID As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("OGM_Edit.aspx", "Edit_Mode", mode, "sOrgaID", orgaID, "backPage", "OGM_List.aspx"))
        Return WebClient.Text(browser.Post("OGM_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "OGM_List.aspx", "sOrgaID", orgaID,
            "sEMailForOrder", "order@example.com", "iModeOfRubi", "3", "lMultiApprovalLvl", "2", "Password_Length_min", "8", "Password_Length_max", "20", "lHakoNum", "100"}.Concat(fields).ToArray()))
    End Function

    ''' <summary>
    ''' SearchName is left empty, so only the ID part filters the list: "t14" lists both t14c and
    ''' t14d.
    ''' </summary>
    Private Shared Function List(browser As WebClient, orgaID As String) As String
        Return WebClient.Text(browser.Post("OGM_List.aspx", "Search", "OGM_Search.aspx", "SearchOrgaID", orgaID, "SearchName", ""))
    End Function

    <Fact>
    Public Sub ProductionSideRegistersEditsListsAndDeletesOrganizations()
        Dim browser As WebClient = ProductionSide()
        Assert.Contains("action=""OGM_List.aspx""", WebClient.Text(browser.GetPage("OGM_Search.aspx")))

        ' t14a and t14b both register the administrator number t14admin, and both succeed, so that
        ' number only needs to be unique within one organization.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "t14a", "sName", "検証一号", "sPassword", "T14orga1",
            "adm_syainInputFlg", "1", "adm_sSyainNo", "t14admin", "adm_sPassword", "T14Admin1", "adm_NameSei", "管理", "adm_NameMei", "一号", "adm_sEMail", "t14a@example.com"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "t14b", "sName", "検証二号", "sPassword", "T14orgb1",
            "adm_syainInputFlg", "1", "adm_sSyainNo", "t14admin", "adm_sPassword", "T14Admin2", "adm_NameSei", "管理", "adm_NameMei", "二号", "adm_sEMail", "t14b@example.com"))
        ' A successful sign-in answers with a redirect to the order menu. A refused one redirects
        ' to ErrPage.aspx, as the check after the delete shows.
        Assert.Equal("/cgi/MenuOrderSystem.aspx", New WebClient().SignIn("t14a", "T14orga1", "t14admin", "T14Admin1").Headers.Location.OriginalString)

        Dim edit As String = WebClient.Text(browser.Post("OGM_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "t14b", "backPage", "OGM_List.aspx"))
        Assert.Contains("value=""検証二号""", edit)
        ' The empty password and adm_syainInputFlg 0 leave the organization's password and
        ' administrator as they were: signing in with T14orgb1 and T14Admin2 afterwards still
        ' works.
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "t14b", "sName", "検証二号改", "sPassword", "", "adm_syainInputFlg", "0", "sMenuStringA", "検証メニュー"))
        Assert.Contains(">検証二号改<", List(browser, "t14b"))
        Dim edited As String = WebClient.Text(browser.Post("OGM_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "t14b", "backPage", "OGM_List.aspx"))
        Assert.Contains("name=""sMenuStringA"" value=""検証メニュー""", edited)
        ' Neither register post sent sMenuStringB, yet the edit page shows this value for it, so
        ' an unsent menu string is not left empty.
        Assert.Contains("name=""sMenuStringB"" value=""メニューB""", edited)
        Assert.Equal("/cgi/MenuOrderSystem.aspx", New WebClient().SignIn("t14b", "T14orgb1", "t14admin", "T14Admin2").Headers.Location.OriginalString)

        ' Deleting the organization also ends its administrator's sign-in.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("OGM_Delete.aspx", "sOrgaID", "t14a", "backPage", "OGM_List.aspx")))
        Assert.Contains("該当するデータがありません。", List(browser, "t14a"))
        Assert.Contains("ErrPage.aspx", New WebClient().SignIn("t14a", "T14orga1", "t14admin", "T14Admin1").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub RegisterResultSearchesTheNewOrganizationAndTheListDeletesTwoCheckedOnes()
        Dim browser As WebClient = ProductionSide()
        For Each orgaID As String In {"t14c", "t14d"}
            Dim result As String = Register(browser, "I", orgaID, "sName", "検証" & orgaID, "sPassword", "T14orga1",
                "adm_syainInputFlg", "1", "adm_sSyainNo", "t14admin", "adm_sPassword", "T14Admin1", "adm_NameSei", "管理", "adm_NameMei", "者", "adm_sEMail", "t14@example.com")
            ' Posting the result page's frmBack form with Edit_Mode cleared opens the search page,
            ' and that page names the organization just registered.
            Assert.Contains("企業ID: " & orgaID & " ", WebClient.Text(browser.Post("OGM_Search.aspx", FormFields(result, "frmBack", "Edit_Mode", ""))))
        Next

        ' the delete button sends the checked rows' IDs joined with commas
        Dim listed As String = List(browser, "t14")
        ' The list's hidden sOrgaID of each row is joined with a comma, giving the value its
        ' script sends when both boxes are checked.
        Dim checkedIDs As String = RowFields(listed, "t14c")("sOrgaID") & "," & RowFields(listed, "t14d")("sOrgaID")
        Dim parts As String = IO.Path.Combine(SrcDirectory(), "cgi", "Parts")
        Assert.True(IO.Directory.Exists(IO.Path.Combine(parts, "t14c")))
        ' Both organizations go in one post: Edit_Mode "D" with the comma-separated IDs in
        ' sOrgaID.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("OGM_Delete.aspx", FormFields(listed, "frmAction", "Edit_Mode", "D", "sOrgaID", checkedIDs))))
        Assert.Contains("該当するデータがありません。", List(browser, "t14c"))
        Assert.Contains("該当するデータがありません。", List(browser, "t14d"))
        ' each checked organization's folders go with it
        Assert.False(IO.Directory.Exists(IO.Path.Combine(parts, "t14c")))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(parts, "t14d")))
    End Sub

    <Fact>
    Public Sub RegisteringAnExistingOrganizationIDIsRefused()
        ' "demo" is the organization the other tests sign in to, so its ID already exists and the
        ' insert is refused with a duplicate message.
        Dim result As String = Register(ProductionSide(), "I", "demo", "sName", "重複", "sPassword", "T14dup01",
            "adm_syainInputFlg", "1", "adm_sSyainNo", "t14dup", "adm_sPassword", "T14Dup001", "adm_NameSei", "重", "adm_NameMei", "複", "adm_sEMail", "dup@example.com")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("この企業IDは既に登録されています。", result)
    End Sub

    <Fact>
    Public Sub OrganizationPagesAreTheProductionSidesOnly()
        Assert.Contains("ErrPage.aspx", SignedIn().GetPage("OGM_Search.aspx").Headers.Location.OriginalString)
    End Sub
End Class
