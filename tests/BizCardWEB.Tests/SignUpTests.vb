Imports System.Text.RegularExpressions

''' <summary>
''' Self sign-up (ADM_Edit_SignUp, ADM_SignUp_Register: the provisional entry in tblADMTmpRegist,
''' the mailed confirmation link that makes the user), and the approver search of an application
''' (ApplyADM_Search, ApplyADM_List).
''' </summary>
Public Class SignUpTests

    ''' <summary>
    ''' Posts the whole sign-up form in one request and returns the answer page's text. Given name,
    ''' department, password and every flag are fixed; only organization, staff number, surname and
    ''' mail address vary with the case.
    ''' </summary>
    Private Shared Function SignUp(browser As WebClient, orgaID As String, syainNo As String, nameSei As String, eMail As String) As String
        Return WebClient.Text(browser.Post("ADM_SignUp_Register.aspx", "sOrgaID", orgaID, "sSyainNo", syainNo, "sNameSei", nameSei, "sNameMei", "花子",
            "sBusho", "総務部", "sKanriID", "0", "sHiKanriID", "0", "sEMail", eMail, "sPassword", "Signup1234",
            "iCompetence", "0", "iRecvAplyMail", "0", "lApproval", "0", "changePass", "0", "password_mistake", "0"))
    End Function

    <Fact>
    Public Sub SignUpIsConfirmedByTheMailedLinkAndSignsIn()
        ' One client carries one cookie session through the sign-in page, the sign-up form and the
        ' register post. The links checked here are the ones a visitor follows from page to page.
        Dim browser As New WebClient()
        Assert.Contains("href = ""ADM_Edit_SignUp.aspx""", WebClient.Text(browser.GetPage("Login.aspx")))
        Assert.Contains("action=""ADM_SignUp_Register.aspx""", WebClient.Text(browser.GetPage("ADM_Edit_SignUp.aspx")))

        ' This post only makes the provisional entry. The sign-in at the end is tried only after
        ' the mailed link has been opened.
        Assert.Contains("仮登録を受け付けました。", SignUp(browser, "demo", "signup01", "登録", "signup01@example.com"))
        Dim body As String = MailTests.Body(MailTests.LastMessageTo("signup01@example.com"))
        ' Group 1 keeps the page and its id without the host, so GetPage can append it to BaseUrl.
        ' If the mail holds no such link, Value is empty and the next assertion fails.
        Dim link As String = Regex.Match(body, "http://\S+/cgi/(ADM_SignUp_Register\.aspx\?id=\w+)").Groups(1).Value
        Assert.NotEqual("", link)
        ' The greeting joins the posted surname and the fixed given name from SignUp with a space.
        Assert.Contains("登録 花子 様", body)

        Assert.Contains("ユーザ登録が完了しました。", WebClient.Text(browser.GetPage(link)))
        ' A second request for the same link must be refused, so one provisional entry cannot be
        ' registered twice.
        Assert.Contains("この申請は既に登録済みか、存在しません。", WebClient.Text(browser.GetPage(link)))
        ' A fresh client with no cookies signs in with the password SignUp posted. A redirect to
        ' the menu rather than to ErrPage.aspx shows that the user now exists.
        Assert.Equal("/cgi/MenuOrderSystem.aspx", New WebClient().SignIn("demo", "demo", "signup01", "Signup1234").Headers.Location.OriginalString)
    End Sub

    ''' <summary>
    ''' Each row breaks one check: an empty surname, a mail address without a dotted domain, an
    ''' unknown organization, and staff number user01, which other tests treat as an existing demo
    ''' user.
    ''' </summary>
    <Theory>
    <InlineData("demo", "signup02", "", "signup02@example.com", "必須項目が入力されていません。")>
    <InlineData("demo", "signup03", "登録", "signup03@localhost", "Eメールアドレスの形式が正しくありません。")>
    <InlineData("nosuch", "signup04", "登録", "signup04@example.com", "企業IDが存在しません。")>
    <InlineData("demo", "user01", "登録", "signup05@example.com", "入力内容に誤りがあります。")>
    Public Sub SignUpRefusesWhatItsCheckRefuses(orgaID As String, syainNo As String, nameSei As String, eMail As String, message As String)
        Dim answer As String = SignUp(New WebClient(), orgaID, syainNo, nameSei, eMail)
        Assert.Contains(message, answer)
        ' Every refusal page must carry the back form that posts to the sign-up edit page.
        Assert.Contains("<form action=""ADM_Edit_SignUp.aspx"" method=""post"" name=""back"">", answer)
    End Sub

    <Fact>
    Public Sub ExpiredConfirmationLinkIsRefused()
        ' The id is expected to name a provisional entry that the test data hold past its expiry.
        ' Opening it must give the expiry message instead of registering.
        Dim answer As String = WebClient.Text(New WebClient().GetPage("ADM_SignUp_Register.aspx?id=expired0000000000000000000000001"))
        Assert.Contains("登録の有効期限が切れています。", answer)
        ' The staff number of that expired entry cannot sign in; the answer redirects to
        ' ErrPage.aspx.
        Assert.Contains("ErrPage.aspx", New WebClient().SignIn("demo", "demo", "expired01", "User1234").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub ApproverSearchListsTheApplicantsApprovers()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "apply01", "User1234")
        ' A wrong Token makes the search page redirect to the error page, so the search below has
        ' to carry the session's real token.
        Assert.Contains("ErrPage.aspx", browser.GetPage("ApplyADM_Search.aspx?Token=none").Headers.Location.OriginalString)

        ' The session's page token, as the application form's approver button hands it on.
        Dim token As String = Regex.Match(WebClient.Text(browser.GetPage("ChangePassword_Edit.aspx")), "name=""Token"" value=""(\w+)""", RegexOptions.IgnoreCase).Groups(1).Value
        ' sMode A with an empty approval opens the search for apply01's approvers. The token read
        ' from the password page is the one the session holds.
        Dim search As String = WebClient.Text(browser.GetPage("ApplyADM_Search.aspx?sOrgaID=demo&loginSyainNo=apply01&sMode=A&approval=&Token=" & token))
        ' Each hidden input of the search page becomes a name and value pair in page order, the
        ' flat shape Post takes. The list request therefore repeats what the search form submits.
        Dim fields As String() = Regex.Matches(search, "<input type=""hidden"" name=""(\w+)"" value=""([^""]*)""").Cast(Of Match)().
            SelectMany(Function(m) {m.Groups(1).Value, m.Groups(2).Value}).ToArray()
        Dim list As String = WebClient.Text(browser.Post("ApplyADM_List.aspx", fields))

        ' Rows are read by their sSyainNo values. The uppercase NAME matches how this page writes
        ' it, since the pattern is case sensitive.
        Dim listed = Regex.Matches(list, "NAME=""sSyainNo"" value=""(\w+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        ' shonin01 and shonin02 must be offered, shonin03 must not be, and the applicant never
        ' appears among his own approvers.
        Assert.Contains("shonin01", listed)
        Assert.Contains("shonin02", listed)
        Assert.DoesNotContain("shonin03", listed)
        Assert.DoesNotContain("apply01", listed)
        Assert.Contains("name=""chkSentaku""", list)
    End Sub
End Class
