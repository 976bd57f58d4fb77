' Builds the approver-selection part of the application edit page and the order-number dropdown as
' HTML and JavaScript strings, and hands them to page placeholders through setReplace_Value.
' setSelectShoninProc decides from login organization and account values plus XML settings whether
' to show the approver box. For "approval" mode it counts ADM candidates at the next approval
' level, and it pre-fills the approver from the dbMSD row or the login account's superior. It then
' emits the box markup, a window.open script for the approver search page and a client-side check
' script. Later setting checks can blank the box and the check script for competence 1 to 3.
' make_lMoskmNumHtml loads the KGM rows into dbKGM on its first call, reuses them on later calls,
' and renders a select with the previous or default number selected.
Option Explicit On
Imports BizCardWEB.clsValueConv
Imports BizCardWEB.clsKeySetting
Imports System.Web

Imports log4net
Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

    ''' <summary>
    ''' 承認者選択
    ''' </summary>
    Protected Sub setSelectShoninProc()
        ' selectShoninHTML collects the markup for %SELECTSHONIN%; selectShoninHTML2 is only ever
        ' set to "", so %SELECTSHONIN_2% always receives an empty string.
        Dim selectShoninHTML As String
        Dim selectShoninHTML2 As String
        ' selectShoninCHECK holds the JavaScript validation text and selectShoninCHECKBUTTON holds
        ' the window.open call for the approver search page.
        Dim selectShoninCHECK As String
        Dim selectShoninCHECKBUTTON As String
        Dim isSelectShoninBox As Boolean
        Dim sql As String
        Dim wclAdm As Dictionary(Of String, String)
        Dim admTable As clsDataTable
        Dim i As Integer
        Dim ex As Exception

        selectShoninHTML = ""
        selectShoninHTML2 = ""

        selectShoninCHECK = ""
        selectShoninCHECKBUTTON = ""

        ' Starts True and is cleared only inside the "approval" mode branch, so any other mode
        ' shows the box whenever iSelectShonin is "1".
        isSelectShoninBox = True

        '承認者選択ボックスを表示する？
        If Me._dc_loginOGM(OGM.iSelectShonin).Equals("1") Then
            '申請時に品種代理人を選択する設定は入っているか
            If Me.browserData("mode").Equals("approval") Then '代理者申請の場合
                '多段承認は有効か
                If Me._dc_loginOGM(OGM.lMultiApproval).Equals("1") AndAlso
                    Integer.Parse(Me._dc_loginADM(ADM.lApproval)) < Integer.Parse(Me._dc_loginOGM(OGM.lMultiApprovalLvl)) Then
                    '最終承認IDがログインIDからひとつ上ならば
                    '　---> 誰も承認者の対象にならない

                    'ユーザを取得
                    sql = ""
                    ' If iCompetence is not numeric, Integer.Parse throws and the catch leaves sql
                    ' empty. A numeric value outside 0 to 5 matches no Case and also leaves it
                    ' empty, so only the self-exclusion condition below filters candidates.
                    Try
                        ' Login competence 0, 1 or 4 allows competence-1 candidates under the
                        ' matching management ID or any competence 2; 2 or 5 allows competence 2;
                        ' 3 allows competence 3.
                        Select Case Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                            Case 0, 1, 4
                                sql = sql & " (( "
                                sql = sql & " iCompetence = 1 "
                                sql = sql & " AND "
                                ' With NOHIKANRIIDMODE "ON", candidates are matched against the
                                ' login's sKanriID; otherwise the login's sHiKanriID is compared
                                ' to the candidate's sKanriID.
                                If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                                    ' Single quotes are doubled so the value stays inside the SQL
                                    ' string literal.
                                    sql = sql & "sKanriID = '" & Me._dc_loginADM(ADM.sKanriID).Replace("'", "''") & "'"
                                Else
                                    sql = sql & "sKanriID = '" & Me._dc_loginADM(ADM.sHiKanriID).Replace("'", "''") & "'"
                                End If
                                sql = sql & ") OR "
                                sql = sql & " iCompetence = 2 "
                                sql = sql & ")"
                            Case 2, 5
                                '課長の上司は部長のはず

                                sql = sql & " iCompetence = 2 "


                            Case 3
                                '部長の上司は役員のはず
                                sql = sql & " iCompetence = 3 "

                        End Select
                    Catch ex
                        '変換エラーは数字以外の時だけ発生するため、承認者から外すだけ
                    End Try

                    '自分自身は承認者候補にしない
                    sql = sql & IIf(sql = "", "", " And ") & "sSyainNo <> '" & Me._dc_loginADM(ADM.sSyainNo).Replace("'", "''") & "'"

                    'ADM件数を取得
                    wclAdm = New Dictionary(Of String, String)
                    ' Candidates must be in the login's organization and exactly one level above
                    ' it: a login lApproval of "2" gives lApproval = "3", ANDed with the
                    ' competence filter built above.
                    wclAdm.Add(ADM.sOrgaID, Me._dc_loginADM(ADM.sOrgaID))
                    wclAdm.Add(ADM.lApproval, (Integer.Parse(Me._dc_loginADM(ADM.lApproval)) + 1).ToString)
                    ' The count runs through clsDataTable for the ADM table with no connection
                    ' passed in.
                    admTable = New clsDataTable(tableNameList.ADM, Nothing)
                    i = admTable.DBSelectCount(admTable.createWhere(wclAdm, False, True, True, False) _
                                               & " And " & sql, True)

                    ' When nothing matches, no one can approve at the next level, so the box is
                    ' hidden.
                    If i <= 0 Then '誰も承認者にならない
                        isSelectShoninBox = False
                    End If

                    ' And does not short-circuit, so all three settings are read. iSelectShonin is
                    ' already known to be "1" here.
                    If Not Me._dc_loginOGM(OGM.lMultiApproval).Equals("0") And
                        Me._dc_loginOGM(OGM.iSelectShonin).Equals("1") And
                        clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion).Equals("1") Then
                        '多段承認構成が存在し、品種利用代理者選択機能が有効かつADM拡張機能が有効
                        'さらに最終承認者まで到達ならば代理者は出さない
                        If (Integer.Parse(Me._dc_loginADM(ADM.lApproval)) + 1) >= CDbl(Me._dc_loginOGM(OGM.lMultiApprovalLvl)) Then
                            isSelectShoninBox = False
                        End If
                    End If
                Else
                    ' Reached when multi-level approval is off or the login is already at or past
                    ' the final level.
                    isSelectShoninBox = False
                End If
            End If

            clsLog.Debug("isSelectShoninBox=" & isSelectShoninBox, Nothing)

            ' When the box is hidden, the Else branch below only carries the posted sShoninSyainNo
            ' forward in a hidden field.
            If isSelectShoninBox Then
                'ボタンモードだった場合の判定が必要(Flgでの切り替え)

                '品種代理人選択BOX
                Dim selectShoninTitle As String
                Dim selectShoninSyainNo As String
                Dim selectShoninName As String
                selectShoninTitle = clsSettingXML._dcXMLValue(ConfigKeys.SelectShoninTitle)
                ' An empty title setting falls back to the literal token %SelectShonin_Title%. The
                ' same title is also passed to getMessage for the alerts further down.
                selectShoninTitle = IIf(selectShoninTitle = "", "%SelectShonin_Title%", selectShoninTitle)

                selectShoninHTML = selectShoninHTML & gTab(2) & "<div class=""form-group"">" & vbCrLf
                selectShoninHTML = selectShoninHTML & gTab(3) & "<label class=""col-md-3 control-label"">" & selectShoninTitle & "</label>" & vbCrLf
                selectShoninHTML = selectShoninHTML & gTab(3) & "<div class=""col-md-8"">" & vbCrLf

                ' Posted values are HTML-encoded here because they are written straight into value
                ' attributes.
                selectShoninSyainNo = HttpUtility.HtmlEncode(Me.browserData("sShoninSyainNo"))
                selectShoninName = HttpUtility.HtmlEncode(Me.browserData("sSelectShonin"))

                ' The code treats an empty dictionary from dbMSD as having no previous record to
                ' pre-fill from.
                Dim selectedShonin As Dictionary(Of String, String) = dbMSD.getRow2dc(Nothing)
                ' 前の申請の承認者に前回の依頼者を指定
                If selectShoninSyainNo = "" Then
                    If selectedShonin.Count > 0 Then
                        ' The previous approver is looked up in ADM within the login's
                        ' organization. The name is set only if the row exists, formatted as
                        ' number, space, then family and given name with no gap, e.g. "A01 "
                        ' followed by both names joined.
                        If selectedShonin("sShoninSyainNo") <> "" Then
                            Dim admAccount As New clsDataTable(tableNameList.ADM, Nothing)
                            Dim rowDic As New Dictionary(Of String, String)
                            Dim whereDic As New Dictionary(Of String, String)

                            whereDic.Add(ADM.sOrgaID, Me._dc_loginADM(ADM.sOrgaID))
                            whereDic.Add(ADM.sSyainNo, selectedShonin("sShoninSyainNo"))

                            admAccount.DBSelect(admAccount.createWhere(whereDic, False, True, True, False), "", "", Nothing, 0, True)
                            rowDic = admAccount.getRow2dc(Nothing)

                            If rowDic.Count > 0 Then
                                selectShoninSyainNo = HttpUtility.HtmlEncode(selectedShonin("sShoninSyainNo"))
                                selectShoninName = selectShoninSyainNo & " " & HttpUtility.HtmlEncode(rowDic(ADM.sNameSei) & rowDic(ADM.sNameMei))
                            End If

                            ' Even after a successful lookup, a previous approver equal to the
                            ' login user is cleared so no one approves their own request.
                            If Me._dc_loginADM(ADM.sSyainNo) = selectedShonin("sShoninSyainNo") Then
                                clsLog.Debug("ログイン者が前回の名刺承認者として指定されているため、承認者情報をクリアする", Nothing)
                                selectShoninSyainNo = ""
                                selectShoninName = ""
                            End If
                        End If
                        ' With ResetMSDInputValue "ON", any pre-filled approver is cleared.
                        If clsSettingXML._dcXMLValue(ConfigKeys.ResetMSDInputValue).Equals("ON") Then
                            clsLog.Debug("申請時に入力値を初期値に戻すモードがONのため、承認者情報をクリアする", Nothing)
                            selectShoninSyainNo = ""
                            selectShoninName = ""
                        End If
                        ' avexの場合、前回の依頼者の場合上長を設定する(上長がいない場合は設定しない)
                        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion), Nothing)
                        ' Runs after the clearing steps, so with the ADM expansion setting "1" the
                        ' login's superior can still be filled in. It replaces any previous
                        ' approver, but only when the superior number is non-empty and found in
                        ' the same organization.
                        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion).Equals("1") Then
                            If Me._dc_loginADM(ADM.sJyochoSyainNo).Length > 0 Then
                                Dim admAccount As New clsDataTable(tableNameList.ADM, Nothing)
                                Dim rowDic As New Dictionary(Of String, String)
                                Dim whereDic As New Dictionary(Of String, String)

                                whereDic.Add(ADM.sOrgaID, Me._dc_loginADM(ADM.sOrgaID))
                                clsLog.Debug("_dc_loginADM(ADM.sJyochoSyainNo)=" & Me._dc_loginADM(ADM.sJyochoSyainNo), Nothing)
                                whereDic.Add(ADM.sSyainNo, Me._dc_loginADM(ADM.sJyochoSyainNo))

                                admAccount.DBSelect(admAccount.createWhere(whereDic, False, True, True, False), "", "", Nothing, 0, True)
                                rowDic = admAccount.getRow2dc(Nothing)

                                If rowDic.Count > 0 Then
                                    selectShoninSyainNo = HttpUtility.HtmlEncode(rowDic(ADM.sSyainNo))
                                    selectShoninName = selectShoninSyainNo & " " & HttpUtility.HtmlEncode(rowDic(ADM.sNameSei) & rowDic(ADM.sNameMei))
                                End If
                            End If
                        End If
                    End If
                End If

                ' With DratatiaShoninShitei "1", the hidden field is always written empty and any
                ' pre-filled number is dropped.
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then
                    selectShoninHTML = selectShoninHTML & gTab(4) & "<INPUT type=""hidden"" name=""sShoninSyainNo"" value="""">"
                Else
                    selectShoninHTML = selectShoninHTML & gTab(4) & "<INPUT type=""hidden"" name=""sShoninSyainNo"" value=""" & selectShoninSyainNo & """>"
                End If

                ' bTokusai stays False unless the BELNEZA_TokureiShinsei setting is "1". It
                ' reaches the search URL as the text "True" or "False".
                Dim bTokusai As Boolean = False
                If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                    bTokusai = TokureiShoninCheck()
                End If

                ' There are three render modes: button mode (read-only text plus a search button),
                ' the DratatiaShoninShitei radio table, and a default read-only text box that
                ' opens the search when clicked.
                If clsSettingXML._dcXMLValue(ConfigKeys.SelectShoninButton).Equals("ON") Then
                    selectShoninHTML = selectShoninHTML & gTab(4) & "<INPUT class=""form-control"" type=""text"" MAXLENGTH=""16"" SIZE=""30"" NAME=""sSelectShonin"" VALUE=""" & selectShoninName & """ readonly >" & vbCrLf
                    selectShoninHTML = selectShoninHTML & "<input type=""button"" class=""btn btn-sub btn-pattern"" value=""検索"" onclick=""JavaScript:clickSelectShonin();"">"
                Else
                    If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then
                        selectShoninHTML = selectShoninHTML & gTab(4) & "<table>" & vbCrLf
                        Dim bNewflg As Boolean = True
                        ' The candidate list is queried only when iGaikinFlg is neither "1" nor
                        ' "2". Otherwise bNewflg stays True and the second radio is pre-checked.
                        If Not Me.dc_loginOGM(OGM.iGaikinFlg).ToString = "1" And Not Me.dc_loginOGM(OGM.iGaikinFlg).ToString = "2" Then '外勤でなければ
                            Dim chk As New clsDataTable(ADM.tableName, Nothing)
                            Dim chkWhere As String = ""
                            ' Logins with competence "2" or "3" see only competence-2 accounts.
                            ' Others also see competence-1 accounts with their own sHiKanriID.
                            chkWhere = "sOrgaID='" & dc_loginOGM(OGM.sOrgaID).Replace("'", "''") & "'"
                            If dc_loginADM(ADM.iCompetence).Equals("2") Or dc_loginADM(ADM.iCompetence).Equals("3") Then
                                chkWhere = chkWhere & " and (iCompetence=2)"
                            Else
                                chkWhere = chkWhere & " and (iCompetence=2 or (iCompetence=1 and sHikanriID='" & dc_loginADM(ADM.sHiKanriID).Replace("'", "''") & "'))"
                            End If
                            ' With DratatiaAgency "ON" and iGaikinFlg "3", only the next level
                            ' qualifies: lApproval "1" gives "lApproval = 2". Otherwise any higher
                            ' level qualifies, giving "lApproval > 1".
                            If Me.dc_loginOGM(OGM.lMultiApproval) > 0 Then
                                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") And dc_loginOGM(OGM.iGaikinFlg).Equals("3") Then
                                    chkWhere = chkWhere & " and lApproval = " & Val(dc_loginADM(ADM.lApproval)) + 1
                                Else
                                    chkWhere = chkWhere & " and lApproval > " & Val(dc_loginADM(ADM.lApproval))
                                End If
                            End If
                            ' Rows are ordered by organization and then employee number, so names
                            ' are listed in that order.
                            chk.DBSelect(chkWhere, "sOrgaID, sSyainNo", "", Nothing, 0, True)
                            selectShoninHTML = selectShoninHTML & gTab(5) & "<tr>" & vbCrLf
                            ' The first radio, checked by default, lists candidate names only, one
                            ' per line separated by <br>. No number is bound to this choice.
                            If chk.TableValue.Rows.Count > 0 Then
                                selectShoninHTML = selectShoninHTML & gTab(6) & "<td align=""right"">" & vbCrLf
                                selectShoninHTML = selectShoninHTML & gTab(7) & "<input type=""radio"" name=""ShoninCheck"" id=""ShohinCheck1"" onchange=""ShoninSelectProc(0);"" checked>承認担当者：" & vbCrLf
                                selectShoninHTML = selectShoninHTML & gTab(6) & "</td>" & vbCrLf
                                selectShoninHTML = selectShoninHTML & gTab(6) & "<td>" & vbCrLf
                                For rowIndex As Long = 0 To chk.TableValue.Rows.Count - 1
                                    If rowIndex <> 0 Then
                                        selectShoninHTML = selectShoninHTML & "<br>" & vbCrLf
                                    End If
                                    selectShoninHTML = selectShoninHTML & HttpUtility.HtmlEncode(chk.TableValue.Rows(rowIndex).Item(ADM.sNameSei).ToString)
                                    ' The given name is added after a space only when it is
                                    ' non-empty.
                                    selectShoninHTML = selectShoninHTML & IIf(chk.TableValue.Rows(rowIndex).Item(ADM.sNameMei).ToString.Length > 0, " " & HttpUtility.HtmlEncode(chk.TableValue.Rows(rowIndex).Item(ADM.sNameMei).ToString), "")
                                Next
                                selectShoninHTML = selectShoninHTML & gTab(6) & "</td>" & vbCrLf
                            End If
                            ' The second radio is checked only when the query found no candidates.
                            bNewflg = False
                            If chk.TableValue.Rows.Count = 0 Then
                                bNewflg = True
                            End If
                        Else
                        End If
                        selectShoninHTML = selectShoninHTML & gTab(5) & "<tr>" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(6) & "<td align=""right"">" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(7) & "<input type=""radio"" name=""ShoninCheck"" id=""ShohinCheck2"" onchange=""ShoninSelectProc(1);""" _
                                              & IIf(bNewflg, "checked", "") & ">指定承認担当者：" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(6) & "</td>" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(6) & "<td>" & vbCrLf
                        ' In the radio layout the visible field always starts empty, so a
                        ' pre-filled name is not shown here.
                        selectShoninHTML = selectShoninHTML & gTab(7) & "<INPUT class=""form-control"" type=""text"" MAXLENGTH=""16"" SIZE=""30"" NAME=""sSelectShonin"" " _
                                            & " placeholder=""%ListMSD_PageBase_str_SelectShoninDescription%"" VALUE="""" readonly " _
                                            & " onClick=""JavaScript:clickSelectShonin();"" >" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(6) & "</td>" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(5) & "</tr>" & vbCrLf
                        selectShoninHTML = selectShoninHTML & gTab(4) & "</table>" & vbCrLf
                    Else
                        ' The default mode shows the pre-filled or posted name, which is already
                        ' HTML-encoded.
                        selectShoninHTML = selectShoninHTML & gTab(4) & "<INPUT class=""form-control"" type=""text"" MAXLENGTH=""16"" SIZE=""30"" NAME=""sSelectShonin"" " _
                                            & " placeholder=""%ListMSD_PageBase_str_SelectShoninDescription%"" VALUE=""" & selectShoninName & """ readonly " _
                                            & " onClick=""JavaScript:clickSelectShonin();"" >" & vbCrLf
                    End If
                End If

                selectShoninHTML = selectShoninHTML & gTab(3) & "</div>" & vbCrLf
                selectShoninHTML = selectShoninHTML & gTab(2) & "</div>" & vbCrLf

                selectShoninHTML = selectShoninHTML & gTab(2) & "<hr class=""form-divider" &
                    """ style=""height: 1px;border: none;margin: 20px 0;border-top: 1px solid #dedede;"">" & vbCrLf

                '承認者指定を連れて行く
                Dim sShoninSyainNo = ""      '承認者のID
                ' Posted sSyainNo holds comma-separated encrypted numbers. Each is decrypted and
                ' duplicates are dropped in first-seen order, so values decrypting to A, B, A give
                ' "&sMeishiSyainNo=A,B".
                If browserData.ContainsKey("sSyainNo") Then     '依頼者の選択
                    Dim rSyainNo As String
                    Dim decryptedSyainNo As String

                    Dim rSyainList As New List(Of String)
                    For Each rSyainNo In Me.browserData("sSyainNo").Split(",")
                        decryptedSyainNo = cKey.DecryptString(rSyainNo, "")
                        If Not rSyainList.Contains(decryptedSyainNo) Then
                            rSyainList.Add(decryptedSyainNo)
                        End If
                    Next

                    For Each listedSyainNo As String In rSyainList
                        If sShoninSyainNo <> "" Then
                            sShoninSyainNo = sShoninSyainNo & ","
                        End If
                        sShoninSyainNo = sShoninSyainNo & listedSyainNo
                    Next

                    If sShoninSyainNo <> "" Then
                        sShoninSyainNo = "&sMeishiSyainNo=" & sShoninSyainNo
                    End If
                End If

                ' Builds JavaScript source text, not a URL. The quote opened before
                ' ./ApplyADM_Search.aspx closes at the Token parameter, so the browser appends
                ' document.frm.Token.value when the script runs.
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "window.open('./ApplyADM_Search.aspx"
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "?sOrgaID=" & Me._dc_loginADM("sOrgaID")
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "&loginSyainNo=" & Me._dc_loginADM("sSyainNo")
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & sShoninSyainNo
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "&sMode=A"
                ' approval=1 is sent only in "approval" mode; otherwise the parameter is empty.
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "&approval=" & IIf(Me.browserData("mode") = "approval", "1", "")
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "&Tokurei=" & bTokusai
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & "&Token='+document.frm.Token.value"
                selectShoninCHECKBUTTON = selectShoninCHECKBUTTON & ", '', '');"

                '承認者(sShoninSyainNo)が存在しない場合には申請を止める。顧客指定ならスルーする
                selectShoninCHECK = selectShoninCHECK & "var shoninSyainNo = document.frm.sShoninSyainNo.value.split("","").join("""");" & vbCrLf
                selectShoninCHECK = selectShoninCHECK & "if(shoninSyainNo == """"){" & vbCrLf
                selectShoninCHECK = selectShoninCHECK & "alert( """ & getMessage("ListMSD_PageBase_Msg_Alert001", selectShoninTitle) & """);" & vbCrLf
                selectShoninCHECK = selectShoninCHECK & "return; " & vbCrLf
                selectShoninCHECK = selectShoninCHECK & "}" & vbCrLf
                ' The radio layout replaces the default check. The name field is required only
                ' when the second radio is checked, or when reading the radios throws and the
                ' catch assumes the second one.
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then
                    selectShoninCHECK = ""
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "var ShohinCheck1;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "var ShohinCheck2;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "try{" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(3) & "ShoninCheck1=document.frm.ShoninCheck[0].cheked;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(3) & "ShoninCheck2=document.frm.ShoninCheck[1].checked;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "}" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "catch(e){" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(3) & "ShoninCheck1=false;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(3) & "ShoninCheck2=true;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "}" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "if(ShoninCheck2){" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(3) & "if(document.frm.sSelectShonin.value==""""){" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(4) & "alert(""" & getMessage("ListMSD_PageBase_Msg_Alert001", selectShoninTitle) & """);" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(4) & "return;" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(3) & "}" & vbCrLf
                    selectShoninCHECK = selectShoninCHECK & gTab(2) & "}" & vbCrLf
                End If

                ' With MYPlusHiyoFutan "ON", the earlier check is discarded. A new check is
                ' emitted only when lHiyoFutan is "2" or "3", and it applies only while the
                ' lHiyoFutan1 element is checked; any other lHiyoFutan leaves no check at all.
                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                    selectShoninCHECK = ""
                    If Me._dc_loginOGM(OGM.lHiyoFutan) = "2" Or Me._dc_loginOGM(OGM.lHiyoFutan) = "3" Then
                        selectShoninCHECK = selectShoninCHECK & "if( document.getElementById('lHiyoFutan1').checked ){" & vbCrLf
                        selectShoninCHECK = selectShoninCHECK & gTab(0) & "var shoninSyainNo = document.frm.sShoninSyainNo.value.split("","").join("""");" & vbCrLf
                        selectShoninCHECK = selectShoninCHECK & gTab(0) & "if(shoninSyainNo == """"){" & vbCrLf
                        selectShoninCHECK = selectShoninCHECK & gTab(1) & "alert( """ & getMessage("ListMSD_PageBase_Msg_Alert001", selectShoninTitle) & """);"
                        selectShoninCHECK = selectShoninCHECK & gTab(1) & "return; " & vbCrLf
                        selectShoninCHECK = selectShoninCHECK & gTab(0) & "}" & vbCrLf
                        selectShoninCHECK = selectShoninCHECK & "}" & vbCrLf
                    End If
                End If

            Else
                '承認者用
                selectShoninHTML = selectShoninHTML & gTab(4) & "<INPUT type=""hidden"" name=""sShoninSyainNo"" value=""" & HttpUtility.HtmlEncode(Me.browserData("sShoninSyainNo")) & """>"
            End If
            clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei)=" & clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei), Nothing)
        End If

        '承認者選択形式 = 選択機能...admに複数だったら消し込み
        If clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_CheckOrSearch).Equals("1") And
            (Me.dc_loginADM(ADM.iCompetence).Equals("3") Or Me.dc_loginADM(ADM.iCompetence).Equals("2") Or Me.dc_loginADM(ADM.iCompetence).Equals("1")) _
                    Then
            ' With SelectShonin_CheckOrSearch "1" and login competence 1 to 3, the box and check
            ' are blanked even if built above. The search-button script is kept.
            clsLog.Debug("承認者指定消し込み", Nothing)
            selectShoninHTML = ""
            selectShoninCHECK = ""
        End If

        '特例申請 = true...部長以上は承認者消し込み
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            ' The same blanking applies when the BELNEZA_TokureiShinsei setting is "1" and the
            ' login competence is 1 to 3.
            If (Me.dc_loginADM(ADM.iCompetence).Equals("1") Or Me.dc_loginADM(ADM.iCompetence).Equals("2") Or Me.dc_loginADM(ADM.iCompetence).Equals("3")) Then
                clsLog.Debug("TGS特例申請", Nothing)
                selectShoninHTML = ""
                selectShoninCHECK = ""
            End If
        End If

        ' All four placeholders are always set, even to empty strings, whether or not the box was
        ' built.
        Me.setReplace_Value("%SELECTSHONIN%", selectShoninHTML)
        Me.setReplace_Value("%SELECTSHONIN_2%", selectShoninHTML2)
        Me.setReplace_Value("%SELECTSHONINCHECKSCRIPT%", selectShoninCHECK)
        Me.setReplace_Value("%SELECTSHONINBUTTONSCRIPT%", selectShoninCHECKBUTTON)
    End Sub


    ''' <summary>
    ''' 配送タイプ出力文字列作成
    ''' </summary>
    Protected Sub make_HaisoType()
        ' Both delivery-type placeholders are always set to empty strings.
        Me.setReplace_Value("%HAISO_ON%", "")
        Me.setReplace_Value("%SELHAISOTYPE_ON%", "")
    End Sub

    ''' <summary>
    ''' オーダー番号
    ''' </summary>
    ''' <param name="dcMSD">値保持コレクション(MSD)</param>
    ''' <returns>入力HTML文字列</returns>
    Protected Function make_lMoskmNumHtml(ByVal dcMSD As Dictionary(Of String, String), ByVal index As Integer) As String
        '戻り値(入力文字列)
        Dim sRes As String = ""

        ' The output begins with an indent and a line break ahead of the select tag.
        sRes = sRes & gTab(2) & vbCrLf

        ' dbKGM is queried only on the first call for this page instance. Later calls for other
        ' indexes reuse the same rows from the login organization.
        If IsNothing(Me.dbKGM) Then
            '箱テーブル定義
            dbKGM = New clsDataTable(tableNameList.KGM, DBConnection)

            '----------------------------------------
            ' 各キーの設定
            '----------------------------------------
            Dim dc As New Dictionary(Of String, String)
            dc.Add(KGM.sOrgaID, Me._dc_loginOGM(OGM.sOrgaID))
            Dim order = ""
            ' With OrderNumNotSort "ON" rows are ordered by iSort; otherwise the order argument is
            ' an empty string.
            If clsSettingXML._dcXMLValue(ConfigKeys.OrderNumNotSort).Equals("ON") Then
                order = "iSort"
            End If
            dbKGM.DBSelect(dbKGM.createWhere(dc, False, True, True, False), order, "", Nothing, 0, True)

        End If

        '★キー変更の判定
        Dim sad As String = ""
        ' The current value comes from backBrowserData for this MSD field and index, and is
        ' matched as text against each lHakoNum.
        Dim sValue As String = backBrowserData(dcMSD, MSD.lMoskmNum, index)
        Dim sSelect As String = ""

        sRes = sRes & gTab(4) & "<select id=""lMoskmNum"" class=""form-control"" NAME=""lMoskmNum"" " & sad
        ' The change handler is attached only when SelectOrderNumOnChange is "ON".
        If clsSettingXML._dcXMLValue(ConfigKeys.SelectOrderNumOnChange).Equals("ON") Then
            sRes = sRes & " OnChange=""javascript:OnChangeOrderNum();"""
        End If
        sRes = sRes & " >" & vbCrLf

        ' With no rows, an empty select with only its opening and closing tags is returned.
        If dbKGM.TableValue.Rows.Count > 0 Then

            '★デフォルト選択の判定
            If clsSettingXML._dcXMLValue(ConfigKeys.DefaultOrderNum).Equals("ON") Then
                '編集->選択商品設定なし->デフォルト
                If sValue = "0" Then
                    ' The organization default replaces the value only in "approval" mode, when
                    ' DefaultOrderNum is "ON", the value is "0" and the default is not "0".
                    ' Example: value "0" with default "5" selects option 5.
                    If Me.browserData("mode") = "approval" AndAlso Not Me._dc_loginOGM(OGM.lDefaultOrderNum) = "0" Then
                        sValue = Me._dc_loginOGM(OGM.lDefaultOrderNum)
                    End If
                End If
            End If

            For Each dr As DataRow In dbKGM.TableValue.Rows

                ' Matching compares text, so "05" would not match a box number rendered as "5".
                ' Every row whose number equals the value gets "selected".
                If sValue.Equals(dr(KGM.lHakoNum).ToString) Then
                    sSelect = "selected"
                Else
                    sSelect = ""
                End If

                '明細1行分(箱番号)
                sRes = sRes & gTab(5) & "<OPTION VALUE=""" & dr(KGM.lHakoNum) &
                    """ " & sSelect & " >" & dr(KGM.lHakoNum) & "</OPTION>" & vbCrLf
            Next
        End If

        ' The select is always closed, even when no options were written.
        sRes = sRes & gTab(4) & "</select><!-- lMoskmNum Select End -->" & vbCrLf

        Return sRes
    End Function

End Class
