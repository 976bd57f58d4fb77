''' <summary>
''' Applies a submitted batch of edits to MSD and MSK records, one line at a time, and mails the
''' people concerned. mainProc splits the browser data into lines. For each line it loads the MSD
''' rows, the MSK row and the person's ADM row, hands them to the subclass's MSD_Proc, writes MSK
''' back and collects mail data through setMailInfo. All writes share one transaction on msdDB, plus
''' a second on the edit-change history table when that feature is on. Both are committed only when
''' every line and the mailing succeed; otherwise both roll back and the user is redirected to an
''' error page. sendMail builds the mails from templates filled by msdMailReplace and from reasons
''' stored through SetRejectCause.
''' </summary>
Public MustInherit Class ResultMSD_PageBase
    Inherits Register_PageBase

    ''' <summary>
    ''' Created in mainProc only outside demo mode, and sendMail uses it only outside demo mode, so
    ''' it stays Nothing in demo mode.
    ''' </summary>
    Protected mailer As clsMailer

    ''' <summary>
    ''' The returned name is passed to sendMail as the template for every group mail.
    ''' </summary>
    Protected MustOverride Function setMailTypeName() As String

    ''' <summary>
    ''' Receives the accumulated per-line success text and is called only after both transactions
    ''' have been committed.
    ''' </summary>
    Protected MustOverride Sub make_ResultHtml(ByVal resultMSG As System.Text.StringBuilder)

    '２次元配列で格納
    ' key1:社員情報(が１名さん複数いるとき複数レコードになる
    'key2:編集先のTR情報（複数行の場合⇒複数レコード）
    Protected MustOverride Sub setMailInfo(ByRef MailInfo As Dictionary(Of List(Of Dictionary(Of String, String)), List(Of Dictionary(Of String, String))),
                                           ByVal rowMSK As DataRow,
                                           ByVal dcmsdADM As Dictionary(Of String, String),
                                           ByVal approval As Integer,
                                           ByVal dbMSD As clsMSDTable,
                                           ByVal dbADM As clsDataTable,
                                           ByVal sOrderNo As String)

    ''' <summary>
    ''' Called once per line. A False return fails the line, as does any text appended to errmsg.
    ''' approval receives the total that is later handed to setMailInfo, and lMoskmNum becomes the
    ''' count shown on the result. sOrderNo is one variable shared by all lines, so a line that does
    ''' not set it keeps the previous line's value.
    ''' </summary>
    Protected MustOverride Function MSD_Proc(ByRef rowMSK As DataRow, ByVal splitBrowserData As Dictionary(Of String, String),
                                             ByRef errmsg As System.Text.StringBuilder,
                                             ByVal dbMSD As clsMSDTable,
                                             ByVal dcmsdADM As Dictionary(Of String, String),
                                             ByRef approval As Integer,
                                             ByRef lMoskmNum As Integer,
                                             ByRef sOrderNo As String,
                                             Optional ByVal sSyonin As String = "") As Boolean

    ''' <summary>
    ''' check_EditToken runs before any database object or transaction is created.
    ''' </summary>
    Public Overrides Sub mainProc()
        '戻るボタン制御
        setBackURL()

        setReplace_Value("%sOrgaID%", _dc_loginADM("sOrgaID"))
        '二重編集チェック
        check_EditToken()

        '共通項目の登録
        Dim msdDB = New clsMSDTable("", DBConnection)

        'ADMデフォルト値更新用のテーブル履歴削除で利用
        Dim dbEditChangeSyainList As clsDataTable = Nothing
        ' The history table is only opened when both the config switch and the login organisation
        ' flag are on. Otherwise it stays Nothing, so every later use checks for Nothing first.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            If _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
                dbEditChangeSyainList = New clsDataTable(tblEditChangeSyainList.tablename, DBConnection)
            End If
        End If

        Dim errMSG As New System.Text.StringBuilder

        '画面から入ってきたデータを複数行に対応した形に処理
        ' 1行:発注で作成する１レコード分に対応するデータ
        Dim countEdit As List(Of Dictionary(Of String, String)) = clsWebCommon.getSplitBrowserData(msdDB, Me.browserData, cKey)
        Dim resultMSG As New System.Text.StringBuilder

        ' Transactions open before the loop so that the writes of all lines are committed or
        ' rolled back together. dbMSK and dbADM are built on msdDB.dbconnect to work on the same
        ' connection.
        msdDB.DBBeginTransaction()
        If dbEditChangeSyainList IsNot Nothing Then
            dbEditChangeSyainList.DBBeginTransaction()
        End If

        '編集先のMSを格納
        Dim MailMSDInfo As New Dictionary(Of List(Of Dictionary(Of String, String)), List(Of Dictionary(Of String, String)))

        '発注番号（承認結果票に表示する）
        Dim sOrderNo As String = ""

        Dim msdResult As Boolean
        ' Needed because msdResult is overwritten on every iteration and on its own would only
        ' reflect the last line.
        Dim lineFailed As Boolean = False

        Try

            ' The mail server is checked before any line is processed, so a connection failure
            ' aborts the request without writing anything.
            If Not clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
                mailer = New clsMailer
                If Not mailer.isConnect Then
                    clsLog.Debug("メールサーバの接続に失敗しました。")

                    ' The later Response.Redirect raises ThreadAbortException, which is caught
                    ' below and also rolls back the history table.
                    msdDB.DBRollBack()

                    ' backPage_search wins when not empty, else backPage. The value is escaped,
                    ' and the menu page is used when the result is empty.
                    Dim errBackPage = IIf(Me.Item("backPage_search").Equals(""), Me.Item("backPage"), Me.Item("backPage_search"))
                    errBackPage = System.Uri.EscapeDataString(errBackPage)
                    If errBackPage.Equals(String.Empty) Then
                        errBackPage = "MenuOrderSystem.aspx"
                    End If

                    Response.Redirect(clsWebCommon.SendErrPage("%ResultMSD_PageBase_Msg_Error001%", errBackPage))
                End If

            End If

            For Each lineItem In countEdit

                Dim keyMSD = New Dictionary(Of String, String)
                ' A key column lPrintSide is skipped when the line lacks it, so the select matches
                ' every print side of the record. Any other missing key column throws from the
                ' dictionary lookup.
                For Each column In msdDB.GetTableKey
                    '枝番は送られてこない
                    If column.Equals("lPrintSide") _
                        AndAlso Not lineItem.Keys.Contains(column) Then
                        '処理なし
                    Else
                        keyMSD.Add(column, lineItem(column))
                    End If
                Next

                '社員id所属idが同じレコードを合算した状態のデータをとってくる
                'レコードが枝番毎に分かれている場合あるため。
                msdDB.DBSelect(msdDB.createWhere(keyMSD))
                ' Uses the same key as the MSD select.
                Dim dbMSK = New clsDataTable("MSK", msdDB.dbconnect)
                dbMSK.DBSelect(dbMSK.createWhere(keyMSD))
                ' At least one MSK row is required. Only the first is used, and the changes
                ' MSD_Proc makes to it are written back by DBUpdate below.
                Dim row As DataRow = dbMSK.TableValue.Rows(0)

                'メール送信用の情報を2次元配列にして格納
                Dim errMailMSG As New System.Text.StringBuilder
                Dim dbADM As New clsDataTable("ADM", msdDB.dbconnect)
                ' Starts at 0 for each line, is filled by MSD_Proc through its approval parameter
                ' and is then passed to setMailInfo.
                Dim hakkoNumTotal As Integer = 0

                Dim keyADM As New Dictionary(Of String, String)
                keyADM.Add("sOrgaID", CStr(row("sOrgaID")))
                keyADM.Add("sSyainNo", CStr(row("sSyainNo")))
                dbADM.DBSelect(dbADM.createWhere(keyADM))
                Dim dcADM As Dictionary(Of String, String) = dbADM.getRow2dc

                Dim iCount As Integer = 0
                Dim sShoninSyainNo As String = ""

                ' And binds tighter than Or, so this reads (organisation flag "1" And first line
                ' has sShoninSyainNo) Or Welbetor flag "1", with both sides evaluated.
                ' countEdit(0) is used for every line, so all lines get the first line's approver.
                If dc_loginOGM(OGM.iSelectShonin).Equals("1") And countEdit(0).ContainsKey(MSK.sShoninSyainNo) Or clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    '選択承認者フラグを利用している場合
                    Dim temp As String = ""
                    If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then

                        ' With the Welbetor flag, selHikanriID is preferred and sShoninSyainNo is
                        ' the fallback. If both are missing, temp stays empty and MSD_Proc
                        ' receives an empty approver.
                        Try
                            temp = countEdit(0)("selHikanriID")
                        Catch ex As Exception
                            Try
                                temp = countEdit(0)(MSK.sShoninSyainNo)
                            Catch ex2 As Exception
                            End Try
                        End Try
                    Else
                        temp = countEdit(0)(MSK.sShoninSyainNo)
                    End If

                    sShoninSyainNo = temp
                End If

                '画面から送られた情報と元のレコードの情報でMSDの更新(テーブルへのinsert)を行う
                msdResult = MSD_Proc(row, lineItem, errMailMSG, msdDB, dcADM, hakkoNumTotal, iCount, sOrderNo, sShoninSyainNo)

                clsLog.Debug("lOrderStatus : " & row("lOrderStatus"))

                ' A failed MSK write fails the line even when MSD_Proc succeeded.
                If Not dbMSK.DBUpdate("", True) Then
                    errMSG.AppendLine("%ResultMSD_PageBase_Msg_Error002%")
                    msdResult = False
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
                    If _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
                        ' History is cleared only for successful lines. It first finds the
                        ' logged-in user's entry for this edited organisation and record, then
                        ' deletes it by its lNo. Failures and exceptions here are only logged and
                        ' never fail the line.
                        If msdResult Then
                            'まず、編集者のADM情報レコードがある場合は削除

                            clsLog.Debug("tblEditChangeSyainListの履歴削除開始")

                            Try
                                Dim resultDeleteTblEditChangeSyainList As Boolean
                                Dim keyEditChangeSyainList As New Dictionary(Of String, String)
                                Dim whereEditChangeSyainList As String = String.Empty
                                keyEditChangeSyainList.Add(tblEditChangeSyainList.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                                keyEditChangeSyainList.Add(tblEditChangeSyainList.sSyainNo, _dc_loginADM(ADM.sSyainNo))
                                keyEditChangeSyainList.Add(tblEditChangeSyainList.sEdit_OrgaID, CStr(row(MSK.sOrgaID)))
                                keyEditChangeSyainList.Add(tblEditChangeSyainList.sEdit_MeishiNo, CStr(row(MSK.sMeishiNo)))

                                whereEditChangeSyainList = dbEditChangeSyainList.createWhere(keyEditChangeSyainList)

                                dbEditChangeSyainList.DBSelect(whereEditChangeSyainList)

                                If dbEditChangeSyainList.TableValue.Rows.Count > 0 Then
                                    Dim dcSelectTblEditSyainList As Dictionary(Of String, String) = dbEditChangeSyainList.getRow2dc
                                    keyEditChangeSyainList.Clear()
                                    keyEditChangeSyainList.Add(tblEditChangeSyainList.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                                    keyEditChangeSyainList.Add(tblEditChangeSyainList.sSyainNo, _dc_loginADM(ADM.sSyainNo))
                                    keyEditChangeSyainList.Add(tblEditChangeSyainList.lNo, dcSelectTblEditSyainList(tblEditChangeSyainList.lNo))

                                    whereEditChangeSyainList = dbEditChangeSyainList.createWhere(keyEditChangeSyainList)

                                    '削除
                                    resultDeleteTblEditChangeSyainList = dbEditChangeSyainList.DBDelete(whereEditChangeSyainList)

                                    If resultDeleteTblEditChangeSyainList Then
                                        clsLog.Debug("削除成功")
                                    Else
                                        clsLog.Debug("削除失敗")
                                    End If

                                Else
                                    clsLog.Debug("履歴データなしのため、削除をスキップ")
                                End If
                            Catch ex As Exception

                                clsLog.Debug("削除失敗")
                                clsLog.Warn(ex.Message)

                            End Try


                        End If


                    End If
                End If

                ' A line with mail errors is listed in errMSG with %BREAK% separators and fails. A
                ' good line adds HTML to resultMSG, with the order number only when that setting
                ' is on.
                If errMailMSG.Length > 0 Then
                    errMSG.AppendLine("%ResultMSD_PageBase_str_SyainNo% " & row("sSyainNo") & "%BREAK%")
                    errMSG.AppendLine("%ResultMSD_PageBase_str_MeishiNo% " & row("sMeishiNo") & "%BREAK%")
                    errMSG.AppendLine(errMailMSG.ToString)
                    msdResult = False
                Else

                    resultMSG.AppendLine("%ResultMSD_PageBase_str_SyainNo% " & row("sSyainNo") & "<br>")
                    resultMSG.AppendLine("%ResultMSD_PageBase_str_MeishiNo% " & row("sMeishiNo") & "<br>")
                    resultMSG.AppendLine("%ResultMSD_PageBase_str_MoskmNum% " & iCount & "<br>")
                    If clsSettingXML._dcXMLValue(ConfigKeys.EditResultApply_ShowOrderNo).Equals("ON") Then
                        resultMSG.AppendLine("%ResultMSD_PageBase_str_OrderNo% " & sOrderNo & "<br>")
                    End If
                    resultMSG.AppendLine("<br>")

                End If

                ' Also called for failed lines, but sendMail only runs when no line failed, so
                ' their data is then never mailed.
                setMailInfo(MailMSDInfo, row, dcADM, hakkoNumTotal, msdDB, dbADM, sOrderNo)

                If Not msdResult Then
                    lineFailed = True
                End If

            Next

            ' Turns any failed line into an overall failure before mailing is considered.
            If lineFailed Then
                msdResult = False
            End If


            Dim noMailAddUser As New List(Of String)

            ' In demo mode no mail is sent and msdResult keeps the line results.
            If Not clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
                '社員でMSD情報があれば続ける
                If msdResult Then
                    'MSD完了時のメール
                    msdResult = sendMail(MailMSDInfo, setMailTypeName(), noMailAddUser)
                End If
            End If

            ' Any collected error text or a failed mail rolls back both transactions and redirects
            ' with the collected messages.
            If errMSG.Length > 0 Or msdResult = False Then
                '一件もメールが送信されない場合はエラーになっても変な遷移にならないようにする
                msdDB.DBRollBack()

                If dbEditChangeSyainList IsNot Nothing Then
                    dbEditChangeSyainList.DBRollBack()
                End If

                Dim errBackPage = IIf(Me.Item("backPage_search").Equals(""), Me.Item("backPage"), Me.Item("backPage_search"))
                errBackPage = System.Uri.EscapeDataString(errBackPage)
                If errBackPage.Equals(String.Empty) Then
                    errBackPage = "MenuOrderSystem.aspx"
                End If
                Response.Redirect(clsWebCommon.SendErrPage(errMSG.ToString, errBackPage))
            Else
                ' msdDB commits first, then the history table.
                msdDB.DBCommit()
                If dbEditChangeSyainList IsNot Nothing Then
                    dbEditChangeSyainList.DBCommit()
                End If
                Me.make_ResultHtml(resultMSG)
            End If

            ' Reached only on the success path, since the redirect above ends the request.
            Me.replace_haisoColumn()
            Me.replace_seikyuColumn()

        Catch ex As System.Threading.ThreadAbortException
            clsLog.Debug("リダイレクト実行")
            msdDB.DBRollBack()
            If dbEditChangeSyainList IsNot Nothing Then
                dbEditChangeSyainList.DBRollBack()
            End If
            Throw
        Catch ex As Exception

            ' Any other failure rolls back both transactions and shows the exception message on
            ' the error page.
            clsLog.Debug(ex.Message, ex)

            msdDB.DBRollBack()
            If dbEditChangeSyainList IsNot Nothing Then
                dbEditChangeSyainList.DBRollBack()
            End If
            Dim errBackPage = IIf(Me.Item("backPage_search").Equals(""), Me.Item("backPage"), Me.Item("backPage_search"))
            errBackPage = System.Uri.EscapeDataString(errBackPage)
            If errBackPage.Equals(String.Empty) Then
                errBackPage = "MenuOrderSystem.aspx"
            End If
            Response.Redirect(clsWebCommon.SendErrPage(ex.Message, errBackPage))
        End Try

    End Sub

    ''' <summary>
    ''' Keyed by sSyainNo &amp; "_" &amp; sMeishiNo. It lives for the page instance, and sendMail
    ''' reads it to fill %CANCEL_REASON%.
    ''' </summary>
    Private rejectCause As New Dictionary(Of String, String)

    ''' <summary>
    ''' Dictionary.Add throws when a reason is already stored for the same employee and record.
    ''' Reasons must be stored before sendMail runs to appear in a mail.
    ''' </summary>
    Protected Sub SetRejectCause(ByVal reject As String, ByRef row As DataRow)
        rejectCause.Add(row("sSyainNo") & "_" & row("sMeishiNo"), reject)
    End Sub

    ''' <summary>
    ''' Sends one mail per key group of recipients, listing that group's cards. It returns True when
    ''' there is nothing to send. Otherwise it returns False when any SendMail failed.
    ''' </summary>
    Protected Overridable Function sendMail(ByVal mailMSDInfo As Dictionary(Of List(Of Dictionary(Of String, String)), List(Of Dictionary(Of String, String))),
                                               ByVal mailTempName As String, ByRef noMailAdduser As List(Of String)) As Boolean
        Dim result As Boolean = False
        Dim anySendFailed As Boolean = False

        If mailMSDInfo.Count > 0 Then

            For Each keyInfoMSD In mailMSDInfo.Keys
                Dim toList = New List(Of String)
                Dim tantoApp = New Dictionary(Of String, String)
                ' The limit is read and the counter reset for each group. For example, with a
                ' limit of 2 and three addressed recipients, the third is only logged and not
                ' mailed, yet still named in %TANTOAPP%.
                Dim maxsendcnt As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MAIL_SENDMAXCNT))
                Dim sendcnt As Integer = 0
                For Each item As Dictionary(Of String, String) In keyInfoMSD

                    ' People who do not take these mails, or have no address, are still listed as
                    ' persons concerned.
                    If Not item("iRecvAplyMail").Equals("1") Then
                        ' tantoApp.Add throws when a group holds the same sSyainNo twice. That
                        ' exception reaches mainProc's catch and rolls everything back.
                        tantoApp.Add(item("sSyainNo"), item("sNameSei") & " " & item("sNameMei"))
                        Continue For
                    End If

                    If item("sEMail").Equals("") Then
                        noMailAdduser.Add(item("sSyainNo"))
                        tantoApp.Add(item("sSyainNo"), item("sNameSei") & " " & item("sNameMei"))

                        Continue For
                    Else
                        sendcnt = sendcnt + 1
                        If maxsendcnt < sendcnt Then
                            clsLog.Debug("%ResultMSD_PageBase_Msg_Error003%　[" & item("sEMail") & "]")
                            clsLog.Debug("%ResultMSD_PageBase_str_MaxSendCount%　" & maxsendcnt.ToString)
                        Else
                            toList.Add(item("sEMail"))
                        End If
                    End If

                    tantoApp.Add(item("sSyainNo"), item("sNameSei") & " " & item("sNameMei"))
                Next

                ' A group with no recipients is skipped, and later groups are still mailed.
                If toList.Count < 1 Then
                    clsLog.Debug("メール送信対象なし")
                    ' Keeps an all-skipped run reporting success. A failure in an earlier group
                    ' still wins through anySendFailed.
                    result = True
                    Continue For
                End If

                Dim meishiInfo As String = ""
                Dim ordernos As String = ""
                Dim cancelMailFlgList As New List(Of String)
                ' The group's records form one block each. ordernos ends up as the last record
                ' that carries sOrderNo.
                For Each item As Dictionary(Of String, String) In mailMSDInfo.Item(keyInfoMSD)
                    Dim oneSubject As String = ""
                    ' oneSubject only receives the template's subject, which is not used.
                    Dim one As String = clsWebCommon.getMailTemplate("meishiInfo", Me.stringResources, oneSubject)
                    meishiInfo = String.Concat(meishiInfo, msdMailReplace(one, item), vbCrLf)
                    cancelMailFlgList.Add(item.Item("sSyainNo") & "_" & item.Item("sMeishiNo"))
                    If item.ContainsKey("sOrderNo") Then
                        ordernos = item.Item("sOrderNo")
                    End If
                Next

                Dim bunmen As String = ""
                ' bunmen receives the template's subject and is sent as the mail subject.
                Dim MailText As String = clsWebCommon.getMailTemplate(mailTempName, Me.stringResources, bunmen)

                MailText = MailText.Replace("%MSDVALUE%", meishiInfo)
                MailText = MailText.Replace("%ORDERNO%", ordernos)
                MailText = MailText.Replace("%SHONINSYAINNAME%", Me._dc_loginADM(ADM.sNameSei) & " " & Me._dc_loginADM(ADM.sNameMei))
                ' Names and employee numbers come from the same dictionary, so both lists are in
                ' the same order.
                MailText = MailText.Replace("%TANTOAPP%", String.Join(",", tantoApp.Values))
                MailText = MailText.Replace("%TANTOSYAIN%", String.Join(",", tantoApp.Keys))

                Try
                    MailText = MailText.Replace("%LOGINNAME%", String.Join(",", New String() {dc_loginADM(ADM.sNameSei) & " " & dc_loginADM(ADM.sNameMei)}))
                    MailText = MailText.Replace("%LOGINSYAIN%", String.Join(",", New String() {dc_loginADM(ADM.sSyainNo)}))
                Catch ex As Exception
                    'Adminの場合、dc_loginADM(ADM.sNameSei)を利用するとエラーになるため。
                End Try

                Dim cancelReason As String = String.Empty

                ' For example, records "100_1" and "100_2" with stored reasons "A" and "B" give
                ' "A,B". Records without a reason add nothing.
                For Each item As String In cancelMailFlgList
                    If rejectCause.ContainsKey(item) Then
                        If Not cancelReason.Equals("") Then
                            cancelReason = cancelReason & ","
                        End If
                        cancelReason = cancelReason & rejectCause(item)
                    End If
                Next
                MailText = MailText.Replace("%CANCEL_REASON%", cancelReason)

                ' For login organisations with iGaikinFlg 1 or 2, the label 社員番号 in the text is
                ' replaced by 募集人コード.
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                        MailText = MailText.Replace("社員番号", "募集人コード")
                    End If
                End If

                If Not clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
                    ' result holds only the last send's outcome, so anySendFailed records every
                    ' failure.
                    result = mailer.SendMail(toList, bunmen, MailText, "")
                    If Not result Then
                        anySendFailed = True
                    End If
                Else
                    result = True
                End If
            Next
        Else
            result = True
            clsLog.Debug("メールの送信先がありませんでした。")
        End If

        If anySendFailed Then
            result = False
        End If

        Return result

    End Function

    ''' <summary>
    ''' Fills one card block of the template. Each call makes one ADM query.
    ''' </summary>
    Protected Function msdMailReplace(ByVal mailMsg As String, ByVal dcMSD As Dictionary(Of String, String)) As String
        Dim dbADM As New clsDataTable("ADM", Me.DBConnection)
        Dim keyADM As New Dictionary(Of String, String)
        keyADM.Add("sSyainNo", dcMSD("sSyainNo"))
        keyADM.Add("sOrgaID", dcMSD("sOrgaID"))
        dbADM.DBSelect(dbADM.createWhere(keyADM))
        Dim dcADM As Dictionary(Of String, String) = dbADM.getRow2dc
        ' The applicant name and %SYAIN% come from the ADM row looked up by the record's employee
        ' and organisation. The remaining values come from dcMSD and the login.
        mailMsg = mailMsg.Replace("%APP%", dcADM("sNameSei") & " " & dcADM("sNameMei"))

        mailMsg = mailMsg.Replace("%ORGAID%", dcMSD("sOrgaID"))
        mailMsg = mailMsg.Replace("%SYAIN%", dcADM("sSyainNo"))
        mailMsg = mailMsg.Replace("%MEISHINO%", dcMSD("sMeishiNo"))
        ' lPAPR_MODE "1" selects the PrintSide1 resource. Any other value selects PrintSide0.
        mailMsg = mailMsg.Replace("%PRINTSIDE%", getMessage(CStr(IIf(dcMSD("lPAPR_MODE").Equals("1"), "ResultMSD_PageBase_str_PrintSide1", "ResultMSD_PageBase_str_PrintSide0"))))
        mailMsg = mailMsg.Replace("%HAKO%", dcMSD("lMoskmNum"))
        mailMsg = mailMsg.Replace("%BIKO%", dcMSD("sBikoHacchu"))
        mailMsg = mailMsg.Replace("%SHINSEISYAINNO%", _dc_loginADM("sSyainNo"))
        mailMsg = mailMsg.Replace("%SHINSEISYAINNAME%", _dc_loginADM("sNameSei") & " " & _dc_loginADM("sNameMei"))

        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                mailMsg = mailMsg.Replace("社員番号", "募集人コード")
            End If
        End If

        Return mailMsg
    End Function

    ''' <summary>
    ''' Writes value into rowMSK only when it passes the check for its column and returns "" on
    ''' success. Otherwise it returns the error key and leaves the row unchanged. Columns other than
    ''' the two below are written without checks.
    ''' </summary>
    Protected Function checkMSKValue(ByRef rowMSK As DataRow, ByVal column As String, ByVal value As String, ByVal dbMSD As clsMSDTable) As String
        Dim blnCheck As Boolean = True
        Dim errMSG As String = ""
        Select Case column
            Case "lHakoNum"
                Dim hakoNumList As List(Of String) = clsWebCommon.getHakoNumList(Me.Item("sOrgaID"))
                If Not hakoNumList.Contains(value) Then
                    blnCheck = False
                    errMSG = "%ResultMSD_PageBase_Msg_Error004%"
                End If
            Case "lPAPR_MODE"
                ' For example, value "1" with only one MSD row loaded gives Error005 and leaves
                ' the column unchanged. Two or more rows pass.
                If value.Equals("1") And dbMSD.TableValue.Rows.Count <= 1 Then
                    errMSG = "%ResultMSD_PageBase_Msg_Error005%"
                    blnCheck = False
                End If
            Case Else

        End Select

        If blnCheck Then
            rowMSK(column) = value
        End If

        Return errMSG

    End Function

    ''' <summary>
    ''' Passes at once when iProductMasterFlg is not "1". Otherwise the product code must be found
    ''' for the patterns of the loaded MSD rows, and errmsg gets the error when none is found.
    ''' </summary>
    Protected Function checkProductMSD(ByRef errmsg As System.Text.StringBuilder, ByVal dbMSD As clsMSDTable) As Boolean

        If Not Item("iProductMasterFlg").Equals("1") Then
            Return True
        Else
            Dim res As Boolean = False
            Dim ProductPat As Integer = 0
            Dim UniformPat As Integer = 0

            ' The first row sets ProductPat and later rows overwrite UniformPat. For example,
            ' patterns 5, 7, 9 give product 5 and uniform 9. A first pattern of 0 lets the next
            ' row set ProductPat again.
            For Each lrow As DataRow In dbMSD.TableValue.Rows
                If ProductPat.Equals(0) Then
                    ProductPat = Integer.Parse(CStr(lrow("lPatternID")))
                Else
                    UniformPat = Integer.Parse(CStr(lrow("lPatternID")))
                End If
            Next

            Dim dcSelectUniform As Dictionary(Of String, String)
            dcSelectUniform = clsWebCommon.getProductRow(_dc_loginADM("sOrgaID"), ProductPat, UniformPat, Nothing, Nothing, DBConnection)

            If dcSelectUniform("sProductCode").Equals("") Then
                errmsg.AppendLine("%Edit_ResultApply_Msg_Err004%")
            Else
                res = True
            End If

            Return res
        End If
    End Function

    ''' <summary>
    ''' Left empty: this page base needs no result initialisation of its own.
    ''' </summary>
    Public Overrides Sub result_initProc()

    End Sub

    ''' <summary>
    ''' Left empty: no table name is set here.
    ''' </summary>
    Public Overrides Sub setTableName()

    End Sub

End Class
