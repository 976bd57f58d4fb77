' Handles one submission of an order request. It either places the order now or sends it to an
' approver, prepares the mails for that outcome, and builds the result page. MSD_Proc decides the
' route from login, company and configuration values and updates the MSK row. When it orders, it
' stages a history row in dbRRK through MSD2RRKUpdate. setMailInfo and setMailTypeName then branch
' on the same isOrder flag. make_ResultHtml inserts the staged rows and sends the order mails
' through sendBwdDataMail_OrderCompleteMail, so it depends on MSD_Proc having already filled
' isOrder, dbRRK, bRRKSelectOK, shinseiSyainNo and visOrder on this instance.
Imports System.Text


Public Class Order_ApprovalMSD
    Inherits RegisterApplyMSD_PageBase

    ''' <summary>
    ''' Applicant employee number that MSD_Proc copies out just before it blanks sShinseiSyainNo on
    ''' the MSK row. setMailInfo reads it afterwards to address the completion mail, so the copy
    ''' must happen before the blanking.
    ''' </summary>
    Private shinseiSyainNo As String = String.Empty
    ''' <summary>
    ''' Outcome of the most recent MSD_Proc call: True orders now, False routes to an approver.
    ''' setMailInfo, setMailTypeName and make_ResultHtml all branch on this one flag.
    ''' </summary>
    Private isOrder As Boolean = False
    ''' <summary>
    ''' In-memory history table. It is created on the first ordering call of MSD_Proc and reused by
    ''' later calls on the same instance, each of which appends one row. Nothing means no call
    ''' ordered anything, and the history insert is then skipped.
    ''' </summary>
    Private dbRRK As clsDataTable = Nothing
    ''' <summary>
    ''' Set when creating dbRRK loaded exactly one existing row. sendBwdDataMail_OrderCompleteMail
    ''' then removes that row before inserting, so only rows staged by MSD2RRKUpdate are written.
    ''' </summary>
    Private bRRKSelectOK As Boolean = False

    ''' <summary>
    ''' Used only when BELNEZA_TokureiShinsei is "1". Index 0 becomes 1 once a request is ordered
    ''' directly, index 1 becomes 1 once a request needs approval, and -1 means neither happened.
    ''' make_ResultHtml picks its message from the pair: for example {1, -1} shows result001 and {1,
    ''' 1} shows result003.
    ''' </summary>
    Protected visOrder() As Integer = New Integer() {-1, -1}


    ''' <summary>
    ''' Builds the result page. In BELNEZA_TokureiShinsei mode it sends the order mail only if
    ''' something was ordered, then returns early. Otherwise it sends the order mail whenever an
    ''' order was staged and picks the message and titles from the send outcome. Both paths set the
    ''' back link and the optional notice block.
    ''' </summary>
    Protected Overrides Sub make_ResultHtml(resultMSG As StringBuilder)
        Dim sOshirase As String = ""
        Dim bRRKInsert As Boolean = False

        ' This mode reads visOrder instead of isOrder because one instance may have both ordered
        ' and routed requests, and isOrder only holds the last outcome.
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then

            HTMLFileName = "Edit_ResultApply.html"

            If visOrder(0) = 1 Then
                ' bRRKInsert comes back True when the history insert worked but a mail step
                ' failed. Err006 is added only when the failure happened before or during the
                ' insert.
                If sendBwdDataMail_OrderCompleteMail(bRRKInsert) Then
                    '成功
                Else
                    If bRRKInsert Then
                    Else
                        resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_Err006%" & vbCrLf)
                    End If
                End If
            End If

            If visOrder(1) = 1 Then
            End If

            ' Both flags set gives result003, only the order flag gives result001. Anything else
            ' gives result002, including a pure approval run where visOrder(0) is still -1.
            If visOrder(0) = 1 And visOrder(1) = 1 Then
                resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_result003%" & vbCrLf)
            ElseIf visOrder(0) = 1 Then
                resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_result001%" & vbCrLf)
            Else
                resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_result002%" & vbCrLf)
            End If
            setMSG(resultMSG.ToString)
            setReplace_Value("%MENU_TITLE%", "%Order_ApprovalMSD_str_MenuTitle01%")
            setReplace_Value("%TITLE_TITLEBAR%", "%Order_ApprovalMSD_Title01%")

            ' The optional notice block is indented with clsCommon.gTab and holds the company's
            ' sOshirase text. When OrderOshirase is not "ON" it stays empty, so %OSHIRASE% is
            ' replaced by an empty string.
            If clsSettingXML._dcXMLValue(ConfigKeys.OrderOshirase).Equals("ON") Then
                sOshirase &= clsCommon.gTab(6) & "<div class=""order_oshirase"">" & vbCrLf
                sOshirase &= clsCommon.gTab(7) & _dc_loginOGM(OGM.sOshirase) & vbCrLf
                sOshirase &= clsCommon.gTab(6) & "</div>" & vbCrLf
            End If

            ' The back link uses backPage_search when the request supplied a non-empty one, and
            ' backPage otherwise.
            setReplace_Value("%backPage_search%", IIf(Me("backPage_search").Equals(""), Me("backPage"), Me("backPage_search")))
            setReplace_Value("%OSHIRASE%", sOshirase)

            ' Returning here skips the path below, which would otherwise call the order mail
            ' sender a second time.
            Exit Sub
        End If

        ' The dbRRK test covers an earlier call that ordered while the latest call routed to
        ' approval. Its staged history rows are still inserted and mailed.
        If isOrder Or Not IsNothing(dbRRK) Then
            clsLog.Debug("制作サイドへの注文メール、発注者への注文ありがとうございましたメール送信", Nothing)
            ' Success shows result001 with the 01 titles. Failure with bRRKInsert True means the
            ' rows were saved but a mail failed: it shows result002 with the 02 titles. Failure
            ' before the insert shows Err006.
            If sendBwdDataMail_OrderCompleteMail(bRRKInsert) Then
                HTMLFileName = "Edit_ResultApply.html"
                resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_result001%" & vbCrLf)
                setMSG(resultMSG.ToString)
                setReplace_Value("%MENU_TITLE%", "%Order_ApprovalMSD_str_MenuTitle01%")
                setReplace_Value("%TITLE_TITLEBAR%", "%Order_ApprovalMSD_Title01%")
            Else
                HTMLFileName = "Edit_ResultApply.html"
                If bRRKInsert Then
                    resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_result002%" & vbCrLf)
                    setMSG(resultMSG.ToString)
                    setReplace_Value("%MENU_TITLE%", "%Order_ApprovalMSD_str_MenuTitle02%")
                    setReplace_Value("%TITLE_TITLEBAR%", "%Order_ApprovalMSD_Title02%")
                Else
                    resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_Err006%" & vbCrLf)
                    setMSG(resultMSG.ToString)
                    setReplace_Value("%MENU_TITLE%", "%Order_ApprovalMSD_str_MenuTitle02%")
                    setReplace_Value("%TITLE_TITLEBAR%", "%Order_ApprovalMSD_Title02%")
                End If
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.OrderOshirase).Equals("ON") Then
                sOshirase &= clsCommon.gTab(6) & "<div class=""order_oshirase"">" & vbCrLf
                sOshirase &= clsCommon.gTab(7) & _dc_loginOGM(OGM.sOshirase) & vbCrLf
                sOshirase &= clsCommon.gTab(6) & "</div>" & vbCrLf
            End If
        Else
            ' Nothing was ordered, so no order mail is sent and only the approval result with the
            ' 02 titles is shown.
            HTMLFileName = "Edit_ResultApply.html"
            resultMSG.Insert(0, "%Order_ApprovalMSD_Msg_result002%" & vbCrLf)
            setMSG(resultMSG.ToString)
            setReplace_Value("%MENU_TITLE%", "%Order_ApprovalMSD_str_MenuTitle02%")
            setReplace_Value("%TITLE_TITLEBAR%", "%Order_ApprovalMSD_Title02%")
        End If

        setReplace_Value("%backPage_search%", IIf(Me("backPage_search").Equals(""), Me("backPage"), Me("backPage_search")))
        setReplace_Value("%OSHIRASE%", sOshirase)

    End Sub


    ''' <summary>
    ''' MSD更新処理
    ''' </summary>
    ''' <param name="rowMSK"></param>
    ''' <param name="splitBrowserData"></param>
    ''' <param name="errmsg"></param>
    ''' <param name="dbMSD"></param>
    ''' <param name="dcmsdADM"></param>
    ''' <param name="sSyonin">承認者</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function MSD_Proc(ByRef rowMSK As DataRow,
                                      splitBrowserData As Generic.Dictionary(Of String, String),
                                      ByRef errmsg As StringBuilder,
                                      dbMSD As clsMSDTable,
                                      dcmsdADM As Dictionary(Of String, String),
                                      ByRef approval As Integer,
                                      ByRef lMoskmNum As Integer,
                                      ByRef sOrderNo As String,
                                      Optional sSyonin As String = "") As Boolean
        '引数のsSyoninはログイン者と違う。

        Dim bResult As Boolean = True

        ' isOrder starts True, so any branch below that neither clears it nor finds an approval
        ' level above zero leaves the request ordered directly. The flag is an instance field and
        ' keeps this call's outcome for setMailInfo and make_ResultHtml.
        isOrder = True

        ' Apply-flow branch. A competence "0" user orders directly only when iApplyFlow is "1".
        ' Any other user asks clsCommon.getApprovalLevel; a level above zero is written to
        ' lApproval on the MSK row and routes the request to approval.
        If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then
            If _dc_loginADM(ADM.iCompetence).Equals("0") Then
                '営業マンの場合は、iApplyFlowを参照
                If _dc_loginADM(ADM.iApplyFlow).Equals("1") Then
                    'ダイレクトで発注
                    isOrder = True
                Else
                    isOrder = False
                End If
            Else
                ' approval is ByRef, so the level found here also goes back to the caller.
                ' setMailInfo later uses it to pick approver recipients at that level.
                approval = clsCommon.getApprovalLevel(dc_loginADM, dc_loginOGM, dcmsdADM, True, DBConnection)
                '階層制承認の場合で、承認が必要であればapprovalは１以上
                If approval > 0 Then
                    rowMSK.Item(MSK.lApproval) = approval
                    isOrder = False
                End If
            End If
        Else
            '申請フローOFFで利用する場合は、iDirectOrder と lMultiApprovalを参照
            '----------------------------------
            '一般社員でダイレクト発注なしならFalse
            '営業マンは、自分が申請するので階層承認
            '----------------------------------
            If (_dc_loginOGM(OGM.iDirectOrder).Equals("2") Or (_dc_loginOGM(OGM.iDirectOrder).Equals("1") And Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(0))) Then
                ' Reached when iDirectOrder is "2", or "1" with competence 0. Integer.Parse throws
                ' if iCompetence is empty or not numeric. Otherwise the level lookup runs unless
                ' lMultiApproval is "0" or competence is 3. For example, iDirectOrder "0" with
                ' lMultiApproval "0" skips the lookup and leaves isOrder True.
                isOrder = True
            Else
                If Not (_dc_loginOGM(OGM.lMultiApproval).Equals("0") Or Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(3)) Then
                    approval = clsCommon.getApprovalLevel(dc_loginADM, dc_loginOGM, dcmsdADM, True, DBConnection)
                    If (approval > 0) Then
                        rowMSK.Item(MSK.lApproval) = approval
                        isOrder = False
                    End If
                End If
            End If
        End If

        Dim bTokurei As Boolean
        ' With BELNEZA_TokureiShinsei "1", the decision above is replaced entirely.
        ' TokureiShoninCheck True routes to approval and marks visOrder(1); False orders and marks
        ' visOrder(0).
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            bTokurei = TokureiShoninCheck(rowMSK, dbMSD)
            If bTokurei Then
                isOrder = False
                visOrder(1) = 1
            Else
                isOrder = True
                visOrder(0) = 1
            End If
        End If

        clsLog.Debug("isOrder : " & isOrder.ToString, Nothing)

        'MSK、MSDの更新
        'msk情報

        '該当の注文データに対して更新しようとした場合において、他のタイミングで先に注文された
        '場合ははじく
        If Not checkOrderStatus(rowMSK, splitBrowserData) Then
            ' The stored lOrderStatus no longer matches the value the browser posted, meaning the
            ' request changed since the page was built. The user goes to an error page whose back
            ' link is escaped with Uri.EscapeDataString. Response.Redirect with one argument also
            ' ends the response, so the updates below do not run.
            Dim backPage As Object
            backPage = IIf(Me("backPage_search").Equals(""), Me("backPage"), Me("backPage_search"))
            backPage = System.Uri.EscapeDataString(CStr(backPage))
            Response.Redirect(clsWebCommon.SendErrPage("%Order_ApprovalMSD_Msg_Err001%" & vbCrLf & "%Order_ApprovalMSD_Msg_Err002%" & vbCrLf & "%Order_ApprovalMSD_Msg_Err003%" & vbCrLf, CStr(backPage), Nothing, Nothing, "", ""))
        End If

        'カンマ エスケープ対応の為decode
        If splitBrowserData.ContainsKey(MSK.sBikoHacchu) = True Then
            ' Each listed field present in the posted data is decoded in place with
            ' clsCommon.decodeEscapeComma before the copy loop below reads it. ContainsKey guards
            ' each read, so absent fields are skipped rather than raising.
            splitBrowserData.Item(MSK.sBikoHacchu) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sBikoHacchu))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoName) = True Then
            splitBrowserData.Item(MSK.sHaisoName) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoName))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoSendName) = True Then
            splitBrowserData.Item(MSK.sHaisoSendName) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoSendName))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoYubin) = True Then
            splitBrowserData.Item(MSK.sHaisoYubin) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoYubin))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoAdd1) = True Then
            splitBrowserData.Item(MSK.sHaisoAdd1) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoAdd1))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoAdd2) = True Then
            splitBrowserData.Item(MSK.sHaisoAdd2) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoAdd2))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoAdd3) = True Then
            splitBrowserData.Item(MSK.sHaisoAdd3) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoAdd3))
        End If
        If splitBrowserData.ContainsKey(MSK.sHaisoContact) = True Then
            splitBrowserData.Item(MSK.sHaisoContact) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sHaisoContact))
        End If
        If splitBrowserData.ContainsKey(MSK.sSeikyuName) = True Then
            splitBrowserData.Item(MSK.sSeikyuName) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sSeikyuName))
        End If
        If splitBrowserData.ContainsKey(MSK.sGenkaCode) = True Then
            splitBrowserData.Item(MSK.sGenkaCode) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sGenkaCode))
        End If
        If splitBrowserData.ContainsKey(MSK.sSeikyuSyainNo) = True Then
            splitBrowserData.Item(MSK.sSeikyuSyainNo) = clsCommon.decodeEscapeComma(splitBrowserData.Item(MSK.sSeikyuSyainNo))
        End If

        '中間承認者保存機能　2020/09/28
        '承認者を保存しておく
        Dim PreApprovalSyainNo As String = ""
        ' The current approver is saved before the copy loop can overwrite sShoninSyainNo from
        ' posted data. The ordering branch puts it back when lMultiApproval is not "1".
        If _dc_loginOGM(OGM.iSelectShonin).Equals("1") Then
            PreApprovalSyainNo = rowMSK(MSK.sShoninSyainNo)
        End If

        ' Only MSK columns whose names appear as keys in the posted data go through checkMSKValue;
        ' all other columns keep their stored values.
        For Each col As DataColumn In rowMSK.Table.Columns
            If splitBrowserData.Keys.Contains(col.ToString()) Then
                checkMSKValue(rowMSK, col.ToString(), splitBrowserData.Item(col.ToString()), dbMSD)
            End If
        Next

        ' Status "0" means no application is open. This call opens one by setting status "1" and
        ' stamping the application date and the login user as applicant. Any other status means
        ' the login user is acting as approver.
        If rowMSK.Item(MSK.lOrderStatus).ToString.Equals("0") Then
            '承認、発注直前申請
            rowMSK.Item(MSK.lOrderStatus) = "1"
            rowMSK.Item(MSK.dShinseiDate) = Date.Now
            rowMSK.Item(MSK.sShinseiSyainNo) = _dc_loginADM(ADM.sSyainNo)
        Else
            ' With approval display on, approvers build up as a comma list based on the value in
            ' the first dbMSD row. A stored "A1" and login "B2" give "A1,B2"; an empty stored
            ' value gives just "B2". Otherwise the field holds only the current approver.
            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_OrderListApprovalDisp).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderListApprovalDisp).Equals("1") Then
                If dbMSD.TableValue.Rows(0).Item(MSK.sApprovalSyainNo).ToString.Length > 0 Then
                    rowMSK.Item(MSK.sApprovalSyainNo) = dbMSD.TableValue.Rows(0).Item(MSK.sApprovalSyainNo) & ","
                End If
                rowMSK.Item(MSK.sApprovalSyainNo) &= _dc_loginADM(ADM.sSyainNo)
            Else
                rowMSK.Item(MSK.sApprovalSyainNo) = _dc_loginADM(ADM.sSyainNo)
            End If

        End If
        ' Under multi-level approval, each user who passes the request on without ordering is
        ' appended to sMiddleApprovalSyainNo, comma separated. The ordering branch clears the list
        ' once the order is placed.
        If clsSettingXML._dcXMLValue(ConfigKeys.Order_SaveApprovalSyainWhenMultiApproval).Equals("ON") Then
            If dc_loginOGM(OGM.lMultiApproval) = "1" Then
                If isOrder = False Then
                    If rowMSK.Item(MSK.sMiddleApprovalSyainNo) <> "" Then
                        rowMSK.Item(MSK.sMiddleApprovalSyainNo) &= ","
                    End If
                    rowMSK.Item(MSK.sMiddleApprovalSyainNo) &= _dc_loginADM(ADM.sSyainNo)
                End If
            End If
        End If

        '申請
        If isOrder Then
            ' Ordering: the login user becomes the approver. The order date is now, or the date
            ' from make_OrderDateFurikae when OrderDateFurikae is ON.
            rowMSK.Item(MSK.sApprovalSyainNo) = _dc_loginADM(ADM.sSyainNo)
            rowMSK.Item(MSK.dMoskmDate) = Date.Now

            If clsSettingXML._dcXMLValue(ConfigKeys.OrderDateFurikae).Equals("ON") Then
                rowMSK.Item(MSK.dMoskmDate) = clsWebCommon.make_OrderDateFurikae(dc_loginOGM, Date.Now, DBConnection)
            End If

            ' The orderer's company name, department and names come from the login user.
            ' MSD2RRKUpdate copies them into the history row.
            rowMSK.Item(MSK.sMoskmKaisyaNm) = _dc_loginOGM(OGM.sName)
            rowMSK.Item(MSK.sMoskmKaisyaBusyo) = _dc_loginADM(ADM.sBusho)
            rowMSK.Item(MSK.sMoskmNameSei) = _dc_loginADM(ADM.sNameSei)
            rowMSK.Item(MSK.sMoskmNameMei) = _dc_loginADM(ADM.sNameMei)

            ' dbRRK is created once per instance; later ordering calls reuse it and add rows. When
            ' the select returns exactly one existing row, bRRKSelectOK lets the insert step
            ' remove that row first.
            If IsNothing(dbRRK) Then
                dbRRK = New clsDataTable(RRK_EX.tableName, dbMSD.dbconnect)
                dbRRK.DBSelect("", "nRowNo DESC", "", Nothing, 1, True)
                If dbRRK.TableValue.Rows.Count = 1 Then
                    bRRKSelectOK = True
                End If
            End If
            Dim bOneByte As Boolean
            bOneByte = True
            ' bOneByte stays True only when dbMSD has a single row; any row at index 1 or later
            ' clears it. With two rows (front and back), an lPAPR_MODE of "0" is corrected to "1".
            ' With one row, a "1" is corrected to "0".
            For Each row1 As DataRow In dbMSD.TableValue.Rows
                If dbMSD.TableValue.Rows.IndexOf(row1) > 0 Then
                    bOneByte = False
                End If
            Next
            If bOneByte And rowMSK.Item(MSK.lPAPR_MODE) = "1" Then
                clsLog.Debug("片面なのにlPAPR_MODEが1のため、0に変更", Nothing)
                rowMSK.Item(MSK.lPAPR_MODE) = "0"
            ElseIf Not bOneByte And rowMSK.Item(MSK.lPAPR_MODE) = "0" Then
                clsLog.Debug("両面なのにlPAPR_MODEが0のため、1に変更", Nothing)
                rowMSK.Item(MSK.lPAPR_MODE) = "1"
            End If
            '履歴テーブル挿入
            If Not MSD2RRKUpdate(rowMSK, dbMSD, dbRRK, dcmsdADM, sOrderNo, splitBrowserData) Then
                ' Staging failed: Err004 is reported and Exit Function returns the default value
                ' False. The MSK reset below is not reached.
                errmsg.AppendLine("%Order_ApprovalMSD_Msg_Err004%")
                bResult = False
                Exit Function
            End If

            ' The history row is staged, so the MSK row is reset for the next request: status back
            ' to 0, and applicant, approver and quantity cleared. The applicant goes to
            ' shinseiSyainNo and the quantity to the ByRef lMoskmNum first, because both are read
            ' after this point.
            rowMSK.Item(MSK.lOrderStatus) = 0
            shinseiSyainNo = rowMSK.Item(MSK.sShinseiSyainNo)
            rowMSK.Item(MSK.sShinseiSyainNo) = ""
            rowMSK.Item(MSK.sApprovalSyainNo) = ""

            lMoskmNum = rowMSK.Item(MSK.lMoskmNum)
            rowMSK.Item(MSK.lMoskmNum) = 0

            ' The order remark moves from the MSK row to the first dbMSD row and is then cleared
            ' on MSK. The history row already holds it, since MSD2RRKUpdate copied the MSK columns
            ' earlier.
            dbMSD.TableValue.Rows(0).Item("sBikoHacchu") = rowMSK.Item(MSK.sBikoHacchu)
            rowMSK.Item(MSK.sBikoHacchu) = ""
            '承認者名クリア
            If dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                ' Multi-level approval blanks the approver. Otherwise the value saved in
                ' PreApprovalSyainNo is restored; it is empty unless iSelectShonin is "1".
                rowMSK.Item(MSK.sShoninSyainNo) = ""
            Else
                '営業トップオーナー承認方式用に承認者情報復元
                rowMSK.Item(MSK.sShoninSyainNo) = PreApprovalSyainNo
            End If
            '利用者補助額制御クリア値
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                ' Per-order values are reset after ordering, each only when its own setting is ON:
                ' lHiyoFutan back to "0", the sKyoten fields and sMiddleApprovalSyainNo emptied.
                rowMSK.Item(MSK.lHiyoFutan) = "0"
            End If


            '申請確定後CLEAR
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                rowMSK.Item(MSK.sKyotenCode) = ""
                rowMSK.Item(MSK.sKyotenName) = ""
            End If
            '承認日付更新
            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_OrderListApprovalDisp).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderListApprovalDisp).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderListShowApprovalDate).Equals("ON") Then
                ' dApprovalDate is stamped in both branches whenever any of the three approval
                ' display settings is on.
                rowMSK.Item(MSK.dApprovalDate) = Now
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.Order_SaveApprovalSyainWhenMultiApproval).Equals("ON") Then
                rowMSK.Item(MSK.sMiddleApprovalSyainNo) = ""
            End If
        Else
            'ADMを自分以外に絞ったリストを取得
            Dim ds As List(Of Dictionary(Of String, String))
            ' Candidates come from clsCommon.getApplyADMListDictionary for the level in approval.
            ' When approver selection is on (iSelectShonin not "0", or Welbetor_SelectShonin "1"),
            ' the chosen sSyonin must be accepted from this list. Otherwise the list is not
            ' checked and sShoninSyainNo keeps its value.
            ds = clsCommon.getApplyADMListDictionary(dc_loginADM, dc_loginOGM, dcmsdADM, "", CStr(approval), DBConnection)
            '承認対象者の指定がなければ、該当のものでよい。
            If Not _dc_loginOGM(OGM.iSelectShonin).Equals("0") Or clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then

                Dim bShoninExist As Boolean = False
                '選択した承認者が存在するか
                For Each dc As Dictionary(Of String, String) In (New List(Of Dictionary(Of String, String))(ds))
                    If dc.Item(ADM.sSyainNo).Equals(sSyonin) Then
                        bShoninExist = True
                        ds.Clear()
                        ds.Add(dc)
                        Exit For
                    End If

                    '代理店
                    If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                        ' This case does not leave the loop. bShoninExist is now True, so this
                        ' condition cannot fire again. A later sSyonin match or the two settings
                        ' below can still replace the kept candidate.
                        If sSyonin = "" And clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_CheckOrSearch).Equals("1") And bShoninExist = False And dc_loginOGM.Item(OGM.iGaikinFlg).Equals("3") Then
                            '申請者であれば、承認者が存在しないでOKにしてやる。
                            bShoninExist = True
                            ds.Clear()
                            ds.Add(dc)
                        End If
                    End If

                    If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
                        bShoninExist = True
                        ds.Clear()
                        ds.Add(dc)
                        Exit For
                    End If

                    If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                        bShoninExist = True
                        ds.Clear()
                        ds.Add(dc)
                        Exit For
                    End If


                Next

                ' The stored approver is sSyonin itself, even when a setting accepted a different
                ' candidate. Err005 sets bResult False but processing goes on. The errmsg check
                ' after checkProductMSD then makes the call return False.
                If bShoninExist Then
                    rowMSK.Item(MSK.sShoninSyainNo) = sSyonin
                Else
                    errmsg.AppendLine("%Order_ApprovalMSD_Msg_Err005%")
                    bResult = False
                End If
            End If

            '承認情報
            lMoskmNum = rowMSK.Item(MSK.lMoskmNum)
            '承認日付更新
            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_OrderListApprovalDisp).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderListApprovalDisp).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderListShowApprovalDate).Equals("ON") Then
                rowMSK.Item(MSK.dApprovalDate) = Now
            End If
        End If

        '製品マスタ処理
        checkProductMSD(errmsg, dbMSD)
        ' Any message in errmsg fails the call, including Err005 from the approver check, after
        ' rowMSK has already been changed in memory. Exit Function returns the default False.
        If errmsg.ToString.Length > 0 Then
            bResult = False
            Exit Function
        Else


        End If

        Return bResult
    End Function


    ''' <summary>
    ''' Adds mail jobs to MailInfo. Its keys are recipient lists and its values are the data rows
    ''' each mail lists. An ordered request adds a completion mail for the applicant or for
    ''' dcmsdADM. A routed request adds an approval mail for the approver list, merged into an
    ''' existing entry with the same recipients.
    ''' </summary>
    Protected Overrides Sub setMailInfo(ByRef MailInfo As Dictionary(Of List(Of Dictionary(Of String, String)), List(Of Dictionary(Of String, String))), rowMSK As DataRow, dcmsdADM As Dictionary(Of String, String), approval As Integer, dbMSD As clsMSDTable, dbADM As clsDataTable, sOrderNo As String)
        Dim dsMailTo As List(Of Dictionary(Of String, String))
        Dim dcMSD As Dictionary(Of String, String)

        If isOrder Then
            '注文完了メール送信
            clsLog.Debug("isOrder True 発注", Nothing)

            dsMailTo = New List(Of Dictionary(Of String, String))
            ' With iSendMailToShoninKanryo "1", the mail goes to the applicant in shinseiSyainNo,
            ' looked up in ADM within the login company. No entry is added when that number is
            ' empty, when lHiyoFutan is "1" under MYPlusHiyoFutan, or when the lookup finds
            ' nobody.
            If _dc_loginOGM(OGM.iSendMailToShoninKanryo).Equals("1") Then
                '申請本人へ承認完了メール送信
                clsLog.Debug("企業マスタ iSendMailToShoninKanryo：1　申請者に承認完了メールを送信", Nothing)
                Dim bSendMail As Boolean = False
                If shinseiSyainNo <> "" Then
                    bSendMail = True
                End If
                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                    '利用者補助額制御、補助対象外行動の場合は申請者に承認完了を送らない
                    If Me("lHiyoFutan").Equals("1") Then
                        bSendMail = False
                    End If
                End If

                If bSendMail Then
                    clsLog.Debug("bSendMail:True 申請者社員番号：" & shinseiSyainNo, Nothing)

                    If shinseiSyainNo <> "" Then
                        Dim dbSyinshei As New clsDataTable(ADM.tableName, DBConnection)
                        Dim dcShinsei As New Dictionary(Of String, String)
                        dcShinsei.Add(ADM.sSyainNo, shinseiSyainNo)
                        dcShinsei.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                        dbSyinshei.DBSelect(dbSyinshei.createWhere(dcShinsei, False, True, True, False), "", "", Nothing, 0, True)
                        If dbSyinshei.TableValue.Rows.Count > 0 Then
                            dsMailTo.Add(dbSyinshei.getRow2dc(Nothing))
                            ' Each ordered request uses a new list as its key. List keys compare
                            ' by reference, so completion mails are never merged here. Each call
                            ' adds its own entry with one data row that includes sOrderNo.
                            MailInfo(dsMailTo) = New List(Of Dictionary(Of String, String))
                            dcMSD = dbMSD.getRow2dc(Nothing)
                            dcMSD.Add("sOrderNo", sOrderNo)
                            MailInfo(dsMailTo).Add(dcMSD)
                        End If
                    End If

                End If
            Else
                ' Otherwise the completion mail goes to the person described by dcmsdADM, with the
                ' same single data row plus sOrderNo.
                clsLog.Debug("企業マスタ iSendMailToShoninKanryo：0　名刺持ち主に承認完了メールを送信", Nothing)
                dsMailTo.Add(dcmsdADM)
                MailInfo(dsMailTo) = New List(Of Dictionary(Of String, String))
                dcMSD = dbMSD.getRow2dc(Nothing)
                dcMSD.Add("sOrderNo", sOrderNo)
                MailInfo(dsMailTo).Add(dcMSD)
            End If
        Else
            '承認必要メール送信
            clsLog.Debug("isOrder False 承認", Nothing)
            Dim dsADM As New List(Of Dictionary(Of String, String))
            Dim dcADM As New Dictionary(Of String, String)()
            Dim bSelectShoninMail As Boolean = False

            ' Approver selection targets only the chosen approver. Solnero_ExclusionKanriID "1"
            ' switches it off and falls back to all approvers at the level.
            If _dc_loginOGM(OGM.iSelectShonin).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                bSelectShoninMail = True
                '管理IDが存在しない場合承認者指定機能無しで動作するように
                If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
                    bSelectShoninMail = False
                End If
            End If
            clsLog.Debug("承認者指定　bSelectShoninMail=" & bSelectShoninMail, Nothing)
            If bSelectShoninMail Then
                '承認者選択機能ON
                If _dc_loginOGM(OGM.iGaikinFlg).Equals("3") And clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_CheckOrSearch).Equals("1") Then
                    '代理店

                    Dim sWhere As String = ""
                    ' Agency case: recipients are users in the request's company other than the
                    ' login user, at exactly this approval level, with iRecvAplyMail 1 and
                    ' competence 1 or 2. Only the row returned by getRow2dc is used, and nothing
                    ' is added when no row matches.
                    sWhere &= ADM.sOrgaID & "='" & lf_SqlEscape(rowMSK(MSK.sOrgaID)) & "'"
                    sWhere &= " and " & ADM.sSyainNo & "<>'" & lf_SqlEscape(dc_loginADM(ADM.sSyainNo)) & "'"
                    sWhere &= " and " & ADM.lApproval & "=" & approval
                    sWhere &= " and " & ADM.iRecvAplyMail & "=1"
                    sWhere &= " and (" & ADM.iCompetence & "=1 or " & ADM.iCompetence & "=2)"
                    If dbADM.DBSelectCount(sWhere, True) > 0 Then
                        dbADM.DBSelect(sWhere, "", "", Nothing, 0, True)
                        dsADM.Add(dbADM.getRow2dc(Nothing))
                    End If
                Else
                    ' The chosen approver in sShoninSyainNo is looked up first with iRecvAplyMail
                    ' 1. If that finds nobody, the sub exits and no approval mail is queued for
                    ' this request.
                    dcADM.Add(ADM.sSyainNo, rowMSK(MSK.sShoninSyainNo))
                    dcADM.Add(ADM.sOrgaID, rowMSK(MSK.sOrgaID))
                    dcADM.Add(ADM.iRecvAplyMail, "1")
                    '承認以外のメール受け取りも含める
                    If dbADM.DBSelectCount(dbADM.createWhere(dcADM, False, True, True, False), True) > 0 Then
                        dcADM.Remove(ADM.iRecvAplyMail)
                        dbADM.DBSelect(dbADM.createWhere(dcADM, False, True, True, False), "", "", Nothing, 0, True)
                        dsADM.Add(dbADM.getRow2dc(Nothing))
                    Else
                        Exit Sub
                    End If

                End If
            Else
                ' Without approver selection, recipients come from clsCommon.getApplyADMWhere for
                ' this level. When ApprovalOnlyOwnShinsei is ON and the company flag is "1", they
                ' are limited to the login user's own applications. The sub exits without queuing
                ' a mail when no matching user has iRecvAplyMail 1.
                Dim bOnlySelf As Boolean
                bOnlySelf = False
                If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") Then
                    '自分の申請分に関してのみ承認を可能とする
                    If dc_loginOGM.Item(OGM.iApprovalOnlyOwnShinsei).Equals("1") Then
                        bOnlySelf = True
                    End If
                End If
                Dim sWhere2 As String = clsCommon.getApplyADMWhere(dc_loginOGM, dc_loginADM, dcmsdADM, True, CStr(approval), bOnlySelf, True)
                Dim sWhere3 As String = sWhere2 + " AND iRecvAplyMail = 1 "

                If dbADM.DBSelectCount(sWhere3, True) > 0 Then
                    dbADM.DBSelect(sWhere2, "", "", Nothing, 0, True)
                    dsADM = clsCommon.DataTable2listDictionary(dbADM.TableValue)
                Else
                    Exit Sub
                End If
            End If

            Dim bDeviceAddFlg As Boolean
            bDeviceAddFlg = False
            ' Looks for an existing entry whose recipients clsWebCommon.EqualListDictionary
            ' reports equal to dsADM, so requests for the same approvers share one mail. Otherwise
            ' a new entry keyed by dsADM is created. The loop reuses dsMailTo as its variable.
            For Each dsMailTo In MailInfo.Keys
                If Not clsWebCommon.EqualListDictionary(dsADM, dsMailTo) Then
                    bDeviceAddFlg = False
                Else
                    bDeviceAddFlg = True
                    MailInfo(dsMailTo).Add(dbMSD.getRow2dc(Nothing))
                    Exit For
                End If

            Next
            If bDeviceAddFlg Then
                '既にメールアドレスがあるやつなので何もしない
            Else
                '新しいコレで承認メールを作る
                MailInfo(dsADM) = New List(Of Dictionary(Of String, String))
                MailInfo(dsADM).Add(dbMSD.getRow2dc(Nothing))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mail template name matching the branch setMailInfo takes, because both read the same isOrder
    ''' value.
    ''' </summary>
    Protected Overrides Function setMailTypeName() As String
        If isOrder Then
            Return "ApprovalCompleted"
        Else
            Return "ApplyMSD"
        End If
    End Function

    ''' <summary>
    ''' Compares the stored lOrderStatus, as text, with the posted value. splitBrowserData must
    ''' contain that key, since Dictionary.Item throws KeyNotFoundException otherwise. On a mismatch
    ''' MSD_Proc redirects to an error page.
    ''' </summary>
    Protected Function checkOrderStatus(rowMSK As DataRow, splitBrowserData As Dictionary(Of String, String)) As Boolean

        If rowMSK.Item(MSK.lOrderStatus).ToString.Equals(splitBrowserData.Item(MSK.lOrderStatus)) Then
            '処理する
            Return True
        Else
            '処理をしない
            clsLog.Debug("注文を行うデータの変更が行われている。", Nothing)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds one history row from the dbMSD rows and the MSK row and adds it to dbRRK in memory;
    ''' sendBwdDataMail_OrderCompleteMail inserts it later. The generated order number is returned
    ''' through sOrderNo. Returns False only when the PBPlusV2 preview step fails.
    ''' </summary>
    Protected Function MSD2RRKUpdate(rowMSK As DataRow, _
                                     dbMSD As clsMSDTable, _
                                     dbRRK As clsDataTable, _
                                     dcmsdADM As Dictionary(Of String, String), _
                                     ByRef sOrderNo As String, _
                                     splitBrowserData As Dictionary(Of String, String)) As Boolean

        'ここの処理は絶対に1件しか来ない。

        Dim bResult As Boolean = False
        ' NewRow gives a row with dbRRK's columns without adding it. The row joins the table only
        ' at the end, once every field is filled.
        Dim drRRK As DataRow = dbRRK.TableValue.NewRow
        Dim rowCnt As Integer = 0
        Dim col_Key As String = ""

        ' Row 0 of dbMSD is the front and fills columns of the same name. Any later row is the
        ' back and fills columns prefixed "ura_". Columns the history table lacks are skipped.
        For Each row1 As DataRow In dbMSD.TableValue.Rows
            rowCnt = dbMSD.TableValue.Rows.IndexOf(row1)
            If (rowCnt > 0) Then  '裏
                col_Key = "ura_"
            Else    '表
            End If

            For Each col1 As DataColumn In row1.Table.Columns
                If drRRK.Table.Columns.Contains(col_Key & col1.ToString) Then
                    Dim colname As String = col1.ToString
                    'PatternIDはSQLを発行する必要があるのでその部分も記載
                    Select Case colname
                        ' lPatternID goes through setPTMData, which looks up the pattern for this
                        ' side (rowCnt 0 or 1) and also fills the pattern name and file columns.
                        Case MSD.lPatternID
                            setPTMData(drRRK, row1(col1), rowCnt, col_Key)

                        Case Else
                            drRRK.Item(col_Key & col1.ToString) = row1(col1)

                    End Select

                End If
            Next
        Next
        clsLog.Debug("履歴データへの原稿データ格納完了", Nothing)

        ' MSK columns are copied after the dbMSD ones, so where both share an unprefixed column
        ' name the MSK value wins.
        For Each col2 As DataColumn In rowMSK.Table.Columns
            If drRRK.Table.Columns.Contains(col2.ToString) Then
                drRRK.Item(col2.ToString) = rowMSK.Item(col2)
            End If
        Next

        ' Applicant names are added from ADM for the sShinseiSyainNo already copied into the
        ' history row. Nothing is written when the lookup finds no row.
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiAddShinseiSyainName).Equals("ON") Then

            If rowMSK("sShinseiSyainNo") <> "" Then
                '申請者情報
                Dim dbTEMP As New clsDataTable(ADM.tableName, DBConnection)
                Dim dc As New Dictionary(Of String, String)
                dc.Add(ADM.sOrgaID, _dc_loginADM(ADM.sOrgaID))
                dc.Add(ADM.sSyainNo, drRRK("sShinseiSyainNo"))
                dbTEMP.DBSelect(dbTEMP.createWhere(dc, False, True, True, False), "", "", Nothing, 0, True)
                If dbTEMP.TableValue.Rows.Count > 0 Then
                    Dim dc1 As Dictionary(Of String, String) = dbTEMP.getRow2dc(Nothing)
                    drRRK.Item("sShinseiSyainNameSei") = dc1.Item("sNameSei")
                    drRRK.Item("sShinseiSyainNameMei") = dc1.Item("sNameMei")
                End If
            End If
        End If


        ' Every new history row starts with the three PT order columns at "0", where the table has
        ' them.
        If drRRK.Table.Columns.Contains(RRK_EX.iPTOrderNum) = True Then
            drRRK.Item(RRK_EX.iPTOrderNum) = "0"
        End If
        If drRRK.Table.Columns.Contains(RRK_EX.dPTOrderTanka) = True Then
            drRRK.Item(RRK_EX.dPTOrderTanka) = "0"
        End If
        If drRRK.Table.Columns.Contains(RRK_EX.iPTOrderPrice) = True Then
            drRRK.Item(RRK_EX.iPTOrderPrice) = "0"
        End If
        '配送期限対応
        If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
            ' The posted dHaisoDate becomes the delivery limit. A missing key, or a value the
            ' column rejects, throws an exception that is ignored and leaves the column unchanged.
            Try
                drRRK.Item(RRK_EX.dHasoLimitDate) = splitBrowserData.Item("dHaisoDate")
            Catch ex As Exception

            End Try

        End If

        clsLog.Debug("履歴データへの申し込みデータ格納完了", Nothing)

        'オーナー情報の記載
        Dim dtNow As Date = Date.Now
        ' Order number is the company ID, "_", the time as yyyyMMddHHmm (12 digits), the first 4
        ' GUID characters, "_", and whatever nRowNo holds now. A 10-character company ID and
        ' nRowNo "123" give 10+1+12+4+1+3 = 31 characters. sGUID also names the preview files.
        Dim sGUID As String = System.Guid.NewGuid().ToString
        '生成されたuuidは36文字あります。

        drRRK.Item(RRK_EX.sOrderNo) = _dc_loginOGM(OGM.sOrgaID) & "_" & dtNow.ToString("yyyyMMddHHmm") & sGUID.Substring(0, 4) & "_" & drRRK.Item(RRK_EX.nRowNo)

        ' Truncating to 30 characters happens before sOrderNo is copied out, so the caller and the
        ' mails see the shortened number.
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
            If drRRK.Item(RRK_EX.sOrderNo).ToString.Length > 30 Then
                '受付テーブルが30バイトしか対応できていないため
                drRRK.Item(RRK_EX.sOrderNo) = drRRK.Item(RRK_EX.sOrderNo).ToString.Substring(0, 30)
            End If
        End If

        sOrderNo = drRRK.Item(RRK_EX.sOrderNo)
        ' Fields prefixed sApp_ come from the login user and company, fields prefixed sOwn_ from
        ' dcmsdADM, and the delivery fields from the MSK row.
        drRRK.Item(RRK_EX.sOrgaName) = _dc_loginOGM(OGM.sName)
        drRRK.Item(RRK_EX.sApp_OrgaID) = _dc_loginADM(ADM.sOrgaID)
        drRRK.Item(RRK_EX.sApp_SyainNo) = _dc_loginADM(ADM.sSyainNo)
        drRRK.Item(RRK_EX.sApp_Busho) = _dc_loginADM(ADM.sBusho)
        drRRK.Item(RRK_EX.sApp_NameSei) = _dc_loginADM(ADM.sNameSei)
        drRRK.Item(RRK_EX.sApp_NameMei) = _dc_loginADM(ADM.sNameMei)
        drRRK.Item(RRK_EX.sApp_EMail) = _dc_loginADM(ADM.sEMail)
        drRRK.Item(RRK_EX.sApp_HiKanriID) = _dc_loginADM(ADM.sHiKanriID)
        drRRK.Item(RRK_EX.sApp_KanriID) = _dc_loginADM(ADM.sKanriID)
        drRRK.Item(RRK_EX.iApp_Competence) = _dc_loginADM(ADM.iCompetence)
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_Contact).Equals("ON") Then

            drRRK.Item(RRK_EX.sMoskmContact) = _dc_loginADM(ADM.sContact)
        End If


        drRRK.Item(RRK_EX.iOwn_Competence) = dcmsdADM(ADM.iCompetence)
        drRRK.Item(RRK_EX.sOwn_Busho) = dcmsdADM(ADM.sBusho)
        drRRK.Item(RRK_EX.sOwn_NameSei) = dcmsdADM(RRK_EX.sNameSei)
        drRRK.Item(RRK_EX.sOwn_NameMei) = dcmsdADM(ADM.sNameMei)
        drRRK.Item(RRK_EX.sOwn_EMail) = dcmsdADM(ADM.sEMail)
        drRRK.Item(RRK_EX.sOwn_HiKanriID) = dcmsdADM(ADM.sHiKanriID)
        drRRK.Item(RRK_EX.sOwn_KanriID) = dcmsdADM(ADM.sKanriID)

        drRRK.Item(RRK_EX.sHaisoCode) = rowMSK(MSK.sHaisoCode)
        drRRK.Item(RRK_EX.sHaisoName) = rowMSK(MSK.sHaisoName)
        drRRK.Item(RRK_EX.sHaisoSendName) = rowMSK(MSK.sHaisoSendName)
        drRRK.Item(RRK_EX.lHaisoType) = rowMSK(MSK.lHaisoType)

        drRRK.Item(RRK_EX.sHaisoYubin) = rowMSK(MSK.sHaisoYubin)
        drRRK.Item(RRK_EX.sHaisoAdd1) = rowMSK(MSK.sHaisoAdd1)
        drRRK.Item(RRK_EX.sHaisoAdd2) = rowMSK(MSK.sHaisoAdd2)
        drRRK.Item(RRK_EX.sHaisoAdd3) = rowMSK(MSK.sHaisoAdd3)

        drRRK.Item(RRK_EX.sHaisoContact) = rowMSK(MSK.sHaisoContact)

        drRRK.Item(RRK_EX.sMeishiNo) = rowMSK(MSK.sMeishiNo)

        drRRK.Item(RRK_EX.lPAPR_MODE) = rowMSK(MSK.lPAPR_MODE)

        Dim dbGNK As New clsDataTable("GNK", dbMSD.dbconnect)
        Dim sWhere As String = ""
        sWhere = sWhere & " sOrgaID='" & lf_SqlEscape(rowMSK(MSK.sOrgaID)) & "'"
        sWhere = sWhere & " and sSyainNo='" & lf_SqlEscape(rowMSK(MSK.sSyainNo)) & "'"
        sWhere = sWhere & " and sMeishiNo='" & lf_SqlEscape(rowMSK(MSK.sMeishiNo)) & "'"
        sWhere = sWhere & " and lPrintSide=0"
        sWhere = sWhere & " and lKigawari=0"
        dbGNK.DBSelect(sWhere, "", "", Nothing, 0, True)
        sWhere = " sOrgaID='" & lf_SqlEscape(rowMSK(MSK.sOrgaID)) & "'"
        sWhere = sWhere & " and sSyainNo='" & lf_SqlEscape(rowMSK(MSK.sSyainNo)) & "'"
        sWhere = sWhere & " and sMeishiNo='" & lf_SqlEscape(rowMSK(MSK.sMeishiNo)) & "'"
        sWhere = sWhere & " and lPrintSide=1"
        sWhere = sWhere & " and lKigawari=0"
        dbGNK.DBSelect(sWhere, "", "", Nothing, 0, True)

        ' With iShimeDateFlg "1", the ship date is computed by clsWebCommon.make_ScheduleHassoDate
        ' from now and the delivery type. It is stored in clsWebCommon.dateFormat.
        If _dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Then
            drRRK.Item(RRK_EX.dHasoDate) = Format(clsWebCommon.make_ScheduleHassoDate(dc_loginADM, dc_loginOGM, Date.Now, drRRK.Item(RRK_EX.lHaisoType), Nothing, DBConnection), clsWebCommon.dateFormat)
        End If
        Dim dcProduct As Dictionary(Of String, String) = Nothing
        Dim dcPrice As Dictionary(Of String, String) = Nothing

        ' The product is found from the front and back pattern IDs; a DBNull back ID counts as 0.
        ' FennevanMode prices as unit price times quantity (lTanka 500 and lMoskmNum 3 give 1500).
        ' Otherwise the price table row for the product code, with lHakoNum equal to the quantity,
        ' supplies it. dcProduct and dcPrice are kept for the PBPlusV2 step.
        If _dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
            dcProduct = clsWebCommon.getProductRow(_dc_loginOGM(OGM.sOrgaID), drRRK.Item(RRK_EX.lPatternID), IIf(IsDBNull(drRRK.Item(RRK_EX.ura_lPatternID)), 0, drRRK.Item(RRK_EX.ura_lPatternID)), Nothing, Nothing, DBConnection)
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanMode).Equals("ON") Then
                drRRK.Item(RRK_EX.lPrice) = dcProduct.Item(tblProduct.lTanka) * rowMSK.Item(MSK.lMoskmNum)
            Else
                Dim dbPRC As New clsDataTable(tblPriceTable.tableName, DBConnection)
                Dim dc As New Dictionary(Of String, String)
                dc.Add(tblPriceTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                dc.Add(tblPriceTable.sProductCode, dcProduct.Item(tblPriceTable.sProductCode))
                dc.Add(tblPriceTable.lHakoNum, rowMSK.Item(MSK.lMoskmNum))
                dbPRC.DBSelect(dbPRC.createWhere(dc, False, True, True, False), "", "", Nothing, 0, True)
                dcPrice = dbPRC.getRow2dc(Nothing)
                drRRK.Item(RRK_EX.lPrice) = dcPrice.Item(tblPriceTable.lPrice)
            End If

            If drRRK.Table.Columns.Contains("sProductCode") = True Then
                drRRK.Item("sProductCode") = dcProduct.Item("sProductCode")
            End If

        End If




        ' A history row without sOrgaID takes the login user's company.
        If drRRK.Item(RRK_EX.sOrgaID) = "" Then
            drRRK.Item(RRK_EX.sOrgaID) = _dc_loginADM(ADM.sOrgaID)
        End If
        '追加機能
        If clsSettingXML._dcXMLValue(ConfigKeys.BI_LINEID_SetRRKColumn) <> "" Then
            ' BI_LINEID_SetRRKColumn lists history column names separated by commas, and each
            ' named column receives the owner's sLineID. "colA,colB" fills both; every name must
            ' exist in the history table.
            Dim sKeyColumns() As String = clsSettingXML._dcXMLValue(ConfigKeys.BI_LINEID_SetRRKColumn).Split(","c)
            For i As Integer = 0 To sKeyColumns.Count - 1
                drRRK.Item(sKeyColumns(i)) = dcmsdADM(ADM.sLineID)
            Next
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanMode).Equals("ON") Then
            RRKAddFennevan(drRRK, dbMSD, splitBrowserData)
        End If

        Dim bKoukaiMasterInsert As Boolean
        bKoukaiMasterInsert = False
        ' Previews are made here when Online or PBPlusConnect is ON and PBPlusV2Connect is not.
        ' Under Online with Online_OnlineMode "1", they are turned off by an lOnlineMode of 0 on
        ' the row, or by iGaikinFlg 4 with OGMGaikinAdd ON. PBPlusV2Connect gets its own preview
        ' call after the row is added.
        If (clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnect).Equals("ON")) And clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect) <> "ON" Then
            bKoukaiMasterInsert = True
            If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
                    If drRRK(RRK_EX.lOnlineMode).Equals(0) Then
                        bKoukaiMasterInsert = False

                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                        If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                            bKoukaiMasterInsert = False

                        End If
                    End If

                End If
            End If
        End If

        If bKoukaiMasterInsert Then
            '公開マスター
            lf_PreviewMake(dbMSD, drRRK, sGUID, Nothing, Nothing)
            drRRK.Item(RRK_EX.sGUID) = sGUID
        End If


        ' With Welbetor_SelectShonin "1", the value held in sSeikyuCode moves into sSeikyuName and
        ' the code is blanked.
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            '承認者はコードから名前の転記
            clsLog.Debug(drRRK(RRK_EX.sSeikyuCode), Nothing)
            drRRK.Item(RRK_EX.sSeikyuName) = drRRK(RRK_EX.sSeikyuCode)
            drRRK.Item(RRK_EX.sSeikyuCode) = ""
        End If

        '一時ファイルのアドレスを履歴テーブルにいれる
        If clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1") Then

            ' An upload named TempFile_ followed by sOrgaID, sSyainNo and sMeishiNo (underscore
            ' separated) is moved into work\InputTemp\yyyy\MM\dd\ under an encrypted name. The row
            ' records the text after the prefix and whether a file was found.
            Dim sTempdirectory As String = clsCommon.getBaseDirectory() & "work\"
            Dim sTempPoiyam As String = sTempdirectory & "InputTemp\"
            Dim dirs As String
            Dim sNewFile As String = ""
            Dim dirs1 As String
            Dim sEncFile As String
            sNewFile = "../upload/TempFile"
            Dim sPath As String
            sPath = System.Web.HttpContext.Current.Server.MapPath(sNewFile)


            sNewFile = sPath & "\TempFile_" & drRRK.Item(RRK_EX.sOrgaID) & "_" & drRRK.Item(RRK_EX.sSyainNo) & "_" & drRRK.Item(RRK_EX.sMeishiNo) & "*"

            '上記ファイル名についているワイルドカードを除去
            dirs = Dir(sNewFile, FileAttribute.Normal)
            Dim sAttachedFile As String = ""
            ' Dir returns the first matching file name, or an empty string when none matches. The
            ' name minus the prefix and its dot becomes sAttachedFile, so TempFile_O_S_M.xlsx
            ' gives "xlsx". dirs is then made a full path.
            If dirs.Length > 0 Then
                sAttachedFile = dirs.Replace("TempFile_" & drRRK.Item(RRK_EX.sOrgaID) & "_" & drRRK.Item(RRK_EX.sSyainNo) & "_" & drRRK.Item(RRK_EX.sMeishiNo) & ".", "")
                dirs = sPath & "\" & dirs
            End If

            sNewFile = drRRK.Item(RRK_EX.sOrgaID) & "_" & drRRK.Item(RRK_EX.sSyainNo) & "_" & drRRK.Item(RRK_EX.sMeishiNo) & "_" & drRRK.Item(RRK_EX.nRowNo).ToString()
            ' The target name encrypts sOrgaID_sSyainNo_sMeishiNo_nRowNo with cKey and adds .pdf.
            ' "+" and "/" are then replaced by "-" and "_", since "/" would split the name into
            ' folders.
            sEncFile = cKey.EncryptString(sNewFile, "") & ".pdf"

            sEncFile = sEncFile.Replace("+", "-")

            sEncFile = sEncFile.Replace("/", "_")

            clsLog.Debug("sNewFile=" & sNewFile & " -> sEncFile=" & sEncFile, Nothing)


            ' Each folder level is created separately. Directory.CreateDirectory does nothing for
            ' an existing folder, and failures are ignored here; they surface only when the copy
            ' below fails.
            Try
                System.IO.Directory.CreateDirectory(sTempPoiyam)
            Catch ex As Exception

            End Try
            'ファイル保存用ディレクトリ(年)、(月)を文字列(文字列連結)
            dirs1 = sTempPoiyam & Format(Date.Now, "yyyy") & "\"
            'ディレクトリが存在するか調査
            Try
                System.IO.Directory.CreateDirectory(dirs1)
            Catch ex As Exception

            End Try

            'ファイル保存用ディレクトリ(月)を文字列(文字列連結)
            dirs1 = dirs1 & Format(Date.Now, "MM") & "\"
            'ディレクトリが存在するか調査(上の年で既存するか)
            Try
                System.IO.Directory.CreateDirectory(dirs1)
            Catch ex As Exception

            End Try


            dirs1 = dirs1 & Format(Date.Now, "dd") & "\"
            Try
                System.IO.Directory.CreateDirectory(dirs1)
            Catch ex As Exception

            End Try

            sEncFile = dirs1 & sEncFile
            ' Copy then delete acts as a move. With no upload found, dirs is empty, the copy
            ' throws and the exception is only logged. lTempFileFlg stays "0" and sTempFileName
            ' empty.
            Try
                System.IO.File.Copy(dirs, sEncFile)
                System.IO.File.Delete(dirs)
            Catch ex As Exception

                clsLog.Debug(ex.Message, Nothing)
            End Try

            drRRK.Item(RRK_EX.sTempFileName) = sAttachedFile
            drRRK.Item(RRK_EX.lTempFileFlg) = "0"
            If dirs.Length > 0 Then
                drRRK.Item(RRK_EX.lTempFileFlg) = "1"
            End If

        End If


        ' The finished row joins dbRRK only now. It stays in memory until
        ' sendBwdDataMail_OrderCompleteMail inserts it.
        dbRRK.TableValue.Rows.Add(drRRK)


        ' The PBPlusV2Connect preview runs after the row is added and receives the product and
        ' price found above. A failed connector run makes this function return False.
        If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
            drRRK.Item(RRK_EX.sGUID) = sGUID
            If Not lf_PreviewMake(dbMSD, drRRK, sGUID, dcProduct, dcPrice) Then
                Exit Function
            End If
        End If


        bResult = True

        Return bResult
    End Function


    ''' <summary>
    ''' Fills the Daicho_ columns for FennevanMode. The first MSD row (front) runs first and sets
    ''' one-sided defaults for the back fields; a later row overwrites them.
    ''' </summary>
    Protected Sub RRKAddFennevan(ByRef rowRRK As DataRow, ByRef dbMSD As clsDataTable, splitBrowserData As Dictionary(Of String, String))
        'ここの処理は絶対に1件しか来ない。
        Dim dc1 As New Dictionary(Of String, String)
        Dim dbPTM As New clsDataTable("PTM", Nothing)
        Dim rowPTM As DataRow
        Dim rowIndex As Long
        Dim lOmoteID As Long = 0
        Dim lUraID As Long = 0
        Dim sOrgaID As String = ""
        For Each row1 As DataRow In dbMSD.TableValue.Rows
            rowIndex = dbMSD.TableValue.Rows.IndexOf(row1)

            ' Back row: its pattern is read with iSide 1, and the lookup must find a row because
            ' Rows(0) is read directly. The back code, colour fields and E-prefixed Daicho fields
            ' overwrite the one-sided defaults the front row wrote.
            If rowIndex > 0 Then
                lUraID = row1("lPatternID")

                '裏面のID
                dc1.Clear()
                dc1.Add("sOrgaID", dc_loginADM("sOrgaID"))
                dc1.Add("iSide", "1")
                dc1.Add("lID", lUraID)
                dbPTM.DBSelect(dbPTM.createWhere(dc1, False, True, True, False), "", "", Nothing, 0, True)
                rowPTM = dbPTM.TableValue.Rows(0)
                rowRRK.Item("Daicho_sUraCode") = rowPTM("sHinmeiCode")
                ' lColor "4" gives one label and code suffix -C; any other value gives the other
                ' label and -M. sHinmeiCode "H1" with lColor "4" gives "H1-C".
                If rowPTM("lColor") = "4" Then
                    rowRRK.Item("Daicho_sUraColor") = "４色"
                    rowRRK.Item("Daicho_sUraColorCode") = rowPTM("sHinmeiCode") & "-C"
                Else
                    rowRRK.Item("Daicho_sUraColor") = "１色"
                    rowRRK.Item("Daicho_sUraColorCode") = rowPTM("sHinmeiCode") & "-M"
                End If
                rowRRK.Item("Daicho_sENameSei") = row1("sNameSei")
                rowRRK.Item("Daicho_sENameMei") = row1("sNameMei")
                rowRRK.Item("Daicho_sEBusyoNm1") = row1("sBusyoNm1")
                rowRRK.Item("Daicho_sEBusyoNm2") = row1("sBusyoNm2")
                rowRRK.Item("Daicho_sEBusyoNm3") = row1("sBusyoNm3")
                rowRRK.Item("Daicho_sEAdd1") = row1("sAddressA1")
                rowRRK.Item("Daicho_sEAdd2") = row1("sAddressB1")
                rowRRK.Item("Daicho_sEAdd3") = row1("sAddressC1")
                rowRRK.Item("Daicho_sETel") = row1("sTelA1")
                rowRRK.Item("Daicho_sEFax") = row1("sFax1")
            Else
                ' Front row: records the company ID and front pattern for the product lookup after
                ' the loop. It copies name, department, address and contact fields, and writes
                ' one-sided placeholders for the back that a later back row replaces.
                sOrgaID = row1("sOrgaID")
                '表面のID
                lOmoteID = row1("lPatternID")
                dc1.Clear()
                dc1.Add("sOrgaID", dc_loginADM("sOrgaID"))
                dc1.Add("iSide", "0")
                dc1.Add("lID", lOmoteID)
                dbPTM.DBSelect(dbPTM.createWhere(dc1, False, True, True, False), "", "", Nothing, 0, True)
                rowPTM = dbPTM.TableValue.Rows(0)
                rowRRK.Item("Daicho_sOrder") = "注文する"
                ' The history row still holds the quantity here, because MSD_Proc zeroes the MSK
                ' quantity only after MSD2RRKUpdate returns.
                rowRRK.Item("Daicho_lMoskmNum") = rowRRK.Item("lMoskmNum")
                rowRRK.Item("Daicho_sOmoteCode") = rowPTM("sHinmeiCode")
                rowRRK.Item("Daicho_sUraCode") = "a"
                If rowPTM("lColor") = "4" Then
                    rowRRK.Item("Daicho_sOmoteColor") = "４色"
                    rowRRK.Item("Daicho_sOmoteColorCode") = rowPTM("sHinmeiCode") & "-C"
                Else
                    rowRRK.Item("Daicho_sOmoteColor") = "１色"
                    rowRRK.Item("Daicho_sOmoteColorCode") = rowPTM("sHinmeiCode") & "-M"
                End If
                rowRRK.Item("Daicho_sUraColor") = "（片面）"
                rowRRK.Item("Daicho_sUraColorCode") = "（片面）"
                rowRRK.Item("Daicho_sBusyoNm1") = row1("sBusyoNm1")
                rowRRK.Item("Daicho_sBusyoNm2") = row1("sBusyoNm2")
                rowRRK.Item("Daicho_sBusyoNm3") = row1("sBusyoNm3")
                rowRRK.Item("Daicho_sYakushoku") = row1("sYakuNm1")
                rowRRK.Item("Daicho_sNameSei") = row1("sNameSei")
                rowRRK.Item("Daicho_sNameMei") = row1("sNameMei")
                rowRRK.Item("Daicho_sYubin") = row1("sYubin1")
                rowRRK.Item("Daicho_sAdd1") = row1("sAddressA1")
                rowRRK.Item("Daicho_sAdd2") = row1("sAddressB1")
                rowRRK.Item("Daicho_sTel1Type") = ""
                rowRRK.Item("Daicho_sTel1") = row1("sTelA1")
                rowRRK.Item("Daicho_sTel2Type") = ""
                rowRRK.Item("Daicho_sTel2") = row1("sTelB1")
                rowRRK.Item("Daicho_sFax") = row1("sFax1")
                rowRRK.Item("Daicho_sEmail") = row1("sEMail")
                rowRRK.Item("Daicho_sURL") = row1("sURL")
                rowRRK.Item("Daicho_sFree1") = row1("sFree5")
                rowRRK.Item("Daicho_sFree2") = row1("sFree6")

                rowRRK.Item("Daicho_sRubiSei") = row1("sRubiSei")
                rowRRK.Item("Daicho_sRubiMei") = row1("sRubiMei")
                rowRRK.Item("Daicho_sRomaRubiSei") = row1("sFree1")
                rowRRK.Item("Daicho_sRomaRubiMei") = row1("sFree2")
                rowRRK.Item("Daicho_sShikaku1") = row1("sSikakuNm1")
                rowRRK.Item("Daicho_sShikaku2") = row1("sSikakuNm2")

                rowRRK.Item("Daicho_sENameSei") = ""
                rowRRK.Item("Daicho_sENameMei") = ""
                rowRRK.Item("Daicho_sEBusyoNm1") = ""
                rowRRK.Item("Daicho_sEBusyoNm2") = ""
                rowRRK.Item("Daicho_sEBusyoNm3") = ""
                rowRRK.Item("Daicho_sEAdd1") = ""
                rowRRK.Item("Daicho_sEAdd2") = ""
                rowRRK.Item("Daicho_sEAdd3") = ""
                rowRRK.Item("Daicho_sETel") = ""
                rowRRK.Item("Daicho_sEFax") = ""

            End If
        Next

        ' Product lookup by front and back pattern; lUraID stays 0 when dbMSD holds only the front
        ' row.
        Dim dcProduct As Dictionary(Of String, String) = clsWebCommon.getProductRow(sOrgaID, CInt(lOmoteID), CInt(lUraID), Nothing, Nothing, DBConnection)
        rowRRK.Item("Daicho_sHinmeiCode") = dcProduct("sProductCode")
        rowRRK.Item("Daicho_sHinmei") = dcProduct("sName")

        rowRRK.Item("Daicho_lTanka") = dcProduct("lTanka")
        rowRRK.Item("Daicho_sOrgaID") = sOrgaID

        rowRRK.Item("Daicho_sCompany") = _dc_loginOGM(OGM.sName)
        ' Daicho_sOrderNo and Daicho_dNoki come from Me's sOrderNo and sNoki items, not from the
        ' order number generated in MSD2RRKUpdate, which is set only after this sub returns.
        rowRRK.Item("Daicho_sOrderNo") = Me.Item("sOrderNo")
        rowRRK.Item("Daicho_dOrderDate") = rowRRK.Item("dMoskmDate")
        rowRRK.Item("Daicho_dNoki") = Me.Item("sNoki")
        rowRRK.Item("Daicho_sSeikyu") = rowRRK.Item("sSeikyuName")
        ' Daicho_sSeikyuDohi is "1" when the billing and delivery names are equal, otherwise "2".
        If rowRRK.Item("sSeikyuName") = rowRRK.Item("sHaisoName") Then
            rowRRK.Item("Daicho_sSeikyuDohi") = "1"
        Else
            rowRRK.Item("Daicho_sSeikyuDohi") = "2"
        End If
        rowRRK.Item("Daicho_sNonyu") = rowRRK.Item("sHaisoName")
        ' The delivery address joins the postal code with each non-empty address line by single
        ' spaces. Postal "Y", Add1 "A", empty Add2 and Add3 "C" give "Y A C".
        Dim sAdd As String = ""
        sAdd = sAdd & rowRRK.Item("sHaisoYubin")
        If rowRRK.Item("sHaisoAdd1") <> "" Then
            sAdd = sAdd & " " & rowRRK.Item("sHaisoAdd1")
        End If
        If rowRRK.Item("sHaisoAdd2") <> "" Then
            sAdd = sAdd & " " & rowRRK.Item("sHaisoAdd2")
        End If
        If rowRRK.Item("sHaisoAdd3") <> "" Then
            sAdd = sAdd & " " & rowRRK.Item("sHaisoAdd3")
        End If
        rowRRK.Item("Daicho_sNonyuAdd") = sAdd
    End Sub


    ''' <summary>
    ''' Looks up the pattern by company, ID and side, then writes its ID and two further pattern
    ''' columns under headStr ("" for the front, "ura_" for the back). printside is the dbMSD row
    ''' index, so row 1 is looked up with iSide 1.
    ''' </summary>
    Protected Sub setPTMData(ByRef rowRRK As DataRow, patternID As String, printside As Integer, headStr As String)
        Dim dbPTM As New clsDataTable(PTM.tableName, DBConnection)
        Dim dc1 As New Dictionary(Of String, String)
        dc1.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        dc1.Add(PTM.lID, patternID)
        dc1.Add(PTM.iSide, printside)
        Dim dc As Dictionary(Of String, String)
        dbPTM.DBSelect(dbPTM.createWhere(dc1, False, True, True, False), "", "", Nothing, 0, True)
        dc = dbPTM.getRow2dc(Nothing)
        rowRRK(headStr & "lPatternID") = dc.Item(PTM.lID)
        rowRRK(headStr & "sPatternName") = dc.Item(PTM.T)
        rowRRK(headStr & "sPatternFile") = dc.Item(PTM.F)

    End Sub


    ''' <summary>
    ''' Inserts the staged history rows, optionally builds the order ZIP, and sends the order mail
    ''' to the company's order addresses plus a result mail to the login user. bRRKInsert tells the
    ''' caller whether the insert worked. Returns True when the required sends succeed, in demoMode,
    ''' or when dbRRK holds no staged rows.
    ''' </summary>
    Protected Function sendBwdDataMail_OrderCompleteMail(ByRef bRRKInsert As Boolean) As Boolean

        'DB用意
        'CSV作成
        'ZIP作成
        'メール送信
        Dim blnRet As Boolean = False
        Dim strZIPfile As String = ""
        If Not IsNothing(dbRRK) Then
            ' Drops the row loaded when dbRRK was created, so the insert writes only staged rows.
            ' One loaded row plus two staged rows is a count of 3, then 2 after RemoveAt(0), and
            ' both are inserted.
            If bRRKSelectOK Then dbRRK.TableValue.Rows.RemoveAt(0)
            If dbRRK.TableValue.Rows.Count > 0 Then
                'bwdpath作成
                clsLog.Debug("送付する注文データ内のメール件数:" & dbRRK.TableValue.Rows.Count.ToString & "件", Nothing)
                ' A failed insert stops everything before any mail. bRRKInsert False then makes
                ' make_ResultHtml show Err006.
                Dim bResult As Boolean = dbRRK.DBInsert(Nothing)
                If bResult Then
                    clsLog.Debug("注文履歴の登録に成功", Nothing)
                    bRRKInsert = True
                Else
                    clsLog.Debug("注文履歴の登録に失敗", Nothing)
                    bRRKInsert = False
                    Return False
                End If

            Else
                clsLog.Debug("注文データが存在しませんでした。", Nothing)
                ' No staged rows: returns True without building or sending any mail.
                Return True
            End If

            ' The ZIP is built by clsWebCommon.RRK2bwdPath unless online mode applies to a page
            ' with lOnlineMode "1". iGaikinFlg 4 with OGMGaikinAdd ON forces it back on.
            ' strZIPfile stays empty when skipped or when dbRRK is Nothing.
            Dim bDirectOutput As Boolean = True
            If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
                    If Me("lOnlineMode").Equals("1") Then
                        bDirectOutput = False
                    End If

                    If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                        If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                            bDirectOutput = True
                        End If
                    End If
                End If
            End If
            If bDirectOutput Then
                strZIPfile = clsWebCommon.RRK2bwdPath(dbRRK, dc_loginADM, dc_loginOGM, cKey)
            End If
        End If

        Dim sOrderMailInfo As String = ""

        'メール本文の注文情報を作成
        sOrderMailInfo = setOrderMailInfo()
        ' An empty text means setOrderMailInfo caught and logged an exception, so no mail is sent.
        If sOrderMailInfo.Equals("") Then
            Return False
        End If

        Dim ToAddress As List(Of String)
        ToAddress = New List(Of String)
        ' The first order address is always added; the second and third only when non-empty.
        ToAddress.Add(_dc_loginOGM(OGM.sEMailForOrder))
        If Not _dc_loginOGM(OGM.sEMailForOrder2).Equals("") Then
            ToAddress.Add(_dc_loginOGM(OGM.sEMailForOrder2))
        End If
        If Not _dc_loginOGM(OGM.sEMailForOrder3).Equals("") Then
            ToAddress.Add(_dc_loginOGM(OGM.sEMailForOrder3))
        End If

        Dim sSubject As String = ""
        Dim sMailTypeName As String = "SendOrderData"
        Dim sMailBody As String = clsWebCommon.getMailTemplate(sMailTypeName, stringResources, sSubject)

        sSubject = sSubject & "[" & _dc_loginOGM(OGM.sName) & "]"
        sMailBody = sMailBody.Replace("%ORDERMAILINFO%", sOrderMailInfo)

        Dim sToAddressList_Order As New List(Of String)
        Dim sDicMessage As New Dictionary(Of String, String)
        If _dc_loginADM(ADM.sEMail) <> "" Then
            If sToAddressList_Order.Contains(_dc_loginADM(ADM.sEMail)) = False Then
                sToAddressList_Order.Add(_dc_loginADM(ADM.sEMail))
            End If
        End If
        Dim sSubjectOrderResult As String = ""
        Dim sMailTypeNameOrderResult As String = "OrderResult"
        Dim sMailBodyOrderResult As String = clsWebCommon.getMailTemplate(sMailTypeNameOrderResult, stringResources, sSubjectOrderResult)
        sMailBodyOrderResult = sMailBodyOrderResult.Replace("%ORDERMAILINFO%", sOrderMailInfo)

        Try
            ' demoMode ON reports success without sending anything.
            If clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") = True Then
                blnRet = True
            Else
                Dim bOMfileSendOK As Boolean = True
                Dim bOrderSendOK As Boolean = True
                Dim bOrderSend As Boolean = True
                ' bOrderSend controls the mail with the ZIP to the order addresses.
                ' OrderDataDownloadMode "2", or online mode on a page with lOnlineMode "1", skips
                ' it while bOMfileSendOK stays True. iGaikinFlg 4 with OGMGaikinAdd ON sends it
                ' anyway.
                If clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("2") Then
                    bOMfileSendOK = True
                    bOrderSend = False
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
                        If Me("lOnlineMode").Equals("1") Then
                            bOMfileSendOK = True
                            bOrderSend = False
                        End If
                        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                            If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                                bOMfileSendOK = True
                                bOrderSend = True
                            End If
                        End If
                    End If
                End If
                clsLog.Debug("bOrderSend=" & bOrderSend, Nothing)
                If bOrderSend Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                        If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                            ' For iGaikinFlg 4 one fixed word in the subject and body is swapped
                            ' for another. The same swap is applied to the result mail below.
                            sSubject = sSubject.Replace("名刺", "封筒")
                            sMailBody = sMailBody.Replace("名刺", "封筒")
                        End If
                    End If
                    bOMfileSendOK = mailer.SendMail(ToAddress, sSubject, sMailBody, strZIPfile)
                End If
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                        sSubjectOrderResult = sSubjectOrderResult.Replace("名刺", "封筒")
                        sMailBodyOrderResult = sMailBodyOrderResult.Replace("名刺", "封筒")
                    End If
                End If
                If Not mailer.SendMail(sToAddressList_Order, sSubjectOrderResult, sMailBodyOrderResult, "") Then
                    bOrderSendOK = False
                End If

                ' Success needs both the order mail (or its skip) and the result mail. The
                ' production-side mail below is sent afterwards, and its outcome is ignored.
                If bOMfileSendOK And bOrderSendOK Then
                    blnRet = True
                Else
                    blnRet = False
                End If

                If _dc_loginOGM(OGM.lPrintSideMail).Equals("1") Then
                    clsLog.Debug("製作サイドへのメール送信がONのため、企業マスタに登録されている製作サイドにメール送信する", Nothing)
                    Dim sToAddressList_Seisaku As New List(Of String)
                    ' Production-side recipients are competence "3" users in the login company
                    ' whose address is not already on the result mail list.
                    setPrintSideMail_ADMSeisaku(sToAddressList_Seisaku, sToAddressList_Order)
                    mailer.SendMail(sToAddressList_Seisaku, sSubjectOrderResult, sMailBodyOrderResult, "")
                End If

            End If

        Catch ex As Exception
            ' Any exception from the templates or the mailer gives False. If rows were inserted
            ' earlier, bRRKInsert is already True, so make_ResultHtml shows result002 rather than
            ' Err006.
            clsLog.Err("メールの送付に失敗しました。", Nothing)
            clsLog.Err(ex.Message, Nothing)
            blnRet = False
        End Try

        Return blnRet
    End Function

    ''' <summary>
    ''' Adds the email of each competence "3" ADM user in the login company to toAddress_Seisaku,
    ''' skipping addresses already in toAddress_OrderResult.
    ''' </summary>
    Protected Sub setPrintSideMail_ADMSeisaku(ByRef toAddress_Seisaku As List(Of String), ByRef toAddress_OrderResult As List(Of String))
        Dim dbADM As New clsDataTable(ADM.tableName, DBConnection)

        Dim sMailAddress As String
        Dim dic As New Dictionary(Of String, String)
        dic.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        dic.Add(ADM.iCompetence, "3")
        dbADM.DBSelect(dbADM.createWhere(dic, False, True, True, False), "", "", Nothing, 0, True)
        For Each row As DataRow In dbADM.TableValue.Rows
            sMailAddress = row.Item(ADM.sEMail)
            If toAddress_OrderResult.Contains(sMailAddress) = False Then
                toAddress_Seisaku.Add(sMailAddress)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Builds the text that replaces %ORDERMAILINFO% in both mails, from the OrderMailInfo
    ''' template, the login user and company, and the rows in dbRRK. Any exception, including from a
    ''' Nothing dbRRK, is logged and an empty string returned, which the caller treats as failure.
    ''' </summary>
    Protected Function setOrderMailInfo() As String
        Dim sOrderMailInfo = ""
        Try

            Dim sMailTypeName As String = "OrderMailInfo"
            Dim sSubject As String = ""
            Dim sMailBody As String = clsWebCommon.getMailTemplate(sMailTypeName, stringResources, sSubject)
            sMailBody = sMailBody.Replace("%ORDERDATE%", Format(Now, "yyyy/MM/dd HH:mm:ss"))
            sMailBody = sMailBody.Replace("%SHOHINBUSHO%", _dc_loginADM(ADM.sBusho))
            Dim sShohinName As String = _dc_loginADM(ADM.sNameSei) & " " & _dc_loginADM(ADM.sNameMei)
            ' FennevanProduct adds the order number and delivery date from Me, plus the sTollNo
            ' line when brimelixEditInput equals the company ID. It then adds one product line per
            ' row: product name, quantity, and quantity times lTanka. lMoskmNum 2 and lTanka 800
            ' put 2 and 1600 on the line.
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct) = "ON" Then
                If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
                    sShohinName = sShohinName & vbCrLf & "トール番号　　　：　" & Me("sTollNo")
                End If
                sMailBody = sMailBody.Replace("%ORDERNO%", Me("sOrderNo"))
                sMailBody = sMailBody.Replace("%NOKI%", Me("sNoki"))
                Dim sHinmei As String = ""
                Dim lPatternID As Long = 0
                Dim lUraPatternID As Long = 0
                Dim dcProduct As Dictionary(Of String, String)
                For Each row4 As DataRow In dbRRK.TableValue.Rows
                    lPatternID = 0
                    lUraPatternID = 0
                    ' A DBNull or empty pattern ID counts as 0, so a one-sided row looks up the
                    ' product with back ID 0. Rows with no matching product add no line.
                    If clsCommon.DBNull2String(row4("lPatternID")) <> "" Then
                        lPatternID = row4("lPatternID")
                    End If
                    If clsCommon.DBNull2String(row4("ura_lPatternID")) <> "" Then
                        lUraPatternID = row4("ura_lPatternID")
                    End If
                    dcProduct = clsWebCommon.getProductRow(_dc_loginADM("sOrgaID"), CInt(lPatternID), CInt(lUraPatternID), Nothing, Nothing, DBConnection)
                    If dcProduct.Count > 0 Then
                        sHinmei = sHinmei & dcProduct("sName")
                        sHinmei = sHinmei & "  " & row4("lMoskmNum") & "(箱)"

                        sHinmei = sHinmei & "  " & row4("lMoskmNum") * dcProduct("lTanka") & "(円)"
                        sHinmei = sHinmei & vbCrLf
                    End If
                Next
                sMailBody = sMailBody.Replace("%HINMEI%", sHinmei)
            End If

            sMailBody = sMailBody.Replace("%SHOHINNAME%", sShohinName)
            sMailBody = sMailBody.Replace("%ORGAID%", _dc_loginOGM(OGM.sOrgaID))
            sMailBody = sMailBody.Replace("%ORGANAME%", _dc_loginOGM(OGM.sName))
            sMailBody = sMailBody.Replace("%SYAINNO%", _dc_loginADM(ADM.sSyainNo))
            sMailBody = sMailBody.Replace("%EMAIL%", _dc_loginADM(ADM.sEMail))
            ' For iGaikinFlg "1" or "2" under OGMGaikinAdd, one fixed label in the body is swapped
            ' for another.
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                    sMailBody = sMailBody.Replace("社員番号", "募集人コード")
                End If
            End If
            Dim sOrderList As New System.Text.StringBuilder
            ' MAIL本文個別制御
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanMode).Equals("ON") Then
                'セット販売方式
                For Each row5 As DataRow In dbRRK.TableValue.Rows
                    ' FennevanMode writes one fixed comma-separated line per row, then the remark
                    ' if any. Delivery details follow when iHaiso is "1", and billing details when
                    ' iSeikyu is "1".
                    Dim sOrderDetailRecord As String = ""
                    sOrderDetailRecord = sOrderDetailRecord & row5(RRK_EX.sSyainNo)
                    sOrderDetailRecord = sOrderDetailRecord & "," & IIf(row5(RRK_EX.lPAPR_MODE) = "1", "両面", "片面")
                    sOrderDetailRecord = sOrderDetailRecord & "," & row5(RRK_EX.lMoskmNum)
                    sOrderDetailRecord = sOrderDetailRecord & "," & row5(RRK_EX.sNameSei) & " " & row5(RRK_EX.sNameMei)
                    sOrderDetailRecord = sOrderDetailRecord & "," & row5(RRK_EX.sRubiSei)
                    sOrderDetailRecord = sOrderDetailRecord & ",おもて面 = " & row5(RRK_EX.sPatternName)
                    sOrderDetailRecord = sOrderDetailRecord & ",うら面 = " & IIf(row5(RRK_EX.lPAPR_MODE) = "1", row5(RRK_EX.ura_sPatternName), "(ウラ面なし)")
                    sOrderDetailRecord = sOrderDetailRecord & vbCrLf
                    If row5(RRK_EX.sBikoHacchu) <> "" Then
                        sOrderDetailRecord = sOrderDetailRecord & row5(RRK_EX.sBikoHacchu) & vbCrLf
                    End If
                    If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
                        ' Delivery parts are joined by commas, adding a separator only when
                        ' something precedes the part: code "D1", empty name and postal "P" give
                        ' "D1,P". sHaisoName is included only when EditInputApply_DispHaisoName is
                        ' ON.
                        Dim sHaiso As String = row5(RRK_EX.sHaisoCode)
                        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
                            If row5(RRK_EX.sHaisoName) <> "" Then
                                If sHaiso <> "" Then sHaiso = sHaiso & ","
                            End If
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoName)
                        End If
                        If row5(RRK_EX.sHaisoSendName) <> "" Then
                            If sHaiso <> "" Then sHaiso = sHaiso & ","
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoSendName)
                        End If
                        If row5(RRK_EX.sHaisoYubin) <> "" Then
                            If sHaiso <> "" Then sHaiso = sHaiso & ","
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoYubin)
                        End If
                        If row5(RRK_EX.sHaisoAdd1) <> "" Then
                            If sHaiso <> "" Then sHaiso = sHaiso & ","
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoAdd1)
                        End If
                        If row5(RRK_EX.sHaisoAdd2) <> "" Then
                            If sHaiso <> "" Then sHaiso = sHaiso & ","
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoAdd2)
                        End If
                        If row5(RRK_EX.sHaisoAdd3) <> "" Then
                            If sHaiso <> "" Then sHaiso = sHaiso & ","
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoAdd3)
                        End If
                        If row5(RRK_EX.sHaisoContact) <> "" Then
                            If sHaiso <> "" Then sHaiso = sHaiso & ","
                            sHaiso = sHaiso & row5(RRK_EX.sHaisoContact)

                        End If
                        sHaiso = sHaiso & vbCrLf
                        sOrderDetailRecord = sOrderDetailRecord & sHaiso
                    End If
                    If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
                        Dim sSeikyu As String = row5(RRK_EX.sSeikyuCode)

                        If row5(RRK_EX.sSeikyuName) <> "" Then
                            If sSeikyu <> "" Then sSeikyu = sSeikyu & ","
                            sSeikyu = sSeikyu & row5(RRK_EX.sSeikyuName)
                        End If
                        sOrderDetailRecord = sOrderDetailRecord & sSeikyu
                    End If
                    sOrderDetailRecord = sOrderDetailRecord & vbCrLf
                    sOrderList.AppendLine(sOrderDetailRecord)

                Next
            Else
                'MAIL本文個別制御
                Dim dicMAILVAL As New Dictionary(Of String, String)

                ' dicMAILVAL maps a row column to its header text. The header line uses its Values
                ' and each row its Keys, whose orders correspond. With MAIL_OrderListColumnMax
                ' "3", titles and columns 1 to 3 are read. A repeated column name makes
                ' Dictionary.Add throw, and the whole text then comes back empty.
                If clsSettingXML._dcXMLValue(ConfigKeys.MAIL_OrderListColumnMax) <> "" Then
                    Dim lMAX As Integer = clsSettingXML._dcXMLValue(ConfigKeys.MAIL_OrderListColumnMax)
                    For i As Integer = 1 To lMAX
                        Dim sHeader As String = clsSettingXML._dcXMLValue(ConfigKeys.MAIL_OrderListTitle & i)
                        Dim sDBCol As String = clsSettingXML._dcXMLValue(ConfigKeys.MAIL_OrderListDBColumn & i)
                        dicMAILVAL.Add(sDBCol, sHeader)
                    Next
                Else
                    dicMAILVAL.Add("i", getMessage("Order_ApprovalMSD_str_No"))
                    dicMAILVAL.Add("sOrderNo", getMessage("Order_ApprovalMSD_str_OrderNo"))
                    dicMAILVAL.Add("sNameSei", getMessage("Order_ApprovalMSD_str_Name"))
                    dicMAILVAL.Add("sPatternName", getMessage("Order_ApprovalMSD_str_Pattern") & getMessage("Order_ApprovalMSD_str_Omote"))
                    dicMAILVAL.Add("ura_sPatternName", getMessage("Order_ApprovalMSD_str_Pattern") & getMessage("Order_ApprovalMSD_str_Ura"))
                    dicMAILVAL.Add("sBusho", getMessage("Order_ApprovalMSD_str_Busho"))

                    If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
                        dicMAILVAL.Add("sSeikyuCode", getMessage("Order_ApprovalMSD_str_SeikyuCode"))
                    End If
                    If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
                        dicMAILVAL.Add("sHaisoCode", getMessage("Order_ApprovalMSD_str_HaisoCode"))
                    End If
                    dicMAILVAL.Add("sBikoHacchu", getMessage("Order_ApprovalMSD_str_Biko"))
                    dicMAILVAL.Add("sPartsSentaku1", getMessage("Order_ApprovalMSD_str_Select1"))
                    dicMAILVAL.Add("sPartsSentaku2", getMessage("Order_ApprovalMSD_str_Select2"))
                    dicMAILVAL.Add("sPartsSentaku3", getMessage("Order_ApprovalMSD_str_Select3"))
                    dicMAILVAL.Add("sPartsSentaku4", getMessage("Order_ApprovalMSD_str_Select4"))
                    dicMAILVAL.Add("ura_sPartsSentaku1", getMessage("Order_ApprovalMSD_str_Ura") & getMessage("Order_ApprovalMSD_str_Select1"))
                    dicMAILVAL.Add("ura_sPartsSentaku2", getMessage("Order_ApprovalMSD_str_Ura") & getMessage("Order_ApprovalMSD_str_Select2"))
                    dicMAILVAL.Add("ura_sPartsSentaku3", getMessage("Order_ApprovalMSD_str_Ura") & getMessage("Order_ApprovalMSD_str_Select3"))
                    dicMAILVAL.Add("ura_sPartsSentaku4", getMessage("Order_ApprovalMSD_str_Ura") & getMessage("Order_ApprovalMSD_str_Select4"))
                    dicMAILVAL.Add("sShinseiSyainNo", getMessage("Order_ApprovalMSD_str_Shinsei"))
                End If
                sOrderList.AppendLine(String.Join(",", dicMAILVAL.Values))
                Dim rowCnt As Integer = 0
                For Each row As DataRow In dbRRK.TableValue.Rows
                    ' MailBodyOrderListInsert holds a character and a count separated by a comma.
                    ' Before each row except the first, a line of that character repeated count
                    ' times is added, so "-,10" puts ten dashes between rows. CType keeps only the
                    ' first character of the first part.
                    If clsSettingXML._dcXMLValue(ConfigKeys.MailBodyOrderListInsert) <> "" Then
                        If rowCnt <> 0 Then
                            Dim sInsertCharParm = clsSettingXML._dcXMLValue(ConfigKeys.MailBodyOrderListInsert).Split(","c)
                            sOrderList.AppendLine(New String(CType(sInsertCharParm(0), Char), CType(sInsertCharParm(1), Integer)))
                        End If
                    End If
                    rowCnt = rowCnt + 1
                    Dim sOneRow As New List(Of String)
                    For Each key In dicMAILVAL.Keys
                        Select Case key

                            ' Key "i" is a running number starting at 1, because rowCnt is
                            ' increased before the row is built.
                            Case "i"
                                sOneRow.Add(rowCnt.ToString)
                            Case MSD.sNameSei
                                sOneRow.Add(clsCommon.DBNull2String(row(MSD.sNameSei)) & " " & clsCommon.DBNull2String(row(MSD.sNameMei)))
                            ' Both reading parts pass through clsCommon.unFormatRubi, with the
                            ' one-byte flag set when iModeOfRubi is "1".
                            Case MSD.sRubiSei
                                '漢字のふりがなは制御が必要
                                Dim bOneByte As Boolean = False
                                If dc_loginOGM(OGM.iModeOfRubi).Equals("1") Then
                                    bOneByte = True
                                End If
                                Dim sRubiSei As String = clsCommon.unFormatRubi(bOneByte, clsCommon.DBNull2String(row(MSD.sRubiSei)))
                                Dim sRubiMei As String = clsCommon.unFormatRubi(bOneByte, clsCommon.DBNull2String(row(MSD.sRubiMei)))
                                sOneRow.Add(clsCommon.DBNull2String(sRubiSei & " " & sRubiMei))

                            Case MSD.lPAPR_MODE
                                'Paperモードは、MAIL表示において片面、両面の表現
                                Dim strPaper As String = clsCommon.DBNull2String(row.Item(MSD.lPAPR_MODE))
                                strPaper = IIf(strPaper = "1", "両面", "片面")
                                sOneRow.Add(strPaper)
                            Case MSD.sBikoHacchu
                                If clsSettingXML._dcXMLValue(ConfigKeys.OrderMailAddBikoAhead) <> "" Then
                                    Dim strsBikoHacchu As String
                                    If clsCommon.DBNull2String(row.Item(key)) = "" Then
                                        strsBikoHacchu = ""
                                    Else
                                        strsBikoHacchu = clsSettingXML._dcXMLValue(ConfigKeys.OrderMailAddBikoAhead) & clsCommon.DBNull2String(row.Item(key))
                                    End If
                                    sOneRow.Add(strsBikoHacchu)
                                Else
                                    sOneRow.Add(clsCommon.DBNull2String(row.Item(key)))
                                End If

                            Case MSD.lOnlineMode
                                If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Then
                                    If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
                                        Dim sOnlineManHyo As String = ""
                                        Dim sOnlineManHyoStr As String = ""
                                        clsWebCommon.GetOnlineModeStr(row.Item(MSK.lOnlineMode), sOnlineManHyo, sOnlineManHyoStr)
                                        sOneRow.Add(sOnlineManHyoStr)
                                    End If
                                End If
                            Case MSD.lHaisoType
                                '配送方法
                                If _dc_loginOGM(OGM.lHaisoType).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr).Length > 0 Then

                                    Dim sHaisoType As String = ""

                                    ' HaisoTypeStr is a comma list indexed by the stored delivery
                                    ' type: "A,B,C" with type 1 gives "B". An index out of range
                                    ' or a non-numeric value falls back to the stored value.
                                    Dim sHaisoTypes As String() = Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr), ",")

                                    Try
                                        sHaisoType = sHaisoTypes(row.Item(key))
                                    Catch ex As Exception
                                        sHaisoType = row.Item(key)
                                    End Try

                                    sOneRow.Add(sHaisoType)
                                Else
                                    sOneRow.Add(clsCommon.DBNull2String(row.Item(key)))
                                End If

                            Case Else
                                sOneRow.Add(clsCommon.DBNull2String(row.Item(key)))
                        End Select
                    Next
                    ' Cells are joined by commas with no quoting, so a value containing a comma
                    ' adds an extra field to the line.
                    sOrderList.AppendLine(String.Join(",", sOneRow.ToArray))
                Next
            End If


            sMailBody = sMailBody.Replace("%ORDERLIST%", sOrderList.ToString)

            sOrderMailInfo = sMailBody

        Catch ex As Exception
            clsLog.Err("メール本文の作成に失敗しました。:" & ex.Message, Nothing)
        End Try

        Return sOrderMailInfo
    End Function

    '
    'RRKをbwdにして、一時ディレクトリに格納
    Private Function lf_PreviewMake(ByRef dbMSD As clsDataTable,
                                    ByRef dRRKExRow As DataRow,
                                    sGUID As String,
                                    Optional dcProduct As Dictionary(Of String, String) = Nothing,
                                    Optional dcPrice As Dictionary(Of String, String) = Nothing) As Boolean
        ' For each dbMSD row, makes the preview with clsPreview and copies it into the online
        ' output folder, named with sGUID and the print side. It optionally converts it to JPG,
        ' and constructs clsMakeVCard when the online checks pass. With PBPlusV2Connect ON it then
        ' runs PBPlus2Connect. Returns False only when that connector step fails.
        Dim bresult As Boolean = True
        Dim kigawari As New clsPreview

        Dim dcData As Dictionary(Of String, String)

        Dim PrevFrom As String
        Dim PrevTo As String
        Dim sOutputDirectory As String = ""
        Dim sPBPlus2OmtPrevImg As String = ""
        Dim sPBPlus2UraPrevImg As String = ""
        For Each row0 As DataRow In dbMSD.TableValue.Rows
            dcData = dbMSD.getRow2dc(row0)
            If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
                kigawari.getPreviewPagePath(dcData, Nothing, dc_loginADM, dc_loginOGM, True, DBConnection, "PrTmp", False, False, False, -1)
            Else
                kigawari.getPreviewPagePath(dcData, Nothing, dc_loginADM, dc_loginOGM, True, DBConnection, "PrTmp", True, False, False, -1)
            End If
            ' The preview is read from work\ as
            ' sOrgaID_sSyainNo_sMeishiNo_lPrintSide_lKigawari_PrTmp.pdf. "_online" is inserted
            ' before .pdf when OnlinePreviewHideWatermark or PBPlusV2Connect is ON.
            PrevFrom = System.Web.HttpContext.Current.Server.MapPath("../") & "work\"
            PrevFrom = PrevFrom & row0(MSD.sOrgaID) & "_"
            PrevFrom = PrevFrom & row0(MSD.sSyainNo) & "_"
            PrevFrom = PrevFrom & row0(MSD.sMeishiNo) & "_"
            PrevFrom = PrevFrom & row0(MSD.lPrintSide) & "_"
            If clsSettingXML._dcXMLValue(ConfigKeys.OnlinePreviewHideWatermark).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
                PrevFrom = PrevFrom & row0(MSD.lKigawari) & "_PrTmp_online.pdf"
            Else
                PrevFrom = PrevFrom & row0(MSD.lKigawari) & "_PrTmp.pdf"
            End If

            ' The output folder is cgi\online\yyyyMM\nRowNo\, each level created in turn. The copy
            ' is named sGUID_lPrintSide_pr.pdf, so side 1 gives <guid>_1_pr.pdf. A missing source
            ' preview is silently skipped.
            sOutputDirectory = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\online\"
            clsCommon.createFolder(sOutputDirectory)
            sOutputDirectory = sOutputDirectory & Format(Now, "yyyyMM") & "\"
            clsCommon.createFolder(sOutputDirectory)
            sOutputDirectory = sOutputDirectory & dRRKExRow(RRK_EX.nRowNo) & "\"
            clsCommon.createFolder(sOutputDirectory)
            PrevTo = sOutputDirectory & sGUID & "_" & row0(MSD.lPrintSide) & "_pr" & ".pdf"

            '2018/04　大量発注PDF生成対応
            If System.IO.File.Exists(PrevFrom) Then
                System.IO.File.Copy(PrevFrom, PrevTo)
            End If

            ' The JPG sits beside the PDF with the same name. The converter is started without
            ' waiting, so the loop checks for the JPG and sleeps between launches. JPGConvertRetry
            ' "3" and JPGConvertRetryInterval "200" mean up to three launches with 200 ms pauses;
            ' empty settings mean one launch and 100 ms.
            If clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertEXE) <> "" Then
                Dim sJpgPath As String
                sJpgPath = PrevTo.Replace(".pdf", ".jpg")
                ' Under PBPlusV2Connect, the front (side 0) and back (side 1) JPG paths are kept
                ' as connector arguments.
                If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
                    If row0(MSD.lPrintSide) = 0 Then
                        sPBPlus2OmtPrevImg = sJpgPath
                    End If
                    If row0(MSD.lPrintSide) = 1 Then
                        sPBPlus2UraPrevImg = sJpgPath
                    End If
                End If
                Dim strEXE As String
                Dim strArguments As String
                strEXE = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertEXE)
                strArguments = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertArguments)

                '2018/04　大量発注PDF生成対応
                Dim iRetry As String = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertRetry)
                Dim iRetryInterval As String = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertRetryInterval)

                If iRetry = "" Then
                    iRetry = "1"
                End If
                If iRetryInterval = "" Then
                    iRetryInterval = "100"
                End If

                strArguments = strArguments.Replace("%JPGPATH%", sJpgPath)
                strArguments = strArguments.Replace("%PDFPATH%", PrevTo)

                clsLog.Debug("Exe:" & strEXE, Nothing)
                clsLog.Debug("Arguments:" & strArguments, Nothing)
                For x As Integer = 1 To iRetry
                    Call Start_Shell(strEXE, strArguments)

                    If System.IO.File.Exists(sJpgPath) Then
                        Exit For
                    End If

                    System.Threading.Thread.Sleep(iRetryInterval)
                Next
            End If
            Dim bKoukaiMasterInsert As Boolean
            bKoukaiMasterInsert = False
            ' Same online checks as in MSD2RRKUpdate, but read from this dbMSD row's lOnlineMode.
            ' Constructing clsMakeVCard is the whole step; the object is not used afterwards.
            If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Then
                bKoukaiMasterInsert = True
                If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
                    If dcData(MSD.lOnlineMode).Equals("0") Then
                        bKoukaiMasterInsert = False
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                        If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                            bKoukaiMasterInsert = False
                        End If
                    End If

                End If
            End If

            If bKoukaiMasterInsert Then
                '公開マスター
                Dim vc As New clsMakeVCard(dRRKExRow, sGUID, sOutputDirectory)
            End If

            System.Threading.Thread.Sleep(100)

        Next

        clsLog.Debug("lsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect)=" & clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect), Nothing)
        ' PBPlusV2TargetOrgaID limits the connector to the listed companies; when empty, every
        ' company qualifies. The data file goes into the output folder used by the last row, named
        ' after nRowNo. The connector result sets the return value.
        If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect).Equals("ON") Then
            Dim bPBPlus2Target As Boolean = False
            Dim sPBPlus2TargetOrgaID = clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2TargetOrgaID)
            clsLog.Debug("lsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2Connect)=" & clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2TargetOrgaID), Nothing)
            If sPBPlus2TargetOrgaID.Length > 0 Then
                bPBPlus2Target = lf_PBPlus2TargetCheck(sPBPlus2TargetOrgaID, _dc_loginOGM(OGM.sOrgaID))
            Else
                bPBPlus2Target = True
            End If
            If bPBPlus2Target Then
                Dim sPBPlus2JSONFile As String = ""
                sPBPlus2JSONFile = sOutputDirectory & dRRKExRow(RRK_EX.nRowNo) & ".json"
                If PBPlus2Connect(dbMSD, dRRKExRow, dcProduct, dcPrice, sPBPlus2JSONFile, sPBPlus2OmtPrevImg, sPBPlus2UraPrevImg) Then
                Else
                    bresult = False
                End If
            Else

            End If
        Else

        End If

        Return bresult
    End Function


    ''' <summary>
    ''' True when sOrgaID matches one of the |-separated entries ignoring case, or when the list is
    ''' blank. "AB|cd" with "CD" gives True; with "EF" it gives False.
    ''' </summary>
    Private Shared Function lf_PBPlus2TargetCheck(sPBPlus2TargetOrgaID As String, sOrgaID As String) As Boolean
        Dim bresult As Boolean = True
        If sPBPlus2TargetOrgaID.Trim.Length = 0 Then
            Return bresult
        End If
        Dim aryPBPlusTarget() As String = Nothing
        aryPBPlusTarget = Split(sPBPlus2TargetOrgaID, "|")
        Dim i As Long = 0
        For i = 0 To aryPBPlusTarget.Count - 1
            If sOrgaID.ToUpper = aryPBPlusTarget(i).ToUpper Then
                Return bresult
            End If
        Next
        bresult = False
        Return bresult

    End Function



    ''' <summary>
    ''' Starts an external program with no window and no shell and returns Process.Start's result
    ''' without waiting for it to finish. Leaving Using disposes only the Process object; the
    ''' program keeps running. Exceptions such as a missing executable are logged and give False.
    ''' </summary>
    Private Function Start_Shell(ByVal sEXE As String, sArg As String) As Boolean
        'プロセスクラスを作成
        Dim bresult As Boolean
        bresult = False '戻り
        Try
            Using PC As New System.Diagnostics.Process

            PC.StartInfo.ErrorDialog = True
            PC.StartInfo.FileName = sEXE
            PC.StartInfo.CreateNoWindow = True
            PC.StartInfo.UseShellExecute = False
            PC.StartInfo.Arguments = sArg



            Dim result As Boolean = PC.Start()
            clsLog.Debug("Start_Shell:" & result.ToString, Nothing)
            bresult = result
            End Using
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
        End Try

        Return bresult
    End Function

    ''' <summary>
    ''' Writes the data file with PBPlus2JSONMake, then runs PBPlusV2ConnectExe with the data file,
    ''' front image and back image paths separated by spaces, waiting for each run. Returns True on
    ''' the first exit code 0. An empty data path or front image, a failed write, or no zero exit
    ''' code gives False.
    ''' </summary>
    Private Function PBPlus2Connect(ByRef dbMSD As clsDataTable,
                                    ByRef dRRKExRow As DataRow,
                                    ByRef dcProduct As Dictionary(Of String, String),
                                    ByRef dcPrice As Dictionary(Of String, String),
                                    sPBPlus2JSONFile As String,
                                    sPBPlus2OmtPrevImg As String,
                                    sPBPlus2UraPrevImg As String
                                    ) As Boolean

        Dim bresult As Boolean = False
        clsLog.Debug("sPBPlus2JSONFile  =" & sPBPlus2JSONFile, Nothing)

        clsLog.Debug("sPBPlus2OmtPrevImg=" & sPBPlus2OmtPrevImg, Nothing)
        clsLog.Debug("sPBPlus2UraPrevImg=" & sPBPlus2UraPrevImg, Nothing)
        If sPBPlus2JSONFile.Trim.Length = 0 Then Exit Function
        If sPBPlus2OmtPrevImg.Trim.Length = 0 Then Exit Function

        Dim sPBPlusConnectExe As String = ""
        Dim sArg As String = ""
        Dim sRetryCnt As String = ""
        Dim bret As Boolean = False


        If Not PBPlus2JSONMake(dbMSD, dRRKExRow, dcProduct, dcPrice, sPBPlus2JSONFile, sPBPlus2OmtPrevImg, sPBPlus2UraPrevImg) Then
            Exit Function
        End If
        ' The attempt count reuses JPGConvertRetry and defaults to 1. With "3" and exit codes 1
        ' then 0, the second run succeeds and no third run starts. An exception in one attempt is
        ' logged and the next attempt runs.
        sRetryCnt = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertRetry)
        If sRetryCnt = "" Then
            sRetryCnt = "1"
        End If

        sPBPlusConnectExe = clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2ConnectExe)

        sArg = sPBPlus2JSONFile & " " & sPBPlus2OmtPrevImg & " " & sPBPlus2UraPrevImg
        clsLog.Debug("sPBPlusV2ConnectExe:" & sPBPlusConnectExe, Nothing)
        clsLog.Debug("sPBPlusV2ConnectArg:" & sArg, Nothing)

        Dim PC As New System.Diagnostics.Process
        For x As Integer = 1 To sRetryCnt
            Try
                PC.StartInfo.ErrorDialog = True
                PC.StartInfo.FileName = sPBPlusConnectExe
                PC.StartInfo.CreateNoWindow = True
                PC.StartInfo.UseShellExecute = False
                PC.StartInfo.Arguments = sArg

                Dim result As Boolean = PC.Start()
                clsLog.Debug("Start_Shell(" & x & "):" & result.ToString, Nothing)
                PC.WaitForExit()

                Dim resultCode As String = PC.ExitCode.ToString
                clsLog.Debug("sRtnCode           :" & resultCode, Nothing)

                If resultCode = "0" Then
                    bret = True
                    Exit For
                End If
            Catch ex As Exception
                clsLog.Err(ex.Message, ex)
            End Try

        Next
        PC.Dispose()
        If Not bret Then
            Exit Function
        End If

        bresult = True

        '最終的に成功
        Return bresult

    End Function

    ''' <summary>
    ''' Writes the connector file as text lines: company ID, nRowNo, timestamp, product code,
    ''' product name, timestamp again, a pattern ID, the orderer twice, and the tag data.
    ''' StreamWriter with append False overwrites an existing file, and Encoding.UTF8 writes a byte
    ''' order mark first.
    ''' </summary>
    Private Function PBPlus2JSONMake(ByRef dbMSD As clsDataTable,
                                     ByRef dRRKExRow As DataRow,
                                     ByRef dcProduct As Dictionary(Of String, String),
                                     ByRef dcPrice As Dictionary(Of String, String),
                                     sPBPlus2JSONFile As String,
                                     sPBPlus2OmtPrevImg As String,
                                     sPBPlus2UraPrevImg As String
                                    ) As Boolean
        Dim bresult As Boolean = False
        Dim sDate As String

        ' "HH" is the 24-hour hour, as in the order number.
        sDate = Format(Now, "yyyyMMddHHmmss")

        Dim sGNKData As String = PBPlus2JSONGNKDataMake(dbMSD, dRRKExRow)
        Dim sProductName As String = ""
        Dim sProductID As String = ""

        '品名を取得
        Try
            ' dcProduct is Nothing when the product master is off. The exception is ignored, and
            ' the fallbacks below give code "0" and the front pattern name.
            sProductName = dcProduct.Item(tblProduct.sName)
            sProductID = dcProduct.Item(tblProduct.sProductCode)
        Catch ex As Exception

        End Try

        If sProductID = "" Then
            sProductID = "0"
        End If


        If sProductName = "" Then
            sProductName = dRRKExRow.Item(RRK_EX.sPatternName)
        End If

        Dim sOrderer As String

        ' The orderer is the name on the first dbMSD row, which is the front side.
        sOrderer = dbMSD.TableValue.Rows(0).Item(MSD.sNameSei) & " " & dbMSD.TableValue.Rows(0).Item(MSD.sNameMei)

        Dim sFmtFile As String
        sFmtFile = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\PBPlusFMt.txt"

        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(sFmtFile)
        Dim sData As String
        sData = sr.ReadToEnd
        sr.Close()

        sData = dbMSD.TableValue.Rows(0).Item(MSD.sOrgaID) & vbCrLf
        sData = sData & dRRKExRow(RRK_EX.nRowNo) & vbCrLf
        sData = sData & sDate & vbCrLf
        sData = sData & sProductID & vbCrLf
        sData = sData & sProductName & vbCrLf
        sData = sData & sDate & vbCrLf
        '手配担当者名

        If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2DefGenkoID) = "" Then
            ' Without PBPlusV2DefGenkoID, the line holds lIDSeisaku of the front pattern (iSide 0)
            ' read from PTM; otherwise it holds the configured value.
            Dim dbPTM As New clsDataTable(PTM.tableName, DBConnection)
            Dim dc As New Dictionary(Of String, String)
            dc.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dc.Add(PTM.lID, dRRKExRow(RRK_EX.lPatternID))
            dc.Add(PTM.iSide, "0")
            dbPTM.DBSelect(dbPTM.createWhere(dc, False, True, True, False), "", "", Nothing, 0, True)
            Dim dcPTM As Dictionary(Of String, String) = dbPTM.getRow2dc(Nothing)
            sData = sData & dcPTM(PTM.lIDSeisaku) & vbCrLf
        Else
            sData = sData & clsSettingXML._dcXMLValue(ConfigKeys.PBPlusV2DefGenkoID) & vbCrLf
        End If
        sData = sData & sOrderer & vbCrLf
        sData = sData & sOrderer & vbCrLf
        sData = sData & sGNKData & vbCrLf

        Dim sw1 As New System.IO.StreamWriter(sPBPlus2JSONFile, False, System.Text.Encoding.UTF8)
        sw1.Write(sData)
        sw1.Close()
        bresult = True
        Return bresult

    End Function

    ''' <summary>
    ''' Turns the history row into tag-wrapped values driven by cgi\PBPlusData.txt, where each line
    ''' is tag,column. The row is imported into a freshly loaded history table so getRow2dc can read
    ''' it as a dictionary keyed by column name.
    ''' </summary>
    Private Function PBPlus2JSONGNKDataMake(ByRef dbMSD As clsDataTable, ByRef dRRKExRow As DataRow) As String

        Dim sLine As String

        Dim sDatas() As String
        Dim rfile As String
        Dim sPBPlusGNKData As String = ""

        Dim sDatasName As String
        Dim sDatasValue As String
        Dim dbRRKEx2 As clsDataTable
        dbRRKEx2 = Nothing
        dbRRKEx2 = New clsDataTable(RRK_EX.tableName, dbMSD.dbconnect)
        dbRRKEx2.DBSelect("", "nRowNo DESC", "", Nothing, 1, True)
        ' Clearing removes the loaded row, so after ImportRow the table holds only dRRKExRow, and
        ' that is the row getRow2dc reads.
        dbRRKEx2.TableValue.Rows.Clear()
        dbRRKEx2.TableValue.ImportRow(dRRKExRow)
        Dim dc1 As Dictionary(Of String, String)
        dc1 = dbRRKEx2.getRow2dc(Nothing)
        rfile = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\PBPlusData.txt"
        clsLog.Debug("PBPlusData:" & rfile, Nothing)
        Dim lines As New List(Of String)
        lines.AddRange(Split(clsCommon.OpenFile_getString(rfile, IO.FileShare.ReadWrite, Nothing, True), vbCrLf))

        For r As Integer = 0 To lines.Count - 1
            sLine = lines(r)
            System.Diagnostics.Debug.Print(sLine)
            sDatas = Split(sLine, ",")
            ' Lines that do not split into exactly two fields, or that name a column the row
            ' lacks, are skipped. Values pass through SecurityElement.Escape, so "Name,sNameSei"
            ' with value A&B appends <Name>A&amp;B</Name>.
            If sDatas.Count = 2 Then
                sDatasName = "<" & sDatas(0) & ">"
                sDatasValue = "</" & sDatas(0) & ">"
                If dc1.ContainsKey(sDatas(1)) Then
                    sPBPlusGNKData = sPBPlusGNKData & sDatasName & System.Security.SecurityElement.Escape(dc1.Item(sDatas(1))) & sDatasValue
                    System.Diagnostics.Debug.Print(sPBPlusGNKData)
                End If
            End If
        Next
        clsLog.Debug("Data:" & sPBPlusGNKData, Nothing)
        Return sPBPlusGNKData
    End Function
    ''' <summary>
    ''' Decides, in BELNEZA_TokureiShinsei mode, whether a request needs approval: True routes it to
    ''' approval. Always False unless the company's iTokureiShinsei is "1". Otherwise it reads the
    ''' iTokureiShinsei flags of the front and back patterns, then checks ADM for a suitable
    ''' superior.
    ''' </summary>
    Protected Function TokureiShoninCheck(rowMSK As DataRow, dbMSD As clsDataTable) As Boolean
        TokureiShoninCheck = False
        If _dc_loginOGM(OGM.iTokureiShinsei).Equals("1") Then
            Dim bTokurei As Boolean = False
            Dim dbMSDOms As New clsDataTable(MSD.tableName, dbMSD.dbconnect)
            Dim dcSel As New Dictionary(Of String, String)
            dcSel.Add(MSD.sOrgaID, rowMSK.Item(MSK.sOrgaID))
            dcSel.Add(MSD.sSyainNo, rowMSK.Item(MSK.sSyainNo))
            dcSel.Add(MSD.sMeishiNo, rowMSK.Item(MSK.sMeishiNo))
            dcSel.Add(MSD.lPrintSide, 0)
            dcSel.Add(MSD.lKigawari, 0)
            dbMSDOms.DBSelect(dbMSDOms.createWhere(dcSel, False, True, True, False), "", "", Nothing, 0, True)
            ' The front MSD row must exist because Rows(0) is read directly. The back pattern is
            ' read only when lPAPR_MODE is "1" and a back row exists; otherwise lUraPattern stays
            ' 0.
            Dim lOmotePattern As Long = dbMSDOms.TableValue.Rows(0).Item(MSD.lPatternID)
            Dim lUraPattern As Long = 0
            If dbMSDOms.TableValue.Rows(0).Item(MSD.lPAPR_MODE).Equals("1") Then
                dcSel.Clear()
                dcSel.Add(MSD.sOrgaID, rowMSK.Item(MSK.sOrgaID))
                dcSel.Add(MSD.sSyainNo, rowMSK.Item(MSK.sSyainNo))
                dcSel.Add(MSD.sMeishiNo, rowMSK.Item(MSK.sMeishiNo))
                dcSel.Add(MSD.lPrintSide, 1)
                dcSel.Add(MSD.lKigawari, 0)
                Dim iRec As Integer = dbMSDOms.DBSelectCount(dbMSDOms.createWhere(dcSel, False, True, True, False), True)
                If iRec > 0 Then
                    dbMSDOms.DBSelect(dbMSDOms.createWhere(dcSel, False, True, True, False), "", "", Nothing, 0, True)
                    lUraPattern = dbMSDOms.TableValue.Rows(0).Item(MSD.lPatternID)
                End If
            End If
            Dim bTokureiOmt As Boolean = False '表面特例承認
            Dim bTokureiUra As Boolean = False '裏面特例承認

            Dim dbPTM As New clsDataTable(PTM.tableName, dbMSD.dbconnect)
            Dim dcPTM As New Dictionary(Of String, String)
            dcPTM.Add(PTM.sOrgaID, rowMSK.Item(MSK.sOrgaID))
            dcPTM.Add(PTM.iSide, 0)
            dcPTM.Add(PTM.lID, lOmotePattern)

            dbPTM.DBSelect(dbPTM.createWhere(dcPTM, False, True, True, False), "", "", Nothing, 0, True)

            clsLog.Debug("dbPTM.TableValue.Rows(0).Item(PTM.iTokureiShinsei)=" & dbPTM.TableValue.Rows(0).Item(PTM.iTokureiShinsei), Nothing)
            If dbPTM.TableValue.Rows(0).Item(PTM.iTokureiShinsei) = 1 Then
                bTokureiOmt = True
            End If

            If lUraPattern > 0 Then
                dcPTM.Clear()
                dcPTM.Add(PTM.sOrgaID, rowMSK.Item(MSK.sOrgaID))
                dcPTM.Add(PTM.iSide, 1)
                dcPTM.Add(PTM.lID, lUraPattern)
                dbPTM.DBSelect(dbPTM.createWhere(dcPTM, False, True, True, False), "", "", Nothing, 0, True)
                If dbPTM.TableValue.Rows(0).Item(PTM.iTokureiShinsei).Equals("1") Then
                    bTokureiUra = True
                End If
            End If
            clsLog.Debug("lOmtPtn=" & lOmotePattern, Nothing)
            clsLog.Debug("lUraPtn=" & lUraPattern, Nothing)
            clsLog.Debug("bOmtTokurei=" & bTokureiOmt, Nothing)
            clsLog.Debug("bUraTokurei=" & bTokureiUra, Nothing)

            ' With both pattern IDs above zero, both flags must be set; otherwise the front flag
            ' alone decides. A flagged front with an unflagged back gives bTokurei False.
            If lOmotePattern > 0 And lUraPattern > 0 Then
                If bTokureiOmt And bTokureiUra Then '表面特例承認onで裏面特例承認Onの時
                    bTokurei = True
                End If
            Else
                If bTokureiOmt Then
                    bTokurei = True
                End If
            End If

            Dim iComp As Integer = CInt(_dc_loginADM(ADM.iCompetence))
            If iComp = 4 Then
                iComp = 1
            End If

            clsLog.Debug("iComp=" & iComp, Nothing)
            Dim sTokurei As String = ""

            clsLog.Debug("bTokurei=" & bTokurei, Nothing)

            ' When bTokurei is False, only approvers above the login user's lApproval and at most
            ' iTsujyoShinseiLevel count: level 1 with limit 3 accepts levels 2 and 3. When True,
            ' BELNEZA_CheckApprovalLbl uses any higher level.
            If bTokurei = False Then
                sTokurei = "and (lApproval > " & dc_loginADM(ADM.lApproval) & " and lApproval <=" & dc_loginOGM(OGM.iTsujyoShinseiLevel) & ")"
            End If

            Dim bUpuser As Boolean = False
            If BELNEZA_CheckApprovalLbl(dbMSD, sTokurei) Then
                '該当の上長が存在する
                bUpuser = True

            Else

                ' No approver found, but a bTokurei request still needs approval when a competence
                ' 2 user in the company has a higher lApproval than the login user.
                If bTokurei = True Then
                    Dim dbADM As New clsDataTable(ADM.tableName, dbMSD.dbconnect)
                    Dim sWhere As String = ""
                    sWhere = sWhere & "sOrgaID='" & lf_SqlEscape(dc_loginOGM(OGM.sOrgaID)) & "'"
                    sWhere = sWhere & " and icompetence=2 and lApproval>" & dc_loginADM(ADM.lApproval)
                    If dbADM.DBSelectCount(sWhere, True) <> 0 Then
                        bUpuser = True
                    End If
                End If
            End If

            clsLog.Debug("bUpUser=" & bUpuser, Nothing)
            If bUpuser Then
                TokureiShoninCheck = True
            End If

        End If
    End Function

    ''' <summary>
    ''' Counts other users in the login company with competence 1, 2 or 4 whose level is above the
    ''' login user's, or within the range in sTokurei when given. Returns True when at least one
    ''' exists. sTokurei is appended as SQL text and must start with "and".
    ''' </summary>
    Protected Function BELNEZA_CheckApprovalLbl(ByRef dbMSD As clsMSDTable, sTokurei As String) As Boolean
        Dim dbADM As New clsDataTable(ADM.tableName, dbMSD.dbconnect)
        Dim sWhere As String = ""
        sWhere = sWhere & " sOrgaID='" & lf_SqlEscape(dc_loginOGM.Item(OGM.sOrgaID)) & "'"
        sWhere = sWhere & " and sSyainNo<>'" & lf_SqlEscape(dc_loginADM.Item(ADM.sSyainNo)) & "'"
        sWhere = sWhere & " and (iCompetence=1 or iCompetence=2 or iCompetence=4)"
        clsLog.Debug("sTokurei=" & sTokurei, Nothing)
        If sTokurei.Length > 0 Then
            sWhere = sWhere & sTokurei
        Else
            sWhere = sWhere & " and lApproval > " & dc_loginADM.Item(ADM.lApproval)
        End If
        Dim iCnt As Integer = dbADM.DBSelectCount(sWhere, True)

        BELNEZA_CheckApprovalLbl = False
        clsLog.Debug("iCnt=" & iCnt, Nothing)
        If iCnt > 0 Then
            BELNEZA_CheckApprovalLbl = True
        End If

    End Function

    'SQL文字列リテラル用のエスケープ
    Private Shared Function lf_SqlEscape(value As Object) As String
        ' Doubles single quotes for use inside a quoted SQL literal: a'b becomes a''b. Nothing
        ' gives an empty string, and DBNull gives one too through ToString.
        If value Is Nothing Then Return ""
        Return value.ToString.Replace("'", "''")
    End Function

End Class
