''' <summary>
''' Builds the password change form by filling placeholders in ChangePassword_Edit.html with values
''' from the request, the logged-in user's records and the settings. The Edit_Mode request value
''' drives the page. Modes 0, 1 and 2 show a red help message, open help on load, hide the template
''' section between the LOGINPASSCHGMODE markers and point the footer at Login.aspx. Any other value
''' shows that section and keeps MenuOrderSystem.aspx as the footer target. startProc runs the base
''' setup, saves a fresh session token to tblSession and renders it as a hidden field, and mainProc
''' then fills the remaining placeholders.
''' </summary>
Public Class ChangePassword_Edit
    Inherits BizCardWEB.Master_PageBase

    ''' <summary>
    ''' Fills the page placeholders after startProc has run. setBackURL writes %BackURL% again with
    ''' the value setHelpMesseage already chose, so both methods must keep the same mode-to-URL
    ''' mapping.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "ChangePassword_Edit.html"

        'ヘルプメッセージの編集
        setHelpMesseage()

        '社員番号桁数
        setSyainLength()

        ' Injects the client-side password strength check into the form's submit script.
        setPasswordSecureCheck()

        'パスワード変更日：入力欄
        setChangePassDate()

        'フッダーへの遷移先URL
        setBackURL()

        '該当URLへの遷移設定
        reURL()
    End Sub

    Protected Overrides Sub startProc()
        ' Base setup runs first, before this page sets its own placeholders and token.
        MyBase.startProc()

        'メニューへの遷移先URL
        setBackURL()

        'トークンの設定
        set_EditToken()

        'フッター部分置き換え
        replace_editUnload()
    End Sub

    '------------------------------------------------------------------------------------------
    'ヘルプメッセージの編集
    '------------------------------------------------------------------------------------------
    Private Sub setHelpMesseage()
        ' Help opens on load only for modes 0, 1 and 2; Case Else clears this script so nothing
        ' opens.
        Dim help_open_script As String = gTab(1) & "HelpOpen(0);"
        Dim helpMsg As String = ""
        ' These markers wrap a template section in an HTML comment, hiding it when the user
        ' arrives from login in modes 0, 1 or 2. Case Else empties them so the section shows; for
        ' example, Edit_Mode 2 gives "<!-- " and " -->", and the section is hidden.
        Dim LoginPassChgMode_S As String = "<!-- "
        Dim LoginPassChgMode_E As String = " -->"

        ' Edit_Mode を取得
        Dim modeStr As String = Me("Edit_Mode")
        clsLog.Debug("modeStr : " & modeStr)

        Dim BackURL As String = "MenuOrderSystem.aspx"

        ' For example, Edit_Mode "1" fills ChangePassword_str_Help05 with the password limit date
        ' from the login OGM record and sends the footer back to Login.aspx.
        Select Case modeStr
            Case 0 '0:仮登録中
                helpMsg &= "<p><Font color=""red""><B>%ChangePassword_str_Help03%</B></Font></p>"
                BackURL = "Login.aspx"

            Case 2 'ADM.Const_Login_Lock_Case.Pass_Rock
                helpMsg &= "<p><Font color=""red""><B>%ChangePassword_str_Help04%</B></Font></p>"
                BackURL = "Login.aspx"

            Case 1
                helpMsg &= "<p><Font color=""red""><B>" & getMessage("ChangePassword_str_Help05", New String() {_dc_loginOGM(OGM.Password_Limit_Date)}) & "</B></Font></p>"
                BackURL = "Login.aspx"

            Case Else
                'ログイン画面からの遷移以外はヘルプメッセージが出ない。
                help_open_script = ""
                LoginPassChgMode_S = ""
                LoginPassChgMode_E = ""
        End Select

        setReplace_Value("%BackURL%", BackURL)  'フッターへの遷移先URL
        setReplace_Value("%HELPOPEN_SCRIPT%", help_open_script)
        setReplace_Value("%HELPMSG%", helpMsg)
        setReplace_Value("%LOGINPASSCHGMODE_S%", LoginPassChgMode_S)
        setReplace_Value("%LOGINPASSCHGMODE_E%", LoginPassChgMode_E)

        'いずれにも共通で表示する項目
        setReplace_Value("%SyainNo%", dc_loginADM("sSyainNo"))
        setReplace_Value("%Email%", dc_loginADM("sEMail"))
        setReplace_Value("%Edit_Mode%", modeStr)

        Dim OfficeCode As String = ""
        ' The hidden office code field is emitted only when the ADMNewAddLink setting is "ON" and
        ' the login OGM flag lADMNewADDLink is "1". In every other case %OfficeCode% is empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            If (dc_loginOGM(OGM.lADMNewADDLink).Equals("1")) Then
                OfficeCode = "<input type=""hidden"" name=""sOfficeCode"" value=""" & dc_loginADM(ADM.sOfficeCode) & """ />"
            End If
        End If

        setReplace_Value("%OfficeCode%", OfficeCode)

    End Sub

    '------------------------------------------------------------------------------------------
    '社員番号桁数
    '------------------------------------------------------------------------------------------
    Private Sub setSyainLength()
        '変数取得処理
        setReplace_Value("%SYAINNO_LENGTH%", clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH))
    End Sub

    '------------------------------------------------------------------------------------------
    'パスワードマスタ追加時の動的チェック
    '------------------------------------------------------------------------------------------
    Private Sub setPasswordSecureCheck()
        Dim JSstr As String = ""

        'パスワードの強度チェック
        JSstr = "//総合的なパスワードチェック" & vbCrLf
        ' The OGM length and input-type values are written unquoted as JavaScript arguments, so
        ' they must be valid script literals such as numbers. The form must also contain fields
        ' named pswNew1, sEMail and sSyainNo.
        JSstr = JSstr & gTab(1) & "var ErrMessage = PasswordSecureCheck(document.frm.pswNew1.value ,document.frm.sEMail.value ,document.frm.sSyainNo.value ," _
                & dc_loginOGM("Password_Length_min") & "," _
                & dc_loginOGM("Password_Length_max") & "," _
                & dc_loginOGM("Password_inputType_Num") & "," _
                & dc_loginOGM("Password_inputType_EStr") & "," _
                & dc_loginOGM("Password_inputType_sym") & ");" & vbCrLf
        ' A non-empty message from PasswordSecureCheck is shown, and return stops the rest of the
        ' submit script.
        JSstr = JSstr & gTab(1) & "if(ErrMessage.length > 0 ){" & vbCrLf
        JSstr = JSstr & gTab(2) & "alert(ErrMessage);" & vbCrLf
        JSstr = JSstr & gTab(2) & "return;" & vbCrLf
        JSstr = JSstr & gTab(1) & "}"
        setReplace_Value("%PASSWORDSECURE_CHECK%", JSstr)

    End Sub

    '------------------------------------------------------------------------------------------
    'パスワード変更日：入力欄
    '------------------------------------------------------------------------------------------
    Protected Sub setChangePassDate()
        '変数取得処理
        setReplace_Value("%changePassDate%", Date.Now.ToShortDateString)
    End Sub

    '------------------------------------------------------------------------------------------
    'フッダーへの遷移先URL
    '------------------------------------------------------------------------------------------
    Protected Sub setBackURL()

        ' Uses the same mode-to-URL mapping as setHelpMesseage but without the messages, so
        ' startProc can set the footer target before mainProc runs.
        Dim modeStr As String = Me("Edit_Mode")

        Dim BackURL As String = "MenuOrderSystem.aspx"

        Select Case modeStr
            Case 0 '0:仮登録中
                BackURL = "Login.aspx"

            Case 2 'ADM.Const_Login_Lock_Case.Pass_Rock
                BackURL = "Login.aspx"

            Case 1
                BackURL = "Login.aspx"

            Case Else

        End Select

        setReplace_Value("%BackURL%", BackURL)  'フッターへの遷移先URL

    End Sub
    '------------------------------------------------------------------------------------------
    '画面内でのデータ取得にトークン認証を追加
    '------------------------------------------------------------------------------------------
    Protected Sub set_EditToken()

        'SessionTableのトークンをセットする。
        Dim SessionDB As New clsDataTable("tblSession", DBConnection)
        ' Two rows, Token and exeName, are added for the current session and written with one
        ' upsert inside a transaction.
        Dim SessionDT As DataTable
        Dim SessionDR As DataRow

        SessionDT = SessionDB.TableValue
        SessionDR = SessionDT.NewRow

        ' ランダムな文字列 12桁
        Dim token As String = clsCommon.createRandomStr(12)
        '新規追加
        SessionDR = SessionDT.NewRow
        ' Both rows are keyed by the ASP.NET session ID, so a later request from the same session
        ' can find them.
        SessionDR("sSessionID") = Session.SessionID.ToString
        SessionDR("sKey") = "Token"
        SessionDR("sValue") = token
        SessionDR("LastDate") = Date.Now
        SessionDT.Rows.Add(SessionDR)

        SessionDR = SessionDT.NewRow
        SessionDR("sSessionID") = Session.SessionID.ToString
        SessionDR("sKey") = "exeName"
        ' The exeName row stores appName next to the token for the same session.
        SessionDR("sValue") = appName
        SessionDR("LastDate") = Date.Now
        SessionDT.Rows.Add(SessionDR)

        SessionDB.TableValue = SessionDT

        SessionDB.DBBeginTransaction()

        ' On a failed upsert the transaction is rolled back and an exception is thrown. The page
        ' is therefore never rendered with a token that was not stored.
        If SessionDB.DBUpsert() Then
            SessionDB.DBCommit()
        Else
            SessionDB.DBRollBack()
            Throw New ApplicationException("Session token could not be saved.")
        End If

        ' The hidden Token field carries the same 12-character value, so the posted form can be
        ' matched against the tblSession row.
        Dim HiddenValue As String = "<INPUT TYPE=""hidden"" name=""Token"" value=""" & token & """>"
        setReplace_Value("%TOKEN%", HiddenValue)
    End Sub
    Protected Overrides Function setBackFunction() As String

        ' Gives the script the base page uses for the back action; here it is BackProc().
        Return "BackProc()"
    End Function

End Class
