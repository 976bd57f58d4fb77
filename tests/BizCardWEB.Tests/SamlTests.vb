Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' SAML single sign-on and logout through the identity provider stand-in (stubs/SamlIdP, started
''' by start.sh), with the settings' Saml.WindowsIDMode 1 (the NameID is ADM.sWindowsID).
''' </summary>
Public Class SamlTests

    ''' <summary>
    ''' Redirects are not followed, so the identity provider's 302 can be read from its Location
    ''' header. One shared client serves every test.
    ''' </summary>
    Private Shared ReadOnly IdP As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})

    Private Shared Function Action(html As String, form As String) As String
        ' The form name is matched case-insensitively, and the action is HTML-decoded so entities
        ' such as &amp; in a query come out as plain characters.
        Return HttpUtility.HtmlDecode(Regex.Match(html, "<form name=""" & form & """[^>]* action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value)
    End Function

    ''' <summary>The name/value pairs of a page's hidden fields, in order.</summary>
    Private Shared Function Hidden(html As String) As String()
        ' Hidden fields are written with value first or name first. Each match yields its name,
        ' then its value, with both decoded.
        Return Regex.Matches(html, "<input type=""hidden"" (?:value=""([^""]*)"" name=""([^""]*)""|name=""([^""]*)"" value=""([^""]*)"")", RegexOptions.IgnoreCase).
            Cast(Of Match)().
            SelectMany(Function(m) If(m.Groups(2).Success, {m.Groups(2).Value, m.Groups(1).Value}, {m.Groups(3).Value, m.Groups(4).Value})).
            Select(Function(v) HttpUtility.HtmlDecode(v)).ToArray()
    End Function

    Private Shared Function Field(fields As String(), name As String) As String
        ' The value sits right after the first entry equal to name.
        Return fields(Array.IndexOf(fields, name) + 1)
    End Function

    ''' <summary>The SAML response the identity provider posts for the user, after the sign-in page's SAML button.</summary>
    Private Shared Function SignInAtIdP(browser As WebClient, user As String) As String
        Dim login As String = WebClient.Text(browser.GetPage("Login.aspx"))
        ' The sign-in page already carries a SAMLRequest. It is passed on with the user the
        ' identity provider should sign in.
        Dim form As New FormUrlEncodedContent({New KeyValuePair(Of String, String)("SAMLRequest", Field(Hidden(login), "SAMLRequest")), New KeyValuePair(Of String, String)("user", user)})
        Dim answer As String = IdP.PostAsync(Action(login, "saml"), form).Result.Content.ReadAsStringAsync().Result
        ' The identity provider answers with a form that posts back to Saml_Connect.aspx. The test
        ' returns its SAMLResponse rather than letting a browser submit it.
        Assert.Equal(WebClient.BaseUrl & "Saml_Connect.aspx", Action(answer, "saml"))
        Return Field(Hidden(answer), "SAMLResponse")
    End Function

    <Fact>
    Public Sub SamlUserSignsInAndLogsOut()
        Dim browser As New WebClient()
        Dim handover As String = WebClient.Text(browser.Post("Saml_Connect.aspx", "SAMLResponse", SignInAtIdP(browser, "taro@idp"), "RelayState", ""))
        ' taro belongs to one organization, so Saml_Connect hands over straight to autho.aspx.
        Assert.Equal("autho.aspx", Action(handover, "frm"))
        ' The handed-over passwords are empty, so the sign-in rests on the verified response in
        ' the session.
        Assert.Equal({"", ""}, {Field(Hidden(handover), "sOrgaPassword"), Field(Hidden(handover), "sSyainPassword")})
        Dim signIn = browser.Post("autho.aspx", Hidden(handover))
        Assert.Equal("/cgi/MenuOrderSystem.aspx", signIn.Headers.Location.OriginalString)
        Assert.Contains("<a href=""Saml_LogoutRequest.aspx"">", browser.Follow(signIn))

        Dim logout As String = WebClient.Text(browser.GetPage("Saml_LogoutRequest.aspx"))
        Dim request As String = Field(Hidden(logout), "SAMLRequest")
        ' The logout request is sent by query string to the form's action, and the identity
        ' provider answers with a redirect.
        Dim back = IdP.GetAsync(Action(logout, "frm") & "?SAMLRequest=" & Uri.EscapeDataString(request)).Result
        Assert.StartsWith(WebClient.BaseUrl & "Saml_LogutReturn.aspx?SAMLResponse=", back.Headers.Location.OriginalString)
        ' The Location path carries the /cgi/ prefix, which is cut because the WebClient's pages
        ' are addressed relative to it.
        Assert.Contains("<h1>ログアウト</h1>", WebClient.Text(browser.GetPage(back.Headers.Location.PathAndQuery.Substring("/cgi/".Length))))
        ' Visiting Login.aspx ends the session, so the menu then redirects to the error page.
        browser.GetPage("Login.aspx")
        Assert.Contains("ErrPage.aspx", browser.GetPage("MenuOrderSystem.aspx").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub SamlUserOfTwoOrganizationsChoosesOne()
        Dim browser As New WebClient()
        Dim handover As String = WebClient.Text(browser.Post("Saml_Connect.aspx", "SAMLResponse", SignInAtIdP(browser, "hana@idp"), "RelayState", ""))
        ' hana belongs to two organizations, so the handover goes to the organization choice
        ' instead of autho.aspx.
        Assert.Equal("Saml_OrgaSelect.aspx", Action(handover, "frm"))

        Dim choice As String = WebClient.Text(browser.Post("Saml_OrgaSelect.aspx", Hidden(handover)))
        Assert.Contains("<option value=""saml2"">SAML第二株式会社</option>", choice)
        Assert.Contains("<option value=""demo"">", choice)
        ' The choice page's hidden fields go on with selOrgaID set to saml2.
        Dim signIn = browser.Post("autho.aspx", Hidden(choice).Concat({"selOrgaID", "saml2"}).ToArray())
        Assert.Equal("/cgi/MenuOrderSystem.aspx", signIn.Headers.Location.OriginalString)
    End Sub

    <Theory>
    <InlineData("<X509Certificate>MII", "<X509Certificate>MIIA", "x509署名[X509Certificate]が不正です。")>
    <InlineData("http://127\.0\.0\.1:8090/idp", "http://127.0.0.1:9999/idp", "発行者[Issuer]が不正です。")>
    <InlineData("(<saml:Conditions [^>]*NotOnOrAfter="")[^""]*", "${1}2000-01-01T00:00:00Z", "有効期限が切れています。")>
    <InlineData("taro@idp", "hana@idp", "署名[SignatureValue]が不正です。")>
    <InlineData("<SignatureValue>.", "<SignatureValue>A", "署名[SignatureValue]が不正です。")>
    Public Sub SamlConnectRefusesWhatItsChecksRefuse(pattern As String, replacement As String, message As String)
        Dim browser As New WebClient()
        ' The response is decoded from Base64 as UTF-8 XML so each row's regex can change it
        ' before it is re-encoded.
        Dim xml As String = Encoding.UTF8.GetString(Convert.FromBase64String(SignInAtIdP(browser, "taro@idp")))
        Dim changed As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(Regex.Replace(xml, pattern, replacement)))
        Dim answer As String = WebClient.Text(browser.Post("Saml_Connect.aspx", "SAMLResponse", changed, "RelayState", ""))
        Assert.Contains(message, answer)
        ' A refused response gets its message and no handover form toward autho.aspx.
        Assert.DoesNotContain("autho.aspx", answer)
    End Sub

    <Fact>
    Public Sub SamlConnectRefusesAnUnknownEmployee()
        Dim browser As New WebClient()
        Assert.Contains("SAML認証失敗[該当社員無し]", WebClient.Text(browser.Post("Saml_Connect.aspx", "SAMLResponse", SignInAtIdP(browser, "nobody@idp"), "RelayState", "")))
    End Sub

    <Fact>
    Public Sub AuthoTakesTheSamlNameIDForNoOtherEmployee()
        ' The verified NameID is taro's: it does not stand for user01's password.
        Dim browser As New WebClient()
        Dim fields As String() = Hidden(WebClient.Text(browser.Post("Saml_Connect.aspx", "SAMLResponse", SignInAtIdP(browser, "taro@idp"), "RelayState", "")))
        ' Only the employee number is swapped. The rest of the fields are taro's, still backed by
        ' the verified response in the session.
        fields(Array.IndexOf(fields, "sSyainNo") + 1) = "user01"
        Assert.Contains("パスワードが間違っています", browser.Follow(browser.Post("autho.aspx", fields)))

        ' Without a verified response in the session, the handed-over fields sign no one in.
        Dim other As New WebClient()
        ' A fresh client has no session, so these fields alone fall back to the password check.
        Dim forged = other.Post("autho.aspx", "selOrgaID", "demo", "sOrgaPassword", "demo", "sSyainNo", "samltaro", "sSyainPassword", "x", "sWindowsID", "taro@idp")
        Assert.Contains("パスワードが間違っています", other.Follow(forged))
    End Sub
End Class
