Option Explicit On

Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Web
Imports System.Xml

''' <summary>
''' Shared helpers for the SAML sign-in flow. CommonSetup fills a tIni from settings, and GetSAML
''' fills a tSAMLData from the posted response XML. VerifySAML then checks the second against the
''' first. Separate helpers build the HTML for error pages and for logout links.
''' </summary>
Public Class clsSamlConnect

    Public Const SAML_ERR_HTML = "Saml_Connect_Error.html"
    ''' <summary>
    ''' MakeErrHTML joins this to clsCommon.getBaseDirectory() by plain string concatenation, so the
    ''' base directory must end with a path separator.
    ''' </summary>
    Public Const HTM_DIR = "saml\htm_fmt\"
    Public Const SETUP_DIR = "saml\user_setup\"

    ''' <summary>
    ''' Holds the verification settings. Each g* field is the raw setting text. The v* arrays are
    ''' those texts split on tab and stay Nothing when the raw text is blank.
    ''' </summary>
    Public Structure tIni
        Public gIni_JumpURL As String               'ジャンプURL
        Public gIni_sOrgaID As String               'オルガID   
        Public gIni_sOrgaPass As String             'オルガPASS 
        Public gIniVerify_Issuer As String          '確認処理/Issuer
        ''' <summary>
        ''' Each accepted issuer, one per tab-separated entry. For example, "A" &amp; vbTab &amp;
        ''' "B" gives {"A","B"}. Entries are not trimmed, so a space around a tab becomes part of
        ''' the entry.
        ''' </summary>
        Public viniVerify_Issuer() As String        '確認処理/Issuer
        Public gIniVerify_x509Certificate As String '確認処理/x509Certificate
        Public viniVerify_x509Certificate() As String        '確認処理/x509Certificate
        ''' <summary>
        ''' Only the exact text "ON" turns on the NotOnOrAfter check in VerifySAML; "on", "1" or
        ''' blank leave it off.
        ''' </summary>
        Public gIniVerify_ExpirationDate As String  '確認処理/有効期限
    End Structure

    ''' <summary>
    ''' %MSG% is a placeholder that a caller replaces with detail text before sending this fragment.
    ''' </summary>
    Public Shared ERR_INFO = "<br><Br><div align=center>" &
                            "システム障害が発生しました。<br>" &
                            "ご迷惑をお掛けしますが今しばらくお待ち頂けますでしょうか" &
                            "%MSG%" &
                            "</div>"

    ''' <summary>
    ''' Filled by GetSAML. Fields come back as empty strings when the attribute lookup finds
    ''' nothing. sResponse keeps the raw XML so that CheckSignature can parse it again with
    ''' whitespace intact.
    ''' </summary>
    Public Structure tSAMLData
        Public sIssuer As String
        Public sAssertion_ID As String
        Public sAssertion_IssueInstant As String

        Public sSignature_SignatureValue As String
        Public sSignature_KeyInfo_X509Data_X509Certificate As String
        Public sSubject_NameID As String
        Public sSubject_Recipient As String
        Public sConditions_NotBefore As String
        Public sConditions_NotOnOrAfter As String
        Public sSessionIndex As String
        Public sResponse As String
    End Structure

    ''' <summary>
    ''' Returns True when getXMLCommonSetupValue found at least one non-empty setting; otherwise it
    ''' logs the failure and returns False. stCommonSetup is filled in place either way.
    ''' </summary>
    Public Shared Function CommonSetup(ByRef xmlDoc As XmlDocument, ByRef stCommonSetup As tIni) As Boolean

        Dim bRes As Boolean     '返って来る値
        Dim sFile As String     'INIファイル(絶対パス)
        Dim bloadXMLFile As Boolean
        Dim bGetXMLINIValue As Boolean
        Dim sMSG As String

        bRes = False

        bGetXMLINIValue = getXMLCommonSetupValue(xmlDoc, stCommonSetup)
        If bGetXMLINIValue = False Then
            sMSG = "エラー:設定ファイル(XML)の設定情報取得に失敗"
            clsLog.Debug(sMSG)
        Else
            bRes = True
        End If

        CommonSetup = bRes

    End Function

    ''' <summary>
    ''' xmlDoc is replaced by a new document before loading, so after a failure the caller holds an
    ''' empty document, not the old one. A missing file or malformed XML is logged and reported as
    ''' False rather than thrown.
    ''' </summary>
    Public Shared Function loadXMLFile(ByRef xmlDoc As XmlDocument, sFile As String) As Boolean

        Const Ss As String = ""

        Dim bRes As Boolean     '返って来る値
        Dim ex As Exception     '例外のメッセージ

        clsLog.Debug("START-----           ")
        clsLog.Debug("sFile=" & sFile)

        bRes = False
        xmlDoc = New XmlDocument

        Try
            xmlDoc.Load(sFile)
        Catch ex
            clsLog.Debug("loadXMLFile=         " + ex.Message.ToString())
            GoTo E999
        End Try

        bRes = True
        clsLog.Debug("E N D-----           ")
E999:
        loadXMLFile = bRes

    End Function

    ''' <summary>
    ''' Every value is read through clsSettingXML._dcXMLValue by ConfigKeys key. Issuer and
    ''' certificate lists are split on tab. The result is False only when all six settings are
    ''' empty.
    ''' </summary>
    Public Shared Function getXMLCommonSetupValue(ByRef xmlDoc As XmlDocument, ByRef stIni As tIni) As Boolean

        Const Mn As String = "getXMLValue    "
        clsLog.Debug("START-----           ")

        Dim bRes As Boolean     '返って来る値

        '------------------------------------------------------
        'このサブルーチン内で使われる変数を定義します。
        '------------------------------------------------------

        bRes = False


        stIni.gIni_JumpURL = clsSettingXML._dcXMLValue(ConfigKeys.Saml_JumpUrl)
        stIni.gIni_sOrgaID = clsSettingXML._dcXMLValue(ConfigKeys.Saml_OrgaID)
        stIni.gIni_sOrgaPass = clsSettingXML._dcXMLValue(ConfigKeys.Saml_OrgaPass)
        stIni.gIniVerify_Issuer = clsSettingXML._dcXMLValue(ConfigKeys.Saml_VerifyIssuer)
        ' Splitting only non-blank text keeps the array Nothing whenever the raw string trims to
        ' empty. VerifySAML applies the same Trim test before it indexes the array, so the two
        ' stay consistent.
        If Len(Trim(stIni.gIniVerify_Issuer)) > 0 Then
            stIni.viniVerify_Issuer = stIni.gIniVerify_Issuer.Split(vbTab)
        End If

        stIni.gIniVerify_x509Certificate = clsSettingXML._dcXMLValue(ConfigKeys.Saml_VerifyX509Certificate)
        If Len(Trim(stIni.gIniVerify_x509Certificate)) > 0 Then
            stIni.viniVerify_x509Certificate = stIni.gIniVerify_x509Certificate.Split(vbTab)
        End If
        stIni.gIniVerify_ExpirationDate = clsSettingXML._dcXMLValue(ConfigKeys.Saml_VerifyExpirationDate)

        clsLog.Debug("gIni_JumpURL              =" + stIni.gIni_JumpURL)
        clsLog.Debug("gIni_sOrgaID              =" + stIni.gIni_sOrgaID)
        ' The password is written to the log only as asterisks, and only when it has any length.
        clsLog.Debug("gIni_sOrgaPass            =" + If(Len(stIni.gIni_sOrgaPass) > 0, "********", ""))
        clsLog.Debug("gIniVerify_Issuer         =" + stIni.gIniVerify_Issuer)
        clsLog.Debug("gIniVerify_x509Certificate=" + stIni.gIniVerify_x509Certificate)
        clsLog.Debug("gIniVerify_ExpirationDate =" + stIni.gIniVerify_ExpirationDate)

        Dim bJumpURL As Boolean = False
        Dim bOrgaID As Boolean = False
        Dim bOrgaPass As Boolean = False
        Dim bVerifyIssuer As Boolean = False
        Dim bVerifyX509Certificate As Boolean = False
        Dim bVerifyExpirationDate As Boolean = False

        ' These checks use untrimmed lengths, so a value of spaces counts as present here even
        ' though the split above was skipped for it.
        If stIni.gIni_JumpURL.Length > 0 Then
            bJumpURL = True
        End If
        If stIni.gIni_sOrgaID.Length > 0 Then
            bOrgaID = True
        End If
        If stIni.gIni_sOrgaPass.Length > 0 Then
            bOrgaPass = True
        End If
        If stIni.gIniVerify_Issuer.Length > 0 Then
            bVerifyIssuer = True
        End If
        If stIni.gIniVerify_x509Certificate.Length > 0 Then
            bVerifyX509Certificate = True
        End If
        If stIni.gIniVerify_ExpirationDate.Length > 0 Then
            bVerifyExpirationDate = True
        End If

        ' One non-empty setting is enough for success. For example, only JumpURL set gives True;
        ' all six empty gives False.
        If bJumpURL = False And
            bOrgaID = False And
            bOrgaPass = False And
            bVerifyIssuer = False And
            bVerifyX509Certificate = False And
            bVerifyExpirationDate = False Then
            bRes = False
        Else
            bRes = True
            clsLog.Debug("E N D-----           ")
        End If

        getXMLCommonSetupValue = bRes

    End Function


    ''' <summary>
    ''' Loads err.html from the base directory plus HTM_DIR and puts sMsg in place of %ERR_MSG%.
    ''' sMsg goes into the page verbatim, so any markup in it becomes part of the page.
    ''' </summary>
    Public Shared Function MakeErrHTML(sMsg As String) As String
        Dim strRes As String = ""
        clsLog.Debug("START-----           ")
        clsLog.Debug(sMsg)

        Dim sHTML As String = ""
        Dim strFilePath As String = ""

        Dim sDIR As String = clsCommon.getBaseDirectory()
        strFilePath = sDIR + HTM_DIR + "err.html"

        clsLog.Debug("sFile=" & strFilePath)
        sHTML = clsSamlConnect.OpenHTMLFile(strFilePath)

        ' VB Replace substitutes every occurrence. A template with no placeholder comes back
        ' unchanged.
        sHTML = Replace(sHTML, "%ERR_MSG%", sMsg)

        clsLog.Debug("E N D-----           ")
        strRes = sHTML
        MakeErrHTML = strRes

    End Function

    ''' <summary>
    ''' Returns the whole file decoded as UTF-8. An empty path returns "" without touching the disk.
    ''' </summary>
    Public Shared Function OpenHTMLFile(sFile As String) As String
        Dim strRes As String = ""
        clsLog.Debug("START-----           ")
        clsLog.Debug("sFile=" & sFile)

        If Len(sFile) = 0 Then
            GoTo E999
        End If

        Dim sr As System.IO.StreamReader
        Dim sHTML As String

        sr = New System.IO.StreamReader(sFile, System.Text.Encoding.GetEncoding("UTF-8"))
        sHTML = sr.ReadToEnd()
        ' The reader is closed by hand, so an exception from ReadToEnd propagates without reaching
        ' this Close.
        sr.Close()

        strRes = sHTML
        clsLog.Debug("E N D-----           ")
E999:
        OpenHTMLFile = strRes

    End Function

    ''' <summary>
    ''' Resolves the tag names, parses sSAMLResponse and copies the needed values into ltSAMLData.
    ''' The string comparison with Nothing treats "" as Nothing, so an empty response also returns
    ''' False and leaves ltSAMLData untouched.
    ''' </summary>
    Public Shared Function GetSAML(sSAMLResponse As String, ByRef ltSAMLData As tSAMLData) As Boolean

        Dim sTag_Issuer As String
        Dim sTag_Assertion As String
        Dim sTag_Subject As String
        Dim sTag_NameID As String
        Dim sTag_Signature As String
        Dim sTag_SignatureValue As String

        Dim sTag_X509Data As String
        Dim sTag_X509Certificate As String
        Dim sTag_SubjectConfirmationData As String
        Dim sTag_SubjectRecipient As String
        Dim sTag_Conditions As String
        Dim sTag_NotBefore As String
        Dim sTag_NotOnOrAfter As String
        Dim sTag_AuthnStatement As String
        Dim sTag_SessionIndex As String

        Dim bRes As Boolean

        Dim xmlResponse As System.Xml.XmlDocument

        ' GetElementsByTagName matches the qualified name, prefix included. Each default such as
        ' "saml:Issuer" can therefore be overridden by a non-empty setting when an identity
        ' provider uses other prefixes, for example "saml2:Issuer".
        sTag_Issuer = SamlTagConvert("saml:Issuer", ConfigKeys.Saml_IssuerTag)
        sTag_Assertion = SamlTagConvert("saml:Assertion", ConfigKeys.Saml_AssertionTag)
        sTag_Subject = SamlTagConvert("saml:Subject", ConfigKeys.Saml_SubjectTag)
        sTag_NameID = SamlTagConvert("saml:NameID", ConfigKeys.Saml_NameIDTag)
        sTag_Signature = SamlTagConvert("ds:Signature", ConfigKeys.Saml_SignatureTag)
        sTag_SignatureValue = SamlTagConvert("ds:SignatureValue", ConfigKeys.Saml_SignatureValueTag)

        sTag_X509Data = SamlTagConvert("ds:X509Data", ConfigKeys.Saml_X509DataTag)
        sTag_X509Certificate = SamlTagConvert("ds:X509Certificate", ConfigKeys.Saml_X509CertificateTag)
        sTag_SubjectConfirmationData = SamlTagConvert("saml:SubjectConfirmationData", ConfigKeys.Saml_SubjectConfirmationDataTag)
        ' Recipient, NotBefore, NotOnOrAfter and SessionIndex are attribute names.
        ' getXMLAttributeValue compares them case-insensitively against each attribute's qualified
        ' name.
        sTag_SubjectRecipient = SamlTagConvert("Recipient", ConfigKeys.Saml_SubjectRecipientTag)
        sTag_Conditions = SamlTagConvert("saml:Conditions", ConfigKeys.Saml_ConditionsTag)
        sTag_NotBefore = SamlTagConvert("NotBefore", ConfigKeys.Saml_ConditionsNotBeforeTag)
        sTag_NotOnOrAfter = SamlTagConvert("NotOnOrAfter", ConfigKeys.Saml_ConditionsNotOnOrAfterTag)
        sTag_AuthnStatement = SamlTagConvert("ns2:AuthnStatement", ConfigKeys.Saml_AuthnStatementTag)
        sTag_SessionIndex = SamlTagConvert("SessionIndex", ConfigKeys.Saml_SessionIndexTag)

        bRes = False

        xmlResponse = New System.Xml.XmlDocument
        Call loadXML(sSAMLResponse, xmlResponse)

        If sSAMLResponse <> Nothing Then

            ltSAMLData.sResponse = sSAMLResponse
            ' With an empty root, the first Issuer in document order is taken. In a Response that
            ' carries its own Issuer, that is the Response-level one, not the one inside the
            ' Assertion.
            ltSAMLData.sIssuer = getXMLValue(xmlResponse, "", sTag_Issuer)
            ltSAMLData.sAssertion_ID = getXMLAttributeValue(xmlResponse, sTag_Assertion, "ID")
            ltSAMLData.sAssertion_IssueInstant = getXMLAttributeValue(xmlResponse, sTag_Assertion, "IssueInstant")
            ltSAMLData.sSignature_SignatureValue = getXMLValue(xmlResponse, sTag_Signature, sTag_SignatureValue)
            ' Line breaks are stripped so the base64 text compares equal to the single-line values
            ' in the settings. CRLF goes first, because removing LF first would leave stray CR
            ' characters.
            ltSAMLData.sSignature_SignatureValue = ltSAMLData.sSignature_SignatureValue.Replace(vbCrLf, "")
            ltSAMLData.sSignature_SignatureValue = ltSAMLData.sSignature_SignatureValue.Replace(vbLf, "")
            ltSAMLData.sSignature_KeyInfo_X509Data_X509Certificate = getXMLValue(xmlResponse, sTag_X509Data, sTag_X509Certificate)
            ltSAMLData.sSignature_KeyInfo_X509Data_X509Certificate = ltSAMLData.sSignature_KeyInfo_X509Data_X509Certificate.Replace(vbCrLf, "")
            ltSAMLData.sSignature_KeyInfo_X509Data_X509Certificate = ltSAMLData.sSignature_KeyInfo_X509Data_X509Certificate.Replace(vbLf, "")
            ltSAMLData.sSubject_NameID = getXMLValue(xmlResponse, sTag_Subject, sTag_NameID)
            ltSAMLData.sSubject_Recipient = getXMLAttributeValue(xmlResponse, sTag_SubjectConfirmationData, sTag_SubjectRecipient)
            ltSAMLData.sConditions_NotBefore = getXMLAttributeValue(xmlResponse, sTag_Conditions, sTag_NotBefore)
            ltSAMLData.sConditions_NotOnOrAfter = getXMLAttributeValue(xmlResponse, sTag_Conditions, sTag_NotOnOrAfter)
            ltSAMLData.sSessionIndex = getXMLAttributeValue(xmlResponse, sTag_AuthnStatement, sTag_SessionIndex)

            clsLog.Debug(".sIssuer =" & ltSAMLData.sIssuer)
            clsLog.Debug(".sAssertion_ID =" & ltSAMLData.sAssertion_ID)
            clsLog.Debug(".sAssertion_IssueInstant =" & ltSAMLData.sAssertion_IssueInstant)

            clsLog.Debug(".sSignature_SignatureValue =" & ltSAMLData.sSignature_SignatureValue)
            clsLog.Debug(".sSignature_KeyInfo_X509Data_X509Certificate =" & ltSAMLData.sSignature_KeyInfo_X509Data_X509Certificate)
            clsLog.Debug(".sSubject_NameID =" & ltSAMLData.sSubject_NameID)
            clsLog.Debug(".sSubject_Recipient =" & ltSAMLData.sSubject_Recipient)
            clsLog.Debug(".sConditions_NotBefore =" & ltSAMLData.sConditions_NotBefore)
            clsLog.Debug(".sConditions_NotOnOrAfter =" & ltSAMLData.sConditions_NotOnOrAfter)
            clsLog.Debug(".sSessionIndex =" & ltSAMLData.sSessionIndex)
        Else
            GoTo endline
        End If

        bRes = True
endline:

        GetSAML = bRes

    End Function

    ''' <summary>
    ''' Returns the configured tag when its setting is non-empty, else sDefTag. sDefTag is passed
    ''' ByRef but never changed.
    ''' </summary>
    Private Shared Function SamlTagConvert(ByRef sDefTag As String, sConfigTag As String) As String
        Dim sTag As String = sDefTag

        If clsSettingXML._dcXMLValue(sConfigTag).Length > 0 Then
            sTag = clsSettingXML._dcXMLValue(sConfigTag)
        End If
        clsLog.Debug(sDefTag & "->" & sTag)

        SamlTagConvert = sTag

    End Function

    ''' <summary>
    ''' Blank or whitespace-only input returns False through Exit Function and leaves xmlDoc
    ''' untouched. Parse errors are swallowed and also give False.
    ''' </summary>
    Public Shared Function loadXML(sXML As String, ByRef xmlDoc As XmlDocument) As Boolean

        Dim bRes As Boolean     '返って来る値
        Dim ex As Exception     '例外のメッセージ

        bRes = False
        If Len(Trim(sXML)) = 0 Then Exit Function

        Try
            xmlDoc.LoadXml(sXML)
        Catch ex
            GoTo E999
        End Try

        bRes = True
E999:

        loadXML = bRes

    End Function

    ''' <summary>
    ''' sAttribute is an element name here, and the text returned is its InnerText. With a blank
    ''' sRoot, the first matching element anywhere is used, or "" if there is none. Otherwise, each
    ''' sRoot element in turn yields its first descendant with that name, so the last sRoot element
    ''' wins.
    ''' </summary>
    Public Shared Function getXMLValue(ByRef xmlDoc As XmlDocument, sRoot As String, sAttribute As String) As String

        Const Mn As String = "getXMLValue    "

        Dim sRetStr As String

        Dim elementRoot As System.Xml.XmlElement
        Dim xlNodeList As XmlNodeList               'ノードリスト
        Dim xmlNode As XmlNode
        Dim elemName As XmlElement
        Dim xlNodeAttributeList As XmlNodeList      'ノードリスト
        Dim bReScode As Boolean         '内部処理結果
        Dim sAttributeTagSaveBuff As String
        Dim bFind As Boolean

        sRetStr = ""

        elementRoot = xmlDoc.DocumentElement
        ' When sRoot is blank, this list is replaced below and only the second lookup matters.
        xlNodeList = elementRoot.GetElementsByTagName(sRoot)

        If Len(Trim(sRoot)) = 0 Then
            xlNodeList = elementRoot.GetElementsByTagName(sAttribute)

            Try
                sRetStr = xlNodeList.Item(0).InnerText
            Catch ex As Exception

            End Try

        Else
            For Each xmlNode In xlNodeList
                elemName = CType(xmlNode, XmlElement)

                xlNodeAttributeList = elemName.GetElementsByTagName(sAttribute)
                sRetStr = xlNodeAttributeList.Item(0).InnerText
            Next xmlNode

        End If

        getXMLValue = sRetStr

    End Function


    ''' <summary>
    ''' Walks the attributes of every sRoot element in document order and returns the value of the
    ''' first attribute whose name matches sAttribute, ignoring case. For example, "notonorafter"
    ''' finds NotOnOrAfter. It returns "" when no element or attribute matches.
    ''' </summary>
    Public Shared Function getXMLAttributeValue(ByRef xmlDoc As XmlDocument, sRoot As String, sAttribute As String) As String

        Const Mn As String = "getXMLAttributeValue    "

        Dim sRetStr As String

        Dim elementRoot As System.Xml.XmlElement
        Dim xlNodeList As XmlNodeList               'ノードリスト
        Dim xmlNode As XmlNode
        Dim elemName As XmlElement

        Dim bReScode As Boolean         '内部処理結果
        Dim sAttributeTagSaveBuff As String
        Dim bFind As Boolean
        Dim sTagAttribute() As String
        Dim lTagAttribute_cnt As Long

        sRetStr = ""
        ' Starting at -1 makes the first increment give index 0 for the growing name array.
        lTagAttribute_cnt = -1

        elementRoot = xmlDoc.DocumentElement
        xlNodeList = elementRoot.GetElementsByTagName(sRoot)

        '------------------------------------------
        'タグの中に含まれるトリビュートを全て取り出す
        '------------------------------------------
        For Each xmlNode In xlNodeList
            If xmlNode.Attributes.Count > 0 Then

                For i As Integer = 0 To xmlNode.Attributes.Count - 1
                    lTagAttribute_cnt = lTagAttribute_cnt + 1
                    ReDim Preserve sTagAttribute(lTagAttribute_cnt)
                    sTagAttribute(lTagAttribute_cnt) = xmlNode.Attributes(i).Name
                    ' Name is the qualified attribute name, so a prefixed attribute only matches
                    ' when the prefix is included in sAttribute.
                    If StrConv(sTagAttribute(lTagAttribute_cnt), vbLowerCase) = StrConv(sAttribute, vbLowerCase) Then
                        sRetStr = xmlNode.Attributes(i).Value
                        GoTo endline
                    End If
                Next
            End If
        Next xmlNode
endline:

        getXMLAttributeValue = sRetStr

    End Function


    ''' <summary>
    ''' Runs the checks in a fixed order: issuer, certificate, expiry, signature, then NameID. The
    ''' first failure writes sMsg and returns False; on success sMsg is left unchanged. Each check
    ''' except NameID runs only when its setting enables it.
    ''' </summary>
    Public Shared Function VerifySAML(ltIni As tIni, ltSaml As tSAMLData, dNow As DateTime, ByRef sMsg As String) As Boolean
        VerifySAML = True

        Dim i As Long
        Dim bFind As Boolean
        Dim dExporDate As DateTime

        '確認処理
        If Len(Trim(ltIni.gIniVerify_Issuer)) > 0 Then
            bFind = False
            For i = 0 To ltIni.viniVerify_Issuer.Count - 1
                ' The trimmed issuer must equal a list entry exactly, including case. The loop
                ' does not stop at a match, but that does not change the result.
                If LTrim(RTrim(ltSaml.sIssuer)) = ltIni.viniVerify_Issuer(i) Then
                    bFind = True
                End If
            Next

            If bFind = False Then
                sMsg = "発行者[Issuer]が不正です。"
                sMsg = sMsg & "[" & ltSaml.sIssuer & "]"
                VerifySAML = False
                GoTo endline
            End If
        End If

        If Len(Trim(ltIni.gIniVerify_x509Certificate)) > 0 Then
            bFind = False
            For i = 0 To ltIni.viniVerify_x509Certificate.Count - 1
                clsLog.Debug("x509Certificate_Verify=" + LTrim(RTrim(ltSaml.sSignature_KeyInfo_X509Data_X509Certificate)))
                clsLog.Debug("x509Certificate_Verify=" + ltIni.viniVerify_x509Certificate(i))
                ' This is plain string equality on the base64 text after line breaks were removed.
                ' Any other whitespace or a different encoding of the same certificate fails.
                If LTrim(RTrim(ltSaml.sSignature_KeyInfo_X509Data_X509Certificate)) = ltIni.viniVerify_x509Certificate(i) Then
                    bFind = True
                End If
                clsLog.Debug("bFind=" & bFind)
            Next

            If bFind = False Then
                sMsg = "x509署名[X509Certificate]が不正です。"
                sMsg = sMsg & "[" & ltSaml.sSignature_KeyInfo_X509Data_X509Certificate & "]"
                VerifySAML = False
                GoTo endline
            End If
        End If

        If ltIni.gIniVerify_ExpirationDate = "ON" Then
            ' Both bounds must be present when the check is on, although only NotOnOrAfter is
            ' compared with dNow.
            If Len(Trim(ltSaml.sConditions_NotBefore)) = 0 Or
                Len(Trim(ltSaml.sConditions_NotOnOrAfter)) = 0 Then
                sMsg = "有効期限が取得出来ませんでした。"
                sMsg = sMsg & "[" & ltSaml.sSignature_KeyInfo_X509Data_X509Certificate & "]"
                VerifySAML = False
                GoTo endline
            End If

            ' CDate parses using the current culture. CompareTo compares ticks only, so dNow and
            ' the parsed value must be on the same clock basis.
            Dim stNotOnOrAfter As DateTime = CDate(ltSaml.sConditions_NotOnOrAfter)
            Dim duration As Long = dNow.CompareTo(stNotOnOrAfter)

            ' CompareTo returns 0 when equal. A dNow exactly at NotOnOrAfter therefore counts as
            ' expired, matching "on or after".
            If duration >= 0 Then
                sMsg = "有効期限が切れています。"
                sMsg = sMsg & "[有効期限=" & Format(stNotOnOrAfter, "yyyy/M/dd H:mm:ss") & "]"
                sMsg = sMsg & "[現在日=" & Format(dNow, "yyyy/M/dd H:mm:ss") & "]"
                VerifySAML = False
                GoTo endline
            End If
        End If

        '署名の検証(証明書は上で設定値と一致したもの)
        If Len(Trim(ltIni.gIniVerify_x509Certificate)) > 0 Then
            ' The certificate passed in is the response's own, which by this point has already
            ' matched a configured entry.
            If Not CheckSignature(ltSaml, LTrim(RTrim(ltSaml.sSignature_KeyInfo_X509Data_X509Certificate))) Then
                sMsg = "署名[SignatureValue]が不正です。"
                VerifySAML = False
                GoTo endline
            End If
        End If

        ' NameID is required no matter which settings are on, since it is the only check not
        ' guarded by a setting.
        If Len(Trim(ltSaml.sSubject_NameID)) = 0 Then
            sMsg = "NameIDが取得出来ませんでした。"
            sMsg = sMsg & "[" & ltSaml.sSubject_NameID & "]"
            VerifySAML = False
            GoTo endline
        End If

endline:
    End Function

    ''' <summary>
    ''' 署名(SignatureValue)が証明書(base64)で検証でき、Assertion か Response 全体を署名しているか
    ''' </summary>
    Private Shared Function CheckSignature(ltSaml As tSAMLData, sCertificate As String) As Boolean
        Try
            Dim xmlResponse As New XmlDocument With {.PreserveWhitespace = True}
            xmlResponse.LoadXml(ltSaml.sResponse)
            Dim signed As New SignedXml(xmlResponse)
            ' The namespace-aware lookup matches Signature under any prefix, unlike the tag-name
            ' lookups in GetSAML.
            signed.LoadXml(CType(xmlResponse.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), XmlElement))
            ' Reading References(0) before the Count test means a signature with no references
            ' throws here and ends in the catch as False.
            Dim sUri As String = CType(signed.SignedInfo.References(0), Reference).Uri
            Return signed.SignedInfo.References.Count = 1 AndAlso
                (sUri = "#" & ltSaml.sAssertion_ID OrElse sUri = "#" & xmlResponse.DocumentElement.GetAttribute("ID")) AndAlso
                signed.CheckSignature(New X509Certificate2(Convert.FromBase64String(sCertificate)), True)
        Catch ex As Exception
            clsLog.Debug("CheckSignature=" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks up stored session rows for sSessionID. If any row has key "sSessionIndex" with a
    ''' non-empty value, links to Login.aspx are rewritten to Saml_LogoutRequest.aspx, so sign-out
    ''' goes through the SAML logout page. Otherwise sHTML is returned unchanged.
    ''' </summary>
    Public Shared Function SamlLogoutChange(sHTML As String, sSessionID As String) As String

        Dim dbSession As clsDataTable
        Dim iSessionCnt As Integer
        Dim dicWhere As New Dictionary(Of String, String)

        dbSession = New clsDataTable(tblSession.tableName)

        dicWhere.Add(tblSession.sSessionID, sSessionID)  'セッションID
        iSessionCnt = dbSession.DBSelectCount(dbSession.createWhere(dicWhere))

        clsLog.Debug("iSessionCnt=" & iSessionCnt)
        '----------------------------------------------
        'セッションから削除対象を探す
        '----------------------------------------------
        If iSessionCnt > 0 Then
            'データセット取得(全カラム)
            dbSession.DBSelect(dbSession.createWhere(dicWhere))

            ' The count variable is reused as the row index; the count is not needed after the
            ' test above.
            For iSessionCnt = 0 To dbSession.TableValue.Rows.Count - 1
                clsLog.Debug("dbSession.TableValue.Rows(iSessionCnt).Item(SESSION_KEY)=" & dbSession.TableValue.Rows(iSessionCnt).Item("sKey").ToString())
                clsLog.Debug("dbSession.TableValue.Rows(iSessionCnt).Item(SESSION_VALUE)=" & dbSession.TableValue.Rows(iSessionCnt).Item("sValue").ToString())

                If dbSession.TableValue.Rows(iSessionCnt).Item("sKey").ToString() = "sSessionIndex" And dbSession.TableValue.Rows(iSessionCnt).Item("sValue").ToString().Length > 0 Then
                    ' Only the exact text <a href="Login.aspx"> is replaced. A second matching row
                    ' finds nothing left to replace.
                    sHTML = sHTML.Replace("<a href=""Login.aspx"">", "<a href=""Saml_LogoutRequest.aspx"">")
                End If
            Next

        End If

        SamlLogoutChange = sHTML
    End Function

End Class
