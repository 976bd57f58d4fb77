' Builds the order list page. mainProc first refuses login roles that may not use the page. It
' then fills template placeholders with buttons and client-side check scripts, and assembles the
' list columns as four-string entries (data column, label, visibility flag, alignment) plus a
' dictionary of detail fields. Which columns appear is decided step by step by organisation values
' from _dc_loginOGM, login-user values from _dc_loginADM and switches read from clsSettingXML. Two
' switches can discard the assembled list and substitute a fixed layout, either DispSet_Welbetor
' or clsDratatia.DispSet_Dratatia. The overridden Make_LINE emits each data row of the rendered
' table, followed by a collapsible detail row.
Imports System.Text

Public Class Order_ListMSD
    Inherits ListMSD_PageBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Order matters here: the role check runs before any placeholder is filled, and the column
    ''' list is built in full before the two override blocks near the end. When either override
    ''' switch is set, every column added in between has no effect on the rendered table.
    ''' </summary>
    Public Overrides Sub mainProc()

        ' HTMLファイル名の指定
        HTMLFileName = "Order_ListMSD.html"
        mode = "Order"

        '権限制御

        '画面表示データ編集
        Dim tempColumns As List(Of String)
        Dim tableColumns As List(Of List(Of String))

        'DispControl
        Dim dc_FlgMSK As Boolean = False
        Dim HiddenFlg As Boolean
        Dim tempFlg As Boolean
        Dim tempHaisoValue As Dictionary(Of String, String)

        ' When clsCommon.EnableApplyFlow accepts the direct-order and multi-approval values, the
        ' ippan, dairiShinsei and dairiKanri roles are refused. Otherwise the same three roles are
        ' refused, and every role is refused when iDirectOrder is "1" or "2". Any other case
        ' leaves dc_FlgMSK False and the page carries on.
        If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then
            ' Integer.Parse throws a FormatException if the stored competence is not a whole
            ' number, so the login record must hold a numeric iCompetence for the page to render
            ' at all.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.dairiShinsei, clsCommon.iCompetence.dairiKanri
                    '従業員・代理申請者・代理承認者
                    dc_FlgMSK = True
                Case Else
                    dc_FlgMSK = False
            End Select
        Else
            ' This Select has no Case Else, so roles other than the three listed keep the False
            ' given at the declaration unless the direct-order test below sets it.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan ' 従業員
                    dc_FlgMSK = True
                Case clsCommon.iCompetence.dairiShinsei ' 代理申請者
                    dc_FlgMSK = True
                Case clsCommon.iCompetence.dairiKanri
                    dc_FlgMSK = True
            End Select
            If (_dc_loginOGM(OGM.iDirectOrder).Equals("1") Or _dc_loginOGM(OGM.iDirectOrder).Equals("2")) Then
                '管理者直接発注・直接発注いずれかの時、ログイン装置は発注装置
                '権限をすべて識格納者でみる
                dc_FlgMSK = True
            End If
        End If

        'メッセージを表示してno_auth.aspxへ遷移
        If dc_FlgMSK Then notCompetenceError()

        Call reURL()
        Call setBackValue()
        Call setReSearchButton()


        ' ボタン生成
        Call setButton()

        Call set_copyInputTag()
        ' set_OrderApprovalMax and set_DratatiaWhite500Script each replace their placeholder even
        ' when their setting is off, using an empty string, so the template marker never reaches
        ' the browser as literal text.
        Call set_OrderApprovalMax()
        Call set_DratatiaWhite500Script()

        'フォームに表示するカラムの定義
        tempColumns = New List(Of String)
        ' Make_LINE reads each entry by index: 0 is the data column, 1 the label or label
        ' placeholder, 2 a clsCommon.ListFlg value, 3 a clsCommon.htmlPosition class, and an
        ' optional 4 is an inline style. tempColumns is only scratch, so every Add stores a copy
        ' made with New List(Of String)(tempColumns). Adding tempColumns itself would make every
        ' entry the same list, and the next Clear would empty them all.
        tableColumns = New List(Of List(Of String))


        tempColumns.Clear()
        tempColumns.AddRange(New String() {MSD.sSyainNo, "%Order_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        tableColumns.Add(New List(Of String)(tempColumns))

        ' The card-number column is shown unless OGMGaikinAdd is "ON" and iGaikinFlg is "1" or
        ' "2". For example, OGMGaikinAdd "ON" with iGaikinFlg "3" still shows it.
        HiddenFlg = True
        If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) Then
            If (_dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then
                HiddenFlg = False
            End If
        End If

        If (HiddenFlg) Then
            tempColumns.Clear()
            tempColumns.AddRange(New String() {MSD.sMeishiNo, "%Order_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If
        'kigawari
        Dim isKigawari As Boolean = ((dc_loginOGM(OGM.iKigawariFlg).Equals("1")) And (Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(2) Or Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(clsCommon.iCompetence.dairiKanri))) Or (Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(clsCommon.iCompetence.seisaku))
        clsLog.Debug("isKigawari : " & isKigawari.ToString, Nothing)
        If (isKigawari) Then
            tempColumns.Clear()
            tempColumns.AddRange(New String() {MSD.lKigawari, "%Order_str_Kigawari%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        '20210818 募集人コード
        If (clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON")) Then
            ' This column uses a literal label rather than a template placeholder. It needs both
            ' DratatiaAgency "ON" and iGaikinFlg exactly "3".
            If (_dc_loginOGM(OGM.iGaikinFlg) = "3") Then
                tempColumns.Clear()
                tempColumns.AddRange(New String() {"action_DratatiaAgency", "募集人コード", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                tableColumns.Add(New List(Of String)(tempColumns))
            End If
        End If

        tempColumns.Clear()
        tempColumns.AddRange(New String() {MSD.sNameSei, "%Order_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        tableColumns.Add(New List(Of String)(tempColumns))

        '名刺種別追加
        If (clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON")) Then
            ' The card-type column needs PatternMDRT "ON" and iGaikinFlg exactly "2". Its label is
            ' also a literal.
            If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                tempColumns.Clear()
                tempColumns.AddRange(New String() {"action_lPatternMDRT", "名刺種別", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                tableColumns.Add(New List(Of String)(tempColumns))
            End If
        End If

        '上長を選択させて発注するがONの時、上長列を表示
        If ((_dc_loginOGM(OGM.iSelectShonin).Equals("1")) And (Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(clsCommon.iCompetence.shonin))) Then
            ' This column is added only for a login whose competence is shonin while iSelectShonin
            ' is "1". The noAction flag gives its cell the noaction class without hidden-sp, so it
            ' stays visible on small screens.
            tempColumns.Clear()
            tempColumns.AddRange(New String() {MSD.sShoninSyainNo, "%Order_str_ShoninSyainNo%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.left})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        '申請者を表示させない
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListShinseiSyain).Equals("ON")) Then

        Else
            ' The applicant-name column is kept unless OrderListHiddenListShinseiSyain is exactly
            ' "ON". Any other value, including an empty one, shows it.
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"action_shinseiNm", "%Order_str_ShinseiName%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        tempColumns.Clear()
        tempColumns.AddRange(New String() {MSD.dSCDAY, "%Order_str_UpdateDate%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        tableColumns.Add(New List(Of String)(tempColumns))

        ' The change column uses a narrower gaikin test than the card-number column. It is hidden
        ' only when OGMGaikinAdd is "ON" and iGaikinFlg is "2", so iGaikinFlg "1" still shows it.
        ' Its hidden_noAction flag makes Make_LINE add both hidden-sp and noaction.
        HiddenFlg = True
        If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) Then
            If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                HiddenFlg = False
            End If
        End If
        If (HiddenFlg) Then
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"action_change", "%Order_str_Change%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        '20220726 両面
        If ((clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) AndAlso (_dc_loginOGM(OGM.iGaikinFlg).Equals("1"))) Then
            'マルチオプションON且つ一般金銭の場合は選択形式で表示
            tempColumns.Clear()
            ' Both branches add the same lPrintSide data column. Only the label differs: a literal
            ' for the OGMGaikinAdd "ON" with iGaikinFlg "1" case, and the template placeholder
            ' otherwise.
            tempColumns.AddRange(New String() {"lPrintSide", "片面/両面", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        Else
            'デフォルト表示
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"lPrintSide", "%Order_str_PrintSide%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        ' dc_FlgMSK is reused from here on with a new meaning. True now means the order-status
        ' column is added.
        dc_FlgMSK = False

        ' 直接発注IDがOの時にステータスが非表示になる
        If (_dc_loginOGM(OGM.iDirectOrder).Equals("0")) Then dc_FlgMSK = True

        '■XMLの制御＞変更
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListOrderStatus).Equals("ON")) Then
            ' The final value depends only on this setting. The column is absent when
            ' OrderListHiddenListOrderStatus is "ON". Otherwise the setting value and sOrgaID go
            ' to clsWebCommon.gf_FlagCheck, and the column is shown when that check returns False.
            dc_FlgMSK = False
        Else
            '組織マスタフラグによる制御
            dc_FlgMSK = Not (clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListOrderStatus), dc_loginOGM(OGM.sOrgaID)))
        End If

        If (dc_FlgMSK) Then
            tempColumns.Clear()
            tempColumns.AddRange(New String() {MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        'XMLの制御
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListShowShinseiDate).Equals("ON")) Then
            ' The date columns use the view flag, so they carry neither hidden-sp nor noaction.
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"dShinseiDate", "%Edit_ListMSD_str_ShinseiDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        'XMLの制御
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListShowApprovalDate).Equals("ON")) Then
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"dApprovalDate", "%Edit_ListMSD_str_ApprovalDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        ' 20220301 INSERT START
        '■XMLの制御＞変更
        '承認確認ダイアログに承認者日付を表示し、ダイアログ問いかけ文言を日付特定にする
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListApprovalDisp).Equals("1")) Then
            ' This test is independent of OrderListShowApprovalDate above, and it compares against
            ' "1" rather than "ON". It appends the same dApprovalDate entry whenever
            ' OrderListApprovalDisp is "1".
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"dApprovalDate", "%Edit_ListMSD_str_ApprovalDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If
        ' 20220301 INSERT END

        If ((_dc_loginOGM(OGM.iProductMasterFlg).Equals("1")) And ((_dc_loginOGM(OGM.iDirectOrder).Equals("1")) Or (_dc_loginOGM(OGM.iDirectOrder).Equals("2")))) Then

            ' The product-name column requires iProductMasterFlg "1" together with iDirectOrder
            ' "1" or "2". The And operators evaluate every comparison.
            tempColumns.Clear()
            tempColumns.AddRange(New String() {"action_shohinNm", "%Order_str_ShoninName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            tableColumns.Add(New List(Of String)(tempColumns))

        End If

        'XMLの制御
        If (Not clsSettingXML._dcXMLValue(ConfigKeys.OrderListGNK).Equals("")) Then
            ' ShowListGNK receives the list holding every entry added so far. The preview, edit,
            ' count and remarks entries are appended only after it returns.
            clsWebCommon.ShowListGNK(clsSettingXML._dcXMLValue(ConfigKeys.OrderListGNK), tableColumns)
        End If

        tempColumns.Clear()
        ' The preview column is noAction, so its cell keeps the noaction class but is not marked
        ' hidden-sp.
        tempColumns.AddRange(New String() {"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
        tableColumns.Add(New List(Of String)(tempColumns))

        ' 編集ボタン
        tempColumns.Clear()
        tempColumns.AddRange(New String() {"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
        tableColumns.Add(New List(Of String)(tempColumns))


        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListMoskmNum).Equals("ON")) Then

        Else
            tempColumns.Clear()
            ' This column is governed by the same OrderListHiddenListMoskmNum switch as the
            ' %SCRIPT_MOSKMNUM% placeholder set near the end, which keeps table and script in
            ' step.
            tempColumns.AddRange(New String() {MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
            tableColumns.Add(New List(Of String)(tempColumns))
        End If

        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListBiko).Equals("ON")) Then

        Else
            '横河も申請時と同じフォーマットにしたいがため
            ''Pickup横河
            If (clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1")) Then

            Else
                ' The remarks column needs OrderListHiddenListBiko not "ON" and
                ' Welbetor_SelectShonin not "1". In the latter case DispSet_Welbetor supplies its
                ' own remarks column later.
                tempColumns.Clear()
                tempColumns.AddRange(New String() {MSD.sBikoHacchu, "%Order_str_Biko%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                tableColumns.Add(New List(Of String)(tempColumns))
            End If
        End If

        '出力カラム（MSD部分）の定義
        tempHaisoValue = New Dictionary(Of String, String)

        '20190304
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") _
            AndAlso dc_loginOGM.ContainsKey(OGM.lADMNewADDLink) _
            AndAlso _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
            ' tempHaisoValue maps data columns to labels for the detail block under each row. The
            ' ContainsKey test sits between the other two conditions. Because AndAlso
            ' short-circuits, an organisation record without lADMNewADDLink is never indexed,
            ' which would otherwise raise KeyNotFoundException.
            tempHaisoValue.Add(ADM.sOfficeCode, "%Edit_ListMSD_str_OfficeCode%")
        End If


        ' 配送先情報
        ' '持帰り' か '特例処理' の対応を行う
        tempFlg = False
        ' The lHaisoType field is added only when lHaisoType is "1", this setting is "ON", iHaiso
        ' is "1" and BELNEZA_TokureiShinsei is not "1".
        If _dc_loginOGM(OGM.lHaisoType).Equals("1") Then
            ' tempFlg only records the delivery-type condition here. It is consumed inside the
            ' non-special branch of the iHaiso block below.
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON") Then
                tempFlg = True
            End If
        End If

        ' HaisoMasterDispColumn is a comma-separated list of delivery field names that limits
        ' which address fields are added below.
        Dim dispHaisoColumn As String() = Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoMasterDispColumn), ",")
        ' Split on an empty setting returns one empty element, and that is the case tested here.
        ' For example, "" gives {""}, so all seven optional fields are shown. "sHaisoName,sTel"
        ' gives two names, so only name and contact are added, along with the always-present
        ' delivery code. Matching is exact, so " sTel" with a leading space would not match.
        Dim allColumnDispFlg As Boolean = CBool(IIf(dispHaisoColumn.Count() = 1 AndAlso dispHaisoColumn(0) = "", True, False))
        Dim dispHaisoName As Boolean = dispHaisoColumn.Contains("sHaisoName")
        Dim dispHaisoSend As Boolean = dispHaisoColumn.Contains("sSendName")
        Dim dispHaisoYubin As Boolean = dispHaisoColumn.Contains("sYubin")
        Dim dispHaisoAdd1 As Boolean = dispHaisoColumn.Contains("sAdd1")
        Dim dispHaisoAdd2 As Boolean = dispHaisoColumn.Contains("sAdd2")
        Dim dispHaisoAdd3 As Boolean = dispHaisoColumn.Contains("sAdd3")
        Dim dispHaisoContact As Boolean = dispHaisoColumn.Contains("sTel")

        'クレジットカード決済の場合
        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            ' Dictionary.Add throws ArgumentException on a repeated key, so each key can be added
            ' only once across all the branches below.
            tempHaisoValue.Add(MSD.sSeikyuCode, "%Order_str_SeikyuCode%")
            tempHaisoValue.Add(MSD.sSeikyuName, "%Order_str_SeikyuName%")
        End If

        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then

            ' When BELNEZA_TokureiShinsei is "1", the seven address fields are added regardless of
            ' HaisoMasterDispColumn. This branch omits the delivery code and the delivery type.
            If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                tempHaisoValue.Add(MSD.sHaisoName, "%Edit_ListMSD_str_HaisoName%")
                tempHaisoValue.Add(MSD.sHaisoAdd1, "%Edit_ListMSD_str_HaisoAddress1%")
                tempHaisoValue.Add(MSD.sHaisoAdd2, "%Edit_ListMSD_str_HaisoAddress2%")
                tempHaisoValue.Add(MSD.sHaisoAdd3, "%Edit_ListMSD_str_HaisoAddress3%")
                tempHaisoValue.Add(MSD.sHaisoContact, "%Edit_ListMSD_str_HaisoContact%")
                tempHaisoValue.Add(MSD.sHaisoYubin, "%Edit_ListMSD_str_HaisoYubin%")
                tempHaisoValue.Add(MSD.sHaisoSendName, "%Edit_ListMSD_str_Atesaki%")
            Else
                ' Outside the special case, the delivery code is always included. Only the fields
                ' that follow are filtered by HaisoMasterDispColumn.
                tempHaisoValue.Add(MSD.sHaisoCode, "%Order_str_HaisoCode%")

                If allColumnDispFlg Or dispHaisoName Then
                    tempHaisoValue.Add(MSD.sHaisoName, "%Edit_ListMSD_str_HaisoName%")
                End If
                If allColumnDispFlg Or dispHaisoSend Then
                    tempHaisoValue.Add(MSD.sHaisoSendName, "%Edit_ListMSD_str_Atesaki%")
                End If
                If allColumnDispFlg Or dispHaisoYubin Then
                    tempHaisoValue.Add(MSD.sHaisoYubin, "%Edit_ListMSD_str_HaisoYubin%")
                End If
                If allColumnDispFlg Or dispHaisoAdd1 Then
                    tempHaisoValue.Add(MSD.sHaisoAdd1, "%Edit_ListMSD_str_HaisoAddress1%")
                End If
                If allColumnDispFlg Or dispHaisoAdd2 Then
                    tempHaisoValue.Add(MSD.sHaisoAdd2, "%Edit_ListMSD_str_HaisoAddress2%")
                End If
                If allColumnDispFlg Or dispHaisoAdd3 Then
                    tempHaisoValue.Add(MSD.sHaisoAdd3, "%Edit_ListMSD_str_HaisoAddress3%")
                End If
                If allColumnDispFlg Or dispHaisoContact Then
                    tempHaisoValue.Add(MSD.sHaisoContact, "%Edit_ListMSD_str_HaisoContact%")
                End If

                ' 配送種別
                If tempFlg = True Then
                    ' The delivery type can appear only in this branch, so it never shows under
                    ' BELNEZA_TokureiShinsei "1".
                    tempHaisoValue.Add(MSD.lHaisoType, "配送種別")
                End If


            End If
        End If

        If dc_loginOGM(OGM.iSeikyu).Equals("1") Then

            If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                ' The cost code and billing contact need iSeikyu "1" and SAPUserSelectMode "ON".
                ' They are appended after any delivery fields.
                tempHaisoValue.Add(MSD.sGenkaCode, "原価コード")
                tempHaisoValue.Add(MSD.sSeikyuSyainNo, "請求先担当者")
            End If

        End If


        '配送項目を動的置換
        If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) Then
            ' For iGaikinFlg "1" or "2", this discards every detail field gathered above and
            ' returns a fixed set. For other values the same dictionary comes back unchanged.
            tempHaisoValue = getInnerDisp_Dratatia(tempHaisoValue)
        End If

        Call make_HaisoCheckScript()
        Call make_SeikyuCheckScript()
        '配送元情報を動的置換
        Call replace_haisoColumn()

        Call set_HaisoMax()

        '請求先情報を動的置換
        Call replace_seikyuColumn()

        ' Pickup brarara
        ' 20190510 Adds Start
        If (clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1")) Then
            ' When this setting is "1", every column chosen above is discarded and replaced by the
            ' fixed set from DispSet_Welbetor.
            tableColumns.Clear()
            ' The organisation id and direct-order value are passed so DispSet_Welbetor can apply
            ' the same status-column rule used above.
            Call DispSet_Welbetor(tableColumns, _dc_loginOGM(OGM.sOrgaID), _dc_loginOGM(OGM.iDirectOrder))
        End If
        ' 20190510 Adds End

        '20210818
        If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) Then
            ' This block runs after the Welbetor block, so when Welbetor_SelectShonin is "1" and
            ' OGMGaikinAdd is "ON" together, this layout is the one rendered. CInt throws if
            ' iGaikinFlg is not numeric.
            tableColumns.Clear()
            Call clsDratatia.DispSet_Dratatia(tableColumns, _dc_loginOGM(OGM.sOrgaID), CInt(_dc_loginOGM(OGM.iGaikinFlg)))
        End If

        Call Make_ListHTML(MSD.tableName, tableColumns, tempHaisoValue, 1, 0)

        ' "//" is a JavaScript line-comment marker. When a column is hidden by its switch, the
        ' script text following the matching placeholder is disabled as well. Otherwise nothing is
        ' inserted. IIf evaluates both arguments and returns Object.
        setReplace_Value("%SCRIPT_MOSKMNUM%", IIf(clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListMoskmNum).Equals("ON"), "//", ""))
        setReplace_Value("%SCRIPT_BIKO%", IIf(clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListBiko).Equals("ON"), "//", ""))

        ' POSTデータがあれば変換（X・O・R 等）
        Call setReplace_Value("%Search_OrderStatus%", Me("lOrderStatus"))

    End Sub


    ''' <summary>
    ''' Fills the reject-button placeholder and a pair of HTML-comment markers. Both are decided by
    ''' the login's competence and approval values plus EditMyDataOnly.
    ''' </summary>
    Protected Sub setButton()


        Dim sBtnReject As String = ""

        ' The reject button is added unless the stored competence text equals
        ' CInt(dairiShinsei).ToString(), or iDirectOrder is "2". The comparison is textual, so a
        ' padded or zero-prefixed stored value would not count as dairiShinsei.
        If (Not (_dc_loginADM(ADM.iCompetence).Equals(CInt(clsCommon.iCompetence.dairiShinsei).ToString()) Or _dc_loginOGM(OGM.iDirectOrder).Equals("2"))) Then
            '(▲)却下※却下は操作者除く、代理申請以外のエンティティに表示
            '直接発注(2)の時は表示しない
            sBtnReject = sBtnReject & "<input id=""btnReject"" class=""btn btn-main btn-sub disabled"" type=""button"" value=""却下"" name=""btnReject"" onclick=""JavaScript:EditProcMulti('R');"" />"

        End If


        'システム管理者
        '一般ユーザー
        '代理発注者（マルチ「承認不要」）
        '  の時のみ、発注データのみを社員に表示させるか
        If clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON") _
            And (_dc_loginADM(ADM.iCompetence).Equals("1") Or _dc_loginADM(ADM.iCompetence).Equals("4")) _
            And (_dc_loginADM(ADM.lApproval).Equals("0") Or _dc_loginADM(ADM.lApproval).Equals("1")) Then
            ' This uses the same three-part condition as the markers below: EditMyDataOnly "ON",
            ' competence "1" or "4", and lApproval "0" or "1". For example, competence "4" with
            ' lApproval "1" and the switch on clears the button even when the test above added it.
            sBtnReject = ""
        End If
        Call setReplace_Value("%REJECT_BUTTON%", sBtnReject)

        'システム管理者
        '一般ユーザー
        '代理発注者（マルチ「承認不要」）
        '  の時のみ、発注データのみを社員に表示させるか
        Dim sHidden_S As String = ""
        Dim sHidden_E As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON") _
            And (_dc_loginADM(ADM.iCompetence).Equals("1") Or _dc_loginADM(ADM.iCompetence).Equals("4")) _
            And (_dc_loginADM(ADM.lApproval).Equals("0") Or _dc_loginADM(ADM.lApproval).Equals("1")) Then
            ' These markers wrap the template section between %SHOHINNOTORDER_S% and
            ' %SHOHINNOTORDER_E% in an HTML comment, so the browser does not display it. When the
            ' condition fails, both are replaced with empty strings and the section shows.
            sHidden_S = "<!--"
            sHidden_E = "-->"
        End If
        Call setReplace_Value("%SHOHINNOTORDER_S%", sHidden_S)
        Call setReplace_Value("%SHOHINNOTORDER_E%", sHidden_E)

    End Sub

    ''' <summary>
    ''' 発注依頼扱いで上長承認に回す場合、見積超過・与信超過を防止する
    ''' </summary>
    Private Sub set_OrderApprovalMax()

        Dim sScript As String = ""

        ' The setting text is inserted into the script as-is, so it must be a number. For example,
        ' "30" produces a test of chkCnt.length > 30 whose alert quotes 30 and then returns from
        ' the enclosing script function, so ticking 31 rows stops there. An empty setting yields
        ' no snippet and therefore no limit.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.OrderApprovalMax) = "" Then
            sScript = "if (chkCnt.length > " & clsSettingXML._dcXMLValue(ConfigKeys.OrderApprovalMax) & ") {" & vbCrLf
            sScript = sScript & Space(16) & "alert('一度に注文できる件数は" & clsSettingXML._dcXMLValue(ConfigKeys.OrderApprovalMax) & "件までです。\n選択されている件数：' + chkCnt.length );" & vbCrLf
            sScript = sScript & Space(16) & "return;" & vbCrLf
            sScript = sScript & Space(12) & "}" & vbCrLf
        End If

        Call setReplace_Value("%OrderApprovalMax%", sScript)

    End Sub

    ''' <summary>一覧の行サマリー表示編集</summary>
    ''' <param name="dbList">データ</param>
    ''' <param name="ViewColumnList">表示カラムDictionary</param>
    ''' <param name="boxState">boxState 0：チェックをさせない 0以外：チェックをさせる</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Make_LINE(ByVal dbList As clsDataTable, ByVal ViewColumnList As List(Of List(Of String)), Optional ByVal ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional ByVal boxState As Integer = 1) As String
        ' Per data row, this emits one selection cell chosen by boxState, one cell per listed
        ' column that exists, hidden key fields, and a plus-button cell. It then appends a detail
        ' row, so each record produces exactly two table rows.
        Dim html As New StringBuilder
        Dim key As List(Of String)
        Dim lineCount As Integer
        Dim DetailShow As Boolean
        Dim DetailColumn As Integer

        key = dbList.GetTableKey()
        lineCount = 1

        'データ編集
        For Each DataRowObj As DataRow In dbList.TableValue.Rows()
            ':[ROW]
            html.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf)

            ' boxState　＝　1 チェックボックスOrチェック色（ステータスで可変）
            Select Case boxState
                ' boxState 0 gives a radio button and 2 a bare hidden input outside any cell. Any
                ' value other than 0, 1 and 2 emits no selection element for the row.
                Case 0
                    html.Append(clsCommon.gTab(7) & "<td class=""noaction chkcell""><label><input type=""radio"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
                ' In case 1, a row gets a hidden zero-value input instead of a checkbox when its
                ' status is "1" and one of two conditions holds. Either lMultiApproval is "1" and
                ' the row's lApproval differs from the login's, or iSelectShonin is "1" and the
                ' login's employee number differs from the row's approver. For example, with
                ' iSelectShonin "1", a status-"1" row assigned to another approver cannot be
                ' ticked.
                Case 1
                    '与信管理が必要な時、承認権限のない行はdisabled
                    '注文ステータスが申請中
                    If ((dc_loginOGM(OGM.lMultiApproval).Equals("1") And DataRowObj(MSK.lOrderStatus).Equals("1")) And DataRowObj(MSK.lApproval) <> dc_loginADM(MSK.lApproval)) Then
                        html.Append(clsCommon.gTab(7) & "<td class=""chkcell""><input type=""hidden"" name=""chkSentaku"" value=""0"" checked=""false""></td>" & vbCrLf)
                    ElseIf ((dc_loginOGM(OGM.iSelectShonin).Equals("1") And DataRowObj(MSK.lOrderStatus).Equals("1")) And dc_loginADM(ADM.sSyainNo) <> DataRowObj(MSK.sShoninSyainNo)) Then
                        html.Append(clsCommon.gTab(7) & "<td class=""chkcell""><input type=""hidden"" name=""chkSentaku"" value=""0"" checked=""false""></td>" & vbCrLf)
                    Else
                        html.Append(clsCommon.gTab(7) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
                    End If
                Case 2
                    html.Append(clsCommon.gTab(7) & "<input type=""hidden"" name=""chkSentaku"" value=""0"">" & vbCrLf)
            End Select

            For Each temp As List(Of String) In ViewColumnList
                ' An empty entry is skipped. Any non-empty entry must hold at least four items,
                ' because indexes 1 to 3 are read without a check.
                If temp.Count > 0 Then '定義でカラムを指定してなければスキップ

                    Dim dbColumn As String = temp(0)
                    Dim dispCoumn As String = temp(1)
                    Dim hiddenFlg As Boolean = temp(2).Equals(clsCommon.ListFlg.spHidden)
                    Dim noAction As Boolean = temp(2).Equals(clsCommon.ListFlg.noAction)
                    Dim position As String = temp(3)

                    Dim style As String = String.Empty
                    ' The empty Then branch keeps the spHidden and noAction results computed
                    ' above. Only hidden_noAction sets both flags.
                    If Not temp(2).Equals(clsCommon.ListFlg.hidden_noAction) Then
                    Else
                        hiddenFlg = True
                        noAction = True
                    End If
                    ' Index 4 is optional. With a four-item entry the access throws, the empty
                    ' Catch leaves style empty, and no style attribute is written.
                    Try
                        style = temp(4)
                    Catch ex As Exception
                    End Try

                    ' Pseudo-columns whose name contains "action" bypass the table check, and
                    ' valueConvertTableData produces their content. Other names missing from the
                    ' table are logged and skipped, so that row has one cell fewer.
                    If dbList.GetColumns().Contains(dbColumn) _
                        Or (dbColumn.Contains("action")) Then

                        ' The converted value is placed between the td tags as returned, with no
                        ' further encoding in this method.
                        Dim be As String = valueConvertTableData(dbColumn, DataRowObj)

                        html.Append(clsCommon.gTab(7) & "<td")

                        html.Append(" class=""" & position)
                        If hiddenFlg Then
                            html.Append(" hidden-sp")
                        End If
                        If noAction Then
                            html.Append(" noaction")
                        End If
                        html.Append("""")
                        '任意override css
                        If Not style.Equals("") Then
                            html.Append(" style=""" & style & """ ")
                        End If
                        html.Append(" data-label=""" & dispCoumn & """>" & be & "</td>" & vbCrLf)
                    Else
                        clsLog.Debug(dbColumn _
                                & "はDB" & dbList.TableName & "に存在しないカラムです。", Nothing)
                    End If
                End If
            Next

            'キーの設定
            html.AppendLine(setHiddenPK(key, DataRowObj))

            ' Worked example: 8 column entries give DetailColumn 9 with no detail fields, and the
            ' plus cell gets shown-sp. With detail fields it rises to 10, which becomes the
            ' COLSPAN of the detail cell.
            DetailColumn = ViewColumnList.Count + 1
            DetailShow = True
            ' A Nothing dictionary and an empty one are both treated as having no detail fields.
            If IsNothing(ViewInnerColumnDictionary) Then
                DetailShow = False
            ElseIf ViewInnerColumnDictionary.Count = 0 Then
                DetailShow = False
            End If

            '詳細＋ボタン
            html.Append(clsCommon.gTab(7) & "<td")
            If DetailShow = False Then
                html.Append(" class=""center shown-sp""")
            Else
                html.Append(" class=""center""")
                DetailColumn += 1
            End If
            html.Append("><span class=""center accordion icon-plus""></span></td>" & vbCrLf)

            html.Append(clsCommon.gTab(6) & "</tr>" & vbCrLf)


            ' With detail fields, each key becomes a dl with its label as dt and the converted row
            ' value as dd, in the dictionary's enumeration order.
            If DetailShow = True Then
                Dim beforeLeft As String = ""
                Dim befLeftBeforeData As String = ""
                Dim firstLoad As Boolean = False

                html.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf) ':DETAIL ROW
                html.Append(clsCommon.gTab(7) & "<td COLSPAN=""" & DetailColumn & """>" & vbCrLf) ':DETAIL CELL
                html.Append(clsCommon.gTab(8) & "<div class=""inner-data inner-browse"">" & vbCrLf) ':DETAIL DIV

                For Each columnKey As String In ViewInnerColumnDictionary.Keys

                    html.Append(clsCommon.gTab(9) & "<dl>" & vbCrLf)
                    html.Append(clsCommon.gTab(10) & "<dt>" & ViewInnerColumnDictionary.Item(columnKey) & "</dt><dd>" & valueConvertTableData(columnKey, DataRowObj) & "</dd>" & vbCrLf)
                    html.Append(clsCommon.gTab(9) & "</dl>" & vbCrLf)
                Next

                html.Append(clsCommon.gTab(8) & "</div>" & vbCrLf) ':DETAIL DIV
                html.Append(clsCommon.gTab(8) & "</td>" & vbCrLf) ':DETAIL CELL
                html.Append(clsCommon.gTab(7) & "</tr>" & vbCrLf) ':DETAIL ROW
            Else
                ' Without detail fields, the same detail row is still written with an empty div,
                ' so the two-rows-per-record layout holds either way.
                html.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf) ':DETAIL ROW
                html.Append(clsCommon.gTab(7) & "<td COLSPAN=""" & DetailColumn & """>" & vbCrLf) ':DETAIL CELL
                html.Append(clsCommon.gTab(8) & "<div class=""inner-data inner-browse"">" & vbCrLf) ':DETAIL DIV
                html.Append(clsCommon.gTab(8) & "</div>" & vbCrLf) ':DETAIL DIV
                html.Append(clsCommon.gTab(8) & "</td>" & vbCrLf) ':DETAIL CELL
                html.Append(clsCommon.gTab(7) & "</tr>" & vbCrLf) ':DETAIL ROW

            End If
        Next

        Return html.ToString()
    End Function

    ''' <summary>
    ''' 横河の場合は、処理担当者名と、請求番号を発注前に入力し、システム上に保管したいとの事
    ''' 処理担当者は承認者として、請求備考は発注備考として追加で設定入力を行う
    ''' </summary>
    ''' <param name="lstMSDDisp">一覧の表示データを受け取る</param>
    Private Shared Sub DispSet_Welbetor(lstMSDDisp As List(Of List(Of String)), sOrgaID As String, sDirectOrder As String)

        ' This method is Shared, so it reads only its parameters and clsSettingXML. It appends to
        ' the list it is given without clearing it; mainProc clears the list before calling.
        Dim lstMSDDispColumn As List(Of String)
        Dim dc_FlgMSK As Boolean

        lstMSDDispColumn = New List(Of String)

        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {MSD.sSyainNo, "%Order_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {MSD.sMeishiNo, "%Order_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {MSD.sNameSei, "%Order_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        'change
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {"action_change", "%Order_str_Change%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        'PrintSide
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {"lPrintSide", "%Order_str_PrintSide%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        dc_FlgMSK = False

        ' 直接発注IDがOの時にステータスが非表示になる
        If (sDirectOrder = "0") Then dc_FlgMSK = True

        '■XMLの制御＞変更
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListOrderStatus).Equals("ON")) Then
            ' Same rule as in mainProc: the status column is hidden when the setting is "ON", and
            ' otherwise shown when gf_FlagCheck returns False for the passed sOrgaID.
            dc_FlgMSK = False
        Else
            '組織マスタフラグによる制御
            dc_FlgMSK = Not (clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListOrderStatus), sOrgaID))
        End If

        If (dc_FlgMSK) Then
            lstMSDDispColumn.Clear()
            lstMSDDispColumn.AddRange(New String() {MSD.lOrderStatus, "%Order_str_Status%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))
        End If

        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {"action_Preview", "%Order_Button_Preview%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        ' 編集ボタン
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))


        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderListHiddenListMoskmNum).Equals("ON")) Then

        Else
            '横河もシップマネージャ番号必要ー
            lstMSDDispColumn.Clear()
            ' The count column follows OrderListHiddenListMoskmNum here too, matching the
            ' %SCRIPT_MOSKMNUM% replacement made in mainProc.
            lstMSDDispColumn.AddRange(New String() {MSD.lMoskmNum, "%Order_str_MoskmNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
            lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))
        End If

        '受取先[ロケーションコード+氏名]
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {MSD.sHaisoName, "受取先(ロケーションコード+氏名)", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        '予算コード
        lstMSDDispColumn.Clear()
        ' Both billing columns use action_ names, so Make_LINE renders them even though no table
        ' column has those names.
        lstMSDDispColumn.AddRange(New String() {"action_sSeikyuCodeA", "予算コード", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        '請求備考
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {"action_sSeikyuCodeB", "請求備考", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        '承認日
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {"dApprovalDate", "%Edit_ListMSD_str_ApprovalDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

        '発注備考
        lstMSDDispColumn.Clear()
        lstMSDDispColumn.AddRange(New String() {MSD.sBikoHacchu, "発注備考<br>※却下の場合は、却下理由", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        lstMSDDisp.Add(New List(Of String)(lstMSDDispColumn))

    End Sub

    ''' <summary>
    ''' W500選択  両面時非表示  20210401
    ''' </summary>
    Protected Sub set_DratatiaWhite500Script()
        ' Builds a client-side check only when W500 is "ON"; otherwise the placeholder becomes
        ' empty. In the generated script, mode is a JavaScript variable, unrelated to the
        ' server-side mode set in mainProc. When arrFlg is true, the form fields are arrays
        ' indexed through chkCnt; otherwise they are single fields. The check stops at the first
        ' selected row whose W500check is "0" and alerts that row's employee and card numbers
        ' taken from the dec_ fields.
        Dim sScript As String = ""

        If (clsSettingXML._dcXMLValue(ConfigKeys.W500).Equals("ON")) Then
            sScript += "if (mode == ""O"") {" & vbCrLf
            sScript += clsCommon.gTab(3) & "var sMsg;" & vbCrLf
            sScript += clsCommon.gTab(3) & "sMsg = ""以下のデータは両面にホワイト５００が指定されているため、\n"";" & vbCrLf
            sScript += clsCommon.gTab(3) & "sMsg += ""名刺を承認することが出来ません。\n"";" & vbCrLf

            sScript += clsCommon.gTab(3) & "if (arrFlg) {" & vbCrLf
            sScript += clsCommon.gTab(4) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            sScript += clsCommon.gTab(5) & "if (document.frm.W500check[chkCnt[i]].value == ""0"") {" & vbCrLf
            sScript += clsCommon.gTab(6) & "sMsg += ""社員番号:"" + document.frm.dec_sSyainNo[chkCnt[i]].value + ""\n"";" & vbCrLf
            sScript += clsCommon.gTab(6) & "sMsg += ""名刺番号:"" + document.frm.dec_sMeishiNo[chkCnt[i]].value + ""\n"";" & vbCrLf
            sScript += clsCommon.gTab(6) & "alert(sMsg);" & vbCrLf
            sScript += clsCommon.gTab(6) & "return;" & vbCrLf
            sScript += clsCommon.gTab(5) & "}" & vbCrLf
            sScript += clsCommon.gTab(4) & "}" & vbCrLf
            sScript += clsCommon.gTab(3) & "}" & vbCrLf
            sScript += clsCommon.gTab(3) & "else{" & vbCrLf
            sScript += clsCommon.gTab(4) & "if (document.frm.W500check.value == ""0"") {" & vbCrLf
            sScript += clsCommon.gTab(5) & "sMsg += ""社員番号:"" + document.frm.dec_sSyainNo.value + ""\n"";" & vbCrLf
            sScript += clsCommon.gTab(5) & "sMsg += ""名刺番号:"" + document.frm.dec_sMeishiNo.value + ""\n"";" & vbCrLf
            sScript += clsCommon.gTab(5) & "alert(sMsg);" & vbCrLf
            sScript += clsCommon.gTab(5) & "return;" & vbCrLf
            sScript += clsCommon.gTab(4) & "}" & vbCrLf
            sScript += clsCommon.gTab(3) & "}" & vbCrLf
            sScript += clsCommon.gTab(2) & "}" & vbCrLf
        End If

        Call setReplace_Value("%DratatiaWhite500_Script%", sScript)

    End Sub

    ''' <summary>
    ''' Returns the dictionary it was given, the same instance, unless iGaikinFlg is "1" or "2". In
    ''' those cases a new dictionary replaces it: "1" yields six entries, with sFree5 and sFree6
    ''' labelled as the third and fourth qualifications, and "2" yields only the first four.
    ''' </summary>
    Protected Function getInnerDisp_Dratatia(ByVal dcInner As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim rtnDC As Dictionary(Of String, String)

        rtnDC = dcInner

        If (_dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then
            '肩書、資格No、最終学歴 非表示
            Dim dc As Dictionary(Of String, String)
            dc = New Dictionary(Of String, String)

            Select Case _dc_loginOGM(OGM.iGaikinFlg)
                Case "1" '一般金銭
                    dc.Add(MSD.sAddressNm3, "オフィス")
                    dc.Add(MSD.sBusyoNm1, "肩書")
                    dc.Add(MSD.sSikakuNm1, "資格１")
                    dc.Add(MSD.sSikakuNm2, "資格２")
                    dc.Add(MSD.sFree5, "資格３")
                    dc.Add(MSD.sFree6, "資格４")
                Case "2" 'MDRT
                    dc.Add(MSD.sAddressNm3, "オフィス")
                    dc.Add(MSD.sBusyoNm1, "肩書")
                    dc.Add(MSD.sSikakuNm1, "資格１")
                    dc.Add(MSD.sSikakuNm2, "資格２")
            End Select

            rtnDC = dc
        End If


        Return rtnDC
    End Function

End Class
