' Builds the menu page's HTML by filling placeholders in one of two templates, chosen by who is
' logged in. mainProc may first clear the session, depending on two settings. It then uses
' MenuMakeSide.html when the ADM organization id is "0" and MenuOrderSystem.html otherwise, and
' calls that branch's set_ methods. Each set_ method reads clsSettingXML settings, the login
' dictionaries and the numeric competence level, then either stores one menu entry built by
' set_Title in a protected field, or stores "<!--" and "-->" in a start/end pair to comment a
' template block out; a few call setReplace_Value directly. MenuReplace then writes every field
' into its %NAME% placeholder, so all set_ calls must come first, and MenuBackReplace runs last to
' fill the back-link placeholder.
Imports System.DirectoryServices

Public Class MenuOrderSystem
    Inherits Master_PageBase

    ''' <summary>
    ''' Each menu field starts empty, so a set_ method that returns early, or that the current
    ''' branch never calls, leaves its placeholder replaced by nothing and the entry hidden.
    ''' </summary>
    Protected MENUINFO As String = String.Empty
    Protected EDIT As String = String.Empty
    Protected ORDER As String = String.Empty
    Protected RIREKIKANRI As String = String.Empty
    Protected DELMEISHI As String = String.Empty
    Protected SYAINMASTER As String = String.Empty
    Protected ADM_NEWADD_LINK_MASTER As String = String.Empty
    Protected PATTERNMASTER As String = String.Empty
    Protected ADDMASTER As String = String.Empty
    Protected GENKOMASTER As String = String.Empty
    Protected KYOTENMASTER As String = String.Empty
    Protected ITEMCHG As String = String.Empty
    Protected PRODUCTMASTER As String = String.Empty
    Protected AUTOINSERT As String = String.Empty
    Protected KIGAWARI As String = String.Empty
    Protected CHNGPASSWORD As String = String.Empty
    ''' <summary>
    ''' The _S/_E pairs wrap a template block: "&lt;!--" and "--&gt;" comment it out, while empty
    ''' strings leave it visible.
    ''' </summary>
    Protected HOLIDAY_S As String = String.Empty
    Protected HOLIDAY_E As String = String.Empty
    ''' <summary>
    ''' Holds the order-count box built by set_RRKCountProc, or stays empty when no starting row
    ''' number is configured.
    ''' </summary>
    Protected RRK_COUNT As String = String.Empty
    Protected LOGINUSEREDIT As String = String.Empty
    Protected OFFICECODEADDMASTER As String = String.Empty
    Protected EDITCHANGESYAIN As String = String.Empty
    Protected DAIRIMASTER As String = String.Empty
    Protected MYKYOTENMASTER As String = String.Empty
    Protected SELECTPARTSPERMISSION As String = String.Empty
    Protected PaymentMaster As String = String.Empty
    Protected SEIKYU_S As String = String.Empty
    Protected SEIKYU_E As String = String.Empty
    Protected ADM_S As String = String.Empty
    Protected ADM_E As String = String.Empty
    Protected MSD_S As String = String.Empty
    Protected MSD_E As String = String.Empty
    Protected PTM_S As String = String.Empty
    Protected PTM_E As String = String.Empty
    Protected ADD_S As String = String.Empty
    Protected ADD_E As String = String.Empty
    Protected Delivered_S As String = String.Empty
    Protected Delivered_E As String = String.Empty
    Protected SAPUser_S As String = String.Empty
    Protected SAPUser_E As String = String.Empty
    '/**
    ' * メイン処理
    ' * */
    Public Overrides Sub mainProc()

        ' Session.RemoveAll runs only when AddDeliveryRecord is not "1" and
        ' System_NotSessionDelete is not "1"; when AddDeliveryRecord is "1" the session is kept
        ' and the second setting is never read.
        If _
         (clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") = True) Then
            '20210401 過去コードを流用（そのコードにてStop=True時にまでセッションが消える件の修正）

        Else
            If _
             (clsSettingXML._dcXMLValue(ConfigKeys.System_NotSessionDelete).Equals("1") = False) Then
                clsLog.Debug("セッション削除 Session.RemoveAll", Nothing)
                Session.RemoveAll()
            End If
        End If

        '/////////////////////////
        'メニュー表示権限チェック
        checkMemu()

        '/////////////////////////
        'メニュー表示
        If dc_loginADM(ADM.sOrgaID).Equals("0") Then
            '//////////////////////////////////////////////////////
            'ADMでログインした場合　会社選択画面表示メニュー反映
            '//////////////////////////////////////////////////////

            'HTMLファイル決定
            HTMLFileName = "MenuMakeSide.html"


            '休日管理 
            set_HOLIDAYProc()

            'RRK検索
            set_RRKCountProc()

            'よく使う請求管理
            set_SeikyuProc()

            'ADM
            set_ADMProc_MakeSide()

            'MSD
            set_MSDProc_MakeSide()

            'PTM
            set_PTMProc_MakeSide()

            'ADD
            set_ADDProc_MakeSide()

            '3_検収管理
            set_Delivered_MakeSide()

            'SAPユーザー管理
            set_SAPUserProc_MakeSide()

            '個人アップロード設定
            set_SyainUpload()
        Else
            '//////////////////////////////////////////////////////
            'OGMでログインした場合　通常メニュー反映
            '//////////////////////////////////////////////////////

            'HTMLファイル決定
            HTMLFileName = "MenuOrderSystem.html"

            'お知らせ
            set_MenuInfo()

            '修正変更検索
            set_EditProc()

            '注文検索
            set_OrderProc()

            '　メニュー追加
            '履歴管理
            set_RirekiProc()


            'MSD
            'only PC
            set_MSDProc()

            'ADM
            'only PC
            set_ADMProc()

            '部課コードビル名追加マスタ
            set_OfficeCodeAddProc()

            'PTM
            'only PC
            set_PTMProc()

            'ADD
            'only PC
            set_ADDProc()

            '商品マスタ
            'only PC
            set_ProductProc()

            '注文履歴自動入力マスタ
            'only PC
            set_AutoInsertProc()

            'ログインユーザ情報
            'only PC
            set_LoginUserEditProc()

            'パスワード変更
            set_ChangePass()

            '商品変更   
            'only PC
            set_ItemChange()

            '貴中差し替え
            'only PC
            set_Kigawari()

            '見積書作成
            'only PC
            set_QuotationTableProc()

            '拠点マスタ
            '取込の便利代行バージョン ONOFF識別は　拠点マスタACSV設定セル
            '※ONOFF識別は、拠点マスタ設定項目数で行っている
            ''only PC
            set_KyotenMasterProc()

            '  メニュー追加：変更者情報入力差し込み機能追加　EditChangeSyain　2018_0801
            'only PC
            'MY便利システムVer
            'のみ
            set_EditChangeSyainProc()

            '  メニュー追加：代理店マスタ管理
            'only PC
            'MY便利システムVer
            'のみ
            set_DairiProc()

            '  メニュー追加：拠点マスタ管理
            'only PC
            'MY便利システムVer
            'のみ
            set_MYPlusKyotenMaster()

            '  メニュー追加：ロゴ選択許可リスト管理
            'only PC
            'MY便利システムVer
            'のみ
            set_MYPlusSelectPartsPermission()

            '  メニュー追加：部署マスタ管理
            set_BushoMaster()

            'only PC
            'MY便利システムVer
            'のみ
            '決済番号制限マスタ:2020_0623
            set_PaymentMaster()

        End If

        'メニュー非表示制御
        MenuReplace()
        ' Runs after MenuReplace in both branches and always replaces its own placeholder, with an
        ' empty string when no back link applies.
        MenuBackReplace() '20210507 上記に移動 
    End Sub
    Private Sub checkMemu()
    End Sub
    '/**
    ' * メニュー非表示制御
    ' * */
    Private Sub MenuReplace()

        'お知らせをメニュー最上部に表示する設定(ON/OFF)
        If clsSettingXML._dcXMLValue(ConfigKeys.CompanyOshiraseShowBelow).Equals("ON") Then
            '下段
            setReplace_Value("%MENUINFO%", "")
            ' With CompanyOshiraseShowBelow ON the notice goes to the lower slot; the unused slot
            ' is still replaced with an empty string, so neither placeholder is left in the page
            ' as literal text.
            setReplace_Value("%MENUINFO_BELOW%", MENUINFO)
        Else
            '最上部
            setReplace_Value("%MENUINFO%", MENUINFO)
            setReplace_Value("%MENUINFO_BELOW%", "")
        End If

        ' Every field is written whichever branch ran; fields that branch did not set are still at
        ' their empty default.
        setReplace_Value("%EDIT%", EDIT)
        setReplace_Value("%ORDER%", ORDER)
        setReplace_Value("%RIREKIKANRI%", RIREKIKANRI)
        setReplace_Value("%DELMEISHI%", DELMEISHI)
        setReplace_Value("%SYAINMASTER%", SYAINMASTER)
        setReplace_Value("%ADM_NEWADD_LINK_MASTER%", ADM_NEWADD_LINK_MASTER)
        setReplace_Value("%PATTERNMASTER%", PATTERNMASTER)
        setReplace_Value("%ADDMASTER%", ADDMASTER)
        setReplace_Value("%GENKOMASTER%", GENKOMASTER)
        setReplace_Value("%PRODUCTMASTER%", PRODUCTMASTER)
        setReplace_Value("%AUTOINSERT%", AUTOINSERT)
        setReplace_Value("%ITEMCHG%", ITEMCHG)
        setReplace_Value("%KIGAWARI%", KIGAWARI)
        setReplace_Value("%CHNGPASSWORD%", CHNGPASSWORD)
        setReplace_Value("%LOGINUSEREDIT%", LOGINUSEREDIT)
        setReplace_Value("%KYOTENMASTER%", KYOTENMASTER)
        setReplace_Value("%OFFICECODEADDMASTER%", OFFICECODEADDMASTER)
        setReplace_Value("%EDITCHANGESYAIN%", EDITCHANGESYAIN)
        setReplace_Value("%DAIRIMASTER%", DAIRIMASTER)
        setReplace_Value("%MYKYOTENMASTER%", MYKYOTENMASTER)
        setReplace_Value("%SELECTPARTSPERMISSION%", SELECTPARTSPERMISSION)
        setReplace_Value("%PaymentMaster%", PaymentMaster)
        setReplace_Value("%SEIKYU_S%", SEIKYU_S)
        setReplace_Value("%SEIKYU_E%", SEIKYU_E)
        setReplace_Value("%HOLIDAY_S%", HOLIDAY_S)
        setReplace_Value("%HOLIDAY_E%", HOLIDAY_E)
        setReplace_Value("%RRK_COUNT%", RRK_COUNT)
        setReplace_Value("%ADM_S%", ADM_S)
        setReplace_Value("%ADM_E%", ADM_E)
        setReplace_Value("%MSD_S%", MSD_S)
        setReplace_Value("%MSD_E%", MSD_E)
        setReplace_Value("%PTM_S%", PTM_S)
        setReplace_Value("%PTM_E%", PTM_E)
        setReplace_Value("%ADD_S%", ADD_S)
        setReplace_Value("%ADD_E%", ADD_E)

        '3_検収管理
        setReplace_Value("%Delivered_S%", Delivered_S)
        setReplace_Value("%Delivered_E%", Delivered_E)

        'SAPユーザー管理
        setReplace_Value("%SAPUser_S%", SAPUser_S)
        setReplace_Value("%SAPUser_E%", SAPUser_E)

    End Sub
    '/**
    ' * お知らせ
    ' * */
    Protected Sub set_MenuInfo()
        If clsSettingXML._dcXMLValue(ConfigKeys.MenuCompanyOshirase).Equals("ON") Then
            ' MENUINFO is appended to rather than assigned; it holds the notice once because the
            ' field starts empty and this method runs once per request.
            MENUINFO += clsCommon.gTab(7) & _dc_loginOGM(OGM.sOshirase)
            ' The Trim test leaves out the menu_info div when the indent plus notice trims to an
            ' empty string, so no empty box is rendered.
            If MENUINFO.Trim() <> "" Then
                MENUINFO = clsCommon.gTab(6) & "<div id=""menu_info"">" & vbCrLf & MENUINFO & vbCrLf
                MENUINFO += clsCommon.gTab(6) & "</div>" & vbCrLf
            End If
        End If
    End Sub
    '/**
    ' * 修正変更検索
    ' * */
    Protected Sub set_EditProc()

        'リンク先設定
        Dim linkUrl As String = "Edit_SearchMSD.aspx"

        ' When this setting names the user's organization, the link becomes a script submit of the
        ' EditList form, and %SYAINNO% is filled with the employee number at once rather than
        ' through MenuReplace.
        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
            '入力者が追加される
            linkUrl = "javascript:document.EditList.submit();"
            setReplace_Value("%SYAINNO%", dc_loginADM(ADM.sSyainNo))
        End If

        ' The second setting does the same for its organization, but only for competence "0"; both
        ' checks can match and then give the same link and value.
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaDirectOrderIppanOrg) = _dc_loginOGM(OGM.sOrgaID) Then
            If dc_loginADM(ADM.iCompetence).Equals("0") Then
                '入力者が追加される
                linkUrl = "javascript:document.EditList.submit();"
                setReplace_Value("%SYAINNO%", dc_loginADM(ADM.sSyainNo))
            End If
        End If

        ' The entry is built from sMenuStringA/sInfoStringA whichever link was chosen, so EDIT is
        ' always set in the normal-menu branch.
        EDIT = set_Title(dc_loginOGM(OGM.sMenuStringA), dc_loginOGM(OGM.sInfoStringA), linkUrl)

    End Sub

    '/**
    ' * 注文検索
    ' * */
    Protected Sub set_OrderProc()
        Try
            ' Competence 0, 4 and 5 never see the order search, and 1 loses it when
            ' ShoninSyainShoninMenuHide is ON; a value Integer.Parse rejects is swallowed by the
            ' empty Catch and the checks below still run.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))

                Case 0
                    Return


                Case 4
                    Return


                Case 5
                    Return


                Case 1
                    If (clsSettingXML._dcXMLValue(ConfigKeys.ShoninSyainShoninMenuHide).Equals("ON")) Then
                        Return

                    End If

            End Select
        Catch ex As Exception
        End Try

        ' ORDER is set here when the apply flow is enabled, and again below unless iDirectOrder is
        ' "2". For example, iDirectOrder "2" with EnableApplyFlow False leaves ORDER empty, while
        ' "2" with True keeps the entry from this line.
        If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) = True Then
            '検索ページ表示
            ORDER = set_Title(dc_loginOGM(OGM.sMenuStringB), dc_loginOGM(OGM.sInfoStringB), "Order_SearchMSD.aspx")
        End If

        If dc_loginOGM(OGM.iDirectOrder).Equals("2") Then
            Exit Sub
        End If
        '検索ページ表示
        ORDER = set_Title(dc_loginOGM(OGM.sMenuStringB), dc_loginOGM(OGM.sInfoStringB), "Order_SearchMSD.aspx")
    End Sub
    '/**
    ' * 注文履歴管理
    ' * */
    Protected Sub set_RirekiProc()

        '検索ページ表示
        RIREKIKANRI = set_Title(dc_loginOGM("sMenuStringC"), dc_loginOGM("sInfoStringC"), "RRK_Search.aspx")

    End Sub
    '/**
    ' * MSD検索
    ' * */
    Protected Sub set_MSDProc()

        ' Mobile clients never get this entry; the same early exit opens most methods below.
        If isMobile() Then Exit Sub

        Try
            ' Competence 0 is excluded, 1 and 4 need ShoninCheck_MSD "1" or "2", 2 and 5 need
            ' iGenkoFlg "1", and 3 or any other number reaches DELMEISHI.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    Exit Sub

                Case 1, 4
                    '承認権限：MSD
                    If Not ((_dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1")) Or (_dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2"))) Then
                        Exit Sub
                    End If

                Case 2, 5
                    If Not (_dc_loginOGM(OGM.iGenkoFlg).Equals("1")) Then
                        Exit Sub
                    End If
                ' Competence 3 and any number not listed above leave the Select without exiting
                ' and get the entry.
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try

        '検索ページ表示
        DELMEISHI = set_Title(dc_loginOGM(OGM.sMenuStringD), dc_loginOGM(OGM.sInfoStringD), _
                              "MSD_Search.aspx")

    End Sub
    '/**
    ' * ADM検索
    ' * */
    Protected Sub set_ADMProc()

        If isMobile() Then Exit Sub

        Try
            ' Same shape as the MSD gate, with ShoninCheck_ADM for 1 and iSyainFlg for 2 and 5.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0 ' ADMIN権限のみ設定可能

                    Exit Sub

                Case 1
                    '承認権限：ADM
                    If Not ((_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1")) Or (_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2"))) Then
                        Exit Sub
                    End If

                Case 2, 5
                    If Not (_dc_loginOGM(OGM.iSyainFlg).Equals("1")) Then
                        Exit Sub
                    End If

                Case 4  '代理店が見れるように制御（可制御）入れ込む
                    ' Competence 4 is let through only when ADM_DairiShinseiSyainMaster is ON and
                    ' ShoninCheck_ADM is "1" or "2"; with the setting off it always exits.
                    If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                        If Not ((_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1")) Or (_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2"))) Then
                            Exit Sub
                        End If
                    Else
                        '社員管理メニュー非表示
                        Exit Sub
                    End If
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try

        '検索ページ表示
        SYAINMASTER = set_Title(dc_loginOGM(OGM.sMenuStringE), dc_loginOGM(OGM.sInfoStringE), "ADM_Search.aspx")

    End Sub
    '/**
    ' * PTM検索
    ' * */
    Protected Sub set_PTMProc()

        If isMobile() Then Exit Sub

        Try
            ' Only 2 and 5 with iPatternFlg "1", plus 3 and unlisted numbers, reach PATTERNMASTER;
            ' 0, 1 and 4 exit.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    ' ADMIN
                    Exit Sub

                Case 2, 5
                    ' 社員‐特権 ※仮
                    If Not (_dc_loginOGM(OGM.iPatternFlg).Equals("1")) Then
                        Exit Sub
                    End If
                Case 1
                    ' 承認者
                    Exit Sub
                Case 4
                    Exit Sub
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try

        '検索ページ表示
        PATTERNMASTER = set_Title(dc_loginOGM(OGM.sMenuStringF), dc_loginOGM(OGM.sInfoStringF), "PTM_Search.aspx")
    End Sub
    '/**
    ' * ADD検索
    ' * */
    Protected Sub set_ADDProc()

        If isMobile() Then Exit Sub

        Try
            ' Like the PTM gate but keyed on iAddMasterFlg; only 2 and 5 with the flag, and 3 or
            ' unlisted numbers, get the ADD search.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    ' ADMIN
                    Exit Sub
                Case 1
                    ' 承認者
                    Exit Sub
                Case 2, 5
                    If Not (dc_loginOGM(OGM.iAddMasterFlg).Equals("1")) Then
                        Exit Sub
                    End If
                Case 4
                    Exit Sub
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try
        '検索ページ表示
        ADDMASTER = set_Title(dc_loginOGM(OGM.sMenuStringH), dc_loginOGM(OGM.sInfoStringH), "ADD_Search.aspx")

    End Sub
    '/**
    ' * 商品マスタ検索
    ' * */
    Protected Sub set_ProductProc()

        If isMobile() Then Exit Sub


        ' VB And does not short-circuit, so Integer.Parse runs even when iProductMasterFlg is not
        ' "1", and with no Try a non-numeric competence throws here; only flag "1" with competence
        ' 3 shows the entry.
        If (dc_loginOGM(OGM.iProductMasterFlg).Equals("1") And Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(3)) Then

            '検索ページ表示
            PRODUCTMASTER = set_Title(dc_loginOGM(OGM.sMenuStringG), dc_loginOGM(OGM.sInfoStringG), "Product_Search.aspx")
        End If

    End Sub
    '/**
    ' * 注文履歴自動入力
    ' * */
    Protected Sub set_AutoInsertProc()

        If isMobile() Then Exit Sub

        '利用できない場合は表示しない
        If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsert).Equals("ON") Then
            ' Needs iAutoInsertFlg "1" and competence 2 or 3; as above, both Integer.Parse calls
            ' are always evaluated and are not inside a Try.
            If dc_loginOGM(OGM.iAutoInsertFlg).Equals("1") And
                (Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(3) Or
                Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(2)) Then
                '検索ページ表示
                AUTOINSERT = set_Title(dc_loginOGM(OGM.sMenuStringM), dc_loginOGM(OGM.sInfoStringM), "AutoInsert_Search.aspx")
            End If
        End If
    End Sub

    '/**
    ' * ログインユーザー情報
    ' * */
    Protected Sub set_LoginUserEditProc()

        If isMobile() Then Exit Sub

        '利用できない場合は表示しない
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
            ' Empty Case bodies just leave the Select, so 0, 1 and 4, and any number outside 0 to
            ' 5, go on to build the entry, while 2, 3 and 5 exit. With LoginUserEdit ON this is
            ' the same group that set_ChangePass hides the password entry from.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 1
                Case 0
                Case 5
                    Exit Sub
                Case 4
                Case 2
                    Exit Sub
                Case 3
                    Exit Sub
            End Select

            ' The link submits the page's input form, so %ORGAID% and %SYAINNO% are filled here
            ' with the login ids before the entry is built.
            Dim LINKURL As String = "javascript:document.input.submit();"
            '検索リンク先制御（合併承認者に再入校可能とする処理と同じ）
            setReplace_Value("%ORGAID%", dc_loginADM(ADM.sOrgaID))
            setReplace_Value("%SYAINNO%", dc_loginADM(ADM.sSyainNo))
            '検索ページ表示
            LOGINUSEREDIT = set_Title("◆ユーザー情報変更", _
                                      "ユーザー情報変更画面へ移動します。", _
                                      LINKURL)
        End If

    End Sub
    '/**
    ' * パスワード変更
    ' * */
    Protected Sub set_ChangePass()

        '/////////////////////////
        'メニューを表示（利用可能な場合）  
        CHNGPASSWORD = set_Title(dc_loginOGM(OGM.sMenuStringK), dc_loginOGM(OGM.sInfoStringK), "ChangePassword_Edit.aspx")

        'メニュー非表示処理
        Dim HideFlag As String
        'オンデマンド対応　メニュー非表示処理
        HideFlag = clsSettingXML._dcXMLValue(ConfigKeys.HideChangePassword)
        ' HideChangePassword "1" hides the entry for everyone; any other value goes to
        ' gf_FlagCheck with the organization id, and a True result hides it for that organization.
        If HideFlag.Equals("1") Then
            'パスワード変更
            CHNGPASSWORD = ""
        Else
            If clsWebCommon.gf_FlagCheck(HideFlag, dc_loginOGM(OGM.sOrgaID)) Then
                'パスワード変更
                CHNGPASSWORD = ""
            End If
        End If

        '利用できない場合表示しない
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then

            ' With LoginUserEdit ON, competence 0, 1 and 4 lose this entry; this Select has no
            ' Try, so a non-numeric competence throws.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))

                Case 0, 1, 4
                    'ADMIN、承認者、代理店承認者
                    'メニュー非表示
                    CHNGPASSWORD = ""

            End Select
        End If


        '391_汎用的なパスワード変更機能実装のご提案
        If _
            (clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_ChangePass).Equals("ON") _
            ) Then

            ' Each rule from here on only blanks CHNGPASSWORD and never restores it, so the entry
            ' survives only if every earlier rule let it through. The per-company switch takes
            ' precedence over the per-competence one.
            If (dc_loginOGM(OGM.iChangePass).Equals("0") = True) Then
                CHNGPASSWORD = "" '非表示
            End If

        ElseIf _
         (clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_ChangePassEachCompetence).Equals("ON") _
         ) Then

            '権限に応じて非表示

            Dim i_str_ChangePass As String

            ' The helper gets the raw iChangePass value and the competence number; a return of "0"
            ' hides the entry and any other value keeps it.
            i_str_ChangePass = clsWebCommon.ChangePass_ShowMenu_EachCompetence(dc_loginOGM(OGM.iChangePass), Integer.Parse(dc_loginADM(ADM.iCompetence)))
            If (i_str_ChangePass = "0") Then
                CHNGPASSWORD = "" '非表示
            End If
        Else
            'ここは現行運用を変えない
            'パスワード変更メニュー☆制御を行わない場合HIDE制御は行わない
        End If

    End Sub

    '/**
    ' * 明細変更
    ' * */
    Protected Sub set_ItemChange()

        If isMobile() Then Exit Sub

        Try
            ' Item change, kigawari and quotation share this gate: 0, 1 and 4 exit, 2 and 5 need
            ' their own company flag "1", and 3 or an unlisted number shows the entry. Return and
            ' Exit Sub behave the same in a Sub.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    Return
                Case 1
                    Return

                Case 2, 5
                    If Not (dc_loginOGM(OGM.iItemChangeFlg).Equals("1")) Then
                        Exit Sub
                    End If
                Case 4
                    Exit Sub
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try


        '検索ページ表示
        ITEMCHG = set_Title(dc_loginOGM(OGM.sMenuStringI), dc_loginOGM(OGM.sInfoStringI), "ItemChange_Search.aspx")

    End Sub
    '/**
    ' * 貴中差し替え
    ' * */
    Protected Sub set_Kigawari()

        If isMobile() Then Exit Sub

        Try
            ' Same gate as set_ItemChange, keyed on iKigawariFlg.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    Return
                Case 1
                    Return

                Case 2, 5
                    If Not (dc_loginOGM(OGM.iKigawariFlg).Equals("1")) Then
                        Exit Sub
                    End If
                Case 4
                    Exit Sub
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try


        '検索ページ表示
        KIGAWARI = set_Title(dc_loginOGM(OGM.sMenuStringJ), dc_loginOGM(OGM.sInfoStringJ), "Kigawari_Menu.aspx")

    End Sub


    '/**
    ' * 見積書
    ' * */
    Protected Sub set_QuotationTableProc()

        If isMobile() Then Exit Sub

        Try
            ' Same gate again, keyed on iQuotationFlg; the entry is stored in GENKOMASTER and
            ' written to %GENKOMASTER%.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    Return
                Case 1
                    Return

                Case 2, 5
                    If Not (dc_loginOGM(OGM.iQuotationFlg).Equals("1")) Then
                        Exit Sub
                    End If
                Case 4
                    Exit Sub
                Case Else ' 3
            End Select
        Catch ex As Exception
        End Try

        ' 見積書
        GENKOMASTER = set_Title(dc_loginOGM(OGM.sMenuStringL), dc_loginOGM(OGM.sInfoStringL), "Quotation_Search.aspx")

    End Sub
    '/**
    ' * 拠点マスタ検索
    ' * */
    Protected Sub set_KyotenMasterProc()

        If isMobile() Then Exit Sub

        '  利用できない場合は表示しない
        If (clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON")) Then

            Try
                ' Reached only when KyotenMasterMode is ON; then the usual gate applies, with
                ' iKyotenMasterFlg checked for 2 and 5.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        Return
                    Case 1
                        Return


                    Case 2, 5
                        If Not (dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1")) Then
                            Return
                        End If
                    Case 4
                        Exit Sub
                    Case Else ' 3
                End Select
            Catch ex As Exception
            End Try

            '検索ページ表示
            KYOTENMASTER = set_Title(dc_loginOGM(OGM.sMenuStringN), _
                                     dc_loginOGM(OGM.sInfoStringN), "KyotenMaster_Search.aspx")

        End If

    End Sub
    '/**
    ' * 代理店マスタ検索
    ' * */
    Protected Sub set_DairiProc()

        If isMobile() Then Exit Sub

        '  利用できない場合は表示しない
        Dim IsMF As Boolean = False
        ' Requires DratatiaAgency ON and iGaikinFlg "3" or "4". Otherwise the competence check is
        ' never reached.
        If (clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON")) Then
            ' 代理店専用ONの場合
            If (_dc_loginOGM(OGM.iGaikinFlg).Equals("3") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("4")) Then
                ' 4:手渡し対応
                IsMF = True
            End If
        End If

        If IsMF Then

            Try
                ' Only competence 3 reaches the entry: 0, 1, 2, 4 and 5 return, and Case Else
                ' exits for any other number. A value Integer.Parse rejects skips the Select
                ' through the Catch and also builds it.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0 ' ADMIN権限のみ設定可能
                        Return
                    Case 1
                        Return


                    Case 2, 5
                        Return

                    Case 4
                        Exit Sub
                    Case 3
                    Case Else
                        Exit Sub
                End Select
            Catch ex As Exception
            End Try

            '検索ページ表示
            Dim LINKURL As String = "DratatiaAgencyADM_Search.aspx"
            ' Title and info are fixed text here rather than the company's menu strings, though
            ' they still pass through set_Title's encoding.
            DAIRIMASTER = set_Title("◆代理店マスタ", _
                                    "代理店マスタへ移動します。", _
                                    LINKURL) '有効化

        End If

    End Sub

    '/**
    ' * 拠点マスタ検索（MY便利システムVerのみ）
    ' * */
    Protected Sub set_MYPlusKyotenMaster()

        If isMobile() Then Exit Sub

        '  利用できない場合は表示しない
        If (clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON")) Then

            Try
                ' Whitelist gate: 2, 3 and 5 show the entry and every other number returns; a
                ' parse failure leaves the Select through the Catch and shows it.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 2, 3, 5
                        ' メニュー表示する
                    Case Else
                        Return
                End Select
            Catch ex As Exception
            End Try

            '検索ページ表示
            Dim LINKURL As String = "KyotenMasterMY_Search.aspx"
            MYKYOTENMASTER = set_Title("◆拠点マスタ", _
                                       "拠点マスタ管理へ移動します。", _
                                       LINKURL)
        End If

    End Sub
    '/**
    ' * ロゴ選択許可リスト検索（MY便利システムVerのみ）
    ' * */
    Protected Sub set_MYPlusSelectPartsPermission()

        If isMobile() Then Exit Sub

        '利用できない場合は表示しない
        If _
         (clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSelectPartsPermission).Equals("ON") _
         ) Then

            Try
                ' Competences 2, 4 and 5, the ones the list's pages let in.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 2, 4, 5
                        ' メニュー表示する
                    Case Else
                        ' Any competence outside the listed group returns before
                        ' SELECTPARTSPERMISSION is set.
                        Return
                End Select
            Catch ex As Exception
            End Try

            '検索ページ表示
            Dim LINKURL As String = "SelectPartsPermission_Search.aspx"
            SELECTPARTSPERMISSION = set_Title("◆ロゴ選択許可リスト", _
                                              "ロゴ選択許可リスト管理メニューへ移動します。", _
                                              LINKURL)
        End If

    End Sub
    '/**
    ' * 決済番号制限マスタ検索
    ' * */
    Protected Sub set_PaymentMaster()

        If isMobile() Then Exit Sub

        '利用できない場合は表示しない
        If (clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_PaymentMaster).Equals("ON")) Then

            Try
                ' Same whitelist as the MY kyoten master (2, 3 and 5), but gated by
                ' RennotecLife_PaymentMaster.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 2, 3, 5
                        ' メニュー表示する
                    Case Else
                        Return
                End Select
            Catch ex As Exception
            End Try

            '検索ページ表示
            Dim LINKURL As String = "PaymentMaster_Search.aspx"
            PaymentMaster = set_Title("◆決済番号制限マスタ", _
                                      "決済番号制限マスタへ移動します。", _
                                      LINKURL)
        End If

    End Sub
    '/**
    ' * 休日管理
    ' * */
    Protected Sub set_HOLIDAYProc()

        If isMobile() Then Exit Sub

        Try
            ' For 0, 1, 4 and 5 this returns before the Holiday setting is read, so the markers
            ' stay empty and the holiday block stays uncommented. Only 2, 3 or other numbers get
            ' it commented out when Holiday is not ON.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    Return
                Case 1
                    Return
                Case 4, 5
                    Return
            End Select
        Catch ex As Exception
        End Try

        If Not (clsSettingXML._dcXMLValue(ConfigKeys.Holiday).Equals("ON")) Then
            HOLIDAY_S = "<!--"
            HOLIDAY_E = "-->"
        End If

    End Sub

    '/**
    ' * よく使う請求管理
    ' * */
    Protected Sub set_SeikyuProc()


        ' The setting is a switch-off: ON comments the billing block out, and any other value
        ' leaves it shown.
        If (clsSettingXML._dcXMLValue(ConfigKeys.SeikyuOFF).Equals("ON")) Then
            SEIKYU_S = "<!--"
            SEIKYU_E = "-->"
        End If

    End Sub
    '/**
    ' * メニュー作成
    ' * */
    Protected Function set_Title(ByVal title As String, ByVal info As String, ByVal link As String) As String

        ' tagReplace runs before HtmlEncode and tagRestore after it, so whatever tagReplace
        ' substitutes is put back only after encoding; reordering these calls would let HtmlEncode
        ' act on it.
        title = clsWebCommon.tagReplace(title)
        info = clsWebCommon.tagReplace(info)

        Dim ERT As String = ""

        ' The link is inserted as given, without encoding, so callers pass page names or
        ' javascript: URLs ready to use. The result is one <li> indented by gTab(5) and gTab(6),
        ' with no trailing newline.
        ERT += clsCommon.gTab(5) & "<li class=""hvr-sweep-to-right"">" & vbCrLf
        ERT += clsCommon.gTab(6) & "<a href=""" & link & """><h4 class="""">" & clsWebCommon.tagRestore( _
                clsCommon.replaceEscapeBR(System.Web.HttpUtility.HtmlEncode(title))) & "</h4>" & vbCrLf
        ERT += clsCommon.gTab(6) & "<p class="""">" & clsWebCommon.tagRestore( _
                clsCommon.replaceEscapeBR(System.Web.HttpUtility.HtmlEncode(info))) & "</p>" & vbCrLf
        ERT += clsCommon.gTab(6) & "</a>" & vbCrLf
        ERT += clsCommon.gTab(5) & "</li>"

        Return ERT

    End Function

    ''' <summary>
    ''' Gives the base page the client script call BackProc() as text.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function

    Protected Sub set_RRKCountProc()

        clsLog.Debug("MakeSideMenu_RRKCount" & clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMenu_RRKCount), Nothing)
        RRK_COUNT = ""

        Dim TMP As String = clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMenu_RRKCount)
        ' An empty setting leaves RRK_COUNT empty and runs no query.
        If (TMP = "") Then
            Exit Sub
        End If

        Dim lMinRrkNo As Long
        ' Val reads the leading number, so "1500" gives 1500 and a non-numeric value gives 0,
        ' which counts from the first row. The value goes into the filter as a Long, so only a
        ' number reaches the filter text.
        lMinRrkNo = CLng(Val(TMP))
        Dim table As clsDataTable = New clsDataTable(RRK_EX.tableName, DBConnection)
        table.DBSelectCount("nRowNo >=" & lMinRrkNo, True)
        Dim AllCount As Integer = 0
        Try
            ' Counts rows from that number on whose sOrderNo has a DATALENGTH above zero, which
            ' excludes NULL and empty values; if the query fails, AllCount stays 0.
            AllCount = table.DBSelectCount("nRowNo >=" & lMinRrkNo & " and DATALENGTH(sOrderNo)>0", True)
        Catch ex As Exception

        End Try

        ' The box shows the current time as yyyy/MM/dd HH:mm between two %...% text tokens, then
        ' the count with thousands separators; for example, 12345 becomes 12,345.
        RRK_COUNT = "<div class=""order_quantity"">"
        RRK_COUNT += "%MenuMakeSide_str_RRK_Count1%"
        RRK_COUNT += Format(Now(), "yyyy/MM/dd HH:mm")
        RRK_COUNT += "%MenuMakeSide_str_RRK_Count2%"
        RRK_COUNT += Format(AllCount, "#,0")

        RRK_COUNT += "</div>"
    End Sub

    ''' <summary>
    ''' Each MakeSide method starts with its block commented out, leaves it that way on mobile, and
    ''' uncomments it only when its setting is ON.
    ''' </summary>
    Protected Sub set_ADMProc_MakeSide()
        ADM_S = "<!--"
        ADM_E = "-->"

        If isMobile() Then Exit Sub

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") Then
            ADM_S = ""
            ADM_E = ""
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the ADM block, keyed on MakeSideMSDMente.
    ''' </summary>
    Protected Sub set_MSDProc_MakeSide()
        MSD_S = "<!--"
        MSD_E = "-->"

        If isMobile() Then Exit Sub

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") Then
            MSD_S = ""
            MSD_E = ""
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, keyed on MakeSidePTMMente.
    ''' </summary>
    Protected Sub set_PTMProc_MakeSide()
        PTM_S = "<!--"
        PTM_E = "-->"

        If isMobile() Then Exit Sub

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") Then
            PTM_S = ""
            PTM_E = ""
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, keyed on MakeSideADDMente.
    ''' </summary>
    Protected Sub set_ADDProc_MakeSide()
        ADD_S = "<!--"
        ADD_E = "-->"

        If isMobile() Then Exit Sub

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") Then
            ADD_S = ""
            ADD_E = ""
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, keyed on Acceptance.
    ''' </summary>
    Protected Sub set_Delivered_MakeSide()
        Delivered_S = "<!--"
        Delivered_E = "-->"

        If isMobile() Then Exit Sub

        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
            Delivered_S = ""
            Delivered_E = ""
        End If
    End Sub

    Protected Sub set_SAPUserProc_MakeSide()
        SAPUser_S = "<!--"
        SAPUser_E = "-->"

        If isMobile() Then Exit Sub

        ' Unlike the other MakeSide settings, this one is compared with "1", not "ON".
        If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSAPUser).Equals("1") Then
            SAPUser_S = ""
            SAPUser_E = ""
        End If
    End Sub

    '/**
    ' * ADM新規登録　部課コード＆ビル名追加マスタ
    ' * */
    Protected Sub set_OfficeCodeAddProc()

        If isMobile() Then Exit Sub

        ' AndAlso short-circuits, so ContainsKey is checked only when ADMNewAddLink is ON, and a
        ' company without lADMNewADDLink skips the entry.
        If _
         (clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") _
         AndAlso dc_loginOGM.ContainsKey(OGM.lADMNewADDLink)) Then
            If _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
                Try
                    ' The empty Case 2 falls out of the Select to the entry, while 0, 1, 4 and 5
                    ' return, so only 2, 3 and unlisted numbers see it.
                    Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                        Case 0
                            Return
                        Case 1
                            Return
                        Case 2
                        Case 5
                            Return
                        Case 4
                            Return
                    End Select
                Catch ex As Exception
                End Try

                '検索ページ表示
                OFFICECODEADDMASTER = set_Title(dc_loginOGM(OGM.sMenuStringO), dc_loginOGM(OGM.sInfoStringO), "ADMlinkADR_Search.aspx")
            End If
        End If

    End Sub

    ' 【MySymbol化によるmod】
    '/**
    ' * 変更者追記機能　ADMEditChangeSyain
    ' * */
    Protected Sub set_EditChangeSyainProc()

        If isMobile() Then Exit Sub

        Try
            Dim bDisplayFlag As Boolean
            bDisplayFlag = False

            ' The entry needs EditChangeSyain ON, lEditChangeSyain "1" and iGaikinFlg "1" or "2",
            ' and bDisplayFlag collects that. And evaluates every part, but ContainsKey itself
            ' does not throw.
            If _
             (clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") _
             And _
             dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) _
             And _
             dc_loginOGM.ContainsKey(OGM.iGaikinFlg) _
             ) Then
                If (dc_loginOGM(OGM.lEditChangeSyain).Equals("1") And _
                (dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _
                dc_loginOGM(OGM.iGaikinFlg).Equals("2"))) Then

                    bDisplayFlag = True
                End If
            End If

            If (bDisplayFlag = False) Then
                Exit Sub
            End If

            ' Empty cases 1, 2, 3 and 4 fall out to the entry, while 0, 5 and any other number
            ' exit. Any exception inside the Try, from the lookups or Integer.Parse, lands in the
            ' empty Catch, and execution continues to set_Title.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    Return

                Case 1
                    '承認権限：ADM
                Case 2

                Case 5
                    Return
                Case 4
                Case 3
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception
        End Try

        '検索ページ表示
        EDITCHANGESYAIN = set_Title("%MenuOrderSystem_str_EditChangeSyainTitle%", _
                                    "%MenuOrderSystem_str_EditChangeSyainInfo%", _
                                    "Edit_ChangeSyainStart.aspx") '有効化
    End Sub


    '/**
    ' *  戻るボタン追記　確認画面の戻るボタンだけを表示位置を調整している
    ' * */
    Private Sub MenuBackReplace()
        Dim rtn As String = ""

        '外勤の時のみメニュー右上に戻るボタンを表示
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' The back link appears only when OGMGaikinAdd is ON and iGaikinFlg is "1" or "2";
            ' otherwise rtn stays empty.
            If dc_loginOGM(OGM.iGaikinFlg).Equals("1") _
Or dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                rtn = "<ul class=""page-breadcrumb"">"
                rtn += vbCrLf & "<li>"
                rtn += vbCrLf & "<a href=""Login_TypeSelect.aspx""><span class=""icon-Back""></span>Back</a>"
                rtn += vbCrLf & "</li>"
                rtn += vbCrLf & "<li>"
                rtn += vbCrLf & "<span>名刺選択画面</span>"
                rtn += vbCrLf & "</li>"
                rtn += vbCrLf & "</ul>"
            End If
        End If
        ' The placeholder is replaced in every case, so the template token is removed when no link
        ' applies.
        setReplace_Value("//@MESHI_TYPESELECT@", rtn)
    End Sub

    Private Sub set_SyainUpload()
        Dim SyainUpload_S As String = "<!--"
        Dim SyainUpload_E As String = "-->"

        ' On mobile this returns before either setReplace_Value call, so the %SyainUpload_S% and
        ' %SyainUpload_E% tokens are not replaced here at all. These markers are locals and never
        ' go through MenuReplace.
        If isMobile() Then Exit Sub
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_AutoInport).Equals("ON") Then
            SyainUpload_S = ""
            SyainUpload_E = ""
        End If

        setReplace_Value("%SyainUpload_S%", SyainUpload_S)
        setReplace_Value("%SyainUpload_E%", SyainUpload_E)
    End Sub

    '/**
    ' * 部署マスタ検索
    ' * */
    Protected Sub set_BushoMaster()

        ' rtn stays empty unless BushoMaster_BushoMaster is "1", iBushoMaster is "1" and
        ' competence is 2 or 3.
        Dim rtn As String = ""

        '利用できない場合は表示しない
        If (clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1")) Then
            clsLog.Debug("dc_loginOGM(OGM.iBushoMaster)=" & dc_loginOGM(OGM.iBushoMaster), Nothing)
            clsLog.Debug("dc_loginADM(ADM.iCompetence)=" & dc_loginADM(ADM.iCompetence), Nothing)

            If dc_loginOGM(OGM.iBushoMaster).Equals("1") Then

                ' CDbl converts the competence text to a number for the 2-or-3 test; there is no
                ' Try, so a non-numeric competence throws here.
                If CDbl(dc_loginADM(ADM.iCompetence)) = 2 Or CDbl(dc_loginADM(ADM.iCompetence)) = 3 Then
                    'メニューを表示  
                    rtn = set_Title("◆部署マスタ", _
                                    "部署マスタ管理へ移動します。", _
                                    "BushoMaster_Search.aspx")
                End If
            End If
        End If

        ' The token includes the HTML comment markers, so the whole comment is swapped for the
        ' entry, or removed when rtn is empty.
        setReplace_Value("<!--%BushoMaster_MASTER%-->", rtn)

    End Sub

End Class
