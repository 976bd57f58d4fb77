''' <summary>
''' ログイン認証
''' Login.aspx, Authentication.aspx and Saml_Connect.aspx send the organization and employee here.
''' The passwords are checked against OGM and ADM (with the organization's account lock), the
''' session table gets the login, and the order menu opens, or the password change where it is due.
''' </summary>
Public Class autho
    Inherits PageBase

    ''' <summary>The NameID of the SAML response Saml_Connect verified in this session ("" when none).</summary>
    Private samlNameID As String = ""

    Public Overrides Sub mainProc()
        Dim sOrgaID As String = Me("sOrgaID")
        If sOrgaID.Equals("") Then
            sOrgaID = Me("selOrgaID")
        End If

        '企業の確認
        Dim dbOGM As New clsDataTable(OGM.tableName, DBConnection)
        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(OGM.sOrgaID, sOrgaID)
        dbOGM.DBSelect(dbOGM.createWhere(dcWhere))
        If dbOGM.TableValue.Rows.Count = 0 Then
            Response.Redirect(clsWebCommon.SendErrPage("%Autho_Err_Msg01%", "Login.aspx"))
        End If
        Dim dcOGM As Dictionary(Of String, String) = dbOGM.getRow2dc()
        ' SAML: the NameID is the employee's sWindowsID or sEMail in those modes (then in any of the
        ' employee's organizations, as Saml_OrgaSelect offers them), else the employee number.
        Dim samlColumn As String = If(clsSettingXML._dcXMLValue(ConfigKeys.Saml_WindowsIDMode).Equals("1"), ADM.sWindowsID, If(clsSettingXML._dcXMLValue(ConfigKeys.Saml_EmailMode).Equals("1"), ADM.sEMail, ADM.sSyainNo))
        If Not (samlNameID <> "" AndAlso samlColumn <> ADM.sSyainNo) AndAlso Not dcOGM(OGM.sPassword).Equals(cKey.HashPassword(Me("sOrgaPassword"), dcOGM(OGM.salt))) Then
            Response.Redirect(clsWebCommon.SendErrPage("%Autho_Msg_Error002%", "Login.aspx"))
        End If

        '社員の確認
        Dim dbADM As New clsDataTable(ADM.tableName, DBConnection)
        dcWhere.Add(ADM.sSyainNo, Me("sSyainNo"))
        dbADM.DBSelect(dbADM.createWhere(dcWhere))
        If dbADM.TableValue.Rows.Count = 0 Then
            Response.Redirect(clsWebCommon.SendErrPage("%Autho_Err_Msg01%", "Login.aspx"))
        End If
        Dim dcADM As Dictionary(Of String, String) = dbADM.getRow2dc()
        'ログイン制限(ADM_Edit のログイン不可)
        If clsSettingXML._dcXMLValue(ConfigKeys.NotLoginRestriction).Equals("ON") AndAlso dcADM(ADM.notLogin).Equals("1") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Autho_Err_Msg01%", "Login.aspx"))
        End If
        Dim rowADM As DataRow = dbADM.TableValue.Rows(0)
        'アカウントロック: AccountLock_count 回の誤りで AccountLock_minutes 分ロックする
        Dim lockOn As Boolean = dcOGM(OGM.AccountLock).Equals("1") AndAlso Val(dcOGM(OGM.AccountLock_count)) > 0
        Dim lockCase As Boolean = lockOn AndAlso Val(dcADM(ADM.password_mistake)) >= Val(dcOGM(OGM.AccountLock_count))
        If lockCase AndAlso CDate(rowADM(ADM.accountLock_Time)).AddMinutes(Val(dcOGM(OGM.AccountLock_minutes))) > Date.Now Then
            Response.Redirect(clsWebCommon.SendErrPage("%ChangePassword_str_Help04%", "Login.aspx"))
        End If
        If samlNameID <> "" Then
            If Not dcADM(samlColumn).Equals(samlNameID) Then
                Response.Redirect(clsWebCommon.SendErrPage("%Autho_Msg_Error002%", "Login.aspx"))
            End If
        ElseIf Not dcADM(ADM.sPassword).Equals(cKey.HashPassword(Me("sSyainPassword"), dcADM(ADM.salt))) Then
            If lockOn Then
                rowADM(ADM.password_mistake) = Val(dcADM(ADM.password_mistake)) + 1
                If rowADM(ADM.password_mistake) >= Val(dcOGM(OGM.AccountLock_count)) Then rowADM(ADM.accountLock_Time) = Date.Now
                dbADM.DBUpdate()
            End If
            Response.Redirect(clsWebCommon.SendErrPage("%Autho_Msg_Error002%", "Login.aspx"))
        End If
        rowADM(ADM.password_mistake) = 0
        rowADM(ADM.lastLoginDate) = Date.Now
        dbADM.DBUpdate()
        'パスワード変更が必要な場合の ChangePassword_Edit の Edit_Mode (0:仮登録中 1:有効期限切れ 2:ADM.Const_Login_Lock_Case.Pass_Rock)
        Dim limitDays As Integer = Val(dcOGM(OGM.Password_Limit_Date))
        Dim editMode As String = If(dcADM(ADM.changePass).Equals("1"), "0", If(lockCase, "2", If(limitDays > 0 AndAlso CDate(rowADM(ADM.changePassDate)).AddDays(limitDays) < Date.Now, "1", "")))
        ' Saml_LogoutRequest reads these two (empty for a sign-in without SAML).
        dcWhere.Add("sWindowsID", Me("sWindowsID"))
        dcWhere.Add("sSessionIndex", Me("sSessinIndex"))

        'セッションテーブルに登録
        Dim dbSession As New clsDataTable(tblSession.tableName, DBConnection)
        For Each kv As KeyValuePair(Of String, String) In dcWhere
            Dim row As DataRow = dbSession.TableValue.NewRow
            row(tblSession.sSessionID) = Session.SessionID
            row(tblSession.sKey) = kv.Key
            row(tblSession.sValue) = kv.Value
            row(tblSession.LastDate) = Date.Now
            dbSession.TableValue.Rows.Add(row)
        Next
        dbSession.DBBeginTransaction()
        If Not dbSession.DBUpsert() Then
            dbSession.DBRollBack()
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err010%", "Login.aspx"))
        End If
        dbSession.DBCommit()

        If editMode <> "" Then
            Response.Redirect(clsWebCommon.SendErrPage("%Autho_Msg_Error003%", "ChangePassword_Edit.aspx", New Dictionary(Of String, String) From {{"Edit_Mode", editMode}}))
        End If
        Response.Redirect("MenuOrderSystem.aspx")
    End Sub

    Protected Overrides Sub startProc()
        samlNameID = CStr(If(Session("SamlNameID"), ""))
        Session.RemoveAll()
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return "Login.aspx"
    End Function

End Class
