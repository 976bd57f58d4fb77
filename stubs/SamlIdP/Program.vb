' Stand-in for the SAML identity provider, the sign-in service that the SAML single sign-on
' (Login's SAML button, Saml_Connect, Saml_LogoutRequest) sends users to. It listens on 127.0.0.1
' (port from the first argument, 8090 if none) and has no users of its own: whoever gives a name
' at its sign-in form is signed in under that name (the NameID).
'   GET  /sso?SAMLRequest=..  the sign-in form for an AuthnRequest (raw deflate, base64)
'   POST /sso                 answers with a page that posts a SAMLResponse to the request's
'                             AssertionConsumerServiceURL: a Response whose Assertion is signed
'                             (XML-DSig, RSA-SHA256) with the test key in idp-test.pfx (password
'                             "test"); the certificate travels in the signature's KeyInfo
'   GET  /slo?SAMLRequest=..  a LogoutRequest: ends the session and sends the browser back to
'                             the service's Saml_LogutReturn.aspx with a LogoutResponse
' Arguments: port, the service's page address (http://127.0.0.1:8080/cgi/ if none), the key file
' (idp-test.pfx beside the program if none). Its entity ID (Issuer) is http://127.0.0.1:<port>/idp.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Text
Imports System.Web
Imports System.Xml

''' <summary>
''' Answers one request at a time from the loop in Main. Serve inflates each request's SAMLRequest
''' before it looks at the path, so a request without one ends in the catch in Main and gets a 400
''' page. On /sso the name form comes back until a POST carries a non-empty name; then
''' SignedResponse signs an Assertion for that name and the page posts it on. The session indexes it
''' issues exist only in the in-memory set, so after a restart /slo answers Requester for every
''' earlier index.
''' </summary>
Module Program
    Private Const SAMLP As String = "urn:oasis:names:tc:SAML:2.0:protocol"
    Private Const SAML As String = "urn:oasis:names:tc:SAML:2.0:assertion"
    Private issuer As String
    Private spBase As String
    Private cert As X509Certificate2
    Private ReadOnly sessions As New HashSet(Of String)

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 8090)
        spBase = If(args.Length > 1, args(1), "http://127.0.0.1:8080/cgi/")
        Dim keyFile As String = If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "idp-test.pfx"))
        cert = New X509Certificate2(keyFile, "test", X509KeyStorageFlags.Exportable)
        issuer = "http://127.0.0.1:" & port & "/idp"
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("SAML identity provider stand-in on 127.0.0.1:" & port & ", issuer " & issuer)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Serve(context)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Answer(context, 400, Page("Error", HttpUtility.HtmlEncode(ex.Message)))
            End Try
        Loop
    End Sub

    Private Sub Serve(context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim values As Specialized.NameValueCollection = request.QueryString
        If request.HttpMethod = "POST" Then
            Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
                values = HttpUtility.ParseQueryString(reader.ReadToEnd(), Encoding.UTF8)
            End Using
        End If
        Dim samlRequest As XmlDocument = Inflate(values("SAMLRequest"))
        Dim relayState As String = If(values("RelayState"), "")
        Select Case request.Url.AbsolutePath
            Case "/sso"
                Dim acs As String = samlRequest.DocumentElement.GetAttribute("AssertionConsumerServiceURL")
                If acs = "" Then acs = spBase & "Saml_Connect.aspx"
                Dim user As String = If(values("user"), "").Trim()
                If request.HttpMethod <> "POST" OrElse user = "" Then
                    Answer(context, 200, Page("Sign in",
                        "<form method=""post"" action=""/sso"">" &
                        Hidden("SAMLRequest", values("SAMLRequest")) & Hidden("RelayState", relayState) &
                        "<label>User: <input type=""text"" name=""user""></label> <input type=""submit"" value=""Sign in""></form>"))
                    Return
                End If
                Dim response As String = SignedResponse(user, acs, samlRequest.DocumentElement.GetAttribute("ID"))
                Console.WriteLine("signed in " & user & " for " & acs)
                Answer(context, 200, Page("Signed in",
                    "<form name=""saml"" method=""post"" action=""" & HttpUtility.HtmlAttributeEncode(acs) & """>" &
                    Hidden("SAMLResponse", Convert.ToBase64String(Encoding.UTF8.GetBytes(response))) & Hidden("RelayState", relayState) &
                    "<input type=""submit"" value=""Continue""></form><script>document.saml.submit();</script>"))
            Case "/slo"
                Dim ns As New XmlNamespaceManager(samlRequest.NameTable)
                ns.AddNamespace("samlp", SAMLP)
                ns.AddNamespace("saml", SAML)
                Dim nameID As String = samlRequest.SelectSingleNode("//saml:NameID", ns).InnerText
                Dim sessionIndex As String = samlRequest.SelectSingleNode("//samlp:SessionIndex", ns).InnerText
                ' Logout succeeds on the session index alone. The NameID of the LogoutRequest is
                ' only written to the console and is never compared with the name that index was
                ' issued for.
                Dim status As String = If(sessions.Remove(sessionIndex), "Success", "Requester")
                Console.WriteLine("logout " & nameID & " " & sessionIndex & ": " & status)
                Dim logoutResponse As String = "<samlp:LogoutResponse xmlns:samlp=""" & SAMLP & """ xmlns:saml=""" & SAML & """ ID=""_" & Guid.NewGuid().ToString("N") &
                    """ Version=""2.0"" IssueInstant=""" & Instant(0) & """ InResponseTo=""" & samlRequest.DocumentElement.GetAttribute("ID") & """>" &
                    "<saml:Issuer>" & issuer & "</saml:Issuer><samlp:Status><samlp:StatusCode Value=""urn:oasis:names:tc:SAML:2.0:status:" & status & """/></samlp:Status></samlp:LogoutResponse>"
                ' The LogoutResponse goes back as query text with no SigAlg or Signature
                ' parameter, so it is unsigned. Only the Assertion of a sign-in carries a
                ' signature.
                context.Response.Redirect(spBase & "Saml_LogutReturn.aspx?SAMLResponse=" & HttpUtility.UrlEncode(Deflate(logoutResponse)) & "&RelayState=" & HttpUtility.UrlEncode(relayState))
                context.Response.Close()
            Case Else
                Answer(context, 404, Page("Not found", ""))
        End Select
    End Sub

    ''' <summary>A Response for the user, its Assertion signed (enveloped signature after the Issuer).</summary>
    Private Function SignedResponse(user As String, acs As String, inResponseTo As String) As String
        Dim assertionID As String = "_" & Guid.NewGuid().ToString("N")
        Dim sessionIndex As String = "_" & Guid.NewGuid().ToString("N")
        sessions.Add(sessionIndex)
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.LoadXml(
            "<samlp:Response xmlns:samlp=""" & SAMLP & """ xmlns:saml=""" & SAML & """ ID=""_" & Guid.NewGuid().ToString("N") & """ Version=""2.0"" IssueInstant=""" & Instant(0) & """ Destination=""" & Attr(acs) & """ InResponseTo=""" & Attr(inResponseTo) & """>" &
            "<saml:Issuer>" & issuer & "</saml:Issuer>" &
            "<samlp:Status><samlp:StatusCode Value=""urn:oasis:names:tc:SAML:2.0:status:Success""/></samlp:Status>" &
            "<saml:Assertion ID=""" & assertionID & """ Version=""2.0"" IssueInstant=""" & Instant(0) & """>" &
            "<saml:Issuer>" & issuer & "</saml:Issuer>" &
            "<saml:Subject><saml:NameID Format=""urn:oasis:names:tc:SAML:1.1:nameid-format:unspecified"">" & Attr(user) & "</saml:NameID>" &
            "<saml:SubjectConfirmation Method=""urn:oasis:names:tc:SAML:2.0:cm:bearer""><saml:SubjectConfirmationData InResponseTo=""" & Attr(inResponseTo) & """ NotOnOrAfter=""" & Instant(5) & """ Recipient=""" & Attr(acs) & """/></saml:SubjectConfirmation></saml:Subject>" &
            "<saml:Conditions NotBefore=""" & Instant(-1) & """ NotOnOrAfter=""" & Instant(5) & """/>" &
            "<saml:AuthnStatement AuthnInstant=""" & Instant(0) & """ SessionIndex=""" & sessionIndex & """><saml:AuthnContext><saml:AuthnContextClassRef>urn:oasis:names:tc:SAML:2.0:ac:classes:unspecified</saml:AuthnContextClassRef></saml:AuthnContext></saml:AuthnStatement>" &
            "</saml:Assertion></samlp:Response>")
        Dim assertion As XmlElement = CType(doc.GetElementsByTagName("Assertion", SAML)(0), XmlElement)
        Dim signed As New SignedXml(doc) With {.SigningKey = cert.GetRSAPrivateKey()}
        signed.SignedInfo.CanonicalizationMethod = SignedXml.XmlDsigExcC14NTransformUrl
        signed.SignedInfo.SignatureMethod = "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256"
        Dim reference As New Reference("#" & assertionID) With {.DigestMethod = "http://www.w3.org/2001/04/xmlenc#sha256"}
        reference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        reference.AddTransform(New XmlDsigExcC14NTransform())
        signed.AddReference(reference)
        signed.KeyInfo = New KeyInfo()
        signed.KeyInfo.AddClause(New KeyInfoX509Data(cert))
        signed.ComputeSignature()
        assertion.InsertAfter(doc.ImportNode(signed.GetXml(), True), assertion.FirstChild)
        Return doc.OuterXml
    End Function

    Private Function Instant(minutes As Integer) As String
        Return DateTime.UtcNow.AddMinutes(minutes).ToString("yyyy-MM-ddTHH:mm:ssZ")
    End Function

    ''' <summary>Text for XML: an attribute value or element content.</summary>
    Private Function Attr(value As String) As String
        Return System.Security.SecurityElement.Escape(If(value, ""))
    End Function

    ''' <summary>A SAML message of the redirect binding: raw deflate, then base64.</summary>
    Private Function Inflate(value As String) As XmlDocument
        Dim doc As New XmlDocument()
        If String.IsNullOrEmpty(value) Then Throw New InvalidDataException("no SAMLRequest")
        Using input As New DeflateStream(New MemoryStream(Convert.FromBase64String(value)), CompressionMode.Decompress), reader As New StreamReader(input, Encoding.UTF8)
            doc.LoadXml(reader.ReadToEnd())
        End Using
        Return doc
    End Function

    Private Function Deflate(xml As String) As String
        Using output As New MemoryStream()
            Using deflater As New DeflateStream(output, CompressionMode.Compress, True)
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(xml)
                deflater.Write(bytes, 0, bytes.Length)
            End Using
            Return Convert.ToBase64String(output.ToArray())
        End Using
    End Function

    Private Function Hidden(name As String, value As String) As String
        Return "<input type=""hidden"" name=""" & name & """ value=""" & HttpUtility.HtmlAttributeEncode(If(value, "")) & """>"
    End Function

    Private Function Page(title As String, body As String) As String
        Return "<!DOCTYPE html><html><head><meta charset=""utf-8""><title>Test identity provider: " & title & "</title></head><body><h1>" & title & "</h1>" & body & "</body></html>"
    End Function

    Private Sub Answer(context As HttpListenerContext, status As Integer, html As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(html)
        context.Response.StatusCode = status
        context.Response.ContentType = "text/html; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
