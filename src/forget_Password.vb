Option Strict Off
Option Explicit On
Imports System
Imports System.Web.HttpUtility
Imports System.IO

'------------------------------------------------------------------------------------------------------------------------
'機能：                  問い合わせ
'------------------------------------------------------------------------------------------------------------------------
Public Class forget_Password
    Inherits PageBase

    ''' <summary>
    ''' These fields hold template fragments set in startProc and SignUpMode_PassWord_set.
    ''' </summary>
    Protected SYAINNO_LENGTH As String = String.Empty
    Protected OrgaID As String = String.Empty
    Protected S_SIGNUP_MODE As String = String.Empty
    Protected E_SIGNUP_MODE As String = String.Empty
    Protected SIGNUP_MODE_INPUT As String = String.Empty
    Protected SIGNUP_MODE_SET_PASS As String = String.Empty

    '/********************************************************************************************************************/
    '/*                                      メインルーチン(Main)                                                        */
    '/********************************************************************************************************************/
    Public Overrides Sub mainProc()
        ' Only a non-empty sOrgaID produces a query fragment, e.g. "A01" gives "sOrgaID=A01".
        ' Otherwise OrgaID stays as startProc left it, empty.
        If Not Me(OGM.sOrgaID).Equals("") Then
            OrgaID = "sOrgaID=" & Me(OGM.sOrgaID)
        End If
        setReplace_Value("%OrgaID%", OrgaID)

        'サインアップ・パスワード入力必須の場合 2008/01/26
        SignUpMode_PassWord_set()
        '2008/1/26 Ver1.5.16        End

        Dim ORGAPASS_S As String = ""
        Dim ORGAPASS_E As String = ""
        Dim ORGAPASS_SCRIPT As String = ""
        Dim EMAIL_S As String = ""
        Dim EMAIL_E As String = ""
        Dim EMAIL_SCRIPT As String = ""

        If (clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassHiddenOrgaPass).Equals("ON")) Then
            ' When ON, the organisation password block is commented out, and "//" disables the
            ' script lines tagged with %ORGAPASS_SCRIPT%.
            ORGAPASS_S = "<!--"
            ORGAPASS_E = "-->"
            ORGAPASS_SCRIPT = "//"
        End If
        setReplace_Value("%ORGAPASS_S%", ORGAPASS_S)
        setReplace_Value("%ORGAPASS_E%", ORGAPASS_E)
        setReplace_Value("%ORGAPASS_SCRIPT%", ORGAPASS_SCRIPT)

        If (clsSettingXML._dcXMLValue(ConfigKeys.ForgetPassHiddenEmail).Equals("ON")) Then
            ' The email field is hidden the same way: an HTML comment for the markup and "//" for
            ' its script lines.
            EMAIL_S = "<!--"
            EMAIL_E = "-->"
            EMAIL_SCRIPT = "//"
        End If
        setReplace_Value("%EMAIL_S%", EMAIL_S)
        setReplace_Value("%EMAIL_E%", EMAIL_E)
        setReplace_Value("%EMAIL_SCRIPT%", EMAIL_SCRIPT)

        ' With the organisation list enabled, a dropdown is built. Otherwise all four list
        ' placeholders are cleared so no tokens remain.
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList).Equals("ON") Then
            OrgaList_set()
        Else
            setReplace_Value("%S_ORGA_LIST_MODE%", "")
            setReplace_Value("%E_ORGA_LIST_MODE%", "")
            setReplace_Value("%ORGA_LIST%", "")
            setReplace_Value("%COMMENTOUT%", "")
        End If

    End Sub

    Protected Overrides Sub startProc()
        ' startProc fills the length placeholder and resets OrgaID before mainProc builds it.
        SYAINNO_LENGTH = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        OrgaID = ""

        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)

        HTMLFileName = "forget_Password.html"
    End Sub


    Private Sub SignUpMode_PassWord_set()
        '-------------------------------------------------------
        ' サインアップの場合には、组織IDをパスワードに入力する必要がある。
        ' ただ、サインアップ実装以前は、組織パスワードの方を入力する必要が
        ' あったため、組織パスワードフィールドをそのままにし、その内容を
        ' 組織IDにコピーするようにする。
        '                                                           2008/01/05 START
        If clsSettingXML._dcXMLValue(ConfigKeys.SignUp).Equals("ON") Then
            ' With SignUp "ON", the original organisation password block is commented out. A
            ' visible organisation ID box and a hidden sOrgaPass field are inserted in its place.
            S_SIGNUP_MODE = "<!--"
            E_SIGNUP_MODE = "-->"

            SIGNUP_MODE_INPUT = "<div class=""form-group"">" & vbNewLine
            SIGNUP_MODE_INPUT &= clsCommon.gTab(9) & "<label class=""col-md-3 control-label"">%Login_OrgaID%</label>" & vbNewLine
            SIGNUP_MODE_INPUT &= clsCommon.gTab(10) & "<div class=""col-md-6"">" & vbNewLine
            ' Its onchange handler copies the entered ID into sOrgaPass, so the form still submits
            ' a value under that field name.
            SIGNUP_MODE_INPUT &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control ime_off"" maxlength=""16"" size=""20"" onchange=""javascript:SignUpMode_set();"" name=""sOrgaID"" value="""">" & vbNewLine
            SIGNUP_MODE_INPUT &= clsCommon.gTab(10) & "</div>" & vbNewLine
            SIGNUP_MODE_INPUT &= clsCommon.gTab(9) & "<input type=""hidden"" value="""" name=""sOrgaPass"">" & vbNewLine
            SIGNUP_MODE_INPUT &= clsCommon.gTab(8) & "</div>" & vbNewLine

            SIGNUP_MODE_SET_PASS = "function SignUpMode_set() {" & vbNewLine
            SIGNUP_MODE_SET_PASS &= clsCommon.gTab(2) & "document.getElementsByName('sOrgaPass')[0].value = document.getElementsByName('sOrgaID')[0].value;" & vbNewLine
            SIGNUP_MODE_SET_PASS &= clsCommon.gTab(1) & "}"
        End If

        ' When SignUp is off, all four values stay empty and the original password block shows.
        setReplace_Value("%S_SIGNUP_MODE%", S_SIGNUP_MODE)
        setReplace_Value("%E_SIGNUP_MODE%", E_SIGNUP_MODE)
        setReplace_Value("%SIGNUP_MODE_INPUT%", SIGNUP_MODE_INPUT)
        setReplace_Value("%SIGNUP_MODE_SET_PASS%", SIGNUP_MODE_SET_PASS)
        '2008/01/05        End
        '2008/2/20 Ver1.5.18 End
    End Sub

    Protected Overrides Function setBackFunction() As String
        ' Back is handled by the page's BackProc script function.
        Return "BackProc()"
    End Function

    '2013/01/15 Add Start
    ''' <summary>
    ''' パスワード再発行用（パスワードリマインダー）専用
    ''' </summary>
    Protected Overrides Sub setHTML()
        ' The template is loaded only when a file name is set. The default folder is cgi\html
        ' under the base directory.
        If (Not Me.HTMLFileName = "") Then
            Dim PasPath As String
            Dim ComID As String = ""

            PasPath = clsCommon.getBaseDirectory & "cgi\html\"

            ' A ComID in the request selects an override folder. It is used only if getComIDPath
            ' accepts it and a file with the same template name exists there.
            ComID = Me("ComID")

            'ComID別のフォルダにファイルがある場合はそちらを読み込む
            If (ComID <> "") Then
                Dim ComPath As String = getComIDPath(PasPath, ComID)
                If ComPath <> "" AndAlso IO.File.Exists(ComPath & Me.HTMLFileName) Then
                    PasPath = ComPath
                End If
            End If

            '2017/04/05 setHTML共通化対応 START
            Me.HTML = clsCommon.OpenFile_getString(CStr(PasPath & Me.HTMLFileName))
            '2017/04/05 setHTML共通化対応 END
        End If
    End Sub

    ''' <summary>
    ''' ComID別フォルダのパスを返す（テンプレートフォルダ配下でない場合は空文字）
    ''' </summary>
    Private Function getComIDPath(BasePath As String, ComID As String) As String
        Try
            ' GetFullPath resolves segments such as "..", so the prefix test works on the final
            ' path. The added trailing backslash keeps a sibling folder like "html2" from matching
            ' "html".
            Dim FullBase As String = Path.GetFullPath(BasePath)
            If Not FullBase.EndsWith("\") Then
                FullBase &= "\"
            End If
            Dim FullCom As String = Path.GetFullPath(FullBase & ComID & "\")
            ' The length test rejects a ComID that resolves to the base folder itself. A path
            ' outside the base, or an exception from invalid characters, returns "".
            If FullCom.Length > FullBase.Length AndAlso FullCom.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase) Then
                Return FullCom
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function
    '2013/01/15 Add End

    ''' <summary> 組織リストをセットする。 </summary>
    Protected Sub OrgaList_set()
        ' A connection is opened here if the page has none yet.
        If DBConnection Is Nothing Then
            DBConnection = New clsDBConnection
            DBConnection.DBConnect()
        End If
        Dim strHTML As String = ""

        Dim tblOGM As New clsDataTable(OGM.tableName, DBConnection)

        ' Organisation "0" is always excluded. With OGMGaikinAdd "ON", rows whose iGaikinFlg is 2
        ' are excluded as well. Results come in descending sOrgaID order.
        Dim strWhere As String = "sOrgaID <> '0'"
        '2008/04/15 偽進入ロックをかける Start
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            strWhere &= " and iGaikinFlg <> 2"
        End If
        '2008/04/15 偽進入ロックをかける END
        Dim sOrder As String = "sOrgaID DESC"

        tblOGM.DBSelect(strWhere, sOrder)

        strHTML &= "<div class=""form-group"">"
        strHTML &= "<label class=""col-md-3 control-label"">区分</label>"
        strHTML &= "<div class=""col-md-6"">"
        strHTML &= "<select class=""form-control"" name=""selOrgaID"" style=""width:100%"">"

        'SELECT結果が0件じゃないし、正しく組織リストを返ってきたよう
        '--------------------------------------------------------
        If tblOGM.TableValue.Rows.Count > 0 Then
            For Each row As DataRow In tblOGM.TableValue.Rows
                ' Both the option value and its label are HTML-encoded.
                strHTML &= "<option value=""" & HtmlEncode(clsCommon.DBNull2String(row(OGM.sOrgaID))) & """>"
                strHTML &= HtmlEncode(clsCommon.DBNull2String(row(OGM.sName)))
                strHTML &= "</option>"
            Next
        Else
            clsLog.Err("SELECT結果の企業が0件")
        End If

        strHTML &= "</select>"
        strHTML &= "</div>"
        strHTML &= "</div>"

        ' List mode comments out the block between these markers and disables the lines tagged
        ' with %COMMENTOUT% using "//".
        setReplace_Value("%S_ORGA_LIST_MODE%", "<!--")
        setReplace_Value("%E_ORGA_LIST_MODE%", "-->")

        setReplace_Value("%ORGA_LIST%", strHTML)
        setReplace_Value("%COMMENTOUT%", "//")
    End Sub

End Class
