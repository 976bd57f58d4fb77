Imports System.Text
Imports System.Web

Public Class Saml_Connect
    Inherits PageBase

    ''' <summary>
    ''' Handles a posted SAML response: load settings, decode, verify, then fill the jump form's
    ''' placeholders. Each failure switches to Saml_Connect_Error.html with a message built from
    ''' ERR_INFO and returns early.
    ''' </summary>
    Public Overrides Sub mainProc()
        ' 共通設定読み込み
        Dim ltXML As System.Xml.XmlDocument = Nothing
        Dim ltIni As clsSamlConnect.tIni = New clsSamlConnect.tIni
        Dim lDate As Date = Now()
        Dim sLog As String = ""
        Dim bRtn As Boolean = False
        Dim ltSAMLData As New clsSamlConnect.tSAMLData
        Dim sErr As String = ""

        clsLog.Debug("")
        clsLog.Debug("START-----           ")
        ' CommonSetup fills ltXML and ltIni. The ini values later supply VerifySAML and the
        ' default organization id and password.
        bRtn = clsSamlConnect.CommonSetup(ltXML, ltIni)

        If bRtn = False Then
            sErr = "設定ファイルの読み込みに失敗しました。"
            clsLog.Debug(sErr)
            sErr = Replace(clsSamlConnect.ERR_INFO, "%MSG%", "<br>「" & sErr & "」")
            HTMLFileName = "Saml_Connect_Error.html"
            setHTML()
            setReplace_Value("%ERR_MSG%", sErr)
            clsLog.Debug("E N D-----           ")
            Exit Sub
        End If

        ' Both values are read from Request.Form. A missing or blank SAMLResponse goes to the
        ' error template.
        Dim sSAMLResponse As String = Request.Form("SAMLResponse")
        Dim sRelayState As String = Request.Form("RelayState")
        clsLog.Debug("sSAMLResponse(length)=" & Len(sSAMLResponse))
        clsLog.Debug("sRelayState  =" & sRelayState)

        '未指定エラー
        If Len(Trim(sSAMLResponse)) = 0 Then
            '未指定エラー
            sErr = "SAMLResponce未指定"
            clsLog.Debug(sErr)
            sErr = Replace(clsSamlConnect.ERR_INFO, "%MSG%", "<br>「" & sErr & "」")
            HTMLFileName = "Saml_Connect_Error.html"
            setHTML()
            setReplace_Value("%ERR_MSG%", sErr)
            clsLog.Debug("E N D-----           ")
            Exit Sub
        End If

        ' The response is Base64 text of UTF-8 XML. Invalid Base64 makes FromBase64String throw,
        ' which shows the conversion error page.
        Dim coding As Encoding = Encoding.UTF8
        Try
            'BASE64でエンコードしているのでデコードする
            sSAMLResponse = coding.GetString(System.Convert.FromBase64String(sSAMLResponse))
        Catch ex As Exception
            '未指定エラー
            sErr = "SAMLResponce変換失敗"
            clsLog.Debug(sErr)

            sErr = Replace(clsSamlConnect.ERR_INFO, "%MSG%", "<br>「" & sErr & "」")
            HTMLFileName = "Saml_Connect_Error.html"
            setHTML()
            setReplace_Value("%ERR_MSG%", sErr)

            clsLog.Debug("E N D-----           ")
            Exit Sub

        End Try

        clsLog.Debug("sSAMLResponse(length)=" & Len(sSAMLResponse))

        'SAMLResponceチェック処理
        bRtn = clsSamlConnect.GetSAML(sSAMLResponse, ltSAMLData)

        'SAML認証
        bRtn = clsSamlConnect.VerifySAML(ltIni, ltSAMLData, lDate, sErr)
        clsLog.Debug("bRtn=" & bRtn)

        ' A VerifySAML failure puts its own sErr text inside the displayed message.
        If bRtn = False Then
            'privatekey.pem　が不正　変換エラー⇒VerifySAML()での内部エラー時
            'SAMLResponceが不正
            sErr = "SAML認証失敗[" & sErr & "]"
            clsLog.Debug(sErr)
            sErr = Replace(clsSamlConnect.ERR_INFO, "%MSG%", "<br>「" & sErr & "」")
            HTMLFileName = "Saml_Connect_Error.html"
            setHTML()
            setReplace_Value("%ERR_MSG%", sErr)

            clsLog.Debug("E N D-----           ")
            Exit Sub
        End If

        'バリューセット
        ' autho.aspx signs in the employee this verified NameID names without the passwords.
        Session("SamlNameID") = ltSAMLData.sSubject_NameID
        sErr = "SAML認証[" & sErr & "]"
        clsLog.Debug(sErr)
        ' The defaults post to autho.aspx with the ini organization credentials. The NameID serves
        ' as both employee number and employee password. sWindowsID stays empty unless a lookup
        ' mode is on.
        Dim sJumpURL As String = "autho.aspx"
        Dim sOrgaIDName As String = "sOrgaID"
        Dim sOrgaID As String = ltIni.gIni_sOrgaID
        Dim sOrgaPass As String = ltIni.gIni_sOrgaPass
        Dim sSyainNo As String = ltSAMLData.sSubject_NameID
        Dim sSyainPass As String = ltSAMLData.sSubject_NameID
        Dim sWindowsID As String = ""

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Saml_WindowsIDMode)" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_WindowsIDMode))
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Saml_EmailMode)" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_EmailMode))
        'WINDOWSIDモードの場合
        If clsSettingXML._dcXMLValue(ConfigKeys.Saml_WindowsIDMode).Equals("1") _
            Or clsSettingXML._dcXMLValue(ConfigKeys.Saml_EmailMode).Equals("1") Then

            ' When either mode setting is "1", the account row is matched on sWindowsID if
            ' WindowsID mode is on, and on sEMail otherwise.
            Dim dbADM As clsDataTable = New clsDataTable(ADM.tableName)

            Dim dcADM As Dictionary(Of String, String) = New Dictionary(Of String, String)

            If clsSettingXML._dcXMLValue(ConfigKeys.Saml_WindowsIDMode).Equals("1") Then
                dcADM.Add(ADM.sWindowsID, ltSAMLData.sSubject_NameID)
            Else
                dcADM.Add(ADM.sEMail, ltSAMLData.sSubject_NameID)
            End If


            Dim lCount As Integer = dbADM.DBSelectCount(dbADM.createWhere(dcADM))

            '認証
            sWindowsID = ltSAMLData.sSubject_NameID

            ' More than one match jumps to Saml_OrgaSelect.aspx with the defaults kept. No match
            ' shows an error whose logged text includes the NameID but whose displayed text does
            ' not. Exactly one match continues to the organization check.
            If lCount > 1 Then
                sJumpURL = "Saml_OrgaSelect.aspx"
            ElseIf lCount = 0 Then
                sErr = "SAML認証失敗[該当社員無し=" & ltSAMLData.sSubject_NameID & "]"
                clsLog.Debug(sErr)
                sErr = "SAML認証失敗[該当社員無し]"
                sErr = Replace(clsSamlConnect.ERR_INFO, "%MSG%", "<br>「" & sErr & "」")
                HTMLFileName = "Saml_Connect_Error.html"
                setHTML()
                setReplace_Value("%ERR_MSG%", sErr)

                clsLog.Debug("E N D-----           ")
                Exit Sub
            Else
                dbADM.DBSelect(dbADM.createWhere(dcADM))
                Dim orgaTable As clsDataTable = New clsDataTable(OGM.tableName)
                Dim dcORG As Dictionary(Of String, String) = New Dictionary(Of String, String)
                ' The organization id comes from the first matched account row. A missing
                ' organization ends with its own error page.
                dcORG.Add(OGM.sOrgaID, dbADM.TableValue.Rows(0).Item(ADM.sOrgaID))

                Dim lCount2 As Integer = orgaTable.DBSelectCount(orgaTable.createWhere(dcORG))

                If lCount2 = 0 Then
                    sErr = "SAML認証失敗[該当組織無し]"
                    clsLog.Debug(sErr)
                    sErr = Replace(clsSamlConnect.ERR_INFO, "%MSG%", "<br>「" & sErr & "」")
                    HTMLFileName = "Saml_Connect_Error.html"
                    setHTML()
                    setReplace_Value("%ERR_MSG%", sErr)

                    clsLog.Debug("E N D-----           ")
                    Exit Sub
                End If

                orgaTable.DBSelect(orgaTable.createWhere(dcORG))

                '保存されたパスワードは画面に出さない(autho.aspx はセッションの NameID で認証する)
                sOrgaIDName = "selOrgaID"
                ' For a single match the form posts selOrgaID and the account's own employee
                ' number, and both password fields are blanked.
                sOrgaID = orgaTable.TableValue.Rows(0).Item(OGM.sOrgaID)
                sOrgaPass = ""
                sSyainNo = dbADM.TableValue.Rows(0).Item(ADM.sSyainNo)
                sSyainPass = ""
            End If

        End If

        ' These fill the jump form placeholders in Saml_Connect.html, which startProc sets and the
        ' error paths replace.
        setReplace_Value("%JUMPURL%", sJumpURL)
        setReplace_Value("%ORGAID_NAME%", sOrgaIDName)
        setReplace_Value("%ORGA_ID%", sOrgaID)
        setReplace_Value("%ORGA_PASS%", sOrgaPass)
        setReplace_Value("%SYAIN_NO%", sSyainNo)
        setReplace_Value("%SYAIN_PASS%", sSyainPass)
        setReplace_Value("%WINDOWS_ID%", sWindowsID)
        clsLog.Debug("ltSAMLData.sSessionIndex=)" & ltSAMLData.sSessionIndex)
        setReplace_Value("%SESSION_INDEX%", ltSAMLData.sSessionIndex)

    End Sub

    ''' <summary>
    ''' Sets the success template. An error path in mainProc overrides it.
    ''' </summary>
    Protected Overrides Sub startProc()
        HTMLFileName = "Saml_Connect.html"
    End Sub

    ''' <summary>
    ''' An empty string gives this page no back function.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function
End Class
