Imports BizCardWEB.clsLog

'パスワード初期設定の前段階（見た目パスワード要求）
Public Class SendPass
    Inherits PageBase
    Protected TITLE_TITLEBAR As String = String.Empty
#Region "変数"
#End Region

#Region "初期処理"

    ''' <summary>
    ''' Pageロードメソッドの代わり
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub startProc()
        ' setHTML below loads this template and prefers an organization-specific copy when one
        ' exists.
        Me.HTMLFileName = "SendPass.html"
    End Sub

    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        Dim dbOGM As clsDataTable
        Dim sOrgaID As String
        Dim sOrgaPass As String
        Dim sSyainNo As String
        Dim sEMail As String
        Dim dcOGM As Dictionary(Of String, String)
        Dim dcValue As Dictionary(Of String, String)
        Dim newPass As String

        '企業ID、企業パス、社員番号、メールアドレスを取得
        sOrgaID = Me(ADM.sOrgaID)
        sOrgaPass = Me("sOrgaPass")
        sSyainNo = Me(ADM.sSyainNo)
        sEMail = Me(ADM.sEMail)
        Dim msg As String = ""

        ' When the login screen shows an organization list, the ID comes from the selected
        ' dropdown value instead of the typed field.
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList).Equals("ON") Then
            sOrgaID = Me("selOrgaID")
        End If

        '該当するレコードの取り出し
        dbOGM = New clsDataTable(OGM.tableName, DBConnection)
        ' dcValue starts as an organization-ID-only filter and may gain a password condition
        ' below. The same dictionary is then reused for the organization count and for the reload
        ' before the password change.
        dcValue = New Dictionary(Of String, String)()
        dcValue.Add(OGM.sOrgaID, sOrgaID)
        dbOGM.DBSelect(dbOGM.createWhere(dcValue))
        dcOGM = dbOGM.getRow2dc()

        ' An unknown organization ID only shows Result02 and changes nothing.
        If Not dcOGM.Count > 0 Then
            msg = "%SendPass_Msg_Result02%" : setMSG(msg) : Exit Sub
        Else
            ' Three modes decide the password condition. With the hidden organization password the
            ' filter stays ID-only. In list mode the stored password itself is added, so that
            ' condition always matches. Otherwise the entered password is hashed with the
            ' organization's salt, so the later count is 1 only when it equals the stored hash.
            If clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassHiddenOrgaPass).Equals("ON") Then
                'パスワードの入力欄は非表示で表示なしだったので、何もせず次の処理へ進める。
            ElseIf clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList).Equals("ON") Then
                dcValue.Add(OGM.sPassword, dcOGM(OGM.sPassword))
            Else
                dcValue.Add(OGM.sPassword, cKey.HashPassword(sOrgaPass, dcOGM(OGM.salt)))
            End If

            Dim dbADM As clsDataTable
            Dim dcValue_ADM As Dictionary(Of String, String)
            dbADM = New clsDataTable(ADM.tableName, DBConnection)
            dcValue_ADM = New Dictionary(Of String, String)()
            dcValue_ADM.Add(ADM.sSyainNo, sSyainNo)
            ' The ADM filter is employee number, email and organization ID. The email is left out
            ' when it is hidden on the form, and it is encrypted first when that column is stored
            ' encrypted, so it compares against the stored ciphertext.
            If clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassHiddenEmail).Equals("ON") Then
                'メールアドレスを表示せず、パスワードを忘れた場合にパスワードを変更する。
            Else
            If clsCommon.CheckEncryptDecrypt(ADM.tableName, ADM.sEMail) Then
                dcValue_ADM.Add(ADM.sEMail, cKey.EncryptString(sEMail))
            Else
                dcValue_ADM.Add(ADM.sEMail, sEMail)
            End If
            End If
            dcValue_ADM.Add(ADM.sOrgaID, sOrgaID)
            '検索件数が1件の場合に、ADMのパスワードの登録と配信処理を行う
            If dbOGM.DBSelectCount(dbOGM.createWhere(dcValue)) = 1 And dbADM.DBSelectCount(dbADM.createWhere(dcValue_ADM)) = 1 Then
                dbADM.DBSelect(dbADM.createWhere(dcValue_ADM))
                If clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassHiddenEmail).Equals("ON") Then
                    ' In hidden-email mode the address comes from the matched ADM row. A blank
                    ' address either still allows the reset, when the reset-even-unregistered
                    ' option is ON, or stops with Result03.
                    sEMail = dbADM.TableValue.Rows(0).Item(ADM.sEMail)
                    If (sEMail.Trim = "") Then
                        If (clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassResetEvenEmailNotRegistered).Equals("ON")) Then
                            'メールアドレスが登録されていない場合にもパスワードをリセットする。
                        Else
                            msg = "%SendPass_Msg_Result03%" : setMSG(msg) : Exit Sub
                        End If
                    End If
                End If
                ' The organization row is reloaded with dcValue so that changePassword_Random
                ' reads its password rules from Rows(0).
                dbOGM.DBSelect(dbADM.createWhere(dcValue))
                ' The old hash and change flag are kept before the overwrite so a failed mail can
                ' restore them.
                Dim oldPass As Object = dbADM.TableValue.Rows(0)(ADM.sPassword)
                Dim oldChangePass As Object = dbADM.TableValue.Rows(0)(ADM.changePass)
                newPass = changePassword_Random(dbADM, dbOGM)
                ' With an empty address the password is still reset and Result01 is shown, but no
                ' mail is sent.
                If sEMail <> "" Then
                    'メールアドレスがNullのままの対策
                    Dim receiveTo As New List(Of String)
                    receiveTo.Add(sEMail)

                    Dim subject As String = ""
                    Dim mailMessage As String = clsWebCommon.getMailTemplate("ResetPassword", stringResources, subject)
                    ' The mail carries the plain new password, not the stored hash.
                    mailMessage = mailMessage.Replace("%PASS%", newPass)

                    Dim mail As New clsMailer()
                    ' If sending fails, the saved values are written back with DBUpdate, so the
                    ' user keeps the old password.
                    If Not mail.SendMail(receiveTo, subject, mailMessage) Then
                        'メール送信に失敗した場合は元のパスワードに戻す
                        dbADM.TableValue.Rows(0)(ADM.sPassword) = oldPass
                        dbADM.TableValue.Rows(0)(ADM.changePass) = oldChangePass
                        dbADM.DBUpdate()
                        msg = "メールの送信に失敗しました。" : setMSG(msg) : Exit Sub
                    End If
                End If
                msg = "%SendPass_Msg_Result01%"
            Else
                msg = "%SendPass_Msg_Result02%"
            End If
            setMSG(msg) : Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' ランダムな値にパスワードを変更する
    ''' </summary>
    ''' <param name="dbADM">企業管理者DB</param>
    ''' <param name="dbOGM">組織マスタ</param>
    ''' <returns>新しいパスワード</returns>
    ''' <remarks></remarks>
    Public Function changePassword_Random(ByVal dbADM As clsDataTable, ByVal dbOGM As clsDataTable) As String
        Dim password As String = ""
        ' A configured fixed password makes every reset use that same value. Otherwise a random
        ' one is built from the organization's rules.
        If clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassPasswordFixed) <> "" Then
            password = clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassPasswordFixed)
        Else
            Dim paraLengthMin As Integer = Integer.Parse(CStr(dbOGM.TableValue.Rows(0).Item(OGM.Password_Length_min)))
            Dim paraLengthMax As Integer = Integer.Parse(CStr(dbOGM.TableValue.Rows(0).Item(OGM.Password_Length_max)))
            ' The length is the minimum raised to at least 8, then capped by a nonzero maximum.
            ' For example, min 6 and max 12 give 8, min 10 and max 0 give 10, and min 6 and max 7
            ' give 7, so the maximum wins even below 8.
            Dim passwordLength As Integer = paraLengthMin
            If passwordLength < 8 Then passwordLength = 8
            If paraLengthMax <> 0 And passwordLength > paraLengthMax Then passwordLength = paraLengthMax
            ' Any nonzero rule value marks that character class as required.
            Dim mustEngFlg As Object = IIf(Integer.Parse(CStr(dbOGM.TableValue.Rows(0).Item(OGM.Password_inputType_EStr))) = 0, False, True)
            Dim mustDigFlg As Object = IIf(Integer.Parse(CStr(dbOGM.TableValue.Rows(0).Item(OGM.Password_inputType_Num))) = 0, False, True)
            Dim mustSymFlg As Object = IIf(Integer.Parse(CStr(dbOGM.TableValue.Rows(0).Item(OGM.Password_inputType_sym))) = 0, False, True)

            Debug("passwordLength=" & passwordLength)
            Debug("mustEngFlg    =" & mustEngFlg)
            Debug("mustDigFlg    =" & mustDigFlg)
            Debug("mustSymFlg    =" & mustSymFlg)
            Dim criteriaFlg As Boolean = False
            While (criteriaFlg = False)
                'パスワードの文字列を生成
                password = System.Web.Security.Membership.GeneratePassword(passwordLength, 0)
                '条件
                criteriaFlg = Not password.Contains(";")
                ' Candidates are generated until one has no ";" and passes every required class
                ' check. GeneratePassword with 0 only sets the minimum number of non-alphanumeric
                ' characters, so symbols can still appear.
                If mustEngFlg Then criteriaFlg = criteriaFlg And clsCommon.isString_Alphabetical(password)
                If mustDigFlg Then criteriaFlg = criteriaFlg And clsCommon.isString_Numeric(password)
                If mustSymFlg Then criteriaFlg = criteriaFlg And clsCommon.isString_Symbol(password)
            End While
        End If

        ' The new password is hashed with the ADM row's own salt, and changePass is set to 1
        ' before DBUpdate writes the row.
        Dim salt As String = dbADM.TableValue.Rows(0).Item("salt")
        Dim newPass As String = cKey.HashPassword(password, salt)
        dbADM.TableValue.Rows(0)(ADM.sPassword) = newPass
        dbADM.TableValue.Rows(0)(ADM.changePass) = 1
        dbADM.DBUpdate()
        Return password '送信するのはhash前のパスワード
    End Function

    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function

    Protected Overrides Sub setHTML()
        ' An empty HTMLFileName leaves HTML untouched.
        If Me.HTMLFileName = "" Then
        Else
            Dim html_directory As String = clsCommon.getBaseDirectory() & "cgi\html\"
            Dim sOrgaID As String = Me("sOrgaID")
            ' A per-organization copy under cgi\html\<sOrgaID>\ is used only when the ID is a
            ' usable folder name and that file exists. Otherwise the shared template is read.
            If sOrgaID <> "" AndAlso isOrgaFolderName(sOrgaID) Then
                If System.IO.File.Exists(html_directory & sOrgaID & "\" & Me.HTMLFileName) Then
                    html_directory = html_directory & sOrgaID & "\"
                End If
            End If
            Me.HTML = clsCommon.OpenFile_getString(html_directory & Me.HTMLFileName, System.IO.FileShare.ReadWrite)
        End If
    End Sub

    Private Function isOrgaFolderName(ByVal sOrgaID As String) As Boolean
        ' Rejecting invalid file-name characters (path separators among them) and names made only
        ' of dots, such as "." or "..", keeps the ID a single folder name below cgi\html\.
        If sOrgaID.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then Return False
        Return sOrgaID.Trim("."c) <> ""
    End Function

#End Region

End Class
