Imports System.IO.Compression

Imports TKMP

Public Class Saml_LogoutRequest
    Inherits Master_PageBase

#Region "初期化"
    '------------------------------------------------
    Sub New()
    End Sub

#End Region

#Region "未使用定義"
    ''' <summary>
    ''' The DB session data loaded here is read later by SAML_SLORequst_SAMLRequest_Make for the
    ''' NameID and SessionIndex values.
    ''' </summary>
    Protected Overrides Sub startProc()
        '共通の処理 SessionにDB値が存在するならセット
        getDBsessionData()

    End Sub
    ''' <summary>
    ''' An empty string is returned, so this page supplies no back function.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

#End Region

    ''' <summary>
    ''' ログアウトページ
    ''' 契約先に対してリダイレクトするページ
    ''' </summary>
    Public Overrides Sub mainProc()
        ' mainProc builds the logout request, deflates and Base64-encodes it, then puts the URL
        ' and the payload into this template.
        HTMLFileName = "Saml_LogoutRequest.html"
        Dim IDPurl As String = clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO_RequestURL)
        Dim sqlccommand As String = ""
        Dim samlRequestStr As String = ""
        Dim relayState As String = ""
        Dim sigAlg As String = ""
        Dim signature As String = ""

        '------------------------------------------------
        'SAMLRequestを作る
        samlRequestStr = SAML_SLORequst_SAMLRequest_Make()

        ' The relay state is the current ASP.NET session ID; sigAlg and signature come from the
        ' settings.
        relayState = Session.SessionID
        sigAlg = clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO_SigAlg)
        signature = clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO_Signature)

        'Requestをdeflate処理後Base64変換
        samlRequestStr = MakeResponseString(samlRequestStr)

        'HTML側書き換え
        setReplace_Value("%JUMPURL%", clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO_RequestURL))
        ' Only the encoded request is substituted. %JUMPURL% above gets the same configured SLO
        ' request URL as IDPurl.
        setReplace_Value("%SAMLRequest_Value%", samlRequestStr)
    End Sub

#Region "サブルーチン"
    ''' <summary>
    ''' SAMLRequestを作る
    ''' </summary>
    Protected Function SAML_SLORequst_SAMLRequest_Make() As String
        'サンプル
        'SAML\sample_saml_slo_request.html

        'テンプレート読み込み
        Dim samlRequestTmpFilepath As String = System.Web.HttpContext.Current.Server.MapPath("../") + "cgi\saml_fmt\slo_request.html"
        ' The template is read from cgi\saml_fmt\slo_request.html, one level above the current
        ' path, as UTF-8.
        Dim reader As IO.StreamReader = Nothing
        Dim samlRequestStr As String = ""
        ' If the file is missing or cannot be read, the Catch builds an inline LogoutRequest. It
        ' has the same %ID%, %IssueInstant%, %Destination%, %Issuer%, %NameID% and %SessionIndex%
        ' placeholders, so the substitutions below work on either source.
        Try
            reader = New IO.StreamReader(samlRequestTmpFilepath, System.Text.Encoding.UTF8)
            samlRequestStr = reader.ReadToEnd()
            reader.Close()
        Catch ex As Exception
            '読み込みできなかった時の内部固定情報
            samlRequestStr = "<samlp:LogoutRequest xmlns:samlp=""urn:oasis:names:tc:SAML:2.0:protocol"""
            samlRequestStr = samlRequestStr + " xmlns:saml=""urn:oasis:names:tc:SAML:2.0:assertion"""
            samlRequestStr = samlRequestStr + "			ID = ""%ID%"""
            samlRequestStr = samlRequestStr + "			Version = ""2.0"""
            samlRequestStr = samlRequestStr + "			IssueInstant = ""%IssueInstant%"""
            samlRequestStr = samlRequestStr + "			Destination = ""%Destination%"""
            samlRequestStr = samlRequestStr + "                     >"
            samlRequestStr = samlRequestStr + "    <saml:Issuer>%Issuer%</saml:Issuer>"
            samlRequestStr = samlRequestStr + "    <saml:NameID Format=""urn:oasis:names:tc:SAML:1.1:nameid-format:unspecified"">%NameID%</saml:NameID>"
            samlRequestStr = samlRequestStr + "    <samlp:SessionIndex>%SessionIndex%</samlp:SessionIndex>"
            samlRequestStr = samlRequestStr + "</samlp:LogoutRequest>"
        End Try

        'パラメータ生成
        'Issueinstantへの属性値	メッセージの発行時刻（YYYY-MM-DDThh:mm:ssZ）	2005-01-31T12:00:00Z
        Dim samlRequestId As String = "_" + Guid.NewGuid().ToString()
        ' The request ID is "_" plus a new GUID, with the dashes removed during substitution. This
        ' gives "_" followed by 32 hex digits, so the ID never starts with a digit.
        Dim dt As DateTime = DateTime.UtcNow
        ' A UTC time is used with literal T and Z. For example, 12:30:00 UTC on 2013-01-30 gives
        ' "2013-01-30T12:30:00Z".
        Dim IssueInstant As String = Format(dt, "yyyy-MM-ddTHH:mm:ssZ")
        'Samlリクエストを受ける契約先のSAML SP PATH	契約先のSAML SP URL
        Dim RequestUUrl_Dist As String = clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO_RequestURL_Destination)
        'Issuerへの属性	IdP のエンティティID
        Dim issuer As String = clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO_Issuer)

        'パラメータ置き換え
        'Response --->
        'idパラメータは頭にアンダーバーを付けるか、数字のアプリケーションにしない(数字の場合100などと + ?になる）
        '%ID%	idの一部へのパラメータ	20130112110600001
        samlRequestStr = samlRequestStr.Replace("%ID%", Replace(samlRequestId, "-", ""))
        '%IssueInstant%	IssueInstantへのパラメータ	2013-01-30T12:30:00Z
        samlRequestStr = samlRequestStr.Replace("%IssueInstant%", IssueInstant)
        '%Destination%	Destinationへのパラメータ	契約先のSAML SP URL
        samlRequestStr = samlRequestStr.Replace("%Destination%", RequestUUrl_Dist)
        '%Issuer%	Issuerへの属性	IdP のエンティティID
        samlRequestStr = samlRequestStr.Replace("%Issuer%", issuer)


        '%NameID% NameIDの"amlp:NameID Format="urn:oasis:names:tc:SAML:1.1:nameid-format:transient" への属性	IDP内でマスクされた一時的な識別子	1f87037-4923-1038-8231-a3390f8fe9219
        Dim sNameID As String = ""
        ' NameID is the session's sWindowsID. When that is empty, sSyainNo is used instead.
        sNameID = DBsessionData("sWindowsID")
        clsLog.Debug("sNameID=" & sNameID)
        If sNameID.Length = 0 Then
            sNameID = DBsessionData("sSyainNo")
            clsLog.Debug("sNameID=" & sNameID)
        End If
        ' Every %NameID% occurrence is replaced with the chosen identifier; the SessionIndex from
        ' the session data follows.
        samlRequestStr = samlRequestStr.Replace("%NameID%", sNameID)

        '%SessionIndex% ---> 	
        '%SessionIndex% ログアウト要求を出したユーザーの認証コンテキストを一意に識別する識別子
        samlRequestStr = samlRequestStr.Replace("%SessionIndex%", DBsessionData("sSessionIndex"))

        ' The result is plain XML; compression and Base64 happen afterwards in MakeResponseString.
        Return samlRequestStr

    End Function
    ''' <summary>
    ''' httpPost posts sPostValue with the given content type, logs the response body, and returns
    ''' an empty string.
    ''' </summary>
    Private Shared Function httpPost(sURL As String, sPostValue As String, _
                                     Optional ByVal sContentType As String = "application/x-www-form-urlencoded") As String
        clsLog.Debug("sURL=" + sURL)
        clsLog.Debug("sPostValue=" + sPostValue)
        clsLog.Debug("sContentType=" + sContentType)

        Dim postDataBytes As Byte()
        ' ASCII encoding turns every non-ASCII character into "?", so the post value should
        ' already be URL-encoded ASCII.
        postDataBytes = System.Text.Encoding.ASCII.GetBytes(sPostValue)
        clsLog.Debug("postDataBytes.Length=" & postDataBytes.Length)
        Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(sURL)

        'ポスト送信する場合
        req.Method = "POST"
        req.ContentType = sContentType
        ' ContentLength must equal the byte count written to the request stream below.
        req.ContentLength = postDataBytes.Length
        Dim reqStream As System.IO.Stream = req.GetRequestStream()
        reqStream.Write(postDataBytes, 0, postDataBytes.Length)
        reqStream.Close()
        ' GetResponse sends the request and waits. A non-success HTTP status raises a WebException
        ' that is not caught here.
        Dim resp As System.Net.WebResponse = req.GetResponse()
        Dim respStream As System.IO.Stream = resp.GetResponseStream()
        Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim reader As New System.IO.StreamReader(respStream, enc)
        clsLog.Debug(reader.ReadToEnd.ToString())
        reader.Close()
        Return ""

    End Function

    ''' <summary>
    ''' base64をする
    ''' </summary>
    ''' <param name="sStr"></param>
    ''' <returns></returns>
    Private Function MakeResponseString(ByVal sStr As String) As String
        Const sUTF8name As String = "utf-8"
        Dim ResponseStr As String
        Dim Utf8Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(sUTF8name)
        ResponseStr = ""
        clsLog.Debug("sStr=" + sStr)
        ' The request is deflated, then Base64-encoded; the Base64 text is both logged and
        ' returned.
        Dim sDelflateStr As Byte() = CompressStr(sStr)
        Dim sDelflateBase64Str = Convert.ToBase64String(sDelflateStr)
        clsLog.Debug("sDelflateBase64Str=" + sDelflateBase64Str)

        ResponseStr = sDelflateBase64Str
        Return ResponseStr

    End Function

    ''' <summary>
    ''' deflate圧縮処理
    ''' </summary>
    ''' <param name="sStr"></param>
    ''' <returns></returns>
    Private Function CompressStr(ByVal sStr As String) As Byte()
        ' The string is encoded as UTF-8 before compression.
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sStr)
        Using uncompressedStream As New System.IO.MemoryStream()
            ' leaveOpen is True, so disposing the DeflateStream flushes its final block without
            ' closing the MemoryStream. That is why ToArray is called only after the inner Using
            ' ends.
            Using deflateStream As New DeflateStream(uncompressedStream, CompressionMode.Compress, True)
                deflateStream.Write(bytes, 0, bytes.Length)

            End Using
            ' DeflateStream writes raw deflate data with no zlib header.
            Return uncompressedStream.ToArray
        End Using

    End Function

#End Region


End Class
