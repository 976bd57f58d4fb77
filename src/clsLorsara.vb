''' <summary>
''' Checks a single-sign-on login by reading an employee number from a request header or server
''' variable whose name comes from settings, then looking up that employee in the ADM table and the
''' employee's organisation in the OGM table. SSOCheck_Lorsara returns an empty string on success
''' and fills its two ByRef dictionaries with the first matching row of each table. On any failure
''' it leaves them unassigned and returns a message that SSOCheck_LorsaraError builds from a mode
''' number. Every path ends at PROC_EXIT, so the end of each call is logged.
''' </summary>
Public Class clsLorsara
    ''' <summary>
    ''' The caller's IDs and passwords are only written to the log. The lookup uses the employee
    ''' number taken from the current HTTP request, so this needs a live HttpContext.
    ''' </summary>
    Public Shared Function SSOCheck_Lorsara(ByRef sOrgaID As String, ByRef sOrgaPass As String, ByRef sSyainNo As String, ByRef sSyainPass As String, ByVal oDBConnection As clsDBConnection, ByVal sSessionID As String, ByRef ldcLoginADM As Dictionary(Of String, String), ByRef ldcLoginOGM As Dictionary(Of String, String)) As String
        Dim sErrorCode As String = ""
        clsLog.info("START")
        clsLog.info("sOrgaID                  =" & sOrgaID)
        ' A non-empty password is logged as asterisks, so its real value never reaches the log; an
        ' empty one logs as blank.
        clsLog.info("sOrgaPass                =" & If(String.IsNullOrEmpty(sOrgaPass), "", "********"))
        clsLog.info("sSyainNo                 =" & sSyainNo)
        clsLog.info("sSyainPass               =" & If(String.IsNullOrEmpty(sSyainPass), "", "********"))
        clsLog.info("sSessionID               =" & sSessionID)
        clsLog.info("oDBConnectionsDSN        =" & oDBConnection.sDSN)
        '====================================================================
        Dim sSSOSyaniNo As String = clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOSyainNO)
        clsLog.info("sSSOSyainNo              =" & sSSOSyaniNo)
        '====================================================================
        ' 認証モードの名前の方法により、取得する変数の名前が異なる
        Dim lsSyainNo As String = ""
        clsLog.info("clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOServerVariables)=" & clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOServerVariables))
        ' Only a setting of exactly "1" dumps every server variable at debug level, to show which
        ' variable names the SSO front end really sends.
        If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOServerVariables).Equals("1") Then
            clsLog.Debug("system.Web.HttpContext.Current.Request.ServerVariables=" & System.Web.HttpContext.Current.Request.ServerVariables.ToString(), Nothing)
        End If
        clsLog.info("clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOMode)=" & clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOMode))
        ' An empty or "0" mode reads an HTTP header; any other value, such as "1", reads a server
        ' variable of the same name.
        Select Case clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSSOMode)
            Case String.Empty, "0"
                lsSyainNo = System.Web.HttpContext.Current.Request.Headers(sSSOSyaniNo)
            Case Else
                lsSyainNo = System.Web.HttpContext.Current.Request.ServerVariables(sSSOSyaniNo)
        End Select
        clsLog.info("lsSyainNo=" & lsSyainNo)
        '====================================================================
        If IsNothing(lsSyainNo) Or Len(Trim(lsSyainNo)) <= 0 Then
            clsLog.info("社員番号が未指定")
            clsLog.Err("ログイン失敗情報", Nothing)
            clsLog.Err("SessionID = " & sSessionID, Nothing)
            clsLog.Err("sOrgaID = " & sOrgaID, Nothing)
            clsLog.Err("sSyainNo = " & sSyainNo, Nothing)
            Dim sErrOrgaID As String = ""
            Dim lErrMode As Long = 0 '社員番号が指定されていません。
            sErrorCode = SSOCheck_LorsaraError(sErrOrgaID, lErrMode)
            GoTo PROC_EXIT
        End If
        '====================================================================
        '--------------------------------------------------------------------
        '　社員マスタチェック
        '--------------------------------------------------------------------
        Dim oADM As clsDataTable = New clsDataTable("ADM", oDBConnection)
        Dim dcADM = New Dictionary(Of String, String)
        ' The WHERE filter holds only the employee-number column, matched against the value from
        ' the request.
        dcADM.Add(ADM.sSyainNo, lsSyainNo)
        Dim lsColumns As List(Of String) = Nothing
        oADM.DBSelect(oADM.createWhere(dcADM, False, True, True, False), "", "", lsColumns, 0, True)
        ' No matching row gives mode 1; if several rows match, only row 0 is used below.
        If oADM.TableValue.Rows.Count = 0 Then
            clsLog.info("指定された社員番号が見つかりませんでした。")
            clsLog.Err("ログイン失敗情報", Nothing)
            clsLog.Err("SessionID = " & sSessionID, Nothing)
            clsLog.Err("sOrgaID = " & sOrgaID, Nothing)
            clsLog.Err("sSyainNo = " & sSyainNo, Nothing)
            Dim sErrOrgaID As String = ""
            Dim lErrMode As Long = 1 'ご指定の社員番号がBizCardWebシステムに登録されていません。
            sErrorCode = SSOCheck_LorsaraError(sErrOrgaID, lErrMode)
            GoTo PROC_EXIT
        Else
            '--------------------------------------------------------------------
            '　企業マスタチェック
            '--------------------------------------------------------------------
            Dim oOGM As clsDataTable = New clsDataTable("OGM", oDBConnection)
            Dim dcOGM = New Dictionary(Of String, String)
            ' The organisation key comes from the first employee row, not from the caller's
            ' sOrgaID argument.
            dcOGM.Add(OGM.sOrgaID, CStr(oADM.TableValue.Rows(0)("sOrgaID")))
            lsColumns = Nothing
            oOGM.DBSelect(oOGM.createWhere(dcOGM, False, True, True, False), "", "", lsColumns, 0, True)
            If oOGM.TableValue.Rows.Count = 0 Then
                clsLog.info("指定された社員番号が見つかりませんでした。")
                clsLog.Err("ログイン失敗情報", Nothing)
                clsLog.Err("SessionID = " & sSessionID, Nothing)
                clsLog.Err("sOrgaID = " & sOrgaID, Nothing)
                clsLog.Err("sSyainNo = " & sSyainNo, Nothing)
                Dim sErrOrgaID As String = ""
                ' Mode 2 means the employee exists but the organisation row does not.
                Dim lErrMode As Long = 2 '　ご指定の企業IDがBizCardWebシステムに登録されていません。
                sErrorCode = SSOCheck_LorsaraError(sErrOrgaID, lErrMode)
                GoTo PROC_EXIT
            Else
                ' Each table is converted to a list of dictionaries and only its first entry is
                ' kept for the caller's session.
                ldcLoginADM = clsCommon.DataTable2listDictionary(oADM.TableValue)(0)
                ldcLoginOGM = clsCommon.DataTable2listDictionary(oOGM.TableValue)(0)
            End If
        End If
PROC_EXIT:
        clsLog.info("E N D")
        Return sErrorCode
    End Function

    ''' <summary>
    ''' Maps a mode to a fixed message after a common prefix; for example, lMode 2 gives the prefix
    ''' followed by the unregistered-company text. Any mode other than 0, 1 or 2 gets a generic
    ''' text.
    ''' </summary>
    Public Shared Function SSOCheck_LorsaraError(ByRef sOrgaID As String, ByRef lMode As Long) As String
        Dim sErrorMes As String = "BizCardWeb認証エラー："
        Select Case lMode
            Case 0
                sErrorMes &= "社員番号が指定されていません。"
            Case 1
                sErrorMes &= "ご指定の社員番号がBizCardWebシステムに登録されていません。"
            Case 2
                sErrorMes &= "ご指定の企業IDがBizCardWebシステムに登録されていません。"
            Case Else
                sErrorMes &= "特定出来ないエラー。"
        End Select
        Return sErrorMes
    End Function
End Class
