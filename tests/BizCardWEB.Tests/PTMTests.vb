''' <summary>The card pattern master (search, list, register, edit, delete, export) and its data check.</summary>
Public Class PTMTests

    ''' <summary>
    ''' Each call signs a new client in as mstadmin of organization mst, so every test works in a
    ''' session of its own.
    ''' </summary>
    Private Function SignedInAdministrator() As WebClient
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstadmin", "Mstadmin1")
        Return browser
    End Function

    ''' <summary>
    ''' Builds the register post for one pattern as a flat array of alternating names and values,
    ''' with lIDSeisaku set to the same lID as lID.
    ''' </summary>
    Private Shared Function Pattern(mode As String, lID As String, title As String) As String()
        ' The array must keep its name/value pairing, so its length stays even. The value
        ' "t31_ura" must appear only as the F value, because the failed-register test blanks F by
        ' replacing that value wherever it occurs.
        Return {"Edit_Mode", mode, "backPage", "PTM_List.aspx", "sOrgaID", "mst", "lID", lID, "iSide", "1", "lIDSeisaku", lID, "lDefNumChgMode", "0",
                "lSort", "9", "T", title, "F", "t31_ura", "lPatternType", "1", "iKoyu", "0",
                "iSentaku1", "1", "iSentaku2", "1", "iSentaku3", "0", "iSentaku4", "0"}
    End Function

    <Fact>
    Public Sub AdministratorRegistersEditsExportsAndDeletesAPattern()
        Dim browser = SignedInAdministrator()
        ' Only checks that the search form renders; the lDefNumChgMode field is one of its search
        ' inputs.
        Assert.Contains("name=""lDefNumChgMode""", WebClient.Text(browser.GetPage("PTM_Search.aspx")))

        ' Insert mode: the edit page is opened with Edit_Mode I, then the pattern is posted to the
        ' register page.
        Assert.Contains("データを正常に登録しました", EditAndRegister(browser, "PTM_Edit.aspx", {"Edit_Mode", "I"}, "PTM_Register.aspx", Pattern("I", "931", "T31title")))
        ' Reopening the edit page in U mode with sOrgaID and lID loads the stored row. The title
        ' and the checked iSide 1 radio show that both values were saved.
        Dim edit = WebClient.Text(browser.Post("PTM_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "mst", "lID", "931"))
        Assert.Contains("name=""T"" value=""T31title""", edit)
        Assert.Contains("name=""iSide"" value=""1"" checked", edit)

        ' Same lID in update mode; only the title changes, so the list below must show T31changed.
        Assert.Contains("データを正常に登録しました", EditAndRegister(browser, "PTM_Edit.aspx", {"Edit_Mode", "U", "sOrgaID", "mst", "lID", "931"}, "PTM_Register.aspx", Pattern("U", "931", "T31changed")))
        ' The list is narrowed by lID 931, with iSide and lDefNumChgMode sent as -1. The cells
        ' checked are the new title and the side label shown for iSide 1.
        Dim list = WebClient.Text(browser.Post("PTM_List.aspx", "Search", "PTM_Search.aspx", "lID", "931", "iSide", "-1", "lDefNumChgMode", "-1"))
        Assert.Contains(">T31changed</td>", list)
        Assert.Contains(">裏面</td>", list)

        ' The export response is only checked for the PTM_ text; the file itself is not read here.
        Assert.Contains("PTM_", WebClient.Text(browser.Post("PTM_Export.aspx", "Search", "PTM_Search.aspx", "lID", "931", "iSide", "-1", "lDefNumChgMode", "-1")))

        ' After the delete, the same search must report that no data was found. This proves the
        ' row is gone rather than just hidden.
        Assert.Contains("正常に削除されました", WebClient.Text(browser.Post("PTM_Delete.aspx", "sOrgaID", "mst", "lID", "931")))
        Assert.Contains("該当するデータがありません", WebClient.Text(browser.Post("PTM_List.aspx", "Search", "PTM_Search.aspx", "lID", "931", "iSide", "-1", "lDefNumChgMode", "-1")))
    End Sub

    <Fact>
    Public Sub AnExistingIdOrAnIdThatIsNoNumberIsNotRegistered()
        Dim browser = SignedInAdministrator()
        ' Pattern 101 is already stored, so insert mode reports the duplicate message before
        ' anything else is checked.
        Assert.Contains("該当のデータは既に登録されています", EditAndRegister(browser, "PTM_Edit.aspx", {"Edit_Mode", "I"}, "PTM_Register.aspx", Pattern("I", "101", "x")))
        ' A non-numeric lID is not stopped as a duplicate. It fails at register time instead.
        Dim notNumber = EditAndRegister(browser, "PTM_Edit.aspx", {"Edit_Mode", "I"}, "PTM_Register.aspx", Pattern("I", "abc", "x"))
        Assert.Contains("登録に失敗しました", notNumber)
        ' The failure text names the column, so the check is on the message containing 列名lID and
        ' not just on the generic failure.
        Assert.Contains("列名lID", notNumber)
    End Sub

    <Fact>
    Public Sub AFailedRegisterComesBackForEditingInTheSignedInOrganization()
        Dim browser = SignedInAdministrator()
        ' Blanks only the F value, which makes the register of 932 fail. Because 932 is never
        ' stored, this test leaves nothing to clean up.
        Dim noFile = Pattern("I", "932", "T31again").Select(Function(v) If(v = "t31_ura", "", v)).ToArray()
        Assert.Contains("登録に失敗しました", EditAndRegister(browser, "PTM_Edit.aspx", {"Edit_Mode", "I"}, "PTM_Register.aspx", noFile))
        ' Posting the edit page with only sOrgaID brings back the input of the failed register.
        ' The page shows the entered title and the signed-in organization mst.
        Dim again = WebClient.Text(browser.Post("PTM_Edit.aspx", "sOrgaID", "mst"))
        Assert.Contains("value=""T31again""", again)
        Assert.Contains("name=""sOrgaID"" value=""mst""", again)
    End Sub

    <Fact>
    Public Sub AnEmployeeIsSentAwayFromThePatternMaster()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        ' The response is not followed. The redirect target in the Location header must name the
        ' Common_Msg_Err002 message.
        Assert.Contains("Common_Msg_Err002", browser.GetPage("PTM_Search.aspx").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub CheckRefusesBadSidesModesAndFlagsEmptyNamesAndAnotherOrganization()
        ' One row breaks several rules at once: it belongs to organization demo while the check
        ' runs for mst, and it has iSide 2, lDefNumChgMode 5, an empty T, lPatternType 3 and iKoyu
        ' 2.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"lID", "7"}, {"iSide", "2"}, {"lIDSeisaku", "7"}, {"lDefNumChgMode", "5"},
                                                     {"lSort", "1"}, {"T", ""}, {"F", "f"}, {"lPatternType", "3"}, {"iKoyu", "2"},
                                                     {"iSentaku1", "0"}, {"iSentaku2", "0"}, {"iSentaku3", "0"}, {"iSentaku4", "0"}}}
        Dim errMSG As String = ""

        ' All failures of the row are gathered into one errMSG rather than stopping at the first.
        ' The organization message carries the expected organization in parentheses.
        Assert.False(Check("PTM", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("%DataCheck_Msg_Err005%(mst)", errMSG)
        Assert.Contains("%DataCheck_Msg_Err111%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err112%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err006%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err113%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err114%", errMSG)
    End Sub

    <Fact>
    Public Sub CheckLeavesTheGenkoColumnsAloneWhileTheirSettingsAreOff()
        ' The row lacks most columns and has an empty T, so it still fails. sDisableCol and
        ' sNeedCol both name sKaisyaNm here.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"lID", "7"}, {"T", ""}, {"sDisableCol", "sKaisyaNm"}, {"sNeedCol", "sKaisyaNm"}}}
        Dim errMSG As String = ""

        Assert.False(Check("PTM", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        ' Every error line starts with the row number followed by %DataCheck_str_RowNum%; this is
        ' row 1. No Err133 entry may appear for the sKaisyaNm setting.
        Assert.StartsWith("1%DataCheck_str_RowNum%", errMSG)
        Assert.DoesNotContain("%DataCheck_Msg_Err133%", errMSG)
    End Sub

    <Fact>
    Public Sub DeleteCheckRefusesAPatternThatIsNotThere()
        ' Pattern 999 does not exist, while 102 does. Only the first row should be refused.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"lID", "999"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"lID", "102"}}}
        Dim errMSG As String = "", errCsv As String = ""

        Assert.False(Check("PTM", "mst").deleteDataCheck(rows, errMSG, errCsv, Nothing))
        ' The exact message shows one line, ending in vbCrLf, for row 1 alone; the existing row
        ' 102 adds nothing.
        Assert.Equal("1%DataCheck_str_RowNum%%DataCheck_Msg_Err003%" & vbCrLf, errMSG)
        ' deleteDataCheck changes the list it is given: the refused row is dropped, and only 102
        ' is left to delete.
        Assert.Equal("102", rows.Single()("lID"))
    End Sub
End Class
