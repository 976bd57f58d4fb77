' Handles the apply step for an order row. MSD_Proc fills the order DataRow from browser input,
' works out the approval level and the approver list, copies any uploaded attachment, validates
' products, and finally sends an application-received mail through sendShinseiUketsukeMail.
' setMailInfo groups processed orders by their approver recipient list, so orders that share the
' same recipients end up in one list. make_ResultHtml builds the result page, and setMailTypeName
' names the mail type for the base page class. Almost every branch depends on
' clsSettingXML._dcXMLValue settings and on the login organisation and administrator dictionaries,
' which all of these methods read.
Imports System.IO

Public Class Edit_ResultApply
    Inherits RegisterApplyMSD_PageBase

    ''' <summary>
    ''' 発注処理
    ''' </summary>
    Protected Overrides Function MSD_Proc(ByRef rowMSK As DataRow,
                                          splitBrowserData As Dictionary(Of String, String),
                                          ByRef errmsg As Text.StringBuilder,
                                          dbMSD As clsMSDTable,
                                          dcmsdADM As Dictionary(Of String, String),
                                          ByRef approval As Integer,
                                          ByRef lMoskmNum As Integer,
                                          ByRef sOrderNo As String,
                                          Optional sSyonin As String = "") As Boolean
        ' The result starts as False. It becomes True only at the end, after the product checks
        ' pass and the mail step either succeeds or is switched off. Each Response.Redirect below
        ' ends the request instead of returning.
        MSD_Proc = False
        Dim dbADM As New clsDataTable(tableNameList.ADM, DBConnection)
        Dim dcADM As New Dictionary(Of String, String)
        dcADM.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        ' Counts the administrators of the login organisation whose iCompetence is 1 or 2. If the
        ' count is zero, the user is redirected to the error page before the order row is changed.
        Dim cnt As Integer = dbADM.DBSelectCount(dbADM.createWhere(dcADM, False, True, True, False) & " AND iCompetence IN(1,2)")
        If cnt = 0 Then
            clsLog.Debug("承認者なし")
            Response.Redirect(clsWebCommon.SendErrPage("%Edit_ResultApply_Msg_Err003%", "MenuOrderSystem.aspx"))
        End If
        clsLog.Debug("lMultiApproval : " & _dc_loginOGM(OGM.lMultiApproval))
        ' Approval levels apply only when lMultiApproval is not "0". If the same-level setting is
        ' ON and the login iCompetence is "1" or "4", the applicant's own lApproval is reused;
        ' otherwise clsCommon.getApprovalLevel works it out. A level of 0 or less does not stop
        ' the method here. Its message goes into errmsg, and the check after checkProductMSD then
        ' returns False.
        If (Not _dc_loginOGM(OGM.lMultiApproval).Equals("0")) Then
            If (clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_ShoninSyainShinseiSameLevel).Equals("ON") AndAlso (dc_loginADM(ADM.iCompetence).Equals("1") Or dc_loginADM(ADM.iCompetence).Equals("4"))) Then
                approval = dc_loginADM(ADM.lApproval)
            Else
                approval = clsCommon.getApprovalLevel(dc_loginADM, dc_loginOGM, dcmsdADM, False, DBConnection)
            End If
            If approval > 0 Then
                rowMSK(MSK.lApproval) = approval
            Else
                errmsg.AppendLine("%Edit_ResultApply_Msg_Err001%")
            End If
        End If
        ' This applies when approvers are chosen by hand (iSelectShonin "1") under the exclusion
        ' setting. The chosen approver sSyonin's own lApproval replaces the level worked out
        ' above. This happens only if that ADM row exists and its level is positive; otherwise the
        ' earlier value stays.
        If (Not _dc_loginOGM(OGM.lMultiApproval).Equals("0")) And _dc_loginOGM(OGM.iSelectShonin).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
            dcADM = New Dictionary(Of String, String)
            dcADM.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dcADM.Add(ADM.sSyainNo, sSyonin)
            dbADM.DBSelect(dbADM.createWhere(dcADM, False, True, True, False))
            If dbADM.TableValue.Rows.Count > 0 Then
                approval = dbADM.TableValue.Rows(0)(ADM.lApproval)
                If approval > 0 Then
                    rowMSK(MSK.lApproval) = approval
                End If
            End If
        End If
        ' Each free-text delivery, billing and remark field that is present is passed through
        ' clsCommon.decodeEscapeComma in place before it is copied into the row. Keys that are
        ' absent are skipped.
        If splitBrowserData.ContainsKey(MSD.sBikoHacchu) Then
            splitBrowserData(MSD.sBikoHacchu) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sBikoHacchu))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoName) Then
            splitBrowserData(MSD.sHaisoName) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoName))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoSendName) Then
            splitBrowserData(MSD.sHaisoSendName) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoSendName))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoYubin) Then
            splitBrowserData(MSD.sHaisoYubin) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoYubin))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoAdd1) Then
            splitBrowserData(MSD.sHaisoAdd1) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoAdd1))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoAdd2) Then
            splitBrowserData(MSD.sHaisoAdd2) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoAdd2))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoAdd3) Then
            splitBrowserData(MSD.sHaisoAdd3) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoAdd3))
        End If
        If splitBrowserData.ContainsKey(MSD.sHaisoContact) Then
            splitBrowserData(MSD.sHaisoContact) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sHaisoContact))
        End If
        If splitBrowserData.ContainsKey(MSD.sSeikyuName) Then
            splitBrowserData(MSD.sSeikyuName) = clsCommon.decodeEscapeComma(splitBrowserData(MSD.sSeikyuName))
        End If

        ' Only columns whose names appear as browser keys are written, through checkMSKValue. All
        ' other columns keep the values the row already had.
        For Each col As DataColumn In rowMSK.Table.Columns
            If splitBrowserData.Keys.Contains(col.ToString) Then
                checkMSKValue(rowMSK, col.ToString, splitBrowserData(col.ToString), dbMSD)
            End If
        Next

        clsLog.Debug("lOrderStatus : " & rowMSK(MSD.lOrderStatus))
        ' A row still at lOrderStatus "0" becomes "1" and gets the current time and the
        ' applicant's employee number. When EDI is ON, the status and the applicant fields stay
        ' unchanged.
        If rowMSK(MSD.lOrderStatus).ToString.Equals("0") Then
            If clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then
            Else
                rowMSK(MSD.lOrderStatus) = "1"
                rowMSK(MSD.dShinseiDate) = DateTime.Now
                rowMSK(MSD.sShinseiSyainNo) = Me._dc_loginADM(ADM.sSyainNo)
            End If
        End If

        Dim lstdcShoninADM As New List(Of Dictionary(Of String, String))
        ' bOneMail True means the approver list is derived from the approval rules; False means
        ' one selected approver is looked up. Example: iSelectShonin "1" with an empty
        ' sShoninSyainNo first sets False. The next check then sets it back to True, so an
        ' unselected approver falls back to the derived list.
        Dim bOneMail As Boolean = True
        If Not _dc_loginOGM(OGM.iSelectShonin).Equals("0") Or clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            bOneMail = False
        End If
        If (_dc_loginOGM(OGM.iSelectShonin).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1")) AndAlso _browserData(MSK.sShoninSyainNo).Length = 0 Then
            bOneMail = True
        End If
        clsLog.Debug("bOneMail=" & CStr(bOneMail))
        If Not (bOneMail) Then
            dbADM = New clsDataTable("ADM", DBConnection)
            Dim wherestr As String = ""
            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                ' Quotes are doubled before the value goes into the literal SQL condition. Under
                ' one selection setting the approver number comes from selHikanriID, otherwise
                ' from sShoninSyainNo. The same source is later written into the row's
                ' sShoninSyainNo.
                wherestr &= "sOrgaID = '" & Replace(dc_loginADM("sOrgaID"), "'", "''") & "' AND sSyainNo = '" & Replace(Me._browserData("selHikanriID"), "'", "''") & "'"
            Else
                wherestr &= "sOrgaID = '" & Replace(dc_loginADM("sOrgaID"), "'", "''") & "' AND sSyainNo = '" & Replace(_browserData(MSK.sShoninSyainNo), "'", "''") & "'"
            End If

            dbADM.DBSelect(wherestr)
            ' Every ADM row that matches is added to the approver list, which feeds the approver
            ' placeholders of the mail.
            For Each dc As Dictionary(Of String, String) In clsCommon.DataTable2listDictionary(dbADM.TableValue)
                lstdcShoninADM.Add(dc)
            Next
            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                rowMSK(MSK.sShoninSyainNo) = Me._browserData("selHikanriID")
            Else
                rowMSK(MSK.sShoninSyainNo) = _browserData(MSK.sShoninSyainNo)
            End If
        Else
            ' In the derived case, clsCommon.getApplyADMListDictionary picks approvers from the
            ' login and order administrators, given the approval level computed above.
            lstdcShoninADM = clsCommon.getApplyADMListDictionary(dc_loginADM, dc_loginOGM, dcmsdADM, "", approval, DBConnection)
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            Dim sBikoSeisaku As String = ""
            clsLog.Debug("_browserData(""selYosanCode"")=" & _browserData("selYosanCode"))
            ' sBikoSeisaku is the selected value, a tab, and a second part. For "-1" the second
            ' part is the typed txtYosanCode; otherwise the selected value repeats. Example: "A10"
            ' gives "A10<tab>A10", and "-1" with text "B7" gives "-1<tab>B7". The same string also
            ' fills sSeikyuCode.
            If _browserData("selYosanCode") = "-1" Then
                sBikoSeisaku = _browserData("selYosanCode") & vbTab & _browserData("txtYosanCode")
            Else
                sBikoSeisaku = _browserData("selYosanCode") & vbTab & _browserData("selYosanCode")
            End If
            rowMSK(MSK.sBikoSeisaku) = sBikoSeisaku
            rowMSK(MSK.sSeikyuCode) = sBikoSeisaku
            rowMSK(MSK.sHaisoName) = _browserData("sHaisoName")
            rowMSK(MSK.sHaisoSendName) = _browserData("selHikanriID")
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_OrderListApprovalDisp).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderListApprovalDisp).Equals("1") Then
            ' The approval date starts at the 1900-01-01 placeholder. It is set to now only when
            ' the applicant's iCompetence is not "0" and their lApproval is positive.
            rowMSK(MSK.dApprovalDate) = CDate("1900-01-01 00:00:00")
            clsLog.Debug("dc_loginADM(ADM.iCompetence)=" & dc_loginADM(ADM.iCompetence))
            clsLog.Debug("dc_loginADM(ADM.lApproval)=" & dc_loginADM(ADM.lApproval))
            If (dc_loginADM(ADM.iCompetence) <> "0" And dc_loginADM(ADM.lApproval) > 0) Then
                rowMSK(MSK.dApprovalDate) = Now
            End If
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            rowMSK(MSK.lHiyoFutan) = _browserData("lHiyoFutan")
        End If
        'オンライン名刺
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
            ' lOnlineMode is copied straight from the browser. When OGMGaikinAdd is ON and the
            ' organisation's iGaikinFlg is 4, it is forced to "0". A missing or non-numeric
            ' iGaikinFlg leaves gaikinFlg at -1, so the override is skipped.
            rowMSK(MSK.lOnlineMode) = splitBrowserData.Item("lOnlineMode")
            '外勤封筒追加
            Dim gaikinFlg As Integer = -1
            Try
                gaikinFlg = CInt(Me._dc_loginOGM(OGM.iGaikinFlg))
            Catch ex As Exception

            End Try
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") And gaikinFlg = 4 Then
                rowMSK(MSK.lOnlineMode) = "0"
            End If
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
            clsLog.Debug("dc_loginOGM(OGM.iBushoMaster)=" & dc_loginOGM(OGM.iBushoMaster))
            If dc_loginOGM(OGM.iBushoMaster).Equals("1") Then
                '発送先部署名と発送宛名を入れ替え
                Dim sBushoName As String = rowMSK(MSK.sHaisoName)
                rowMSK(MSK.sHaisoName) = rowMSK(MSK.sHaisoContact)
                rowMSK(MSK.sHaisoContact) = sBushoName
            End If
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1") Then
            clsLog.Debug("splitBrowserData(""hdnUploadFile"")=" & splitBrowserData("hdnUploadFile"))
            ' An empty hdnUploadFile skips this block. Otherwise the uploaded file under
            ' ../upload/TempFile is copied to
            ' TempFile_<sOrgaID>_<sSyainNo>_<sMeishiNo>.<extension> in the same folder, using the
            ' decrypted hidden fields. The original is then removed.
            If splitBrowserData("hdnUploadFile").Length > 0 Then
                Dim sTempFilePath As String = "../upload/TempFile"
                Dim sServerPath As String = System.Web.HttpContext.Current.Server.MapPath(sTempFilePath)
                Dim sFullPath As String = sServerPath & "\" & splitBrowserData("hdnUploadFile")
                'アップロードファイル名TempFile_[sOrgaID]_[sSyainNo]_[sMeishiNo].拡張子
                Dim sFile As String
                sFile = sServerPath & "\TempFile_" & cKey.DecryptString(browserData("sOrgaID"))
                sFile = sFile & "_" & cKey.DecryptString(browserData("sSyainNo"))
                sFile = sFile & "_" & cKey.DecryptString(browserData("sMeishiNo"))
                sFile = sFile & "." & splitBrowserData("upload_tempfile")
                ' Both the source name and the target name contain browser values, so both must
                ' resolve inside the TempFile folder. If either does not, the user is redirected
                ' to the error page before any file operation.
                If Not IsPathInFolder(sServerPath, sFullPath) OrElse Not IsPathInFolder(sServerPath, sFile) Then
                    clsLog.Debug("添付ファイルコピー失敗")
                    Response.Redirect(clsWebCommon.SendErrPage("%Edit_ResultApply_Msg_Err005%", "MenuOrderSystem.aspx"))
                End If
                Try
                    ' The copy overwrites an existing target, so a repeat for the same org,
                    ' employee and sMeishiNo replaces the earlier attachment. The delete runs only
                    ' after a successful copy, because a failed copy redirects first.
                    File.Copy(sFullPath, sFile, True)
                Catch ex As Exception
                    clsLog.Debug("添付ファイルコピー失敗")
                    Response.Redirect(clsWebCommon.SendErrPage("%Edit_ResultApply_Msg_Err005%", "MenuOrderSystem.aspx"))
                End Try
                Try
                    File.Delete(sFullPath)
                Catch ex As Exception
                    clsLog.Debug("添付ファイル削除失敗")
                    Response.Redirect(clsWebCommon.SendErrPage("%Edit_ResultApply_Msg_Err005%", "MenuOrderSystem.aspx"))
                End Try
            End If
        End If
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiSyainSave)=" & clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiSyainSave))
        clsLog.Debug("browserData(""mode"")=" & browserData("mode"))
        ' This runs only when mode is empty. The applicant is looked up by the form's sOrgaID and
        ' the row's sShinseiSyainNo. If found, their number, names and e-mail are copied into the
        ' row's sShinseiInfo fields. The count query comes first, so Rows(0) is read only when a
        ' row exists.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiSyainSave).Equals("1") And browserData("mode") = "" Then
            'マスターへの再登録で申請社員を新規登録する時に申請社員情報がシステム管理者(sOrgaID=0000)のままだと局管理者(sOrgaID=xxxx)から参照できない
            'sOrgaID=xxxxの社員のシステム管理者による変更(別の申請にしたいなど)に対応するため
            dbADM = New clsDataTable(ADM.tableName, DBConnection)
            dcADM = New Dictionary(Of String, String)
            dcADM.Add(ADM.sOrgaID, splitBrowserData.Item(ADM.sOrgaID))
            dcADM.Add(ADM.sSyainNo, rowMSK(MSK.sShinseiSyainNo))
            Dim cntADM As Integer = dbADM.DBSelectCount(dbADM.createWhere(dcADM, False, True, True, False))
            If 0 < cntADM Then
                'ADM取得
                dbADM.DBSelect(dbADM.createWhere(dcADM, False, True, True, False))
                rowMSK(MSK.sShinseiInfoSyainNo) = dbADM.TableValue.Rows(0)(ADM.sSyainNo)
                rowMSK(MSK.sShinseiInfoNameSei) = dbADM.TableValue.Rows(0)(ADM.sNameSei)
                rowMSK(MSK.sShinseiInfoNameMei) = dbADM.TableValue.Rows(0)(ADM.sNameMei)
                rowMSK(MSK.sShinseiInfoEMail) = dbADM.TableValue.Rows(0)(ADM.sEMail)
            End If
        End If
        ' lMoskmNum is handed back even when validation fails. checkProductMSD adds its messages
        ' to the same errmsg that may already hold the approval-level error. Any text there ends
        ' the method with False before mail is sent.
        lMoskmNum = rowMSK(MSK.lMoskmNum)
        Me.checkProductMSD(errmsg, dbMSD)
        If (0 < errmsg.ToString.Length) Then
            Return False
        End If
        ' With NotSendShinseiUketsukeMail ON, the apply counts as successful without mail.
        ' Otherwise the result is whatever sendShinseiUketsukeMail returns.
        If clsSettingXML._dcXMLValue(ConfigKeys.NotSendShinseiUketsukeMail).Equals("ON") Then
            MSD_Proc = True
        Else
            MSD_Proc = sendShinseiUketsukeMail(rowMSK, dcmsdADM, lstdcShoninADM, dbMSD)
        End If

    End Function

    ''' <summary>
    ''' メール通知設定
    ''' </summary>
    Protected Overrides Sub setMailInfo(ByRef applyMailInfo As Dictionary(Of List(Of Dictionary(Of String, String)), List(Of Dictionary(Of String, String))),
                                        rowMSK As DataRow,
                                        dcmsdADM As Dictionary(Of String, String),
                                        approval As Integer,
                                        dbMSD As clsMSDTable,
                                        dbADM As clsDataTable,
                                        sOrderNo As String)
        ' Logins with iCompetence "2", "3" or "5" add nothing to applyMailInfo. For everyone else,
        ' a recipient list is built and the order is appended to the group for that list.
        If Me._dc_loginADM(ADM.iCompetence).Equals("2") Or Me._dc_loginADM(ADM.iCompetence).Equals("3") Or Me._dc_loginADM(ADM.iCompetence).Equals("5") Then
        Else

            Dim lstDcADM As New List(Of Dictionary(Of String, String))
            Dim dcADM As New Dictionary(Of String, String)
            Dim bOneMail As Boolean = True
            If Me._dc_loginOGM(OGM.iSelectShonin).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                '選択して承認者送信
                bOneMail = False
            End If
            ' Unlike MSD_Proc, the reset to bOneMail True here needs both iSelectShonin "1" and
            ' the designation setting. It also needs an empty sShoninSyainNo on the row.
            If _dc_loginOGM(OGM.iSelectShonin).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") _
                AndAlso rowMSK(MSK.sShoninSyainNo).ToString.Length = 0 Then
                bOneMail = True
            End If
            If Not (bOneMail) Then
                ' The selected approver counts only if their ADM row has iRecvAplyMail "1". The
                ' flag is then removed from the filter to read that same row. If they do not
                ' receive mail, the method returns and this order gets no approver notification.
                dcADM.Add(ADM.sSyainNo, rowMSK(MSK.sShoninSyainNo))
                dcADM.Add(ADM.sOrgaID, rowMSK(MSK.sOrgaID))
                dcADM.Add(ADM.iRecvAplyMail, "1")
                If dbADM.DBSelectCount(dbADM.createWhere(dcADM, False, True, True, False)) > 0 Then
                    dcADM.Remove(ADM.iRecvAplyMail)
                    dbADM.DBSelect(dbADM.createWhere(dcADM, False, True, True, False))
                    lstDcADM.Add(dbADM.getRow2dc())
                Else
                    Return
                End If
            Else '複数承認者
                Dim wMultiApproval As Boolean = False
                If (Not _dc_loginOGM(OGM.lMultiApproval).Equals("0")) Then
                    wMultiApproval = True
                End If

                Dim bIsApprovalOnlyOwnShinsei As Boolean = False
                If (clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON")) Then
                    If (dc_loginOGM(OGM.iApprovalOnlyOwnShinsei).Equals("1")) Then
                        bIsApprovalOnlyOwnShinsei = True
                    End If
                End If
                'メール通知設定
                Dim wherestr As String = ""

                ' getApplyADMWhere builds the condition for the approvers at this level. The
                ' iRecvAplyMail = 1 count only decides whether any of them receives mail. When one
                ' does, every row matching the wider condition becomes the recipient list,
                ' including approvers without the flag.
                wherestr = clsCommon.getApplyADMWhere(dc_loginOGM, dc_loginADM, dcmsdADM, wMultiApproval, approval, bIsApprovalOnlyOwnShinsei)
                Dim wherestr2 As String = wherestr & " AND iRecvAplyMail = 1 "
                If dbADM.DBSelectCount(wherestr2) > 0 Then
                    dbADM.DBSelect(wherestr)
                    lstDcADM = clsCommon.DataTable2listDictionary(dbADM.TableValue)
                Else
                    Return
                End If

            End If

            Dim bExists As Boolean = False
            ' applyMailInfo is keyed by recipient lists, and List keys compare by reference. So an
            ' existing group is found by content with clsWebCommon.EqualListDictionary. On a
            ' match, this order's MSD values are appended, with lMoskmNum and sBikoHacchu taken
            ' from the order row, and the method ends.
            For Each key As List(Of Dictionary(Of String, String)) In applyMailInfo.Keys
                If clsWebCommon.EqualListDictionary(lstDcADM, key) Then
                    bExists = True
                    Dim dcMskm = dbMSD.getRow2dc()
                    dcMskm(MSD.lMoskmNum) = rowMSK(MSK.lMoskmNum)
                    dcMskm(MSD.sBikoHacchu) = rowMSK(MSK.sBikoHacchu)
                    applyMailInfo(key).Add(dcMskm)
                    Exit For
                End If
            Next
            If bExists = True Then
                Return
            End If
            ' No group has these recipients yet, so a new key is created with this order as its
            ' first entry.
            applyMailInfo(lstDcADM) = New List(Of Dictionary(Of String, String))
            Dim dcMsk As Dictionary(Of String, String) = dbMSD.getRow2dc()
            dcMsk.Item(MSD.lMoskmNum) = rowMSK(MSK.lMoskmNum)
            dcMsk.Item(MSD.sBikoHacchu) = rowMSK(MSK.sBikoHacchu)
            applyMailInfo(lstDcADM).Add(dcMsk)
        End If
    End Sub

    ''' <summary>
    ''' 発注受付メール送信
    ''' </summary>
    Protected Function sendShinseiUketsukeMail(rowMSK As DataRow,
                                     dcMSDADM As Dictionary(Of String, String),
                                     lstdcShoninADM As List(Of Dictionary(Of String, String)),
                                     dbMSD As clsMSDTable) As Boolean
        sendShinseiUketsukeMail = False
        'メール通知
        Dim email As New List(Of String)
        'システム管理者にもメールを通知する(営業所計画)かどうかの判定
        If clsSettingXML._dcXMLValue(ConfigKeys.SendMailToShinseiUketsukeBoth).Equals("ON") And Me._dc_loginOGM(OGM.iSendMailToShinseiUketsuke).Equals("2") Then
            Dim bIsSendMailToOwner As Boolean = clsWebCommon.isSendMailADM(dc_loginADM, dc_loginOGM)
            Dim bIsSendMailToHacchuAdmin As Boolean = clsWebCommon.isSendMailADM(dcMSDADM, dc_loginOGM)
            If (bIsSendMailToOwner = False And bIsSendMailToHacchuAdmin = False) Then
                Return True 'メールを送らなくてもtrue
            End If
            If bIsSendMailToOwner = True Then
                email.Add(dc_loginADM(ADM.sEMail))
            End If
            If bIsSendMailToHacchuAdmin = True Then
                If Not email.Contains(dcMSDADM(ADM.sEMail)) Then
                    email.Add(dcMSDADM(ADM.sEMail))
                End If
            End If
        Else
            'ADM取得
            Dim dcADM As New Dictionary(Of String, String)
            ' Otherwise one recipient is chosen by the browser's iSendMailToShinseiUketsuke: "1"
            ' picks the applicant, and anything else picks the order's ADM. If that person may not
            ' receive mail, the result is still True.
            If Me._browserData("iSendMailToShinseiUketsuke").Equals("1") Then
                dcADM = dc_loginADM
            Else
                dcADM = dcMSDADM
            End If

            If clsWebCommon.isSendMailADM(dcADM, dc_loginOGM) Then
                email.Add(dcADM(ADM.sEMail))
            Else
                Return True 'メールを送らなくてもtrue
            End If
        End If

        'subject
        Dim subject As String = ""

        'body
        Dim templateName As String = "ShinseiUketsuke"
        ' getMailTemplate returns the ShinseiUketsuke template body, and each %...% placeholder is
        ' then replaced. Replace leaves the body unchanged wherever a placeholder is absent.
        Dim body As String = clsWebCommon.getMailTemplate(templateName, stringResources, subject)
        body = body.Replace("%APP%",
                            dcMSDADM(ADM.sNameSei) & " " & dcMSDADM(ADM.sNameMei))
        body = body.Replace("%ORGAID%", Me._dc_loginOGM(OGM.sOrgaID))
        body = body.Replace("%SYAIN%", dcMSDADM(ADM.sSyainNo))
        body = body.Replace("%MEISHINO%", CStr(rowMSK(MSK.sMeishiNo)))
        ' %PRINTSIDE% shows the PrintSide1 text only for lPAPR_MODE "1". Any other value,
        ' including an empty one, gives the PrintSide0 text.
        body = body.Replace("%PRINTSIDE%",
                                    CStr(IIf(rowMSK(MSK.lPAPR_MODE).ToString.Equals("1"),
                                    getMessage("Edit_str_PrintSide1"),
                                    getMessage("Edit_str_PrintSide0"))))
        body = body.Replace("%HAKO%", CStr(rowMSK(MSK.lMoskmNum)))
        body = body.Replace("%BIKO%", CStr(rowMSK(MSK.sBikoHacchu)))
        body = body.Replace("%SHINSEISYAINNO%", Me._dc_loginADM(ADM.sSyainNo))
        body = body.Replace("%SHINSEISYAINNAME%",
                            Me._dc_loginADM(ADM.sNameSei) & " " & Me._dc_loginADM(ADM.sNameMei))
        Dim dcMSD As Dictionary(Of String, String) = dbMSD.getRow2dc()
        body = body.Replace("%MEISHINAME%",
                            dcMSD(MSD.sNameSei) & " " & dcMSD(MSD.sNameMei))
        '承認者の人数分、繰り返し置き換え
        Dim nameList As New List(Of String)
        Dim syainNoList As New List(Of String)
        ' All approvers go into one comma-joined line of names and one of numbers. For two
        ' approvers the names read like "Sei1 Mei1,Sei2 Mei2". An empty list turns both
        ' placeholders into empty strings.
        For Each dcADM As Dictionary(Of String, String) In lstdcShoninADM
            nameList.Add(dcADM(ADM.sNameSei) & " " & dcADM(ADM.sNameMei))
            syainNoList.Add(dcADM(ADM.sSyainNo))
        Next
        body = body.Replace("%SHONIN%", String.Join(",", nameList))
        body = body.Replace("%SHONINSYAINNO%", String.Join(",", syainNoList))
        ' For iGaikinFlg "1" or "2" under OGMGaikinAdd, the label 社員番号 in the body is rewritten to
        ' 募集人コード. The subject is left as it is.
        If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) Then
            If (Me._dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or Me._dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then
                ' 外務 募集人, メールの社員番号を募集人コードに置換
                body = body.Replace("社員番号", "募集人コード")
            End If
        End If

        'オンライン名刺
        Dim OnlineModeKey As String = ""
        Dim OnlineModeStr As String = ""
        ' %ONLINEMEISHI% stays empty unless both online settings apply. In that case
        ' GetOnlineModeStr fills the text from the row's lOnlineMode, and iGaikinFlg 4 blanks it
        ' again.
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
            clsWebCommon.GetOnlineModeStr(CInt(rowMSK(MSK.lOnlineMode)), OnlineModeKey, OnlineModeStr)
            If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON")) Then
                If Me._dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                    OnlineModeStr = ""
                End If
            End If
        End If
        body = body.Replace("%ONLINEMEISHI%", OnlineModeStr)
        '外勤封筒追加
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' With iGaikinFlg 4, the word 名刺 becomes 封筒 in both subject and body. This runs after
            ' all other replacements, so text coming from inserted values changes too.
            If Me._dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                subject = subject.Replace("名刺", "封筒")
                body = body.Replace("名刺", "封筒")
            End If
        End If
        Dim bResult As Boolean
        ' demoMode ON skips sending and reports success. Otherwise the mailer's result becomes the
        ' result of MSD_Proc.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
            bResult = Me.mailer.SendMail(email, subject, body)
        Else
            bResult = True
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' 差し戻し時の表示項目変換処理
    ''' </summary>
    Protected Function viewMSDValue(key As String,
                                    dcMSD As Dictionary(Of String, String),
                                    dcMSDADM As Dictionary(Of String, String)) As String
        Dim retVal As String = ""
        ' ADM.sNameSei joins the family and given name without a space. lPAPR_MODE "0" gives the
        ' PrintSide0 resource key, and any other value gives PrintSide1. ADM.sKanriID reads
        ' sHiKanriID from the order's ADM. Any other key is read straight from dcMSD and throws
        ' KeyNotFoundException if that key is absent.
        Select Case key
            Case ADM.sNameSei
                retVal = dcMSD(MSD.sNameSei) & dcMSD(MSD.sNameMei)
            Case MSD.lPAPR_MODE
                retVal = IIf((dcMSD(key).Equals("0")), "%Edit_str_PrintSide0%", "%Edit_str_PrintSide1%")
            Case ADM.sKanriID
                retVal = dcMSDADM(ADM.sHiKanriID)
            Case Else
                retVal = dcMSD(key)
        End Select
        Return retVal
    End Function

    ''' <summary>
    ''' 処理結果ページ作成
    ''' </summary>
    Protected Overrides Sub make_ResultHtml(resultMSG As System.Text.StringBuilder)
        HTMLFileName = "Edit_ResultApply.html"
        ' The completion message is put in front of whatever the processing collected. With
        ' EditResultApply_HideDetailMessage ON, everything else is cleared, leaving only that
        ' line.
        resultMSG.Insert(0, "%Edit_ResultApply_Msg_Complete%" & vbNewLine)
        If clsSettingXML._dcXMLValue(ConfigKeys.EditResultApply_HideDetailMessage).Equals("ON") Then
            resultMSG.Clear()
            resultMSG.Insert(0, "%Edit_ResultApply_Msg_Complete%" & vbNewLine)
        End If
        Me.setMSG(resultMSG.ToString)
        setReplace_Value("%MENU_TITLE%", "%Edit_ResultApply_Title%")
        setReplace_Value("%TITLE_TITLEBAR%", "%Edit_ResultApply_SubTitle01%")
        ' backPage_search is passed through unchanged from the browser data into the result page.
        setReplace_Value("%backPage_search%", Me._browserData("backPage_search"))
        setReplace_Value("%OSHIRASE%", "")
    End Sub

    Protected Overrides Function setMailTypeName() As String
        Return "ApplyMSD"
    End Function

    ''' <summary>
    ''' パスがフォルダ配下にあるかの判定
    ''' </summary>
    Private Shared Function IsPathInFolder(sFolder As String, sPath As String) As Boolean
        Try
            Dim sRoot As String = Path.GetFullPath(sFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return Path.GetFullPath(sPath).StartsWith(sRoot, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
