' Builds the MSD list page in edit mode. mainProc chooses header columns and per-row display
' fields from site settings (clsSettingXML) and the login organisation and admin dictionaries,
' then passes them to Make_ListHTML. Before that, the helper methods fill template placeholders
' through setReplace_Value with button markup, help text, encrypted new-record parameters and
' inline JavaScript that enables or blocks the order, apply and cancel actions on the client.
' Several features are turned off by wrapping template regions in HTML or JavaScript comment
' markers instead of leaving them out.
Imports MyEnum

''' <summary>
''' Members not declared here, such as dc_loginOGM, _dc_loginADM, cKey, DBConnection,
''' setReplace_Value, gTab and Make_ListHTML, come from ListMSD_PageBase or another part of the
''' class.
''' </summary>
Public Class Edit_ListMSD
    Inherits ListMSD_PageBase


    ''' <summary>
    ''' Runs the setup helpers first, then builds the header columns and the per-row field map, then
    ''' renders the list, and finally sets the placeholders for selection limits and bulk-select
    ''' controls.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "Edit_ListMSD.html"
        mode = "Edit"

        ' The helpers called here only record replacement values and markup, so they do not depend
        ' on the column lists built below.
        reURL()
        Call Me.setBackValue()
        Call Me.set_button()
        Call Me.set_copyInputTag()
        Call Me.set_editMyDataOnlyScript()
        Call Me.set_DratatiaWhite500Script()

        '-------------------------------------------------------------
        ' 表示項目一覧作成
        '       第1引数 : データベースフィールド名
        '       第2引数 : 表示名(共通定義の場合は、%で囲むこと)
        '       第3引数 : 表示フラグ(clsCommon.ListFlgで定義)
        '       第4引数 : html 配置(clsCommon.htmlPosition で定義)
        '-------------------------------------------------------------
        '---------------------
        'ヘッダー部作成
        '---------------------
        Dim dcListHtml As New List(Of String)
        ' Each inner list holds four strings in the order the comment block above describes, and
        ' the order of Add calls is the order of the columns on the page.
        Dim dcList_Data As New List(Of List(Of String))

        '社員No（常に非表示）
        dcListHtml.Clear()
        dcListHtml.AddRange(New String() {MSD.sSyainNo, "%Edit_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        ' dcListHtml is cleared and reused for every column, so each entry must be a new copy;
        ' adding dcListHtml itself would make every entry the same list, holding only the last
        ' column.
        dcList_Data.Add(New List(Of String)(dcListHtml))

        '外注区分による非表示項目
        Dim blCheck As Boolean = True
        ' The MeishiNo column is left out only when the OGMGaikinAdd setting is ON and the
        ' organisation's iGaikinFlg is "1" or "2"; any other flag, or the setting off, keeps it.
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If Me.dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or Me.dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                blCheck = False
            End If
        End If

        If blCheck = True Then
            '名刺No（常に非表示）
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {MSD.sMeishiNo, "%Edit_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If

        '(代理入力)切り替え
        '● パターン１：一人のユーザーアカウントで複数の会社の情報を切り替え
        '● パターン２：代理店アカウントで顧客社員の情報を切り替え
        '● パターン３：顧客社員を任命された管理者に対して、その顧客社員になりす
        '     まし同一のページで処理実施可能 出来るだけ違和感無くスムーズに顧客様
        '     業務ができるページパターンを実装しました。
        Dim blKigawari As Boolean = False
        ' VB And/Or do not short-circuit, so every lookup runs. Example: competence "3" adds the
        ' column whatever iKigawariFlg holds, while competence "2" or "5" needs iKigawariFlg "1".
        If (Me.dc_loginOGM(OGM.iKigawariFlg).Equals("1") And (dc_loginADM(ADM.iCompetence).Equals("2") Or dc_loginADM(ADM.iCompetence).Equals("5"))) Or
            dc_loginADM(ADM.iCompetence).Equals("3") Then
            blKigawari = True
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {MSD.lKigawari, "%Edit_ListMSD_str_Kigawari%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If

        'DratatiaAgency案件が入り次第
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            ' The agency code column appears only when the agency setting is ON and iGaikinFlg is
            ' exactly "3".
            If Me.dc_loginOGM(OGM.iGaikinFlg) = "3" Then
                dcListHtml.Clear()
                dcListHtml.AddRange(New String() {"action_DratatiaAgency", "募集人コード", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                dcList_Data.Add(New List(Of String)(dcListHtml))
            End If
        End If

        '名刺表示名""
        dcListHtml.Clear()
        dcListHtml.AddRange(New String() {MSD.sNameSei, "%Edit_str_Name%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        dcList_Data.Add(New List(Of String)(dcListHtml))

        '名刺種別(MDRT)任意設定
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
            ' The MDRT card type column needs the PatternMDRT setting ON and iGaikinFlg "2".
            If Me.dc_loginOGM(OGM.iGaikinFlg) = "2" Then
                dcListHtml.Clear()
                dcListHtml.AddRange(New String() {"action_lPatternMDRT", "名刺種別", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                dcList_Data.Add(New List(Of String)(dcListHtml))
            End If
        End If

        '変更
        Dim blEdit As Boolean = True
        ' The Update action column is dropped only when OGMGaikinAdd is ON and iGaikinFlg is "2".
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If Me.dc_loginOGM(OGM.iGaikinFlg) = "2" Then
                blEdit = False
            End If
        End If

        If blEdit Then
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {"action_change", "%Edit_ListMSD_str_Update%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If


        '片面/両面
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") AndAlso Me.dc_loginOGM(OGM.iGaikinFlg).Equals("1") Then
            ' Both branches add the same lPrintSide field; only the label changes. AndAlso means
            ' the iGaikinFlg lookup happens only when OGMGaikinAdd is ON, and a literal label is
            ' used when the flag is "1".
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {MSD.lPrintSide, "片面/両面", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        Else
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {MSD.lPrintSide, "%Edit_ListMSD_str_PrintSideType%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If

        ' Both branches of the setting check below assign lOrderStatus, so that check decides the
        ' final value. The column is shown only when EditListHiddenListOrderStatus is not ON and
        ' gf_FlagCheck returns False for the setting value and this organisation ID.
        Dim lOrderStatus As Boolean = False
        If dc_loginOGM(OGM.iDirectOrder).Equals("0") Then
            lOrderStatus = True
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.EditListHiddenListOrderStatus).Equals("ON") Then
            lOrderStatus = False
        Else
            '注文状態（常に非表示）
            lOrderStatus = Not clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.EditListHiddenListOrderStatus), Me.dc_loginOGM(OGM.sOrgaID))
        End If

        If lOrderStatus Then
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {MSD.lOrderStatus, "%Edit_ListMSD_str_OrderStatus%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If

        '申請日
        If clsSettingXML._dcXMLValue(ConfigKeys.EditListShowShinseiDate).Equals("ON") Then
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {MSD.dShinseiDate, "%Edit_ListMSD_str_ShinseiDate%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))

        End If
        '承認日
        If clsSettingXML._dcXMLValue(ConfigKeys.EditListShowApprovalDate).Equals("ON") Then
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {"dApprovalDate", "%Edit_ListMSD_str_ApprovalDate%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))

        End If

        ' The approver column uses an action_ key, like the other action columns, rather than a
        ' database field name.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditListShowShoninSyain).Equals("ON") Then

            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {"action_ShoninSyain", "%Edit_ListMSD_str_ShoninSyain%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If

        '商品名
        If Me.dc_loginOGM(OGM.iProductMasterFlg).Equals("1") And _
            (Me.dc_loginOGM(OGM.iDirectOrder).Equals("1") Or Me.dc_loginOGM(OGM.iDirectOrder).Equals("2")) Then

            ' Product name needs iProductMasterFlg "1" and iDirectOrder "1" or "2"; with
            ' iDirectOrder "0" the column is never added.
            dcListHtml.Clear()
            dcListHtml.AddRange(New String() {"action_shohinNm", "%Edit_ListMSD_str_ProductName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            dcList_Data.Add(New List(Of String)(dcListHtml))
        End If


        'GNKリスト追加
        If Not clsSettingXML._dcXMLValue(ConfigKeys.EditListGNK).Equals("") Then
            ' Called only when the EditListGNK setting is non-empty; it gets the setting text and
            ' the column list at this point, after the product column and before Preview and Edit.
            Call clsWebCommon.ShowListGNK(clsSettingXML._dcXMLValue(ConfigKeys.EditListGNK), dcList_Data)
        End If

        'プレビュー
        dcListHtml.Clear()
        ' Preview and Edit are always the last two columns unless the outer-staff branch further
        ' down clears and rebuilds the list.
        dcListHtml.AddRange(New String() {"action_Preview", "%Edit_ListMSD_str_PreView%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
        dcList_Data.Add(New List(Of String)(dcListHtml))

        '編集
        dcListHtml.Clear()
        dcListHtml.AddRange(New String() {"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
        dcList_Data.Add(New List(Of String)(dcListHtml))

        '------------------------------------------------------
        '   各行制御用データ
        '       キー：データベースフィールド名
        '       値　：変換文字列(%で囲まれた文字列は、Addmapで変換)
        '               v_・・・ で始まる名前は、管理者一覧をリピートする
        '               m_・・・ で始まる名前は、酒達固定マスターの内容をリピートする
        '               t_・・・ で始まる名前は、テキスト内容をリピートする(値の頭s_ は文字制御)
        '------------------------------------------------------
        Dim lst_Data As New Dictionary(Of String, String)

        '(代理入力)切り替え
        '● パターン１：一人のユーザーアカウントで複数の会社の情報を切り替え
        '● パターン２：代理店アカウントで顧客社員の情報を切り替え
        '● パターン３：顧客社員を任命された管理者に対して、その顧客社員になりす
        '     まし同一のページで処理実施可能 出来るだけ違和感無くスムーズに顧客様
        '     業務ができるページパターンを実装しました。
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            ' ContainsKey guards the lookup, because lADMNewADDLink may be missing from the
            ' organisation record even when the setting is ON.
            If Me.dc_loginOGM.ContainsKey(OGM.lADMNewADDLink) Then
                If Me.dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
                    lst_Data.Add(ADM.sOfficeCode, "%Edit_ListMSD_str_OfficeCode%")
                End If
            End If
        End If

        ' Dictionary.Add throws on a duplicate key, so each field name may appear once; the office
        ' code entry added above is a different key and comes first in the map.
        lst_Data.Add(MSD.sBusyoNm1, "%Edit_ListMSD_str_BusyoNm1%")
        lst_Data.Add(MSD.sYakuNm1, "%Edit_ListMSD_str_YakuNm1%")
        lst_Data.Add(MSD.sSikakuNm1, "%Edit_ListMSD_str_SikakuNm1%")
        lst_Data.Add(MSD.sAddressA1, "%Edit_ListMSD_str_AddressA1%")
        lst_Data.Add(MSD.sTelA1, "%Edit_ListMSD_str_TelA1%")

        'Dratatia外勤名刺用
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' For iGaikinFlg "1" or "2" the returned map replaces all entries added above,
            ' including the office code; for any other flag the same map comes back unchanged.
            lst_Data = Me.getInnerDisp_Dratatia(lst_Data)
        End If

        '戻るURL
        Dim sBackURL As String = "Edit_SearchMSD.aspx"
        '専用入力
        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me.dc_loginOGM(OGM.sOrgaID) Then
            ' Both overrides set the same URL, so when either setting value equals the login
            ' organisation ID the back link goes to the order menu instead of the search page.
            sBackURL = "MenuOrderSystem.aspx"
        End If
        'Dratatia一般名刺発注組織
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaDirectOrderIppanOrg) = Me.dc_loginOGM(OGM.sOrgaID) Then
            sBackURL = "MenuOrderSystem.aspx"
        End If
        ' Set after both checks so the final choice is the one written to %BACK_SEARCHURL%.
        setReplace_Value("%BACK_SEARCHURL%", sBackURL)

        'エラー時に固定項目に表示するか否か
        Dim iDispPattern As Integer = 1
        ' Later checks win: default 1, 2 when EditListHiddenEditListCheck is ON, and 0 when
        ' BELNEZA_TokureiShinsei is "1", even if the previous setting is also ON. The value
        ' becomes the fourth argument to Make_ListHTML.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditListHiddenEditListCheck).Equals("ON") Then
            iDispPattern = 2
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            iDispPattern = 0
        End If

        '自身の名刺のみ申請可キーチェック用
        If (clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON")) Then
            ' The login employee number is encrypted and URI-escaped so it matches the form of the
            ' row sSyainNo values that the scripts from set_editMyDataOnlyScript compare it with;
            ' both depend on the same EditMyDataOnly setting.
            Dim enc_session_syainNo As String = Uri.EscapeUriString(cKey.EncryptString(_dc_loginADM(ADM.sSyainNo), ""))
            setReplace_Value("%EncryptLoginSyainNo%", enc_session_syainNo)
        End If
        ' Both methods write the same %IppanNew_...% keys. For a competence "3" login whose
        ' employee number is "reference", setNewIppanInfo writes blanks first and
        ' setNewReferenceInfo then writes the reference values.
        Call Me.setNewIppanInfo()
        Call Me.setNewReferenceInfo()

        'Dratatia外勤名刺用
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' This clear discards every column built above, including the GNK columns, Preview and
            ' Edit, and DispSet_Dratatia rebuilds the list from the organisation and Gaikin flag.
            ' CInt throws if the flag is not numeric text.
            dcList_Data.Clear()
            Call clsDratatia.DispSet_Dratatia(dcList_Data, Me.dc_loginOGM(OGM.sOrgaID), CInt(Me.dc_loginOGM(OGM.iGaikinFlg)))
        End If

        'html作成処理
        Me.Make_ListHTML(tableNameList.MSD, dcList_Data, lst_Data, iDispPattern, 0)
        ' With either setting at "1", the injected script shows alert016 and stops when more than
        ' one row is checked, which limits each action to a single row.
        Dim checkboxCountScript As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") _
            Or clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            checkboxCountScript = vbCrLf
            checkboxCountScript += "if (chkCnt.length > 1) {" + vbCrLf
            checkboxCountScript += "    alert(""%Common_Msg_alert016%"");" + vbCrLf
            checkboxCountScript += "    return;" + vbCrLf
            checkboxCountScript += "}" + vbCrLf

        End If
        Dim command_S As String = ""
        Dim command_E As String = ""
        Dim btn_Disable_S As String = ""
        Dim btn_Disable_E As String = ""
        Dim scriptSelect_S As String = ""
        Dim scriptSelect_E As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            command_S = "<!--"
            command_E = "-->"
            btn_Disable_S = "<!--"
            btn_Disable_E = "-->"
            scriptSelect_S = "/*"
            scriptSelect_E = "*/"

        End If
        setReplace_Value("%AllSelect_S%", command_S)
        setReplace_Value("%AllSelect_E%", command_E)
        setReplace_Value("%AllCancel_S%", btn_Disable_S)
        setReplace_Value("%AllCancel_E%", btn_Disable_E)
        setReplace_Value("%BtnDisableProc_S%", scriptSelect_S)
        setReplace_Value("%BtnDisableProc_E%", scriptSelect_E)
        ' The key includes the leading //, so the whole marker text is replaced, by the count
        ' check or by an empty string.
        setReplace_Value("//%selectcount_check%", checkboxCountScript)
    End Sub

    ''' <summary>
    ''' Builds the action buttons and help text for the list footer, and optionally comments out the
    ''' new-entry block for restricted users.
    ''' </summary>
    Protected Sub set_button()
        Dim sBody As String = ""
        Dim sOrderInfo As String = ""
        Dim sCopyNewRemoveClass As String = ""
        Dim sCopyNewAddClass As String = ""

        ' The copy-new button starts disabled; the two jQuery snippets are placed where the page
        ' script toggles it, and they stay empty when the button is absent, so nothing targets a
        ' missing element.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormCopyNew).Equals("ON") Then
            If Me.dc_loginOGM(OGM.iMSDListCopyNew) = "1" Then
                sBody += "<input id=""btnCopyNew"" class=""btn btn-primary btn-main disabled"" type=""button"" value=""%Edit_MSD_Button_CopyNewProc%"" name=""btnCopyNew"" onclick=""JavaScript:EditProcMulti('C');"" />"
                sCopyNewRemoveClass = "$(""#btnCopyNew"").removeClass(""disabled"");"
                sCopyNewAddClass = "$(""#btnCopyNew"").addClass(""disabled"");"
            End If
        End If
        setReplace_Value("%btnCopyNew_removeClass%", sCopyNewRemoveClass)
        setReplace_Value("%btnCopyNew_addClass%", sCopyNewAddClass)

        ' With the EDI setting ON, neither the order nor the apply buttons are produced and
        ' %ORDER_INFOMATION% and %BUTTON% get only the copy-new button, if any.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then

            Dim blEdi As Boolean = False
            ' With an apply flow, only a competence "0" user whose iApplyFlow is "1" orders
            ' directly; everyone else gets the apply and cancel buttons.
            If clsCommon.EnableApplyFlow(Me.dc_loginOGM(OGM.iDirectOrder), Me.dc_loginOGM(OGM.lMultiApproval)) = True Then
                If (Me._dc_loginADM(ADM.iCompetence).Equals("0") And Me._dc_loginADM(ADM.iApplyFlow).Equals("1")) Then
                    blEdi = True
                End If
            Else
                ' And binds tighter than Or, so this reads (iDirectOrder "1" And ippan competence)
                ' Or iDirectOrder "2". Example: iDirectOrder "2" with an approver login still
                ' gives the order button.
                If Me.dc_loginOGM(OGM.iDirectOrder).Equals("1") And Me._dc_loginADM(ADM.iCompetence).Equals(clsCommon.iCompetence.ippan.ToString) _
                    Or Me.dc_loginOGM(OGM.iDirectOrder).Equals("2") Then
                    ' iDirectOrder 2:申請フローなし注文用対応
                    blEdi = True
                End If
            End If

            ' The order button calls EditProcMulti with 'O'; the apply and cancel buttons below
            ' use 'A' and 'R', which the injected check scripts test as mode.
            If blEdi = True Then
                sBody += "<input id=""btnOrder"" class=""btn btn-primary btn-main disabled"" type=""button"" value=""%Edit_ListMSD_str_Order%"" name=""btnOrder"" OnClick=""JavaScript:EditProcMulti('O');"" />"

                sOrderInfo += "<p><span class=""case"">%Edit_ListMSD_Msg_Help002%</p>"
            Else

                sOrderInfo += "<p><span class=""case"">%Edit_ListMSD_Msg_Help001%</p>" & vbNewLine
                sOrderInfo += "<p><span class=""case"">%Edit_ListMSD_Msg_Help003%</p>"

                ' Apply and cancel start disabled so the checkbox script can enable them; with
                ' BELNEZA_TokureiShinsei "1" they start enabled.
                Dim tokuDisabled As String = "disabled"
                If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                    tokuDisabled = ""
                End If
                sBody += "<input id=""btnRejectApply"" class=""btn btn-main btn-sub " & tokuDisabled & """ type=""button"" value=""%Edit_ListMSD_str_ApplyCancel%"" name=""btnRejectApply"" onclick=""JavaScript:EditProcMulti('R');"" />"
                sBody += "<input id=""btnApply"" class=""btn btn-primary btn-main " & tokuDisabled & """ type=""button"" value=""%Edit_ListMSD_str_OrderApply%"" name=""btnApply"" OnClick=""JavaScript:EditProcMulti('A');"" />"
            End If

        End If
        setReplace_Value("%ORDER_INFOMATION%", sOrderInfo)
        setReplace_Value("%BUTTON%", sBody)

        Dim NEW_S As String = ""
        Dim NEW_E As String = ""
        ' Competence 0 is paired with iInputRestrictIppan and competence 1 with
        ' iInputRestrictShonin; a value of 2 for the matching restriction comments out the region
        ' between %NEW_S% and %NEW_E%.
        If clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON") Then
            If _dc_loginADM(ADM.iCompetence) = 0 And Me.dc_loginOGM(OGM.iInputRestrictIppan) = 2 Then
                NEW_S = "<!--"
                NEW_E = "-->"
            End If

            If _dc_loginADM(ADM.iCompetence) = 1 And Me.dc_loginOGM(OGM.iInputRestrictShonin) = 2 Then
                NEW_S = "<!--"
                NEW_E = "-->"
            End If

        End If
        setReplace_Value("%NEW_S%", NEW_S)
        setReplace_Value("%NEW_E%", NEW_E)

    End Sub

    ''' <summary>
    ''' Only a competence "0" login gets prefilled new-entry parameters; other logins get blanks and
    ''' a plain back URL.
    ''' </summary>
    Protected Sub setNewIppanInfo()
        If Not _dc_loginADM(ADM.iCompetence).Equals("0") Then
            Call setReplace_Value("%IppanNew_sOrgaID%", "")
            Call setReplace_Value("%IppanNew_sSyainNo%", "")
            Call setReplace_Value("%IppanNew_sMeishiNo%", "")
            Call setReplace_Value("%IppanNew_lPrintSide%", "")
            Call setReplace_Value("%IppanNew_lKigawari%", "")
            Call setReplace_Value("%IppanNew_BACK_URL%", "Edit_ListMSD.aspx?lPrintSide=0")
        Else
            ' The organisation ID, employee number and the "0" print-side and kigawari values are
            ' encrypted and URI-escaped, so they can be placed in a URL or form field.
            Dim dc_ippan As New clsMSDTable("", Me.DBConnection)
            Dim dcInsData As New Dictionary(Of String, String)
            dcInsData.Add(MSD.sOrgaID, _dc_loginADM(ADM.sOrgaID))
            dcInsData.Add(MSD.sSyainNo, _dc_loginADM(ADM.sSyainNo))
            dcInsData.Add(MSD.lPrintSide, "0")
            dcInsData.Add(MSD.lKigawari, "0")
            Call setReplace_Value("%IppanNew_sOrgaID%", Uri.EscapeUriString(Me.cKey.EncryptString(_dc_loginADM(ADM.sOrgaID), "")))
            Call setReplace_Value("%IppanNew_sSyainNo%", Uri.EscapeUriString(Me.cKey.EncryptString(_dc_loginADM(ADM.sSyainNo), "")))
            Call setReplace_Value("%IppanNew_sMeishiNo%", "")
            Call setReplace_Value("%IppanNew_lPrintSide%", Uri.EscapeUriString(Me.cKey.EncryptString("0", "")))
            Call setReplace_Value("%IppanNew_lKigawari%", Uri.EscapeUriString(Me.cKey.EncryptString("0", "")))
            Call setReplace_Value("%IppanNew_BACK_URL%", "Edit_ListMSD.aspx?lPrintSide=0")
            ' The key is literal JavaScript, so this rewrites the page's EditProcMulti('I') call
            ' to EditProcMulti('II') for this user.
            Call setReplace_Value("JavaScript:EditProcMulti('I');", "JavaScript:EditProcMulti('II');")
        End If
    End Sub

    ''' <summary>
    ''' Applies only to a competence "3" login whose employee number is exactly "reference"; every
    ''' other login returns at once and leaves the placeholders as setNewIppanInfo set them.
    ''' </summary>
    Protected Sub setNewReferenceInfo()
        If Not (_dc_loginADM(ADM.iCompetence).Equals("3") And Me.dc_loginADM(ADM.sSyainNo).Equals("reference")) Then
            Return
        End If

        Dim dc_ippan As New clsMSDTable("", Me.DBConnection)
        Dim dcInsData As New Dictionary(Of String, String)
        dcInsData.Add(MSD.sOrgaID, _dc_loginADM(ADM.sOrgaID))
        dcInsData.Add(MSD.sSyainNo, "reference")
        dcInsData.Add(MSD.lPrintSide, "0")
        dcInsData.Add(MSD.lKigawari, "0")
        Call setReplace_Value("%IppanNew_sOrgaID%", Uri.EscapeUriString(Me.cKey.EncryptString(_dc_loginADM(ADM.sOrgaID), "")))
        Call setReplace_Value("%IppanNew_sSyainNo%", Uri.EscapeUriString(Me.cKey.EncryptString("reference", "")))
        Call setReplace_Value("%IppanNew_sMeishiNo%", "")
        Call setReplace_Value("%IppanNew_lPrintSide%", Uri.EscapeUriString(Me.cKey.EncryptString("0", "")))
        Call setReplace_Value("%IppanNew_lKigawari%", Uri.EscapeUriString(Me.cKey.EncryptString("0", "")))
        ' The back URL keeps sSyainNo=reference, so returning to this page still identifies the
        ' reference user.
        Call setReplace_Value("%IppanNew_BACK_URL%", "Edit_ListMSD.aspx?lPrintSide=0&sSyainNo=reference")
        Call setReplace_Value("JavaScript:EditProcMulti('I');", "JavaScript:EditProcMulti('II');")
    End Sub

    ''' <summary>
    ''' Produces three script fragments for the EditMyDataOnly rule; all are empty unless the
    ''' setting is ON and the login competence is "0" or "1".
    ''' </summary>
    Protected Sub set_editMyDataOnlyScript()
        Dim editMyDataOnlyScript1 As String = ""
        Dim editMyDataOnlyScript2 As String = ""
        Dim editMyDataOnly_DataCheck_Script As String = ""

        If (clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON")) Then
            If (_dc_loginADM(ADM.iCompetence).Equals("0") Or
                       _dc_loginADM(ADM.iCompetence).Equals("1")) Then

                editMyDataOnlyScript1 += "<script>" + vbNewLine
                ' On each checkbox change the script rebuilds the button state from every checked
                ' row, not only the one that changed.
                editMyDataOnlyScript1 += gTab(1) + "$(""input[name='chkSentaku']"").change(function(){" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "var selectors = $(""input[name='chkSentaku']:checked"");" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "if(selectors.length == 0){" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "$('#btnApply').prop('class','btn btn-main btn-sub disabled');" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "$('#btnRejectApply').prop('class','btn btn-main btn-sub disabled');" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "return;" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "var map_Apply = [];" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "var map_Reject = [];" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "for(var i = 0; i < selectors.length; i++){" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "var element = selectors.eq(i);" + vbNewLine
                ' The row's sSyainNo hidden input is found as a sibling of the checkbox's
                ' grandparent element, and rowIndex is the checkbox position among all chkSentaku
                ' inputs, used to pick the matching lOrderStatus.
                editMyDataOnlyScript1 += gTab(3) + "var td = $(element).parent().parent();" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "var input = td.siblings(""input[name='sSyainNo']"");" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "var chkboxs = $(""input[name='chkSentaku']"");" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "var rowIndex = parseInt(chkboxs.index(element),10);" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "var login_syainNo = '%EncryptLoginSyainNo%';" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "if(input.val() == login_syainNo){" + vbNewLine
                editMyDataOnlyScript1 += gTab(4) + "var orderStatus = '';" + vbNewLine
                ' One list row gives a single field with no length, so the script reads .value
                ' directly; more rows give a collection indexed by rowIndex.
                editMyDataOnlyScript1 += gTab(4) + "if(document.frm.lOrderStatus.length != undefined){" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "orderStatus = document.frm.lOrderStatus[rowIndex].value;" + vbNewLine
                editMyDataOnlyScript1 += gTab(4) + "}else{" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "orderStatus = document.frm.lOrderStatus.value;" + vbNewLine
                editMyDataOnlyScript1 += gTab(4) + "}" + vbNewLine
                ' Status '0' allows apply, '1' allows cancel, any other status or another user's
                ' row allows neither.
                editMyDataOnlyScript1 += gTab(4) + "if(orderStatus == '0'){" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Apply.push(true);" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Reject.push(false);" + vbNewLine
                editMyDataOnlyScript1 += gTab(4) + "}else if(orderStatus == '1'){" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Apply.push(false);" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Reject.push(true);" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "}else{" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Apply.push(false);" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Reject.push(false);" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "}else{" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Apply.push(false);" + vbNewLine
                editMyDataOnlyScript1 += gTab(5) + "map_Reject.push(false);" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "var btnApply_validFlg = true;" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "var btnRejectApply_validFlg = true;" + vbNewLine
                ' A button is enabled only if every checked row allows it. Example: two own rows
                ' at status '0' enable apply and disable cancel; one '0' and one '1' disable both.
                editMyDataOnlyScript1 += gTab(2) + "for(var i = 0; i < map_Apply.length; i++){" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "if(map_Apply[i] == false){" + vbNewLine
                editMyDataOnlyScript1 += gTab(4) + "btnApply_validFlg = false;" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "if(map_Reject[i] == false){" + vbNewLine
                editMyDataOnlyScript1 += gTab(4) + "btnRejectApply_validFlg = false;" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "if(btnApply_validFlg){" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "$('#btnApply').prop('class','btn btn-primary btn-main');" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}else{" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "$('#btnApply').prop('class','btn btn-main btn-sub disabled');" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "if(btnRejectApply_validFlg){" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "$('#btnRejectApply').prop('class','btn btn-main btn-sub');" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}else{" + vbNewLine
                editMyDataOnlyScript1 += gTab(3) + "$('#btnRejectApply').prop('class','btn btn-main btn-sub disabled');" + vbNewLine
                editMyDataOnlyScript1 += gTab(2) + "}" + vbNewLine
                editMyDataOnlyScript1 += gTab(1) + "});" + vbNewLine
                editMyDataOnlyScript1 += gTab(1) + "</script>" + vbNewLine

                ' Triggers a change on the first checkbox so the button state is computed once
                ' when the page loads.
                editMyDataOnlyScript2 += "$(""input[name='chkSentaku']"").eq(0).change();"
                ' Runs for mode A or R and stops at the first checked row whose encrypted employee
                ' number differs from the login's, with a separate alert for each mode.
                editMyDataOnly_DataCheck_Script += "if ( mode == ""A"" || mode == ""R""){" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(5) + "var selectors = $(""input[name='chkSentaku']:checked"");" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(5) + "for(var i = 0; i < selectors.length; i++){" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "var element = selectors.eq(i);" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "var td = $(element).parent().parent();" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "var input = td.siblings(""input[name='sSyainNo']"");" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "var chkboxs = $(""input[name='chkSentaku']"");" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "var rowIndex = parseInt(chkboxs.index(element),10);" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "var login_syainNo = '%EncryptLoginSyainNo%';" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "if(input.val() != login_syainNo && mode == ""A""){" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(7) + "alert(""自分以外の名刺データは注文申請出来ません。"");" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(7) + "return;" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "}else if(input.val() != login_syainNo && mode == ""R""){" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(7) + "alert(""自分以外の名刺データはキャンセル出来ません。"");" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(7) + "return;" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(6) + "}" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(5) + "}" + vbNewLine
                editMyDataOnly_DataCheck_Script += gTab(4) + "}" + vbNewLine

            End If
        End If

        setReplace_Value("%editMyDataOnly_ColorChange_Script1%", editMyDataOnlyScript1)
        setReplace_Value("%editMyDataOnly_ColorChange_Script2%", editMyDataOnlyScript2)
        setReplace_Value("%editMyDataOnly_DataCheck_Script%", editMyDataOnly_DataCheck_Script)
    End Sub

    ''' <summary>
    ''' When the W500 setting is ON, adds a check to the apply action (mode "A") that blocks any
    ''' checked row whose W500check value is "0"; otherwise the placeholder is empty.
    ''' </summary>
    Protected Sub set_DratatiaWhite500Script()
        Dim dratatiaWhite500_Script As String = ""
        If (clsSettingXML._dcXMLValue(ConfigKeys.W500).Equals("ON")) Then
            dratatiaWhite500_Script += "if (mode == ""A"") {" + vbNewLine
            dratatiaWhite500_Script += gTab(3) + "var sMsg;" + vbNewLine
            dratatiaWhite500_Script += gTab(3) + "sMsg = ""以下のデータは両面にホワイト５００が指定されているため、\n"";" + vbNewLine
            dratatiaWhite500_Script += gTab(3) + "sMsg += ""名刺を申請することが出来ません。\n"";" + vbNewLine
            ' arrFlg chooses between an indexed field collection, for several rows, and single
            ' form fields; chkCnt holds the indexes of the checked rows.
            dratatiaWhite500_Script += gTab(3) + "if (arrFlg) {" + vbNewLine
            dratatiaWhite500_Script += gTab(4) + "for (i = 0; i < chkCnt.length; i++) {" + vbNewLine
            dratatiaWhite500_Script += gTab(5) + "if (document.frm.W500check[chkCnt[i]].value == ""0"") {" + vbNewLine
            dratatiaWhite500_Script += gTab(6) + "sMsg += ""社員番号:"" + document.frm.dec_sSyainNo[chkCnt[i]].value + ""\n"";" + vbNewLine
            dratatiaWhite500_Script += gTab(6) + "sMsg += ""名刺番号:"" + document.frm.dec_sMeishiNo[chkCnt[i]].value + ""\n"";" + vbNewLine
            dratatiaWhite500_Script += gTab(6) + "alert(sMsg);" + vbNewLine
            dratatiaWhite500_Script += gTab(6) + "return;" + vbNewLine
            dratatiaWhite500_Script += gTab(5) + "}" + vbNewLine
            dratatiaWhite500_Script += gTab(4) + "}" + vbNewLine
            dratatiaWhite500_Script += gTab(3) + "}" + vbNewLine
            dratatiaWhite500_Script += gTab(3) + "else{" + vbNewLine
            ' The message lists only the first failing row, because the script returns right after
            ' the alert.
            dratatiaWhite500_Script += gTab(4) + "if (document.frm.W500check.value == ""0"") {" + vbNewLine
            dratatiaWhite500_Script += gTab(5) + "sMsg += ""社員番号:"" + document.frm.dec_sSyainNo.value + ""\n"";" + vbNewLine
            dratatiaWhite500_Script += gTab(5) + "sMsg += ""名刺番号:"" + document.frm.dec_sMeishiNo.value + ""\n"";" + vbNewLine
            dratatiaWhite500_Script += gTab(5) + "alert(sMsg);" + vbNewLine
            dratatiaWhite500_Script += gTab(5) + "return;" + vbNewLine
            dratatiaWhite500_Script += gTab(4) + "}" + vbNewLine
            dratatiaWhite500_Script += gTab(3) + "}" + vbNewLine
            dratatiaWhite500_Script += gTab(2) + "}" + vbNewLine
        End If
        setReplace_Value("%DratatiaWhite500_Script%", dratatiaWhite500_Script)
    End Sub

    ''' <summary>
    ''' Returns the per-row field map for outer-staff cards: iGaikinFlg "1" gets six fields and "2"
    ''' gets four, replacing everything passed in; any other flag returns dcInner unchanged.
    ''' </summary>
    Protected Function getInnerDisp_Dratatia(ByVal dcInner As Dictionary(Of String, String)) As Dictionary(Of String, String)
        getInnerDisp_Dratatia = dcInner

        If Me.dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or Me.dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
            Dim val As New Dictionary(Of String, String)
            Select Case (Me.dc_loginOGM(OGM.iGaikinFlg))
                Case "1"
                    val.Add(MSD.sAddressNm3, "オフィス")
                    val.Add(MSD.sBusyoNm1, "肩書")
                    val.Add(MSD.sSikakuNm1, "資格１")
                    val.Add(MSD.sSikakuNm2, "資格２")
                    val.Add(MSD.sFree5, "資格３")
                    val.Add(MSD.sFree6, "資格４")

                Case "2"

                    val.Add(MSD.sAddressNm3, "オフィス")
                    val.Add(MSD.sBusyoNm1, "肩書")
                    val.Add(MSD.sSikakuNm1, "資格１")
                    val.Add(MSD.sSikakuNm2, "資格２")
            End Select

            ' Assigning the function name sets the return value, so this replaces the earlier
            ' default of dcInner.
            getInnerDisp_Dratatia = val
        End If
    End Function
End Class
