''' <summary>The logo selection permission list (tblSelPrtPermission) of the signed-in organization,
''' kept by the competences its pages let in (the seeded manager ppuser, iCompetence 2).</summary>
Public Class PartsPermissionTests

    ''' <summary>
    ''' Signs in as ppuser of organization demo, the competence these pages let in.
    ''' </summary>
    Private Shared Function Manager() As WebClient
        Return SignedIn("demo", "demo", "ppuser", "Parts1234")
    End Function

    ''' <summary>
    ''' Opens the edit page in the given mode, reads its token, then posts the register page with
    ''' that token and all fields. Callers must put the key pair (sPartsID) first, because only that
    ''' pair goes to the edit page.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, ParamArray fields As String()) As String
        ' Take(2) passes just the first name/value pair. In U mode this lets the edit page load
        ' the row by sPartsID.
        Dim edit As String = WebClient.Text(browser.Post("SelectPartsPermission_Edit.aspx", {"Edit_Mode", mode, "backPage", "SelectPartsPermission_List.aspx", "sOrgaID", "demo"}.Concat(fields.Take(2)).ToArray()))
        ' The register post carries the token taken from the edit page just fetched, together with
        ' the fixed mode, backPage and organization demo.
        Return WebClient.Text(browser.Post("SelectPartsPermission_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "SelectPartsPermission_List.aspx", "sOrgaID", "demo"}.Concat(fields).ToArray()))
    End Function

    ''' <summary>
    ''' Searches by sPartsID alone. The search matches part of the ID, so "T35" also finds T35B.
    ''' </summary>
    Private Shared Function List(browser As WebClient, partsID As String) As String
        Return WebClient.Text(browser.Post("SelectPartsPermission_List.aspx", "Search", "SelectPartsPermission_Search.aspx", "sPartsID", partsID))
    End Function

    <Fact>
    Public Sub ManagerRegistersEditsAndDeletesPermissions()
        Dim browser As WebClient = Manager()
        ' The manager's menu must link to the search page, and the search form must post to the
        ' list.
        Assert.Contains("href=""SelectPartsPermission_Search.aspx""", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        Assert.Contains("action=""SelectPartsPermission_List.aspx""", WebClient.Text(browser.GetPage("SelectPartsPermission_Search.aspx")))

        ' Two rows are inserted so that one can be updated and the other deleted.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sPartsID", "T35A", "sKyotenCode", "K35A", "sFile", "logoA_T35.png"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sPartsID", "T35B", "sKyotenCode", "K35B", "sFile", "logoB_T35.png"))
        ' Opening B in update mode must show its stored file name before the change.
        Assert.Contains("value=""logoB_T35.png""", WebClient.Text(browser.Post("SelectPartsPermission_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sPartsID", "T35B")))
        ' The update keeps the key T35B but changes both the site code and the file.
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "sPartsID", "T35B", "sKyotenCode", "K35C", "sFile", "logoC_T35.png"))
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("SelectPartsPermission_Delete.aspx", "sOrgaID", "demo", "sPartsID", "T35A", "backPage", "SelectPartsPermission_List.aspx")))

        ' The partial search on "T35" finds the updated B, so its new file name is listed. The
        ' deleted A's file is not. Rows left by other tests under T35 do not affect these two
        ' checks.
        Dim listed As String = List(browser, "T35")
        Assert.Contains("logoC_T35.png", listed)
        Assert.DoesNotContain("logoA_T35.png", listed)
    End Sub

    <Fact>
    Public Sub RegisterWithoutSiteCodeOrTwiceIsRefused()
        Dim browser As WebClient = Manager()
        ' An empty site code makes the register fail with the required-field message. The result
        ' page's form posts back to the edit page.
        Dim result As String = Register(browser, "I", "sPartsID", "T35E", "sKyotenCode", "", "sFile", "logoE_T35.png")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("必須項目が入力されていません。", result)
        Assert.Contains("action=""SelectPartsPermission_Edit.aspx""", result)

        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sPartsID", "T35D", "sKyotenCode", "K35D", "sFile", "logoD_T35.png"))
        ' A second insert of T35D is refused as a duplicate even though its site code and file
        ' differ.
        Assert.Contains("該当のデータは既に登録されています。", Register(browser, "I", "sPartsID", "T35D", "sKyotenCode", "K35X", "sFile", "x_T35.png"))
    End Sub

    <Fact>
    Public Sub AdministratorDoesNotSeeTheListAndIsRefusedAtIt()
        ' SignedIn without arguments; per the test name, this is an administrator, who lacks the
        ' manager's competence.
        Dim browser As WebClient = SignedIn()
        Assert.DoesNotContain("SelectPartsPermission_Search.aspx", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        Dim response = browser.GetPage("SelectPartsPermission_Search.aspx")
        ' GetPage hands back the redirect itself rather than following it, so the status is Found
        ' and the target is in the Location header.
        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("Common_Msg_Err002", response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedRows()
        ' P35X is a stored row that this test does not register. The export page reports a count
        ' of 1 for it.
        Dim page As String = WebClient.Text(Manager().Post("SelectPartsPermission_Export.aspx", "Search", "SelectPartsPermission_Search.aspx", "sPartsID", "P35X"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The file starts with a byte order mark and the header, and its values are quoted.
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,sPartsID,sKyotenCode,sFile", csv)
        Assert.Contains("""demo"",""P35X"",""K35X"",""logo_x.png""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersTheFileAndReportsAMissingSiteCode()
        Dim browser As WebClient = Manager()
        ' The import rows are unquoted, unlike the exported file, and both forms are read.
        Dim header As String = "sOrgaID,sPartsID,sKyotenCode,sFile" & vbCrLf
        Dim page As String = ImportAndWait(browser, "SelectPartsPermission_Import.aspx", "parts.csv", header &
            "demo,T35I1,K35I1,logoI1_T35.png" & vbCrLf & "demo,T35I2,K35I2,logoI2_T35.png" & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        Dim listed As String = List(browser, "T35I")
        Assert.Contains("logoI1_T35.png", listed)
        Assert.Contains("logoI2_T35.png", listed)

        ' A row with an empty site code gets the required-field message and is not stored, as the
        ' list check below shows.
        page = ImportAndWait(browser, "SelectPartsPermission_Import.aspx", "parts.csv", header & "demo,T35I3,,logoI3_T35.png" & vbCrLf)
        Assert.Contains("必須項目が入力されていません。", page)
        Assert.DoesNotContain("logoI3_T35.png", List(browser, "T35I3"))
    End Sub

    ''' <summary>
    ''' Checks a complete demo row, changed by the given column/value pairs. An empty message means
    ''' the row passed.
    ''' </summary>
    Private Shared Function CheckMessage(ParamArray values As String()) As String
        Return RegisterCheckMessage(tblSelPrtPermission.tablename, "demo",
            {"sOrgaID", "demo", "sPartsID", "C35", "sKyotenCode", "K35", "sFile", "c.png"}, values)
    End Function

    <Fact>
    Public Sub CheckPassesACompleteRow()
        Assert.Equal("", CheckMessage())
    End Sub

    ''' <summary>
    ''' Each case changes one column. The message must name both the expected key and that column: a
    ''' comma gives Err104, full-width characters give Err016, and a pipe gives alert013.
    ''' </summary>
    <Theory>
    <InlineData("sOrgaID", "other", "%DataCheck_Msg_Err005%")>
    <InlineData("sKyotenCode", "", "%DataCheck_Msg_Err006%")>
    <InlineData("sKyotenCode", "K,35", "%DataCheck_Msg_Err104%")>
    <InlineData("sPartsID", "Ｃ３５", "%DataCheck_Msg_Err016%")>
    <InlineData("sFile", "", "%DataCheck_Msg_Err006%")>
    <InlineData("sFile", "a|b.png", "%Common_Msg_alert013%")>
    Public Sub CheckRefusesARowWithAWrongValue(column As String, value As String, expected As String)
        Dim message As String = CheckMessage(column, value)
        Assert.Contains(expected, message)
        Assert.Contains(column, message)
    End Sub

    <Fact>
    Public Sub ListIsAlwaysTheSignedInOrganizations()
        ' createPageWhere builds the list's WHERE clause from a check set up with Proc_init.
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblSelPrtPermission.tablename)
        ' The third dictionary stands for the posted search form and carries no sOrgaID. The
        ' organization filter in the result must therefore come from the first two.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}},
                        New Dictionary(Of String, String) From {{"Search", "SelectPartsPermission_Search.aspx"}, {"sKyotenCode", "K3"}, {"sPartsID", ""}})
        Dim where As String = check.createPageWhere(New clsDataTable(tblSelPrtPermission.tablename, connection))
        ' The connection is closed before the asserts, so a failing assert does not leave it open.
        connection.DBClose()
        ' A filled search field becomes a partial-match LIKE with an N'' literal; for example, K3
        ' gives '%K3%'. The empty sPartsID adds no condition at all.
        Assert.Contains("sKyotenCode LIKE N'%K3%'", where)
        Assert.Contains("sOrgaID = N'demo'", where)
        Assert.DoesNotContain("sPartsID", where)
    End Sub
End Class
