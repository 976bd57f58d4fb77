Imports System.Text.RegularExpressions

''' <summary>The departments master (tblBushoMaster) and the department the employee chooses on the apply page.</summary>
Public Class DepartmentTests

    ''' <summary>
    ''' The order of these nine names fixes the order of the search form's fields that SearchFields
    ''' builds; the field names must match the pages' input names exactly.
    ''' </summary>
    Private Shared ReadOnly DataColumns As String() = {"sID", "sOmoteData1", "sOmoteData2", "sOmoteData3", "sOmoteData4", "sUraData1", "sUraData2", "sUraData3", "sUraData4"}

    ''' <summary>The search form's fields: every data column, empty unless given.</summary>
    Private Shared Function SearchFields(ParamArray values As String()) As String()
        Dim fields As New List(Of String)
        For Each column As String In DataColumns
            Dim i As Integer = Array.IndexOf(values, column)
            fields.AddRange({column, If(i >= 0, values(i + 1), "")})
        Next
        Return fields.ToArray()
    End Function

    ''' <summary>
    ''' Opens the edit page first, because the register post must carry the token that page hands
    ''' out. The edit page gets the ID from fields(1), so callers must pass "sID" and its value as
    ''' the first pair.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("BushoMaster_Edit.aspx", "Edit_Mode", mode, "backPage", "BushoMaster_List.aspx", "sOrgaID", "demo", "sID", fields(1)))
        ' The fixed fields (token, mode, back page and organization "demo") come first, and the
        ' caller's pairs follow them.
        Return WebClient.Text(browser.Post("BushoMaster_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "BushoMaster_List.aspx", "sOrgaID", "demo"}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, ParamArray values As String()) As String
        ' The "Search" field names the search page the list was posted from. The other search
        ' fields are sent empty, as a browser would send them.
        Return WebClient.Text(browser.Post("BushoMaster_List.aspx", {"Search", "BushoMaster_Search.aspx"}.Concat(SearchFields(values)).ToArray()))
    End Function

    <Fact>
    Public Sub AdministratorRegistersEditsAndDeletesDepartments()
        Dim browser As WebClient = SignedIn()
        Assert.Contains("action=""BushoMaster_List.aspx""", FollowMenuLink(browser, "BushoMaster_Search.aspx"))
        ' Inserts 1901 with an address and 1902 with a back-side value, so that the update and the
        ' delete below each work on their own row.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sID", "1901", "sOmoteData1", "営業部T19", "sOmoteData2", "東京都港区1-1"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sID", "1902", "sOmoteData1", "人事部T19", "sUraData1", "HR"))

        ' Update mode loads the stored row into the form, which is why the name registered above
        ' must appear as an input value.
        Dim edit As String = WebClient.Text(browser.Post("BushoMaster_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sID", "1902"))
        Assert.Contains("value=""人事部T19""", edit)
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "sID", "1902", "sOmoteData1", "人事企画部T19", "sUraData1", "HR"))

        ' A part of the name ("T19") is enough for the list to show both departments.
        Dim listed As String = List(browser, "sOmoteData1", "T19")
        Assert.Contains("営業部T19", listed)
        ' the search form shows a searched ID as it was typed
        Assert.Contains("value=""&quot;19&quot;""", WebClient.Text(browser.Post("BushoMaster_Search.aspx", "sID", """19""")))
        Assert.Contains("人事企画部T19", listed)

        ' After the delete, the same search must still find 1902 under its new name and no longer
        ' find 1901.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("BushoMaster_Delete.aspx", "sOrgaID", "demo", "sID", "1901")))
        listed = List(browser, "sOmoteData1", "T19")
        Assert.DoesNotContain("営業部T19", listed)
        Assert.Contains("人事企画部T19", listed)
    End Sub

    <Fact>
    Public Sub RefusedDepartmentComesBackOnReEditAndRegistersWhenCorrected()
        Dim browser As WebClient = SignedIn()
        ' Opens the empty form through the search page's new button. Only sOmoteData1 is then
        ' filled, so the register page must refuse it with its required-field message.
        Dim edit As String = WebClient.Text(browser.Post("BushoMaster_Edit.aspx", FormFields(FollowMenuLink(browser, "BushoMaster_Search.aspx"), "frmNew")))
        Dim result As String = WebClient.Text(browser.Post("BushoMaster_Register.aspx", FormFields(edit, "frm", "sOmoteData1", "再編集部T19")))
        Assert.Contains("必須項目が入力されていません。", result)

        ' the re-edit button sends frmBack (its Edit_Mode disabled) to the edit page, which gives the input back
        Assert.Contains("action=""BushoMaster_Edit.aspx""", result)
        ' A browser does not send a disabled field, so Edit_Mode goes out empty.
        edit = WebClient.Text(browser.Post("BushoMaster_Edit.aspx", FormFields(result, "frmBack", "Edit_Mode", "")))
        Assert.Contains("value=""再編集部T19""", edit)
        ' The refused name comes back from the edit page, and adding only an ID is now enough to
        ' register.
        result = WebClient.Text(browser.Post("BushoMaster_Register.aspx", FormFields(edit, "frm", "sID", "1913")))
        Assert.Contains("データを正常に登録しました。", result)
        ' the new button of the result page opens the department form
        Assert.Contains("f.action = ""BushoMaster_Edit.aspx""; f.Edit_Mode.disabled = false;", result)
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedDepartmentsWithoutTheBookkeepingColumns()
        ' No department is created here, so a department with ID 1909 must already be in the
        ' database, and it must be the only match.
        Dim page As String = WebClient.Text(SignedIn().Post("BushoMaster_Export.aspx", {"Search", "BushoMaster_Search.aspx"}.Concat(SearchFields("sID", "1909")).ToArray()))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The file starts with the UTF-8 byte order mark and a CRLF header. The header ends at
        ' sUraData4, so the update stamps that CheckMessage shows (sUpSyainNo, dUpdate) are not
        ' written.
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,sID,sOmoteData1,sOmoteData2,sOmoteData3,sOmoteData4,sUraData1,sUraData2,sUraData3,sUraData4" & vbCrLf, csv)
        ' Each value is written inside double quotes.
        Assert.Contains("""demo"",""1909"",""出力部T19""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersTheDepartmentsOfTheUploadedFile()
        Dim browser As WebClient = SignedIn()
        ' Empty cells stay empty columns. The second row has no back-side data at all.
        Dim page As String = ImportAndWait(browser, "BushoMaster_Import.aspx", "busho.csv",
            "sOrgaID,sID,sOmoteData1,sOmoteData2,sOmoteData3,sOmoteData4,sUraData1,sUraData2,sUraData3,sUraData4" & vbCrLf &
            "demo,1911,経理部T19,名古屋市中区3-3,,,Accounting,,," & vbCrLf &
            "demo,1912,法人部T19,福岡市博多区4-4,,,,,," & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        ' "191" is a part of both IDs, so one search finds both imported rows.
        Dim listed As String = List(browser, "sID", "191")
        Assert.Contains("経理部T19", listed)
        Assert.Contains("法人部T19", listed)
        ' the import program stamps the time of the import, as the register page does
        Assert.Equal("2", DbValue("select count(*) from tblBushoMaster where sOrgaID='demo' and sID in ('1911','1912') and dUpdate > now() - interval 1 hour"))
    End Sub

    <Fact>
    Public Sub EmployeeChoosesTheDeliveryDepartmentOnTheApplyPage()
        ' An employee of the demo organization, not an administrator, makes a card and applies for
        ' it.
        Dim browser As WebClient = SignedIn(syainNo:="busho01", password:="User1234")
        Dim page As String = WebClient.Text(browser.Post("Edit.aspx", FormFields(FollowMenuLink(browser, "Edit_SearchMSD.aspx"), "frmNew")))
        ' Edit_Mode 6 saves the card, and the apply form is taken from the page this post returns.
        page = WebClient.Text(browser.Post("Edit.aspx", FormFields(page, "frm", "Edit_Mode", "6", "lPatternID", "1", "lPAPR_MODE", "0", "sNameSei", "部署", "sNameMei", "選子")))
        Dim apply As String = WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(page, "frmApply")))
        Assert.Contains("<script src=""../js/demo/demo_Haiso.js?", apply)

        ' the department search button opens the picker with the apply form's token; another token is refused
        Dim picker As String = Regex.Match(apply, "window.open\('\./(Busho_Search\.aspx\?Mode=S&Token=)'\+document\.frm\.Token\.value\)").Groups(1).Value
        ' An empty value would mean the apply page has no department search button wired to its
        ' token.
        Assert.NotEqual("", picker)
        ' The picker is sent to the error page, not rendered, when the token is not the apply
        ' form's.
        Assert.Contains("ErrPage.aspx", browser.GetPage(picker & "wrong").Headers.Location.OriginalString)
        Dim token As String = TokenOf(apply)
        Assert.Contains("action=""Busho_List.aspx""", WebClient.Text(browser.GetPage(picker & token)))
        ' Mode S and the same token go along with the search, as the picker's own form sends them.
        Dim listed As String = WebClient.Text(browser.Post("Busho_List.aspx", {"Search", "Busho_Search.aspx", "Token", token, "Mode", "S"}.Concat(SearchFields("sOmoteData1", "選択用T19")).ToArray()))
        ' Only the searched name is listed. The export test's department must not appear.
        Assert.DoesNotContain("出力部T19", listed)
        Dim chosen = RowFields(listed, "選択用T19")

        ' the list's choice fills the apply form's department fields, as its script copies them
        Dim confirm As String = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", FormFields(apply, "frm", "mode", "apply", "lMoskmNum", "1",
            "sHaisoContact_text", chosen("sOmoteData1"), "sHaisoContact", chosen("sOmoteData1"), "sHaisoAdd1_text", chosen("sOmoteData2"), "sHaisoAdd1", chosen("sOmoteData2"),
            "selHaiso", "T22X", "sHaisoCode", "T22X")))
        ' The confirmation shows the values taken from the chosen row, not values typed by the
        ' employee.
        Assert.Contains("横浜市西区5-5", Shown(confirm))
        Assert.Contains("T1901", Shown(confirm))
        Assert.Contains("処理が完了しました。", WebClient.Text(browser.Post("Edit_ResultApply.aspx", FormFields(confirm, "frm", "mode", "apply"))))
        ' The department's name is stored as the delivery name of the employee's order with status
        ' 1.
        Assert.Equal("選択用T19", DbValue("select sHaisoName from MSK where sOrgaID='demo' and sSyainNo='busho01' and lOrderStatus=1"))
    End Sub

    ''' <summary>
    ''' Runs the department table's register check straight on in-memory rows, with no page in
    ''' between. The session is employee admin of demo.
    ''' </summary>
    Private Shared Function CheckMessage(rows As List(Of Dictionary(Of String, String))) As String
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblBushoMaster.tablename)
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sSyainNo", "admin"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}})
        Dim message As String = ""
        ' The check may change the rows themselves: the stamp test below reads them afterwards.
        Dim passed As Boolean = check.registerDataChecklist(rows, message, connection, Nothing)
        connection.DBClose()
        ' A row passes exactly when the check leaves no message, so each caller only has to look
        ' at the returned text.
        Assert.Equal(message = "", passed)
        Return message
    End Function

    ''' <summary>
    ''' Builds one row as the register page would send it: organization demo, ID "5", every other
    ''' data column empty. The pairs then override or add columns, so Row("sOrgaID", "other") moves
    ''' the row to another organization.
    ''' </summary>
    Private Shared Function Row(ParamArray values As String()) As Dictionary(Of String, String)
        Dim r As New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}
        For Each column As String In DataColumns
            r.Add(column, "")
        Next
        r("sID") = "5"
        For i As Integer = 0 To values.Length - 1 Step 2
            r(values(i)) = values(i + 1)
        Next
        Return r
    End Function

    <Fact>
    Public Sub CheckPassesADepartmentAndStampsWhoChangedItWhen()
        Dim rows As New List(Of Dictionary(Of String, String)) From {Row("sOmoteData1", "部")}
        ' After a passing check, the row carries the checking employee as sUpSyainNo and a
        ' parseable time in dUpdate.
        Assert.Equal("", CheckMessage(rows))
        Assert.Equal("admin", rows(0)("sUpSyainNo"))
        Assert.True(DateTime.Now - DateTime.Parse(rows(0)("dUpdate")) < TimeSpan.FromMinutes(5))
    End Sub

    <Theory>
    <InlineData("sID", "0", "%DataCheck_Msg_Err024%")>
    <InlineData("sOrgaID", "other", "%DataCheck_Msg_Err005%")>
    Public Sub CheckRefusesAWrongDepartment(column As String, value As String, expected As String)
        ' The messages come back as unresolved %…% keys, so the test matches the key and not the
        ' displayed text.
        Assert.Contains(expected, CheckMessage(New List(Of Dictionary(Of String, String)) From {Row(column, value)}))
    End Sub

    <Fact>
    Public Sub ListSearchesTheTextInEveryDataColumnOfTheOwnOrganization()
        LoadSettings()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblBushoMaster.tablename)
        Dim search As New Dictionary(Of String, String)
        ' SearchFields() with no arguments gives every column with an empty value, and its even
        ' entries are the names. The call is repeated on each pass, but it always yields the same
        ' eighteen entries.
        For i As Integer = 0 To SearchFields().Length - 1 Step 2
            search.Add(SearchFields()(i), "")
        Next
        ' The apostrophe checks the quoting: it must appear doubled inside the LIKE literal.
        search("sUraData2") = "O'Neil"
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, search)
        Dim where As String = check.createPageWhere(Nothing)
        ' The organization condition comes first, and the OR group of LIKE conditions follows it.
        Assert.StartsWith(" sOrgaID='demo' and ( sOmoteData1 like '%O''Neil%'", where)
        ' The group runs past the nine columns of the form, up to sUraData5.
        Assert.Contains("or sUraData5 like '%O''Neil%')", where)
    End Sub
End Class
