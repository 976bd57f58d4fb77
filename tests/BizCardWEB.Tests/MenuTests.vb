Imports System.Net

''' <summary>The order menu, the production side's master menu, the error page and the application's error redirect.</summary>
Public Class MenuTests

    ''' <summary>
    ''' Checks what each role's menu links to, the redirect when no one is signed in, the error
    ''' page's message and post-back form, and the redirect for missing pages. Every test uses its
    ''' own WebClient, so sign-ins do not carry between tests; each one signs in first where it
    ''' needs to.
    ''' </summary>
    <Fact>
    Public Sub AdministratorsMenuLinksToTheMastersAndToSigningOut()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        Dim html As String = WebClient.Text(browser.GetPage("MenuOrderSystem.aspx"))

        ' The menu header shows the signed-in user's department and name.
        Assert.Contains("総務部 管理 花子", html)
        Assert.Contains("href=""Edit_SearchMSD.aspx""", html)
        Assert.Contains("href=""Order_SearchMSD.aspx""", html)
        Assert.Contains("href=""ADM_Search.aspx""", html)
        Assert.Contains("href=""ChangePassword_Edit.aspx""", html)
        Assert.Contains("href=""Login.aspx""", html)
    End Sub

    <Fact>
    Public Sub EmployeesMenuLeavesOutOrdersAndMasters()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        Dim html As String = WebClient.Text(browser.GetPage("MenuOrderSystem.aspx"))

        Assert.Contains("href=""Edit_SearchMSD.aspx""", html)
        Assert.Contains("href=""RRK_Search.aspx""", html)
        ' A plain employee gets the card edit and history links, but no order approval and no
        ' administrator master links.
        Assert.DoesNotContain("Order_SearchMSD.aspx", html)
        Assert.DoesNotContain("ADM_Search.aspx", html)
    End Sub

    <Fact>
    Public Sub ProductionSideAdministratorGetsTheMasterMenu()
        Dim browser As New WebClient()
        browser.SignIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        Dim html As String = WebClient.Text(browser.GetPage("MenuOrderSystem.aspx"))

        ' The production side gets the master menu heading instead of the order menu.
        Assert.Contains("<h1>マスタ管理</h1>", html)
        Assert.Contains("href=""OGM_Search.aspx""", html)
        Assert.Contains("href=""SelectOrga.aspx?md=3""", html)
        Assert.Contains("href=""Login_Seisaku.aspx""", html)
        ' No %Name% message placeholder may remain unreplaced in the page.
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)
    End Sub

    <Fact>
    Public Sub MasterSearchPagesGoBackToTheMenu()
        Dim admin As New WebClient()
        admin.SignIn("demo", "demo", "admin", "Admin1234")
        Dim production As New WebClient()
        production.SignIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        ' Each pair names the browser allowed to open the search page: the organization's
        ' administrator for ADM and MSD, the production side for OGM and Gaiji.
        For Each search In {(admin, "ADM_Search.aspx"), (admin, "MSD_Search.aspx"), (production, "OGM_Search.aspx"), (production, "Gaiji_Search.aspx")}
            Assert.Contains("function BackProc() { location.href = ""MenuOrderSystem.aspx""; }", WebClient.Text(search.Item1.GetPage(search.Item2)))
        Next
    End Sub

    <Fact>
    Public Sub MenuWithoutSigningInSendsToTheErrorPage()
        Dim browser As New WebClient()
        Dim response = browser.GetPage("MenuOrderSystem.aspx")

        ' Found is the 302 redirect. Follow then fetches its Location to read the error text.
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("ログインしていません", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub ErrorPageShowsTheMessageAndPostsTheValuesBack()
        ' %25 is an encoded %, so the page receives %Common_Msg_Err004% and shows that key's text.
        ' backURL becomes the form's action, and the other query values, such as Edit_Mode=1, are
        ' posted back as hidden fields.
        Dim html As String = WebClient.Text(New WebClient().GetPage("ErrPage.aspx?msg=%25Common_Msg_Err004%25&backURL=ChangePassword_Edit.aspx&Edit_Mode=1"))

        Assert.Contains("アクセス権がありません。", html)
        Assert.Contains("action=""ChangePassword_Edit.aspx""", html)
        Assert.Contains("NAME=""Edit_Mode"" VALUE=""1""", html)
    End Sub

    ''' <summary>
    ''' Both a page inside cgi and one a folder above it must end on the same error page.
    ''' </summary>
    <Theory>
    <InlineData("NoSuchPage.aspx")>
    <InlineData("../NoSuchPage.aspx")>
    Public Sub MissingPageIsSentToTheErrorPage(page As String)
        Dim browser As New WebClient()
        Dim response = browser.GetPage(page)

        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' The Location is under /cgi/ even when the missing page was outside it.
        Assert.Contains("/cgi/ErrPage.aspx?msg=", response.Headers.Location.OriginalString)
        Assert.Contains("システムエラー", browser.Follow(response))
    End Sub
End Class
