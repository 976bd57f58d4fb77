Imports System.Text
Imports System.Web

Public Class OGM_Edit
    Inherits Edit_PageBase

    ''' <summary>
    ''' 編集項目格納
    ''' </summary>
    Private dc_EditOGM As Dictionary(Of String, String)

    ''' <summary>社員番号長さ(ADM権限設定部の社員番号)</summary>
    Protected SYAINNO_LENGTH As String = String.Empty
    ''' <summary>姓の長さ(ADM権限設定部の名前姓)</summary>
    Protected NAMESEI_MAXLEN As String = String.Empty
    ''' <summary>名の長さ(ADM権限設定部の名前名)</summary>
    Protected NAMEMEI_MAXLEN As String = String.Empty
    ''' <summary>Eメールの長さ(ADM権限設定部のEメール)</summary>
    Protected EMAIL_LENGTH As String = String.Empty

    ''' <summary>
    ''' データテーブル初期化
    ''' </summary>
    Protected Sub init_DataTable()
        ' Fills dc_EditOGM, the column-name dictionary that every set_ method below reads.
        ' mainProc calls this before any of them, so it must stay first. With sessionFlg the
        ' values come back through setBrowserData2dcDB, so a redisplayed form keeps what was
        ' entered. Otherwise exactly one OGM row is selected by sOrgaID. Most later code indexes
        ' the dictionary directly, so every column it names must be present. Only
        ' set_PrintSideMail, set_oshirase, set_PBPlusConnect and set_ApprovalOnlyOwnShinsei guard
        ' their keys with ContainsKey.
        Dim tbl As New clsDataTable(OGM.tableName, Me.DBConnection)
        dc_EditOGM = New Dictionary(Of String, String)

        If sessionFlg = True Then
            '''' セッション利用時 ''''
            Me.setBrowserData2dcDB(tbl, dc_EditOGM)
        Else
            '''' セッションを使用しない時 ''''
            Dim dc As New Dictionary(Of String, String)

            ' In new mode the lookup key is "0". Throughout this page sOrgaID "0" marks a record
            ' that has not been saved yet. For example, set_editData then blanks the ID, name and
            ' email fields, and set_FocusOnload puts the cursor in the ID box.
            If Me.isMode_I Then
                '' 新規Mode
                dc.Add(OGM.sOrgaID, "0")
            Else
                '' 編集Mode
                dc.Add(OGM.sOrgaID, Me(OGM.sOrgaID))
            End If
            ' createWhere turns the one-entry dictionary into the WHERE text for DBSelect. The
            ' same dictionary-to-where pattern is used for the ADM, KGM and IP tables further
            ' down.
            Dim sWhere As String = tbl.createWhere(dc)
            tbl.DBSelect(sWhere)

            ' getRow2dc(Nothing) converts the selected row into name/value pairs. Later methods
            ' compare these values as strings (for example .Equals("1")), so every flag arrives as
            ' text rather than as a number.
            dc_EditOGM = tbl.getRow2dc(Nothing)
        End If
    End Sub

    'Page mainProc
    Public Overrides Sub mainProc()

        ' The organisation of the logged-in account, not the one being edited, is what
        ' CheckProductionSide receives together with Response.
        Dim sOrgaID As String = _dc_loginADM("sOrgaID")

        CheckProductionSide(sOrgaID, Response)  '制作サイドの場合は社管の上位画面を表示させない

        ' Names the template whose %NAME% placeholders the setReplace_Value calls in this class
        ' supply. Every placeholder a helper emits must be matched by a value somewhere in the
        ' page.
        Me.HTMLFileName = "OGM_Edit.html"

        ''データテーブルの初期化
        init_DataTable()

        ' The calls below depend on each other through placeholders. set_admProc emits
        ' %SYAINNO_LENGTH%, %NAMESEI_MAXLEN% and %NAMEMEI_MAXLEN%, which set_SyainLength later
        ' supplies. set_orgaIDProc emits %COMPANYIDVALUE% for set_editData.
        ' set_InputRestrictNoEdit emits %checkinputnoedit%, which set_approvalProc supplies. Keep
        ' each producer and its supplier together when reordering or removing calls.
        set_FocusOnload()

        ' シンプルユーザーズは注文メール送信は任意
        set_OrderMailCheck()
        '刷面印字対応
        set_PrintSideMail()
        'オリジナルでのMasterデータ追加
        set_addProc()
        '会社IDの処理
        set_orgaIDProc()
        'パスワードの必須チェック等
        set_passwordProc()
        'ADM権限設定
        set_admProc()
        'NoEdit制限
        set_InputRestrictNoEdit()
        '申込制限機能（承認者が複数ある場合に使用）
        set_approvalProc()
        '直発注
        set_DirectOrderProc()
        'Eメールのバウンスメール受信用Eメールアドレスからの仕様
        set_emailFromProc()
        'フォントタイプ処理
        set_fontTypeProc()
        'プレビュー保存
        set_firstPreviewProc()
        'jidori
        set_jidoriProc()
        '製品マスタ
        set_productProc()
        '機能の自動挿入
        set_autoinsertProc()
        '締め時間処理
        set_shimeDateProc()
        '制作サイドでのメニュー表示切り替え機能
        set_menuUserString()
        '品書文字修正・差し込み修正機能
        ''--------------------------
        set_itemChangeProc()
        'かわり校正機能
        ''--------------------------
        set_kigawaritProc()
        '請求書作成機能
        ''--------------------------
        set_seikyuProc()
        '配送指定
        ''--------------------------
        set_haisoProc()
        'KGMのコントロール
        ''--------------------------
        set_kgmProc()
        '配送種類
        ''--------------------------
        set_haisoTypeProc()
        '現行データ取込
        ''--------------------------
        set_genkoProc()
        '社員マスタ取込
        ''--------------------------
        set_syainMasterProc()
        '編集後メール送信
        ''--------------------------
        set_editEmailProc()
        'ルビ処理
        set_rubiProc()
        '社員番号規定文字数
        set_SyainLength()
        '編集モード表示
        set_EditMode()
        'パスワードの強固度設定
        ''--------------------------
        set_passwordSecure()
        '定型文処理
        set_PatternProc()
        '見積り処理
        set_QuotationProc()
        '事業所機能
        ''--------------------------
        set_KyotenMasterProc()
        '検収処理
        ''--------------------------
        set_acceptanceTypeProc()
        '利用制限
        ''--------------------------
        set_Restriction()
        '編集データ表示処理
        set_editData()
        '管理ID処理
        set_ApplyKanriID()
        '事業所コード処理
        set_OfficeCodeAddProc()
        'デフォルト注文数処理
        set_DefaultOrderNum()
        '費用負担有無処理
        set_HiyoFutan()
        '請求書区分処理(請求書を作成する工程を最終工程に設定工程と作成工程の一部に設定工程の設定)
        set_MYSType()
        '定型文分類
        set_PatternBunrui()
        '定額費用コード項目
        set_MelrevanHiyoCode()
        'パスワードを変えられる権限IDの設定
        set_ChangePass()
        '請求書発行説明
        set_SeikyuExp()

        'IPアドレス制限機能
        If clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions) <> "" Then
            'IPアドレス制限機能　IPアドレスを設定する画面 表示
            set_IPSecure()
        Else
            ' With no IP restriction count configured, both placeholders are emptied so neither
            ' the address table nor its validation script appears. When a count is set,
            ' set_IPSecure fills %IP_str_Restrictions% and, through set_IpCheck, %IP_CHECK%.
            setReplace_Value("%IP_str_Restrictions%", "")
            setReplace_Value("%IP_CHECK%", "")
        End If

        ' The notice editor is built whether or not it is enabled. When its setting is off, its
        ' three placeholders are simply emptied.
        set_oshirase()

        'ONLINE名刺交換システム情報記載欄 表示
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnect)=" & clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnect), Nothing)
        ' Both connection settings are logged so the chosen branch can be traced from the debug
        ' log.
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect)=" & clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect), Nothing)
        ' Uses Or rather than OrElse, so both settings are read. The section is shown when either
        ' one is "ON", and only then is set_PBPlusConnect called to fill its radio placeholders.
        If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnect).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
            setReplace_Value("%OnlineMeishi_S%", "")
            setReplace_Value("%OnlineMeishi_E%", "")
            'ONLINE名刺交換システムとの連携処理
            set_PBPlusConnect()
            'Ver.2接続設定の場合、OGM_EditnewMSDを呼出(自動遷移ではなくリンクを使用-Xmlに依存する)
            If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
                ' A literal text replacement on the rendered template. It matches only if the
                ' template contains exactly this id/value pair. With the second connection setting
                ' ON, the first radio then posts 2 instead of 1, which tells the submit side which
                ' connection version was chosen.
                setReplace_Value(" id=""iPBPlusConnect1"" value=""1""", " id=""iPBPlusConnect1"" value=""2""")
            End If
        Else
            ' When both settings are off, the markers wrap the whole section in an HTML comment.
            ' Its unfilled checked placeholders then stay hidden inside that comment.
            setReplace_Value("%OnlineMeishi_S%", "<!--")
            setReplace_Value("%OnlineMeishi_E%", "-->")
        End If

        ' Markers default to an HTML comment, so the section is hidden unless the setting is "ON".
        ' set_ApprovalOnlyOwnShinsei still fills the checkbox placeholders in both cases.
        Dim sApprovalOnlyOwnShinsei_S As String = "<!--"
        Dim sApprovalOnlyOwnShinsei_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") Then
            sApprovalOnlyOwnShinsei_S = ""
            sApprovalOnlyOwnShinsei_E = ""
        End If
        setReplace_Value("%ApprovalOnlyOwnShinsei_S%", sApprovalOnlyOwnShinsei_S)
        setReplace_Value("%ApprovalOnlyOwnShinsei_E%", sApprovalOnlyOwnShinsei_E)
        'The OGM can open Approval Only Your Application menu
        set_ApprovalOnlyOwnShinsei()

        '両面のみ　の表示
        set_RyomenOnly()

        '申請一覧画面の複製ボタン　の表示
        set_EditFormCopyNew()

        '入力画面外勤用連携処理
        set_Gaikin()

        set_EditChangeSyain()

        '受付メールのみ送信可能とする工程を選択する対応
        Dim sSendMailToShinseiUketsuke_S As String = ""
        ' The reverse of the usual pattern: by default the radio block is visible and nothing
        ' extra is emitted.
        Dim sSendMailToShinseiUketsuke_E As String = ""
        Dim sSendMailToShinseiUketsuke_Hidden As String = ""
        ' When the setting is "ON", the radios are commented out. A hidden
        ' iSendMailToShinseiUketsuke fixed at 1 is emitted instead, so the form still posts a
        ' value for that field.
        If clsSettingXML._dcXMLValue(ConfigKeys.NotSendShinseiUketsukeMail).Equals("ON") Then
            sSendMailToShinseiUketsuke_S = "<!--"
            sSendMailToShinseiUketsuke_E = "-->"
            sSendMailToShinseiUketsuke_Hidden = "<input type=""hidden"" name=""iSendMailToShinseiUketsuke"" value=""1"">"
        End If
        setReplace_Value("%ShinseiUketsukeMail_S%", sSendMailToShinseiUketsuke_S)
        setReplace_Value("%ShinseiUketsukeMail_E%", sSendMailToShinseiUketsuke_E)
        setReplace_Value("%ShinseiUketsukeMail_Hidden%", sSendMailToShinseiUketsuke_Hidden)
        ' 一覧画面上の検索条件を保持して画面遷移する対応　一覧で指定した検索値を制作発注先一覧に渡す
        setReplace_Value("%SearchOrgaID%", HttpUtility.HtmlEncode(Me("SearchOrgaID")))
        ' The list screen's search values are taken from the request and HtmlEncoded before being
        ' written back into the page. The page can then pass the same filter on when it navigates
        ' away.
        setReplace_Value("%SearchName%", HttpUtility.HtmlEncode(Me("SearchName")))

        '会社マスタ通常申請（特例対応有）機能追加
        set_BizRelate()
        '通常申請（特例対応有）機能追加
        set_BELNEZA_TokureiShinsei()
        '部署マスタの登録変更機能
        set_BushoMaster()
    End Sub

    ''' <summary>
    ''' 請求書依頼メール刷面印字
    ''' </summary>
    Protected Sub set_PrintSideMail()
        ' Stays empty, and so removes the whole row, when the loaded record has no lPrintSideMail
        ' column.
        Dim html As String = ""
        If Me.dc_EditOGM.ContainsKey(OGM.lPrintSideMail) Then
            Dim sPrintSideMail As String = Me.dc_EditOGM.Item(OGM.lPrintSideMail)
            ' Index 1 holds the attribute for the "1" (yes) radio and index 0 for the "0" (no)
            ' radio. A stored "1" checks yes; any other value, including "0" or an empty string,
            ' checks no.
            Dim PrintSideMail(1) As String
            PrintSideMail = {"", ""}
            If sPrintSideMail = "1" Then
                PrintSideMail(0) = ""
                PrintSideMail(1) = "checked"
            Else
                PrintSideMail(0) = "checked"
                PrintSideMail(1) = ""
            End If

            ' Both radios share the name lPrintSideMail, so exactly one value, "1" or "0", is
            ' posted.
            html += gTab(5) + "<div class=""form-group"">" + vbCrLf
            html += gTab(6) + "<label class=""col-md-3 control-label"">%OGM_Edit_SubTitle32%</label>" + vbCrLf
            html += gTab(6) + "<div class=""col-md-9"">" + vbCrLf
            html += gTab(7) + "<div class=""formbox-radio-inline"">" + vbCrLf
            html += gTab(8) + "<label class=""label-radio"" for=""rdoPrintSideMail1""><input type=""radio"" name=""lPrintSideMail"" id=""rdoPrintSideMail1"" value=""1"" " + PrintSideMail(1) + ">%OGM_Edit_True01%</label>" + vbCrLf
            html += gTab(8) + "<label class=""label-radio"" for=""rdoPrintSideMail0""><input type=""radio"" name=""lPrintSideMail"" id=""rdoPrintSideMail0"" value=""0"" " + PrintSideMail(0) + ">%OGM_Edit_False01%</label>" + vbCrLf
            html += gTab(7) + "</div>" + vbCrLf
            html += gTab(6) + "</div>" + vbCrLf
            html += gTab(5) + "</div>" + vbCrLf
        End If
        setReplace_Value("%PRINTSIDEMAIL%", html)
    End Sub

    ''' <summary>
    ''' CursorのFocus処理
    ''' </summary>
    Protected Sub set_FocusOnload()
        ' And evaluates both sides. A new record whose ID is still "0" focuses the sOrgaID box. A
        ' new-mode redisplay that already carries an ID, and every edit, focuses the name box
        ' instead.
        If Me.isMode_I And Me.dc_EditOGM(OGM.sOrgaID).Equals("0") Then
            '' 新規Mode
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", OGM.sOrgaID)
        Else
            '' 編集Mode
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", OGM.sName)
        End If
    End Sub
    ''' <summary>
    ''' 編集データの設定
    ''' </summary>
    Protected Sub set_editData()
        ' 外部入稿システムでの入力漏れに伴い受付メールが送れない不具合改善
        '会社ID、会社名
        setReplace_Value("%COMPANYIDVALUE%", IIf(dc_EditOGM(OGM.sOrgaID).Equals("0"), "", HttpUtility.HtmlEncode(dc_EditOGM(OGM.sOrgaID))))
        ' Every value is blanked while sOrgaID is "0", so a new record shows empty fields. The ID
        ' and name are HtmlEncoded; the three order-mail addresses are inserted as stored.
        setReplace_Value("%COMPANYNAMEVALUE%", IIf(dc_EditOGM(OGM.sOrgaID).Equals("0"), "", HttpUtility.HtmlEncode(dc_EditOGM(OGM.sName))))
        setReplace_Value("%EMAIL%", IIf(dc_EditOGM(OGM.sOrgaID).Equals("0"), "", dc_EditOGM(OGM.sEMailForOrder)))
        setReplace_Value("%EMAIL2%", IIf(dc_EditOGM(OGM.sOrgaID).Equals("0"), "", dc_EditOGM(OGM.sEMailForOrder2)))
        setReplace_Value("%EMAIL3%", IIf(dc_EditOGM(OGM.sOrgaID).Equals("0"), "", dc_EditOGM(OGM.sEMailForOrder3)))
    End Sub

    '会社IDの処理
    Protected Sub set_orgaIDProc()
        ' Produces the company-ID cell, and the read-only class for its container, for the two
        ' modes.
        Dim sVal As String = ""
        Dim sReadONLY As String = ""
        If Me.isMode_I Then
            '' 新規Mode
            sVal = IIf(dc_EditOGM(OGM.sOrgaID).Equals("0"), "", dc_EditOGM(OGM.sOrgaID))
            ' New mode: an editable text box limited to 16 characters, prefilled with the ID
            ' unless it is the "0" marker.
            sVal = "<input type=""text"" class=""form-control ime_off""  MAXLENGTH=""16"" SIZE=""17"" NAME=""sOrgaID"" VALUE=""" + HttpUtility.HtmlEncode(sVal) + """>" + vbCrLf
        Else
            '' 編集Mode
            sVal += HttpUtility.HtmlEncode(dc_EditOGM(OGM.sOrgaID))
            ' The hidden sOrgaID still posts the key. Its value is the %COMPANYIDVALUE%
            ' placeholder that set_editData fills, so the two methods must produce matching
            ' values.
            sVal += "<INPUT TYPE=""hidden"" NAME=""sOrgaID"" VALUE=""%COMPANYIDVALUE%"">" + vbCrLf
            sReadONLY = " read-only"
        End If
        '会社ID、会社名
        setReplace_Value("%READONLY_CLASS%", sReadONLY)
        setReplace_Value("%COMPANYID%", sVal)
    End Sub

    'パスワードの必須チェック等
    Protected Sub set_passwordProc()
        ' Builds the JavaScript body that the template inserts at %PASSWORDCHECK_SCRIPT%. Each
        ' fragment reads and updates a rtn flag defined by the surrounding template script.
        Dim passwordCheck As String = ""
        ' The password is required only when creating a company. In edit mode an empty password
        ' skips every check below, which leaves the stored password as it is.
        If Me.isMode_I Then
            '' 新規Mode
            passwordCheck += gTab(1) + "if ( rtn ){ //パスワード必須チェック" + vbCrLf
            passwordCheck += gTab(2) + "rtn = InputCheck( document.frm.sPassword, ""%OGM_Edit_str_CompanyPassword%"");" + vbCrLf
            passwordCheck += gTab(1) + "}" + vbCrLf
        End If

        ' When the strength setting is non-empty it must be numeric, because CInt throws on other
        ' text. For example, "8" produces InputPassSecureChk(document.frm.sPassword, ..., 8,
        ' false), which runs only when the field is not empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMPasswordSecure) <> "" Then
            Dim passLength As Integer = CInt(clsSettingXML._dcXMLValue(ConfigKeys.OGMPasswordSecure))
            passwordCheck += gTab(1) + "//パスワード強度チェック" + vbCrLf
            passwordCheck += gTab(1) + "if ( (document.frm.sPassword.value=="""")==false ){" + vbCrLf
            passwordCheck += gTab(2) + "rtn = InputPassSecureChk( document.frm.sPassword, ""%OGM_Edit_str_Password%""," + CStr(passLength) + ",false);" + vbCrLf
            passwordCheck += gTab(1) + "}" + vbCrLf
        End If

        ' For any non-empty password: alphanumeric up to 50 characters, then no semicolon. Each
        ' test is skipped once rtn is false, so the first failure wins.
        passwordCheck += gTab(1) + "if ( (document.frm.sPassword.value=="""")==false ){" + vbCrLf
        passwordCheck += gTab(2) + "if ( rtn ){ //パスワードアルファニューメリックチェック" + vbCrLf
        passwordCheck += gTab(3) + "rtn = InputStrAlNumChk( document.frm.sPassword, ""%OGM_Edit_str_CompanyPassword%"", 50);" + vbCrLf
        passwordCheck += gTab(2) + "}" + vbCrLf
        passwordCheck += gTab(2) + "if ( rtn ){ //パスワードセミコロン含有チェック" + vbCrLf
        passwordCheck += gTab(3) + "rtn = InputStrNotSemiCoronChk( document.frm.sPassword, ""%OGM_Edit_str_CompanyPassword%"");" + vbCrLf
        passwordCheck += gTab(2) + "}" + vbCrLf
        passwordCheck += gTab(1) + "}" + vbCrLf
        setReplace_Value("%PASSWORDCHECK_SCRIPT%", passwordCheck)
    End Sub

    ''' <summary>
    ''' Adds a rich-text notice editor when CompanyMasterOshirase is "ON". It produces three
    ''' outputs: the markup, a submit-time line and an onload initialiser. All three placeholders
    ''' are emptied when the setting is off.
    ''' </summary>
    Protected Sub set_oshirase()
        Dim strhtml As String = ""
        Dim strjs As String = ""
        Dim strload As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.CompanyMasterOshirase).Equals("ON") Then

            Dim strshirase As String = ""
            ' A record without the sOshirase column starts the editor empty instead of throwing.
            If Me.dc_EditOGM.ContainsKey(OGM.sOshirase) Then
                strshirase = Me.dc_EditOGM.Item(OGM.sOshirase)
            End If

            'お知らせ設定
            strhtml += gTab(7) + "<fieldset>" + vbCrLf
            strhtml += gTab(8) + "<legend class=""bold"">%OGM_Edit_SubTitle34%</legend>" + vbCrLf
            ' The stored notice is placed unencoded inside the editor div, so the editor loads it
            ' as markup rather than as literal text.
            strhtml += gTab(8) + "<div id=""editor"">" & strshirase & "</div>" + vbCrLf
            ' The hidden field starts empty. The submit line built below copies the editor's HTML
            ' into it, so the notice is saved only if the template runs %OSHIRASE_EDIT% before
            ' posting.
            strhtml += gTab(8) + "<input type=""hidden"" name=""sOshirase"" value="""">" + vbCrLf
            strhtml += gTab(7) + "</fieldset>" + vbCrLf

            ' Reads the editor content through trumbowyg('html'), the same editor the onload block
            ' creates on #editor.
            strjs += "document.frm.sOshirase.value = $(""#editor"").trumbowyg('html');"

            'OnLoad処理
            strload += gTab(3) + "$('#editor').trumbowyg({" + vbCrLf
            strload += gTab(4) + "    semantic: false ," + vbCrLf
            strload += gTab(4) + "lang:       'ja'," + vbCrLf
            strload += gTab(4) + "btns: [" + vbCrLf
            strload += gTab(5) + "['historyUndo', 'historyRedo']," + vbCrLf
            strload += gTab(5) + "['formatting']," + vbCrLf
            strload += gTab(5) + "['strong', 'em', 'del','foreColor', 'backColor']," + vbCrLf
            strload += gTab(5) + "['fontfamily','fontsize']," + vbCrLf
            strload += gTab(5) + "['link']," + vbCrLf
            strload += gTab(5) + "['image']," + vbCrLf
            strload += gTab(5) + "['justifyLeft', 'justifyCenter', 'justifyRight', 'justifyFull']," + vbCrLf
            strload += gTab(5) + "['unorderedList', 'orderedList']," + vbCrLf
            strload += gTab(5) + "['outdent','indent']," + vbCrLf
            strload += gTab(5) + "['horizontalRule']," + vbCrLf
            strload += gTab(5) + "['table']," + vbCrLf
            strload += gTab(5) + "['removeformat']," + vbCrLf
            strload += gTab(5) + "['viewHTML']," + vbCrLf
            strload += gTab(5) + "['fullscreen']" + vbCrLf
            strload += gTab(4) + "]," + vbCrLf
            strload += gTab(4) + "plugins: {" + vbCrLf
            strload += gTab(5) + "fontfamily: {" + vbCrLf
            strload += gTab(6) + "fontList: [{name: '明朝', family: '\'ＭＳ 明朝\''},{name: 'ゴシック', family: '\'ＭＳ ゴシック\''}]" + vbCrLf
            strload += gTab(5) + "}," + vbCrLf
            strload += gTab(5) + "fontsize: {sizeList: ['8px','10px','12px','14px','18px','24px','32px']}" + vbCrLf
            strload += gTab(4) + "}," + vbCrLf
            strload += gTab(4) + "defaultLinkTarget:  '_blank'" + vbCrLf
            strload += gTab(3) + "});" + vbCrLf
        End If
        setReplace_Value("%OSHIRASE%", strhtml)
        setReplace_Value("%OSHIRASE_EDIT%", strjs)
        setReplace_Value("%OSHIRASE_ONLOAD%", strload)
    End Sub

    ''' <summary>
    ''' ADM権限設定
    ''' </summary>
    Protected Sub set_admProc()
        ' Builds the login-authority part of the form. It either lets the user create a
        ' production-side ADM account for this company, or lists the existing ones read-only. It
        ' also emits the matching client-side checks at %ADMCHECK%.
        Dim sVal As String = ""
        Dim checkString As String = ""

        Dim tbl As New clsDataTable(ADM.tableName, Me.DBConnection)
        Dim dc As New Dictionary(Of String, String)
        ' The query matches ADM rows of this company that hold the seisaku competence. In new mode
        ' the ID here is still the "0" marker.
        dc.Add(ADM.sOrgaID, dc_EditOGM(OGM.sOrgaID))
        dc.Add(ADM.iCompetence, CStr(clsCommon.iCompetence.seisaku))
        Dim sWhere As String = tbl.createWhere(dc)

        sVal += gTab(9) + "<div class=""portlet-title"">" + vbCrLf
        sVal += gTab(10) + "<div class=""caption font-red-sunglo"">" + vbCrLf
        sVal += gTab(11) + "<i class=""icon-settings font-red-sunglo""></i>" + vbCrLf
        sVal += gTab(11) + "<span class=""caption-subject bold uppercase"">%OGM_Edit_str_LoginAuth%</span>" + vbCrLf
        sVal += gTab(10) + "</div>" + vbCrLf
        sVal += gTab(9) + "</div>" + vbCrLf

        ' The create fields appear in new mode, or in edit mode when the company has no seisaku
        ' account yet. For example, editing a company with zero matching rows still offers the
        ' create form. Or evaluates DBSelectCount even in new mode.
        Dim createADM As Boolean = Me.isMode_I Or tbl.DBSelectCount(sWhere) <= 0
        clsLog.Debug("createADM : " & createADM.ToString)

        If createADM Then
            '' ADM権限情報設定
            sVal += gTab(9) + "<div class=""form-group"">" + vbCrLf
            sVal += gTab(10) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_SyainNo%</label>" + vbCrLf
            sVal += gTab(10) + "<div class=""col-md-9"">" + vbCrLf
            ' The create fields are refilled from the current request values, encoded, so a
            ' redisplayed form keeps what was typed.
            sVal += gTab(11) + "<input type=""text"" class=""ime_off form-control"" NAME=""adm_sSyainNo"" MAXLENGTH=""%SYAINNO_LENGTH%"" SIZE=""17"" VALUE=""" + HttpUtility.HtmlEncode(Me("adm_sSyainNo")) + """>" + vbCrLf
            sVal += gTab(10) + "</div>" + vbCrLf
            sVal += gTab(9) + "</div>" + vbCrLf

            sVal += gTab(9) + "<div class=""form-group"">" + vbCrLf
            sVal += gTab(10) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_Password%</label>" + vbCrLf
            sVal += gTab(10) + "<div class=""col-md-9"">" + vbCrLf
            ' The password box uses the same %SYAINNO_LENGTH% limit as the ID. The alphanumeric
            ' check emitted further down uses that same limit.
            sVal += gTab(11) + "<INPUT class=""ime_off form-control"" TYPE=""password"" NAME=""adm_sPassword"" MAXLENGTH=""%SYAINNO_LENGTH%"" SIZE=""17"" VALUE="""">" + vbCrLf
            'クリア機能を抑制しチェックボックス化
            sVal += gTab(11) + "<div class=""remember"">" + vbCrLf
            ' The checkbox only toggles visibility through passView('S'). The password value
            ' itself is never written back into the page.
            sVal += gTab(12) + "<label><input  type=""checkbox"" name=""Spasscheck"" onchange=""javascript:passView('S')"">%Common_PassView%</label>" + vbCrLf
            sVal += gTab(11) + "</div>" + vbCrLf
            sVal += gTab(10) + "</div>" + vbCrLf
            sVal += gTab(9) + "</div>" + vbCrLf

            sVal += gTab(9) + "<div class=""form-group"">" + vbCrLf
            sVal += gTab(10) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_Name%</label>" + vbCrLf
            sVal += gTab(10) + "<div class=""col-md-9"">" + vbCrLf
            sVal += gTab(11) + "<div class=""input-pair-group"">" + vbCrLf
            sVal += gTab(12) + "<div class=""col-md-6"">" + vbCrLf
            ' Family and given name each take the %NAMESEI_MAXLEN% / %NAMEMEI_MAXLEN% value that
            ' set_SyainLength later derives from the same setting.
            sVal += gTab(13) + "<input type=""text"" class=""ime_on form-control"" NAME=""adm_NameSei"" MAXLENGTH=""%NAMESEI_MAXLEN%"" SIZE=""17"" VALUE=""" + HttpUtility.HtmlEncode(Me("adm_NameSei")) + """ id="""" placeholder=""姓"">" + vbCrLf
            sVal += gTab(12) + "</div>" + vbCrLf
            sVal += gTab(12) + "<div class=""col-md-6"">" + vbCrLf
            sVal += gTab(13) + "<input type=""text"" class=""ime_on form-control"" NAME=""adm_NameMei"" MAXLENGTH=""%NAMEMEI_MAXLEN%"" SIZE=""17"" VALUE=""" + HttpUtility.HtmlEncode(Me("adm_NameMei")) + """ id="""" placeholder=""名"">" + vbCrLf
            sVal += gTab(12) + "</div>" + vbCrLf
            sVal += gTab(11) + "</div>" + vbCrLf
            sVal += gTab(10) + "</div>" + vbCrLf
            sVal += gTab(9) + "</div>" + vbCrLf

            sVal += gTab(9) + "<div class=""form-group"">" + vbCrLf
            sVal += gTab(10) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_EMail%</label>" + vbCrLf
            sVal += gTab(10) + "<div class=""col-md-9"">" + vbCrLf
            sVal += gTab(11) + "<INPUT class=""ime_off form-control"" TYPE=""text"" NAME=""adm_sEMail"" MAXLENGTH=""100"" SIZE=""17"" VALUE=""" + HttpUtility.HtmlEncode(Me("adm_sEMail")) + """>" + vbCrLf
            sVal += gTab(10) + "</div>" + vbCrLf
            sVal += gTab(9) + "</div>" + vbCrLf

            '' ADM権限設定 入力Check
            checkString += gTab(1) + "//制作サイド権限ＩＤ必須チェック" + vbCrLf
            checkString += gTab(1) + "if(InputCheck( document.frm.adm_sSyainNo, ""%OGM_Edit_str_SyainNo%"")==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限ＩＤアルファニューメリックチェック" + vbCrLf
            ' IsOrgaIDsSyainNo receives the ID length as its third argument through the
            ' %SYAINNO_LENGTH% placeholder.
            checkString += gTab(1) + "if(IsOrgaIDsSyainNo( document.frm.adm_sSyainNo, ""%OGM_Edit_str_SyainNo%"", %SYAINNO_LENGTH%)==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限ＩＤセミコロン含有チェック" + vbCrLf
            checkString += gTab(1) + "if(InputStrNotSemiCoronChk( document.frm.adm_sSyainNo, ""%OGM_Edit_str_SyainNo%"")==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限ＩＤ半角スペース含有チェック" + vbCrLf
            checkString += gTab(1) + "if(InputStrNotSpaceChk( document.frm.adm_sSyainNo, ""%OGM_Edit_str_SyainNo%"")==false){return;}" + vbCrLf

            checkString += gTab(1) + "//制作サイド権限パスワード必須チェック" + vbCrLf
            checkString += gTab(1) + "if(InputCheck( document.frm.adm_sPassword, ""%OGM_Edit_str_AuthPassword%"")==false){return;}" + vbCrLf

            ' パスワード条件設定不具合の対処
            checkString += "//総合的なパスワードチェック" & vbCrLf
            ' PasswordSecureCheck reads the company password-policy inputs that set_passwordSecure
            ' fills: minimum, maximum and the three character-type checkboxes. The policy being
            ' edited on this same form therefore applies to the new account's password. The ID and
            ' email are passed in as well, and a non-empty message stops the submit.
            checkString += gTab(1) + "var ErrMessage = PasswordSecureCheck(document.frm.adm_sPassword.value ,document.frm.adm_sEMail.value ,document.frm.adm_sSyainNo.value ,document.frm.Password_Length_min.value ,document.frm.Password_Length_max.value ,document.frm.Password_inputType_Num.checked ? 1 : 0 ,document.frm.Password_inputType_EStr.checked ? 1 : 0 ,document.frm.Password_inputType_sym.checked ? 1 : 0 );" + vbCrLf
            checkString += gTab(1) + "if(ErrMessage.length > 0 ){" + vbCrLf
            checkString += gTab(2) + "alert(ErrMessage);" + vbCrLf
            checkString += gTab(2) + "return;" + vbCrLf
            checkString += gTab(1) + "}"

            checkString += gTab(1) + "//制作サイド権限パスワードアルファニューメリックチェック" + vbCrLf
            checkString += gTab(1) + "if(InputStrAlNumChk( document.frm.adm_sPassword, ""%OGM_Edit_str_AuthPassword%"", %SYAINNO_LENGTH%)==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限パスワードセミコロン含有チェック" + vbCrLf
            checkString += gTab(1) + "if(InputStrNotSemiCoronChk( document.frm.adm_sPassword, ""%OGM_Edit_str_AuthPassword%"")==false){return;}" + vbCrLf

            checkString += gTab(1) + "//制作サイド権限姓必須チェック" + vbCrLf
            checkString += gTab(1) + "if(InputCheck( document.frm.adm_NameSei, ""%OGM_Edit_str_AuthNameSei%"")==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限姓桁数チェック" + vbCrLf
            ' The family and given name checks use a fixed limit of 20 in the script, independent
            ' of the maxlength placeholder on the inputs.
            checkString += gTab(1) + "if(InputStrLengthChk( document.frm.adm_NameSei, ""%OGM_Edit_str_AuthNameSei%"", 20)==false){return;}" + vbCrLf

            checkString += gTab(1) + "//制作サイド権限名必須チェック" + vbCrLf
            checkString += gTab(1) + "if(InputCheck( document.frm.adm_NameMei, ""%OGM_Edit_str_AuthNameMei%"")==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限名桁数チェック" + vbCrLf
            checkString += gTab(1) + "if(InputStrLengthChk( document.frm.adm_NameMei, ""%OGM_Edit_str_AuthNameMei%"", 20)==false){return;}" + vbCrLf

            checkString += gTab(1) + "//制作サイド権限EMAIL必須チェック" + vbCrLf
            checkString += gTab(1) + "if(InputCheck( document.frm.adm_sEMail, ""%OGM_Edit_str_AuthEMail%"")==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限EMAILアルファニューメリックチェック" + vbCrLf
            ' The email is limited to 100 characters here, matching the MAXLENGTH of its input
            ' above.
            checkString += gTab(1) + "if(InputStrAlNumChk( document.frm.adm_sEMail, ""%OGM_Edit_str_AuthEMail%"", 100)==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限EMAILセミコロン含有チェック" + vbCrLf
            checkString += gTab(1) + "if(InputStrNotSemiCoronChk( document.frm.adm_sEMail, ""%OGM_Edit_str_AuthEMail%"")==false){return;}" + vbCrLf
            checkString += gTab(1) + "//制作サイド権限EMAIL xxx チェック" + vbCrLf
            checkString += gTab(1) + "if(InputCheckRegEmail(document.frm.adm_sEMail)==false){return;}" + vbCrLf
        Else
            ' Edit mode with existing accounts: one read-only ID and name block is emitted for
            ' each matching row, and no checks are added.
            tbl.DBSelect(sWhere)
            For Each rowADM As DataRow In tbl.TableValue.Rows
                ''制作サイド権限者の情報
                sVal += gTab(9) + "<div class=""form-group"">" + vbCrLf
                sVal += gTab(10) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_SyainNo%</label>" + vbCrLf
                sVal += gTab(10) + "<div class=""col-md-9 read-only"">" + vbCrLf
                sVal += gTab(11) + HttpUtility.HtmlEncode(rowADM("sSyainNo")) + vbCrLf
                sVal += gTab(10) + "</div>" + vbCrLf
                sVal += gTab(9) + "</div>" + vbCrLf
                sVal += gTab(9) + "<div class=""form-group"">" + vbCrLf
                sVal += gTab(10) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_Name%</label>" + vbCrLf
                sVal += gTab(10) + "<div class=""col-md-9 read-only"">" + vbCrLf
                ' Family and given name are concatenated without a separator before encoding.
                sVal += gTab(11) + HttpUtility.HtmlEncode(rowADM("sNameSei") & rowADM("sNameMei")) + vbCrLf
                sVal += gTab(10) + "</div>" + vbCrLf
                sVal += gTab(9) + "</div>" + vbCrLf
            Next
        End If

        ' The hidden flag posts "1" when the create fields were shown and "0" otherwise. It lets
        ' the submit side know whether ADM input fields exist.
        sVal &= gTab(9) + "<INPUT TYPE=""hidden"" NAME=""adm_syainInputFlg"" VALUE=""" & IIf(createADM, "1", "0") & """>" & vbCrLf

        setReplace_Value("%ADMVALUE%", sVal)
        setReplace_Value("%ADMCHECK%", checkString)
    End Sub

    ''' <summary>
    ''' EMailFrom欄
    ''' </summary>
    Protected Sub set_emailFromProc()
        Dim sVal As String = ""
        Dim checkString As String = ""

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.MAIL_FROMFIXED) : " & clsSettingXML._dcXMLValue(ConfigKeys.MAIL_FROMFIXED))
        ' When the sender address is fixed by setting, the choice is replaced by a hidden
        ' iEmailFrom of 1, which is the same value the system-account radio would post.
        If clsSettingXML._dcXMLValue(ConfigKeys.MAIL_FROMFIXED).Equals("ON") Then
            '' システムアカウントに決定
            sVal += gTab(8) + "<INPUT TYPE=""hidden"" NAME=""iEmailFrom"" VALUE=""1"">" + vbCrLf
        Else
            sVal += gTab(8) + "<div class=""form-group"">" + vbCrLf
            sVal += gTab(9) + "<label class=""col-md-3 control-label"" for=""radius"">%OGM_Edit_str_EMailFrom%</label>" + vbCrLf
            sVal += gTab(9) + "<div class=""col-md-9"">" + vbCrLf
            sVal += gTab(10) + "<div class=""formbox-radio-inline"">"
            sVal += gTab(11) + "<label class=""label-radio"" for=""rdoiEmailFrom0""><input type=""radio"" name=""iEmailFrom"" id=""rdoiEmailFrom0"" value=""0"" %checkEmailFrom0%>%OGM_Edit_str_UserAccount%</label>"
            sVal += gTab(11) + "<label class=""label-radio"" for=""rdoiEmailFrom1""><input type=""radio"" name=""iEmailFrom"" id=""rdoiEmailFrom1"" value=""1"" %checkEmailFrom1%>%OGM_Edit_str_SystemAccount%</label>"
            sVal += gTab(10) + "</div>" + vbCrLf
            sVal += gTab(9) + "</div>" + vbCrLf
            sVal += gTab(8) + "</div>" + vbCrLf
        End If

        ' The two slots map to the "0" and "1" radios through the %checkEmailFrom0/1%
        ' placeholders. They are replaced even when the radios are hidden; the placeholders are
        ' then simply absent from the markup.
        Dim strchecklist(1) As String
        strchecklist = {"", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iEmailFrom), strchecklist)

        setReplace_Value("%EMAIL_FROM%", sVal)
        setReplace_Value("%checkEmailFrom0%", strchecklist(0))
        setReplace_Value("%checkEmailFrom1%", strchecklist(1))
    End Sub

    '申込制限機能（承認者が複数ある場合に使用）
    Protected Sub set_approvalProc()
        '申込時との承認者制限（承認者が複数ある場合に使用）
        Dim Strchecklist(1) As String
        Strchecklist = {"", ""}
        ' lMultiApproval drives the pair of multi-approval radios through %checkmulti0/1%.
        clsWebCommon.set_checked(dc_EditOGM(OGM.lMultiApproval), Strchecklist)
        setReplace_Value("%checkmulti0%", Strchecklist(0))
        setReplace_Value("%checkmulti1%", Strchecklist(1))

        Dim sApprovalInit As String = ""
        ' A new record starts with both the approver panel and the deadline panel closed.
        If Me.isMode_I And Me.dc_EditOGM(OGM.sOrgaID).Equals("0") Then
            sApprovalInit = "txtCloseAp(0)" + vbCrLf
            sApprovalInit += "txtCloseShime(0)" + vbCrLf
        Else
            ' Otherwise the stored flags go straight into the onload calls, read by the literal
            ' keys "lMultiApproval" and "iShimeDateFlg". For example, stored "1" and "0" give
            ' txtCloseAp(1) and txtCloseShime(0).
            sApprovalInit = "txtCloseAp(" + dc_EditOGM("lMultiApproval") + ")" + vbCrLf
            sApprovalInit += "txtCloseShime(" + dc_EditOGM("iShimeDateFlg") + ")" + vbCrLf
        End If

        '' プルダウンの一括作成
        Dim html As String = ""
        ' The approval-level list offers 2 to 10, with no option for 1.
        Dim defSelectNo As Integer = 10
        Dim selectedVal As Integer = 0
        ' Only a saved record contributes a selected level, and only if the stored value is
        ' numeric. Otherwise selectedVal stays 0, matches no option, and the browser shows the
        ' first option, 2.
        If Not Me.isMode_I Or Not Me.dc_EditOGM(OGM.sOrgaID).Equals("0") Then
            If IsNumeric(dc_EditOGM(OGM.lMultiApprovalLvl)) Then
                selectedVal = CInt(dc_EditOGM(OGM.lMultiApprovalLvl))
            End If
        End If

        For i As Integer = 2 To defSelectNo
            ' Example: a stored lMultiApprovalLvl of "3" marks the option with value 3 as
            ' selected.
            html &= gTab(11) + "<option value=""" + CStr(i) + """" & IIf(i = selectedVal, " selected", "") & ">" & i & "</option>" & vbCrLf
        Next

        '承認者選択のコメント選択制約を無効にする対応 新規申請時の承認者選択のコメント必須制約コメントアウト設定　対応
        '申込時に承認者を選択するかどうか
        Dim iSelectShonin() As String = {"", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iSelectShonin), iSelectShonin)
        Dim sDoNotSelectShonin_S As String = ""
        Dim sDoNotSelectShonin_E As String = ""
        '新規申請時に承認者を選択しない設定
        If clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_CommentOutDoNotSelectShonin).Equals("ON") Then
            sDoNotSelectShonin_S = "<!--"
            sDoNotSelectShonin_E = "-->"
            '「選択しない」をCheck
            iSelectShonin(0) = ""
            iSelectShonin(1) = "checked"
        End If
        setReplace_Value("%DoNotSelectShonin_S%", sDoNotSelectShonin_S)
        setReplace_Value("%DoNotSelectShonin_E%", sDoNotSelectShonin_E)

        'NoEdit制限(入力抑制機能は Class:clsInput.OGM_input.setInputRestrictNoEditScript ) 申請入力画面上の「依頼者情報」が変更できないように対応
        Dim checkinputippan(1) As String
        Dim checkinputshonin(1) As String
        checkinputippan = {"", ""}
        checkinputshonin = {"", ""}

        ' These slot arrays feed the placeholders only when the NoEdit setting is off; the ON
        ' branch below works from the raw values instead.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iInputRestrictIppan), checkinputippan)
        clsWebCommon.set_checked(dc_EditOGM(OGM.iInputRestrictShonin), checkinputshonin)

        setReplace_Value("%APPROVAL_INIT%", sApprovalInit)
        setReplace_Value("%APPROVAL_LIST%", html)
        setReplace_Value("%checkselectshonin0%", iSelectShonin(0))
        setReplace_Value("%checkselectshonin1%", iSelectShonin(1))

        ' With the NoEdit setting on, the stored values use three states: "1" and "2" both tick
        ' their own box, and a "2" in either field also ticks the NoEdit box that
        ' set_InputRestrictNoEdit emits. For example, Ippan "2" and Shonin "0" give ippan checked,
        ' shonin unchecked and noedit checked.
        If clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON") Then
            Dim proc As String = ""
            If dc_EditOGM(OGM.iInputRestrictIppan).Equals("1") Or dc_EditOGM(OGM.iInputRestrictIppan).Equals("2") Then
                proc = "checked"
            End If
            setReplace_Value("%checkinputippan%", proc)
            proc = ""
            If dc_EditOGM(OGM.iInputRestrictShonin).Equals("1") Or dc_EditOGM(OGM.iInputRestrictShonin).Equals("2") Then
                proc = "checked"
            End If
            setReplace_Value("%checkinputshonin%", proc)
            proc = ""
            If dc_EditOGM(OGM.iInputRestrictIppan).Equals("2") Or dc_EditOGM(OGM.iInputRestrictShonin).Equals("2") Then
                proc = "checked"
            End If
            setReplace_Value("%checkinputnoedit%", proc)
        Else
            ' With the setting off, only slot 1 of each array is used, so a box is ticked when its
            ' stored value maps to slot 1. %checkinputnoedit% is not supplied here, which matches
            ' set_InputRestrictNoEdit emitting nothing in that case.
            setReplace_Value("%checkinputippan%", checkinputippan(1))
            setReplace_Value("%checkinputshonin%", checkinputshonin(1))
        End If

    End Sub

    '直発注
    Protected Sub set_DirectOrderProc()
        Dim checkdirectorder(2) As String
        ' Three slots for direct-order values 0, 1 and 2, one for each %directorderN% placeholder.
        checkdirectorder = {"", "", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iDirectOrder), checkdirectorder)
        setReplace_Value("%directorder0%", checkdirectorder(0))
        setReplace_Value("%directorder1%", checkdirectorder(1))
        setReplace_Value("%directorder2%", checkdirectorder(2))

        Dim orderOnChange As String = ""
        ' Only an existing company warns when the order setting changes; a new one has no orders
        ' to affect.
        If Not Me.isMode_I Then
            '' 編集Mode
            orderOnChange = "//編集画面モードなので注文に変更があればアラートを表示する。" + vbCrLf
            orderOnChange += "alert(""%OGM_OrderOnChangeAlert%"");"
        End If

        Dim onClickDirectOrder0 As String = "clickDirectOrder(0);"
        Dim onClickDirectOrder1 As String = "clickDirectOrder(1);"
        Dim InitDirectOrder As String = ""
        ' With IppanSyainSelectApplyFlow "ON", the alert and both click handlers are blanked.
        ' %InitDirectOrder% becomes "//", which turns the template's initialising script line into
        ' a JavaScript comment.
        If clsSettingXML._dcXMLValue(ConfigKeys.IppanSyainSelectApplyFlow).Equals("ON") Then
            orderOnChange = ""
            onClickDirectOrder0 = ""
            onClickDirectOrder1 = ""
            InitDirectOrder = "//"
        End If
        setReplace_Value("%orderOnChange%", orderOnChange)
        setReplace_Value("%onClickDirectOrder0%", onClickDirectOrder0)
        setReplace_Value("%onClickDirectOrder1%", onClickDirectOrder1)
        setReplace_Value("%InitDirectOrder%", InitDirectOrder)
    End Sub

    'フォントタイプ処理
    Protected Sub set_fontTypeProc()
        ' A new record defaults the external-character font type to "1"; otherwise the stored
        ' value is used.
        If Me.isMode_I And Me.dc_EditOGM(OGM.sOrgaID).Equals("0") Then
            '' 新規Mode
            setReplace_Value("%iGaijiFontType%", "1")
        Else
            setReplace_Value("%iGaijiFontType%", dc_EditOGM(OGM.iGaijiFontType))
        End If
    End Sub

    'プレビュー保存
    Protected Sub set_firstPreviewProc()
        Dim firstPreview As String = ""
        Dim clearFirstPreviewScript As String = ""
        'プレビュー保存
        Dim sFirstPreviewFlg As String = clsSettingXML._dcXMLValue(ConfigKeys.FirstPreview)
        ' An empty FirstPreview setting lets the user choose per company. Any other value forces
        ' that value for every company through a hidden field.
        clsLog.Debug("sFirstPreviewFlg : " & sFirstPreviewFlg)
        If sFirstPreviewFlg.Equals("") Then
            '' 初期プレビューモードフラグを設定しないMode
            firstPreview += gTab(8) + "<div class=""form-group"">" + vbCrLf
            firstPreview += gTab(9) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_FirstPreview%</label>" + vbCrLf
            firstPreview += gTab(9) + "<div class=""col-md-9"">" + vbCrLf
            firstPreview += gTab(10) + "<div class=""formbox-radio-inline"">" + vbCrLf
            firstPreview += gTab(11) + "<label class=""label-radio"" for=""iDispPreviewOnFirstTime1""><input class=""iDispPreviewOnFirstTime"" type=""radio"" name=""iDispPreviewOnFirstTime"" id=""iDispPreviewOnFirstTime1"" value=""1"" %DISPPREVIEWONFIRSTTIMEVALUE_1%>%OGM_Edit_str_Do%</label>" + vbCrLf
            firstPreview += gTab(11) + "<label class=""label-radio"" for=""iDispPreviewOnFirstTime2""><input class=""iDispPreviewOnFirstTime"" type=""radio"" name=""iDispPreviewOnFirstTime"" id=""iDispPreviewOnFirstTime2"" value=""0"" %DISPPREVIEWONFIRSTTIMEVALUE_0%>%OGM_Edit_str_DoNot%</label>" + vbCrLf
            firstPreview += gTab(10) + "</div>" + vbCrLf
            firstPreview += gTab(9) + "</div>" + vbCrLf
            firstPreview += gTab(8) + "</div>" + vbCrLf
            ' The clear script resets the choice to the first radio, which is "do" with value 1,
            ' and rewrites both radio values.
            clearFirstPreviewScript += gTab(1) + "document.frm.iDispPreviewOnFirstTime[0].checked=true;" + vbCrLf
            clearFirstPreviewScript += gTab(1) + "document.frm.iDispPreviewOnFirstTime[0].value=1;" + vbCrLf
            clearFirstPreviewScript += gTab(1) + "document.frm.iDispPreviewOnFirstTime[1].value=0;" + vbCrLf

            setReplace_Value("%FIRSTPREVIEW%", firstPreview)
            Dim FirstPreviewModeFlg(1) As String
            FirstPreviewModeFlg = {"", ""}
            Dim sDispPreviewOnFirstTime As Integer = 0
            ' TryParse leaves 0 when the stored text is not a number, so an unreadable value shows
            ' the "do not" radio checked.
            Integer.TryParse(dc_EditOGM(OGM.iDispPreviewOnFirstTime), sDispPreviewOnFirstTime)
            clsWebCommon.set_checked(sDispPreviewOnFirstTime, FirstPreviewModeFlg)
            ' Slot 1 goes to the value-1 radio and slot 0 to the value-0 radio, matching the
            ' markup above.
            setReplace_Value("%DISPPREVIEWONFIRSTTIMEVALUE_1%", FirstPreviewModeFlg(1))
            setReplace_Value("%DISPPREVIEWONFIRSTTIMEVALUE_0%", FirstPreviewModeFlg(0))
        Else
            '初期プレビューモードフラグをシステムXML設定値で自動設定するMode
            firstPreview = gTab(8) & "<INPUT TYPE=""hidden"" NAME=""iDispPreviewOnFirstTime"" VALUE=""" & sFirstPreviewFlg & """>"
        End If
        ' Replacing %FIRSTPREVIEW% again with the same text keeps the placeholder filled on both
        ' paths.
        setReplace_Value("%FIRSTPREVIEW%", firstPreview)
        setReplace_Value("%CLEAR_FIRSTPREVIEW_SCRIPT%", clearFirstPreviewScript)
    End Sub

    'jidori
    Protected Sub set_jidoriProc()
        Dim jidori As String = ""
        ' In new mode both choices are offered as radios.
        If Me.isMode_I Then
            '' 新規Mode
            jidori += gTab(10) + "<div class=""formbox-radio-inline"">" + vbCrLf
            jidori += gTab(11) + "<label class=""label-radio"" for=""iJidori1""><input type=""radio"" name=""iJidori"" id=""iJidori1"" value=""1"" %JIDORIVALUE_1%>%OGM_Edit_str_Possible%</label>" + vbCrLf
            jidori += gTab(11) + "<label class=""label-radio"" for=""iJidori2""><input type=""radio"" name=""iJidori"" id=""iJidori2"" value=""0"" %JIDORIVALUE_0%>%OGM_Edit_str_ImpossibleWithJidori%</label>" + vbCrLf
            jidori += gTab(10) + "</div>" + vbCrLf
        Else
            '' 編集Mode
            If dc_EditOGM(OGM.iJidori).Equals("0") Then
                ' In edit mode the setting is shown as text only and cannot be changed: "0" reads
                ' as impossible and any other value as possible. The hidden iJidori then posts the
                ' stored value unchanged.
                jidori += gTab(10) + "%OGM_Edit_str_Impossible%"
            Else
                jidori += gTab(10) + "%OGM_Edit_str_Possible%"
            End If
            jidori += "<INPUT TYPE=""hidden"" NAME=""iJidori"" VALUE=""" + dc_EditOGM("iJidori") + """>" + vbCrLf
        End If
        setReplace_Value("%JIDORI%", jidori)

        Dim jidoriCheck(1) As String
        jidoriCheck = {"", ""}
        ' The %JIDORIVALUE_% placeholders exist only in the new-mode radios, so in edit mode these
        ' replacements find nothing.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iJidori), jidoriCheck)
        setReplace_Value("%JIDORIVALUE_1%", jidoriCheck(1))
        setReplace_Value("%JIDORIVALUE_0%", jidoriCheck(0))
    End Sub

    ''' <summary>
    ''' ルビ設定処理
    ''' </summary>
    Protected Sub set_rubiProc()
        Dim html As String = ""
        Dim checkSize As String = ""

        ' Like the other new-record checks, this requires new mode and the "0" marker together.
        If Me.isMode_I And Me.dc_EditOGM.Item(OGM.sOrgaID).Equals("0") Then

            ' form sizingのselctionタグ
            html += gTab(10) + "<div class=""formbox-radio-block"">" + vbCrLf
            ' The radios appear in the order of values 1, 2, 4, 5, 3. Values 2 and 4 call
            ' txtClose(0) and the others call txtClose(1), which pairs with the size input below.
            html += gTab(11) + "<label class=""label-radio"" for=""iModeOfRubi1""><input type=""radio"" name=""iModeOfRubi"" id=""iModeOfRubi1"" value=""1"" onClick=""txtClose(1);"" checked>%OGM_Edit_str_ModeOfRubi1%</label>" + vbCrLf
            html += gTab(11) + "<label class=""label-radio"" for=""iModeOfRubi2""><input type=""radio"" name=""iModeOfRubi"" id=""iModeOfRubi2"" value=""2"" onClick=""txtClose(0);"" >%OGM_Edit_str_ModeOfRubi2_1%</label>" + vbCrLf
            html += gTab(11) + "<label class=""label-radio"" for=""iModeOfRubi4""><input type=""radio"" name=""iModeOfRubi"" id=""iModeOfRubi4"" value=""4"" onClick=""txtClose(0);"" >%OGM_Edit_str_ModeOfRubi4_1%</label>" + vbCrLf
            html += gTab(11) + "<label class=""label-radio"" for=""iModeOfRubi5""><input type=""radio"" name=""iModeOfRubi"" id=""iModeOfRubi5"" value=""5"" onClick=""txtClose(1);"" >%OGM_Edit_str_ModeOfRubi5%</label>" + vbCrLf
            html += gTab(11) + "<label class=""label-radio"" for=""iModeOfRubi3""><input type=""radio"" name=""iModeOfRubi"" id=""iModeOfRubi3"" value=""3"" onClick=""txtClose(1);"" >%OGM_Edit_str_ModeOfRubi3%</label>" + vbCrLf
            html += gTab(10) + "</div>" + vbCrLf
            ' The width input starts disabled with 100 and a three-character limit.
            html += gTab(10) + "<label id=""iSizeOfRubi"" class=""disabled"">%OGM_Edit_str_RubiWidth%<INPUT class=""form-control ime_off"" TYPE=""text"" NAME=""iSizeOfRubi"" VALUE=""100"" MAXLENGTH=""3"" SIZE=""4"" disabled=""ture"">％</label><BR>" + vbCrLf
            html += gTab(10) + "<p class=""detailTxt"">%OGM_Edit_str_RubiDetailText%</p>" + vbCrLf

            '' ルビ項目
            checkSize += gTab(1) + vbCrLf
            checkSize += gTab(1) + "//ルビ幅必須チェック" + vbCrLf
            ' The checks index the radios by position, not by value. Positions 1 and 2 are the
            ' radios with values 2 and 4, so the width is required and numeric (up to 3 digits)
            ' only for those two modes.
            checkSize += gTab(1) + "if ( (document.frm.iModeOfRubi[1].checked) || (document.frm.iModeOfRubi[2].checked) ) {" + vbCrLf
            checkSize += gTab(2) + "if ( !InputCheck( document.frm.iSizeOfRubi, ""%OGM_Edit_str_RubiCheck%"")){ return; }" + vbCrLf
            checkSize += gTab(2) + "if ( !InputNumChk( document.frm.iSizeOfRubi, ""%OGM_Edit_str_RubiCheck%"", 3)){ return; }" + vbCrLf
            checkSize += gTab(1) + "}" + vbCrLf
            '' ルビ項目 end
        Else
            ' Edit mode shows the stored mode as text and cannot change it; both values are
            ' re-posted through hidden fields.
            Dim iModeOfRubi As String = dc_EditOGM(OGM.iModeOfRubi)
            Dim strModeOfRubi As String = ""
            Dim iSizeOfRubi As String = dc_EditOGM(OGM.iSizeOfRubi)
            ' The stored string is compared with the RUBI_MODE members. The two centred modes
            ' format their label with the stored width through getMessage. A value that matches no
            ' case leaves the label empty while the hidden fields still carry the raw values.
            Select Case iModeOfRubi
                Case RUBI_MODE.MONO
                    strModeOfRubi = "%OGM_Edit_str_ModeOfRubi1%"
                Case RUBI_MODE.NAMEWHOLE_CENTRAL
                    strModeOfRubi = getMessage("OGM_Edit_str_ModeOfRubi2_2", iSizeOfRubi)
                Case RUBI_MODE.NORMAL
                    strModeOfRubi = "%OGM_Edit_str_ModeOfRubi3%"
                Case RUBI_MODE.NAMEEACH_CENTRAL
                    strModeOfRubi = getMessage("OGM_Edit_str_ModeOfRubi4_2", iSizeOfRubi)
                Case RUBI_MODE.TOP_ALIGN
                    strModeOfRubi = "%OGM_Edit_str_ModeOfRubi5%"
            End Select
            html += gTab(10) + strModeOfRubi + vbCrLf
            html += gTab(10) + "<INPUT TYPE=""hidden"" NAME=""iModeOfRubi"" VALUE=""" + iModeOfRubi + """>" + vbCrLf
            html += gTab(10) + "<INPUT TYPE=""hidden"" NAME=""iSizeOfRubi"" VALUE=""" + iSizeOfRubi + """>" + vbCrLf
        End If
        'ルビ項目の「ルビ」
        setReplace_Value("%RUBI%", html)
        setReplace_Value("%SIZEOFRUBICHECK%", checkSize)
    End Sub

    ''' <summary>
    ''' eMail設定処理
    ''' </summary>
    Protected Sub set_editEmailProc()
        'Check制作サイド権限による編集
        'shimedatev5からシンプルユーザーズシステムでも制作サイドの編集を可能とする対応
        Dim checkeditemail(1) As String
        Dim checkdelatmark As String = ""
        checkeditemail = {"", ""}
        ' TryParse writes 0 into its result when the text is not a number, so the initial 1
        ' survives only if parsing succeeds.
        Dim iEditNewEmailRefFromADM As Integer = 1
        Integer.TryParse(dc_EditOGM(OGM.iEditNewEmailRefFromADM), iEditNewEmailRefFromADM)
        clsWebCommon.set_checked(iEditNewEmailRefFromADM, checkeditemail)
        ' When DelAtMark is "1", the second email option is forced on, whatever
        ' iEditNewEmailRefFromADM said, and the at-mark checkbox is ticked.
        If dc_EditOGM(OGM.DelAtMark).Equals("1") Then
            checkeditemail(1) = "checked"
            checkdelatmark = "checked"
        End If
        setReplace_Value("%checkeditemail0%", checkeditemail(0))
        setReplace_Value("%checkeditemail1%", checkeditemail(1))
        setReplace_Value("%checkdelatmark%", checkdelatmark)
    End Sub

    ''' <summary>
    ''' KGMのコントロール
    ''' </summary>
    Protected Sub set_kgmProc()
        ''編集できるMODEなら
        Dim tbl_KGM As New clsDataTable(KGM.tableName, Me.DBConnection)
        ' Loads this company's box quantities (lHakoNum) into 21 slots for %checkKgm0% to
        ' %checkKgm20%.
        Dim dc As New Dictionary(Of String, String)
        Dim sSort As String = ""
        dc.Add(KGM.sOrgaID, dc_EditOGM(OGM.sOrgaID))

        ' The rows are queried when the record is not in new mode or its ID is the "0" marker. In
        ' the remaining case, a new-mode redisplay with a real ID, the table stays unselected and
        ' every slot is blank.
        If Not Me.isMode_I Or dc_EditOGM(OGM.sOrgaID).Equals("0") Then
            ' With OrderNumNotSort "ON", rows come back ordered by iSort. Otherwise an empty sort
            ' string is passed.
            If clsSettingXML._dcXMLValue(ConfigKeys.OrderNumNotSort).Equals("ON") Then
                sSort = "iSort"
            End If
            tbl_KGM.DBSelect(tbl_KGM.createWhere(dc), sSort)
        End If

        'DBから取れた値をListにAdd
        Dim listKgm As New List(Of String)
        Dim kgmCount As Integer = 0
        For Each rowMSD As DataRow In tbl_KGM.TableValue.Rows
            listKgm.Add(CStr(rowMSD.Item(KGM.lHakoNum)))
            kgmCount += 1
        Next
        ' Pads the list to exactly 21 entries. For example, 3 rows get 18 blanks (j = 3 to 20).
        ' With 21 or more rows the loop does not run and only the first 21 values are used.
        For j As Integer = kgmCount To 20
            listKgm.Add("")
        Next

        'ListをReplaceしていく
        For i As Integer = 0 To 20
            setReplace_Value("%checkKgm" & i & "%", listKgm(i))
        Next
    End Sub

    ''' <summary>
    ''' 現行データ取込
    ''' </summary>
    Protected Sub set_genkoProc()
        'ShimeDatev4の現行データおよび社員マスタ連携、検索プルダウンで掲載されるデータを取り込む機能
        Dim checkGenko(1) As String
        checkGenko = {"", ""}
        ' iGenkoFlg and iGenkoImportFlg each drive a plain two-radio pair.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iGenkoFlg), checkGenko)
        setReplace_Value("%genkovalue_0%", checkGenko(0))
        setReplace_Value("%genkovalue_1%", checkGenko(1))

        Dim checkGenkoImport(1) As String
        checkGenkoImport = {"", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iGenkoImportFlg), checkGenkoImport)
        setReplace_Value("%genkoimportvalue_0%", checkGenkoImport(0))
        setReplace_Value("%genkoimportvalue_1%", checkGenkoImport(1))

        '申請毎の案件承認社選択機能
        Dim ShoninCheckMSD(2) As String
        ShoninCheckMSD = {"", "", ""}
        ' Three slots for the per-application approver setting.
        clsWebCommon.set_checked(dc_EditOGM(OGM.ShoninCheck_MSD), ShoninCheckMSD)
        setReplace_Value("%shonincheckmsdvalue_0%", ShoninCheckMSD(0))
        ' The middle placeholder is also marked when slot 2 is set. So a record holding the third
        ' state ticks both the second and third controls, while slot 0 stands alone.
        setReplace_Value("%shonincheckmsdvalue_1%", IIf(Not ShoninCheckMSD(2).Equals(""), ShoninCheckMSD(2), ShoninCheckMSD(1)))
        setReplace_Value("%shonincheckmsdvalue_2%", ShoninCheckMSD(2))

        Dim sMSDImportNewADMPasswordPrefix_S As String = "<!--"
        Dim sMSDImportNewADMPasswordPrefix_E As String = "-->"
        ' The prefix option is shown only when a password prefix is configured. Its two
        ' placeholders are filled only then, because the block is otherwise inside an HTML
        ' comment.
        If clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) <> "" Then
            sMSDImportNewADMPasswordPrefix_S = ""
            sMSDImportNewADMPasswordPrefix_E = ""

            Dim checkMSDImportNewADMPasswordPrefix(1) As String
            checkMSDImportNewADMPasswordPrefix = {"", ""}
            clsWebCommon.set_checked(dc_EditOGM(OGM.iMSDImportNewADMPasswordPrefix), checkMSDImportNewADMPasswordPrefix)
            setReplace_Value("%msdimportnewadmpasswordprefixvalue_0%", checkMSDImportNewADMPasswordPrefix(0))
            setReplace_Value("%msdimportnewadmpasswordprefixvalue_1%", checkMSDImportNewADMPasswordPrefix(1))
        End If
        setReplace_Value("%MSDImportNewADMPasswordPrefix_S%", sMSDImportNewADMPasswordPrefix_S)
        setReplace_Value("%MSDImportNewADMPasswordPrefix_E%", sMSDImportNewADMPasswordPrefix_E)

    End Sub

    ''' <summary>
    ''' 社員マスタ取込
    ''' </summary>
    Protected Sub set_syainMasterProc()
        '社員マスタ連携機能追加 対応
        '社員マスタから入力画面の部署、依頼者の社員番号・名前連携 (入力画面での部署プルダウンに連動して、依頼者情報プルダウンの社員名のプルダウンが連動する)
        Dim checkSyain(1) As String
        checkSyain = {"", ""}
        ' Three independent two-radio pairs for the employee master: linkage, CSV import and the
        ' logical deletion of ADM accounts driven by the import.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iSyainFlg), checkSyain)
        setReplace_Value("%syainvalue_0%", checkSyain(0))
        setReplace_Value("%syainvalue_1%", checkSyain(1))
        '取り込み機能追加  社員マスタＣＳＶ取込
        Dim checkSyainImport(1) As String
        checkSyainImport = {"", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iSyainImportFlg), checkSyainImport)
        setReplace_Value("%syainimportvalue_0%", checkSyainImport(0))
        setReplace_Value("%syainimportvalue_1%", checkSyainImport(1))
        '特定の社員マスタを起点にしたADM権限の論理削除対応
        Dim checkDelSyain(1) As String
        checkDelSyain = {"", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iDelSyainImportFlg), checkDelSyain)
        setReplace_Value("%delsyainimportvalue_0%", checkDelSyain(0))
        setReplace_Value("%delsyainimportvalue_1%", checkDelSyain(1))

        '押印選択
        Dim ShoninCheckADM(2) As String
        ShoninCheckADM = {"", "", ""}
        ' Same three-slot rule as in set_genkoProc: the middle placeholder is also marked when
        ' slot 2 is set.
        clsWebCommon.set_checked(dc_EditOGM(OGM.ShoninCheck_ADM), ShoninCheckADM)
        setReplace_Value("%shonincheckadmvalue_0%", ShoninCheckADM(0))
        setReplace_Value("%shonincheckadmvalue_1%", IIf(Not ShoninCheckADM(2).Equals(""), ShoninCheckADM(2), ShoninCheckADM(1)))
        setReplace_Value("%shonincheckadmvalue_2%", ShoninCheckADM(2))
    End Sub

    ''' <summary>
    ''' 定型文処理
    ''' </summary>
    Protected Sub set_PatternProc()
        '定型文処理　入力画面に定型文が使えるプルダウンができる対応
        Dim patterncheck(1) As String
        patterncheck = {"", ""}
        ' iPatternFlg drives the pattern-text radios %checkpattern0/1%.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iPatternFlg), patterncheck)
        setReplace_Value("%checkpattern0%", patterncheck(0))
        setReplace_Value("%checkpattern1%", patterncheck(1))
    End Sub

    ''' <summary>
    ''' オリジナルでのMasterデータ追加
    ''' </summary>
    Protected Sub set_addProc()
        Dim strAddType_Script As String = ""

        Dim checkAddMaster(1) As String
        checkAddMaster = {"", ""}
        ' iAddMasterFlg drives the add-master radios regardless of the type setting below.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iAddMasterFlg), checkAddMaster)
        setReplace_Value("%checkadd0%", checkAddMaster(0))
        setReplace_Value("%checkadd1%", checkAddMaster(1))

        Dim strAddType_S As String = "<!--"
        Dim strAddType_E As String = "-->"
        ' The address-type checkboxes and their check are emitted only with AddMasterSelectUseType
        ' "ON"; otherwise the block stays commented out.
        If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") Then
            strAddType_S = ""
            strAddType_E = ""

            Dim iaddtype1value(1) As String
            Dim iaddtype2value(1) As String
            Dim iaddtype3value(1) As String

            iaddtype1value = {"", ""}
            clsWebCommon.set_checked(dc_EditOGM(OGM.iUseAddType1), iaddtype1value)
            ' Each type uses only slot 1, so a box is ticked when its stored flag maps to the
            ' second slot. The same rule is applied to types 2 and 3 below.
            setReplace_Value("%iaddtype1value%", iaddtype1value(1))

            iaddtype2value = {"", ""}
            clsWebCommon.set_checked(dc_EditOGM(OGM.iUseAddType2), iaddtype2value)
            setReplace_Value("%iaddtype2value%", iaddtype2value(1))

            iaddtype3value = {"", ""}
            clsWebCommon.set_checked(dc_EditOGM(OGM.iUseAddType3), iaddtype3value)
            setReplace_Value("%iaddtype3value%", iaddtype3value(1))

            strAddType_Script += gTab(1) + "" + vbCrLf
            strAddType_Script += gTab(1) + "//住所種別必須チェック" + vbCrLf
            ' The submit check refuses to continue unless at least one of the three types is
            ' ticked.
            strAddType_Script += gTab(1) + "if ( document.frm.iUseAddType1.checked == false && document.frm.iUseAddType2.checked == false && document.frm.iUseAddType3.checked == false ) {" + vbCrLf
            strAddType_Script += gTab(2) + "alert('住所マスタの住所種別は少なくとも1つはチェックして下さい。');" + vbCrLf
            strAddType_Script += gTab(2) + "return;" + vbCrLf
            strAddType_Script += gTab(1) + "}" + vbCrLf
        End If
        setReplace_Value("%AddType_S%", strAddType_S)
        setReplace_Value("%AddType_E%", strAddType_E)
        setReplace_Value("%AddType_Script%", strAddType_Script)
    End Sub


    Protected Sub set_QuotationProc()
        ' 見積り登録機能
        Dim checkQuotation(1) As String
        checkQuotation = {"", ""}
        ' iQuotationFlg drives the quotation radios.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iQuotationFlg), checkQuotation)
        setReplace_Value("%checkquotation0%", checkQuotation(0))
        setReplace_Value("%checkquotation1%", checkQuotation(1))
    End Sub

    ''' <summary>
    ''' Kyotenマスタの処理
    ''' </summary>
    Protected Sub set_KyotenMasterProc()
        Dim KyotenMaster_S As String = ""
        Dim KyotenMaster_E As String = ""
        Dim checkKyotenMaster(1) As String
        checkKyotenMaster = {"", ""}

        ''マスタークラスは事業所モードなら
        If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
            '事業所マスタの処理(使用／未使用)
            clsWebCommon.set_checked(dc_EditOGM(OGM.iKyotenMasterFlg), checkKyotenMaster)
            setReplace_Value("%checkkyotenmaster0%", checkKyotenMaster(0))
            setReplace_Value("%checkkyotenmaster1%", checkKyotenMaster(1))
        Else
            KyotenMaster_S = "<!--"
            KyotenMaster_E = "-->"
        End If
        setReplace_Value("%KyotenMaster_S%", KyotenMaster_S)
        setReplace_Value("%KyotenMaster_E%", KyotenMaster_E)
    End Sub

    ''' <summary>
    ''' 製品マスタ
    ''' </summary>
    Protected Sub set_productProc()
        '製品マスタ 設定のみでは使用できない対応
        Dim productcheck(1) As String
        productcheck = {"", ""}
        ' iProductMasterFlg drives the product-master radios.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iProductMasterFlg), productcheck)
        setReplace_Value("%checkproduct0%", productcheck(0))
        setReplace_Value("%checkproduct1%", productcheck(1))
    End Sub

    ''' <summary>
    ''' 機能の自動挿入
    ''' </summary>
    Protected Sub set_autoinsertProc()
        ''機能の自動挿入
        Dim AutoInsert_S As String
        Dim AutoInsert_E As String
        Dim checkautoinsert(1) As String
        checkautoinsert = {"", ""}
        ' Only with AutoInsert "ON" is the block uncommented and its radio state supplied.
        If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsert).Equals("ON") Then
            AutoInsert_S = ""
            AutoInsert_E = ""
            clsWebCommon.set_checked(dc_EditOGM(OGM.iAutoInsertFlg), checkautoinsert)
            setReplace_Value("%checkautoinsert0%", checkautoinsert(0))
            setReplace_Value("%checkautoinsert1%", checkautoinsert(1))
        Else
            AutoInsert_S = "<!--"
            AutoInsert_E = "-->"
        End If
        setReplace_Value("%AutoInsert_S%", AutoInsert_S)
        setReplace_Value("%AutoInsert_E%", AutoInsert_E)
    End Sub

    ''' <summary>
    ''' 品書文字修正・差し込み修正機能
    ''' </summary>
    Protected Sub set_itemChangeProc()
        ''品書文字修正・差し込み修正機能
        Dim itemchange(1) As String
        itemchange = {"", ""}
        ' The item-change and change-proof flags below are each a plain two-radio pair.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iItemChangeFlg), itemchange)
        setReplace_Value("%checkitemchange0%", itemchange(0))
        setReplace_Value("%checkitemchange1%", itemchange(1))
    End Sub

    ''' <summary>
    ''' かわり校正機能
    ''' </summary>
    Protected Sub set_kigawaritProc()
        ''かわり校正機能 はTGSのみ　の修正
        Dim kigawarit(1) As String
        kigawarit = {"", ""}
        clsWebCommon.set_checked(dc_EditOGM(OGM.iKigawariFlg), kigawarit)
        setReplace_Value("%checkkigawari0%", kigawarit(0))
        setReplace_Value("%checkkigawari1%", kigawarit(1))
    End Sub

    ''' <summary>
    ''' 請求書作成機能
    ''' </summary>
    Protected Sub set_seikyuProc()
        Dim Seikyu_S As String = ""
        Dim Seikyu_E As String = ""
        Dim Seikyu_Hidden_S As String = "<!--"
        Dim Seikyu_Hidden_E As String = "-->"
        ''請求書作成機能
        Dim seikyu(1) As String
        seikyu = {"", ""}
        ' The invoice radios are filled in every case; the setting only chooses which of the two
        ' template blocks is visible.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iSeikyu), seikyu)
        setReplace_Value("%checkseikyu0%", seikyu(0))
        setReplace_Value("%checkseikyu1%", seikyu(1))
        ' SeikyuOFF "ON" swaps visibility: the normal invoice block is commented out and the
        ' alternative hidden block is uncommented. Without it, the reverse holds.
        If clsSettingXML._dcXMLValue(ConfigKeys.SeikyuOFF).Equals("ON") Then
            Seikyu_S = "<!--"
            Seikyu_E = "-->"
            Seikyu_Hidden_S = ""
            Seikyu_Hidden_E = ""
        End If
        ''請求書作成機能
        setReplace_Value("%Seikyu_S%", Seikyu_S)
        setReplace_Value("%Seikyu_E%", Seikyu_E)
        setReplace_Value("%Seikyu_Hidden_S%", Seikyu_Hidden_S)
        setReplace_Value("%Seikyu_Hidden_E%", Seikyu_Hidden_E)
    End Sub

    ''' <summary>
    ''' 配送指定
    ''' </summary>
    Protected Sub set_haisoProc()
        Dim haiso(1) As String
        haiso = {"", ""}
        ' iHaiso drives the delivery-designation radios. set_haisoTypeProc's script reads the
        ' second one (iHaiso2) to zero lHaisoType.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iHaiso), haiso)
        setReplace_Value("%checkhaiso0%", haiso(0))
        setReplace_Value("%checkhaiso1%", haiso(1))
    End Sub

    'パスワードを変えられる権限IDの設定　対応
    Protected Sub set_ChangePass()

        ' Two mutually exclusive ways to set which authorities may change passwords. The first
        ' setting wins if both are "ON", and with neither, the whole menu section stays commented
        ' out.
        Dim MenuSetting_S As String = "<!--"
        Dim MenuSetting_E As String = "-->"
        Dim ChangePass_S As String = ""
        Dim ChangePass_E As String = ""
        Dim ChangePassEachCompetence_S As String = ""
        Dim ChangePassEachCompetence_E As String = ""


        If clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_ChangePass).Equals("ON") Then
            MenuSetting_S = ""
            MenuSetting_E = ""
            ChangePassEachCompetence_S = "<!--"
            ChangePassEachCompetence_E = "-->"
            '初期値 パスワードを変えられる権限IDは、-1（制作サイド）が設定されている
            Dim iChangePass(1) As String
            iChangePass = {"", ""}
            ' A new company starts with slot 1 checked. Per the comment above, that slot stands
            ' for the production-side default.
            If isMode_I Then
                iChangePass(1) = "checked"
            Else
                clsWebCommon.set_checked(dc_EditOGM(OGM.iChangePass), iChangePass)
            End If
            setReplace_Value("%checkchangepass0%", iChangePass(0))
            setReplace_Value("%checkchangepass1%", iChangePass(1))

        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_ChangePassEachCompetence).Equals("ON") Then
            ' The per-competence form uses six checkboxes, indexed 0 to 5. All start checked, and
            ' in edit mode clsWebCommon.ChangePass_ShowMenu_EachCompetence reads slot i out of the
            ' stored iChangePass; a result of "0" unticks that box.
            MenuSetting_S = ""
            MenuSetting_E = ""
            ChangePass_S = "<!--"
            ChangePass_E = "-->"
            '１行あたりのcheckbox初期値
            Dim ChangePassEachCompetence(5) As String
            ChangePassEachCompetence = {"checked", "checked", "checked", "checked", "checked", "checked"}
            For i As Integer = 0 To 5
                If isMode_I Then

                Else
                    ' The new-mode branch is empty on purpose in effect: new companies keep all
                    ' six boxes checked.
                    If clsWebCommon.ChangePass_ShowMenu_EachCompetence(dc_EditOGM(OGM.iChangePass), i) = "0" Then
                        ChangePassEachCompetence(i) = ""

                    End If
                End If

                '表示設定FLG 1:表示する 0:表示しない に合わせてチェックを入れる
                setReplace_Value("%checkchangepasseachcompetence" & CStr(i) & "%", ChangePassEachCompetence(i))
            Next

        End If
        setReplace_Value("%MenuSetting_S%", MenuSetting_S)
        setReplace_Value("%MenuSetting_E%", MenuSetting_E)
        setReplace_Value("%ChangePass_S%", ChangePass_S)
        setReplace_Value("%ChangePass_E%", ChangePass_E)
        setReplace_Value("%ChangePassEachCompetence_S%", ChangePassEachCompetence_S)
        setReplace_Value("%ChangePassEachCompetence_E%", ChangePassEachCompetence_E)

    End Sub

    ' 両面のみ制作管理機能 追加
    Protected Sub set_RyomenOnly()
        Dim RyomenOnly As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.RyomenOnly).Equals("ON") Then
            Dim strchecklist() As String = {"", ""}
            Dim sMenCheck As Integer = 0
            ' TryParse leaves 0 for a non-numeric iMenCheck, which checks the first radio (value
            ' 0).
            Integer.TryParse(dc_EditOGM(OGM.iMenCheck), sMenCheck)
            clsWebCommon.set_checked(sMenCheck, strchecklist)

            RyomenOnly += gTab(8) + "<div class=""form-group"">" + vbCrLf
            RyomenOnly += gTab(9) + "<label class=""col-md-3 control-label"">入力画面での刷面抑制機能</label>" + vbCrLf
            RyomenOnly += gTab(9) + "<div class=""col-md-9"">" + vbCrLf
            RyomenOnly += gTab(10) + "<div class=""formbox-radio-inline"">" + vbCrLf
            ' Slot 0 goes to the value-0 radio and slot 1 to the value-1 (double-sided only)
            ' radio.
            RyomenOnly += gTab(11) + "<label class=""label-radio"" for=""iMenCheck2""><input class=""iMenCheck"" type=""radio"" name=""iMenCheck"" id=""iMenCheck2"" value=""0"" " + strchecklist(0) + ">%OGM_Edit_False02%</label>" + vbCrLf
            RyomenOnly += gTab(11) + "<label class=""label-radio"" for=""iMenCheck1""><input class=""iMenCheck"" type=""radio"" name=""iMenCheck"" id=""iMenCheck1"" value=""1"" " + strchecklist(1) + ">両面のみ</label>" + vbCrLf
            RyomenOnly += gTab(10) + "</div>" + vbCrLf
            RyomenOnly += gTab(9) + "</div>" + vbCrLf
            RyomenOnly += gTab(8) + "</div>" + vbCrLf
        End If
        setReplace_Value("%RyomenOnly%", RyomenOnly)
    End Sub

    ' 申請一覧画面の複製ボタン作成機能　全画面共通　新規申請・営業部事前申請・申請詳細画面・編集画面　に追加
    Protected Sub set_EditFormCopyNew()
        Dim EditFormCopyNew As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormCopyNew).Equals("ON") Then
            Dim strchecklist() As String = {"", ""}
            Dim sMSDListCopyNew As Integer = 0
            ' Same rule for the copy-from-list option: non-numeric becomes 0, and slot 0 and slot
            ' 1 feed the value-0 and value-1 radios.
            Integer.TryParse(dc_EditOGM(OGM.iMSDListCopyNew), sMSDListCopyNew)
            clsWebCommon.set_checked(sMSDListCopyNew, strchecklist)

            EditFormCopyNew += gTab(8) + "<div class=""form-group"">" + vbCrLf
            EditFormCopyNew += gTab(9) + "<label class=""col-md-3 control-label"">申請一覧からのコピー作成機能</label>" + vbCrLf
            EditFormCopyNew += gTab(9) + "<div class=""col-md-9"">" + vbCrLf
            EditFormCopyNew += gTab(10) + "<div class=""formbox-radio-inline"">" + vbCrLf
            EditFormCopyNew += gTab(11) + "<label class=""label-radio"" for=""iMSDListCopyNew2""><input class=""iMSDListCopyNew"" type=""radio"" name=""iMSDListCopyNew"" id=""iMSDListCopyNew2"" value=""0"" " + strchecklist(0) + ">%OGM_Edit_False02%</label>" + vbCrLf
            EditFormCopyNew += gTab(11) + "<label class=""label-radio"" for=""iMSDListCopyNew1""><input class=""iMSDListCopyNew"" type=""radio"" name=""iMSDListCopyNew"" id=""iMSDListCopyNew1"" value=""1"" " + strchecklist(1) + ">%OGM_Edit_True02%</label>" + vbCrLf
            EditFormCopyNew += gTab(10) + "</div>" + vbCrLf
            EditFormCopyNew += gTab(9) + "</div>" + vbCrLf
            EditFormCopyNew += gTab(8) + "</div>" + vbCrLf
        End If
        setReplace_Value("%EditFormCopyNew%", EditFormCopyNew)

    End Sub

    Protected Sub set_Restriction()
        '' 任意項目　長期運用、かつ実行環境優先 判定対象「依頼者情報欄」を任意入力にし自由記入可能にする設定
        ' アカウントロック機能とは別
        'Login_Restriction
        Select Case clsSettingXML._dcXMLValue(ConfigKeys.Login_Restriction)
            ' Only the exact value "1" shows the login-restriction section.
            Case "1"
                setReplace_Value("%LoginRestriction_S%", "")
                setReplace_Value("%LoginRestriction_E%", "")
            Case Else
                setReplace_Value("%LoginRestriction_S%", "<style>/*")
                setReplace_Value("%LoginRestriction_E%", "*/</style>")
        End Select
        'Login_RestrictionIppan 
        Select Case clsSettingXML._dcXMLValue(ConfigKeys.Login_RestrictionIppan)
            Case "1"
                setReplace_Value("%LoginRestrictionIppan_S%", "")
                setReplace_Value("%LoginRestrictionIppan_E%", "")
                '制限OFF設定のチェックボックス
                Dim sLoginRestriction(1) As String
                sLoginRestriction = {"", ""}
                clsWebCommon.set_checked(dc_EditOGM(OGM.iLoginRestriction), sLoginRestriction)
                setReplace_Value("%checkrestriction0%", sLoginRestriction(0))
                setReplace_Value("%checkrestriction1%", sLoginRestriction(1))

            Case Else
                ' With it off, both radio placeholders are emptied as well as the block being
                ' commented out.
                setReplace_Value("%checkrestriction0%", "")
                setReplace_Value("%checkrestriction1%", "")
                setReplace_Value("%LoginRestrictionIppan_S%", "<!--")
                setReplace_Value("%LoginRestrictionIppan_E%", "-->")
        End Select

    End Sub

    ''' <summary>
    ''' 締め時間処理
    ''' </summary>
    Protected Sub set_shimeDateProc()
        Dim checkshime(1) As String
        checkshime = {"", ""}

        '' 締め切り処理
        clsWebCommon.set_checked(dc_EditOGM(OGM.iShimeDateFlg), checkshime)
        ' The deadline hour, minute and pre-business date are passed through as stored, without
        ' encoding or range checks. The template's own script validates them on submit.
        setReplace_Value("%checkshimedate0%", checkshime(0))
        setReplace_Value("%checkshimedate1%", checkshime(1))

        '通常申込み
        Dim shimeHour As String = dc_EditOGM(OGM.sShimeHour)
        Dim shimeMinute As String = dc_EditOGM(OGM.sShimeMinute)
        '営業前申込み
        Dim eigyoDate As String = dc_EditOGM(OGM.sEigyoDate)

        setReplace_Value("%shimeHour%", shimeHour)
        setReplace_Value("%shimeMinute%", shimeMinute)
        setReplace_Value("%eigyoDate%", eigyoDate)

    End Sub

    '配送種類
    Protected Sub set_haisoTypeProc()

        ' Two slots for the delivery-type controls. Their meaning depends on the mode chosen
        ' below.
        Dim strchecklist() As String = {"", ""}
        Dim html As String = ""
        Dim htmlscript As String = ""

        ' form sizingのselctionタグ
        html += gTab(4) + "<div class=""form-group"">" + vbCrLf
        html += gTab(5) + "<label class=""col-md-3 control-label"">%OGM_str_HaisoType%</label>" + vbCrLf
        html += gTab(5) + "<div class=""col-md-9"">" + vbCrLf
        html += gTab(6) + "<div class=""formbox-radio-inline"">" + vbCrLf

        ''拡張機能「配送指定機能」携帯機能「ゆうぱっくの至急・特急の自動反映機能」通常案件である場合
        If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
            ' The urgent and express labels default to the built-in text. Index 2 of this array is
            ' never used.
            Dim sHaisoTypeNameList(2) As String 'ゆうパック期間名指定用配列
            sHaisoTypeNameList(0) = "至急"
            sHaisoTypeNameList(1) = "特急"

            Dim sSplitList() As String
            ' A configured ProductMaster_HaisoTypeStr is split on tabs. Parts 1 and 2 replace the
            ' two labels and part 0 is skipped, so the setting needs at least three tab-separated
            ' parts.
            If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr).Length > 0 Then
                '領域,至急,特急を分割
                sSplitList = Strings.Split(clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr), vbTab)
                '至急文字格納
                sHaisoTypeNameList(0) = sSplitList(1)
                '特急文字格納
                sHaisoTypeNameList(1) = sSplitList(2)
            End If

            ' In urgent/express mode the two checkboxes post nothing directly. The hidden
            ' lHaisoType is what gets saved, computed by the script below. Slot 0 ticks the first
            ' box and slot 1 the second.
            html += gTab(7) + "<label class=""label-radio"" for=""lHaisoType1""><input type=""checkbox"" name=""chkHaisoType1"" id=""chkHaisoType1"" value=""1"" %checkhaisotype_0%>" & sHaisoTypeNameList(0) & "</label>" + vbCrLf
            html += gTab(7) + "<label class=""label-radio"" for=""lHaisoType2""><input type=""checkbox"" name=""chkHaisoType2"" id=""chkHaisoType2"" value=""0"" %checkhaisotype_1%>" & sHaisoTypeNameList(1) & "</label>" + vbCrLf
            html += gTab(7) + "<input type=""hidden"" name=""lHaisoType"" id=""lHaisoType"" value="""">" + vbCrLf

            ' The stored type maps onto the boxes: "2" ticks the first, "3" the second, "4" both.
            ' Any other value, such as "0" or "1", ticks none.
            Select Case dc_EditOGM(OGM.lHaisoType)
                Case "2" '至急
                    strchecklist(0) = "checked"
                Case "3" '特急
                    strchecklist(1) = "checked"
                Case "4" '至急+特急
                    strchecklist(0) = "checked"
                    strchecklist(1) = "checked"
                Case Else
            End Select
            ' On submit the value starts at 1 and becomes 4, 2 or 3 by which boxes are ticked. For
            ' example, both ticked gives 4 and only the second gives 3.
            htmlscript += "document.frm.lHaisoType.value=1;" + vbCrLf
            htmlscript += "if(document.frm.chkHaisoType1.checked && document.frm.chkHaisoType2.checked){" + vbCrLf
            htmlscript += "document.frm.lHaisoType.value=4;" + vbCrLf
            htmlscript += "}" + vbCrLf
            htmlscript += "else if(document.frm.chkHaisoType1.checked ){" + vbCrLf
            htmlscript += "document.frm.lHaisoType.value=2;" + vbCrLf
            htmlscript += "}" + vbCrLf
            htmlscript += "else if(document.frm.chkHaisoType2.checked){" + vbCrLf
            htmlscript += "document.frm.lHaisoType.value=3;" + vbCrLf
            htmlscript += "}" + vbCrLf
            htmlscript += "//配送先マスタか発送予定日機能が無効の場合" + vbCrLf
            ' The value is then forced to 0 when the second iHaiso radio or the second
            ' iShimeDateFlg radio is checked. That overrides any box choice.
            htmlscript += "if(document.frm.iHaiso2.checked || document.frm.iShimeDateFlg[1].checked){" + vbCrLf
            htmlscript += "document.frm.lHaisoType.value=0;" + vbCrLf
            htmlscript += "}" + vbCrLf

        Else
            ' Plain mode uses a yes/no radio on lHaisoType itself. Slot 1 feeds the value-1 radio
            ' and slot 0 the value-0 radio.
            html += gTab(7) + "<label class=""label-radio"" for=""lHaisoType1""><input type=""radio"" name=""lHaisoType"" id=""lHaisoType1"" value=""1"" %checkhaisotype_1%>%OGM_Edit_True02%</label>" + vbCrLf
            html += gTab(7) + "<label class=""label-radio"" for=""lHaisoType2""><input type=""radio"" name=""lHaisoType"" id=""lHaisoType2"" value=""0"" %checkhaisotype_0%>%OGM_Edit_False02%</label>" + vbCrLf
            clsWebCommon.set_checked(dc_EditOGM(OGM.lHaisoType), strchecklist)
        End If

        html += gTab(6) + "</div>" + vbCrLf
        html += gTab(5) + "</div>" + vbCrLf
        html += gTab(4) + "</div>" + vbCrLf
        ' The search string includes the HTML comment markers, so the template must hold "<!--
        ' %HAISO_TYPE% -->" exactly, and the whole comment is swapped for the markup.
        setReplace_Value("<!-- %HAISO_TYPE% -->", html)
        setReplace_Value("%checkhaisotype_0%", strchecklist(0))
        setReplace_Value("%checkhaisotype_1%", strchecklist(1))
        setReplace_Value("%ExpHaisoSCR%", htmlscript)

        ''案件作成者に案件処理送信メール
        Dim strchecklist_shinseiUketsukeMail() As String
        Dim html_shinseiUketsukeMail As String = ""
        ' The "both" option adds a third radio with value 2, together with a third slot.
        If clsSettingXML._dcXMLValue(ConfigKeys.SendMailToShinseiUketsukeBoth).Equals("ON") Then
            strchecklist_shinseiUketsukeMail = {"", "", ""}
            html_shinseiUketsukeMail = "<label class=""label-radio"" for=""iSendMailToShinseiUketsuke3""><input type=""radio"" name=""iSendMailToShinseiUketsuke"" id=""iSendMailToShinseiUketsuke3"" value=""2"" %check_shinseiuketsukemail2%>両方</label>"
        Else
            strchecklist_shinseiUketsukeMail = {"", ""}
        End If
        setReplace_Value("%SendMailToShinseiUketsukeBoth%", html_shinseiUketsukeMail)
        ' The array length follows the option count: two slots normally, three when "both" is
        ' offered. The slot 2 placeholder is filled only when it exists.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iSendMailToShinseiUketsuke), strchecklist_shinseiUketsukeMail)
        setReplace_Value("%check_shinseiuketsukemail0%", strchecklist_shinseiUketsukeMail(0))
        setReplace_Value("%check_shinseiuketsukemail1%", strchecklist_shinseiUketsukeMail(1))
        If clsSettingXML._dcXMLValue(ConfigKeys.SendMailToShinseiUketsukeBoth).Equals("ON") Then
            setReplace_Value("%check_shinseiuketsukemail2%", strchecklist_shinseiUketsukeMail(2))
        End If

        ''案件処理後 案件作成者にメールを送信
        Dim check_sendmailtoshinseisuketsuke(1) As String
        check_sendmailtoshinseisuketsuke = {"", ""}
        ' iSendMailToShoninKanryo drives the mail-after-processing radios through placeholders of
        ' a similar name.
        clsWebCommon.set_checked(dc_EditOGM(OGM.iSendMailToShoninKanryo), check_sendmailtoshinseisuketsuke)
        setReplace_Value("%check_sendmailtoshinseiuketsuke0%", check_sendmailtoshinseisuketsuke(0))
        setReplace_Value("%check_sendmailtoshinseiuketsuke1%", check_sendmailtoshinseisuketsuke(1))

        '発送予定時間 至急 特急
        Dim HaisoTypeHtml As String = ""
        Dim HaisoTypeExpHtml As String = ""
        Dim HaisoTypeExtraExpHtml As String = ""
        Dim HaisoTypeExpScript As String = ""
        Dim HaisoTypeExtraExpScript As String = ""

        Dim sshimeHourExp As String = ""
        Dim sshimeMinuteExp As String = ""
        Dim sshimeHourExtraExp As String = ""
        Dim sshimeMinuteExtraExp As String = ""

        ' In urgent/express mode, two extra deadline rows (hour and minute) are added for each
        ' delivery type, with their stored values and submit checks. Otherwise every related
        ' placeholder below becomes empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
            HaisoTypeExpHtml += gTab(2) + "<div class=""form-group"">" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "    <label class=""col-md-3 control-label"">%OGM_str_ShimeDateExp%</label>" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "    <div class=""col-md-4"">" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "        <div class=""setting-time"" id=""shimedateexp"">" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "            <label class=""col-sm-6 col-xs-6""><input class=""ime_off form-control"" type=""text"" maxlength=""2"" size=""6"" name=""sShimeHourExp"" value=""%shimeHourExp%""><span>%Common_str_HourExp%</span></label>" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "            <label class=""col-sm-6 col-xs-6""><input class=""ime_off form-control"" type=""text"" maxlength=""2"" size=""6"" name=""sShimeMinuteExp"" value=""%shimeMinuteExp%""><span>%Common_str_MinuteExp%</span></label>" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "        </div>" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "    </div>" + vbCrLf
            HaisoTypeExpHtml += gTab(2) + "</div>" + vbCrLf

            HaisoTypeExtraExpHtml += gTab(2) + "<div class=""form-group"">" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "    <label class=""col-md-3 control-label"">%OGM_str_ShimeDateExtraExp%</label>" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "    <div class=""col-md-4"">" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "        <div class=""setting-time"" id=""shimedateextraexp"">" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "            <label class=""col-sm-6 col-xs-6""><input class=""ime_off form-control"" type=""text"" maxlength=""2"" size=""6"" name=""sShimeHourExtraExp"" value=""%shimeHourExtraExp%""><span>%Common_str_HourExtraExp%</span></label>" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "            <label class=""col-sm-6 col-xs-6""><input class=""ime_off form-control"" type=""text"" maxlength=""2"" size=""6"" name=""sShimeMinuteExtraExp"" value=""%shimeMinuteExtraExp%""><span>%Common_str_MinuteExtraExp%</span></label>" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "        </div>" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "    </div>" + vbCrLf
            HaisoTypeExtraExpHtml += gTab(2) + "</div>" + vbCrLf

            ' The stored times are read only in this mode, so these columns are needed only when
            ' the mode is on.
            sshimeHourExp = dc_EditOGM(OGM.sShimeHourExp)
            sshimeMinuteExp = dc_EditOGM(OGM.sShimeMinuteExp)
            sshimeHourExtraExp = dc_EditOGM(OGM.sShimeHourExtraExp)
            sshimeMinuteExtraExp = dc_EditOGM(OGM.sShimeMinuteExtraExp)

            HaisoTypeExpScript += vbCrLf
            ' For each time pair: the hour is required, numeric and from 0 to 23; then the minute
            ' is required, numeric and from 0 to 59. The hour's numeric and range checks run even
            ' if rtn is already false, whereas the minute's checks wait for rtn. For example, an
            ' hour of "24" stops the submit with the range alert.
            HaisoTypeExpScript += "    if ( rtn ){    //%OGM_str_ShimeDateExp%(時)必須チェック" + vbCrLf
            HaisoTypeExpScript += "        rtn = InputCheck( document.frm.sShimeHourExp,""%OGM_str_ShimeDateExp%（時）"");" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if ( IsNumber(document.frm.sShimeHourExp.value) == false ){    //%OGM_str_ShimeDateExp%（時）数値チェック" + vbCrLf
            HaisoTypeExpScript += "        window.alert( ""%OGM_str_ShimeDateExp%（時）は数値のみ指定可能です。"");" + vbCrLf
            HaisoTypeExpScript += "        document.frm.sShimeHourExp.focus();" + vbCrLf
            HaisoTypeExpScript += "        return;" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if ( !(Number(document.frm.sShimeHourExp.value) >= 0 && Number(document.frm.sShimeHourExp.value) < 24) ){    //%OGM_str_ShimeDateExp%（時）数値範囲チェック" + vbCrLf
            HaisoTypeExpScript += "        window.alert( ""%OGM_str_ShimeDateExp%（時）は0～23の間で指定して下さい。"");" + vbCrLf
            HaisoTypeExpScript += "        document.frm.sShimeHourExp.focus();" + vbCrLf
            HaisoTypeExpScript += "        return;" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if ( rtn ){    //%OGM_str_ShimeDateExp%（分）必須チェック" + vbCrLf
            HaisoTypeExpScript += "        rtn = InputCheck( document.frm.sShimeMinuteExp,""%OGM_str_ShimeDateExp%（分）"");" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if (rtn){" + vbCrLf
            HaisoTypeExpScript += "        if ( IsNumber(document.frm.sShimeMinuteExp.value) == false ){    //%OGM_str_ShimeDateExp%（分）数値チェック" + vbCrLf
            HaisoTypeExpScript += "            window.alert( ""%OGM_str_ShimeDateExp%（分）は数値のみ指定可能です。"");" + vbCrLf
            HaisoTypeExpScript += "            document.frm.sShimeMinuteExp.focus();" + vbCrLf
            HaisoTypeExpScript += "            return;" + vbCrLf
            HaisoTypeExpScript += "        }" + vbCrLf
            HaisoTypeExpScript += "        if ( !(Number(document.frm.sShimeMinuteExp.value) >= 0 && Number(document.frm.sShimeMinuteExp.value) < 60) ){    //%OGM_str_ShimeDateExp%（分）数値範囲チェック" + vbCrLf
            HaisoTypeExpScript += "            window.alert( ""%OGM_str_ShimeDateExp%（分）は0～59の間で指定して下さい。"");" + vbCrLf
            HaisoTypeExpScript += "            document.frm.sShimeMinuteExp.focus();" + vbCrLf
            HaisoTypeExpScript += "            return;" + vbCrLf
            HaisoTypeExpScript += "        }" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += vbCrLf
            HaisoTypeExpScript += "    if ( rtn ){    //%OGM_str_ShimeDateExtraExp%(時)必須チェック" + vbCrLf
            HaisoTypeExpScript += "        rtn = InputCheck( document.frm.sShimeHourExtraExp,""%OGM_str_ShimeDateExtraExp%（時）"");" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if ( IsNumber(document.frm.sShimeHourExtraExp.value) == false ){    //%OGM_str_ShimeDateExtraExp%（時）数値チェック" + vbCrLf
            HaisoTypeExpScript += "        window.alert( ""%OGM_str_ShimeDateExtraExp%（時）は数値のみ指定可能です。"");" + vbCrLf
            HaisoTypeExpScript += "        document.frm.sShimeHourExtraExp.focus();" + vbCrLf
            HaisoTypeExpScript += "        return;" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if ( !(Number(document.frm.sShimeHourExtraExp.value) >= 0 && Number(document.frm.sShimeHourExtraExp.value) < 24) ){    //%OGM_str_ShimeDateExtraExp%（時）数値範囲チェック" + vbCrLf
            HaisoTypeExpScript += "        window.alert( ""%OGM_str_ShimeDateExtraExp%（時）は0～23の間で指定して下さい。"");" + vbCrLf
            HaisoTypeExpScript += "        document.frm.sShimeHourExtraExp.focus();" + vbCrLf
            HaisoTypeExpScript += "        return;" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if ( rtn ){    //%OGM_str_ShimeDateExtraExp%（分）必須チェック" + vbCrLf
            HaisoTypeExpScript += "        rtn = InputCheck( document.frm.sShimeMinuteExtraExp,""%OGM_str_ShimeDateExtraExp%（分）"");" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
            HaisoTypeExpScript += "    if (rtn){" + vbCrLf
            HaisoTypeExpScript += "        if ( IsNumber(document.frm.sShimeMinuteExtraExp.value) == false ){    //%OGM_str_ShimeDateExtraExp%（分）数値チェック" + vbCrLf
            HaisoTypeExpScript += "            window.alert( ""%OGM_str_ShimeDateExtraExp%（分）は数値のみ指定可能です。"");" + vbCrLf
            HaisoTypeExpScript += "            document.frm.sShimeMinuteExtraExp.focus();" + vbCrLf
            HaisoTypeExpScript += "            return;" + vbCrLf
            HaisoTypeExpScript += "        }" + vbCrLf
            HaisoTypeExpScript += "        if ( !(Number(document.frm.sShimeMinuteExtraExp.value) >= 0 && Number(document.frm.sShimeMinuteExtraExp.value) < 60) ){    //%OGM_str_ShimeDateExtraExp%（分）数値範囲チェック" + vbCrLf
            HaisoTypeExpScript += "            window.alert( ""%OGM_str_ShimeDateExtraExp%（分）は0～59の間で指定して下さい。"");" + vbCrLf
            HaisoTypeExpScript += "            document.frm.sShimeMinuteExtraExp.focus();" + vbCrLf
            HaisoTypeExpScript += "            return;" + vbCrLf
            HaisoTypeExpScript += "        }" + vbCrLf
            HaisoTypeExpScript += "    }" + vbCrLf
        End If
        ' The script goes to %ExpShimeSCR%, separate from %ExpHaisoSCR%, so the template can place
        ' the two at different points of its submit code.
        setReplace_Value("%ExpShimeSCR%", HaisoTypeExpScript)

        ' As with %HAISO_TYPE%, these searches include the comment markers, so the template holds
        ' each marker inside an HTML comment until it is filled.
        setReplace_Value("<!-- %ShimeDate_Exp% -->", HaisoTypeExpHtml)
        setReplace_Value("<!-- %ShimeDate_ExtraExp% -->", HaisoTypeExtraExpHtml)
        setReplace_Value("%shimeHourExp%", sshimeHourExp)
        setReplace_Value("%shimeMinuteExp%", sshimeMinuteExp)
        setReplace_Value("%shimeHourExtraExp%", sshimeHourExtraExp)
        setReplace_Value("%shimeMinuteExtraExp%", sshimeMinuteExtraExp)

    End Sub

    Protected Sub set_passwordSecure()

        'Password_Length
        setReplace_Value("%passLengthMin%", dc_EditOGM(OGM.Password_Length_min))
        setReplace_Value("%passLengthMax%", dc_EditOGM(OGM.Password_Length_max))

        'Password_inputType
        If dc_EditOGM(OGM.Password_inputType_EStr).Equals("1") Then
            setReplace_Value("%passtype_estr%", "checked")
        Else
            setReplace_Value("%passtype_estr%", "")
        End If
        Dim s As String = ""
        If dc_EditOGM(OGM.Password_inputType_Num).Equals("1") Then
            s = "checked"
        End If
        setReplace_Value("%passtype_num%", s)
        s = ""
        If dc_EditOGM(OGM.Password_inputType_sym).Equals("1") Then
            s = "checked"
        End If
        setReplace_Value("%passtype_sym%", s)

        'Password_Limit
        setReplace_Value("%passLimitDate%", dc_EditOGM(OGM.Password_Limit_Date))

        'アカウントロック機能自体は残してスクリプト上の入力チェックを外す対応
        'lock
        s = ""
        ' The account-lock flag, attempt count and lock minutes are shown as stored. Per the
        ' comment above, the script no longer checks them.
        If dc_EditOGM(OGM.AccountLock).Equals("1") Then
            s = "checked"
        End If
        setReplace_Value("%accountlock%", s)
        setReplace_Value("%ALockCountVALUE%", dc_EditOGM(OGM.AccountLock_count))
        setReplace_Value("%ALockMinuteVALUE%", dc_EditOGM(OGM.AccountLock_minutes))

    End Sub

    Protected Sub set_acceptanceTypeProc()
        ' The acceptance radios get a state only when the feature is "ON". A stored "1" checks the
        ' "1" radio and anything else the "0" radio.
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
            If dc_EditOGM(OGM.iAcceptance).Equals("1") Then
                setReplace_Value("%checkacceptancetype_1%", "checked")
                setReplace_Value("%checkacceptancetype_0%", "")
            Else
                setReplace_Value("%checkacceptancetype_1%", "")
                setReplace_Value("%checkacceptancetype_0%", "checked")
            End If
            setReplace_Value("%Acceptance_S%", "")
            setReplace_Value("%Acceptance_E%", "")
        Else
            setReplace_Value("%Acceptance_S%", "<!--")
            setReplace_Value("%Acceptance_E%", "-->")
        End If
    End Sub

    ''' <summary>
    ''' 編集画面から制作着手処理を行う時に編集者を制作社と入れ替える機能を利用可 対応
    ''' </summary>
    Protected Sub set_EditChangeSyain()
        Dim sEditChangeSyain_S As String = "<!--"
        Dim sEditChangeSyain_E As String = "-->"
        ' The same pattern is used here and in the next three helpers. The section is commented
        ' out unless its setting is "ON". When shown, a stored "1" checks the yes radio and any
        ' other value, including empty, checks no.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            sEditChangeSyain_S = ""
            sEditChangeSyain_E = ""

            If dc_EditOGM(OGM.lEditChangeSyain).Equals("1") Then
                setReplace_Value("%checkeditchangesyaintype_1%", "checked")
                setReplace_Value("%checkeditchangesyaintype_0%", "")
            Else
                setReplace_Value("%checkeditchangesyaintype_1%", "")
                setReplace_Value("%checkeditchangesyaintype_0%", "checked")
            End If

        End If
        setReplace_Value("%EditChangeSyain_S%", sEditChangeSyain_S)
        setReplace_Value("%EditChangeSyain_E%", sEditChangeSyain_E)
    End Sub

    Protected Sub set_ApplyKanriID()
        Dim sApplyKanriID_S As String = "<!--"
        Dim sApplyKanriID_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") Then
            sApplyKanriID_S = ""
            sApplyKanriID_E = ""

            If dc_EditOGM(OGM.lApplyKanriID).Equals("1") Then
                setReplace_Value("%checkapplykanriid1%", "checked")
                setReplace_Value("%checkapplykanriid0%", "")
            Else
                setReplace_Value("%checkapplykanriid1%", "")
                setReplace_Value("%checkapplykanriid0%", "checked")
            End If

        End If
        setReplace_Value("%ApplyKanriID_S%", sApplyKanriID_S)
        setReplace_Value("%ApplyKanriID_E%", sApplyKanriID_E)
    End Sub

    ''' <summary>
    ''' Shimeの制作サイドにて制作実行処理を行った際に自動で住所マスタにその事業所を追加する機能の設定　対応
    ''' </summary>
    Protected Sub set_OfficeCodeAddProc()
        Dim sOfficeAddMaster_S As String = "<!--"
        Dim sOfficeAddMaster_E As String = "-->"
        ' This helper is gated by ADMNewAddLink and reads lADMNewADDLink. set_menuUserString uses
        ' the same setting to add menu O.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            sOfficeAddMaster_S = ""
            sOfficeAddMaster_E = ""

            If dc_EditOGM(OGM.lADMNewADDLink).Equals("1") Then
                setReplace_Value("%checkofficeaddmaster1%", "checked")
                setReplace_Value("%checkofficeaddmaster0%", "")
            Else
                setReplace_Value("%checkofficeaddmaster1%", "")
                setReplace_Value("%checkofficeaddmaster0%", "checked")
            End If

        End If
        setReplace_Value("%OfficeAddMaster_S%", sOfficeAddMaster_S)
        setReplace_Value("%OfficeAddMaster_E%", sOfficeAddMaster_E)
    End Sub

    ''' <summary>
    ''' デフォルト注文数処理
    ''' </summary>
    Protected Sub set_DefaultOrderNum()
        Dim sDefaultOrderNum_S As String = "<!--"
        Dim sDefaultOrderNum_E As String = "-->"
        ' The default order number is shown as stored, and only when the feature is on.
        If clsSettingXML._dcXMLValue(ConfigKeys.DefaultOrderNum).Equals("ON") Then
            sDefaultOrderNum_S = ""
            sDefaultOrderNum_E = ""
            setReplace_Value("%DefaultOrderNumValue%", dc_EditOGM(OGM.lDefaultOrderNum))
        End If
        setReplace_Value("%DefaultOrderNum_S%", sDefaultOrderNum_S)
        setReplace_Value("%DefaultOrderNum_E%", sDefaultOrderNum_E)
    End Sub

    ''' <summary>
    ''' 費用負担有無処理
    ''' </summary>
    Protected Sub set_HiyoFutan()
        Dim sHiyoFutan_S As String = "<!--"
        Dim sHiyoFutan_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            sHiyoFutan_S = ""
            sHiyoFutan_E = ""
            ' Four slots, of which only slots 1 to 3 are written out. A new company defaults to
            ' slot 3. Existing ones use set_checked_returnEmpty, the variant used where a stored
            ' value may leave every slot empty.
            Dim checkHiyoFutan() As String = {"", "", "", ""}
            If isMode_I Then
                checkHiyoFutan(3) = "checked"
            Else
                clsWebCommon.set_checked_returnEmpty(dc_EditOGM(OGM.lHiyoFutan), checkHiyoFutan)
            End If
            setReplace_Value("%checkhiyofutan1%", checkHiyoFutan(1))
            setReplace_Value("%checkhiyofutan2%", checkHiyoFutan(2))
            setReplace_Value("%checkhiyofutan3%", checkHiyoFutan(3))
        End If
        setReplace_Value("%HiyoFutan_S%", sHiyoFutan_S)
        setReplace_Value("%HiyoFutan_E%", sHiyoFutan_E)
    End Sub

    ''' <summary>
    ''' 請求書区分処理
    ''' </summary>
    Protected Sub set_MYSType()
        Dim sSeikyuType_S As String = "<!--"
        Dim sSeikyuType_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSeikyuType).Equals("ON") Then
            sSeikyuType_S = ""
            sSeikyuType_E = ""
            ' Three slots, of which only 0 and 1 are written out. A new company defaults to slot
            ' 0.
            Dim checkMYSType() As String = {"", "", ""}
            If isMode_I Then
                checkMYSType(0) = "checked"
            Else
                clsWebCommon.set_checked_returnEmpty(dc_EditOGM(OGM.lMYSType), checkMYSType)
            End If
            setReplace_Value("%checkmystype0%", checkMYSType(0))
            setReplace_Value("%checkmystype1%", checkMYSType(1))
        End If
        setReplace_Value("%SeikyuType_S%", sSeikyuType_S)
        setReplace_Value("%SeikyuType_E%", sSeikyuType_E)
    End Sub

    ''' <summary>
    ''' 定額費用コード項目
    ''' </summary>
    Protected Sub set_MelrevanHiyoCode()
        Dim sHiyoCode_S As String = "<!--"
        Dim sHiyoCode_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
            sHiyoCode_S = ""
            sHiyoCode_E = ""
            ' Same shape as set_MYSType: three slots, 0 and 1 written out, and a new company
            ' defaults to slot 0.
            Dim checkHiyoCode() As String = {"", "", ""}
            If isMode_I Then
                checkHiyoCode(0) = "checked"
            Else
                clsWebCommon.set_checked_returnEmpty(dc_EditOGM(OGM.iHiyoCode), checkHiyoCode)
            End If
            setReplace_Value("%checkhiyocode0%", checkHiyoCode(0))
            setReplace_Value("%checkhiyocode1%", checkHiyoCode(1))
        End If
        setReplace_Value("%HiyoCode_S%", sHiyoCode_S)
        setReplace_Value("%HiyoCode_E%", sHiyoCode_E)
    End Sub

    ''' <summary>
    ''' 請求書発行説明
    ''' </summary>
    Protected Sub set_SeikyuExp()
        Dim sSeikyuExp_S As String = "<!--"
        Dim sSeikyuExp_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.SeikyuExp).Equals("ON") Then
            sSeikyuExp_S = ""
            sSeikyuExp_E = ""
            ' Same shape again for the invoice-issue explanation: slot 0 is the new-company
            ' default, and slots 0 and 1 are output.
            Dim checkSeikyuExp() As String = {"", "", ""}
            If isMode_I Then
                checkSeikyuExp(0) = "checked"
            Else
                clsWebCommon.set_checked_returnEmpty(dc_EditOGM(OGM.iSeikyuExp), checkSeikyuExp)
            End If
            setReplace_Value("%checkseikyuexp0%", checkSeikyuExp(0))
            setReplace_Value("%checkseikyuexp1%", checkSeikyuExp(1))
        End If
        setReplace_Value("%SeikyuExp_S%", sSeikyuExp_S)
        setReplace_Value("%SeikyuExp_E%", sSeikyuExp_E)
    End Sub

    ''' <summary>
    ''' 入力画面外勤用連携処理
    ''' </summary>
    Protected Sub set_Gaikin()
        ' Builds a group of mutually exclusive company-kind checkboxes plus the submit script that
        ' turns the single ticked one into iGaikinFlg. Both stay empty unless OGMGaikinAdd is
        ' "ON".
        Dim sHtml As String = String.Empty
        Dim sScript As String = String.Empty
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' Five slots, indexed by the checkbox values 1 to 4; slot 0 is unused.
            Dim checkGaikin() As String = {"", "", "", "", ""}
            clsWebCommon.set_checked_returnEmpty(dc_EditOGM(OGM.iGaikinFlg), checkGaikin)
            ' New mode offers the kinds with values 1 and 3, plus 4 when DratatiaFuto is "ON".
            ' Value 2 is offered only when editing.
            If isMode_I Then
                sHtml += "<div class=""remember"">" + vbCrLf
                sHtml += gTab(10) + "<label>" + vbCrLf
                sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkGaikin"" value=""1"" " + checkGaikin(1) + ">外勤用企業として登録する" + vbCrLf
                sHtml += gTab(10) + "</label>" + vbCrLf
                sHtml += gTab(9) + "</div>" + vbCrLf
                sHtml += gTab(9) + "<div class=""remember"">" + vbCrLf
                sHtml += gTab(10) + "<label>" + vbCrLf
                sHtml += gTab(11) + "※外勤用企業が自動的に追加されます。" + vbCrLf
                sHtml += gTab(10) + "</label>" + vbCrLf
                sHtml += gTab(9) + "</div>" + vbCrLf
                sHtml += gTab(9) + "<div class=""remember"">" + vbCrLf
                sHtml += gTab(10) + "<label>" + vbCrLf
                sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkDairiten"" value=""3"" " + checkGaikin(3) + ">代理店企業として登録する。" + vbCrLf
                sHtml += gTab(10) + "</label>" + vbCrLf
                sHtml += gTab(9) + "</div>" + vbCrLf
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                    sHtml += gTab(9) + "<div class=""remember"">" + vbCrLf
                    sHtml += gTab(10) + "<label>" + vbCrLf
                    sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkFuto"" value=""4"" " + checkGaikin(4) + ">封筒企業として登録する。" + vbCrLf
                    sHtml += gTab(10) + "</label>" + vbCrLf
                    sHtml += gTab(9) + "</div>" + vbCrLf
                End If
            Else
                ' Edit mode adds the value-2 checkbox with id chkGaikinMDRT between 1 and 3.
                sHtml += "<div class=""remember"">" + vbCrLf
                sHtml += gTab(10) + "<label>" + vbCrLf
                sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkGaikin"" value=""1"" " + checkGaikin(1) + ">外勤企業" + vbCrLf
                sHtml += gTab(10) + "</label>" + vbCrLf
                sHtml += gTab(9) + "</div>" + vbCrLf
                sHtml += gTab(9) + "<div class=""remember"">" + vbCrLf
                sHtml += gTab(10) + "<label>" + vbCrLf
                sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkGaikinMDRT"" value=""2"" " + checkGaikin(2) + ">外勤ＭＤＲＴ企業" + vbCrLf
                sHtml += gTab(10) + "</label>" + vbCrLf
                sHtml += gTab(9) + "</div>" + vbCrLf
                sHtml += gTab(9) + "<div class=""remember"">" + vbCrLf
                sHtml += gTab(10) + "<label>" + vbCrLf
                sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkDairiten"" value=""3"" " + checkGaikin(3) + ">代理店企業" + vbCrLf
                sHtml += gTab(10) + "</label>" + vbCrLf
                sHtml += gTab(9) + "</div>" + vbCrLf
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                    sHtml += gTab(9) + "<div class=""remember"">" + vbCrLf
                    sHtml += gTab(10) + "<label>" + vbCrLf
                    sHtml += gTab(11) + "<input type=""checkbox"" name=""chk_iGaikinFlg"" id=""chkFuto"" value=""4"" " + checkGaikin(4) + ">封筒企業" + vbCrLf
                    sHtml += gTab(10) + "</label>" + vbCrLf
                    sHtml += gTab(9) + "</div>" + vbCrLf
                End If
            End If
            ' All checkboxes share the name chk_iGaikinFlg. The hidden iGaikinFlg is what carries
            ' the single chosen value.
            sHtml += gTab(11) + "<input type=""hidden"" name=""iGaikinFlg"" id=""iGaikinFlg"" >" + vbCrLf

            ' The script counts ticked boxes and remembers the value of the last one ticked.
            sScript += gTab(2) + "var chk_value;" + vbCrLf
            sScript += gTab(2) + "var GaikinCnt=0;" + vbCrLf
            sScript += gTab(2) + "if(document.getElementById(""chkGaikin"").checked==true){" + vbCrLf
            sScript += gTab(3) + "  GaikinCnt++;" + vbCrLf
            sScript += gTab(3) + "  chk_value = document.getElementById(""chkGaikin"").value;" + vbCrLf
            sScript += gTab(2) + "}" + vbCrLf
            ' Each getElementById here is emitted under the same condition as the markup that
            ' creates that element. The value-2 test appears only in edit mode and the value-4
            ' test only with DratatiaFuto "ON", so the script never looks up a missing element.
            If Not isMode_I Then
                sScript += gTab(2) + "if(document.getElementById(""chkGaikinMDRT"").checked==true){" + vbCrLf
                sScript += gTab(3) + "  GaikinCnt++;" + vbCrLf
                sScript += gTab(3) + "  chk_value = document.getElementById(""chkGaikinMDRT"").value;" + vbCrLf
                sScript += gTab(2) + "}" + vbCrLf
            End If
            sScript += gTab(2) + "if(document.getElementById(""chkDairiten"").checked==true){" + vbCrLf
            sScript += gTab(3) + "  GaikinCnt++;" + vbCrLf
            sScript += gTab(3) + "  chk_value = document.getElementById(""chkDairiten"").value;" + vbCrLf
            sScript += gTab(2) + "}" + vbCrLf
            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                sScript += gTab(2) + "if(document.getElementById(""chkFuto"").checked==true){" + vbCrLf
                sScript += gTab(3) + "  GaikinCnt++;" + vbCrLf
                sScript += gTab(3) + "  chk_value = document.getElementById(""chkFuto"").value;" + vbCrLf
                sScript += gTab(2) + "}" + vbCrLf
            End If

            ' The alert names exactly the kinds that were rendered, one message for each of the
            ' four mode/setting combinations.
            Dim sMessage As String = ""
            If isMode_I And Not clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                sMessage = "外勤企業・代理店企業は複数同時に指定は出来ません。"
            ElseIf isMode_I And clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                sMessage = "外勤企業・代理店企業・封筒企業は複数同時に指定は出来ません。"
            ElseIf Not isMode_I And Not clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                sMessage = "外勤企業・外勤MDRT企業・代理店企業は複数同時に指定は出来ません。"
            ElseIf Not isMode_I And clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") Then
                sMessage = "外勤企業・外勤MDRT企業・代理店企業・封筒企業は複数同時に指定は出来ません。"
            End If
            sScript += gTab(2) + "if( GaikinCnt > 1){" + vbCrLf
            sScript += gTab(3) + "alert('" + sMessage + "');" + vbCrLf
            sScript += gTab(3) + "return;" + vbCrLf
            sScript += gTab(2) + "}" + vbCrLf
            ' With one box ticked, for example only chkDairiten, iGaikinFlg becomes "3". With none
            ' ticked, chk_value is never assigned, so the hidden field receives undefined.
            sScript += gTab(2) + "document.frm.iGaikinFlg.value = chk_value;" + vbCrLf
        End If
        setReplace_Value("%InputGaikinHTML%", sHtml)
        setReplace_Value("%GaikinCheck%", sScript)
    End Sub

    ''' <summary>
    ''' IPアドレス制限機能　IPアドレスを設定する画面
    ''' </summary>
    Protected Sub set_IPSecure()
        ' Renders one start/end address row per configured slot, prefilled from tblOGMAuthoIP,
        ' then adds the matching validation through set_IpCheck.
        Dim html As String = ""
        Dim sIPRestrictions As String = clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions)
        html += gTab(8) + "<div class=""form-group"">" + vbCrLf
        html += gTab(9) + "<label class=""col-md-3 control-label"">%OGM_Edit_SubTitle33%</label>" + vbCrLf
        html += gTab(9) + "<div class=""col-md-8"">" + vbCrLf
        html += gTab(10) + "<table>" + vbCrLf
        html += gTab(11) + "<tr>" + vbCrLf
        html += gTab(12) + "<td>" + vbCrLf
        html += gTab(13) + "%IP_str_Example%" + vbCrLf
        html += gTab(12) + "</td>" + vbCrLf
        html += gTab(11) + "</tr>" + vbCrLf

        ' Val reads the leading number of the setting, so "3" gives rows 0, 1 and 2. The loop
        ' variable is a Double, but CStr of a whole Double such as 0 gives "0", so the ids come
        ' out as sFor0, sTo0 and so on.
        For i As Double = 0 To Val(sIPRestrictions) - 1
            html += gTab(11) + "<tr  height=""60px"">" + vbCrLf
            html += gTab(12) + "<td>" + vbCrLf
            html += gTab(13) + "<label class=""col-md-5"" style="" padding-right: 0px; display: flex;"">" + vbCrLf
            ' Every start box shares name sFor and every end box shares name sTo, so the form
            ' posts them as parallel lists. The numbered ids let the script and clickClear(i)
            ' reach a single row.
            html += gTab(14) + "<input class=""ime_off form-control"" type=""text"" style="" width :200px"" id=""sFor" + CStr(i) + """ name=""sFor"" maxlength=""15"" value=""%sFor" + CStr(i) + "%"">" + vbCrLf
            html += gTab(13) + "</label>" + vbCrLf
            html += gTab(13) + "<label class=""col-md-5"" style="" padding-right: 0px; display: flex;"">" + vbCrLf
            ' The end box allows 16 characters against 15 for the start box. That leaves room for
            ' a leading "/" before a mask, as used by the MASK mode in set_IpCheck.
            html += gTab(14) + "<input class=""ime_off form-control"" type=""text"" style="" width :200px"" id=""sTo" + CStr(i) + """ name=""sTo"" maxlength=""16"" value=""%sTo" + CStr(i) + "%"">" + vbCrLf
            html += gTab(13) + "</label>" + vbCrLf
            html += gTab(13) + "<label class=""col-md-2"" style="" padding-right: 0px; display: flex;"">" + vbCrLf
            html += gTab(14) + "<input class=""btn btn-primary btn-small"" type=""button"" name=""IPClearBtn" + CStr(i) + """ value=""%Common_Button_Clear%"" onclick=""clickClear(" + CStr(i) + ")"">" + vbCrLf
            html += gTab(13) + "</label>" + vbCrLf
            html += gTab(12) + "</td>" + vbCrLf
            html += gTab(11) + "</tr>" + vbCrLf
        Next
        html += gTab(10) + "</table>" + vbCrLf
        html += gTab(9) + "</div>" + vbCrLf
        html += gTab(8) + "</div>" + vbCrLf

        Dim tbl As New clsDataTable(tblOGMAuthoIP.tableName, Me.DBConnection)
        Dim dc As New Dictionary(Of String, String)
        ' The lookup key is read from dc_EditOGM using the IP table's own sOrgaID member name.
        dc.Add(tblOGMAuthoIP.sOrgaID, dc_EditOGM(tblOGMAuthoIP.sOrgaID))
        ' Same condition as in set_kgmProc: a new-mode redisplay with a real ID skips the query
        ' and shows empty rows.
        If Not Me.isMode_I Or dc_EditOGM(OGM.sOrgaID).Equals("0") Then
            tbl.DBSelect(tbl.createWhere(dc))
        End If

        Dim listColumn As New List(Of String)
        listColumn.Add(tblOGMAuthoIP.sFor)
        listColumn.Add(tblOGMAuthoIP.sTo)
        ' The bounds are (n, 2), making an (n+1)-by-3 array for n configured rows. Only the first
        ' n rows and the two column indexes are read later.
        Dim ipValues(CInt(Val(sIPRestrictions)), listColumn.Count) As String
        Dim rowIndex As Integer = 0
        ' Stored ranges fill the rows in query order. Column 0 is sFor and column 1 is sTo,
        ' following listColumn.
        For Each rowIP As DataRow In tbl.TableValue.Rows
            For j As Integer = 0 To listColumn.Count - 1
                ipValues(rowIndex, j) = CStr(rowIP(listColumn(j)))
            Next
            rowIndex += 1
        Next
        ' The remaining rows up to n are set to empty strings, so every %sForN%/%sToN% placeholder
        ' gets a value.
        For i As Double = rowIndex To Val(sIPRestrictions) - 1
            For j As Integer = 0 To listColumn.Count - 1
                ipValues(rowIndex, j) = ""
            Next
            rowIndex += 1
        Next
        For i As Double = 0 To Val(sIPRestrictions) - 1
            For j As Integer = 0 To listColumn.Count - 1
                ' A column whose name contains "sFor" fills the start placeholder of row i; the
                ' other column fills the end placeholder. Both use direct string replacement on
                ' the local html before it is handed to setReplace_Value.
                If listColumn(j).Contains("sFor") Then
                    html = html.Replace("%sFor" + CStr(i) + "%", ipValues(CInt(i), j))
                Else
                    html = html.Replace("%sTo" + CStr(i) + "%", ipValues(CInt(i), j))
                End If
            Next
        Next
        setReplace_Value("%IP_str_Restrictions%", html)
        ' The validation script is added only on this path, which keeps it tied to the rows
        ' actually rendered.
        set_IpCheck()
    End Sub

    ''' <summary>
    ''' 制作サイドでのメニュー表示切り替え機能
    ''' </summary>
    Protected Sub set_menuUserString()
        ' Lets each menu entry get a custom title and description. Two dictionaries, keyed by OGM
        ' column name and valued with the default-text placeholder, are walked in parallel by
        ' position. The menu and info Add calls must therefore stay in the same order, and item i
        ' of one must pair with item i of the other.
        Dim html As String = ""
        Dim checkString As String = ""
        Dim dcMenu As New Dictionary(Of String, String)
        Dim dcInfo As New Dictionary(Of String, String)
        dcMenu.Add(OGM.sMenuStringA, "%OGM_Edit_str_MenuStringA%")
        dcInfo.Add(OGM.sInfoStringA, "%OGM_Edit_str_InfoStringA%")
        dcMenu.Add(OGM.sMenuStringB, "%OGM_Edit_str_MenuStringB%")
        dcInfo.Add(OGM.sInfoStringB, "%OGM_Edit_str_InfoStringB%")
        dcMenu.Add(OGM.sMenuStringC, "%OGM_Edit_str_MenuStringC%")
        dcInfo.Add(OGM.sInfoStringC, "%OGM_Edit_str_InfoStringC%")
        dcMenu.Add(OGM.sMenuStringD, "%OGM_Edit_str_MenuStringD%")
        dcInfo.Add(OGM.sInfoStringD, "%OGM_Edit_str_InfoStringD%")
        dcMenu.Add(OGM.sMenuStringE, "%OGM_Edit_str_MenuStringE%")
        dcInfo.Add(OGM.sInfoStringE, "%OGM_Edit_str_InfoStringE%")
        dcMenu.Add(OGM.sMenuStringF, "%OGM_Edit_str_MenuStringF%")
        dcInfo.Add(OGM.sInfoStringF, "%OGM_Edit_str_InfoStringF%")
        dcMenu.Add(OGM.sMenuStringG, "%OGM_Edit_str_MenuStringG%")
        dcInfo.Add(OGM.sInfoStringG, "%OGM_Edit_str_InfoStringG%")
        dcMenu.Add(OGM.sMenuStringH, "%OGM_Edit_str_MenuStringH%")
        dcInfo.Add(OGM.sInfoStringH, "%OGM_Edit_str_InfoStringH%")
        dcMenu.Add(OGM.sMenuStringI, "%OGM_Edit_str_MenuStringI%")
        dcInfo.Add(OGM.sInfoStringI, "%OGM_Edit_str_InfoStringI%")
        dcMenu.Add(OGM.sMenuStringJ, "%OGM_Edit_str_MenuStringJ%")
        dcInfo.Add(OGM.sInfoStringJ, "%OGM_Edit_str_InfoStringJ%")
        dcMenu.Add(OGM.sMenuStringK, "%OGM_Edit_str_MenuStringK%")
        dcInfo.Add(OGM.sInfoStringK, "%OGM_Edit_str_InfoStringK%")
        dcMenu.Add(OGM.sMenuStringL, "%OGM_Edit_str_MenuStringL%")
        dcInfo.Add(OGM.sInfoStringL, "%OGM_Edit_str_InfoStringL%")
        ' Entries A to L always appear. N is added only in office-master mode and O only with
        ' ADMNewAddLink "ON", giving 12 to 14 entries.
        If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
            dcMenu.Add(OGM.sMenuStringN, "%OGM_Edit_str_MenuStringN%")
            dcInfo.Add(OGM.sInfoStringN, "%OGM_Edit_str_InfoStringN%")
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            dcMenu.Add(OGM.sMenuStringO, "%OGM_Edit_str_MenuStringO%")
            dcInfo.Add(OGM.sInfoStringO, "%OGM_Edit_str_InfoStringO%")
        End If

        For i As Integer = 0 To dcMenu.Count - 1
            Dim sMenuValue As String = ""
            Dim sInfoValue As String = ""
            ' A new record ("0") pre-fills the boxes with the default-text placeholders. A saved
            ' one shows its stored text, HtmlEncoded.
            If dc_EditOGM(OGM.sOrgaID).Equals("0") Then
                sMenuValue = dcMenu.Values.ElementAtOrDefault(i)
                sInfoValue = dcInfo.Values.ElementAtOrDefault(i)
            Else
                sMenuValue = HttpUtility.HtmlEncode(dc_EditOGM(dcMenu.Keys.ElementAtOrDefault(i)))
                sInfoValue = HttpUtility.HtmlEncode(dc_EditOGM(dcInfo.Keys.ElementAtOrDefault(i)))
            End If
            html += gTab(0) + "<div class=""menu-ttl"">%OGM_Edit_str_InitMenu%" + vbCrLf
            ' The heading always shows the default text for the entry, so the user sees the
            ' original next to the custom value.
            html += gTab(0) + dcMenu.Values.ElementAtOrDefault(i)
            html += gTab(0) + "</div>" + vbCrLf
            html += gTab(0) + "<div class=""form-group"">" + vbCrLf
            html += gTab(1) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_MenuName%</label>" + vbCrLf
            html += gTab(1) + "<div class=""col-md-9"">" + vbCrLf
            ' The input's name is the OGM column key, so the posted field maps straight onto that
            ' column.
            html += gTab(2) + "<input type=""text"" class=""form-control ime_on"" maxlength=""200"" size=""70"" name=""" + dcMenu.Keys.ElementAtOrDefault(i) + """ value=""" + sMenuValue + """>" + vbCrLf
            html += gTab(1) + "</div>" + vbCrLf
            html += gTab(0) + "</div>" + vbCrLf
            html += gTab(0) + "<div class=""form-group"">" + vbCrLf
            html += gTab(1) + "<label class=""col-md-3 control-label"">%OGM_Edit_str_MenuDescription%</label>" + vbCrLf
            html += gTab(1) + "<div class=""col-md-9"" > " + vbCrLf
            html += gTab(2) + "<span class=""menu-block"">[初期表示]<br>" + dcInfo.Values.ElementAtOrDefault(i) + "</span><br>" + vbCrLf
            html += gTab(2) + "<input type=""text"" class=""form-control ime_on"" size=""70"" name=""" + dcInfo.Keys.ElementAtOrDefault(i) + """ value=""" + sInfoValue + """>" + vbCrLf
            html += gTab(1) + "</div>" + vbCrLf
            html += gTab(0) + "</div>" + vbCrLf

            ' Both the title and the description are limited to 200 characters and may not contain
            ' a semicolon. The first failure returns from the submit handler.
            checkString += " if (InputStrLengthChk( document.frm." + dcMenu.Keys.ElementAtOrDefault(i) + ", ""%OGM_Edit_str_Menu%"", 200)==false){ return; }" + vbCrLf
            checkString += " if (!InputStrNotSemiCoronChk( document.frm." + dcMenu.Keys.ElementAtOrDefault(i) + ", ""%OGM_Edit_str_Menu%"")){ return; }" + vbCrLf
            checkString += " if (InputStrLengthChk( document.frm." + dcInfo.Keys.ElementAtOrDefault(i) + ", ""%OGM_Edit_str_Description%"", 200)==false){ return; }" + vbCrLf
            checkString += " if (!InputStrNotSemiCoronChk( document.frm." + dcInfo.Keys.ElementAtOrDefault(i) + ", ""%OGM_Edit_str_Description%"")){ return; }" + vbCrLf
        Next
        setReplace_Value("%MENUUSERSTRING%", html)
        setReplace_Value("%MENUUSERSTRING_CHECK%", checkString)
    End Sub

    ''' <summary>
    ''' 編集モード表示
    ''' </summary>
    Protected Sub set_EditMode()
        ' The request's Edit_Mode value is echoed as is.
        setReplace_Value("%mode%", Me("Edit_Mode"))
    End Sub

    ''' <summary>
    ''' 社員番号規定文字数
    ''' </summary>
    Private Sub set_SyainLength()
        ' Fills the protected fields that stand for the ID, family-name, given-name and email
        ' lengths. Integer.Parse throws if a setting is not a plain integer, and CStr normalises
        ' the text, so "08" becomes "8". The family and given name share one configured length.
        SYAINNO_LENGTH = CStr(Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)))
        NAMESEI_MAXLEN = CStr(Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN)))
        NAMEMEI_MAXLEN = NAMESEI_MAXLEN
        EMAIL_LENGTH = CStr(Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.CHANGE_EMAILSIZE)))
        ' These replacements supply the placeholders that set_admProc emitted earlier, in both its
        ' markup and its script.
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)
        setReplace_Value("%NAMESEI_MAXLEN%", NAMESEI_MAXLEN)
        setReplace_Value("%NAMEMEI_MAXLEN%", NAMEMEI_MAXLEN)
        setReplace_Value("%EMAIL_LENGTH%", EMAIL_LENGTH)
    End Sub

    ''' <summary>
    ''' 注文メール送信先の必須チェック
    ''' </summary>
    Private Sub set_OrderMailCheck()
        Dim sb As New StringBuilder
        ' The order-mail address is required unless OrderDataDownloadMode is "2". The check sets
        ' rtn to false before returning.
        If Not clsSettingXML._dcXMLValue(CStr(ConfigKeys.OrderDataDownloadMode)).Equals("2") Then
            sb.AppendLine(gTab(1) + "if (!InputCheck( document.frm.sEMailForOrder, ""%OGM_str_EMailForOrder%"")){")
            sb.AppendLine(gTab(2) + "rtn=false;")
            sb.AppendLine(gTab(2) + "return;")
            sb.AppendLine(gTab(1) + "}")
        End If
        setReplace_Value("%OrderMailCheck%", sb.ToString())
    End Sub

    'ONLINE名刺交換システム情報記載欄 表示
    Protected Sub set_PBPlusConnect()
        Dim checkpbplusconnect(1) As String
        checkpbplusconnect = {"", ""}
        ' A record without the iPBPlusConnect column leaves both radios unchecked rather than
        ' failing.
        If (dc_EditOGM.ContainsKey(OGM.iPBPlusConnect)) Then
            clsWebCommon.set_checked(dc_EditOGM(OGM.iPBPlusConnect), checkpbplusconnect)
        End If
        'Online名刺を承認完了時に自動で起票する、しないフラグ切替
        setReplace_Value("%checkpbplusconnect0%", checkpbplusconnect(0))
        setReplace_Value("%checkpbplusconnect1%", checkpbplusconnect(1))

    End Sub

    ''' <summary>
    ''' 自分が申請した案件のみの承認ルートメニュー表示・決裁権の有無切替　対応
    ''' </summary>
    Protected Sub set_ApprovalOnlyOwnShinsei()
        Dim chkApprovalOnlyOwnShinsei(1) As String
        chkApprovalOnlyOwnShinsei = {"", ""}
        ' Same guard: a missing iApprovalOnlyOwnShinsei column leaves both controls unchecked.
        If (dc_EditOGM.ContainsKey(OGM.iApprovalOnlyOwnShinsei)) Then
            clsWebCommon.set_checked(dc_EditOGM(OGM.iApprovalOnlyOwnShinsei), chkApprovalOnlyOwnShinsei)
        End If
        'チェックボックス式に変更
        setReplace_Value("%approvalonlyownshinsei0%", chkApprovalOnlyOwnShinsei(0))
        setReplace_Value("%approvalonlyownshinsei1%", chkApprovalOnlyOwnShinsei(1))

    End Sub

    ''' <summary>
    ''' NoEdit制限(入力抑制機能は Class:clsInput.OGM_input.setInputRestrictNoEditScript )
    ''' 申請入力画面上の「依頼者情報」が変更できないように対応
    ''' </summary>
    Protected Sub set_InputRestrictNoEdit()
        Dim sHtml As String = ""
        ' The checkbox carries the %checkinputnoedit% placeholder, whose state set_approvalProc
        ' supplies only under this same setting.
        If clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON") Then
            sHtml += "<label class=""label-radio"" for=""iInputRestrictNoEdit""><input type=""checkbox"" name=""iInputRestrictNoEdit"" id=""iInputRestrictNoEdit"" %checkinputnoedit%>%OGM_Edit_Msg_CheckInputNoEdit%</label>"
        End If
        setReplace_Value("%InputRestrictNoEdit%", sHtml)
    End Sub

    ''' <summary>
    ''' IP制限機能3
    ''' </summary>
    Private Sub set_IpCheck()
        ' Builds the submit-time check for every IP row. Each row is parsed into a start address
        ' and an end value, and the end value picks the mode: RANGE, MASK, CIDR or OTHERS. The
        ' first invalid field is focused and an alert stops the submit. The loop length comes from
        ' the shared sFor name, while the numbered ids reach individual boxes.
        Dim sCheck As String = String.Empty
        sCheck += "if ( rtn ){    //IP制限範囲チェック" + vbCrLf
        sCheck += gTab(3) + "for(i=0; i < document.frm.sFor.length; i++){" + vbCrLf

        sCheck += gTab(4) + "var mode = """";" + vbCrLf
        sCheck += gTab(4) + "var strFor = ""sFor"" + i;" + vbCrLf
        sCheck += gTab(4) + "var strTo = ""sTo"" + i;" + vbCrLf
        sCheck += gTab(4) + "var valFor = document.getElementById(strFor).value;" + vbCrLf
        sCheck += gTab(4) + "var valTo = document.getElementById(strTo).value;" + vbCrLf
        sCheck += gTab(4) + "var emptyForCount = 0;" + vbCrLf
        sCheck += gTab(4) + "var emptyToCount = 0;" + vbCrLf
        sCheck += gTab(4) + "var strBin = """";" + vbCrLf
        sCheck += gTab(4) + "var listBin = [];" + vbCrLf
        '終端IPと接頭辞の判別、モード設定
        sCheck += gTab(4) + "if(Number.isInteger(Number(valTo.charAt(0))) || valTo == """"){" + vbCrLf
        sCheck += gTab(5) + "mode = ""RANGE"";}" + vbCrLf
        sCheck += gTab(4) + "else if(valTo.charAt(0) == ""/"" && valTo.length > 3){" + vbCrLf
        sCheck += gTab(5) + " mode = ""MASK"";}" + vbCrLf
        sCheck += gTab(4) + "else if(valTo.charAt(0) == ""/"" && valTo.length <= 3){" + vbCrLf
        sCheck += gTab(5) + "mode = ""CIDR"";}" + vbCrLf
        sCheck += gTab(4) + "else{" + vbCrLf
        sCheck += gTab(5) + "mode = ""OTHERS"";}" + vbCrLf
        '始端IPの各オクテットを変数に格納（全体）
        sCheck += gTab(4) + "if(valFor != """"){" + vbCrLf
        sCheck += gTab(5) + "var listFor = valFor.split(""."");}" + vbCrLf
        sCheck += gTab(4) + "else{" + vbCrLf
        sCheck += gTab(5) + "var listFor = ""..."".split(""."");}" + vbCrLf
        ' Typing only dots, which is all empty octets written out by hand, is refused straight
        ' away.
        sCheck += gTab(4) + "if(valFor.replace(/\s/g,"""") == ""...""){" + vbCrLf
        sCheck += gTab(5) + "document.getElementById(strFor).focus();" + vbCrLf
        sCheck += gTab(5) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(5) + "return;}" + vbCrLf
        sCheck += gTab(4) + "if(listFor.length != 4){        //形式チェック" + vbCrLf
        sCheck += gTab(5) + "document.getElementById(strFor).focus();" + vbCrLf
        sCheck += gTab(5) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(5) + "return;}" + vbCrLf
        '始端IPの各オクテットを変数に格納（個の部分）
        sCheck += gTab(4) + "for(j=0; j<4; j++){" + vbCrLf
        '値が数値でない、空でない場合はアラートを表示
        sCheck += gTab(5) + "if(Number.isInteger(Number(listFor[j])) == false" + vbCrLf
        ' For each start octet, three cases are refused: a non-integer, a leading zero such as
        ' "01", or an octet containing whitespace. The whitespace test strips non-space characters
        ' and looks at what remains. Number("") is 0, so an empty octet passes this test.
        sCheck += gTab(5) + "//&& listFor[j] != """"" + vbCrLf
        sCheck += gTab(5) + "|| (listFor[j].length > 1 " + vbCrLf
        sCheck += gTab(5) + "&& listFor[j].startsWith(""0""))" + vbCrLf
        sCheck += gTab(5) + "|| (!listFor[j].replace(/\S/g,"""").match(/\S/g)" + vbCrLf
        sCheck += gTab(5) + "&& listFor[j].replace(/\S/g,"""") != """")){" + vbCrLf
        sCheck += gTab(6) + "document.getElementById(strFor).focus();" + vbCrLf
        sCheck += gTab(6) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(6) + "return;}" + vbCrLf
        ' A mask or prefix end needs a start address, so a blank start with those modes gets its
        ' own alert.
        sCheck += gTab(5) + "else if((mode == ""MASK""" + vbCrLf
        sCheck += gTab(5) + "|| mode == ""CIDR"" )" + vbCrLf
        sCheck += gTab(5) + "&& valFor.replace(/\s/g,"""") == """"){" + vbCrLf
        sCheck += gTab(6) + "document.getElementById(strFor).focus();" + vbCrLf
        sCheck += gTab(6) + "window.alert(""%OGM_Edit_Msg_alert020%"");" + vbCrLf
        sCheck += gTab(6) + "return;}" + vbCrLf
        '値が0～255でなかければアラートを表示
        sCheck += gTab(5) + "if(Number(listFor[j]) > 255 || Number(listFor[j]) < 0){" + vbCrLf
        sCheck += gTab(6) + "document.getElementById(strFor).focus();" + vbCrLf
        sCheck += gTab(6) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(6) + "return;}" + vbCrLf
        'IPアドレス始端が空の個数を数える
        sCheck += gTab(5) + "if(listFor[j] == """"){" + vbCrLf
        ' Counts empty octets so that a partly blank address can be refused once all four have
        ' been read.
        sCheck += gTab(6) + "emptyForCount += 1;}" + vbCrLf
        '一部が空で、IPアドレス全体が空でない場合はアラートを表示
        sCheck += gTab(5) + "if(j == 3 && emptyForCount >= 1 && emptyForCount <= j){" + vbCrLf
        ' At the last octet, 1 to 3 empty octets means a partial address, which is refused. All
        ' four empty is allowed.
        sCheck += gTab(6) + "document.getElementById(strFor).focus();" + vbCrLf
        sCheck += gTab(6) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(6) + "return;}}" + vbCrLf

        '終端IPの各オクテットを変数に格納（個の部分）
        sCheck += gTab(5) + "switch(mode){" + vbCrLf
        ' Range mode checks the end address octet by octet with the same rules as the start,
        ' including the blank and partial cases.
        sCheck += gTab(6) + "case ""RANGE"":" + vbCrLf
        sCheck += gTab(7) + "if(valTo != """"){" + vbCrLf
        sCheck += gTab(8) + "var listTo = valTo.split(""."");}" + vbCrLf
        sCheck += gTab(7) + "else{" + vbCrLf
        sCheck += gTab(8) + "var listTo = ""..."".split(""."");}" + vbCrLf
        sCheck += gTab(7) + "if(listTo.length != 4){" + vbCrLf
        sCheck += gTab(8) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(8) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(8) + "return;}" + vbCrLf
        sCheck += gTab(7) + "for(j=0; j<4; j++){" + vbCrLf
        'IPアドレス終端が空の個数を数える
        sCheck += gTab(8) + "if(Number.isInteger(Number(listTo[j])) == false" + vbCrLf
        sCheck += gTab(8) + "//&& listTo[j] != """"" + vbCrLf
        sCheck += gTab(8) + "|| (listTo[j].length > 1 " + vbCrLf
        sCheck += gTab(8) + "&& listTo[j].startsWith(""0""))" + vbCrLf
        sCheck += gTab(8) + "|| (!listTo[j].replace(/\S/g,"""").match(/\S/g)" + vbCrLf
        sCheck += gTab(8) + "&& listTo[j].replace(/\S/g,"""") != """")){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(9) + "return;}" + vbCrLf
        sCheck += gTab(8) + "if(Number(listTo[j]) > 255 || Number(listTo[j]) < 0){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(9) + "return;}" + vbCrLf
        sCheck += gTab(8) + "if(listTo[j] == """"){" + vbCrLf
        sCheck += gTab(9) + "emptyToCount += 1;}" + vbCrLf
        sCheck += gTab(8) + "if(j == 3 && emptyToCount >= 1 && emptyToCount <= j){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(9) + "return;}" + vbCrLf
        sCheck += gTab(8) + "if(parseInt(listTo[j]) - parseInt(listFor[j]) < 0){" + vbCrLf
        sCheck += gTab(9) + "exceedFlag = false;" + vbCrLf
        '始端最終オクテットと終端の最終オクテットの大小関係を判定
        sCheck += gTab(8) + "for(k=j-1; k>=0; k--){" + vbCrLf
        sCheck += gTab(9) + "if(parseInt(listTo[k]) - parseInt(listFor[k]) > 0){" + vbCrLf
        sCheck += gTab(9) + "exceedFlag = true;}}" + vbCrLf

        sCheck += gTab(8) + "if(exceedFlag == false){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert017%"");" + vbCrLf
        sCheck += gTab(9) + "return;}}}" + vbCrLf
        sCheck += gTab(8) + "break;" + vbCrLf
        sCheck += gTab(6) + "case ""MASK"":" + vbCrLf
        ' Mask mode drops the "/" and needs four non-empty octets from 0 to 255, each turned into
        ' binary text and concatenated.
        sCheck += gTab(7) + "valTo = valTo.replace(""/"","""");" + vbCrLf
        sCheck += gTab(7) + "if(valTo != """"){" + vbCrLf
        sCheck += gTab(8) + "var listTo = valTo.split(""."");}" + vbCrLf
        sCheck += gTab(7) + "else{" + vbCrLf
        sCheck += gTab(8) + "var listTo = ""..."".split(""."");}" + vbCrLf
        sCheck += gTab(7) + "if(listTo.length != 4){" + vbCrLf
        sCheck += gTab(8) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(8) + "window.alert(""%OGM_Edit_Msg_alert018%"");" + vbCrLf
        sCheck += gTab(8) + "return;}" + vbCrLf
        sCheck += gTab(7) + "for(j=0; j<4; j++){" + vbCrLf
        sCheck += gTab(8) + "if(Number.isInteger(Number(listTo[j])) == false" + vbCrLf
        sCheck += gTab(8) + "|| listTo[j] == """"" + vbCrLf
        sCheck += gTab(8) + "|| (listTo[j].length > 1 " + vbCrLf
        sCheck += gTab(8) + "&& listTo[j].startsWith(""0""))" + vbCrLf
        sCheck += gTab(8) + "|| (!listTo[j].replace(/\S/g,"""").match(/\S/g)" + vbCrLf
        sCheck += gTab(8) + "&& listTo[j].replace(/\S/g,"""") != """")){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert018%"");" + vbCrLf
        sCheck += gTab(9) + "return;}" + vbCrLf
        sCheck += gTab(8) + "if(Number(listTo[j]) > 255 || Number(listTo[j]) < 0){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert018%"");" + vbCrLf
        sCheck += gTab(9) + "return;}" + vbCrLf
        sCheck += gTab(8) + "listBin[j] = parseInt(listTo[j]).toString(2)" + vbCrLf
        sCheck += gTab(8) + "if(listBin[j].length < 8){" + vbCrLf
        sCheck += gTab(9) + "listBin[j] = listBin[j].padStart(8 - listBin[j].length,""0"");}" + vbCrLf
        sCheck += gTab(9) + "strBin = strBin + listBin[j];}" + vbCrLf
        sCheck += gTab(8) + "var cvFlag = false;" + vbCrLf
        ' A mask whose last bit is 1 is refused outright.
        sCheck += gTab(8) + "if(strBin.charAt(strBin.length - 1) == ""1""){" + vbCrLf
        sCheck += gTab(9) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(9) + "window.alert(""%OGM_Edit_Msg_alert019%"");" + vbCrLf
        sCheck += gTab(9) + "return;}" + vbCrLf
        sCheck += gTab(8) + "for(j=strBin.length - 1; j>=0; j--){" + vbCrLf
        sCheck += gTab(9) + "if(strBin.charAt(j) == ""0""){" + vbCrLf

        sCheck += gTab(10) + "if(!cvFlag){" + vbCrLf
        sCheck += gTab(11) + "continue;}" + vbCrLf
        sCheck += gTab(10) + "else{" + vbCrLf
        sCheck += gTab(11) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(11) + "window.alert(""%OGM_Edit_Msg_alert019%"");" + vbCrLf
        sCheck += gTab(11) + "return;}}" + vbCrLf
        sCheck += gTab(10) + "cvFlag = true;}" + vbCrLf
        sCheck += gTab(9) + "break;" + vbCrLf
        sCheck += gTab(6) + "case ""CIDR"":" + vbCrLf
        ' Prefix mode drops the "/" and needs a whole number with no leading zero (so "/0" is
        ' refused) and no whitespace.
        sCheck += gTab(7) + "valTo = valTo.replace(""/"","""");" + vbCrLf
        sCheck += gTab(7) + "if(Number.isInteger(Number(valTo)) == false" + vbCrLf
        sCheck += gTab(7) + "|| valTo == """"" + vbCrLf
        sCheck += gTab(7) + "|| valTo.startsWith(""0"")" + vbCrLf
        sCheck += gTab(7) + "|| (!valTo.replace(/\S/g,"""").match(/\S/g) " + vbCrLf
        sCheck += gTab(7) + "&& valTo.replace(/\S/g,"""") != """")){" + vbCrLf
        sCheck += gTab(8) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(8) + "window.alert(""%OGM_Edit_Msg_alert018%"");" + vbCrLf
        sCheck += gTab(8) + "return;}" + vbCrLf
        ' The prefix must be from 0 to 31, so "/24" passes and "/32" gets the range alert.
        sCheck += gTab(7) + "if(Number(valTo) > 31 || Number(valTo) < 0){" + vbCrLf
        sCheck += gTab(8) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(8) + "window.alert(""%OGM_Edit_Msg_alert021%"");" + vbCrLf
        sCheck += gTab(8) + "return;}" + vbCrLf
        sCheck += gTab(7) + "break;" + vbCrLf
        ' An end value that fits no mode is refused with the general format alert.
        sCheck += gTab(6) + "case ""OTHERS"":" + vbCrLf
        sCheck += gTab(7) + "document.getElementById(strTo).focus();" + vbCrLf
        sCheck += gTab(7) + "window.alert(""%OGM_Edit_Msg_alert016%"");" + vbCrLf
        sCheck += gTab(7) + "return;" + vbCrLf
        sCheck += gTab(7) + "break;}}}" + vbCrLf

        setReplace_Value("%IP_CHECK%", sCheck)

    End Sub

    Protected Sub set_PatternBunrui()
        Dim patternbunrui(1) As String
        patternbunrui = {"", ""}
        Dim patternbunrui_S As String
        Dim patternbunrui_E As String
        ' When pattern classification is on, its radios take their state from lPtnBunrui.
        ' Otherwise the block is commented out and the radio placeholders are left as they are.
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
            patternbunrui_S = ""
            patternbunrui_E = ""

            clsWebCommon.set_checked(dc_EditOGM(OGM.lPtnBunrui), patternbunrui)

            setReplace_Value("%patternbunruivalue_0%", patternbunrui(0))
            setReplace_Value("%patternbunruivalue_1%", patternbunrui(1))
        Else
            patternbunrui_S = "<!--"
            patternbunrui_E = "-->"
        End If
        setReplace_Value("%PatternBunrui_S%", patternbunrui_S)
        setReplace_Value("%PatternBunrui_E%", patternbunrui_E)
    End Sub

    Protected Sub set_BizRelate()
        'ビズリレート連携
        Dim sBizRelate_S As String = "<!--"
        Dim sBizRelate_E As String = "-->"
        Dim sBizRelateReturnURL_S As String = ""
        Dim sBizRelateReturnURL_E As String = ""

        ' This link setting is shown only when the value is exactly "1". The stored API key and
        ' return URL are HtmlEncoded into their inputs only then.
        If clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_BizRelate).Equals("1") Then
            sBizRelate_S = ""
            sBizRelate_E = ""
            setReplace_Value("%BizRelateAPIKey_VALUE%", HttpUtility.HtmlEncode(dc_EditOGM(OGM.sBizRelateAPIKey)))
            setReplace_Value("%BizRelateAPIKeyReturn_VALUE%", HttpUtility.HtmlEncode(dc_EditOGM(OGM.sBizRelateReturnURL)))
        End If
        ' The return-URL row has its own switch. It is hidden only when that setting is exactly
        ' "0", independent of the section switch above.
        If clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_BizRelateURL).Equals("0") Then
            sBizRelateReturnURL_S = "<!--"
            sBizRelateReturnURL_E = "-->"
        End If

        setReplace_Value("%BizRelate_S%", sBizRelate_S)
        setReplace_Value("%BizRelate_E%", sBizRelate_E)
        setReplace_Value("%BizRelateReturnURL_S%", sBizRelateReturnURL_S)
        setReplace_Value("%BizRelateReturnURL_E%", sBizRelateReturnURL_E)
    End Sub

    '通常申請（特例対応有）機能追加
    Protected Sub set_BELNEZA_TokureiShinsei()
        '部に「特例対応有」権限を設定しADM権限を払い出しての通常案件申請　対応
        Dim sTokurei_S As String = "<!--"
        Dim sTokurei_E As String = "-->"
        Dim itokureiValue(1) As String
        itokureiValue = {"", ""}
        Dim htmlscript As String = ""
        Dim htmlTsujyoLevel As String = ""


        '通常申請（特例対応有）フラグ(0:無効 1:有効)
        Dim iTokureiLevel As Integer = 9
        Dim iTsujyoShinseiLevel As Integer = 0
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei)=" & clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei))
        ' All the per-company work happens only when the setting is "1". Otherwise the radios stay
        ' unchecked and the init script and level list stay empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            clsWebCommon.set_checked(dc_EditOGM(OGM.iTokureiShinsei), itokureiValue)

            ' A new record starts with the related row closed (txtCloseTr(0)). Otherwise the
            ' stored iTokureiShinsei value is passed in, for example "1" gives txtCloseTr(1).
            If Me.isMode_I And Me.dc_EditOGM.Item(OGM.sOrgaID).Equals("0") Then
                '' 新規Mode
                htmlscript += "txtCloseTr(0)" + vbCrLf
            Else
                htmlscript += "txtCloseTr(" & dc_EditOGM.Item(OGM.iTokureiShinsei) & ")" + vbCrLf
            End If

            ' Only a saved record contributes a selected level, and only if it is numeric.
            ' Otherwise the value stays 0, matches no option, and the browser shows option 1.
            If Not Me.isMode_I Or Not Me.dc_EditOGM.Item(OGM.sOrgaID).Equals("0") Then
                If IsNumeric(dc_EditOGM(OGM.iTsujyoShinseiLevel)) Then
                    iTsujyoShinseiLevel = CInt(dc_EditOGM(OGM.iTsujyoShinseiLevel))
                End If
            End If

            For i As Integer = 1 To iTokureiLevel
                htmlTsujyoLevel &= gTab(11) + "<option value=""" + CStr(i) + """" & IIf(i = iTsujyoShinseiLevel, " selected", "") & ">" & i & "</option>" & vbCrLf
            Next
        End If
        setReplace_Value("%checkTokurei0%", itokureiValue(0))
        setReplace_Value("%checkTokurei1%", itokureiValue(1))

        '' 通常案件申請者が選択する承認依頼者の選択　対応
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei)=" & clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei))
        ' The same setting also decides visibility, so the section and its controls appear
        ' together.
        If (clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1")) Then
            sTokurei_S = ""
            sTokurei_E = ""
        End If
        setReplace_Value("%TOKUREI_INIT%", htmlscript)
        setReplace_Value("%TsujyoShinseiLevel_LIST%", htmlTsujyoLevel)
        setReplace_Value("%TokureiShinsei_S%", sTokurei_S)
        setReplace_Value("%TokureiShinsei_E%", sTokurei_E)
    End Sub

    ''' <summary>
    ''' 部署マスタの登録変更機能
    ''' </summary>
    Protected Sub set_BushoMaster()

        ' The department-master radios get a state only when the setting is "1". Both placeholders
        ' are always replaced, so when the block is hidden they are simply empty.
        Dim BushoMaster_S As String = "<!--"
        Dim BushoMaster_E As String = "-->"
        'デフォルト表示
        Dim ibushomater() As String = {"", ""}
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster)=" & clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster))
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
            BushoMaster_S = ""
            BushoMaster_E = ""
            clsWebCommon.set_checked(dc_EditOGM(OGM.iBushoMaster), ibushomater)
        End If
        setReplace_Value("%checkibushomaster0%", ibushomater(0))
        setReplace_Value("%checkibushomaster1%", ibushomater(1))
        setReplace_Value("%BushoMaster_S%", BushoMaster_S)
        setReplace_Value("%BushoMaster_E%", BushoMaster_E)

    End Sub

End Class
