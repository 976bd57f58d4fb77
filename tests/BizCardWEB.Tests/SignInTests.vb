Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>J1: the sign-in page, signing in with the seeded organization and users, and the refusal.</summary>
Public Class SignInTests

    <Fact>
    Public Sub LoginPageShowsTheFormWithEveryKeyReplaced()
        Dim response = New WebClient().GetPage("Login.aspx")
        Dim html As String = WebClient.Text(response)

        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Assert.Contains("action=""autho.aspx""", html)
        Assert.Contains("name=""sSyainPassword""", html)
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)
    End Sub

    <Fact>
    Public Sub SignedInAdministratorReachesTheOrderMenu()
        Dim response = New WebClient().SignIn("demo", "demo", "admin", "Admin1234")

        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/cgi/MenuOrderSystem.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithTheCodesMessage()
        Dim browser As New WebClient()
        Dim response = browser.SignIn("demo", "demo", "user01", "Wrong9999")

        Assert.Contains("ErrPage.aspx", response.Headers.Location.OriginalString)
        Assert.Contains("パスワードが間違っています", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub UnknownOrganizationIsRefused()
        Dim browser As New WebClient()
        Dim response = browser.SignIn("nosuch", "nosuch", "admin", "Admin1234")

        Assert.Contains("加入/登録が確認できません", browser.Follow(response))
    End Sub
End Class
