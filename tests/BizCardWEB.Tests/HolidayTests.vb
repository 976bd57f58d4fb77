Imports System.Text.RegularExpressions

''' <summary>The holidays calendar (tblHoliday), kept by the production side.</summary>
Public Class HolidayTests

    ''' <summary>
    ''' Holidays are kept by the production organization "0".
    ''' </summary>
    Private Shared Function ProductionSide() As WebClient
        Return SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
    End Function

    ''' <summary>
    ''' Returns the names of the checked boxes in page order. Each name is CB followed by month and
    ''' day (MMDD), so CB0505 is 5 May.
    ''' </summary>
    Private Shared Function CheckedDays(calendar As String) As List(Of String)
        Return Regex.Matches(calendar, "checked name=""(CB\d{4})""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Private Shared Function OpenYear(browser As WebClient, year As String) As String
        Dim choice As String = WebClient.Text(browser.GetPage("Holiday_SelectYear.aspx"))
        ' The year choice page preselects next year.
        Assert.Contains("<OPTION value=""" & (DateTime.Now.Year + 1) & """ selected>", choice)
        ' The token read from the choice page must go with the post. Edit_Mode U opens the chosen
        ' year for editing.
        Return WebClient.Text(browser.Post("Holiday_Edit.aspx", "Token", TokenOf(choice), "Edit_Mode", "U", "targetYear", year))
    End Function

    Private Shared Function Register(browser As WebClient, calendar As String, ParamArray days As String()) As String
        ' Always registers for 2031, whatever calendar was read. Each holiday is posted as its box
        ' name with the value 1, and days left out are sent as not checked.
        Dim fields As New List(Of String) From {"Token", TokenOf(calendar), "targetYear", "2031"}
        For Each d As String In days
            fields.AddRange({d, "1"})
        Next
        Return WebClient.Text(browser.Post("Holiday_Register.aspx", fields.ToArray()))
    End Function

    <Fact>
    Public Sub ProductionSideSetsTheHolidaysOfAYearAndChangesThem()
        Dim browser As WebClient = ProductionSide()
        Dim calendar As String = OpenYear(browser, "2031")
        ' The first opening of 2031 is expected to check every Saturday and Sunday. 365 days cover
        ' 2031, which is not a leap year.
        Dim weekends As Integer = Enumerable.Range(0, 365).Select(Function(d) New DateTime(2031, 1, 1).AddDays(d)).Count(Function(d) d.DayOfWeek = DayOfWeek.Saturday Or d.DayOfWeek = DayOfWeek.Sunday)
        Assert.Equal(weekends, CheckedDays(calendar).Count)
        Assert.Contains("name=""targetYear"" value=""2031""", calendar)

        Assert.Contains("データを正常に登録しました。", Register(browser, calendar, "CB0101", "CB0102", "CB0505", "CB1231"))
        calendar = OpenYear(browser, "2031")
        ' After registering, exactly the posted days are checked, and the weekends are no longer
        ' checked.
        Assert.Equal({"CB0101", "CB0102", "CB0505", "CB1231"}, CheckedDays(calendar))

        ' Posting fewer days removes CB0102 and CB0505, so a register replaces the year's holidays
        ' instead of adding to them.
        Assert.Contains("データを正常に登録しました。", Register(browser, calendar, "CB0101", "CB1231"))
        Assert.Equal({"CB0101", "CB1231"}, CheckedDays(OpenYear(browser, "2031")))
    End Sub

    <Fact>
    Public Sub RegisterWithAStaleTokenIsRefused()
        ' A token the site did not issue is refused.
        Dim response = ProductionSide().Post("Holiday_Register.aspx", "Token", "stale", "targetYear", "2032", "CB0101", "1")
        Assert.Contains("ErrPage.aspx", response.Headers.Location.OriginalString)
        ' The error key travels escaped in the redirect's query, so it is unescaped before
        ' matching.
        Assert.Contains("Register_PageBase_Msg_Error003", Uri.UnescapeDataString(response.Headers.Location.OriginalString))
    End Sub

    <Fact>
    Public Sub CustomerOrganizationCannotOpenTheCalendar()
        ' The default sign-in, a customer organization, is redirected to the error page.
        Assert.Contains("ErrPage.aspx", SignedIn().GetPage("Holiday_SelectYear.aspx").Headers.Location.OriginalString)
    End Sub
End Class
