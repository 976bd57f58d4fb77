''' <summary>The site master (search, tree list, register under a parent, edit, delete, export) and its data check.</summary>
Public Class KyotenMasterTests

    Private Function SignedInManager() As WebClient
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstkanri", "Mstkanri1")
        Return browser
    End Function

    ''' <summary>
    ''' The fields that open the edit page for a new site.
    ''' </summary>
    Private Shared ReadOnly NewSite As String() = {"Edit_Mode", "I", "IsFirstTime", "1"}

    <Fact>
    Public Sub ManagerRegistersASiteUnderAParentEditsExportsAndDeletesIt()
        Dim browser = SignedInManager()
        ' For a new site, the form offers K01 as a parent choice at the first level, sParentID0.
        Assert.Contains("name=""sParentID0"" value=""K01""", WebClient.Text(browser.Post("KyotenMaster_Edit.aspx", NewSite)))

        ' Setting sParentID0 to K01 and leaving sParentID1 empty hangs the new site directly under
        ' K01.
        Dim registered = EditAndRegister(browser, "KyotenMaster_Edit.aspx", NewSite, "KyotenMaster_Register.aspx",
                                         "Edit_Mode", "I", "backPage", "KyotenMaster_Search.aspx", "sOrgaID", "mst", "sID", "T26A", "iSide", "0",
                                         "lSort", "9", "sType", "sBusyoNm1", "sDisplay", "T26display", "sText", "T26text", "sParentID0", "K01", "sParentID1", "")
        Assert.Contains("データを正常に登録しました", registered)

        ' A search for sID T26 finds T26A, so the ID condition matches part of an ID.
        Dim list = WebClient.Text(browser.Post("KyotenMaster_List.aspx", "Search", "KyotenMaster_Search.aspx", "sID", "T26", "iSide", "0"))
        Assert.Contains("<td>T26A</td>", list)
        Dim edit = WebClient.Text(browser.Post("KyotenMaster_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "mst", "sID", "T26A", "iSide", "0"))
        ' When editing, the stored parent is shown checked.
        Assert.Contains("name=""sParentID0"" value=""K01"" CHECKED", edit)

        ' The update clears sParentID0 and changes the display text.
        Dim changed = EditAndRegister(browser, "KyotenMaster_Edit.aspx", {"Edit_Mode", "U", "sOrgaID", "mst", "sID", "T26A", "iSide", "0"}, "KyotenMaster_Register.aspx",
                                      "Edit_Mode", "U", "backPage", "KyotenMaster_List.aspx", "sOrgaID", "mst", "sID", "T26A", "iSide", "0",
                                      "lSort", "9", "sType", "sBusyoNm1", "sDisplay", "T26changed", "sText", "T26text", "sParentID0", "", "sParentID1", "")
        Assert.Contains("データを正常に登録しました", changed)
        Assert.Contains("<td>T26changed</td>", WebClient.Text(browser.Post("KyotenMaster_List.aspx", "Search", "KyotenMaster_Search.aspx", "sID", "T26A", "iSide", "0")))

        ' The export answer contains a name beginning with KyotenMaster_.
        Assert.Contains("KyotenMaster_", WebClient.Text(browser.Post("KyotenMaster_Export.aspx", "Search", "KyotenMaster_Search.aspx", "sID", "T26A")))

        Assert.Contains("正常に削除されました", WebClient.Text(browser.Post("KyotenMaster_Delete.aspx", "sOrgaID", "mst", "sID", "T26A", "iSide", "0")))
        ' After the delete, the site no longer appears in a search for its ID.
        Assert.DoesNotContain("T26A", WebClient.Text(browser.Post("KyotenMaster_List.aspx", "Search", "KyotenMaster_Search.aspx", "sID", "T26A", "iSide", "0")))
    End Sub

    <Fact>
    Public Sub ASiteIsNotItsOwnParentNorHungUnderAParentOfTheOtherSide()
        Dim browser = SignedInManager()
        ' The update tries to make K02 the parent of K02 itself, and the register refuses it.
        Dim own = EditAndRegister(browser, "KyotenMaster_Edit.aspx", {"Edit_Mode", "U", "sOrgaID", "mst", "sID", "K02", "iSide", "0"}, "KyotenMaster_Register.aspx",
                                  "Edit_Mode", "U", "sOrgaID", "mst", "sID", "K02", "iSide", "0", "lSort", "2", "sType", "sBusyoNm1",
                                  "sDisplay", "x", "sText", "x", "sParentID0", "K02")
        Assert.Contains("自分自身を親項目に設定しようとしています", own)

        ' K03 is expected to lie on another side than iSide 0, so hanging a new side-0 site under
        ' it is refused.
        Dim otherSide = EditAndRegister(browser, "KyotenMaster_Edit.aspx", NewSite, "KyotenMaster_Register.aspx",
                                        "Edit_Mode", "I", "sOrgaID", "mst", "sID", "T26C", "iSide", "0", "lSort", "1", "sType", "sBusyoNm2",
                                        "sDisplay", "x", "sText", "x", "sParentID0", "K03")
        Assert.Contains("親項目の刷面と登録する刷面が異なるため登録できません", otherSide)
        ' An empty sID with iSide -1 lists every site, and neither refused register left a row
        ' behind.
        Dim list = WebClient.Text(browser.Post("KyotenMaster_List.aspx", "Search", "KyotenMaster_Search.aspx", "sID", "", "iSide", "-1"))
        Assert.DoesNotContain("T26C", list)
        Assert.DoesNotContain("<td>x</td>", list)
    End Sub

    <Fact>
    Public Sub AFailedRegisterOfTheEditPagesFormComesBackForEditing()
        Dim browser = SignedInManager()
        Dim edit = WebClient.Text(browser.Post("KyotenMaster_Edit.aspx", NewSite))
        ' Reads the hidden inputs of the new-site form, matching tags without regard to case.
        Dim hidden = Text.RegularExpressions.Regex.Matches(edit, "<input type=""hidden"" name=""([^""]+)"" value=""([^""]*)"">", Text.RegularExpressions.RegexOptions.IgnoreCase).Cast(Of Text.RegularExpressions.Match)
        ' The hidden fields are posted with an empty sID, so the register fails, together with
        ' values that should come back on the edit page.
        Dim fields = hidden.SelectMany(Function(m) {m.Groups(1).Value, m.Groups(2).Value}).Concat({"sID", "", "iSide", "0", "lSort", "1", "sType", "sBusyoNm1", "sDisplay", "T26again", "sText", "x", "sYubin1", "105-0026", "sAddressA1", "東京都港区芝"}).ToArray()
        Assert.Contains("登録に失敗しました", WebClient.Text(browser.Post("KyotenMaster_Register.aspx", fields)))
        ' Opening the edit page again with only the organization brings back the values of the
        ' failed post.
        Dim again = WebClient.Text(browser.Post("KyotenMaster_Edit.aspx", "sOrgaID", "mst"))
        Assert.Contains("value=""T26again""", again)
        Assert.Contains("name=""sYubin1"" value=""105-0026""", again)
        Assert.Contains("name=""sAddressA1"" value=""東京都港区芝""", again)
    End Sub

    <Fact>
    Public Sub AnEmployeeIsSentAwayFromTheSiteMaster()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        Assert.Contains("Common_Msg_Err002", browser.GetPage("KyotenMaster_Search.aspx").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub CheckRefusesAnUnknownTypeABadSideAndEmptyNames()
        ' One row fails in several ways at once: a space in the ID, side 2, an unknown type and an
        ' empty display.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sID", "A 1"}, {"iSide", "2"}, {"sType", "sNoSuch"}, {"lSort", "1"}, {"sDisplay", ""}, {"sText", "t"}}}
        Dim errMSG As String = ""

        ' Each failure adds its own message key, so all four keys are expected in one errMSG.
        Assert.False(Check("KyotenMaster", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("%DataCheck_Msg_Err015%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err067%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err068%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err006%", errMSG)
    End Sub

    <Fact>
    Public Sub ImportCheckGivesLevelsUnderStoredParentsAndRefusesACycle()
        Dim dataCheck = Check("KyotenMaster", "mst")
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sID", "I2"}, {"sParentID", "I1"}, {"sType", "sBusyoNm1"}, {"sDisplay", ""}, {"sText", ""}, {"lLevel", ""}},
            New Dictionary(Of String, String) From {{"sID", "I1"}, {"sParentID", "K02"}, {"sType", "sBusyoNm1"}, {"sDisplay", ""}, {"sText", ""}, {"lLevel", ""}}}
        ' checkAllData returns an empty string when the rows pass and writes lLevel into the rows
        ' in place.
        Assert.Equal("", dataCheck.checkAllData(rows, Nothing))
        ' I1 hangs under the stored site K02 and gets level 3.
        Assert.Equal("3", rows(1)("lLevel"))
        ' I2 hangs under I1 and gets level 4, even though it comes before its parent in the list.
        Assert.Equal("4", rows(0)("lLevel"))

        ' C1 and C2 are each other's parent, so neither can be given a level, and the cycle error
        ' comes back.
        Dim cycle As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sID", "C1"}, {"sParentID", "C2"}, {"sType", "sBusyoNm1"}, {"sDisplay", ""}, {"sText", ""}, {"lLevel", ""}},
            New Dictionary(Of String, String) From {{"sID", "C2"}, {"sParentID", "C1"}, {"sType", "sBusyoNm1"}, {"sDisplay", ""}, {"sText", ""}, {"lLevel", ""}}}
        Assert.Contains("%DataCheck_Msg_Err070%", dataCheck.checkAllData(cycle, Nothing))
    End Sub
End Class
