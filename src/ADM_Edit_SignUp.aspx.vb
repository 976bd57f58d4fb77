' Prepares the sign-up edit screen by filling placeholders in the ADM_Edit_SignUp.html template
' through setReplace_Value. mainProc reads length limits and switches from
' clsSettingXML._dcXMLValue and HTML-encodes the values returned by the page's default indexer. It
' also builds a block of client-side password checks as plain text. Display switches substitute
' either empty strings or "<!--"/"-->" pairs around template sections, so each setting shows one
' variant of a section and comments out the other. The back link and the back script call are also
' supplied to the template.
Imports System.Web

Imports BizCradDB

Imports BizCardWEB.ADM

Public Class ADM_Edit_SignUp
    Inherits PageBase

    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    '■ 定数定義
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Protected SYAINNO_LENGTH As String = String.Empty           ' 社員NO
    ''' <summary>
    ''' The length fields are Strings holding whole numbers converted in set_InputVal, so a setting
    ''' that does not parse ends up as "0".
    ''' </summary>
    Protected NAMESEI_MAXLEN As String = String.Empty           ' 氏名（姓）
    ''' <summary>
    ''' Only ever copied from NAMESEI_MAXLEN, so both name parts share the single NAMEMAXLEN
    ''' setting.
    ''' </summary>
    Protected NAMEMEI_MAXLEN As String = String.Empty           ' 氏名（名）
    Protected EMAIL_LENGTH As String = String.Empty             ' メールアドレス

    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    '■ 変数定義
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Protected ORGAID As String = String.Empty                   ' 企業ID名
    ''' <summary>
    ''' The display values below are stored already HTML-encoded, so encoding them again before
    ''' substitution would show entities such as "&amp;amp;lt;" on screen.
    ''' </summary>
    Protected SYAINNO As String = String.Empty                  ' 社員No
    Protected BUSHO As String = String.Empty                    ' 所属
    Protected NAMESEI As String = String.Empty                  ' 姓
    Protected NAMEMEI As String = String.Empty                  ' 名
    Protected EMAIL As String = String.Empty                    ' メールアドレス
    ''' <summary>
    ''' Built by BACKURL_set as "Login.aspx" plus an optional ComID query.
    ''' </summary>
    Protected BACK_URL As String = String.Empty                 ' 一覧に戻るのURL
    Protected OBJECT_SETFOCUS_ONLOAD As String = String.Empty   'フォーカスを取得したいオブジェクトID
    ''' <summary>
    ''' PasswordCheck_set appends to this field with &amp;=, so it depends on starting empty for
    ''' each page instance.
    ''' </summary>
    Protected PASSWORD_SCRIPT As String = String.Empty

    ''' <summary>
    ''' メイン処理
    ''' </summary>
    Public Overrides Sub mainProc()
        '入力項目の長さ設定
        set_InputVal()

        ' 戻り先URL設定
        BACKURL_set()

        '初期フォーカス設定
        Focus_OnloadSet()

        '隠し項目の初期値設定
        set_hiddenVal()

        'パスワードチェック処理の設定
        PasswordCheck_set()

        '***** 表示制御 ***************************************
        '所属
        Dim dispBushoStart = ""
        Dim dispBushoEnd = ""
        ' By default (setting not "ON"), the visible section markers are empty and the
        ' hidden-variant section is wrapped in an HTML comment.
        Dim dispBushoHiddenStart = "<!--"
        Dim dispBushoHiddenEnd = "-->"
        Dim dispBushoHiddenCheck = "//" 'コメント
        ' Only the exact, case-sensitive text "ON" hides the section: its markers become "<!--"
        ' and "-->", the hidden variant is unwrapped and %BUSHO_CHECK% keeps "//". Any other
        ' value, such as "on", shows the section and empties %BUSHO_CHECK%.
        If clsSettingXML._dcXMLValue(ConfigKeys.NewUserRegistHiddenBusho).Equals("ON") Then
            dispBushoStart = "<!--"
            dispBushoEnd = "-->"
            dispBushoHiddenStart = ""
            dispBushoHiddenEnd = ""
        Else
            dispBushoHiddenCheck = ""
        End If
        setReplace_Value("%BUSHO_S%", dispBushoStart)
        setReplace_Value("%BUSHO_E%", dispBushoEnd)
        setReplace_Value("%BUSHO_HIDDEN_S%", dispBushoHiddenStart)
        setReplace_Value("%BUSHO_HIDDEN_E%", dispBushoHiddenEnd)
        setReplace_Value("%BUSHO_CHECK%", dispBushoHiddenCheck)


        '管理者ID
        set_KanriID()

    End Sub

    ''' <summary>
    ''' Mirrors the Busho switch with the opposite default: unless NewUserRegistInputKanriID is
    ''' "ON", the input section is commented out, the hidden variants are shown and %KANRIID_CHECK%
    ''' is "//".
    ''' </summary>
    Private Sub set_KanriID()
        '***** 表示制御 ***************************************
        '管理者IDは直接入力ない
        Dim dispKanriIDStart = "<!--"
        Dim dispKanriIDEnd = "-->"
        Dim dispKanriIDHiddenStart = ""
        Dim dispKanriIDHiddenEnd = ""
        Dim dispKanriIDHiddenCheck = "//"  'コメント
        If clsSettingXML._dcXMLValue(ConfigKeys.NewUserRegistInputKanriID).Equals("ON") Then
            dispKanriIDStart = ""
            dispKanriIDEnd = ""
            dispKanriIDHiddenStart = "<!--"
            dispKanriIDHiddenEnd = "-->"
            dispKanriIDHiddenCheck = ""
        End If
        setReplace_Value("%KANRIID_S%", dispKanriIDStart)
        setReplace_Value("%KANRIID_E%", dispKanriIDEnd)
        setReplace_Value("%KANRIID_HIDDEN_S%", dispKanriIDHiddenStart)
        setReplace_Value("%KANRIID_HIDDEN_E%", dispKanriIDHiddenEnd)
        ' The HIKANRIID hidden pair reuses the KANRIID hidden markers, so both hidden sections
        ' appear or disappear together.
        setReplace_Value("%HIKANRIID_HIDDEN_S%", dispKanriIDHiddenStart)
        setReplace_Value("%HIKANRIID_HIDDEN_E%", dispKanriIDHiddenEnd)
        setReplace_Value("%KANRIID_CHECK%", dispKanriIDHiddenCheck)

    End Sub


    ''' <summary>
    ''' HTMLファイル設定
    ''' </summary>
    Protected Overrides Sub startProc()
        HTMLFileName = "ADM_Edit_SignUp.html"
    End Sub

    ''' <summary>
    ''' 入力項目の長さ設定
    ''' </summary>
    Private Sub set_InputVal()

        ' size is reused for each setting, and Integer.TryParse writes 0 into it on failure, so a
        ' missing or non-numeric value yields "0" rather than the previous setting's number.
        Dim size As Integer

        Integer.TryParse(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH), size)
        SYAINNO_LENGTH = size
        Integer.TryParse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN), size)
        NAMESEI_MAXLEN = size
        NAMEMEI_MAXLEN = NAMESEI_MAXLEN
        Integer.TryParse(clsSettingXML._dcXMLValue(ConfigKeys.CHANGE_EMAILSIZE), size)
        EMAIL_LENGTH = size

        '各項目に設定されている値を取得して画面に表示
        ORGAID = HttpUtility.HtmlEncode(Me(tblADMUserMst.sOrgaID))
        ' Encoding turns, for example, "a<b" into "a&lt;b", so markup typed into a field is
        ' displayed as text once substituted.
        SYAINNO = HttpUtility.HtmlEncode(Me(tblADMUserMst.sSyainNo))
        BUSHO = HttpUtility.HtmlEncode(Me(tblADMUserMst.sBusho))
        NAMESEI = HttpUtility.HtmlEncode(Me(tblADMUserMst.sNameSei))
        NAMEMEI = HttpUtility.HtmlEncode(Me(tblADMUserMst.sNameMei))
        EMAIL = HttpUtility.HtmlEncode(Me(tblADMUserMst.sEMail))

        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)
        setReplace_Value("%NAMESEI_MAXLEN%", NAMESEI_MAXLEN)
        setReplace_Value("%NAMEMEI_MAXLEN%", NAMEMEI_MAXLEN)
        setReplace_Value("%EMAIL_LENGTH%", EMAIL_LENGTH)

        setReplace_Value("%ORGAID%", ORGAID)
        setReplace_Value("%SYAINNO%", SYAINNO)
        setReplace_Value("%BUSHO%", BUSHO)
        setReplace_Value("%NAMESEI%", NAMESEI)
        setReplace_Value("%NAMEMEI%", NAMEMEI)
        setReplace_Value("%EMAIL%", EMAIL)

    End Sub


    '---------------------------------------------------------------------
    '   機能：各いろいろな項目の初期値を設定する
    ' 
    '   引数：None
    '
    '   戻値：なし
    '
    '   機能：画面表示時に固定の初期値で十分な項目については
    '         直接ここに初期値を設定する。
    '          
    '---------------------------------------------------------------------
    Private Sub set_hiddenVal()
        Dim sCompetence As String = "0"   '権限
        Dim sKanriID As String = "0"
        Dim sHiKanriID As String = "0"

        ' A non-empty NewUserRegistCompetence setting replaces the "0" default as is, without any
        ' numeric check.
        If clsSettingXML._dcXMLValue(ConfigKeys.NewUserRegistCompetence) <> "" Then sCompetence = clsSettingXML._dcXMLValue(ConfigKeys.NewUserRegistCompetence)
        ' Uses the same switch as set_KanriID: when it is "ON", both KanriID values start empty
        ' instead of "0".
        If clsSettingXML._dcXMLValue(ConfigKeys.NewUserRegistInputKanriID).Equals("ON") Then
            sKanriID = ""
            sHiKanriID = ""
        End If

        setReplace_Value("%Competence%", sCompetence)
        setReplace_Value("%HiKanriID%", sHiKanriID)
        setReplace_Value("%KanriID%", sKanriID)
        ' The remaining flags are fixed at 0 on this screen.
        setReplace_Value("%RecvAplyMail%", 0)
        setReplace_Value("%Approval%", 0)
        setReplace_Value("%changePass%", 0)
        setReplace_Value("%password_mistake%", 0)
    End Sub


    Private Sub set_BackVal()

    End Sub

    ''' <summary>
    ''' 一覧に戻るときに使う遷移先URLのパラメータをセットする
    ''' </summary>
    Private Sub BACKURL_set()
        Dim backComId As String = ""
        ' With an empty ComID the result is just "Login.aspx". With ComID "A B", UrlEncode gives
        ' "Login.aspx?ComID=A+B".
        BACK_URL = "Login.aspx"
        If Not Me.Item("ComID").Equals("") Then
            backComId = "?ComID=" & HttpUtility.UrlEncode(Me.Item("ComID"))
        End If
        BACK_URL &= backComId
        setReplace_Value("%BACK_URL%", BACK_URL)
    End Sub

    ''' <summary>
    ''' 初期フォーカスの設定
    ''' </summary>
    Private Sub Focus_OnloadSet()
        OBJECT_SETFOCUS_ONLOAD = ADM.sSyainNo
        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", OBJECT_SETFOCUS_ONLOAD)
    End Sub

    ''' <summary>
    ''' パスワードチェック処理設定 
    ''' </summary>
    Private Sub PasswordCheck_set()
        'パスワード必須チェック
        PASSWORD_SCRIPT &= "//パスワード必須チェック" & vbCrLf
        ' The generated script expects the template to define rtn, passLen and a form named frm
        ' with sPassword, sEMail and sSyainNo fields. Each block runs only while rtn is still
        ' true.
        PASSWORD_SCRIPT &= gTab(1) & "if ( rtn ){" & vbCrLf
        ' The %ADM_str_Password% marker is written into the script text unchanged.
        PASSWORD_SCRIPT &= gTab(2) & "rtn = InputCheck(document.frm.sPassword, ""%ADM_str_Password%"");" & vbCrLf
        PASSWORD_SCRIPT &= gTab(1) & "}" & vbCrLf

        '全企業共通チェック
        PASSWORD_SCRIPT &= gTab(1) & "//全企業共通チェック" & vbCrLf
        PASSWORD_SCRIPT &= gTab(1) & "if ( rtn ){" & vbCrLf
        ' The policy check receives the password together with the sEMail and sSyainNo values, 0,
        ' passLen and three false flags. Any non-empty message is shown with alert, and return
        ' leaves the enclosing script function.
        PASSWORD_SCRIPT &= gTab(2) & "var ErrMessage = PasswordSecureCheck(document.frm.sPassword.value, document.frm.sEMail.value, document.frm.sSyainNo.value, 0, passLen, false, false, false)" & vbCrLf
        PASSWORD_SCRIPT &= gTab(2) & "if(ErrMessage.length > 0 ){" & vbCrLf
        PASSWORD_SCRIPT &= gTab(3) & "alert(ErrMessage);" & vbCrLf
        PASSWORD_SCRIPT &= gTab(3) & "return;" & vbCrLf
        PASSWORD_SCRIPT &= gTab(2) & "}"
        PASSWORD_SCRIPT &= gTab(1) & "}" & vbCrLf

        setReplace_Value("%PASSWORD_SCRIPT%", PASSWORD_SCRIPT)

    End Sub

    ''' <summary>
    ''' 一覧に戻る処理
    ''' </summary>
    ''' <returns></returns>
    Protected Overrides Function setBackFunction() As String
        ' Supplies the script call text "BackProc()" as this page's back action.
        Return "BackProc()"
    End Function

End Class
