Imports System.Text.RegularExpressions

''' <summary>The agency users (tblDratatiaAgency) of the signed-in organization, kept by import and export, whose
''' script (written by the import) fills the card edit page from the share code.</summary>
Public Class AgencyUserTests

    ''' <summary>
    ''' The eight columns, in this order, that an agency import file must carry; the export further
    ''' down is expected to start with this same line, after a byte order mark.
    ''' </summary>
    Private Const Header As String = "sOrgaID,sShareCode,sCol1,sCol2,sCol3,sCol4,sCol5,sCol6"

    <Fact>
    Public Sub AgencyUsersAreImportedChangedByAnotherImportExportedAndFilledInOnTheCardEditPage()
        ' The search page has to offer both the export and the import form before any file is
        ' sent.
        Dim browser As WebClient = SignedIn()
        Dim search As String = FollowMenuLink(browser, "DratatiaAgencyADM_Search.aspx")
        Assert.Contains("action=""DratatiaAgencyADM_Export.aspx""", search)
        Assert.Contains("action=""DratatiaAgencyADM_Import.aspx""", search)

        ' The first import holds three share codes; T20C carries an apostrophe so that the
        ' escaping in the generated script can be checked at the end.
        Assert.Contains("取込処理が完了しました。", ImportAndWait(browser, "DratatiaAgencyADM_Import.aspx", "agency.csv",
            Header & vbCrLf & "demo,T20A,代理店A,東京,,,," & vbCrLf & "demo,T20B,代理店B,大阪,,,," & vbCrLf & "demo,T20C,O'Neil商事,,,,," & vbCrLf))
        ' A file with only three columns is refused with the "different import format" message, so
        ' T20X must never reach the table; the export below checks that it is absent.
        Assert.Contains("選択されたファイルは取り込み形式が異なるため、実行できません。",
            ImportAndWait(browser, "DratatiaAgencyADM_Import.aspx", "agency.csv", "sOrgaID,sShareCode,sCol1" & vbCrLf & "demo,T20X,x" & vbCrLf))
        ' The second import holds only T20B, with a new second column (大阪 becomes 名古屋). The export
        ' still lists T20A and the script still has T20C, so an import updates rows by share code
        ' and does not empty the table first.
        Assert.Contains("取込処理が完了しました。", ImportAndWait(browser, "DratatiaAgencyADM_Import.aspx", "agency.csv",
            Header & vbCrLf & "demo,T20B,代理店B,名古屋,,,," & vbCrLf))

        Dim csv As String = ExportedFile(WebClient.Text(browser.Post("DratatiaAgencyADM_Export.aspx", "Search", "DratatiaAgencyADM_Search.aspx")))
        ' The export is expected to be UTF-8 text that starts with U+FEFF, then the header line
        ' and CRLF, with every value in double quotes.
        Assert.StartsWith(ChrW(&HFEFF) & Header & vbCrLf, csv)
        Assert.Contains("""demo"",""T20A"",""代理店A"",""東京""", csv)
        Assert.Contains("""demo"",""T20B"",""代理店B"",""名古屋""", csv)
        Assert.DoesNotContain("大阪", csv)
        Assert.DoesNotContain("T20X", csv)

        ' an employee's card edit page runs the script the import wrote on the share code (sFree4)
        Dim employee As WebClient = SignedIn(syainNo:="yamada01", password:="User1234")
        ' The frmNew fields of the employee's search page are posted to Edit.aspx, which opens the
        ' edit page of a new card.
        Dim edit As String = WebClient.Text(employee.Post("Edit.aspx", FormFields(FollowMenuLink(employee, "Edit_SearchMSD.aspx"), "frmNew")))
        Assert.Contains("id=""ID_sFree4"" name=""sFree4"" maxlength=""20"" OnKeyUp=""OnChangeShareCode();""", edit)
        ' The group captures the script path relative to the page's parent folder and stops before
        ' the query string after "?", so the fetch below puts "../" in front of it again.
        Dim script As Match = Regex.Match(edit, "<script src=""\.\./(js/demo/demo_DratatiaAgency0\.js)\?")
        Assert.True(script.Success, "the edit page loads no agency script")
        Dim js As String = WebClient.Text(employee.GetPage("../" & script.Groups(1).Value))
        Assert.Matches("case ""T20A"":\s*sCol1='代理店A';\s*sCol2='東京';", js)
        Assert.Matches("case ""T20B"":\s*sCol1='代理店B';\s*sCol2='名古屋';", js)
        Assert.Matches("case ""T20C"":\s*sCol1='O\\u0027Neil商事';", js)
        Assert.Contains("setAgencyField(""sKaisyaNm"", sCol1);", js)
    End Sub

    <Fact>
    Public Sub OnlyTheCompetenceThreeOpensTheMaster()
        ' The user01 account is redirected, so the test reads ErrPage.aspx from the Location
        ' header of the response and not from a page body.
        Assert.Contains("ErrPage.aspx", SignedIn(syainNo:="user01", password:="User1234").GetPage("DratatiaAgencyADM_Search.aspx").Headers.Location.OriginalString)
    End Sub

    ''' <summary>
    ''' The rows are passed ByRef because the check may change the list;
    ''' CheckKeepsTheLastRowOfAShareCode relies on that. The connection is opened only for the check
    ''' and closed before the result is returned.
    ''' </summary>
    Private Shared Function Checked(ByRef rows As List(Of Dictionary(Of String, String)), ByRef message As String) As Boolean
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblDratatiaAgency.tablename)
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}})
        Dim passed As Boolean = check.registerDataChecklist(rows, message, connection, Nothing)
        connection.DBClose()
        Return passed
    End Function

    ''' <summary>
    ''' Builds a row with all eight header columns; only the first three get values, the rest are
    ''' empty strings.
    ''' </summary>
    Private Shared Function Row(orgaID As String, shareCode As String, col1 As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"sOrgaID", orgaID}, {"sShareCode", shareCode}, {"sCol1", col1}, {"sCol2", ""}, {"sCol3", ""}, {"sCol4", ""}, {"sCol5", ""}, {"sCol6", ""}}
    End Function

    <Fact>
    Public Sub CheckKeepsTheLastRowOfAShareCode()
        ' Share code A appears twice. The check is expected to drop the earlier row, leaving two
        ' rows, and A's sCol1 must be "last".
        Dim rows As New List(Of Dictionary(Of String, String)) From {Row("demo", "A", "first"), Row("demo", "B", "b"), Row("demo", "A", "last")}
        Dim message As String = ""
        Assert.True(Checked(rows, message))
        Assert.Equal(2, rows.Count)
        Assert.Equal("last", rows.Single(Function(r) r("sShareCode") = "A")("sCol1"))
    End Sub

    ''' <summary>
    ''' Each case changes one thing: another organization gives Err005, a space in the share code
    ''' gives Err015, and a semicolon gives Err004.
    ''' </summary>
    <Theory>
    <InlineData("other", "A", "%DataCheck_Msg_Err005%")>
    <InlineData("demo", "A B", "%DataCheck_Msg_Err015%")>
    <InlineData("demo", "A;B", "%DataCheck_Msg_Err004%")>
    Public Sub CheckRefusesAWrongRow(orgaID As String, shareCode As String, expected As String)
        Dim message As String = ""
        Assert.False(Checked(New List(Of Dictionary(Of String, String)) From {Row(orgaID, shareCode, "x")}, message))
        Assert.Contains(expected, message)
    End Sub

    <Fact>
    Public Sub HeaderMustNameEveryColumn()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblDratatiaAgency.tablename)
        ' A header with an extra column passes. Take(7) drops sCol6, and a header without it
        ' fails, as does an empty list.
        Assert.True(check.headerCheck(Header.Split(","c).Concat({"extra"}).ToList()))
        Assert.False(check.headerCheck(Header.Split(","c).Take(7).ToList()))
        Assert.False(check.headerCheck(New List(Of String)))
    End Sub
End Class
