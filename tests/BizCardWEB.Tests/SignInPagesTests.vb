Imports System.Net

''' <summary>Signing out, the maintenance notice, the production side's sign-in, the organization choice and the directory sign-in.</summary>
Public Class SignInPagesTests

    <Fact>
    Public Sub SigningOutEndsTheSession()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        Assert.Equal(HttpStatusCode.OK, browser.GetPage("MenuOrderSystem.aspx").StatusCode)

        ' Visiting Login.aspx ends the session. The same menu page that answered OK now sends the
        ' client away.
        browser.GetPage("Login.aspx")
        Dim response = browser.GetPage("MenuOrderSystem.aspx")

        Assert.Contains("ログインしていません", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub OrganizationUnderMaintenanceSeesTheNotice()
        Dim browser As New WebClient()
        browser.SignIn("mente", "Mente1234", "m01", "Mente5678")
        Dim response = browser.GetPage("MenuOrderSystem.aspx")

        ' The maintenance organization signs in, but the menu redirects to the notice.
        Assert.Equal("/cgi/Maintenance.aspx", response.Headers.Location.OriginalString)
        Assert.Contains("ただいまメンテナンス中です", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub MaintenanceSignInPageShowsTheNoticeAndTheForm()
        Dim html As String = WebClient.Text(New WebClient().GetPage("Login_mente.aspx"))

        Assert.Contains("ただいまメンテナンス中です", html)
        Assert.Contains("name=""sSyainPassword""", html)
        ' The page template's %KEY% placeholders must all be replaced. Any word between percent
        ' signs left in the page fails the test.
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)
    End Sub

    <Fact>
    Public Sub ProductionSignInPageSignsIntoOrganizationZero()
        Dim html As String = WebClient.Text(New WebClient().GetPage("Login_Seisaku.aspx"))

        Assert.Contains("action=""autho.aspx""", html)
        ' The production sign-in fixes the organization field to 0.
        Assert.Contains("name=""sOrgaID"" value=""0""", html)
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)
    End Sub

    <Fact>
    Public Sub ProductionSideChoosesTheOrganizationOfAMaster()
        Dim browser As New WebClient()
        browser.SignIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        Dim html As String = WebClient.Text(browser.GetPage("SelectOrga.aspx?md=3"))

        ' md=3 sends the chosen organization on to the delivery search page.
        Assert.Contains("action=""Haiso_search.aspx""", html)
        Assert.Contains("<OPTION VALUE=""demo""", html)
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)
    End Sub

    <Fact>
    Public Sub OrganizationChoiceIsRefusedToAnOrganizationsUser()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        Dim response = browser.GetPage("SelectOrga.aspx?md=3")

        Assert.Contains("アクセス権がありません", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub DirectorySignInPageAsksForTheAccount()
        Dim html As String = WebClient.Text(New WebClient().GetPage("Authentication.aspx"))

        Assert.Contains("name=""txtID""", html)
        Assert.Contains("name=""txtPassword""", html)
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)
    End Sub

    <Fact>
    Public Sub DirectoryUserSignsInAsThatEmployee()
        Dim browser As New WebClient()
        ' Following the redirect after the directory sign-in lets the session be set before the
        ' menu is read.
        browser.Follow(browser.Post("Authentication.aspx", "txtID", "ldapuser", "txtPassword", "Dir12345"))
        Dim html As String = WebClient.Text(browser.GetPage("MenuOrderSystem.aspx"))

        Assert.Contains("ディレクトリ 利用者", html)
    End Sub

    <Theory>
    <InlineData("ldapuser", "Wrong9999")>
    <InlineData("nobody", "Dir12345")>
    Public Sub DirectoryRefusesAWrongPasswordAndAnUnknownID(id As String, password As String)
        Dim browser As New WebClient()
        Dim response = browser.Post("Authentication.aspx", "txtID", id, "txtPassword", password)

        ' A refused sign-in shows the form again, and no session is left, as the menu check shows.
        Assert.Contains("name=""txtPassword""", WebClient.Text(response))
        Assert.Contains("ログインしていません", browser.Follow(browser.GetPage("MenuOrderSystem.aspx")))
    End Sub
End Class
