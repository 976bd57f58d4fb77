Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The sign-in page, signing in with the seeded organization and users, and the refusal.</summary>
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
        ' A good sign-in answers 302 with the menu as Location rather than the page itself.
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

    ''' <summary>Signs acclock / lock01 in (AccountLock: 3 wrong passwords lock it for 30 minutes) and reads the answer.</summary>
    Private Shared Function SignInLock01(browser As WebClient, password As String) As String
        Return browser.Follow(browser.SignIn("acclock", "demo", "lock01", password))
    End Function

    <Fact>
    Public Sub WrongPasswordsUpToTheCountLockTheAccountUntilTheMinutesHavePassed()
        Dim browser As New WebClient()
        ' Each wrong password up to the third gets the wrong-password message.
        For Each password As String In {"Wrong0001", "Wrong0002", "Wrong0003"}
            Assert.Contains("パスワードが間違っています", SignInLock01(browser, password))
        Next
        ' After the third wrong password, even the right one is refused as locked.
        Assert.Contains("パスワードがロックされています", SignInLock01(browser, "User1234"))

        ' The lock time set back half an hour, written as the program writes dates (web.config culture ja-JP).
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        Dim connection As clsDBConnection = OpenDatabase()
        Dim table As New clsDataTable(ADM.tableName, connection)
        table.DBSelect(table.createWhere(New Dictionary(Of String, String) From {{"sOrgaID", "acclock"}, {"sSyainNo", "lock01"}}))
        ' 31 minutes back passes the 30-minute lock.
        table.TableValue.Rows(0)(ADM.accountLock_Time) = Date.Now.AddMinutes(-31)
        table.DBUpdate()
        connection.DBClose()
        Threading.Thread.CurrentThread.CurrentCulture = culture
        Dim form As String = ChangePasswordTests.SignInToTheChangePage(browser, "acclock", "lock01", "User1234", "2")
        ' Once the lock has run out, the right password leads to the change page with the locked
        ' message.
        Assert.Contains("パスワードがロックされています。パスワードを変更してください。", form)
    End Sub

    <Fact>
    Public Sub GoodSignInClearsTheCountAndTheUserListShowsItsDate()
        ' Each round has two wrong passwords, then the right one. Without the count being cleared,
        ' the fourth wrong password in all would pass the limit of 3 and show the locked message.
        For Each round As Integer In {1, 2}
            ' A new client each time shows the count is kept per account, not per session.
            Assert.Contains("パスワードが間違っています", SignInLock01(New WebClient(), "Wrong0001"))
            Assert.Contains("パスワードが間違っています", SignInLock01(New WebClient(), "Wrong0002"))
            Assert.Equal("/cgi/MenuOrderSystem.aspx", New WebClient().SignIn("acclock", "demo", "lock01", "User1234").Headers.Location.OriginalString)
        Next

        ' SignedIn() opens the user list, filtered by employee number admin.
        Dim list As String = WebClient.Text(SignedIn().Post("ADM_List.aspx", "Search", "ADM_Search.aspx", "iRecvAplyMail", "", "sSyainNo", "admin"))
        ' The last sign-in date of the listed row must be today, in yyyy/MM/dd form.
        Assert.Contains("data-label=""最終ログイン日時"">" & Date.Today.ToString("yyyy/MM/dd"), list)
    End Sub

    <Fact>
    Public Sub EmployeeMarkedNotToSignInIsRefused()
        Dim browser As New WebClient()
        ' stop01's password is right, yet the refusal is the same one an unknown organization
        ' gets.
        Assert.Contains("加入/登録が確認できません", browser.Follow(browser.SignIn("acclock", "demo", "stop01", "User1234")))
    End Sub
End Class
