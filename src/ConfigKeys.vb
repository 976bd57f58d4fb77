''' <summary>
''' Holds the text of setting keys as shared read-only strings, so other code can refer to a setting
''' through a field instead of retyping its key. Each value is written "Section.Name", and the text
''' before the dot is the section; the string decides this, not the field's name or prefix. The
''' class has no methods and no state beyond these fields, which are set once when the type is first
''' used and cannot be reassigned afterwards. Because they are ReadOnly rather than Const, callers
''' read the current string at run time instead of having it copied in when they compile. Some name
''' parts repeat across sections, such as HyphenToOnbiki under both Option and EditForm, and each
''' such pair is two separate entries.
''' </summary>
Public Class ConfigKeys
    ''' <summary>Online機能 ベースパス</summary>
    Public Shared ReadOnly BASE_PATH As String = "System.BasePath"
    ''' <summary>log4netのログ出力有無</summary>
    Public Shared ReadOnly LOG_OUT As String = "System.LogOut"
    ''' <summary>
    ''' The key's name part is SeparateStr, not the field's upper-case spelling, so searching for
    ''' the field name will not find the key text itself.
    ''' </summary>
    Public Shared ReadOnly SEPARATE_STR As String = "System.SeparateStr"
    ''' <summary>EXPORT ファイル拡張子</summary>
    Public Shared ReadOnly ExportExtension As String = "System.ExportExtension"
    ''' <summary>
    ''' ExportExtensionMSD and ExportExtensionMaster (next line) are separate System entries, not
    ''' values derived from ExportExtension; each key is the base key text with a suffix appended.
    ''' </summary>
    Public Shared ReadOnly ExportExtensionMSD As String = "System.ExportExtensionMSD"
    ''' <summary>
    ''' A third export-extension key beside ExportExtension and ExportExtensionMSD; the three share
    ''' only a prefix in their text.
    ''' </summary>
    Public Shared ReadOnly ExportExtensionMaster As String = "System.ExportExtensionMaster"
    ''' <summary>
    ''' 領収証PDF出力用拡張子
    ''' </summary>
    Public Shared ReadOnly ExportExtensionRRK As String = "System.ExportExtensionRRK"
    ''' <summary>
    ''' The name part starts with a lower-case i ("imageExtension"), unlike the field and most
    ''' System keys, so the key text must be used exactly as written.
    ''' </summary>
    Public Shared ReadOnly IMAGE_EXTENSION As String = "System.imageExtension"
    ''' <summary>言語リソースファイル選択キー</summary>
    Public Shared ReadOnly Resouce_Language As String = "System.lang"
    ''' <summary>PDFをいじって対応するやつのモード "frame" or ""</summary>
    Public Shared ReadOnly Mode_PDF As String = "System.mode_pdf"
    ''' <summary>Mode_PDF="frame" なら必須</summary>
    Public Shared ReadOnly PDF_Frame As String = "System.pdfFrame"
    ''' <summary>
    ''' The field is demoMode, but its key text is "System.offlineDEMOmode"; the two names do not
    ''' match, so search by the key text when matching it against configuration data.
    ''' </summary>
    Public Shared ReadOnly demoMode As String = "System.offlineDEMOmode"

    ''' <summary>
    ''' The key text repeats the field name after the section, underscore included.
    ''' </summary>
    Public Shared ReadOnly MakeUTFandPDF_ExternMode As String = "System.MakeUTFandPDF_ExternMode"
    ''' <summary>制作者用ログアウトボタンを表示するかどうか</summary>
    Public Shared ReadOnly SeisakuLogOut As String = "System.SeisakuLogOut"
    ''' <summary>他の拡張子の場合の表示を設定する</summary>
    Public Shared ReadOnly PreviewPDFHide As String = "System.PreviewPDFHide"
    ''' <summary>入力完了時session削除するかどうか</summary>
    Public Shared ReadOnly System_NotSessionDelete As String = "System.NotSessionDelete"
    ''' <summary>データ新規登録時にチェックする再利用可能文字。指定すると、それ以外は登録不可になる</summary>
    Public Shared ReadOnly System_NewHankakuCheck As String = "System.NewHankakuCheck"
    ''' <summary>データ新規登録時にreplaceするNG文字</summary>
    Public Shared ReadOnly System_NewHankakuString As String = "System.NewHankakuString"
    ''' <summary>プレビューpathを暗号化(密かに)する</summary>
    Public Shared ReadOnly System_PreviewPathEncode As String = "System.PreviewPathEncode"


    ''' <summary>PDF化する拡張子に対して入力フォームにウォーターマークを付ける場合値を設定 "0":Pdf保存のみ /"1":preview/PDF保存共に</summary>
    Public Shared ReadOnly Watermark As String = "Option.PDF_Watermark"

    ''' <summary>イメージの撮影画サイズ調整</summary>
    Public Shared ReadOnly ImageScale As String = "Option.ImageScale"

    ''' <summary>モノルビ最大文字数</summary>
    Public Shared ReadOnly NumOfMonoRubi As String = "Option.NumOfMonoRubi"
    ''' <summary>ファイル名をMD5 -> Base64 -> . -> _ に置換する処理を行う</summary>
    Public Shared ReadOnly AutoFileEncode As String = "Option.AutoFileEncode"

    ''' <summary>
    ''' The key text spells the name part "DefalutHelpOpen", which differs from the field name
    ''' DEFAULT_HELPOPEN; an entry is found under this key only if it carries that exact spelling.
    ''' </summary>
    Public Shared ReadOnly DEFAULT_HELPOPEN As String = "Option.DefalutHelpOpen"

    ''' <summary>管理者・社員マスタの社員番号の桁数</summary>
    Public Shared ReadOnly SYAINNO_LENGTH As String = "Option.SYAINNO_LENGTH"

    ''' <summary>管理者・社員マスタの氏名の最大文字数指定</summary>
    Public Shared ReadOnly NAMEMAXLEN As String = "Option.NameMaxLen"

    ''' <summary>マスタ一覧のページ内最大表示レコード数 (<= 0 : 無制限)</summary>
    Public Shared ReadOnly MASTER_PAGEMAX As String = "Option.MASTER_PAGEMAX"

    ''' <summary>
    ''' DISP_LOGINUSER and DISP_LOGINUSERFMT (next line) are two separate Option entries whose key
    ''' texts differ only by the trailing FMT.
    ''' </summary>
    Public Shared ReadOnly DISP_LOGINUSER As String = "Option.Disp_LoginUser"
    Public Shared ReadOnly DISP_LOGINUSERFMT As String = "Option.Disp_LoginUserFMT"

    ''' <summary>
    ''' Declared with no As clause, so the field is typed Object rather than String even though it
    ''' holds a string; code that needs a String gets it through conversion.
    ''' </summary>
    Public Shared ReadOnly OrderDataDownloadMode = "Option.OrderDataDownloadMode"
    ''' <summary>
    ''' Starts a run of Option keys without summaries, from RRKMakeDate through OrderListGNK; each
    ''' is an independent entry, and nothing in this class ties them together.
    ''' </summary>
    Public Shared ReadOnly RRKMakeDate As String = "Option.RRKMakeDate"
    Public Shared ReadOnly MSDExportForPro As String = "Option.MSDExportForPro"
    ''' <summary>
    ''' EditListGNK and OrderListGNK (next line) share the GNK suffix but are Option keys, not
    ''' members of the EditList or OrderList sections further down.
    ''' </summary>
    Public Shared ReadOnly EditListGNK As String = "Option.EditListGNK"
    Public Shared ReadOnly OrderListGNK As String = "Option.OrderListGNK"

    ''' <summary>
    ''' EditInputApplyPreview is an Option key; the EditInputApply section further down holds its
    ''' own, differently named entries.
    ''' </summary>
    Public Shared ReadOnly EditInputApplyPreview As String = "Option.EditInputApplyPreview"
    ''' <summary>
    ''' PreviewInputApply reverses the word order of the key on the previous line; the two are
    ''' distinct entries.
    ''' </summary>
    Public Shared ReadOnly PreviewInputApply As String = "Option.PreviewInputApply"
    ''' <summary>
    ''' ListNameFurikaeLength and ListNameFurikaeColumn (next line) are separate entries that differ
    ''' only in the last word of the name part.
    ''' </summary>
    Public Shared ReadOnly ListNameFurikaeLength As String = "Option.ListNameFurikaeLength"
    Public Shared ReadOnly ListNameFurikaeColumn As String = "Option.ListNameFurikaeColumn"
    ''' <summary>
    ''' Same name part as EditFormHyphenToOnbiki, but this key is in the Option section and that one
    ''' in EditForm, so they are two independent entries.
    ''' </summary>
    Public Shared ReadOnly HyphenToOnbiki As String = "Option.HyphenToOnbiki"
    Public Shared ReadOnly EncryptDBColumn As String = "Option.EncryptDBColumn"
    ''' <summary>
    ''' GaijiMax and RubiMax are separate Option entries; RubiMax is also distinct from
    ''' NumOfMonoRubi above and MonoRubiMaxLength in the EditForm section.
    ''' </summary>
    Public Shared ReadOnly GaijiMax As String = "Option.GaijiMax"
    Public Shared ReadOnly RubiMax As String = "Option.RubiMax"
    ''' <summary>
    ''' RRKListMax, QuotationListMax, ExportMaxCount and ImportMaxCount each name their own Option
    ''' entry; the class holds only key text, so any limit lives in the configured value, not here.
    ''' </summary>
    Public Shared ReadOnly RRKListMax As String = "Option.RRKListMax"
    Public Shared ReadOnly QuotationListMax As String = "Option.QuotationListMax"
    Public Shared ReadOnly ExportMaxCount As String = "Option.ExportMaxCount"
    Public Shared ReadOnly ImportMaxCount As String = "Option.ImportMaxCount"
    ''' <summary>
    ''' Despite the OrderList prefix in its field name, this key is in the Option section, not the
    ''' OrderList section.
    ''' </summary>
    Public Shared ReadOnly OrderListNewStr As String = "Option.OrderListNewStr"
    '領収書管理 出力用ヘッダー情報格納ファイルパス
    Public Shared ReadOnly RRK_HEADERINFO_FILEPATH As String = "Option.RrkExportHeaderInfoFilePath"
    ''' <summary>
    ''' The key text is "Option.PDFinImage"; only the case of the last word differs from the field
    ''' name PDFinIMAGE.
    ''' </summary>
    Public Shared ReadOnly PDFinIMAGE As String = "Option.PDFinImage"
    ''' <summary>
    ''' The key text is "Option.gaijipreView", with a lower-case g and an upper-case V in the
    ''' middle, unlike the field name gaijiPreview.
    ''' </summary>
    Public Shared ReadOnly gaijiPreview As String = "Option.gaijipreView"
    ''' <summary>
    ''' GaijiFolder is a separate entry from gaijiPreview above, despite the shared word.
    ''' </summary>
    Public Shared ReadOnly GaijiFolder As String = "Option.GaijiFolder"
    Public Shared ReadOnly IPRestrictions As String = "Option.IPRestrictions"
    ''' <summary>
    ''' HaisoFilter is in the Option section, not in the Haiso section that groups most Haiso keys
    ''' further down.
    ''' </summary>
    Public Shared ReadOnly HaisoFilter As String = "Option.HaisoFilter"
    Public Shared ReadOnly OrderDateIni As String = "Option.OrderDateIni"
    ''' <summary>
    ''' SignUp and SignUpURL (a few lines down) are separate Option entries; the NewUserRegist keys
    ''' between them form their own family.
    ''' </summary>
    Public Shared ReadOnly SignUp As String = "Option.SignUp"
    Public Shared ReadOnly NewUserRegist As String = "Option.NewUserRegist"
    ''' <summary>
    ''' Each NewUserRegist variant (HiddenBusho, Competence, InputKanriID) is its own entry; the
    ''' base NewUserRegist key does not contain them.
    ''' </summary>
    Public Shared ReadOnly NewUserRegistHiddenBusho As String = "Option.NewUserRegistHiddenBusho"
    Public Shared ReadOnly NewUserRegistCompetence As String = "Option.NewUserRegistCompetence"
    Public Shared ReadOnly NewUserRegistInputKanriID As String = "Option.NewUserRegistInputKanriID"
    Public Shared ReadOnly SignUpURL As String = "Option.SignUpURL"
    Public Shared ReadOnly SouhuNohinPrint As String = "Option.SouhuNohinPrint"
    Public Shared ReadOnly ExpirationDate As String = "Option.ExpirationDate"
    ''' <summary>
    ''' NotLoginRestriction, NotLoginRestDays and NotLoginDeleteDays are three separate Option
    ''' entries; the class defines no relationship between their values.
    ''' </summary>
    Public Shared ReadOnly NotLoginRestriction As String = "Option.NotLoginRestriction"
    Public Shared ReadOnly NotLoginRestDays As String = "Option.NotLoginRestDays"
    Public Shared ReadOnly NotLoginDeleteDays As String = "Option.NotLoginDeleteDays"
    '社員承認未承認各最大取得数
    Public Shared ReadOnly OrderApprovalMax As String = "Option.OrderApprovalMax"
    'サイドメニュー　領収証PDF出力の領収書単位件数 半角数字2桁で入力
    Public Shared ReadOnly MakeSideMenu_RRKCount As String = "Option.MakeSideMenu_RRKCount"

    ''' <summary>伝票管理No変更時に表示内容更新</summary>
    Public Shared ReadOnly SelectOrderNumOnChange As String = "Option.SelectOrderNumOnChange"
    ''' <summary>受付画面の表示</summary>
    Public Shared ReadOnly Acceptance As String = "Option.Acceptance"
    ''' <summary>ファイルサイズチェックの条件を追加</summary>
    Public Shared ReadOnly OmoteUraLofSizeCheck As String = "Option.OmoteUraLofSizeCheck"
    ''' <summary>プルダウン絞り込み機能</summary>
    Public Shared ReadOnly FilterEditDdl As String = "Option.FilterEditDdl"
    ''' <summary>情報入力の備考(At.Biko)をセットする</summary>
    Public Shared ReadOnly BikoHacchu_RequiredInputOrgaID As String = "Option.BikoHacchu_RequiredInputOrgaID"
    ''' <summary>QR使用時にそれぞれマスタにある"QRコード"列に項目がある並び目に値が入る</summary>
    Public Shared ReadOnly Option_QRCode As String = "Option.QRCode"
    ''' <summary>
    ''' StringCharReplace is an Option entry, unrelated by key text to System_NewHankakuString
    ''' above.
    ''' </summary>
    Public Shared ReadOnly StringCharReplace As String = "Option.StringCharReplace"
    ''' <summary>
    ''' The field carries an Option_ prefix while most Option fields here have none, so a field's
    ''' prefix does not tell which section its key is in; only the key text does.
    ''' </summary>
    Public Shared ReadOnly Option_ListSelRadioFirstLineCheck As String = "Option.ListSelRadioFirstLineCheck"
    'プルダウン絞り込み機能　"選択可能のみ表示"
    Public Shared ReadOnly FilterEditDdlSentakuOnly As String = "Option.FilterEditDdlSentakuOnly"
    ''' <summary>
    ''' EditInputApplyBikoOnFocus is in the Option section, not in the EditInputApply section
    ''' further down.
    ''' </summary>
    Public Shared ReadOnly EditInputApplyBikoOnFocus As String = "Option.EditInputApplyBikoOnFocus"

    ''' <summary>最大名刺作成部数(部単位)</summary>
    Public Shared ReadOnly MaxNumOfMeishi As String = "Client.MaxNumOfMeishi"

    ''' <summary>SelectFormでコンボボックスの指定以外で"非管理ID"にするモード </summary>
    Public Shared ReadOnly NOHIKANRIIDMODE As String = "Composition.NoHikanriIDMode"

    ''' <summary>編集画面の透かし時にメールアドレスをはみ出さないよう表示</summary>
    Public Shared ReadOnly CHANGE_EMAILSIZE As String = "EditForm.ChangeEmailSize"
    ''' <summary>表面の編集不可にする列</summary>
    Public Shared ReadOnly NOTREFERENCE_COLUMN As String = "EditForm.notReferenceColumn"
    ''' <summary>編集画面 パターン選択 "images" パスにある画像をアイコン化して表示,なし または未設定だとテキストボタンで表示</summary>
    Public Shared ReadOnly PATTERN_LIST_IMAGE As String = "EditForm.PatternListImage"
    ''' <summary>編集画面 パターン選択 画像表示部分の縦幅 デフォルト60</summary>
    Public Shared ReadOnly PATTERN_LIST_HEIGHT As String = "EditForm.PatternListHeight"
    ''' <summary>編集画面で検索する場合の検索文字列長さ</summary>
    Public Shared ReadOnly SEARCH_MAX_LENGTH As String = "EditForm.SearchMaxLength"
    ''' <summary>編集画面 文字数表示部分の列を選択 "A" - "EX" :バックグラウンドカラーが黒になるが入力項目として用いる事が出来る</summary>
    Public Shared ReadOnly WordCountColumnOmote As String = "EditForm.WordCountColumnOmote"

    ''' <summary>編集画面 文字数表示部分の列を選択 "A" - "EX" :バックグラウンドカラーが黒になるが入力項目として用いる事が出来る</summary>
    Public Shared ReadOnly WordCountColumnUra As String = "EditForm.WordCountColumnUra"

    ''' <summary>モノルビの文字長制限</summary>
    Public Shared ReadOnly MonoRubiMaxLength As String = "EditForm.MonoRubiMaxLength"

    ''' <summary>
    ''' EditForm keys without summaries; their fields use an EditForm_ prefix, while the section
    ''' itself comes from the key text.
    ''' </summary>
    Public Shared ReadOnly EditForm_showDisabledInitCheck As String = "EditForm.showDisabledInitCheck"
    ''' <summary>
    ''' EditForm_ReferenceColumn and NOTREFERENCE_COLUMN are distinct EditForm entries; this key's
    ''' name part has no "not".
    ''' </summary>
    Public Shared ReadOnly EditForm_ReferenceColumn As String = "EditForm.ReferenceColumn"
    ''' <summary>
    ''' The field name spells BushoNm1, while the key text spells "InitValueSet_OmoteBusyoNm1"; the
    ''' key text is what has to match.
    ''' </summary>
    Public Shared ReadOnly EditForm_InitValueSet_OmoteBushoNm1 As String = "EditForm.InitValueSet_OmoteBusyoNm1"
    ''' <summary>
    ''' The key text is the NOTREFERENCE_COLUMN key text with Ura appended, making it a separate
    ''' EditForm entry.
    ''' </summary>
    Public Shared ReadOnly NOTREFERENCE_COLUMN_URA As String = "EditForm.notReferenceColumnUra"
    Public Shared ReadOnly EditForm_ItemDisableNeedCheck As String = "EditForm.ItemDisableNeedCheck"
    ''' <summary>部署名,職位は社員マスタを見て補正する</summary>
    Public Shared ReadOnly EditForm_AutoAdjustNumber As String = "EditForm.AutoAdjustNumber"
    ''' <summary>編集画面で例外キーワードチェックを可動させるか</summary>
    Public Shared ReadOnly EditFormKeywordCheck As String = "EditForm.KeywordCheck"
    ''' <summary>表面登録時の初期値設定</summary>
    Public Shared ReadOnly EditFormInitValue As String = "EditForm.InitValue"

    ''' <summary>編集画面 両面パターン選択時にデフォルト端へ設定する値 "top":上端, "bottom":下端 デフォルトは"top"</summary>
    Public Shared ReadOnly EditFormInitPAPRMODERyomen As String = "EditForm.InitPAPRMODERyomen"

    ''' <summary>編集画面、登録されているデータが郵便番号を含む住所の場合、ハイフンを省き前詰にして表示する</summary>
    Public Shared ReadOnly EditFormHyphenToOnbiki As String = "EditForm.HyphenToOnbiki"

    ''' <summary>パスワードを忘れた時、本文内の冒頭部分のSUBJECT= の後ろの文字列</summary>
    Public Shared ReadOnly PASSWORD_SEND_TITLE As String = "Login.PASSWORD_SEND_TITLE"

    ''' <summary>ログインセッションタイムアウト時間(単位:秒、デフォルト秒数900,最短60秒)</summary>
    Public Shared ReadOnly SESSION_TIMEOUT As String = "Login.Session_TimeOut"

    ''' <summary>
    ''' LOGININFO_WIDTH and LOGININFO_HEIGHT (next line) are a pair of Login entries whose key texts
    ''' differ only in the last word.
    ''' </summary>
    Public Shared ReadOnly LOGININFO_WIDTH As String = "Login.LoginInfo_Width"
    Public Shared ReadOnly LOGININFO_HEIGHT As String = "Login.LoginInfo_Height"

    'メンテナンス状態フラグ(0:OFF,1:ON)
    Public Shared ReadOnly MAINTENANCE As String = "Login.Maintenance"

    ''' <summary>同時・重複ログインの制限 デフォルトは締め出し</summary>
    Public Shared ReadOnly Login_Restriction As String = "Login.Restriction"

    ''' <summary>一般ログインの同時・重複ログインの制限 デフォルトは管理者と合わせる</summary>
    Public Shared ReadOnly Login_RestrictionIppan As String = "Login.RestrictionIppan"


    ''' <summary>
    ''' Login.HiddenOrgaPass shares its name part with ForgetPass.HiddenOrgaPass further down; the
    ''' sections differ, so they are separate entries.
    ''' </summary>
    Public Shared ReadOnly Login_HiddenOrgaPass As String = "Login.HiddenOrgaPass"

    ''' <summary>バージョンアップ情報をログイン画面に出力</summary>
    Public Shared ReadOnly Login_InfoTop As String = "Login.InfoTop"

    ''' <summary>パスワード強度による使用不可チェック無効</summary>
    Public Shared ReadOnly Login_PasswordStrengthDisabled As String = "Login.PasswordStrengthDisabled"

    ''' <summary>ログインIDの大文字小文字区別をしない(主に大文字にして検索する</summary>
    Public Shared ReadOnly Login_OrgaIDUpperLowerCheck As String = "Login.OrgaIDUpperLowerCheck"

    ''' <summary>ログイン画面にID選択ボタン </summary>
    Public Shared ReadOnly LoginOrgaList As String = "Login.LoginOrgaList"

    ''' <summary>非表示ID / 今のところRRKMemoのみ</summary>
    Public Shared ReadOnly Login_LoginOrgaList_HideOrga As String = "Login.LoginOrgaList_HideOrga"
    ''' <summary>OracleDBに接続するためのDSNを設定します</summary>
    Public Shared ReadOnly DSN As String = "Database.DSN"
    ''' <summary>OracleDBへ接続する際のタイムアウト時間を設定します</summary>
    Public Shared ReadOnly CONNECTION_TIMEOUT As String = "Database.ConnectionTimeout"
    ''' <summary>OracleDBへ実行する際のコマンドタイムアウトを設定します</summary>
    Public Shared ReadOnly COMMAND_TIMEOUT As String = "Database.CommandTimeout"

    ' マスタ
    Public Shared ReadOnly DAIRI_NOTSHONIN As String = "SyainMaster.DairiNotShoninEdit"
    ''' <summary>
    ''' The field is IPPAN_REQUIRED, but the key text is the longer
    ''' "SyainMaster.IppanEmailBushoRequired".
    ''' </summary>
    Public Shared ReadOnly IPPAN_REQUIRED As String = "SyainMaster.IppanEmailBushoRequired"
    ''' <summary>承認者ごとに異なる管理ID</summary>
    Public Shared ReadOnly Shonin_KanriIDEdit As String = "SyainMaster.ShoninKanriIDEdit"
    ''' <summary>管理者用連絡列</summary>
    Public Shared ReadOnly ADM_Contact As String = "SyainMaster.Contact"
    ''' <summary>一般社員は複数管理ID登録無効</summary>
    Public Shared ReadOnly IppanDisableMultiKanriID As String = "SyainMaster.IppanDisableMultiKanriID"
    ''' <summary>一般ログインの場合は、管理画面の"WindowsID"列を合わせて表示 "A" - "EX"</summary>
    Public Shared ReadOnly WindowsID As String = "SyainMaster.WindowsID"
    ''' <summary>一般のログイン情報入力画面の"申請受け取りメール"列を非表示にする</summary>
    Public Shared ReadOnly HiddenApplyMailRecv As String = "SyainMaster.HiddenApplyMailRecv"
    ''' <summary>予算コードをマスタ管理とする特殊機能 管理画面データ表示で引き継ぐ列 "D" - "EQ"</summary>
    Public Shared ReadOnly ADM_YosanCode As String = "SyainMaster.YosanCode"
    ''' <summary>複数管理IDの登録可能数 デフォルトは6管理IDまで</summary>
    Public Shared ReadOnly ADM_MultiKanriIDSize As String = "SyainMaster.MultiKanriIDSize"
    ''' <summary>QRコード使用の場合</summary>
    Public Shared ReadOnly ADM_QRCode As String = "SyainMaster.QRCode"

    ''' <summary>QRコード取込で使用する、取り込み元データの使用項目1,2,3,... を  System.Collection.IndexOf() で検索しindexを"QR_Code_No1", "QR_Code_No2", "QR_Code_No3" ... に設定する　EN.Code = "全てタブ区切りで file_1,file_2,file_3,file_4, ..." でも設定可能</summary>
    Public Shared ReadOnly ADM_QRCodeSetCol As String = "SyainMaster.QRCodeSetCol"
    ''' <summary>ADMQRコードのModeV5対応 </summary>
    Public Shared ReadOnly ADM_QRCodeModeV5 As String = "SyainMaster.QRCodeModeV5"
    ''' <summary>ADM自動読み込み </summary>
    Public Shared ReadOnly ADM_AutoInport As String = "SyainMaster.AutoImport"
    ''' <summary>ADM自動読み込み</summary>
    Public Shared ReadOnly ADM_AutoImportPath As String = "SyainMaster.AutoImportPath"
    ''' <summary>裏仕様</summary>
    Public Shared ReadOnly ADM_UraName As String = "SyainMaster.UraName"
    ''' <summary>裏仕様</summary>
    Public Shared ReadOnly ADM_UraNameNotUraSei As String = "SyainMaster.UraNameNotUraSei"
    ''' <summary>裏仕様 org_addr3の読み込み</summary>
    Public Shared ReadOnly ADM_UraNameSetOmtAddNm3 As String = "SyainMaster.UraNameSetOmtAddNm3"

    ''' <summary>代理申請者は所属会社以外の人の管理データを保存可能に</summary>
    Public Shared ReadOnly ADM_DairiShinseiSyainMaster As String = "SyainMaster.DairiShinseiSyainMaster"

    ''' <summary>
    ''' Each Mail field holds only the name of an entry, such as "Mail.FromMailPassword", never the
    ''' server, user or password values themselves.
    ''' </summary>
    Public Shared ReadOnly SMTP As String = "Mail.SMTPServer" ' SMTPServer 
    Public Shared ReadOnly FROM_MAIL_USER As String = "Mail.FromMailUser" ' SMTPユーザー名
    Public Shared ReadOnly FROM_MAIL_PASSWORD As String = "Mail.FromMailPassword" ' SMTPパスワード
    Public Shared ReadOnly FROM_MAIL_ADDRESS As String = "Mail.FromMailAddress" ' SMTP FROM メールアドレス
    ''' <summary>
    ''' MAIL_PORT is distinct from POP3MAIL_PORT further down; each names its own Mail entry.
    ''' </summary>
    Public Shared ReadOnly MAIL_PORT As String = "Mail.Port"
    ''' <summary>FROMメールアドレスをカスタマイズ(ただし変更してもSMTP側で拒否されるため値は強制置換) 案内文は別で対応 </summary>
    Public Shared ReadOnly MAIL_FROMFIXED As String = "Mail.MailFromFixed"
    ''' <summary>
    ''' The field name spells BRFORESMTP, while the key text reads "Mail.POP3BeforeSMTPServer".
    ''' </summary>
    Public Shared ReadOnly POP3MAIL_BRFORESMTP As String = "Mail.POP3BeforeSMTPServer"
    Public Shared ReadOnly POP3MAIL_USER As String = "Mail.POP3MailUser"
    Public Shared ReadOnly POP3MAIL_Password As String = "Mail.POP3MailPassword"
    Public Shared ReadOnly POP3MAIL_PORT As String = "Mail.POP3MailPort"
    ''' <summary>
    ''' The field is spelled MAIL_SLL, but the key text is "Mail.SSL".
    ''' </summary>
    Public Shared ReadOnly MAIL_SLL As String = "Mail.SSL" 'SSLを利用するか
    ''' <summary>
    ''' The field name spells SUBUJECTTAG, while the key text is "Mail.SubjectTag"; it is also
    ''' distinct from the Saml.SubjectTag key.
    ''' </summary>
    Public Shared ReadOnly MAIL_SUBUJECTTAG As String = "Mail.SubjectTag" '件名に入れるタグ
    Public Shared ReadOnly MAIL_SENDMAXCNT As String = "Mail.SendMaxCnt"
    ''' <summary>メール注文者一覧の列数</summary>
    Public Shared ReadOnly MAIL_OrderListColumnMax As String = "Mail.OrderListColumnMax"
    ''' <summary>メール注文者一覧の表見出し行項目</summary>
    Public Shared ReadOnly MAIL_OrderListTitle As String = "Mail.OrderListTitle"
    ''' <summary>メール注文者一覧DBデータ列</summary>
    Public Shared ReadOnly MAIL_OrderListDBColumn As String = "Mail.OrderListDBColumn"

    ''' <summary>
    ''' Starts a run of Mail keys without summaries; each is an independent entry in the Mail
    ''' section.
    ''' </summary>
    Public Shared ReadOnly Mail_RejectToMode As String = "Mail.RejectToMode"
    Public Shared ReadOnly OrderMailAddBikoAhead As String = "Mail.OrderMailAddBikoAhead"
    ''' <summary>
    ''' NotSendShinseiUketsukeMail and Mail_NotSendShinseiOrderMail_Comp2 (next line) are separate
    ''' Mail entries despite their shared NotSendShinsei start.
    ''' </summary>
    Public Shared ReadOnly NotSendShinseiUketsukeMail As String = "Mail.NotSendShinseiUketsukeMail"
    Public Shared ReadOnly Mail_NotSendShinseiOrderMail_Comp2 As String = "Mail.NotSendShinseiOrderMail_Comp2"
    ''' <summary>
    ''' The field is MailBodyOrderListInsert, but the key's name part drops the Mail word:
    ''' "Mail.BodyOrderListInsert".
    ''' </summary>
    Public Shared ReadOnly MailBodyOrderListInsert As String = "Mail.BodyOrderListInsert"
    ' メール
    Public Shared ReadOnly SendApplyMailOnlyToApproversWithSameKanriID As String = "Mail.SendApplyMailOnlyToApproversWithSameKanriID"
    ''' <summary>
    ''' The key text is the previous key with AddSeisaku appended; they are two entries, and this
    ''' class does not make one depend on the other.
    ''' </summary>
    Public Shared ReadOnly SendApplyMailOnlyToApproversWithSameKanriIDAddSeisaku As String = "Mail.SendApplyMailOnlyToApproversWithSameKanriIDAddSeisaku"

    Public Shared ReadOnly SendRejectMailToSeisakuSide As String = "Mail.SendRejectMailToSeisakuSide"

    ''' <summary>
    ''' SendMailToShinseiUketsukeBoth is a Mail entry separate from NotSendShinseiUketsukeMail
    ''' above.
    ''' </summary>
    Public Shared ReadOnly SendMailToShinseiUketsukeBoth As String = "Mail.SendMailToShinseiUketsukeBoth"

    ''' <summary>
    ''' Holds the name of the Cipher entry, not key material; whatever is stored under this name is
    ''' kept in configuration, not in this class.
    ''' </summary>
    Public Shared ReadOnly CipherKey As String = "Cipher.Key"

    ''' <summary>
    ''' Another Cipher section entry, separate from Cipher.Key.
    ''' </summary>
    Public Shared ReadOnly CipherAuthoV4HashCheck As String = "Cipher.AuthoV4HashCheck"

    ''' <summary>
    ''' Starts the Haiso section keys; these fields mostly keep Haiso as a prefix, while the key
    ''' puts it before the dot.
    ''' </summary>
    Public Shared ReadOnly HaisoInputMax As String = "Haiso.HaisoInputMax"
    ''' <summary>
    ''' Same name part as ProductMaster_HaisoTypeStr further down; the sections differ, so the two
    ''' are separate entries.
    ''' </summary>
    Public Shared ReadOnly HaisoTypeStr As String = "Haiso.HaisoTypeStr" '備考入れた方がいい場合→会社名の後に '+備考欄1'

    '配送情報表示時の列
    Public Shared ReadOnly Haisoview_selhaiso As String = "Haiso.viewselhaiso" '一般でシステムおまかせを選択した時の列表示→ "備考１"等マスタ見出しにある名前を設定
    ''' <summary>
    ''' Each Haisoview_ field maps to a key "Haiso.view" plus a lower-case name, so the field prefix
    ''' becomes the section Haiso and the word view inside the key, as in "Haiso.viewhaisoName".
    ''' </summary>
    Public Shared ReadOnly Haisoview_haisoName As String = "Haiso.viewhaisoName"
    Public Shared ReadOnly Haisoview_haisoCode As String = "Haiso.viewhaisoCode"
    Public Shared ReadOnly Haisoview_sendName As String = "Haiso.viewsendName"
    Public Shared ReadOnly Haisoview_yubin As String = "Haiso.viewyubin"
    Public Shared ReadOnly Haisoview_address1 As String = "Haiso.viewaddress1"
    Public Shared ReadOnly Haisoview_address2 As String = "Haiso.viewaddress2"
    Public Shared ReadOnly Haisoview_address3 As String = "Haiso.viewaddress3"
    Public Shared ReadOnly Haisoview_tel As String = "Haiso.viewtel"
    'DLコマンドで配送情報取り込み時の列
    Public Shared ReadOnly Haisodisp_Column As String = "Haiso.dispColumn"
    ''' <summary>
    ''' HaisoRequired_Column and HaisoReadOnly_Column drop both the Haiso word and the underscore
    ''' from the name part: "Haiso.RequiredColumn" and "Haiso.ReadOnlyColumn".
    ''' </summary>
    Public Shared ReadOnly HaisoRequired_Column As String = "Haiso.RequiredColumn"
    Public Shared ReadOnly HaisoReadOnly_Column As String = "Haiso.ReadOnlyColumn"

    ''' <summary>
    ''' These two fields begin with EditInputApply_, yet their keys are in the Haiso section, not
    ''' the EditInputApply section.
    ''' </summary>
    Public Shared ReadOnly EditInputApply_DispHaisoName As String = "Haiso.EditInputApply_DispHaisoName"
    Public Shared ReadOnly EditInputApply_WhenComboSelNotSetHaisoName As String = "Haiso.EditInputApply_WhenComboSelNotSetHaisoName"
    ''' <summary>
    ''' The key text is "Haiso.RequiredSpaceCut"; the Haiso word in the field name is the section,
    ''' not part of the name part.
    ''' </summary>
    Public Shared ReadOnly HaisoRequiredSpaceCut As String = "Haiso.RequiredSpaceCut"

    '意味としては[配送先マスタに指定された配送区分を選択する]だがシステムおまかせも表示させる
    Public Shared ReadOnly SelectHaisoTypeOnHaisoMaster As String = "Haiso.SelectHaisoTypeOnHaisoMaster"
    ''' <summary>配送マスタ管理 where句に押下したボタンのタイプを追加する</summary>
    Public Shared ReadOnly HaisoMasterDispColumn As String = "Haiso.HaisoMasterDispColumn"
    ''' <summary>
    ''' HaisoYubinDictionary and HaisoYubinBangoJS (next line) are separate Haiso entries with key
    ''' texts "Haiso.YubinDictionary" and "Haiso.YubinBangoJS".
    ''' </summary>
    Public Shared ReadOnly HaisoYubinDictionary As String = "Haiso.YubinDictionary"
    Public Shared ReadOnly HaisoYubinBangoJS As String = "Haiso.YubinBangoJS"
    ''' <summary>
    ''' The key text drops the underscore from the field name: "Haiso.LimitDateEachRegist".
    ''' </summary>
    Public Shared ReadOnly Haiso_LimitDateEachRegist As String = "Haiso.LimitDateEachRegist"
    Public Shared ReadOnly Haiso_HaisoTypeExpAndExtraExp As String = "Haiso.HaisoTypeExpAndExtraExp"
    ''' <summary>編集画面に戻った時 配送先マスタの Code列(E列)の値を空値にする</summary>
    Public Shared ReadOnly EditInputApply_HaisoCodeClear As String = "Haiso.EditInputApply_HaisoCodeClear"

    '意味としては[請求マスタに指定された請求書を選択する]だがシステムおまかせも表示させる
    Public Shared ReadOnly Seikyuview_selhaiso As String = "Seikyu.viewselseikyu"

    ''' <summary>
    ''' "Seikyu.SAPUserSelectMode" is in the Seikyu section. It is a separate entry from
    ''' "Lorsara.SAPUser".
    ''' </summary>
    Public Shared ReadOnly SAPUserSelectMode As String = "Seikyu.SAPUserSelectMode"

    ''' <summary>請求書を選択 "selectable_flag列が未選択の場合"が空値かどうか, 接頭文字</summary>
    Public Shared ReadOnly seikyuCodeUnselected As String = "Seikyu.seikyuCodeUnselected"
    ''' <summary>編集画面に戻った時 請求マスタの Code列の値を空値にする</summary>
    Public Shared ReadOnly EditInputApply_seikyuCodeClear As String = "Seikyu.EditInputApply_seikyuCodeClear"
    ' 請求書
    Public Shared ReadOnly SeikyuOFF As String = "Seikyu.OFF"

    '承認者指名タイトル 日本語表記以外はWebConfigで設定 "承認者指名" はここで指定
    Public Shared ReadOnly SelectShoninTitle As String = "SelectShonin.title"
    ''' <summary>承認者選択ボタンの日本語表記以外は、WebConfigでSelectShonin.SelectShoninButtonを設定し使用しこちらは日本語の場合記入なしでよい</summary>
    Public Shared ReadOnly SelectShoninButton As String = "SelectShonin.SelectShoninButton"

    ''' <summary>
    ''' "SelectShonin.ExclusionKanriID" and "Solnero.ExclusionKanriID" share a name but are
    ''' different entries in different sections.
    ''' </summary>
    Public Shared ReadOnly ExclusionKanriID As String = "SelectShonin.ExclusionKanriID"
    ''' <summary>
    ''' ShoninMyMeishiData and ShoninMyShinseiData (next line) are separate SelectShonin entries
    ''' differing only in the middle word.
    ''' </summary>
    Public Shared ReadOnly ShoninMyMeishiData As String = "SelectShonin.ShoninMyMeishiData"
    Public Shared ReadOnly ShoninMyShinseiData As String = "SelectShonin.ShoninMyShinseiData"
    Public Shared ReadOnly LowestApprovalLevel As String = "SelectShonin.LowestApprovalLevel"
    ''' <summary>承認者選択画面を飛ばし直接リストへ</summary>
    Public Shared ReadOnly DirectJumpToApplayADMList As String = "SelectShonin.DirectJumpToApplayADMList"
    '管理注文データ作成の承認権限を注文データ全て表示可能に
    Public Shared ReadOnly SearchOrderStatusOnOrder_SearchMSD As String = "SelectShonin.SearchOrderStatusOnOrder_SearchMSD"

    ''' <summary>"承認者を指名しない時"コメントアウトされた文字</summary>
    Public Shared ReadOnly SelectShonin_CommentOutDoNotSelectShonin As String = "SelectShonin.CommentOutDoNotSelectShonin"

    ''' <summary>承認者選択時&一覧取込のチェック時OrgaID検索または特定社員検索</summary>
    Public Shared ReadOnly SelectShonin_CheckOrSearch As String = "SelectShonin.CheckOrSearch"

    ''' <summary>承認者選択画面にて、承認者と申請者の権限と同じレベルの者は置かない</summary>
    Public Shared ReadOnly SelectShonin_ShoninSyainShinseiSameLevel As String = "SelectShonin.ShoninSyainShinseiSameLevel"

    ' カレンダー
    Public Shared ReadOnly Holiday As String = "Holiday.Holiday"

    ''' <summary>セキュリティー強制用文字列</summary>
    Public Shared ReadOnly OGMPasswordSecure As String = "companyMaster.PasswordSecureLength"

    ''' <summary>新規申込でオーダー登録前にプレビュー画面に飛ぶかどうか</summary>
    Public Shared ReadOnly FirstPreview As String = "companyMaster.FirstPreview"

    ''' <summary>DB内項目にfont列を追加する場合 default文字と一致させる引数を設定</summary>
    Public Shared ReadOnly FontType As String = "companyMaster.FontType"

    ''' <summary>
    ''' The companyMaster section name begins with a lower-case c, and each of these keys carries it
    ''' exactly as written.
    ''' </summary>
    Public Shared ReadOnly InputRestrictNoEdit As String = "companyMaster.InputRestrictNoEdit"
    '編集画面注意事項等お知らせコメントカラム
    Public Shared ReadOnly CompanyMasterOshirase As String = "companyMaster.Oshirase"
    Public Shared ReadOnly OrderNumNotSort As String = "companyMaster.OrderNumNotSort"

    Public Shared ReadOnly ApprovalOnlyOwnShinsei As String = "companyMaster.ApprovalOnlyOwnShinsei"
    ''' <summary>
    ''' MSD取込時に自動的に作成するADMのパスワードに接頭文字をつける
    ''' </summary>
    Public Shared ReadOnly MSDImportNewADMPasswordPrefix As String = "companyMaster.MSDImportNewADMPasswordPrefix"

    Public Shared ReadOnly RyomenOnly As String = "companyMaster.RyomenOnly"

    ''' <summary>
    ''' EditFormCopyNew is a companyMaster entry, not an EditForm one, even though its field name
    ''' starts with EditForm.
    ''' </summary>
    Public Shared ReadOnly EditFormCopyNew As String = "companyMaster.EditFormCopyNew"
    ''' <summary>
    ''' OGMGaikinAdd shares the OGM prefix with OGMPasswordSecure; both are companyMaster keys, and
    ''' that one's name part is PasswordSecureLength rather than its field name.
    ''' </summary>
    Public Shared ReadOnly OGMGaikinAdd As String = "companyMaster.OGMGaikinAdd"

    ''' <summary>
    ''' The field name begins with Dratatia, but the key is in the companyMaster section. The
    ''' section comes only from the string, not from the field's prefix.
    ''' </summary>
    Public Shared ReadOnly DratatiaFuto As String = "companyMaster.DratatiaFuto"

    ''' <summary>
    ''' ApplyKanriID is a companyMaster entry; nothing in this class links it to the other KanriID
    ''' keys in the SelectShonin, Lorsara or Solnero sections.
    ''' </summary>
    Public Shared ReadOnly ApplyKanriID As String = "companyMaster.ApplyKanriID"
    ''' <summary>オーダー番号最低基準値 (初期登録値 000000) </summary>
    Public Shared ReadOnly DefaultOrderNum As String = "companyMaster.DefaultOrderNum"

    ''' <summary>ビジネス・リレート連携</summary>
    Public Shared ReadOnly companyMaster_BizRelate As String = "companyMaster.BizRelate"
    ''' <summary>ビジネス・リレート連携時ログアウト先リダイレクトURL</summary>
    Public Shared ReadOnly companyMaster_BizRelateURL As String = "companyMaster.BizRelateReturnURL"
    ''' <summary>一般&承認社員のログインパスワード変更可能</summary>
    Public Shared ReadOnly companyMaster_ChangePass As String = "companyMaster.ChangePass"
    ''' <summary>一般&承認社員のログインパスワード変更可能 権限ごとに設定</summary>
    Public Shared ReadOnly companyMaster_ChangePassEachCompetence As String = "companyMaster.ChangePassEachCompetence"

    ''' <summary>体験コースの現行仕組みで行われる下部2行の無効置換 "A"-"EX" ProductMasterテーブルにString_A - String_KUBA既に設置済み</summary>
    Public Shared ReadOnly DisabledGenkoColumn As String = "PatternMaster.DisabledGenkoColumn"
    ''' <summary>管理部門用の必須列設定 基準はGenkoMasterで必須に設定してあるもの</summary>
    Public Shared ReadOnly RequiredGenkoColumn As String = "PatternMaster.RequiredGenkoColumn"
    ''' <summary>パターン選択時に ProductMaster "Pattern"列とマッチさせDB内 Def_PatternData_リストテーブル を読み込む</summary>
    Public Shared ReadOnly PatternMDRT As String = "PatternMaster.PatternMDRT"
    ''' <summary>W500用仕組み</summary>
    Public Shared ReadOnly W500 As String = "PatternMaster.W500"
    ''' <summary>W500選択不可エラーメッセージ</summary>
    Public Shared ReadOnly W500ErrMsg As String = "PatternMaster.W500ErrMsg"
    ''' <summary>
    ''' W500SentakuImage is a third W500 key beside W500 and W500ErrMsg; each is a separate
    ''' PatternMaster entry.
    ''' </summary>
    Public Shared ReadOnly W500SentakuImage As String = "PatternMaster.W500SentakuImage"
    '初期化されるデータのデータ列(AAA等) 
    Public Shared ReadOnly W500DefColumn As String = "PatternMaster.W500DefColumn"
    '[編集画面]パターン選択時に選ぶパターン選択の画像一覧を選択するために保有しキーとして検索するが、存在しない場合デフォルト画像で検索。

    Public Shared ReadOnly PatternBunrui As String = "PatternMaster.PatternBunrui"
    '[パターンマスタ]デフォルトのパターンをセットする
    Public Shared ReadOnly DefaultPatternOmote As String = "PatternMaster.DefaultPatternOmote"
    ''' <summary>
    ''' DefaultPatternOmote and DefaultPatternUra are a pair of PatternMaster entries; setting one
    ''' does not set the other through this class.
    ''' </summary>
    Public Shared ReadOnly DefaultPatternUra As String = "PatternMaster.DefaultPatternUra"
    ''' <summary>RequiredGenkoColumnの役割で設定されている列の背景色を設定する (汎用性を高める)</summary>
    Public Shared ReadOnly RequiredGenkoColumnBackColor As String = "PatternMaster.RequiredGenkoColumnBackColor"

    ''' <summary>パターン選択ボックスにカテゴリー選択可能な検索ボックス追加</summary>
    Public Shared ReadOnly PatternMaster_SentakuSearch As String = "PatternMaster.SentakuSearch"

    ''' <summary>民間用</summary>
    Public Shared ReadOnly DoubleLine As String = "GenkoMaster.DoubleLine"
    ''' <summary>民間用 ptmにて処理 " System.Int32.Parse()"で数値に変換 </summary>
    Public Shared ReadOnly DoubleLinePTMColumn As String = "GenkoMaster.DoubleLinePTMColumn"
    ''' <summary>ptmと一致する値が存在した場合適用しない "PTM,ptm,PTm,pTM,pTm,Ptm,ptM"といったよう</summary>
    Public Shared ReadOnly DoubleLineExceptionPTM As String = "GenkoMaster.DoubleLineExceptionPTM"
    ''' <summary>
    ''' LogoAdd and LogoAddColumn (a few lines down) are separate GenkoMaster entries.
    ''' </summary>
    Public Shared ReadOnly LogoAdd As String = "GenkoMaster.LogoAdd"
    ''' <summary>ロゴ追加する場合の列 AA 等</summary>
    Public Shared ReadOnly LogoAddColumn As String = "GenkoMaster.LogoAddColumn"

    Public Shared ReadOnly GenkoMaster_EnforceUpSCDay As String = "GenkoMaster.EnforceUpSCDay"

    ''' <summary>
    ''' EDI and Online repeat their section name as the name part, as in "EDI.EDI"; several sections
    ''' further down follow the same pattern.
    ''' </summary>
    Public Shared ReadOnly EDI As String = "EDI.EDI"

    Public Shared ReadOnly Online As String = "Online.Online"

    ''' <summary>
    ''' The Online word appears both as the section and in the name part; this key is distinct from
    ''' Option.PDF_Watermark.
    ''' </summary>
    Public Shared ReadOnly OnlinePreviewHideWatermark As String = "Online.OnlinePreviewHideWatermark"
    ''' <summary>PBPlus連携 "true" or "false" </summary>
    Public Shared ReadOnly PBPlusConnect As String = "Online.PBPlusConnect"
    ''' <summary>PBPlus連携用 団体ID</summary>
    Public Shared ReadOnly PBPlusConnectOrgaID As String = "Online.PBPlusConnectOrgaID"

    ''' <summary>PBPlus連携用 団体Pass</summary>
    Public Shared ReadOnly PBPlusConnectOrgaPass As String = "Online.PBPlusConnectOrgaPass"

    ''' <summary>PBPlus連携用 団体URL</summary>
    Public Shared ReadOnly PBPlusConnectURL As String = "Online.PBPlusConnectURL"
    ''' <summary>SiteURL</summary>
    Public Shared ReadOnly SiteURL As String = "Online.SiteURL"
    ''' <summary>
    ''' JPGConvertEXE, JPGConvertArguments, JPGConvertRetry and JPGConvertRetryInterval are four
    ''' separate Online entries; this class keeps only their names, not any relation between them.
    ''' </summary>
    Public Shared ReadOnly JPGConvertEXE As String = "Online.JPGConvertEXE"
    Public Shared ReadOnly JPGConvertArguments As String = "Online.JPGConvertArguments"
    Public Shared ReadOnly JPGConvertRetry As String = "Online.JPGConvertRetry"
    Public Shared ReadOnly JPGConvertRetryInterval As String = "Online.JPGConvertRetryInterval"
    ''' <summary>
    ''' The PBPlusV2 keys are separate from the PBPlusConnect keys above; none of them reuses a
    ''' PBPlusConnect key text.
    ''' </summary>
    Public Shared ReadOnly PBPlusV2Connect As String = "Online.PBPlusV2Connect"
    Public Shared ReadOnly PBPlusV2ConnectExe As String = "Online.PBPlusV2ConnectExe"
    Public Shared ReadOnly PBPlusV2ConnectSiteID As String = "Online.PBPlusV2ConnectSiteID"
    Public Shared ReadOnly PBPlusV2DefGenkoID As String = "Online.PBPlusV2DefGenkoID"
    Public Shared ReadOnly PBPlusV2TargetOrgaID As String = "Online.PBPlusV2TargetOrgaID"
    ''' <summary>
    ''' The field is Online_OnlineMode and the key "Online.OnlineMode"; it is a different entry from
    ''' "Online.Online" above.
    ''' </summary>
    Public Shared ReadOnly Online_OnlineMode As String = "Online.OnlineMode"
    Public Shared ReadOnly vCard_ShiftJIS As String = "Online.vCard_ShiftJIS"

    '原稿管理用CSV取込ループ数の設定（原稿管理CSVは見出し１つと想定して作成）
    Public Shared ReadOnly GenkoCSV1Row As String = "GenkoDataManagement.GenkoCSV1Row"

    ''' <summary>
    ''' The base key "AutoInsert.AutoInsert" and its companions UraAutoSave and AddPattern are three
    ''' separate AutoInsert entries.
    ''' </summary>
    Public Shared ReadOnly AutoInsert As String = "AutoInsert.AutoInsert"
    Public Shared ReadOnly AutoInsertUraAutoSave As String = "AutoInsert.UraAutoSave"
    Public Shared ReadOnly AutoInsertAddPattern As String = "AutoInsert.AddPattern"
    ''' <summary>
    ''' AddDeliveryRecord has no Rireki prefix in its field name, but its key is in the Rireki
    ''' section with the keys that follow.
    ''' </summary>
    Public Shared ReadOnly AddDeliveryRecord As String = "Rireki.AddDeliveryRecord"
    Public Shared ReadOnly RirekiDelete As String = "Rireki.Delete"
    Public Shared ReadOnly RirekiListPrice As String = "Rireki.ListPrice"
    ''' <summary>
    ''' RirekiOrderDateSetToday and RirekiOrderDateSetDay1ToToday (next line) are separate entries;
    ''' the longer key text is not derived from this one.
    ''' </summary>
    Public Shared ReadOnly RirekiOrderDateSetToday As String = "Rireki.OrderDateSetToday"
    ''' <summary>初期値設定 配送 検索条件設定 </summary>
    Public Shared ReadOnly RirekiOrderDateSetDay1ToToday As String = "Rireki.OrderDateSetDay1ToToday"
    ''' <summary>共通会社</summary>
    Public Shared ReadOnly RirekiExceptOrgaID As String = "Rireki.ExceptOrgaID"
    Public Shared ReadOnly RirekiShinseiSyainNo As String = "Rireki.ShinseiSyainNo"
    Public Shared ReadOnly RirekiForJR As String = "Rireki.ForJR"
    Public Shared ReadOnly RirekiDisableColumn As String = "Rireki.DisableColumn"
    ''' <summary>
    ''' Another OrderDate key in the Rireki section, separate from the two OrderDateSet keys above.
    ''' </summary>
    Public Shared ReadOnly RirekiOrderDateAddTime As String = "Rireki.OrderDateAddTime"
    ''' <summary>部署コードをソートの基盤に使用する</summary>
    Public Shared ReadOnly RirekiSortBushoCode As String = "Rireki.SortBushoCode"
    ''' <summary>運送会社ソートモード</summary>
    Public Shared ReadOnly RirekiSortMoskmKaisyaNmHaiso As String = "Rireki.SortMoskmKaisyaNmHaiso"

    '履歴一覧画面に配送先名を出力する
    Public Shared ReadOnly RirekiListShowHaisoName As String = "Rireki.ListShowHaisoName"

    ''' <summary>履歴一覧でcheck_shinsei_syain_noに対し社員マスタから取得した社員名を表示するか</summary>
    Public Shared ReadOnly RirekiAddShinseiSyainName As String = "Rireki.AddShinseiSyainName"

    ''' <summary>praia_bikoをhacchuに対し検索対象に加える</summary>
    Public Shared ReadOnly AddRirekiSearchBikoHacchu As String = "Rireki.AddRirekiSearchBikoHacchu"

    '納品書通知メール受信希望者に送信する
    Public Shared ReadOnly RirekiNohinNotification As String = "Rireki.NohinNotification"


    ''' <summary>
    ''' The Rireki_Search fields map to key texts "Rireki.Search..." without the underscore; each is
    ''' its own entry.
    ''' </summary>
    Public Shared ReadOnly Rireki_SearchMoskmNum As String = "Rireki.SearchMoskmNum"
    Public Shared ReadOnly Rireki_SearchHasoLimitDate As String = "Rireki.SearchHasoLimitDate"
    Public Shared ReadOnly Rireki_SearchUketsukeTanto As String = "Rireki.SearchUketsukeTanto"
    Public Shared ReadOnly Rireki_SearchHaisoType As String = "Rireki.SearchHaisoType"
    Public Shared ReadOnly Rireki_SearchTempFile As String = "Rireki.SearchTempFile"
    Public Shared ReadOnly Rireki_SearchSentakuParts As String = "Rireki.SearchSentakuParts"
    Public Shared ReadOnly Rireki_SearchOrderBiko As String = "Rireki.SearchOrderBiko"
    ''' <summary>
    ''' The key text keeps the spelling "StatausUketsukeModeOnly" from the field name.
    ''' </summary>
    Public Shared ReadOnly Rireki_StatausUketsukeModeOnly As String = "Rireki.StatausUketsukeModeOnly"
    Public Shared ReadOnly Rireki_SearchLastPrintDate As String = "Rireki.SearchLastPrintDate"

    ''' <summary>納品書画面でTKシステムへ出力</summary>
    Public Shared ReadOnly KashikataKamoku As String = "TransferData.KashikataKamoku"

    '納品書画面でTKシステムへ出力
    Public Shared ReadOnly FukugouKeihiFurikaeKanjou_Meishi As String = "TransferData.FukugouKeihiFurikaeKanjou_Meishi"
    ''' <summary>
    ''' TransferData keys come in _Meishi and _Soryo pairs, as here and in the KarikataJob keys;
    ''' each suffix names a separate entry.
    ''' </summary>
    Public Shared ReadOnly FukugouKeihiFurikaeKanjou_Soryo As String = "TransferData.FukugouKeihiFurikaeKanjou_Soryo"
    Public Shared ReadOnly KarikataJob_Meishi As String = "TransferData.KarikataJob_Meishi"
    Public Shared ReadOnly KarikataJob_Soryo As String = "TransferData.KarikataJob_Soryo"
    ''' <summary>
    ''' Tanni is a single TransferData entry with no _Meishi or _Soryo variant.
    ''' </summary>
    Public Shared ReadOnly Tanni As String = "TransferData.Tanni"
    'パスワード変更メニュー非表示
    Public Shared ReadOnly HideChangePassword As String = "Menu.HideChangePassword"

    'サイドメニュー表示部分　会社お知らせコメント(管理コメント等)
    Public Shared ReadOnly MenuCompanyOshirase As String = "Menu.CompanyOshirase"

    ''' <summary>admOrderListと同じ列にお知らせコメントを表示</summary>
    Public Shared ReadOnly CompanyOshiraseShowBelow As String = "Menu.CompanyOshiraseShowBelow"

    'サイドメニュー表示部分　申請中表示時の「社員」列を「ユーザー」と表示否表示
    Public Shared ReadOnly LoginUserEdit As String = "Menu.LoginUserEdit"

    ''' <summary>
    ''' ShoninSyainShoninMenuHide is a Menu entry alongside HideChangePassword, CompanyOshirase and
    ''' LoginUserEdit.
    ''' </summary>
    Public Shared ReadOnly ShoninSyainShoninMenuHide As String = "Menu.ShoninSyainShoninMenuHide"

    'Orderページ検索条件の非表示
    Public Shared ReadOnly OrderSearchHiddenOrderStatus As String = "OrderSearch.HiddenOrderStatus"
    'Orderページ検索条件にて管理IDを検索する
    Public Shared ReadOnly OrderSearchKanriID As String = "OrderSearch.KanriID"

    ''' <summary>
    ''' The OrderList Hidden keys are four separate entries whose key text drops the leading
    ''' OrderList word, as in "OrderList.HiddenListBiko".
    ''' </summary>
    Public Shared ReadOnly OrderListHiddenListOrderStatus As String = "OrderList.HiddenListOrderStatus"
    Public Shared ReadOnly OrderListHiddenListShinseiSyain As String = "OrderList.HiddenListShinseiSyain"
    Public Shared ReadOnly OrderListHiddenListMoskmNum As String = "OrderList.HiddenListMoskmNum"
    Public Shared ReadOnly OrderListHiddenListBiko As String = "OrderList.HiddenListBiko"
    ''' <summary>
    ''' The field OrderListOrderBy maps to the key "OrderList.OrderBy".
    ''' </summary>
    Public Shared ReadOnly OrderListOrderBy As String = "OrderList.OrderBy"
    ''' <summary>
    ''' "OrderList.OrderListApprovalDisp" and "Welbetor.OrderListApprovalDisp" share a name but are
    ''' different entries.
    ''' </summary>
    Public Shared ReadOnly OrderListApprovalDisp As String = "OrderList.OrderListApprovalDisp"
    ''' <summary>承認(承認日)</summary>
    Public Shared ReadOnly OrderListShowApprovalDate As String = "OrderList.ShowApprovalDate"
    ''' <summary>申請(申請日)</summary>
    Public Shared ReadOnly OrderListShowShinseiDate As String = "OrderList.ShowShinseiDate"

    ''' <summary>
    ''' This key keeps EditList inside its name part as well: "EditList.HiddenEditListCheck".
    ''' </summary>
    Public Shared ReadOnly EditListHiddenEditListCheck As String = "EditList.HiddenEditListCheck"
    ''' <summary>
    ''' Shares its name part with OrderList.HiddenListOrderStatus; the sections keep the two entries
    ''' apart.
    ''' </summary>
    Public Shared ReadOnly EditListHiddenListOrderStatus As String = "EditList.HiddenListOrderStatus"
    Public Shared ReadOnly EditListShowShoninSyain As String = "EditList.ShowShoninSyain"
    ''' <summary>申請(申請日)</summary>
    Public Shared ReadOnly EditListShowShinseiDate As String = "EditList.ShowShinseiDate"
    ''' <summary>承認(承認日)</summary>
    Public Shared ReadOnly EditListShowApprovalDate As String = "EditList.ShowApprovalDate"

    '特殊イベントカレッジ用 リスト作成Order番の上部備考表記
    Public Shared ReadOnly OrderOshirase As String = "Order.Oshirase"

    ''' <summary>会社管理ID [A-Z0-9]3桁一致する社員番号(例 buy443) の場合下部に存在する社員番号をセットし読み込み</summary>
    Public Shared ReadOnly AutoInputSyainNoOnEdit_SearchMSD As String = "Order.AutoInputSyainNoOnEdit_SearchMSD"
    ''' <summary>
    ''' Despite the EditResultApply_ prefix, this key is in the Order section; the EditResultApply
    ''' section further down holds HideDetailMessage.
    ''' </summary>
    Public Shared ReadOnly EditResultApply_ShowOrderNo As String = "Order.EditResultApply_ShowOrderNo"
    ''' <summary>
    ''' EditMyDataOnly is an Order entry, distinct from MSDKanri.DelMyDataOnly and
    ''' MSDKanri.LVL1SearchMyDataOnly further down.
    ''' </summary>
    Public Shared ReadOnly EditMyDataOnly As String = "Order.EditMyDataOnly"
    Public Shared ReadOnly ResetMSDInputValue As String = "Order.ResetMSDInputValue"
    'MSD注文ページ配送DDL表示非表示
    Public Shared ReadOnly HaisoDDLHidden As String = "Order.HaisoDDLHidden"
    ''' <summary>
    ''' Order_InputTempFile and Order_InputTempFilePath (next line) are separate Order entries;
    ''' their key texts have no underscore.
    ''' </summary>
    Public Shared ReadOnly Order_InputTempFile As String = "Order.InputTempFile"
    Public Shared ReadOnly Order_InputTempFilePath As String = "Order.InputTempFilePath"
    '承認者列が複数の場合に備考欄にだしていた情報を承認者列に表示する
    Public Shared ReadOnly Order_SaveApprovalSyainWhenMultiApproval As String = "Order.SaveApprovalSyainWhenMultiApproval"
    'パスワードを忘れたページの項目個数
    Public Shared ReadOnly ForgetPassHiddenOrgaPass As String = "ForgetPass.HiddenOrgaPass"
    ''' <summary>
    ''' ForgetPassHiddenEmail and ForgetPassPasswordFixed are ForgetPass entries, like
    ''' HiddenOrgaPass above.
    ''' </summary>
    Public Shared ReadOnly ForgetPassHiddenEmail As String = "ForgetPass.HiddenEmail"
    Public Shared ReadOnly ForgetPassPasswordFixed As String = "ForgetPass.PasswordFixed"
    ''' <summary>
    ''' Declared without an As clause, so its type is Object rather than String; as with
    ''' OrderDataDownloadMode above, a caller needing a String converts it.
    ''' </summary>
    Public Shared ReadOnly ForgetPassResetEvenEmailNotRegistered = "ForgetPass.ResetEvenEmailNotRegistered"

    '作成画面の項目数
    Public Shared ReadOnly MakeSideADMMente As String = "MakeSide.ADMMente"
    ''' <summary>
    ''' One MakeSide key per Mente name part, continuing from MakeSide.ADMMente above; each is its
    ''' own entry.
    ''' </summary>
    Public Shared ReadOnly MakeSideMSDMente As String = "MakeSide.MSDMente"
    Public Shared ReadOnly MakeSidePTMMente As String = "MakeSide.PTMMente"
    Public Shared ReadOnly MakeSideADDMente As String = "MakeSide.ADDMente"
    Public Shared ReadOnly MakeSideBushoMasterMente As String = "MakeSide.BushoMasterMente"

    ''' <summary>申請画面でプレビュー画面が終わるまでチェック始めたら「確定を」をdisable</summary>
    Public Shared ReadOnly EditInputApply_ShinseiUntilCheckAllPreview As String = "EditInputApply.ShinseiUntilCheckAllPreview"

    ''' <summary>申請時のプレビューでMSD運用かどうか(デフォルトMSD運用 "false"で非MSD(ADD&MSD運用)運用</summary>
    Public Shared ReadOnly EditInputApply_ShinseiPreview As String = "EditInputApply.ShinseiPreview"

    ''' <summary>承認者選択後で承認完了になるまでチェック</summary>
    Public Shared ReadOnly EditInputApply_ShoninUntilCheckAllPreview As String = "EditInputApply.ShoninUntilCheckAllPreview"

    ''' <summary>
    ''' Here the field prefix EditInputApply_ matches the section, unlike the two Haiso-section
    ''' fields with the same prefix above.
    ''' </summary>
    Public Shared ReadOnly EditInputApply_ShinseiHaisoReset As String = "EditInputApply.ShinseiHaisoReset"

    ''' <summary>
    ''' The Msg01 and Msg02 keys are the ShinseiUntilCheckAllPreview key text with a suffix; they
    ''' are entries separate from that key.
    ''' </summary>
    Public Shared ReadOnly EditInputApply_ShinseiUntilCheckAllPreviewMsg01 As String = "EditInputApply.ShinseiUntilCheckAllPreviewMsg01" 'msg01=両面がチェックされている場合オモテとして登録してください

    Public Shared ReadOnly EditInputApply_ShinseiUntilCheckAllPreviewMsg02 As String = "EditInputApply.ShinseiUntilCheckAllPreviewMsg02"

    ''' <summary>申請画面にプレビューされる社員名の行</summary>
    Public Shared ReadOnly EditInputApply_ShinseiSyainSave As String = "EditInputApply.ShinseiSyainSave"

    ''' <summary>
    ''' The only key in the EditResultApply section; EditResultApply_ShowOrderNo belongs to Order.
    ''' </summary>
    Public Shared ReadOnly EditResultApply_HideDetailMessage As String = "EditResultApply.HideDetailMessage"

    ''' <summary>
    ''' The Fennevan section holds PTM, Product, Mode and brimelixEditInput, each a separate entry.
    ''' </summary>
    Public Shared ReadOnly FennevanPTM As String = "Fennevan.PTM"

    Public Shared ReadOnly FennevanProduct As String = "Fennevan.Product"

    Public Shared ReadOnly FennevanMode As String = "Fennevan.Mode"
    ''' <summary>
    ''' The field has no Fennevan prefix, but the key is in the Fennevan section, written
    ''' "brimelixEditInput".
    ''' </summary>
    Public Shared ReadOnly brimelixEditInput As String = "Fennevan.brimelixEditInput"

    ''' <summary>一般レコードいの登録場合import</summary>
    Public Shared ReadOnly ImportRegSplitFmt As String = "Import.Reg_Split_Fmt"
    ''' <summary>
    ''' The three Import_ADMUpload fields map to "Import.ADMUpload..." key texts; each is a separate
    ''' entry.
    ''' </summary>
    Public Shared ReadOnly Import_ADMUploadAddHeader As String = "Import.ADMUploadAddHeader"
    Public Shared ReadOnly Import_ADMUploadNotCheckDBNull As String = "Import.ADMUploadNotCheckDBNull"
    Public Shared ReadOnly Import_ADMUploadNotCheckUploadFile As String = "Import.ADMUploadNotCheckUploadFile"
    ''' <summary>ヘッダーデータ数とレコードのカラム数が一致しない場合でも、取込処理を行う</summary>
    Public Shared ReadOnly Import_NotCheckHeaderDataColumnNum As String = "Import.NotCheckHeaderDataColumnNum"

    ''' <summary>外部DBからデータを取り込み ADM SyainMaster</summary>
    Public Shared ReadOnly ExportURL As String = "Export.URL"

    '営業所マスター
    Public Shared ReadOnly KyotenMasterMode As String = "KyotenMaster.Mode"

    ''' <summary>
    ''' AddMasterSelectUseType and AddMasterSelectNonClear are the two AddMaster entries.
    ''' </summary>
    Public Shared ReadOnly AddMasterSelectUseType As String = "AddMaster.SelectUseType"
    Public Shared ReadOnly AddMasterSelectNonClear As String = "AddMaster.SelectNonClear"
    'SSO連携機能
    Public Shared ReadOnly LorsaraSSO As String = "Lorsara.SSO" 'SSO機能利用モード/システム 運用中
    ''' <summary>
    ''' The key text ends in "SSOSyainNo" with a lower-case o, while the field ends in NO.
    ''' </summary>
    Public Shared ReadOnly LorsaraSSOSyainNO As String = "Lorsara.SSOSyainNo" 'SSO機能ヘッダー条件 運用中
    ''' <summary>
    ''' "Lorsara.SSOMode" is a separate entry from "Lorsara.SSO" above.
    ''' </summary>
    Public Shared ReadOnly LorsaraSSOMode As String = "Lorsara.SSOMode"
    ''' <summary>
    ''' The field is LorsaraSSOServerVariables, but the key text is
    ''' "Lorsara.SSOModeServerVariables".
    ''' </summary>
    Public Shared ReadOnly LorsaraSSOServerVariables As String = "Lorsara.SSOModeServerVariables" 'SSOmode利用のためのServerVariables条件 運用中
    ''' <summary>一般社員用検索条件追加</summary>
    Public Shared ReadOnly Lorsara_ShoninSyainLevel1_RirekiSearchMyselfOnly As String = "Lorsara.ShoninSyainLevel1_RirekiSearchMyselfOnly"
    ''' <summary>
    ''' This MSD key pairs with the Rireki key above, and each is its own entry in the Lorsara
    ''' section.
    ''' </summary>
    Public Shared ReadOnly Lorsara_ShoninSyainLevel1_MSDSearchMyselfOnly As String = "Lorsara.ShoninSyainLevel1_MSDSearchMyselfOnly"
    ''' <summary>一般の承認者は更に原稿データ管理へと進む場合に管理データリストへとんでいく</summary>
    Public Shared ReadOnly Lorsara_ShoninSyainLevel2_DirectJumpToOrderList As String = "Lorsara.ShoninSyainLevel2_DirectJumpToOrderList"


    Public Shared ReadOnly LorsaraSAPUser As String = "Lorsara.SAPUser"
    Public Shared ReadOnly LorsaraRRKStatus As String = "Lorsara.RRKStatus"

    ''' <summary>検索用見出しに対して指定する管理IDを対象外とする</summary>
    Public Shared ReadOnly LorsaraMSDSearchExcludeKanriID As String = "Lorsara.MSDSearchExcludeKanriID"

    ''' <summary>
    ''' DelMyDataOnly has no MSDKanri prefix in its field name, but its key is in the MSDKanri
    ''' section.
    ''' </summary>
    Public Shared ReadOnly DelMyDataOnly As String = "MSDKanri.DelMyDataOnly"
    Public Shared ReadOnly MSDDelLVL2NoKanri As String = "MSDKanri.MSDDelLVL2NoKanri"
    Public Shared ReadOnly LVL1SearchMyDataOnly As String = "MSDKanri.LVL1SearchMyDataOnly"
    ''' <summary>
    ''' The field keeps an underscore that the key text "MSDKanri.DairiImportOnly" does not have.
    ''' </summary>
    Public Shared ReadOnly MSDKanri_DairiImportOnly As String = "MSDKanri.DairiImportOnly"
    'Admの新規データ作成画面でMSDもあらかじめ作成
    Public Shared ReadOnly ADMNewAddLink As String = "OfficeCodeAddMaster.ADMNewAddLink"

    '編集画面で注文データを変更する機能
    Public Shared ReadOnly EditChangeSyain As String = "EditChangeSyain.EditChangeSyain"

    ''' <summary>
    ''' Starts the Welbetor section keys.
    ''' </summary>
    Public Shared ReadOnly Welbetor_LocationInput As String = "Welbetor.LocationInput"
    ''' <summary>
    ''' "Welbetor.SelectShonin" is in the Welbetor section and is not part of the SelectShonin
    ''' section above.
    ''' </summary>
    Public Shared ReadOnly Welbetor_SelectShonin As String = "Welbetor.SelectShonin"
    Public Shared ReadOnly Welbetor_OrderListApprovalDisp As String = "Welbetor.OrderListApprovalDisp"

    ''' <summary>
    ''' Each MakeInputForm field is MakeInputForm_ plus the exact name part of its key, including
    ''' checkCode with its lower-case c.
    ''' </summary>
    Public Shared ReadOnly MakeInputForm_checkCode As String = "MakeInputForm.checkCode"
    Public Shared ReadOnly MakeInputForm_HankakuCheckAlphabetNumberSymbol As String = "MakeInputForm.HankakuCheckAlphabetNumberSymbol"
    Public Shared ReadOnly MakeInputForm_AlertOnFocus As String = "MakeInputForm.AlertOnFocus"
    Public Shared ReadOnly MakeInputForm_AddGenkoType As String = "MakeInputForm.AddGenkoType"

    ''' <summary>商品マスタにて価格を非表示にする</summary>
    Public Shared ReadOnly ProductMaster_NotShowPrice As String = "ProductMaster.NotShowPrice"
    ''' <summary>商品マスタにて配送・請求区分を設定する</summary>
    Public Shared ReadOnly ProductMaster_HaisoType As String = "ProductMaster.HaisoType"
    ''' <summary>
    ''' Shares the name part HaisoTypeStr with the Haiso section key; this one is under
    ''' ProductMaster.
    ''' </summary>
    Public Shared ReadOnly ProductMaster_HaisoTypeStr As String = "ProductMaster.HaisoTypeStr"

    ''' <summary>ME関連</summary>
    Public Shared ReadOnly DratatiaAgency As String = "Dratatia.DratatiaAgency"
    ''' <summary>
    ''' DratatiaAgency_ShareCode and the numbered Col keys repeat DratatiaAgency inside the name
    ''' part, as in "Dratatia.DratatiaAgency_Col1".
    ''' </summary>
    Public Shared ReadOnly DratatiaAgency_ShareCode As String = "Dratatia.DratatiaAgency_ShareCode"
    Public Shared ReadOnly DratatiaAgency_Col1 As String = "Dratatia.DratatiaAgency_Col1"
    Public Shared ReadOnly DratatiaAgency_Col2 As String = "Dratatia.DratatiaAgency_Col2"
    Public Shared ReadOnly DratatiaAgency_Col3 As String = "Dratatia.DratatiaAgency_Col3"
    Public Shared ReadOnly DratatiaAgency_Col4 As String = "Dratatia.DratatiaAgency_Col4"
    Public Shared ReadOnly DratatiaAgency_Col5 As String = "Dratatia.DratatiaAgency_Col5"
    ''' <summary>
    ''' Col6 is the last numbered column key; the class defines no Col7.
    ''' </summary>
    Public Shared ReadOnly DratatiaAgency_Col6 As String = "Dratatia.DratatiaAgency_Col6"

    ''' <summary>請求DB</summary>
    Public Shared ReadOnly DratatiaSupplyBilling As String = "Dratatia.SupplyBilling"

    ''' <summary>承認者指定した後、さらに一般または管理者に戻す</summary>
    Public Shared ReadOnly DratatiaShoninShitei As String = "Dratatia.ShoninShitei"

    '一般社員用作成リスト(社員のリスト全員)
    Public Shared ReadOnly DratatiaDirectOrderIppanOrg As String = "Dratatia.DirectOrderIppanOrg"
    ''' <summary>
    ''' DratatiaADMNewAndMSDIns is a Dratatia entry, separate from ADMNewAddLink in the
    ''' OfficeCodeAddMaster section.
    ''' </summary>
    Public Shared ReadOnly DratatiaADMNewAndMSDIns As String = "Dratatia.ADMNewAndMSDIns"

    '品物選択でチェックボックスまたは検索で選択
    Public Shared ReadOnly DratatiaSelectShohin_CheckOrSearch As String = "Dratatia.SelectShohin_CheckOrSearch"

    ''' <summary>
    ''' MYPlus field names drop the dot, as MYPlusKyotenMaster does for "MYPlus.KyotenMaster"; that
    ''' key is separate from KyotenMaster.Mode.
    ''' </summary>
    Public Shared ReadOnly MYPlusKyotenMaster As String = "MYPlus.KyotenMaster"
    Public Shared ReadOnly MYPlusHiyoFutan As String = "MYPlus.HiyoFutan"
    Public Shared ReadOnly MYPlusMobile As String = "MYPlus.Mobile"
    ''' <summary>
    ''' MYPlus.LINEID and BI.LINEID are separate entries in different sections.
    ''' </summary>
    Public Shared ReadOnly MYPlusLINEID As String = "MYPlus.LINEID"
    'パーツ選択項目権限除外
    Public Shared ReadOnly MYPlusSelectPartsPermission As String = "MYPlus.SelectPartsPermission"
    ''' <summary>
    ''' MYPlusSeikyuCSV and MYPlusSeikyuCSVCharCode (next line) are separate entries; the second is
    ''' the first key text with CharCode appended.
    ''' </summary>
    Public Shared ReadOnly MYPlusSeikyuCSV As String = "MYPlus.SeikyuCSV"
    Public Shared ReadOnly MYPlusSeikyuCSVCharCode As String = "MYPlus.SeikyuCSVCharCode"
    Public Shared ReadOnly MYPlusSeikyuType As String = "MYPlus.SeikyuType"

    ''' <summary>検収をもとに作成する費用コードの限界指定</summary>
    Public Shared ReadOnly MelrevanHiyoCode As String = "Melrevan.HiyoCode"
    ''' <summary>SEIKYU mode</summary>
    Public Shared ReadOnly MelrevanSeikyuExport As String = "Melrevan.SeikyuExport"
    ''' <summary>勘定科目 備考名刺での特殊処理</summary>
    Public Shared ReadOnly MelrevanKanjoKamokuCode As String = "Melrevan.KanjoKamokuCode"

    ''' <summary>P160</summary>
    Public Shared ReadOnly IppanSyainSelectApplyFlow As String = "Norrarix.IppanSyainSelectApplyFlow"
    ''' <summary>
    ''' The field has no Norrarix prefix, but the key is in the Norrarix section, as is
    ''' IppanSyainSelectApplyFlow above.
    ''' </summary>
    Public Shared ReadOnly OrderDateFurikae As String = "Norrarix.OrderDateFurikae"
    ''' <summary>
    ''' Norrarix keys whose field names carry the Norrarix prefix, unlike OrderDateFurikae and
    ''' IppanSyainSelectApplyFlow above.
    ''' </summary>
    Public Shared ReadOnly NorrarixOrderSearchStatus As String = "Norrarix.OrderSearchStatus"
    Public Shared ReadOnly NorrarixHaisoSelect As String = "Norrarix.HaisoSelect"
    ''' <summary>
    ''' "Norrarix.HaisoSelectType" is a separate entry from "Norrarix.HaisoSelect".
    ''' </summary>
    Public Shared ReadOnly NorrarixHaisoSelectType As String = "Norrarix.HaisoSelectType"
    ''' <summary>カンボジア,タイ</summary>
    Public Shared ReadOnly NorrarixDeliveryType1 As String = "Norrarix.DeliveryType1"
    ''' <summary>MVC海外本店</summary>
    Public Shared ReadOnly NorrarixDeliveryType2 As String = "Norrarix.DeliveryType2"
    ''' <summary>インドネシア,中国,台湾</summary>
    Public Shared ReadOnly NorrarixDeliveryType3 As String = "Norrarix.DeliveryType3"
    ''' <summary>KVC海外本店</summary>
    Public Shared ReadOnly NorrarixDeliveryType4 As String = "Norrarix.DeliveryType4"

    ''' <summary>
    ''' NorrarixSeikyu is separate from the Seikyu section keys such as Seikyu.OFF.
    ''' </summary>
    Public Shared ReadOnly NorrarixSeikyu As String = "Norrarix.Seikyu"

    'SAML連携機能
    Public Shared ReadOnly Saml_JumpUrl As String = "Saml.JumpUrl" 'メールリンク接続先URL
    ''' <summary>
    ''' Every Saml field maps "Saml_X" to "Saml.X", so the field name after the prefix equals the
    ''' key's name part through the end of this run.
    ''' </summary>
    Public Shared ReadOnly Saml_OrgaID As String = "Saml.OrgaID" 'ログインID
    Public Shared ReadOnly Saml_OrgaPass As String = "Saml.OrgaPass" 'ログインPASS
    ''' <summary>
    ''' Saml.VerifyIssuer, Saml.VerifyX509Certificate and Saml.VerifyExpirationDate are three
    ''' separate entries.
    ''' </summary>
    Public Shared ReadOnly Saml_VerifyIssuer As String = "Saml.VerifyIssuer" '署名検証(issuer)
    Public Shared ReadOnly Saml_VerifyX509Certificate As String = "Saml.VerifyX509Certificate" '署名検証(X509certificate)
    Public Shared ReadOnly Saml_VerifyExpirationDate As String = "Saml.VerifyExpirationDate" '署名検証(有効期間)
    Public Shared ReadOnly Saml_SubjectTag As String = "Saml.SubjectTag" 'SAMLデータ内　Subjectタグ名
    Public Shared ReadOnly Saml_NameIDTag As String = "Saml.NameIDTag" 'SAMLデータ内　NameIDタグ名
    Public Shared ReadOnly Saml_IssuerTag As String = "Saml.IssuerTag" 'SAMLデータ内　発行者タグ名
    Public Shared ReadOnly Saml_AssertionTag As String = "Saml.AssertionTag" 'SAMLデータ内　Assertionタグ名
    Public Shared ReadOnly Saml_SignatureTag As String = "Saml.SignatureTag" 'SAMLデータ内　署名タグ名
    Public Shared ReadOnly Saml_SignatureValueTag As String = "Saml.SignatureValueTag" 'SAMLデータ内　署名値タグ名
    Public Shared ReadOnly Saml_X509DataTag As String = "Saml.X509DataTag" 'SAMLデータ内　X509データタグ名
    Public Shared ReadOnly Saml_X509CertificateTag As String = "Saml.X509CertificateTag" 'SAMLデータ内　X509証明書タグ名
    Public Shared ReadOnly Saml_SubjectConfirmationDataTag As String = "Saml.SubjectConfirmationDataTag" 'SAMLデータ内　SCD(SubjectConfirmationData)タグ名
    Public Shared ReadOnly Saml_SubjectRecipientTag As String = "Saml.SubjectRecipientTag" 'SAMLデータ内　SCのRecipientタグ名
    Public Shared ReadOnly Saml_ConditionsTag As String = "Saml.ConditionsTag" 'SAMLデータ内　条件タグ名
    Public Shared ReadOnly Saml_ConditionsNotBeforeTag As String = "Saml.ConditionsNotBeforeTag" 'SAMLデータ内　条件のNotBeforeタグ名
    Public Shared ReadOnly Saml_ConditionsNotOnOrAfterTag As String = "Saml.ConditionsNotOnOrAfterTag" 'SAMLデータ内　条件のNotOnOrAfterタグ名
    Public Shared ReadOnly Saml_AuthnStatementTag As String = "Saml.AuthnStatementTag" 'SAMLデータ内　AuthnStatementのタグ名
    Public Shared ReadOnly Saml_SessionIndexTag As String = "Saml.SessionIndexTag" 'SAMLデータ内　AuthnStatementのSessionIndexタグ名
    ''' <summary>
    ''' Saml_WindowsIDMode and SyainMaster.WindowsID are separate entries in different sections.
    ''' </summary>
    Public Shared ReadOnly Saml_WindowsIDMode As String = "Saml.WindowsIDMode" 'windowsIDモード
    Public Shared ReadOnly Saml_EmailMode As String = "Saml.EmailMode" 'WebEMailモード
    ''' <summary>
    ''' Saml.SLO and the SLO_ keys after it are separate entries; none of the SLO_ ones takes a
    ''' value from Saml.SLO through this class.
    ''' </summary>
    Public Shared ReadOnly Saml_SLO As String = "Saml.SLO" 'SAML XML データSingleLogOut使用
    Public Shared ReadOnly Saml_SLO_RequestURL As String = "Saml.SLO_RequestURL" 'SAML XML データSingleLogOutの時のSLOリクエストURL
    Public Shared ReadOnly Saml_SLO_RequestURL_Destination As String = "Saml.SLO_RequestURL_Destination" 'SAML XML データSingleLogOutの時のSLOリクエストURLのDestination
    Public Shared ReadOnly Saml_SLO_Issuer As String = "Saml.SLO_Issuer" 'SAML XML データSingleLogOutの時のIssuer
    Public Shared ReadOnly Saml_SLO_SigAlg As String = "Saml.SLO_SigAlg" 'SAML XML データSingleLogOutの時のsigalg
    Public Shared ReadOnly Saml_SLO_Signature As String = "Saml.SLO_Signature" 'SAML XML データSingleLogOutの時のsignature
    Public Shared ReadOnly Saml_Type As String = "Saml.Type" 'SAMLの種類
    Public Shared ReadOnly Saml_LoginUrl As String = "Saml.LoginUrl" 'SamlFreeの時のLoginUrl
    Public Shared ReadOnly Saml_LoginTitle As String = "Saml.LoginTitle" 'SamlFreeの時のLoginTitle
    Public Shared ReadOnly Saml_SAMLRequestValue As String = "Saml.SAMLRequestValue" 'SAMLAuthNRequestの時のSAMLRequestキーのValue

    ''' <summary>
    ''' Each Solnero field is Solnero_ plus the key's name part, the same pattern as the Saml run.
    ''' </summary>
    Public Shared ReadOnly Solnero_ADMExpansion As String = "Solnero.ADMExpansion" '拡張項目
    Public Shared ReadOnly Solnero_ImportHeaderWith As String = "Solnero.ImportHeaderWith" '一括取込での拡張項目はファイルに含まれず、拡張項目の値はここで設定する（カンマ区切り）
    Public Shared ReadOnly Solnero_ImportDefOrgaID As String = "Solnero.ImportDefOrgaID" '一括取込用ログインID、ここで設定する
    Public Shared ReadOnly Solnero_ImportDefPassword As String = "Solnero.ImportDefPassword" '一括取込用パスワード、ここで設定する
    Public Shared ReadOnly Solnero_ImportDefCompetence As String = "Solnero.ImportDefCompetence" '権限（例：ippan）
    Public Shared ReadOnly Solnero_ImportDefRecvAplyMail As String = "Solnero.ImportDefRecvAplyMail" '申請受信メール
    Public Shared ReadOnly Solnero_ImportDefApproval As String = "Solnero.ImportDefApproval" '承認者の権限に対するOK値(各社により選択式等が異なる為　カンマ区切りで複数可) 例:1,2,3,4,5
    Public Shared ReadOnly Solnero_SetADMtoMSD As String = "Solnero.SetADMtoMSD" 'MSD注文からのADM自動生成
    Public Shared ReadOnly Solnero_SetADMtoMSD_NullOverWrite As String = "Solnero.SetADMtoMSD_NullOverWrite" 'MSDにて項目が空の場合、ADMから上書きしない
    ''' <summary>
    ''' "Solnero.ExclusionKanriID" is distinct from "SelectShonin.ExclusionKanriID".
    ''' </summary>
    Public Shared ReadOnly Solnero_ExclusionKanriID As String = "Solnero.ExclusionKanriID" '除外管理ID(カンマ区切り)
    ''' <summary>
    ''' The field and key both spell ReturnBusyo, matching each other exactly after the section.
    ''' </summary>
    Public Shared ReadOnly Solnero_ReturnBusyo As String = "Solnero.ReturnBusyo" '部署Import時の返却情報

    '在庫管理用帳票
    Public Shared ReadOnly RennotecLife_Payment As String = "RennotecLife.Payment" '支給品ボタン
    ''' <summary>
    ''' "RennotecLife.PaymentMaster" is a separate entry from "RennotecLife.Payment".
    ''' </summary>
    Public Shared ReadOnly RennotecLife_PaymentMaster As String = "RennotecLife.PaymentMaster" '支給品マスタへの追加を許可

    '特例申請 審議
    Public Shared ReadOnly BELNEZA_TokureiShinsei As String = "BELNEZA.TokureiShinsei"
    '管理ロゴ検索 審議
    Public Shared ReadOnly BELNEZA_LogoSearch As String = "BELNEZA.LogoSEarch"


    'BushoMaster
    '部署マスタ管理者（権限3）トップメニュー表示　有り無し
    Public Shared ReadOnly BushoMaster_BushoMaster As String = "BushoMaster.BushoMaster"
    ''' <summary>
    ''' BushoMaster_Edit_SearchTargetStr and BushoMaster_Edit_SearchStr (next line) are separate
    ''' entries, and their key texts keep the Edit_ underscore.
    ''' </summary>
    Public Shared ReadOnly BushoMaster_Edit_SearchTargetStr As String = "BushoMaster.Edit_SearchTargetStr"
    Public Shared ReadOnly BushoMaster_Edit_SearchStr As String = "BushoMaster.Edit_SearchStr"
    '部署マスタ登録の項目番号
    Public Shared ReadOnly BushoMaster_Column As String = "BushoMaster.Column"
    '部署マスタの裏面を　「背景透明なかっこ - 背景透明なかっこ」　と設定
    Public Shared ReadOnly BushoMaster_Uramen As String = "BushoMaster.Uramen"

    'QRコード MARGIN値
    ''' <summary>QRコードのマージンをここで設定する</summary>
    Public Shared ReadOnly QR_Margin As String = "QR.Margin"

    ' LINEID

    Public Shared ReadOnly BI_LINEID As String = "BI.LINEID"
    ''' <summary>BI Move Order LINEIDがID入力の代わりに(LINEID取得)が入力されたら翻訳</summary>
    Public Shared ReadOnly BI_LINEID_SetRRKColumn As String = "BI.LINEID_SetRRKColumn"

    '請求経費データEXPORT
    Public Shared ReadOnly SeikyuExp As String = "SeikyuExp.SeikyuExp"
    '消費税率
    Public Shared ReadOnly Tax As String = "SeikyuExp.Tax"
    '請求経費データEXPORT 単価(片面)
    Public Shared ReadOnly SeikyuExpPriceKatamen As String = "SeikyuExp.PriceKatamen"
    '請求経費データEXPORT 単価(両面)
    Public Shared ReadOnly SeikyuExpPriceRyomen As String = "SeikyuExp.PriceRyomen"

End Class
