Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports BizCardWEB

''' <summary>The signed-in user changes the password (seeded user demo / pwuser, password Pwchange1).</summary>
Public Class ChangePasswordTests

    ''' <summary>Opens the change form for the signed-in user and sends it with the given passwords.</summary>
    Private Shared Function ChangePassword(browser As WebClient, oldPassword As String, newPassword As String) As HttpResponseMessage
        ' The form is fetched first for its Token hidden field. The register post carries the
        ' token this form just issued.
        Dim form As String = WebClient.Text(browser.GetPage("ChangePassword_Edit.aspx"))
        Dim token As String = Regex.Match(form, "name=""Token"" value=""([^""]*)""").Groups(1).Value
        ' Both new-password fields get the same value, and Edit_Mode is sent empty.
        Return browser.Post("ChangePassword_Register.aspx", "Token", token, "Edit_Mode", "",
                            "pswOld", oldPassword, "pswNew1", newPassword, "pswNew2", newPassword)
    End Function

    ''' <summary>
    ''' A fresh WebClient carries no session from the caller. Success is judged only by the sign-in
    ''' redirect pointing at MenuOrderSystem.aspx.
    ''' </summary>
    Private Shared Function SignsIn(password As String) As Boolean
        Dim response = New WebClient().SignIn("demo", "demo", "pwuser", password)
        Return response.Headers.Location.OriginalString.EndsWith("MenuOrderSystem.aspx")
    End Function

    <Fact>
    Public Sub NewPasswordSignsInAndTheOldOneNoLongerDoes()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "pwuser", "Pwchange1")
        ' The seeded password Pwchange1 is changed here and set back at the end of the test, so
        ' the other tests that sign in as pwuser with Pwchange1 still can.
        Assert.Contains("データを正常に登録しました", WebClient.Text(ChangePassword(browser, "Pwchange1", "Renewed77")))

        Assert.True(SignsIn("Renewed77"))
        Assert.False(SignsIn("Pwchange1"))

        ' A new client signs in with the new password to make the change back.
        Dim again As New WebClient()
        again.SignIn("demo", "demo", "pwuser", "Renewed77")
        Assert.Contains("データを正常に登録しました", WebClient.Text(ChangePassword(again, "Renewed77", "Pwchange1")))
        Assert.True(SignsIn("Pwchange1"))
    End Sub

    <Fact>
    Public Sub WrongCurrentPasswordIsSentBackToTheForm()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "pwuser", "Pwchange1")
        Dim response = ChangePassword(browser, "Wrong1234", "Renewed88")
        ' The refused change answers with a redirect. Following it gives the change form again,
        ' carrying the error.
        Dim html As String = browser.Follow(response)

        Assert.Contains("現在のパスワードが正しくありません", html)
        Assert.Contains("action=""ChangePassword_Edit.aspx""", html)
        ' The refused change left the stored password as it was.
        Assert.True(SignsIn("Pwchange1"))
    End Sub

    <Fact>
    Public Sub SamePasswordAgainIsRefused()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "pwuser", "Pwchange1")

        ' A new password equal to the current one is refused, even though it signed in fine.
        Assert.Contains("パスワードの変更に失敗しました", browser.Follow(ChangePassword(browser, "Pwchange1", "Pwchange1")))
    End Sub

    ''' <summary>Signs in a user whose password change is due and follows the notice's form to the change page.</summary>
    Friend Shared Function SignInToTheChangePage(browser As WebClient, orgaID As String, syainNo As String, password As String, editMode As String) As String
        ' The sign-in response is followed to the notice page. The upper-case NAME/VALUE match the
        ' notice's markup exactly.
        Dim notice As String = browser.Follow(browser.SignIn(orgaID, "demo", syainNo, password))
        Assert.Contains("パスワードの変更が必要です", notice)
        Assert.Contains("action=""ChangePassword_Edit.aspx""", notice)
        Assert.Contains("NAME=""Edit_Mode"" VALUE=""" & editMode & """", notice)
        ' The test posts the notice's Edit_Mode itself instead of submitting the notice form.
        Return WebClient.Text(browser.Post("ChangePassword_Edit.aspx", "Edit_Mode", editMode))
    End Function

    <Fact>
    Public Sub PasswordOlderThanTheOrganizationsLimitMustBeChanged()
        ' User old01 of acclock is sent through the notice with Edit_Mode 1. The form states the
        ' organization's 90-day limit.
        Dim form As String = SignInToTheChangePage(New WebClient(), "acclock", "old01", "User1234", "1")

        Assert.Contains("パスワードの有効期限（90日）が過ぎています。", form)
        Assert.Contains("location.href = ""Login.aspx""", form)
    End Sub

    <Theory>
    <InlineData("pwuser", "%Password_Strength_Msg_Err001%")>
    <InlineData("pwmail99", "%Password_Strength_Msg_Err001%")>
    <InlineData("Ab1", "%Password_Strength_Msg_Err002_0%8%Password_Strength_Msg_Err002_1%20%Password_Strength_Msg_Err002_2%")>
    <InlineData("abcdefghij", "%Password_Strength_Msg_Err003_1%[%Password_Strength_str_Alphabetical%][%Password_Strength_str_Numeric%]%Password_Strength_Msg_Err003_2%")>
    <InlineData("Abcdefg12", "")>
    Public Sub PasswordFollowsTheOrganizationsRules(password As String, expected As String)
        ' Rules: 8 to 20 characters, letters and digits required, symbols not required.
        Dim organization As New Dictionary(Of String, String) From {
            {"Password_Length_min", "8"}, {"Password_Length_max", "20"},
            {"Password_inputType_EStr", "1"}, {"Password_inputType_Num", "1"}, {"Password_inputType_sym", "0"}}
        ' "pwuser" equals this employee number and "pwmail99" is the part of the e-mail before
        ' "@". Both cases expect Err001. "Ab1" is too short and gets Err002 with 8 and 20 in the
        ' text. "abcdefghij" has no digit and gets Err003.
        Dim user As New Dictionary(Of String, String) From {{"sSyainNo", "pwuser"}, {"sEMail", "pwmail99@localhost"}}
        Dim message As String = ""

        ' the rules apply where the agency mode is off; the shipped settings run it, and there any password passes
        Dim passed As Boolean = OnChangedSettings("<DratatiaAgency>ON<", "<DratatiaAgency>OFF<", Function() clsCommon.isPasswordStrength(password, organization, user, message))

        Assert.Equal(expected, message)
        ' passed must be true exactly when no message was produced. "Abcdefg12" is the only case
        ' that passes.
        Assert.Equal(expected = "", passed)
        ' Under the settings as shipped, every case of the theory passes.
        Assert.True(clsCommon.isPasswordStrength(password, organization, user, ""))
    End Sub
End Class
