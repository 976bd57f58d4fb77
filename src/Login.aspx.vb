Option Explicit On
Imports System.IO
Public Class Login
    Inherits PageBase
    Protected PASSWORD_SEND As String = String.Empty        'パスワードを忘れた場合の項目
    Protected LOGIN_INFO As String = String.Empty           '注意事項設定
    Protected LOGIN_INFO_TOP As String = String.Empty       'ログイン左上のお知らせ
    Protected SYAINNO_LENGTH As String = String.Empty       '社員Noの文字数制限
    '*** 社員情報UP時の項目表示 ******************************************************************
    Protected SIGN_UP_SEND As String = String.Empty         '利用登録ボタン
    ''' <summary>
    ''' These markers let the sign-up or hidden-password mode comment out the template's standard
    ''' login block and inject replacement markup.
    ''' </summary>
    Protected S_SIGNUP_MODE As String = String.Empty
    Protected E_SIGNUP_MODE As String = String.Empty
    Protected SIGNUP_MODE_INPUT As String = String.Empty
    Protected SIGNUP_MODE_SET_PASS As String = String.Empty
    '*** 登録専用ログインフォームを提供する ******************************************************
    Protected SIGNIN_SEISAKU As String = String.Empty      '登録専用ログインボタン
    Protected SIGNIN_SEISAKU_INPUT As String = String.Empty      '登録専用hidden値

    ''' <summary>
    ''' Removes the tblSession row for the current session ID. A failure is only logged, so the
    ''' login page still renders.
    ''' </summary>
    Private Sub SessionDelete()
        Dim targetTable = New clsDataTable("tblSession", DBConnection)
        Dim sData As New Dictionary(Of String, String)
        sData.Add("sSessionID", Session.SessionID)
        Try
            targetTable.DBDelete(targetTable.createWhere(sData))
        Catch ex As Exception
            clsLog.Err(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Every placeholder group is either filled or blanked in each configuration branch, so no raw
    ''' %...% marker is left in Login.html.
    ''' </summary>
    Public Overrides Sub mainProc()
        LoginInfo_set()     'ログインの注意項目事項
        SessionDelete()
        'パスワード忘れの項目
        PasswordSend_set()
        ' When sign-up is off, all sign-up placeholders are blanked. NewUserRegist and
        ' Login_HiddenOrgaPass below can still switch on the sign-up link or the
        ' organization-ID-only input on their own.
        If clsSettingXML._dcXMLValue(ConfigKeys.SignUp) = "ON" Then
            '担当設定
            SignUpSend_set()
            SignUpMode_PassWord_set()
            SignInSeisakuSend()
        Else
            setReplace_Value("%SIGN_UP_SEND%", "")
            setReplace_Value("%S_SIGNUP_MODE%", "")
            setReplace_Value("%E_SIGNUP_MODE%", "")
            setReplace_Value("%SIGNUP_MODE_INPUT%", "")
            setReplace_Value("%SIGNUP_MODE_SET_PASS%", "")
            setReplace_Value("%SIGNIN_SEISAKU%", "")
            setReplace_Value("%SIGNIN_SEISAKU_INPUT%", "")
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.NewUserRegist).Equals("ON") Then
            SignUpSend_set()
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.Login_HiddenOrgaPass).Equals("ON") Then
            SignUpMode_PassWord_set()
        End If

        ' The organization list mode also provides the registration-only login link and its hidden
        ' flag.
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList).Equals("ON") Then
            OrgaList_set()
            SignInSeisakuSend()
        Else
            setReplace_Value("%S_ORGA_LIST_MODE%", "")
            setReplace_Value("%E_ORGA_LIST_MODE%", "")
            setReplace_Value("%ORGA_LIST%", "")
        End If
        SamlLogin_set()
        clsCommon.Debug_HTTPInfo()
        ' The connection string is logged after the Password and Pwd keys are removed; the builder
        ' matches keys case-insensitively. This way credentials are not written to the log.
        Dim connInfo As New System.Data.Common.DbConnectionStringBuilder()
        connInfo.ConnectionString = DBConnection.oConn.ConnectionString
        connInfo.Remove("Password")
        connInfo.Remove("Pwd")
        clsLog.info(connInfo.ConnectionString)
    End Sub

    Protected Overrides Sub startProc()
        ' Clears every session value before the page is built, so nothing from a previous login
        ' survives onto the login screen.
        Session.RemoveAll()
        SYAINNO_LENGTH = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)
        HTMLFileName = "Login.html"
    End Sub
    Private Sub LoginInfo_set()
        '--ログインページにXMLを表示する為の処理
        LOGIN_INFO = ""
        LOGIN_INFO_TOP = ""
        ' The notice file is looked for under cgi\html one level above the current request path.
        ' If it is absent, both notice placeholders stay empty.
        Dim loginInfoFilePath As String = Web.HttpContext.Current.Server.MapPath("../") & "cgi\html\"
        loginInfoFilePath = loginInfoFilePath & "Login_Info.htm"
        If System.IO.File.Exists(loginInfoFilePath) Then
            '枠の大きさを設定から取得
            Dim sizeWidth = "80%", sizeHeight = "250"
            If Not clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH).Equals("") Then
                sizeWidth = clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH)
            End If
            If Not clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT).Equals("") Then
                sizeHeight = clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT)
            End If
            ' The timestamp query string changes every second, so the browser does not reuse a
            ' cached copy of an edited notice. The width and height fall back to 80% and 250 when
            ' their settings are empty.
            LOGIN_INFO &= vbNewLine & "<object type=""text/html"" data=""./html/Login_Info.htm?" & Format(Now, "yyyyMMddHHmmss") & """ width=""" & sizeWidth & """ height=""" & sizeHeight & """  >" & vbNewLine & "</object>" & vbNewLine
        End If
        ' With Login_InfoTop on, the same notice markup is moved to the top-left placeholder and
        ' the normal position is emptied.
        If clsSettingXML._dcXMLValue(ConfigKeys.Login_InfoTop).Equals("ON") Then
            LOGIN_INFO_TOP = LOGIN_INFO
            LOGIN_INFO = ""
        End If
        setReplace_Value("%LOGIN_INFO%", LOGIN_INFO)
        setReplace_Value("%LOGIN_INFO_TOP%", LOGIN_INFO_TOP)
    End Sub
    Private Sub PasswordSend_set()
        Dim parameter = ""
        If Not Me("sOrgaID").Equals("") Then
            parameter = "?sOrgaID=" & Web.HttpUtility.UrlEncode(Me("sOrgaID"))
        End If
        ' ComID takes precedence: when both values are present, the link becomes
        ' forget_Password.aspx?ComID=... and sOrgaID is dropped.
        If Not Me("ComID").Equals("") Then
            parameter = "?ComID=" & Web.HttpUtility.UrlEncode(Me("ComID"))
        End If
        Dim Title As String = clsSettingXML._dcXMLValue(ConfigKeys.PASSWORD_SEND_TITLE)
        If Title.Equals("") Then
            Title = "%Login_msg_DefaultForgetPassword%"
        End If
        PASSWORD_SEND = "<a href = ""forget_Password.aspx" & parameter & """ >" & Title & "</a>"

        setReplace_Value("%PASSWORD_SEND%", PASSWORD_SEND)
    End Sub
    Private Sub SignUpSend_set()
        Dim Title As String = "%Login_msg_SignUp%"
        Dim Param As String = ""
        If Not Me("ComID").Equals("") Then
            Param = "?ComID=" & Web.HttpUtility.UrlEncode(Me("ComID"))
        End If
        ' The link carries the company ID when one was given, so the sign-up page can tell which
        ' company the user came from.
        SIGN_UP_SEND = "<a href = ""ADM_Edit_SignUp.aspx" & Param & """ >" & Title & "</a>"
        setReplace_Value("%SIGN_UP_SEND%", SIGN_UP_SEND)
    End Sub
    Private Sub SignUpMode_PassWord_set()
        ' The standard ID and password block is commented out. It is replaced by a single
        ' organization ID field, whose onchange script copies the typed ID into the hidden
        ' sOrgaPassword field, so the password submitted equals the ID.
        S_SIGNUP_MODE = "<!--"
        E_SIGNUP_MODE = "-->"
        SIGNUP_MODE_INPUT = "<div class=""input_item"" style=""margin-bottom:30px;"">" & vbNewLine
        SIGNUP_MODE_INPUT &= clsCommon.gTab(10) & "<label>%Login_OrgaID%:</label>" & vbNewLine
        SIGNUP_MODE_INPUT &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control ime_off"" value="""" name=""sOrgaID"" onchange=""javascript:SignUpMode_set();"" size=""12"" maxlength=""16"" tabindex=""1"">" & vbNewLine
        SIGNUP_MODE_INPUT &= clsCommon.gTab(9) & "</div>" & vbNewLine
        SIGNUP_MODE_INPUT &= clsCommon.gTab(9) & "<input type=""hidden"" value="""" name=""sOrgaPassword"">"
        SIGNUP_MODE_SET_PASS = "function SignUpMode_set() {" & vbNewLine
        SIGNUP_MODE_SET_PASS &= clsCommon.gTab(1) & "document.getElementsByName('sOrgaPassword')[0].value = document.getElementsByName('sOrgaID')[0].value;" & vbNewLine
        SIGNUP_MODE_SET_PASS &= clsCommon.gTab(0) & "}"

        setReplace_Value("%S_SIGNUP_MODE%", S_SIGNUP_MODE)
        setReplace_Value("%E_SIGNUP_MODE%", E_SIGNUP_MODE)
        setReplace_Value("%SIGNUP_MODE_INPUT%", SIGNUP_MODE_INPUT)
        setReplace_Value("%SIGNUP_MODE_SET_PASS%", SIGNUP_MODE_SET_PASS)
    End Sub
    Protected Sub SignInSeisakuSend()
        Dim Title As String = "%Login_msg_SignInSeisaku%"
        SIGNIN_SEISAKU = "<a href = ""Login_Seisaku.aspx"" >" & Title & "</a>"
        setReplace_Value("%SIGNIN_SEISAKU%", SIGNIN_SEISAKU)
        ' The hidden seisaku=1 field marks the form post as coming from the registration-only
        ' login.
        SIGNIN_SEISAKU_INPUT = "<input type=""hidden"" name=""seisaku"" value=""1"">"
        setReplace_Value("%SIGNIN_SEISAKU_INPUT%", SIGNIN_SEISAKU_INPUT)
    End Sub
    Protected Sub OrgaList_set()
        ' A connection is opened here if the page has none yet.
        If DBConnection Is Nothing Then
            DBConnection = New clsDBConnection
            DBConnection.DBConnect()
        End If
        Dim value As String = ""
        Dim targetTable = New clsDataTable(OGM.tableName, DBConnection)
        ' Organization ID '0' is always excluded. When OGMGaikinAdd is "ON", rows with iGaikinFlg
        ' 2 are excluded as well. The results are ordered by ID, descending.
        Dim sWhere As String = "sOrgaID <> '0'"
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            sWhere &= " and iGaikinFlg <> 2"
        End If
        Dim sOrder As String = "sOrgaID DESC"
        targetTable.DBSelect(sWhere, sOrder)

        value &= "<div class=""input_item"">"

        value &= "<label>区分:</label><br>"
        value &= "<select class=""form-control"" name=""selOrgaID"" style=""width:100%"" tabindex=""1"">"
        If targetTable.TableValue.Rows.Count > 0 Then
            For Each record As DataRow In targetTable.TableValue.Rows
                clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList)=" & clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList))
                clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Login_LoginOrgaList_HideOrga)=" & clsSettingXML._dcXMLValue(ConfigKeys.Login_LoginOrgaList_HideOrga))
                ' With a hide list such as "B,C", every row is checked against each entry, and
                ' rows whose sOrgaID matches any entry produce no option. With no hide list, every
                ' selected row is listed.
                If clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Login_LoginOrgaList_HideOrga).Length > 0 Then
                    '表示対象から除外対象があれば動作
                    Dim cArryList() As String = Nothing
                    cArryList = Split(clsSettingXML._dcXMLValue(ConfigKeys.Login_LoginOrgaList_HideOrga), ",")
                    If Not IsNothing(cArryList) Then
                        '除外対象があったら、対象かチェックする
                        Dim i As Long = 0
                        Dim blnNomal As Boolean = True
                        For i = 0 To cArryList.Count - 1
                            If cArryList(i) = record(OGM.sOrgaID) Then
                                '除外対象だったら、フラグ下す
                                blnNomal = False
                            End If
                        Next i
                        If blnNomal = True Then
                            '除外対象じゃなかったから、表示対象にする
                            value &= "<option value=""" & Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(record(OGM.sOrgaID))) & """>"
                            value &= Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(record(OGM.sName)))
                            value &= "</option>"
                        End If
                    End If
                Else
                    ' GOMへ記述されている企業の表示
                    value &= "<option value=""" & Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(record(OGM.sOrgaID))) & """>"
                    value &= Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(record(OGM.sName)))
                    value &= "</option>"
                End If
            Next
        Else
            clsLog.Err("SELECT結果の企業が0件")
            '本当に0件ならエラーのままにしておくけどシステムが可笑しい
        End If
        value &= "</select>"
        ' The hidden sOrgaPassword is fixed at "1", so selecting an organization from the list
        ' replaces typing its password.
        value &= "<input type=""hidden"" value=""1"" name=""sOrgaPassword"">"
        value &= "</div>"
        ' The standard organization input block in the template is commented out, and the
        ' drop-down list is inserted in its place.
        setReplace_Value("%S_ORGA_LIST_MODE%", "<!--")
        setReplace_Value("%E_ORGA_LIST_MODE%", "-->")
        setReplace_Value("%ORGA_LIST%", value)
    End Sub


    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

    Protected Overrides Sub setHTML()
        If Not HTMLFileName = "" Then
            Dim htmlPath As String = clsCommon.getBaseDirectory() & "cgi\html\"
            Dim ComID As String = Me("ComID")
            ' A ComID selects a company-specific Login.html from a subfolder. This happens only
            ' when that file lies inside the html folder and exists; otherwise the shared template
            ' is used.
            If Not ComID = "" Then
                clsLog.Debug("企業ログイン画面：" & ComID)
                If isInsideFolder(htmlPath, htmlPath & ComID & "\" & HTMLFileName) AndAlso System.IO.File.Exists(htmlPath & ComID & "\" & HTMLFileName) Then
                    htmlPath &= ComID & "\"
                End If
            End If
            HTML = clsCommon.OpenFile_getString(htmlPath & HTMLFileName, FileShare.ReadWrite)
        End If
    End Sub

    ''' <summary>
    ''' GetFullPath resolves ".." segments before the prefix test, so a ComID such as "..\x"
    ''' resolves outside the html folder and returns False.
    ''' </summary>
    Private Function isInsideFolder(baseFolder As String, target As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(baseFolder)
            ' The trailing separator stops a sibling folder with a longer name, such as "html2",
            ' from matching the "html" prefix.
            If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                basePath &= Path.DirectorySeparatorChar
            End If
            Return Path.GetFullPath(target).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Sub SamlLogin_set()
        Dim value As String = ""
        ' Val turns a missing or non-numeric setting into 0. That value matches no Case, so the
        ' SAML placeholder is emptied.
        Dim iSamlType As Integer = Val(clsSettingXML._dcXMLValue(ConfigKeys.Saml_Type))
        clsLog.Debug("iSamlType=" & iSamlType)
        Select Case iSamlType
            Case 1
                ' Type 1 renders a GET form that sends the configured SAMLRequest value to the
                ' login URL. Type 2 renders a plain link to that URL, opened in the parent frame.
                value &= "<form name=""saml"" action=""" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_LoginUrl) & """ method=""GET"">" & vbNewLine
                value &= "<input type=""hidden"" name=""SAMLRequest"" value=""" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_SAMLRequestValue) & """>" & vbNewLine
                value &= "<input id=""btnSaml"" class=""btn btn-primary btn-block btn-lg"" type=""button"" value=""" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_LoginTitle) & """ name=""op"" tabindex=""5"">" & vbNewLine
                value &= "</form>" & vbNewLine
            Case 2
                value &= "<a href=""" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_LoginUrl) & """ class=""btnexp"" target=""_parent"">" & clsSettingXML._dcXMLValue(ConfigKeys.Saml_LoginTitle) & "</a>" & vbNewLine
        End Select
        setReplace_Value("%SAML_LOGIN%", value)
    End Sub
End Class
