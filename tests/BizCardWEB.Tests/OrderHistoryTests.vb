Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' The order history of hanbai (RRK_Search, RRK_List, RRK_View, RRK_Register, RRK_Delete,
''' RRK_Export): search, view one order, change it, cancel and delete orders, export the search as an
''' Excel file, and the rules of the history search (DataCheck_RRK). The rows changed are the seeded
''' copies 9011 to 9013 of tanaka01's order.
''' </summary>
Public Class OrderHistoryTests

    ''' <summary>The search page's form as its script sends it: every state (lState -1) and the changes.</summary>
    Private Shared Function Searched(browser As WebClient, page As String, ParamArray changes As String()) As String
        Dim search As String = WebClient.Text(browser.GetPage("RRK_Search.aspx"))
        Assert.Contains("<form name=""frm"" action=""RRK_List.aspx""", search)
        Assert.DoesNotContain("</div>""", search)
        Return WebClient.Text(browser.Post(page, FormFields(search, "frm", {"lState", "-1"}.Concat(changes).ToArray())))
    End Function

    <Fact>
    Public Sub AdministratorSearchesViewsChangesCancelsAndDeletesOrders()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "hadmin", "Admin1234")
        Dim list As String = Searched(browser, "RRK_List.aspx", "sSyainNo", "tanaka01")
        Assert.Contains("hanbai_202405011000t9011_9011", list)
        Assert.DoesNotContain("hanbai_202404021000a7b8_9004", list)
        Assert.Contains("RRK_View.aspx?nRowNo=9011", list)
        Assert.DoesNotMatch(Unreplaced, Shown(list))

        Dim view As String = WebClient.Text(browser.GetPage("RRK_View.aspx?nRowNo=9011&windowStatus=1"))
        Assert.Contains("<td>hanbai_202405011000t9011_9011</td>", view)
        Assert.Contains("<td>田中 次郎</td>", view)
        Assert.DoesNotMatch(Unreplaced, Shown(view))
        ' the applicant's rows sit in a table of their own, and no comment marker shows
        Assert.DoesNotMatch("</table>\s*<tr>", view)
        Assert.DoesNotContain("-->", Shown(view))

        ' the list's buttons: the make date (state 5), cancel (state 1) and delete
        Dim register As String = WebClient.Text(browser.Post("RRK_Register.aspx", "backPage", "RRK_List.aspx", "hdnMode", "", "nRowNo", "9011", "dLastPrintDate", "2026/01/15"))
        Assert.Contains("データを正常に登録しました。", register)
        Assert.Equal("5", DbValue("select lState from RRK_EX where nRowNo=9011"))
        Assert.StartsWith("2026-01-15", DbValue("select date_format(dLastPrintDate, '%Y-%m-%d') from RRK_EX where nRowNo=9011"))
        Assert.Contains("このデータは取消しされました。", WebClient.Text(browser.Post("RRK_Delete.aspx", "backPage", "RRK_List.aspx", "hdnMode", "", "nRowNo", "9012")))
        Assert.Equal("1", DbValue("select lState from RRK_EX where nRowNo=9012"))
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("RRK_Delete.aspx", "backPage", "RRK_List.aspx", "hdnMode", "DEL", "nRowNo", "9013")))
        Assert.Equal("0", DbValue("select count(*) from RRK_EX where nRowNo=9013"))

        ' the export of the same search: an Excel file (ClosedXML) with the orders
        Dim export As String = Searched(browser, "RRK_Export.aspx", "sSyainNo", "tanaka01")
        Dim link As Match = Regex.Match(export, "<A HREF=""[^""]*?(Export\\RRK_EX_[^""]+\.xlsx)""")
        Assert.True(link.Success, export)
        Using client As New HttpClient(), zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(New IO.MemoryStream(client.GetByteArrayAsync(New Uri(New Uri(WebClient.BaseUrl), "/" & link.Groups(1).Value.Replace("\", "/"))).Result))
            Dim strings As String = New IO.StreamReader(zip("xl/sharedStrings.xml").OpenReader()).ReadToEnd()
            Assert.Contains("hanbai_202405011000t9011_9011", strings)
            Assert.DoesNotContain("hanbai_202405011000t9012_9012", strings)
        End Using
    End Sub

    <Fact>
    Public Sub ProductionSidesResearchFromTheListKeepsTheOrganizationSearched()
        Dim browser As WebClient = SignedIn("0", "Seisaku0", "seisaku05", "Seisaku1234")
        Dim list As String = Searched(browser, "RRK_List.aspx", "sOrgaID", "hanbai")
        Assert.Contains("hanbai_202403011000a1b2_9001", list)
        Assert.Contains("name=""sOrgaID"" value=""hanbai""", WebClient.Text(browser.Post("RRK_Search.aspx", FormFields(list, "research"))))
    End Sub

    <Fact>
    Public Sub EmployeeSeesOnlyTheirOwnOrdersAndCannotChangeThem()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "ito01", "User1234")
        Dim list As String = Searched(browser, "RRK_List.aspx")
        Assert.Contains("hanbai_202404021000a7b8_9004", list)
        Assert.DoesNotContain("tanaka01", list)
        Assert.Contains("<input type=""hidden"" name=""chkSentaku"" value=""0"">", list)
        Dim answer = browser.Post("RRK_Delete.aspx", "hdnMode", "DEL", "nRowNo", "9004")
        Assert.Contains("ErrPage.aspx?msg=%25Common_Msg_Err004%25", answer.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub DeleteAndViewRefuseAMissingOrderNumber()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "hadmin", "Admin1234")
        Assert.Contains("このデータは削除できません。", WebClient.Text(browser.Post("RRK_Delete.aspx", "hdnMode", "DEL", "nRowNo", "")))
        Dim answer = browser.GetPage("RRK_View.aspx?windowStatus=1")
        Assert.Contains("ErrPage.aspx?msg=%25RRK_View_str_Msg001%25", answer.Headers.Location.ToString())
    End Sub

    ''' <summary>DataCheck_RRK's condition for the login user and the search form's values.</summary>
    Private Shared Function HistoryWhere(orgaID As String, syainNo As String, ParamArray form As String()) As String
        Dim connection As clsDBConnection = OpenDatabase()
        Try
            Dim dbADM As New clsDataTable(ADM.tableName, connection)
            dbADM.DBSelect("sOrgaID='" & orgaID & "' and sSyainNo='" & syainNo & "'")
            Dim dbOGM As New clsDataTable(OGM.tableName, connection)
            dbOGM.DBSelect("sOrgaID='" & orgaID & "'")
            Dim browserData As New Dictionary(Of String, String)
            For i As Integer = 0 To form.Length - 1 Step 2
                browserData.Add(form(i), form(i + 1))
            Next
            Dim check As DataCheck_base = DataCheck_base.GetInstance(RRK_EX.tableName)
            check.Proc_init(dbADM.getRow2dc(), dbOGM.getRow2dc(), browserData)
            Return check.createPageWhere(New clsDataTable(RRK_EX.tableName, connection))
        Finally
            connection.DBClose()
        End Try
    End Function

    <Fact>
    Public Sub HistorySearchKeepsUsersToTheirOrganizationAndReadsTheStateBits()
        ' states are bits: 1 = not printed (0), 4 = ordered (3); -1 is every state
        Dim where As String = HistoryWhere("hanbai", "hadmin", "lState", "5", "sOrgaID", "demo")
        Assert.Contains("lState IN(0,3)", where)
        Assert.Contains("sOrgaID = N'hanbai'", where)
        Assert.DoesNotContain("demo", where)
        Assert.DoesNotContain("lState IN", HistoryWhere("hanbai", "hadmin", "lState", "-1"))
        ' an employee sees only their own orders, an approver also their group's
        Assert.Contains("sSyainNo = 'ito01'", HistoryWhere("hanbai", "ito01", "lState", "-1"))
        Assert.Contains("sOwn_HikanriID", HistoryWhere("hanbai", "boss02", "lState", "-1"))
        ' the production side (organization 0) searches the organization it names
        Assert.Contains("sOrgaID = N'hanbai'", HistoryWhere("0", "seisaku05", "lState", "-1", "sOrgaID", "hanbai"))
        ' the paper mode's radio values are one above the stored ones (2 = two-sided, stored 1)
        Assert.Contains("lPAPR_MODE", HistoryWhere("hanbai", "hadmin", "lState", "-1", "lPAPR_MODE", "2"))
        Assert.Throws(Of Exception)(Function() HistoryWhere("hanbai", "hadmin", "lState", "-1", "selOrderDateS", "昨日"))
    End Sub
End Class
