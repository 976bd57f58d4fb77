' Builds the order search page: mainProc picks the HTML template and calls notCompetenceError when
' the login competence or direct-order setting fails its check, then runs a fixed chain of
' setters. Each setter passes values to template placeholders through setReplace_Value. Most
' setters switch template blocks on or off by putting "<!--" and "-->" into paired start and end
' placeholders, or "//" in front of script lines. The values come from login organisation data,
' login account data, request values and XML settings. The order-status setter applies its rules
' in sequence, so a later matching rule overrides the markers an earlier one chose.
Imports System.Linq.Enumerable
Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsWebCommon
Imports BizCardWEB.clsSettingXML

Public Class Order_SearchMSD : Inherits MasterSearch_pageBase


    Public Overrides Sub mainProc()
        HTMLFileName = "Order_SearchMSD.html"
        ' Starts False, so in the Else branch any competence other than ippan or dairiShinsei
        ' stays allowed unless the direct-order setting is "1" or "2".
        Dim bCheck = False

        If EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then
            ' Integer.Parse throws if the stored competence is not an integer string.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.dairiShinsei
                    bCheck = True
                Case Else
                    bCheck = False
            End Select
        Else
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.dairiShinsei
                    bCheck = True
            End Select

            If _dc_loginOGM(OGM.iDirectOrder).Equals("1") Or _dc_loginOGM(OGM.iDirectOrder).Equals("2") Then bCheck = True
        End If

        ' A true bCheck means refusal. With the apply flow off, ippan, dairiShinsei and
        ' direct-order settings "1" or "2" are all refused, while with it on only ippan and
        ' dairiShinsei are.
        If bCheck Then notCompetenceError()

        ' The setters below write disjoint placeholders and share no local state.
        set_SearchDataMSD()

        ' 社員番号
        set_sSyainNo()

        ' 名刺No
        set_sMeishiNo()

        ' 管理ID
        set_KanriID()

        '名刺状態
        set_meishiStatus()

        ' 承認者申請時表示されるhidden項目
        set_selectShonin()

        ' 承認レベル
        set_approvalLevel()

    End Sub

    Protected Sub set_sSyainNo()

        ' The length setting is passed as stored, while the entered employee number is
        ' HTML-encoded before it is echoed back into the form.
        Dim sSyainNo_Length As String = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        Dim sSyainNoValue As String = System.Web.HttpUtility.HtmlEncode(Me(MSD.sSyainNo))

        setReplace_Value("%SYAINNO_LENGTH%", sSyainNo_Length)
        setReplace_Value("%SYAINNOVALUE%", sSyainNoValue)

    End Sub

    Protected Sub set_sMeishiNo()

        Dim sMeishiNoValue As String = System.Web.HttpUtility.HtmlEncode(Me(MSD.sMeishiNo))
        setReplace_Value("%MEISHINOVALUE%", sMeishiNoValue)

    End Sub

    Protected Sub set_KanriID()

        ' Defaulting to comment markers hides the %KANRIID_S%..%KANRIID_E% block; only the exact,
        ' case-sensitive setting "ON" empties them.
        Dim sKanri_S As String = "<!--"
        Dim sKanri_E As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.OrderSearchKanriID).Equals("ON") Then
            sKanri_S = ""
            sKanri_E = ""
        End If
        setReplace_Value("%KANRIID_S%", sKanri_S)
        setReplace_Value("%KANRIID_E%", sKanri_E)


        ' Read with the literal key "sKanriID" rather than an MSD member, and encoded even when
        ' the block stays hidden.
        Dim sKanriID As String = System.Web.HttpUtility.HtmlEncode(Me("sKanriID"))
        setReplace_Value("%KANRIIDVALUE%", sKanriID)

    End Sub

    Protected Sub set_meishiStatus()

        ' set_checked fills these slots from sUseStatus; below, slot 1 feeds %checkorder0% and
        ' slot 0 feeds %checkorder1%.
        Dim checked(2) As String
        checked(0) = ""
        checked(1) = ""
        checked(2) = ""

        ' Defaults to 1 when the browser sent no order status; a value that was sent but is not
        ' numeric becomes 2.
        Dim sUseStatus As Integer = 1
        ' The variable names do not match their placeholders: sHiddenOrderStatus_* fill
        ' %INPUT_ORDERSTATUS_*%, sInputOrderStatusNoTouched_* fill %HIDDEN_ORDERSTATUS_*%, the
        ' *_yet pair fills %INPUT_ORDERSTATUS_ALL_*%, and sInputOrderStatusAll_* fill
        ' %INPUT_ORDERSTATUS_NOTSHINSEI_*%.
        Dim sInputOrderStatusNoTouched_S, sInputOrderStatusNoTouched_E As String
        sInputOrderStatusNoTouched_S = String.Empty
        sInputOrderStatusNoTouched_E = String.Empty
        Dim sHiddenOrderStatus_Start, sHiddenOrderStatus_End As String
        sHiddenOrderStatus_Start = String.Empty
        sHiddenOrderStatus_End = String.Empty
        Dim sInputOrderStatusAll_S, sInputOrderStatusAll_E, sScriptOrderStatus As String
        sInputOrderStatusAll_S = String.Empty
        sInputOrderStatusAll_E = String.Empty
        sScriptOrderStatus = String.Empty

        Dim sHiddenOrderStatus_Start_yet, sHiddenOrderStatus_End_yet As String
        sHiddenOrderStatus_Start_yet = String.Empty
        sHiddenOrderStatus_End_yet = String.Empty

        'よく知らない仕様 2022/11/04
        If browserData.Keys.Contains(MSD.lOrderStatus) Then
            If IsNumeric(Me(MSD.lOrderStatus)) Then
                sUseStatus = Integer.Parse(Me(MSD.lOrderStatus))
            Else
                sUseStatus = 2
            End If
        End If

        ' 入力ラジオをhiddenにする場合　2023/06/17 押印書類管理
        If _dc_loginOGM(OGM.iSelectShonin).Equals("1") Or _dc_loginOGM(OGM.iDirectOrder).Equals("2") Then
            ' Hides the radio block and comments out its script line, leaving the hidden-field
            ' block visible; no radio is marked on this path.
            sHiddenOrderStatus_Start = "<!--"
            sHiddenOrderStatus_End = "-->"
            sScriptOrderStatus = "//"
        Else
            ' The reverse case: the hidden-field block is commented out and the radios get their
            ' checked states; this is the only place %checkorder2% is set.
            sInputOrderStatusNoTouched_S = "<!--"
            sInputOrderStatusNoTouched_E = "-->"
            set_checked(sUseStatus, checked)
            setReplace_Value("%checkorder0%", checked(1))
            setReplace_Value("%checkorder1%", checked(0))
            setReplace_Value("%checkorder2%", checked(2)) ' default=empty
        End If

        ' 状態ラジオボタンの選択と発注時表示設定 2023/03/22
        If _dc_loginOGM(OGM.iSelectShonin).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.SearchOrderStatusOnOrder_SearchMSD).Equals("ON") Then
            ' iSelectShonin "1" always takes the hide-radio path above, so this block undoes it:
            ' it shows the radios, marks them, and hides both the hidden-field block and the ALL
            ' block.
            sInputOrderStatusNoTouched_S = "<!--"
            sInputOrderStatusNoTouched_E = "-->"
            sHiddenOrderStatus_Start_yet = "<!--"     ' 2024/07/24
            sHiddenOrderStatus_End_yet = "-->"       ' 2024/07/24
            sScriptOrderStatus = String.Empty
            sHiddenOrderStatus_Start = String.Empty
            sHiddenOrderStatus_End = String.Empty
            set_checked(sUseStatus, checked)
            setReplace_Value("%checkorder0%", checked(1))
            setReplace_Value("%checkorder1%", checked(0))
        End If

        Dim sOrderStatusValue As String
        ' This is the value sent through %ORDERSTATUSVALUE%; it stays "1" when the hidden-status
        ' setting is empty.
        sOrderStatusValue = CStr(1)

        ' オーダー状態検索固定値設定  2021/04/27 非表示状態
        If Not (clsSettingXML._dcXMLValue(ConfigKeys.OrderSearchHiddenOrderStatus).Equals(String.Empty)) Then
            Dim Flag As Boolean = True
            ' The setting is either a plain value or "value|orgID,orgID", and a value of "2" is
            ' sent as empty. For example, "2|A01,B02" with login organisation "b02" gives an empty
            ' value and Flag True, while "C03" also gives an empty value but Flag False, which
            ' leaves the markers unchanged.
            Dim setting As String = clsSettingXML._dcXMLValue(ConfigKeys.OrderSearchHiddenOrderStatus)
            sOrderStatusValue = setting
            If sOrderStatusValue = "2" Then
                sOrderStatusValue = ""
            End If
            Dim orderstatusSetting As String() = setting.Split("|")
            If orderstatusSetting.Count > 1 Then
                Dim setOrgaIDs As String() = orderstatusSetting(1).Split(",")
                Dim approval As Boolean = False
                For Each setOrgaID As String In setOrgaIDs
                    If (setOrgaID.ToLower() = _dc_loginOGM(OGM.sOrgaID).ToLower()) Then
                        approval = True
                        Exit For
                    End If
                Next
                sOrderStatusValue = orderstatusSetting(0)
                If sOrderStatusValue = "2" Then
                    sOrderStatusValue = ""
                End If
                Flag = approval
            End If
            ' Flag stays True for a setting without "|", so such a setting fixes the status for
            ' every organisation.
            If Flag Then
                sHiddenOrderStatus_Start = "<!--"
                sHiddenOrderStatus_End = "-->"
                sInputOrderStatusNoTouched_S = ""
                sInputOrderStatusNoTouched_E = ""
                sScriptOrderStatus = "//"
            End If
        End If

        '  MYPLUSオーダーではオーダー状態に対し推奨機能を呼ぶため、オーダー状態検索値を指定不可に対応する。 2022/06/15
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            ' Runs after the hidden-status rule and overrides its markers. Only the
            ' %INPUT_ORDERSTATUS% pair of the four block pairs stays visible, the script line is
            ' commented out and %checkorder0% is forced to checked; sOrderStatusValue keeps what
            ' was chosen above.
            sInputOrderStatusAll_S = "<!--"
            sInputOrderStatusAll_E = "-->"
            sInputOrderStatusNoTouched_S = "<!--"
            sInputOrderStatusNoTouched_E = "-->"
            sHiddenOrderStatus_Start_yet = "<!--"    ' 2024/07/24
            sHiddenOrderStatus_End_yet = "-->"   ' 2024/07/24
            sScriptOrderStatus = "//"
            sHiddenOrderStatus_Start = String.Empty
            sHiddenOrderStatus_End = String.Empty
            setReplace_Value("%checkorder0%", "checked")
        End If

        ' オーダー状態検索値を指定不可に対応する。
        If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixOrderSearchStatus).Equals("ON") Then
            ' Sets the same markers and the same check as the previous block, so either setting
            ' set to ON gives the same page.
            sInputOrderStatusNoTouched_S = "<!--"
            sInputOrderStatusNoTouched_E = "-->"
            sInputOrderStatusAll_S = "<!--"
            sInputOrderStatusAll_E = "-->"
            sHiddenOrderStatus_Start_yet = "<!--"   ' 2024/07/24
            sHiddenOrderStatus_End_yet = "-->"   ' 2024/07/24
            sScriptOrderStatus = "//"
            sHiddenOrderStatus_Start = String.Empty
            sHiddenOrderStatus_End = String.Empty
            setReplace_Value("%checkorder0%", "checked")
        End If

        ' All markers are written once here, after every rule has run, so the last rule that
        ' changed a variable decides its block.
        setReplace_Value("%ORDERSTATUSVALUE%", sOrderStatusValue)
        setReplace_Value("%INPUT_ORDERSTATUS_S%", sHiddenOrderStatus_Start)
        setReplace_Value("%INPUT_ORDERSTATUS_E%", sHiddenOrderStatus_End)
        setReplace_Value("%HIDDEN_ORDERSTATUS_S%", sInputOrderStatusNoTouched_S)
        setReplace_Value("%HIDDEN_ORDERSTATUS_E%", sInputOrderStatusNoTouched_E)
        setReplace_Value("%ScriptOrderStatus%", sScriptOrderStatus)
        setReplace_Value("%INPUT_ORDERSTATUS_ALL_S%", sHiddenOrderStatus_Start_yet)
        setReplace_Value("%INPUT_ORDERSTATUS_ALL_E%", sHiddenOrderStatus_End_yet)
        setReplace_Value("%INPUT_ORDERSTATUS_NOTSHINSEI_S%", sInputOrderStatusAll_S)
        setReplace_Value("%INPUT_ORDERSTATUS_NOTSHINSEI_E%", sInputOrderStatusAll_E)

        ' 承認レベルのチェック
        Dim lvCheck As String = ""
        Dim lvCheckScrpt As String = ""
        ' The checkbox appears only when multi-approval is "1", iSelectShonin is exactly "0" and
        ' competence is not "3"; in every other case both placeholders become empty.
        If _dc_loginOGM(OGM.lMultiApproval).Equals("1") And _dc_loginOGM(OGM.iSelectShonin).Equals("0") Then
            If Not (_dc_loginADM(ADM.iCompetence).Equals("3")) Then
                ' Any non-empty lvCheck request value keeps the box checked on the returned page.
                Dim lvChecked = CStr(IIf(Me("lvCheck").Equals(""), "", "checked"))
                lvCheck = "<label class=""label-radio"" for=""lvCheck""><input type=""checkbox"" name=""lvCheck"" id=""lvCheck"" value=""1"" " & lvChecked & ">%Order_SearchMSD_str_checkApLv%</label>"
                lvCheckScrpt = "lvCheck = document.frm.lvCheck.checked;"
            End If
        End If

        setReplace_Value("%lvcheck%", lvCheck)
        setReplace_Value("%lvcheckscrpt%", lvCheckScrpt)
    End Sub

    Protected Sub set_selectShonin()

        Dim input_sShoninSyainNo = ""
        Dim onSubmit_sShoninSyainNo = ""
        If _dc_loginOGM(OGM.iSelectShonin).Equals("1") Then
            ' Puts the login user's employee number into a hidden field. The script line empties
            ' that field on submit when the order-status field is empty or "0", so those searches
            ' send an empty sShoninSyainNo.
            input_sShoninSyainNo = "<input type=""hidden"" name=""sShoninSyainNo"" value=""" & _dc_loginADM(ADM.sSyainNo) & """ />"
            onSubmit_sShoninSyainNo = "if(document.frm.lOrderStatus.value == """" || document.frm.lOrderStatus.value == ""0""){ document.frm.sShoninSyainNo.value = """"; }"
        End If
        setReplace_Value("%SELECTSHONIN%", input_sShoninSyainNo)
        setReplace_Value("%SELECTSHONIN_SCRIPT%", onSubmit_sShoninSyainNo)

    End Sub

    Protected Sub set_approvalLevel()

        ' 承認レベル
        Dim approvalLevel = ""
        ' Uses the same multi-approval and competence test as the lvCheck checkbox but without the
        ' iSelectShonin condition; otherwise the placeholder is emptied.
        If _dc_loginOGM(OGM.lMultiApproval).Equals("1") And Not (_dc_loginADM(ADM.iCompetence).Equals("3")) Then
            approvalLevel = _dc_loginADM(ADM.lApproval)
        End If
        setReplace_Value("%APPROVALLEVEL%", approvalLevel)

    End Sub

End Class
