Imports System.Text.RegularExpressions

''' <summary>The users master (ADM) of the signed-in organization, and the production side's personnel file upload.</summary>
Public Class UsersTests

    ''' <summary>
    ''' Opens the edit page first because the register post needs the Token that page writes into
    ''' its form. The fixed demo fields come first and the caller's pairs are appended after them,
    ''' so callers supply password, names and mail.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, syainNo As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("ADM_Edit.aspx", "Edit_Mode", mode, "sOrgaID", "demo", "sSyainNo", syainNo, "backPage", "ADM_List.aspx"))
        Return WebClient.Text(browser.Post("ADM_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "ADM_List.aspx", "sOrgaID", "demo",
            "sSyainNo", syainNo, "changePass", "0", "iCompetence", "0", "sBusho", "営業部", "sHiKanriID", "0", "sKanriID", "K13", "iRecvAplyMail", "0", "lApproval", "0", "sKyotenCode", "T1301"}.Concat(fields).ToArray()))
    End Function

    ''' <summary>
    ''' Posts the search form's fields straight to the list page with an empty iRecvAplyMail. The
    ''' caller appends the columns to filter on as name and value pairs.
    ''' </summary>
    Private Shared Function List(browser As WebClient, ParamArray fields As String()) As String
        Return WebClient.Text(browser.Post("ADM_List.aspx", {"Search", "ADM_Search.aspx", "iRecvAplyMail", ""}.Concat(fields).ToArray()))
    End Function

    <Fact>
    Public Sub AdministratorRegistersEditsListsAndDeletesUsers()
        ' SignedIn gives the demo administrator's session. The search page must offer both the
        ' list form and the import form.
        Dim browser As WebClient = SignedIn()
        Dim search As String = WebClient.Text(browser.GetPage("ADM_Search.aspx"))
        Assert.Contains("action=""ADM_List.aspx""", search)
        Assert.Contains("action=""ADM_Import.aspx""", search)

        ' Insert mode I. Through Register, each new user also gets sKanriID K13 and office T1301
        ' from the fixed fields.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "t13reg1", "sPassword", "T13Reg001", "sNameSei", "登録", "sNameMei", "一子", "sEMail", "t13reg1@example.com"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "t13reg2", "sPassword", "T13Reg002", "sNameSei", "登録", "sNameMei", "二子", "sEMail", "t13reg2@example.com"))
        ' the agency mode of the settings has a registered user change the password at the first sign-in
        ChangePasswordTests.SignInToTheChangePage(New WebClient(), "demo", "t13reg2", "T13Reg002", "0")

        ' Update mode U reads the stored t13edit row, whose given name is expected to be 前 before
        ' the edit.
        Assert.Contains("value=""前""", WebClient.Text(browser.Post("ADM_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sSyainNo", "t13edit")))
        ' An empty sPassword on update keeps the stored password, so the sign-in below still uses
        ' T13pass01. This update accepts a mail address of the kind the sign-up check refuses.
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "t13edit", "sPassword", "", "sNameSei", "編集", "sNameMei", "後", "sEMail", "t13edit@localhost"))
        Assert.Equal("/cgi/MenuOrderSystem.aspx", New WebClient().SignIn("demo", "demo", "t13edit", "T13pass01").Headers.Location.OriginalString)

        ' Filtering by surname finds both new users, with surname and given name joined in one
        ' cell. T1301 is the office code Register sent, and a demo user of another surname is left
        ' out.
        Dim listed As String = List(browser, "sNameSei", "登録")
        Assert.Contains(">登録一子<", listed)
        Assert.Contains(">登録二子<", listed)
        Assert.Contains(">T1301<", listed)
        Assert.DoesNotContain(">管理花子<", listed)
        Assert.Contains(">編集後<", List(browser, "sSyainNo", "t13edit"))

        ' t13del is expected in the test data. After the delete, the list filtered by that number
        ' no longer shows it.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("ADM_Delete.aspx", "sOrgaID", "demo", "sSyainNo", "t13del", "backPage", "ADM_List.aspx")))
        Assert.DoesNotContain(">t13del<", List(browser, "sSyainNo", "t13del"))
    End Sub

    <Fact>
    Public Sub AdministratorImportsTheExpansionFileOfTheSearchPage()
        Dim browser As WebClient = SignedIn()
        ' The search page is reached through the menu's own link, keeping whatever query string
        ' the link carries.
        Dim link As String = Regex.Match(WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")), "href=""(ADM_Search[^""]*)""").Groups(1).Value
        Dim action As String = Regex.Match(WebClient.Text(browser.GetPage(link)), "<form name=""frmExpImport"" action=""([^""]+)""").Groups(1).Value
        ' The expansion file is sent to its own import page, not to ADM_Import.aspx.
        Assert.Equal("ADMEXP_Import.aspx", action)
        ' number, "surname name", 6 extended items, department, title, mail, 8 more: the settings give the rest
        Dim page As String = ImportAndWait(browser, action, "exp.csv",
            "t13x1,取込 一郎,,,本社,,,,営業部,主任,t13x1@example.com,,,,,,,," & vbCrLf & "t13x2,取込 二子,,,大阪,,,,,,t13x2@example.com,,,,,,,," & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        ' The list shows 取込一郎, so the import split the one name column at its space into surname
        ' and given name.
        Dim listed As String = List(browser, "sNameSei", "取込")
        Assert.Contains(">取込一郎<", listed)
        Assert.Contains(">取込二子<", listed)
        ' The file has no password column, yet t13x2 signs in with Import1234 and is sent to the
        ' password change page. That password comes from the settings.
        ChangePasswordTests.SignInToTheChangePage(New WebClient(), "demo", "t13x2", "Import1234", "0")

        ' A name without a space leaves the given name empty. The import reports the missing field
        ' and names the sNameMei column.
        page = ImportAndWait(browser, action, "exp.csv", "t13x3,取込,,,本社,,,,営業部,,t13x3@example.com,,,,,,,," & vbCrLf)
        Assert.Contains("必須項目が入力されていません。", page)
        Assert.Contains("sNameMei", page)
    End Sub

    <Fact>
    Public Sub RegisterWithoutSurnameIsRefusedWithTheColumn()
        ' Only the surname is empty. The answer must name the failed column, not only give the
        ' general message.
        Dim result As String = Register(SignedIn(), "I", "t13bad", "sPassword", "T13Bad001", "sNameSei", "", "sNameMei", "名", "sEMail", "t13bad@example.com")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("必須項目が入力されていません。", result)
        Assert.Contains("sNameSei", result)
    End Sub

    <Fact>
    Public Sub ReEditingAFailedRegisterKeepsTheTypedOfficeCode()
        ' Signs in as the administrator of the office organization, whose register post below
        ' includes sOfficeCode.
        Dim browser As WebClient = SignedIn("office", "demo", "ofcadmin", "Admin1234")
        ' The edit page gets the first array and the register page the remaining pairs. The empty
        ' surname makes the register fail while OF13 is typed as the office code.
        Dim result As String = EditAndRegister(browser, "ADM_Edit.aspx", {"Edit_Mode", "I", "sOrgaID", "office", "backPage", "ADM_List.aspx"}, "ADM_Register.aspx",
            "Edit_Mode", "I", "backPage", "ADM_List.aspx", "sOrgaID", "office", "sSyainNo", "t13ofc", "sPassword", "T13Ofc001", "changePass", "0", "iCompetence", "0",
            "sBusho", "総務部", "sNameSei", "", "sNameMei", "名", "sEMail", "t13ofc@example.com", "sHiKanriID", "0", "sKanriID", "K13", "iRecvAplyMail", "0", "lApproval", "0", "sOfficeCode", "OF13")
        Assert.Contains("登録に失敗しました。", result)
        ' 再編集 posts the result page's form to the edit page, which refills the form from the failed post
        Dim again As String = WebClient.Text(browser.Post("ADM_Edit.aspx", FormFields(result, "frmBack", "Edit_Mode", "")))
        ' The refilled form must show the typed office code taken from the failed post, not an
        ' empty field.
        Assert.Contains("name=""sOfficeCode"" value=""OF13""", again)
    End Sub

    <Fact>
    Public Sub AdministratorCannotDeleteHimself()
        ' admin is the signed-in user himself. The delete is refused with both the general message
        ' and the self-delete message.
        Dim result As String = WebClient.Text(SignedIn().Post("ADM_Delete.aspx", "sOrgaID", "demo", "sSyainNo", "admin", "backPage", "ADM_List.aspx"))
        Assert.Contains("このデータは削除できません。", result)
        Assert.Contains("自分自身は削除できません。", result)
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedUsersToACsvFile()
        ' The export post carries the same search fields as a list post, filtered to one staff
        ' number, so the page reports a count of 1.
        Dim page As String = WebClient.Text(SignedIn().Post("ADM_Export.aspx", "Search", "ADM_Search.aspx", "sSyainNo", "user01", "iRecvAplyMail", ""))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The text starts with the byte order mark character U+FEFF and a header of column names.
        ' Values are quoted, and accountLock_Time is not among the exported columns.
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,sSyainNo,", csv)
        Assert.Contains("""demo"",""user01""", csv)
        Assert.DoesNotContain("accountLock_Time", csv)
    End Sub

    <Fact>
    Public Sub ProductionSideUploadsAndDeletesThePersonnelFile()
        ' Organization 0's seisaku account, the production side, uploads a personnel file holding
        ' a demo user.
        Dim browser As WebClient = SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        ' The only data row has an empty sNameSei, which makes the upload fail and names the
        ' column.
        Dim bad As String = WebClient.Text(browser.PostFile("ADM_UploadCSV.aspx", "userfile", "users.csv", Text.Encoding.UTF8.GetBytes(
            "sOrgaID,sSyainNo,sPassword,iCompetence,sBusho,sNameSei,sNameMei,sEMail,sKanriID,iRecvAplyMail" & vbCrLf & "demo,t13up,T13Up0001,0,営業部,,郎,up@example.com,K13,0" & vbCrLf)))
        Assert.Contains("アップロードに失敗しました。", bad)
        Assert.Contains("sNameSei", bad)

        ' The same row with a surname is accepted. The answer's button returns to the upload page,
        ' which then shows that a file is stored.
        Dim good As String = WebClient.Text(browser.PostFile("ADM_UploadCSV.aspx", "userfile", "users.csv", Text.Encoding.UTF8.GetBytes(
            "sOrgaID,sSyainNo,sPassword,iCompetence,sBusho,sNameSei,sNameMei,sEMail,sKanriID,iRecvAplyMail" & vbCrLf & "demo,t13up,T13Up0001,0,営業部,上野,郎,up@example.com,K13,0" & vbCrLf)))
        Assert.Contains("正常にアップロードが完了しました。", good)
        Assert.Contains("function ButtonProc() { location.href = ""ADM_Upload.aspx""; }", good)
        Assert.Contains("(あり)", WebClient.Text(browser.GetPage("ADM_Upload.aspx")))

        ' Mode D posted to the same page removes the stored file, and the upload page shows none
        ' again.
        Assert.Contains("アップロードされているファイルを削除しました。", WebClient.Text(browser.Post("ADM_UploadCSV.aspx", "Mode", "D")))
        Assert.Contains("(なし)", WebClient.Text(browser.GetPage("ADM_Upload.aspx")))
    End Sub

    <Fact>
    Public Sub DeleteCheckKeepsTheLastSecretAdministratorOfTheDeletedUsersOrganization()
        ' One row to delete: demo's admin with iCompetence 3.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sSyainNo", "admin"}, {"iCompetence", "3"}}}
        Dim errMSG As String = "", errCsv As String = ""
        ' The check runs as seisaku of organization 0, so the row belongs to another organization.
        Dim check As DataCheck_base = MasterCheckSupport.Check("ADM", "0", "seisaku")

        ' the production side keeping other organizations' users, which the shipped settings leave off
        Dim passed As Boolean = OnChangedSettings("</BCPConfig>", "<MakeSide><ADMMente>ON</ADMMente></MakeSide></BCPConfig>",
                                                  Function() check.deleteDataCheck(rows, errMSG, errCsv, Nothing))

        ' OnChangedSettings adds MakeSide ADMMente ON only while the check runs. The check must
        ' still refuse and report Err011.
        Assert.False(passed)
        Assert.Contains("%DataCheck_Msg_Err011%", errMSG)
    End Sub

    <Fact>
    Public Sub DeleteCheckLeavesEveryRefusedRowOutOfTheDelete()
        ' seisaku deleting himself (a secret administrator) and a user who is not there: neither row is left to delete
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "0"}, {"sSyainNo", "seisaku"}, {"iCompetence", "3"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "0"}, {"sSyainNo", "nobody"}, {"iCompetence", "0"}}}
        Dim errMSG As String = "", errCsv As String = ""

        ' The check removes refused rows from the list it is given. An empty list after two
        ' refusals shows that neither row would be deleted, and Err014 is among the messages.
        Assert.False(MasterCheckSupport.Check("ADM", "0", "seisaku").deleteDataCheck(rows, errMSG, errCsv, Nothing))
        Assert.Contains("%DataCheck_Msg_Err014%", errMSG)
        Assert.Empty(rows)
    End Sub

    ''' <summary>
    ''' Builds one complete demo user row, overrides columns from name and value pairs, and runs the
    ''' register check as demo's admin with demo's organization row. It returns the message text,
    ''' which is empty when the row passes.
    ''' </summary>
    Private Shared Function CheckMessage(ParamArray values As String()) As String
        Dim connection As clsDBConnection = OpenDatabase()
        clsLog.init("ADM_Register.aspx") ' the page that calls the check; its name tells the check (NotLoginRestriction) no import runs
        Dim table As New clsDataTable(ADM.tableName, connection)
        Dim row As New Dictionary(Of String, String) From {
            {"sOrgaID", "demo"}, {"sSyainNo", "c13"}, {"sPassword", "C13pass01"}, {"iCompetence", "0"}, {"sBusho", "部"}, {"sNameSei", "姓"},
            {"sNameMei", "名"}, {"sEMail", "c13@example.com"}, {"sKanriID", "K13"}, {"iRecvAplyMail", "0"}}
        ' Reads the pairs two at a time, so values must hold an even count.
        For i As Integer = 0 To values.Length - 1 Step 2
            row(values(i)) = values(i + 1)
        Next
        Dim loginADM As New clsDataTable(ADM.tableName, connection)
        ' The signed-in user and organization rows are read from the database and passed to
        ' Proc_init in the shape getRow2dc gives.
        loginADM.DBSelect(loginADM.createWhere(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sSyainNo", "admin"}}))
        Dim loginOGM As New clsDataTable(OGM.tableName, connection)
        loginOGM.DBSelect(loginOGM.createWhere(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}))
        Dim check As DataCheck_base = DataCheck_base.GetInstance(ADM.tableName)
        check.Proc_init(loginADM.getRow2dc(), loginOGM.getRow2dc())
        Dim cKey As New clsCipher_Decording()
        ' registerDataChecklist receives the cipher object, so ini runs before the check.
        cKey.ini()
        Dim message As String = ""
        Dim passed As Boolean = check.registerDataChecklist(New List(Of Dictionary(Of String, String)) From {row}, message, connection, cKey)
        connection.DBClose()
        ' The result and the message must agree: the check passes exactly when it wrote no
        ' message.
        Assert.Equal(message = "", passed)
        Return message
    End Function

    <Fact>
    Public Sub CheckPassesACompleteUserOfTheOwnOrganization()
        ' The base row with no overrides is the passing case the refusal cases below change.
        Assert.Equal("", CheckMessage())
    End Sub

    ''' <summary>
    ''' Each case changes one column: another organization, a staff number with a space,
    ''' out-of-range iCompetence and iRecvAplyMail, and an empty and a malformed sKanriID. The
    ''' message must carry both the code and the column name.
    ''' </summary>
    <Theory>
    <InlineData("sOrgaID", "other", "%DataCheck_Msg_Err005%")>
    <InlineData("sSyainNo", "c 13", "%DataCheck_Msg_Err015%")>
    <InlineData("iCompetence", "9", "%DataCheck_Msg_Err018%")>
    <InlineData("iRecvAplyMail", "2", "%DataCheck_Msg_Err020%")>
    <InlineData("sKanriID", "", "%DataCheck_Msg_Err006%")>
    <InlineData("sKanriID", "K;13", "%DataCheck_Msg_Err004%")>
    Public Sub CheckRefusesAUserWithAWrongValue(column As String, value As String, expected As String)
        Dim message As String = CheckMessage(column, value)
        Assert.Contains(expected, message)
        Assert.Contains(column, message)
    End Sub
End Class
