Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports BizCardWEB.DEF.ADM
Imports BizCardWEB.DEF.OGM
Imports System.IO

''' <summary>
''' Handles the reject and cancel actions for an order row that is still pending. MSD_Proc resets
''' that row and sends the result mail. setMailInfo queues mail to the applicant's approvers, but
''' only in cancel mode. make_ResultHtml builds the result page. Which of the two actions runs is
''' taken from Me("mode"), which is "reject" or "cancel".
''' </summary>
Public Class Order_RejectOrCancel : Inherits RegisterApplyMSD_PageBase
    ''' <summary>
    ''' Holds the row passed to MSD_Proc. resultMail reads the applicant number through it, so
    ''' MSD_Proc must call resultMail before it blanks that field.
    ''' </summary>
    Dim rowOrderMSK As DataRow
    ''' <summary>
    ''' Set from the decoded browser remark in MSD_Proc. resultMail later substitutes it for
    ''' %CANCEL_REASON%.
    ''' </summary>
    Dim rejectCause As String
    ''' <summary>
    ''' Copied from the row just before MSD_Proc blanks the field. setMailInfo can then still find
    ''' the applicant. It stays empty unless MSD_Proc has processed a row with status 1.
    ''' </summary>
    Dim shinseiSyainNo As String = String.Empty
    Dim MSDshiseiADM As clsDataTable

    ''' <summary>
    ''' Returns the mail result. It is True when nothing was sent, for example when the status is
    ''' not 1 or the owner's competence is 2, 3 or 5. The ByRef approval changes only on a
    ''' multi-approval org, and lMoskmNum receives the row's count before it is zeroed.
    ''' </summary>
    Protected Overrides Function MSD_Proc(ByRef rowMSK As DataRow, splitBrowserData As Dictionary(Of String, String), ByRef errmsg As StringBuilder,
                                          dbMSD As clsMSDTable, dcmsdADM As Dictionary(Of String, String), ByRef approval As Integer,
                                          ByRef lMoskmNum As Integer, ByRef sOrderNo As String, Optional sSyonin As String = "") As Boolean
        Dim resultMail As Boolean = True
        rowOrderMSK = rowMSK
        ' The remark arrives comma-escaped from the browser, so it is decoded before being stored
        ' and used as the cancel reason.
        rejectCause = clsCommon.decodeEscapeComma(splitBrowserData(MSK.sBikoHacchu))
        SetRejectCause(rejectCause, rowMSK)
        ' The approval level is recomputed only when the org has multi-approval "1" and the
        ' logged-in user's competence is not 3. In every other case the caller's value is returned
        ' unchanged. Integer.Parse throws if the competence is not numeric.
        If _dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
            If Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(3) = False Then
                approval = clsCommon.getApprovalLevel(Me.dc_loginADM, Me.dc_loginOGM, dcmsdADM, True, DBConnection)
            End If
        End If
        ' Read before the row is reset below, so the caller gets the original number rather than
        ' 0.
        lMoskmNum = rowMSK(MSK.lMoskmNum)
        ' Only status 1 is processed. Any other status leaves the row untouched and only appends a
        ' message.
        If rowMSK(MSK.lOrderStatus) = 1 Then

            ' When the owner's competence is 2, 3 or 5, the jump skips the mail only. The field
            ' resets after the label still run, and resultMail stays True.
            Select Case Integer.Parse(dcmsdADM(ADM.iCompetence))
                Case 2, 3, 5
                    clsLog.Debug("名刺持ち主社員が制作サイド、管理者、代理管理者のため、申請者または名刺持ち主への却下メール、申請キャンセルメール送信は行わない")
                    resultMail = True
                    GoTo SkipResultMail
            End Select


            clsLog.Debug("申請者または名刺持ち主への却下メール、申請キャンセルメール送信を行う")
            'レジストMSDデータを作成する(IO)
            resultMail = Me.resultMail(rowMSK, dbMSD, dcmsdADM, errmsg)

SkipResultMail:
            ' Returns the row to an unsubmitted state by clearing status, count, remark, applicant
            ' and approver chain.
            rowMSK(MSK.lOrderStatus) = 0
            rowMSK(MSK.lMoskmNum) = 0
            rowMSK(MSK.sBikoHacchu) = ""
            shinseiSyainNo = rowMSK(MSK.sShinseiSyainNo)
            rowMSK(MSK.sShinseiSyainNo) = ""
            rowMSK(MSK.sApprovalSyainNo) = ""
            ' Cost-share and base fields are cleared only when their config switches are "ON";
            ' otherwise they keep their values.
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                rowMSK(MSK.lHiyoFutan) = "0"
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                rowMSK(MSK.sKyotenCode) = ""
                rowMSK(MSK.sKyotenName) = ""
            End If
            'TempFile削除
            If (clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1")) Then
                Dim file As String = ""
                Dim path As String = ""
                Dim filename As String = ""
                Dim sqlfilepath As String = ""
                path = "../upload/TempFile"
                Dim folder_path As String = System.Web.HttpContext.Current.Server.MapPath(path)
                Dim nameParts As String() = {splitBrowserData("sOrgaID"), splitBrowserData("sSyainNo"), splitBrowserData("sMeishiNo")}
                ' Each browser part is checked for invalid file-name characters before it is used
                ' in a path. Appending "" turns Nothing into an empty string. If any part fails,
                ' nothing is deleted.
                If nameParts.All(Function(p) (p & "").IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0) Then
                    sqlfilepath = folder_path & "\TempFile_" & nameParts(0) & "_" & nameParts(1) & "_" & nameParts(2) & "*"
                    ' Dir returns only the first file matching the wildcard. With org A, employee
                    ' 1 and card 2 the pattern is TempFile_A_1_2*, and just one matching file is
                    ' removed.
                    file = Dir(sqlfilepath)
                    Try
                        ' Any exception from the delete is swallowed, so a missing or locked file
                        ' does not stop the reset.
                        System.IO.File.Delete(folder_path & "\" & file)
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' The middle approver is cleared only under this setting, while sShoninSyainNo below
            ' is cleared in every pending case.
            If clsSettingXML._dcXMLValue(ConfigKeys.Order_SaveApprovalSyainWhenMultiApproval).Equals("ON") Then
                rowMSK(MSK.sMiddleApprovalSyainNo) = ""
            End If
            rowMSK(MSK.sShoninSyainNo) = ""
        Else
            ' A placeholder message is added for the result page, and resultMail remains True.
            errmsg.Append("%Order_Reject_Msg001%")
            clsLog.Debug("ステータスが申請中でないため、処理は行いません。lOrderStatus=[" & rowMSK(MSK.lOrderStatus) & "]")
        End If

        Return resultMail
    End Function

    ''' <summary>
    ''' In cancel mode, finds the applicant's approvers and adds the current MSD row under their
    ''' recipient list in applyMailInfo. That dictionary groups rows by recipient list.
    ''' </summary>
    Protected Overrides Sub setMailInfo(ByRef applyMailInfo As Dictionary(Of List(Of Dictionary(Of String, String)), List(Of Dictionary(Of String, String))),
                             rowMSK As DataRow, dcmsdADM As Dictionary(Of String, String), approval As Integer,
                             dbMSD As clsMSDTable, dbADM As clsDataTable, sOrderNo As String)
        ' Reject mode adds nothing, so approvers receive no mail on rejection.
        If Me("mode") = "reject" Then
            clsLog.Debug("却下時は承認者にメールを送信しない。")
        Else
            Dim dbApprovalADM As New clsDataTable(ADM.tableName, DBConnection)
            Dim dcSyainNo As New Dictionary(Of String, String)
            If shinseiSyainNo <> "" Then
                dcSyainNo.Add(ADM.sSyainNo, shinseiSyainNo)
                dcSyainNo.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                dbApprovalADM.DBSelect(dbApprovalADM.createWhere(dcSyainNo))
            End If
            ' If shinseiSyainNo was empty, no query is run here. The row count alone decides
            ' whether to continue.
            If dbApprovalADM.TableValue.Rows.Count < 1 Then
                clsLog.Debug("申請者の情報取得に失敗したため申請者へのメール送信は行いません。sShinseiSyainNo=[" & shinseiSyainNo & "]")
            Else
                clsLog.Debug("申請者情報取得成功　sShinseiSyainNo=[" & shinseiSyainNo & "]")
                ' Only the first matching employee row is used as the applicant.
                Dim dcShinseiADM As Dictionary(Of String, String) = clsCommon.DataTable2listDictionary(dbApprovalADM.TableValue)(0)
                Dim competence As Integer = CInt(dbApprovalADM.TableValue.Rows(0)(ADM.iCompetence))
                ' Applicants with competence 2, 3 or 5 end the method, so their approvers are not
                ' notified.
                If (competence.Equals(2) Or competence.Equals(3) Or competence.Equals(5)) Then
                    clsLog.Debug("申請者が制作サイド、管理者、代理管理者のいずれかのため、承認者にはメール送信を行わないので処理を抜ける")
                    Exit Sub
                End If

                clsLog.Debug("申請者が一般社員、代理申請者、承認者のいずれかのため、承認者にメール送信を行う")
                Dim dcShoninADM As New List(Of Dictionary(Of String, String))
                Dim dcWhereADM As New Dictionary(Of String, String)

                '承認者選択するかどうか
                Dim bMultiMail As Boolean = True
                ' A single recipient is used when the org selects an approver ("1"). If
                ' DratatiaShoninShitei is also "1" but the row has no chosen approver, it falls
                ' back to multiple recipients. With iSelectShonin "0" it is always multiple.
                If _dc_loginOGM(OGM.iSelectShonin).Equals("1") Then bMultiMail = False
                '最初に承認者を選択してもらうため、通常１人のみ
                If _dc_loginOGM(OGM.iSelectShonin).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then
                    If rowMSK(MSK.sShoninSyainNo).ToString.Length = 0 Then
                        bMultiMail = True
                    End If
                End If

                If bMultiMail = False Then
                    clsLog.Debug("bMultiMail:False　送信対象者は１名のみ")
                    'メールアドレスが登録されているか確認
                    'dc_loginADM(ADM.sSyainNo)だと承認者自身が申請者の場合に承認者への却下メールが送信されなくなるため
                    dcWhereADM.Add(ADM.sSyainNo, rowMSK(MSK.sShoninSyainNo))
                    dcWhereADM.Add(ADM.sOrgaID, rowMSK(MSK.sOrgaID))
                    dcWhereADM.Add(ADM.iRecvAplyMail, "1")
                    ' The count with iRecvAplyMail = 1 only gates the send. That condition is then
                    ' removed so the full employee row is read.
                    If dbADM.DBSelectCount(dbADM.createWhere(dcWhereADM)) > 0 Then

                        dcWhereADM.Remove(ADM.iRecvAplyMail)
                        dbADM.DBSelect(dbADM.createWhere(dcWhereADM))
                        dcShoninADM.Add(dbADM.getRow2dc)
                    Else
                        clsLog.Debug("メール送信対象の社員が見つからなかったため処理を抜ける")
                        Exit Sub
                    End If
                Else
                    clsLog.Debug("bMultiMail:True　送信対象者は複数名")
                    'サービスセンター使用しない場合
                    Dim iApprovalOnlyOwnShinsei As Boolean = False
                    If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") Then
                        If dc_loginOGM(OGM.iApprovalOnlyOwnShinsei).Equals("1") Then
                            iApprovalOnlyOwnShinsei = True
                        End If
                    End If


                    Dim WhereADM As String = clsCommon.getApplyADMWhere(dc_loginOGM, dcShinseiADM, dcmsdADM, dc_loginOGM(OGM.lMultiApproval).Equals("1"), approval, iApprovalOnlyOwnShinsei, True)
                    '申請メールを受信する設定か
                    Dim WhereADM2 As String = WhereADM & " AND iRecvAplyMail = 1 "
                    If dbADM.DBSelectCount(WhereADM2) > 0 Then
                        dbADM.DBSelect(WhereADM)
                        dcShoninADM = clsCommon.DataTable2listDictionary(dbADM.TableValue)
                    Else
                        clsLog.Debug("メール送信対象の社員が見つからなかったため処理を抜ける")
                        Exit Sub
                    End If
                End If


                ' Keys are lists, so they are compared by content with EqualListDictionary, not by
                ' reference. A matching approver set gets this row appended to its existing entry
                ' instead of a second entry.
                Dim FindApplyMailInfo As Boolean = False
                For Each keyv As List(Of Dictionary(Of String, String)) In applyMailInfo.Keys
                    If Not clsWebCommon.EqualListDictionary(dcShoninADM, keyv) Then
                        FindApplyMailInfo = False
                        Continue For
                    Else
                        FindApplyMailInfo = True
                        applyMailInfo(keyv).Add(dbMSD.getRow2dc)
                        Exit For
                    End If
                Next
                ' If no existing key matched, a new entry is created with this row as its first
                ' item.
                If FindApplyMailInfo = True Then
                Else
                    applyMailInfo(dcShoninADM) = New List(Of Dictionary(Of String, String))
                    applyMailInfo(dcShoninADM).Add(dbMSD.getRow2dc)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gives the mail template name for the mode. Any mode other than reject or cancel yields "".
    ''' </summary>
    Protected Overrides Function setMailTypeName() As String
        Dim typeStr As String = Me("mode")
        Select Case typeStr
            Case "reject"
                Return "RejectMSD"
            Case "cancel"
                Return "CancelMSD"
            Case Else
                '必ずどこかでreturnさせる
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' Goes back to backPage_search when it is set, otherwise to backPage. IIf evaluates both Me
    ''' lookups.
    ''' </summary>
    Protected Overrides Sub make_ResultHtml(resultMSG As StringBuilder)
        '申込みキャンセル・却下の時は、申請中一覧から来た場合、来た先に戻る
        setReplace_Value("%backPage_search%", IIf(Me("backPage_search").Equals(""), Me("backPage"), Me("backPage_search")))
        HTMLFileName = "Edit_ResultApply.html"

        Dim msgHeadr As String = ""
        Dim H1TagTitle As String = ""
        Dim TitleBar As String = ""
        ' An unknown mode leaves all three titles empty.
        Select Case Me("mode")
            Case "reject"
                msgHeadr = "%Order_Reject_Title%<BR>"
                H1TagTitle = "%Order_Reject_MenuTitle%"
                TitleBar = "%Order_Reject_TitleBar%"
            Case "cancel"
                msgHeadr = "%Order_Cancel_Title%<BR>"
                H1TagTitle = "%Order_Cancel_MenuTitle%"
                TitleBar = "%Order_Cancel_TitleBar%"
        End Select
        ' The header goes in front of any message already collected, such as the not-pending
        ' notice.
        resultMSG.Insert(0, msgHeadr & vbCrLf)

        setReplace_Value("%MENU_TITLE%", H1TagTitle)
        setReplace_Value("%TITLE_TITLEBAR%", TitleBar)
        setReplace_Value("%OSHIRASE%", "")
        setMSG(resultMSG.ToString)
    End Sub

    ''' <summary>
    ''' Builds the recipients, fills the template for the current mode and sends. It returns True
    ''' without sending when the primary recipient fails isSendMailADM or demo mode is on.
    ''' </summary>
    Protected Function resultMail(rowMSK As DataRow, dbMSD As clsMSDTable, dcmsdADM As Dictionary(Of String, String), ByRef errMSG As StringBuilder) As Boolean
        Dim dcADM As New Dictionary(Of String, String)
        Dim toAddress As List(Of String)
        Dim dbADM As clsDataTable
        Dim dcWhereADM As Dictionary(Of String, String)

        'メール送信先判定（0：名刺持ち主　1：申請者）
        If _dc_loginOGM(OGM.iSendMailToShinseiUketsuke).Equals("1") Then
            '申請者にメール送信
            dbADM = New clsDataTable(ADM.tableName, DBConnection)
            ' With org setting "1" the primary recipient is the applicant, looked up by the row's
            ' sShinseiSyainNo in the login org. Any other value uses the card owner, dcmsdADM.
            dcWhereADM = New Dictionary(Of String, String)
            dcWhereADM.Add(ADM.sSyainNo, rowOrderMSK(MSK.sShinseiSyainNo))
            dcWhereADM.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dbADM.DBSelect(dbADM.createWhere(dcWhereADM))
            dcADM = dbADM.getRow2dc
            clsLog.Debug("企業マスタの申請受付メール送信先が申請者のため、申請者にメール送信する。申請者社員番号：" & dcADM(ADM.sSyainNo))
        Else
            '名刺持ち主にメール送信
            dcADM = dcmsdADM
            clsLog.Debug("企業マスタの申請受付メール送信先が名刺持ち主のため、名刺持ち主にメール送信する。名刺持ち主社員番号：" & dcADM(ADM.sSyainNo))
        End If

        'メール送信先判定（メールアドレスが不正の場合IOリクエストCSVに書き込まない）
        toAddress = New List(Of String)
        ' If the primary recipient cannot receive mail, the method returns at once. No applicant,
        ' rejection list or production-side address is tried.
        If clsWebCommon.isSendMailADM(dcADM, dc_loginOGM) Then
            toAddress.Add(dcADM(ADM.sEMail))
            clsLog.Debug("メール送信可能アドレスのため " & dcADM(ADM.sEMail) & "にメール送信する")
        Else
            Return True
        End If

        '申請受付メール送信先設定が(2)かつ申請者、名刺持ち主両方にメールを送信する場合は申請者にも送信する
        If clsSettingXML._dcXMLValue(ConfigKeys.SendMailToShinseiUketsukeBoth).Equals("ON") And
                _dc_loginOGM(OGM.iSendMailToShinseiUketsuke).Equals("2") Then
            ' This applies only with the config "ON" and org value "2". The primary recipient was
            ' then the owner, so the applicant is added as a second address when isSendMailADM
            ' allows it.
            clsLog.Debug("申請者と名刺持ち主両方にメール送信する。名刺持ち主は送信先対象に追加済のため、申請者を送信対象に追加する")
            '申請者にメール送信
            dbADM = New clsDataTable(ADM.tableName, DBConnection)
            dcWhereADM = New Dictionary(Of String, String)
            dcWhereADM.Add(ADM.sSyainNo, rowOrderMSK(MSK.sShinseiSyainNo))
            dcWhereADM.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dbADM.DBSelect(dbADM.createWhere(dcWhereADM))
            dcADM = dbADM.getRow2dc
            If clsWebCommon.isSendMailADM(dcADM, dc_loginOGM) Then
                toAddress.Add(dcADM(ADM.sEMail))
                clsLog.Debug("企業マスタの申請受付メール送信先が申請者、名刺持ち主両方のため、申請者にもメール送信する。申請者社員番号：" & dcADM(ADM.sSyainNo))
                clsLog.Debug("メール送信可能アドレスのため " & dcADM(ADM.sEMail) & "にメール送信する")
            End If
        End If

        'TOを作成
        SendRejectMail_MakeTo(rowMSK, dbMSD, dcmsdADM, errMSG, toAddress)

        '却下時、制作サイドにもメールを送信する設定の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.SendRejectMailToSeisakuSide).Equals("ON") Then

            ' Production-side staff are those with competence 3 and iRecvAplyMail 1 in the login
            ' org. They are added after SendRejectMail_MakeTo, possibly to its replacement list,
            ' and skipped if already present.
            Dim dbSeisakuADM As New clsDataTable(ADM.tableName)
            Dim dcSeisaku As New Dictionary(Of String, String)
            dcSeisaku.Add(ADM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
            dcSeisaku.Add(ADM.iCompetence, "3")
            dcSeisaku.Add(ADM.iRecvAplyMail, "1")
            dbSeisakuADM.DBSelect(dbSeisakuADM.createWhere(dcSeisaku))
            If dbSeisakuADM.TableValue.Rows.Count > 0 Then
                clsLog.Debug("制作サイドにも却下メールを送信　制作サイドをToに追加")
                For Each row As DataRow In dbSeisakuADM.TableValue.Rows
                    If Not toAddress.Contains(row(ADM.sEMail)) Then
                        clsLog.Debug("制作サイド：" & row(ADM.sEMail))
                        toAddress.Add(row(ADM.sEMail))
                    End If
                Next
            End If

        End If

        '件名と本文を作成
        Dim msgSubject As String = ""
        Dim msgBody As String = ""
        Dim MailTypeName As String
        ' The template name follows the mode. msgSubject is passed in, and its value afterwards is
        ' used as the mail subject.
        MailTypeName = setMailTypeName()
        msgBody = clsWebCommon.getMailTemplate(MailTypeName, stringResources, msgSubject)

        'msdInfoの作成と差し込み
        Dim msgInfo As String = ""
        ' The card-info template is filled from the current MSD row and placed at %MSDVALUE%.
        msgInfo += msdMailReplace(clsWebCommon.getMailTemplate("meishiInfo", stringResources, ""), dbMSD.getRow2dc) & vbCrLf
        msgBody = msgBody.Replace("%MSDVALUE%", msgInfo)

        '変更者と申請者の情報を差し込み(イニシャル:社員番号)
        msgBody = msgBody.Replace("%TANTOAPP%", _dc_loginADM(ADM.sNameSei) & " " & _dc_loginADM(ADM.sNameMei)) '申込者は登録を行う管理者（この場合、ログイン者）
        ' Both %TANTO…% placeholders describe the logged-in user, not the applicant.
        msgBody = msgBody.Replace("%TANTOSYAIN%", _dc_loginADM(ADM.sSyainNo))

        Try
            ' String.Join over one string returns that string. Any exception here is ignored, and
            ' the placeholders then remain in the body.
            msgBody = msgBody.Replace("%LOGINNAME%", String.Join(",", dc_loginADM(ADM.sNameSei) & " " & dc_loginADM(ADM.sNameMei)))
            msgBody = msgBody.Replace("%LOGINSYAIN%", String.Join(",", dc_loginADM(ADM.sSyainNo)))
        Catch ex As Exception
        End Try

        'キャンセル理由を入れる
        msgBody = msgBody.Replace("%CANCEL_REASON%", rejectCause)

        ''外金対応
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' When the gaikin flag is "1" or "2", Replace swaps the employee-number label
            ' everywhere in the body in one call.
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                '置換対象が2か所あるため個々に設定はしない
                msgBody = msgBody.Replace("社員番号", "募集人コード")
            End If
        End If

        ' Demo mode reports success without sending.
        If clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
            'デモ用で申請メールを送らないために追加
            Return True
        Else
            Return mailer.SendMail(toAddress, msgSubject, msgBody)
        End If
    End Function

    ''' <summary>
    ''' Builds a rejection recipient list from the logged-in user, applicant, approvers and, outside
    ''' reject mode, the chosen approver. If that list is non-empty it replaces toAddress entirely;
    ''' if it is empty, toAddress is kept.
    ''' </summary>
    Public Sub SendRejectMail_MakeTo(rowMSK As DataRow, dbMSD As clsMSDTable, dcmsdADM As Dictionary(Of String, String), ByRef errMSG As StringBuilder,
                                     ByRef toAddress As List(Of String))
        Dim MailToMode As String = clsSettingXML._dcXMLValue(ConfigKeys.Mail_RejectToMode)
        ' An empty Mail_RejectToMode leaves toAddress exactly as resultMail built it.
        If MailToMode = "" Then
            Exit Sub
        End If
        Dim toAddressList As New List(Of String)
        ' The per-person gate is that employee's iRecvAplyMail "1", or it is forced on for
        ' everyone when the mode is "ON2". Other non-empty modes rely on the flag alone.
        Dim bRecvApplyMail As Integer = 0

        If _dc_loginADM(ADM.iRecvAplyMail).ToString = "1" Then
            bRecvApplyMail = 1
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.Mail_RejectToMode).Equals("ON2") Then
            bRecvApplyMail = 1
        End If

        clsLog.Debug("_dc_loginADM(ADM.sEMail)=" & _dc_loginADM(ADM.sEMail))
        clsLog.Debug("iApplyMail=" & bRecvApplyMail)
        '申請実施者
        If _dc_loginADM(ADM.sEMail).Length > 0 And bRecvApplyMail = 1 Then
            toAddressList.Add(_dc_loginADM(ADM.sEMail))
        End If

        ' Reset so the logged-in user's flag does not carry over to the applicant.
        bRecvApplyMail = 0

        '申請者
        Dim dbShinseiADM As New clsDataTable(ADM.tableName)
        Dim dcWhereADMShinsei As New Dictionary(Of String, String)
        dcWhereADMShinsei.Add(ADM.sOrgaID, rowMSK(MSK.sOrgaID))
        dcWhereADMShinsei.Add(ADM.sSyainNo, rowMSK(MSK.sShinseiSyainNo))
        dbShinseiADM.DBSelect(dbShinseiADM.createWhere(dcWhereADMShinsei))
        clsLog.Debug("dbShinseiADM.TableValue.Rows.Count=" & dbShinseiADM.TableValue.Rows.Count)
        ' Approvers are looked up only if the applicant's employee row exists.
        If dbShinseiADM.TableValue.Rows.Count > 0 Then

            If dbShinseiADM.TableValue.Rows(0)(ADM.iRecvAplyMail).ToString = "1" Then
                bRecvApplyMail = 1
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.Mail_RejectToMode).Equals("ON2") Then
                bRecvApplyMail = 1
            End If

            clsLog.Debug("dbShinseiADM.TableValue.Rows(0).Item(ADM.sEMail)=" & dbShinseiADM.TableValue.Rows(0)(ADM.sEMail).ToString)
            clsLog.Debug("iApplyMail=" & bRecvApplyMail)
            '改修8811 キャンセルメール送信基準を申請メール通知設定に変える
            If dbShinseiADM.TableValue.Rows(0)(ADM.sEMail).ToString.Length > 0 And bRecvApplyMail = 1 Then
                toAddressList.Add(dbShinseiADM.TableValue.Rows(0)(ADM.sEMail))
            End If

            '承認者
            If rowMSK(MSK.sApprovalSyainNo).ToString.Length > 0 Then
                Dim aryApprovalSyainNo() As String = Nothing
                ' Approver numbers are comma-separated. For example, "100,200" gives two lookups;
                ' numbers with no row are skipped, and duplicates are not filtered.
                aryApprovalSyainNo = Split(rowMSK(MSK.sApprovalSyainNo).ToString, ",")

                For lapprovalcount As Long = 0 To aryApprovalSyainNo.Count - 1

                    Dim dbApprovalADM As New clsDataTable(ADM.tableName)
                    Dim dcWhereADM As New Dictionary(Of String, String)
                    dcWhereADM.Add(ADM.sOrgaID, rowMSK(MSK.sOrgaID))
                    dcWhereADM.Add(ADM.sSyainNo, aryApprovalSyainNo(lapprovalcount).ToString)
                    dbApprovalADM.DBSelect(dbApprovalADM.createWhere(dcWhereADM))
                    If dbApprovalADM.TableValue.Rows.Count = 0 Then Continue For
                    ' Reset per approver so the previous approver's flag is not reused.
                    bRecvApplyMail = 0
                    If dbApprovalADM.TableValue.Rows(0)(ADM.iRecvAplyMail).ToString = "1" Then
                        bRecvApplyMail = 1
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.Mail_RejectToMode).Equals("ON2") Then
                        bRecvApplyMail = 1
                    End If
                    clsLog.Debug("dbApprovalADM.TableValue.Rows(0).Item(ADM.sEMail)=" & dbApprovalADM.TableValue.Rows(0)(ADM.sEMail).ToString)
                    clsLog.Debug("iApplyMail=" & bRecvApplyMail)
                    '改修8817 キャンセルメール送信基準を申請メール通知設定に変える
                    If dbApprovalADM.TableValue.Rows(0)(ADM.sEMail).ToString.Length > 0 And bRecvApplyMail = 1 Then
                        toAddressList.Add(dbApprovalADM.TableValue.Rows(0)(ADM.sEMail))
                    End If

                Next

            End If

        End If

        '起債　改修8277 ExcelIO出力時にメール送信対象としている社員に変更 23/09/19
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") And Me("mode") <> "reject" Then

            Dim dbShoninADM As New clsDataTable(ADM.tableName)
            Dim dcWhereADMShonin As New Dictionary(Of String, String)
            dcWhereADMShonin.Add(ADM.sOrgaID, rowMSK(MSK.sOrgaID))
            dcWhereADMShonin.Add(ADM.sSyainNo, rowMSK(MSK.sShoninSyainNo))
            If dbShoninADM.DBSelectCount(dbShoninADM.createWhere(dcWhereADMShonin)) > 0 Then
                dbShoninADM.DBSelect(dbShoninADM.createWhere(dcWhereADMShonin))
                bRecvApplyMail = 0
                If dbShoninADM.TableValue.Rows(0)(ADM.iRecvAplyMail).ToString = "1" Then
                    bRecvApplyMail = 1
                End If
                If clsSettingXML._dcXMLValue(ConfigKeys.Mail_RejectToMode).Equals("ON2") Then
                    bRecvApplyMail = 1
                End If
                If dbShoninADM.TableValue.Rows(0)(ADM.sEMail).ToString.Length > 0 And bRecvApplyMail = 1 Then
                    toAddressList.Add(dbShoninADM.TableValue.Rows(0)(ADM.sEMail))
                End If
            End If
        End If

        Dim lCount As Long
        lCount = 0
        ' For example, toAddress [owner] with a list [login, applicant] becomes [login,
        ' applicant]; with an empty list it stays [owner].
        If toAddressList.Count > 0 Then
            toAddress.Clear()
            For lCount = 0 To toAddressList.Count - 1
                toAddress.Add(toAddressList(lCount))
            Next
        End If

        ' Logs the final recipients, whether replaced or unchanged.
        For lCount = 0 To toAddress.Count - 1
            clsLog.Debug("却下メール送り先 No." & lCount & "=" & toAddress(lCount))
        Next


    End Sub
End Class
