' Builds the ADM list page. mainProc checks the login user's competence and company flags, fills
' template placeholders, builds a set of column definitions from configuration switches and the
' user's competence, and passes them to Make_ListHTML. Each column definition is four strings:
' column name, label placeholder, display flag and alignment. valueConvertTableData turns one
' row's column value into display text. setBackValue echoes the submitted search fields back into
' the template as HTML-encoded placeholder values.
Option Strict Off
Option Explicit On

Imports System.Web

''' <summary>
''' 管理一覧データクラス
''' </summary>
''' <remarks></remarks>
Public Class ADM_List
    Inherits List_PageBase

    'NoHikanriModeの開始コメント 'NoHikanriMode時以外
    Protected CMOS As String = String.Empty
    'NoHikanriModeの終了コメント
    Protected CMOE As String = String.Empty
    '社員NO
    Protected sSyain_Value As String = String.Empty
    '氏名・姓
    Protected sNameSei_Value As String = String.Empty
    '氏名・名
    Protected sNameMei_Value As String = String.Empty
    '権限
    Protected iCompetence_Value As String = String.Empty
    'Eメール
    Protected sEMail_Value As String = String.Empty
    '部署
    Protected sBusho_Value As String = String.Empty
    '管理者ID
    Protected sKanriID_Value As String = String.Empty
    '非管理者ID
    Protected sHiKanriID_Value As String = String.Empty
    '受信意向
    Protected iRecvAplyMail_Value As String = String.Empty
    '検索会社ID
    Protected sSearchOrgaID_Value As String = String.Empty
    'QRコード
    Protected sQRCode_Value As String = String.Empty

    Public Sub New()

    End Sub

    ''' <summary>Listメイン処理</summary>
    Public Overrides Sub mainProc()
        ' The template name is set first, and reURL and setBackValue register the redisplay URL
        ' and search placeholders before any permission check runs.
        HTMLFileName = "ADM_List.html"
        reURL() '再表示用のURLをセット
        setBackValue()


        'スマートフォンでアクセスしてないか判定
        If isMobile() Then
            'スマートフォンでアクセス時はスマートフォン用エラーページへ
            mobileError()
            'スマートフォンでアクセスしていない
        Else
            clsLog.Debug("dc_loginADM(ADM.iCompetence) : " + dc_loginADM(ADM.iCompetence), Nothing)
            Dim bError As Boolean = False
            ' Unlike the import page, a company administrator may view the list with
            ' ShoninCheck_ADM "1" or "2". Competence 3 and values with no Case pass. There is no
            ' Try here, so a non-numeric competence makes Integer.Parse throw.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence).ToString)
            Case 0 'システム管理者
                '会社管理者
            Case 1
                If Not (_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2")) Then
                    bError = True
                End If
                '一般・一般＋
            Case 2, 5
                If Not _dc_loginOGM(OGM.iSyainFlg).Equals("1") Then
                    bError = True
                End If
            Case 4 '代理申請者
                '会社指定モード：ON 一般権限者の会社の会社マスタフラグ＝参照/非参照フラグ(未使用) か 一般権限者の会社の会社マスタフラグ＝代理申請フラグ(未使用) が 代理申請であれば 2: 閲覧モード　設定する
                If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                    If Not (_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2")) Then
                        bError = True
                    End If
                Else
                    bError = True
                End If
            End Select
            If bError = True Then
                notCompetenceError()
            End If
            ' Sets the %CMOS%/%CMOE% markers before the columns are built.
            isNoHikanriID()

            setReplace_Value("%loginSyainNo%", HttpUtility.HtmlEncode(dc_loginADM(ADM.sSyainNo)))
            setReplace_Value("%loginOrgaID%", HttpUtility.HtmlEncode(dc_loginADM(ADM.sOrgaID)))
            ' colDef is a scratch buffer: each column is filled into it and a copy goes into
            ' listColDef, so clearing it later leaves entries already added untouched.
            Dim colDef As New List(Of String)
            Dim listColDef As New List(Of List(Of String))
            '基本はまず一覧に表示する項目をセットする
            ' DBの名前　CodeBehindで受け取る変数 ListHTML取得のキーにする　表示する項目の名称　データの表示方法
            '管理権限が管理者の場合は会社を表示する
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And _dc_loginADM(ADM.sOrgaID).Equals("0") Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.sOrgaID, "%OGM_str_OrgaID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
                listColDef.Add(New List(Of String)(colDef))
            End If

            colDef.Clear()
            colDef.AddRange(New String() {ADM.sSyainNo, "%ADM_str_SyainNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            listColDef.Add(New List(Of String)(colDef))
            colDef.Clear()
            colDef.AddRange(New String() {ADM.sNameSei, "%ADM_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            listColDef.Add(New List(Of String)(colDef))
            colDef.Clear()
            colDef.AddRange(New String() {ADM.iCompetence, "%ADM_str_Competence%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            listColDef.Add(New List(Of String)(colDef))
            ' True here means the receive-mail column is added. If HiddenApplyMailRecv is exactly
            ' "ON" it is not added. Otherwise the same setting goes to gf_FlagCheck with the
            ' user's company ID, and the column is added unless that check returns True.
            Dim HiddenApplyMailRecv As Boolean = True

            If clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv).Equals("ON") Then
                '共通設定の非表示OGMがONならこのままで有効
                HiddenApplyMailRecv = False
            Else
                '会社毎の非表示フラグがたっていれば有効
                HiddenApplyMailRecv = Not clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv), dc_loginOGM(OGM.sOrgaID))
            End If
            If HiddenApplyMailRecv Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.iRecvAplyMail, "%ADM_str_RecvMail%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                listColDef.Add(New List(Of String)(colDef))
            End If
            colDef.Clear()
            colDef.AddRange(New String() {ADM.sBusho, "%ADM_str_Busho%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            listColDef.Add(New List(Of String)(colDef))
            'My⁺拠点利用 20151028
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.sKyotenCode, "%ADM_str_KyotenCode%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                listColDef.Add(New List(Of String)(colDef))
            End If
            ' The block below appends without clearing first, so it relies on colDef being empty
            ' here.
            colDef.Clear()

            ' Competence 0 gets neither ID column. Competence 1–5 gets the managed-ID column
            ' unless NOHIKANRIIDMODE is ON, then always the manage-ID column. A parse failure is
            ' swallowed, which skips both columns.
            Try
                Dim iCompetence_Admin As Integer = Integer.Parse(dc_loginADM(ADM.iCompetence).ToString())
                Select Case iCompetence_Admin
                Case 0 'システム管理者
                Case 1, 2, 3, 4, 5 '会社管理者、一般、一般＋、代理申請者
                    If Not clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                        colDef.AddRange({ADM.sHiKanriID, "%ADM_str_ManagedID%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                        listColDef.Add(New List(Of String)(colDef))
                        '一般ユーザの場合非管理者ID部分の内容は常に表示
                        colDef.Clear()
                    End If
                    colDef.AddRange({ADM.sKanriID, "%ADM_str_ManageID%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                    listColDef.Add(New List(Of String)(colDef))
                    colDef.Clear()
                End Select
            Catch ex As Exception

            End Try

            colDef.AddRange({ADM.sEMail, "%ADM_str_EMail%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            listColDef.Add(New List(Of String)(colDef))
            If clsSettingXML._dcXMLValue(ConfigKeys.WindowsID).Equals("ON") Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.sWindowsID, "%ADM_str_WindowsID%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.left})
                listColDef.Add(New List(Of String)(colDef))
            End If

            'ログイン制限機能の追加
            If clsSettingXML._dcXMLValue(ConfigKeys.NotLoginRestriction).Equals("ON") Then
                ' Only competence 2 and 3 users get the login-restriction and last-login columns,
                ' and only when NotLoginRestriction is ON.
                Dim iCompetence_Admin As Integer = Integer.Parse(dc_loginADM(ADM.iCompetence).ToString)
                Select Case iCompetence_Admin
                Case 2, 3
                    colDef.Clear()
                    colDef.AddRange(New String() {ADM.notLogin, "%ADM_str_Restriction%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                    listColDef.Add(New List(Of String)(colDef))
                    colDef.Clear()
                    'ログイン制限機能　一覧画面最終ログイン日 20220220 
                    colDef.AddRange(New String() {ADM.lastLoginDate, "%ADM_str_LastLogin%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                    listColDef.Add(New List(Of String)(colDef))
                End Select
            End If

            '一覧　インポートエクスポート
            Dim bIniBtn As Boolean = False
            ' bIniBtn decides whether the import/export controls show. Competence 1 needs
            ' ShoninCheck_ADM "2", 2 and 5 need iSyainImportFlg "1", and 3 always shows them.
            ' Other values, or a parse error, leave bIniBtn False.
            Dim IMP_EXP_ONOFF_S As String = ""
            Dim IMP_EXP_ONOFF_E As String = ""
            Try
                Dim iCompetence_Admin As Integer = Integer.Parse(dc_loginADM(ADM.iCompetence).ToString)
                Select Case iCompetence_Admin
                Case 1  '会社管理者のみ 代理申請フラグ
                    bIniBtn = _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2")
                Case 2, 5
                    bIniBtn = dc_loginOGM(OGM.iSyainImportFlg).Equals("1")        '一般・一般＋のみ
                Case 3
                    bIniBtn = True
                End Select
            Catch ex As Exception

            End Try

            ' To hide the controls, the two markers become HTML comment delimiters. For example
            ' %IMP_EXP_ONOFF_S% becomes "<!-- " and %IMP_EXP_ONOFF_E% becomes " -->", commenting
            ' out whatever the template puts between them.
            If bIniBtn = False Then
                IMP_EXP_ONOFF_S = "<!-- "
                IMP_EXP_ONOFF_E = " -->"
            End If

            setReplace_Value("%IMP_EXP_ONOFF_S%", IMP_EXP_ONOFF_S)
            setReplace_Value("%IMP_EXP_ONOFF_E%", IMP_EXP_ONOFF_E)

            ' The approval-level column appears only when the login user's company has
            ' lMultiApproval "1", the same test valueConvertTableData applies to its cells.
            If dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.lApproval, "%ADM_str_ApprovalLevel%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                listColDef.Add(New List(Of String)(colDef))
            End If

            '代行 @ADM.sContact省略
            If clsSettingXML._dcXMLValue(ConfigKeys.ADM_Contact).Equals("ON") Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.sContact, "%ADM_str_Contact%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                listColDef.Add(New List(Of String)(colDef))
            End If
            'QRコード
            If clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCode).Equals("1") Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.sQRCode, "%ADM_str_QRCode%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                listColDef.Add(New List(Of String)(colDef))
            End If

            '20191030ADD_負担者承認フロー設定　START
            If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then
                colDef.Clear()
                colDef.AddRange(New String() {ADM.iApplyFlow, "承認フロー", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                listColDef.Add(New List(Of String)(colDef))
            End If
            '20191030ADD_負担者承認フロー設定　END

            Make_ListHTML(ADM.tableName, listColDef, Nothing, 1, 0)

        End If


    End Sub


    ''' <summary>
    ''' 非管理者部分と管理者の物を切り分ける
    ''' </summary>
    Private Sub isNoHikanriID()
        '２０１８/０６/１８追加☆
        '非管理者部分と管理者部分の物を切り分ける
        '非管理者部か管理者部か探す
        If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
            ' With the mode ON, the markers turn whatever the template encloses between %CMOS% and
            ' %CMOE% into an HTML comment; otherwise they are empty and that section renders.
            CMOS = "<!-- "
            CMOE = " -->"
        Else
            CMOS = ""
            CMOE = ""
        End If
        setReplace_Value("%CMOS%", CMOS)
        setReplace_Value("%CMOE%", CMOE)
    End Sub

    ''' <summary>
    ''' CodeBehindで取得した値をどのように再変換するかを記述する
    ''' 継承してOverride必須
    ''' 例　日付け等のフォーマット変換　金額は謎
    ''' </summary>
    ''' <param name="ColumnName">変換対象DBの名前</param>
    ''' <param name="row">対象データ行</param>
    ''' <returns>変換後のデータ</returns>
    ''' <remarks></remarks>
    Protected Overrides Function valueConvertTableData(ColumnName As String, ByVal row As DataRow) As String
        ' The result defaults to "", which the Exit Function branches below return unchanged.
        valueConvertTableData = ""

        Dim val As String = ""
        Dim lApproval As String = ""
        ' bRedefhinCode marks columns whose stored value is simply HTML-encoded after the Select.
        Dim bRedefhinCode As Boolean = False
        Select Case ColumnName
            '氏名(姓)
            Case ADM.sNameSei
                ' Family and given name are joined without a separator, so "AB" and "CD" become
                ' "ABCD". The given-name column itself therefore returns "".
                val = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)) + clsCommon.DBNull2String(row(ADM.sNameMei)))
            Case ADM.sNameMei
                Exit Function
                '非管理者ID
            Case ADM.sHiKanriID
                ' When NOHIKANRIIDMODE is ON, the managed-ID cell stays empty, matching the column
                ' that mainProc leaves out in that mode.
                If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                    Exit Function
                Else
                    bRedefhinCode = True
                End If
            Case ADM.iCompetence
                ' The numeric competence is mapped to a name by getCompName; a stored value that
                ' is not numeric makes Integer.Parse throw.
                val = clsCommon.getCompName(Integer.Parse(clsCommon.DBNull2String(row(ColumnName))))
            Case ADM.iRecvAplyMail    '受信意向 'コードから名前へ
                ' Only "1" counts as receiving; any other stored value shows the not-receiving
                ' placeholder.
                If clsCommon.DBNull2String(row(ColumnName)).Equals("1") Then
                    val = "%ADM_str_Receive%"
                Else
                    val = "%ADM_str_NoReceive%"
                End If
            Case ADM.lApproval  'コードから名前へ
                ' The approval level shows only under multi-approval and is blanked for competence
                ' 0 rows; with multi-approval off, val stays "".
                If dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                    lApproval = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
                    If Integer.Parse(clsCommon.DBNull2String(row(ADM.iCompetence))) = 0 Then
                        lApproval = ""
                    End If

                    val = lApproval
                End If
                'ログイン制限機能　のON/OFF設定 20220124
            Case ADM.notLogin
                ' Only "0" means the restriction is off; any other value shows as on.
                If clsCommon.DBNull2String(row(ColumnName)).Equals("0") Then
                    val = "%ADM_str_NotLoginOFF%"
                Else
                    val = "%ADM_str_NotLoginON%"
                End If
                '会社マスタ管理がONなら会社ID列
            Case ADM.sOrgaID
                ' With MakeSideADMMente not ON, the company ID cell stays empty.
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") Then
                    bRedefhinCode = True
                End If
                '承認フロー
            Case ADM.iApplyFlow
                ' Only competence 0 rows get a flow label: iApplyFlow "0" reads as multi-approval
                ' (多重承認), anything else as direct order (直接発注). Rows with other competences stay
                ' empty.
                If row(ADM.iCompetence) = "0" Then
                    If row(ADM.iApplyFlow) = "0" Then
                        val = "多重承認"
                    Else
                        val = "直接発注"
                    End If

                End If

            ' Any column with no Case, such as sSyainNo, sBusho or sEMail, is shown HTML-encoded
            ' as stored.
            Case Else
                bRedefhinCode = True
        End Select

        If bRedefhinCode Then
            val = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If

        ' Trim applies to every result, including the placeholder strings chosen above.
        val = val.Trim()
        valueConvertTableData = val
    End Function

    ''' <summary>
    ''' HTML化のためセーブしたValueを自動で戻す
    ''' ReplaceValueに自分に必要なものを追加する 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub setBackValue()
        '基本設定 クエリから来る物の再設定
        '画面から来る物をReplaceValue形式にして戻してやる

        '一覧検索　基本　接頭接尾辞は「_Value」で統一 
        sSyain_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sSyainNo))
        ' Each search field is read through Me.Item and HTML-encoded before it is stored, then
        ' written into the template below.
        sNameSei_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sNameSei))
        sNameMei_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sNameMei))
        iCompetence_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.iCompetence))
        sEMail_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sEMail))
        sBusho_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sBusho))
        sKanriID_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sKanriID))
        sHiKanriID_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sHiKanriID))
        iRecvAplyMail_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.iRecvAplyMail))
        ' The company search field is read under the literal key "SearchOrgaID", not an ADM column
        ' constant.
        sSearchOrgaID_Value = System.Web.HttpUtility.HtmlEncode(Me.Item("SearchOrgaID"))
        sQRCode_Value = System.Web.HttpUtility.HtmlEncode(Me.Item(ADM.sQRCode))

        ' Placeholders are the field names inside % signs; the company one, %SearchOrgaID_Value%,
        ' drops the leading s of its field name.
        setReplace_Value("%sSyain_Value%", sSyain_Value)
        setReplace_Value("%sNameSei_Value%", sNameSei_Value)
        setReplace_Value("%sNameMei_Value%", sNameMei_Value)
        setReplace_Value("%iCompetence_Value%", iCompetence_Value)
        setReplace_Value("%sEMail_Value%", sEMail_Value)
        setReplace_Value("%sBusho_Value%", sBusho_Value)
        setReplace_Value("%sKanriID_Value%", sKanriID_Value)
        setReplace_Value("%sHiKanriID_Value%", sHiKanriID_Value)
        setReplace_Value("%iRecvAplyMail_Value%", iRecvAplyMail_Value)
        setReplace_Value("%SearchOrgaID_Value%", sSearchOrgaID_Value)
        setReplace_Value("%sQRCode_Value%", sQRCode_Value)
    End Sub
End Class
