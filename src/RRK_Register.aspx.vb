Imports System.Data.OleDb
''' <summary>
''' Register page for RRK_EX rows. The posted hdnMode picks between adding delivery-fee records,
''' acceptance updates, delivery registration with mail, and a print-date update.
''' </summary>
Public Class RRK_Register
    Inherits BizCardWEB.Register_PageBase

    Public Overrides Sub result_initProc()
        set_PageDataProc("RRK_Search.aspx", CStr(IIf(Me.Item("backPage").Equals(""), "RRK_List.aspx", Me.Item("backPage"))), "%RRK_Master_Title%", "")
    End Sub
    Public Overrides Sub setTableName()
        tableName = RRK_EX.tableName
    End Sub
    ''' <summary>
    ''' Fills the master-page placeholders. When the list URL does not contain "list" in any letter
    ''' case, %CS% and %CE% become HTML comment markers, so template content between them is hidden.
    ''' %New_S% and %New_E% are always comment markers.
    ''' </summary>
    Public Overrides Sub set_PageDataProc(backUrlSearch As String, backUrlList As String, MenuTitle As String, Optional hiddenValue As String = "")
        clsLog.Debug("backUrlSearch : " & backUrlSearch, Nothing)
        clsLog.Debug("backUrlList : " & backUrlList, Nothing)
        clsLog.Debug("MenuTitle : " & MenuTitle, Nothing)

        'Master部の設定
        setReplace_Value("%backPage_search%", backUrlSearch)
        setReplace_Value("%back_URL_List%", backUrlList)
        setReplace_Value("%MENU_TITLE%", MenuTitle)

        'Master部の設定
        setOrgaID(Me.Item("sOrgaID"))
        sethiddenValue(hiddenValue)

        Dim commentStart As String = ""
        Dim commentEnd As String = ""

        If Not backUrlList.ToLower.Contains("list") Then
            commentStart = "<!-- "
            commentEnd = " -->"
        End If

        setReplace_Value("%CS%", commentStart)
        setReplace_Value("%CE%", commentEnd)
        setReplace_Value("%New_S%", "<!--")
        setReplace_Value("%New_E%", "-->")

    End Sub

    ''' <summary>
    ''' Each branch first reselects the rows named by the primary keys, then changes them. The
    ''' branch result is returned, except in acceptance mode, which redirects.
    ''' </summary>
    Protected Overrides Function register_MainProc() As Boolean
        '一覧画面から該当データを抽出する
        Dim where As String = dbPK2whereA(dbValue)
        Dim register_Success As Boolean = False

        Dim dbInsert As clsDataTable

        ' RegistDP adds one delivery-fee record per selected order, keyed by the order number with
        ' an "S" suffix.
        If Me.Item("hdnMode") = "RegistDP" Then
            '送料登録(レコード追加)
            clsLog.Debug("送料登録", Nothing)
            dbValue.DBSelect(where, "", "", Nothing, 0, True)

            dbInsert = New clsDataTable(RRK_EX.tableName, DBConnection)
            Dim sOrderNo As String
            For Each row As DataRow In dbValue.TableValue.Rows
                Dim row_Ins As DataRow
                sOrderNo = CStr(row(RRK_EX.sOrderNo))
                ' The suffix is added only once: "A100" becomes "A100S", while "A100S" stays as it
                ' is. An empty order number makes Substring throw.
                If Not (sOrderNo.Substring(sOrderNo.Length - 1, 1) = "S") Then
                    sOrderNo = sOrderNo & "S"
                End If
                '既に送料レコードが追加済みかをチェックする
                If dbValue.DBSelectCount("sOrderNo='" & sOrderNo.Replace("'", "''") & "'", True) > 0 Then
                    Dim deliveryPrice As Decimal
                    If Decimal.TryParse(Me.Item("sDeliveryPrice"), deliveryPrice) Then
                        dbValue.DBUpdate("lPrice=" & deliveryPrice.ToString(Globalization.CultureInfo.InvariantCulture), "sOrderNo='" & sOrderNo.Replace("'", "''") & "'")
                    End If
                Else
                    ' A new fee record copies the organisation, billing and date fields from the
                    ' source order, with quantity 1, the posted price, "SORYO" as the applicant
                    ' number and the delivery-record flag set to 1.
                    row_Ins = dbInsert.TableValue.NewRow
                    row_Ins(RRK_EX.sOrderNo) = sOrderNo
                    row_Ins(RRK_EX.sOrgaID) = row(RRK_EX.sOrgaID)
                    row_Ins(RRK_EX.sOrgaName) = row(RRK_EX.sOrgaName)
                    row_Ins(RRK_EX.dMoskmDate) = row(RRK_EX.dMoskmDate)
                    row_Ins(RRK_EX.dLastPrintDate) = row(RRK_EX.dLastPrintDate)
                    row_Ins(RRK_EX.lMoskmNum) = 1
                    row_Ins(RRK_EX.lPrice) = Me.Item("sDeliveryPrice")
                    row_Ins(RRK_EX.sSeikyuCode) = row(RRK_EX.sSeikyuCode)
                    row_Ins(RRK_EX.sSeikyuName) = row(RRK_EX.sSeikyuName)
                    row_Ins(RRK_EX.sShinseiSyainNo) = "SORYO"
                    row_Ins(RRK_EX.iDeliveryRecord) = 1
                    dbInsert.TableValue.Rows.Add(row_Ins)
                End If
            Next
            ' The result reflects only this insert call, not the price updates made in the loop.
            register_Success = dbInsert.DBInsert(Nothing)
        ElseIf Me.Item("hdnMode") = "acceptance" Then
            '検収処理
            clsLog.Debug("検収情報更新", Nothing)

            dbValue.DBSelect(where, "", "", Nothing, 0, True)

            Dim updData As String = String.Empty
            Dim dcOption As String = String.Empty
            Dim iAcceptance As String
            For Each row As DataRow In dbValue.TableValue.Rows
                ' A row is handled when its organisation matches the login organisation, or when
                ' the login organisation is "0".
                If row(RRK_EX.sOrgaID).Equals(_dc_loginOGM(OGM.sOrgaID)) Or _dc_loginOGM(OGM.sOrgaID).Equals("0") Then
                    If dcOption <> "" Then dcOption = dcOption & " OR "
                    ' Row numbers are OR-joined into one condition, e.g. "nRowNo='5' OR
                    ' nRowNo='7'", so a single update covers all rows that passed the check.
                    dcOption = dcOption & "nRowNo='" & row(RRK_EX.nRowNo) & "'"
                    iAcceptance = Me.Item(RRK_EX.iAcceptance)
                    updData = String.Empty
                    ' "1" records the acceptance: the employee number, the current time, and
                    ' 1990/01/01 as the cancel date. Any other value clears the employee, sets
                    ' 1990/01/01 as the acceptance date and stamps the cancel date.
                    ' iCancelAcceptance is always the opposite flag.
                    Select Case iAcceptance
                        Case "1"
                            '検収処理
                            updData = updData + "sAcceptanceSyainNo='" & _dc_loginADM(ADM.sSyainNo) & "' ,"
                            updData = updData + "dAcceptanceDate='" & Now.ToString() & "' ,"
                            updData = updData + "dCancelAcceptanceDate='1990/01/01 0:00:00' ,"
                        Case Else
                            '検収取消処理
                            updData = updData + "sAcceptanceSyainNo='' ,"
                            updData = updData + "dAcceptanceDate='1990/01/01 0:00:00' ,"
                            updData = updData + "dCancelAcceptanceDate='" & Now.ToString() & "' ,"
                    End Select
                    updData = updData + "iAcceptance='" & iAcceptance.Replace("'", "''") & "' ,"
                    updData = updData + "iCancelAcceptance='" & IIf(iAcceptance.Equals("1"), "0", "1") & "'"

                End If
            Next

            register_Success = dbValue.DBUpdate(updData, dcOption)
        ElseIf Me.Item("hdnMode") = "Nohin" Then
            '納品登録
            dbValue.DBSelect(where, "", "", Nothing, 0, True)

            For Each row As DataRow In dbValue.TableValue.Rows
                ' Delivery registration sets state 6, and mail is sent only if the update
                ' succeeded; the mail result then becomes the return value.
                row(RRK_EX.lState) = Integer.Parse(CStr(6L))
            Next

            register_Success = dbValue.DBUpdate("", False, Nothing, True, True)
            If register_Success Then
                register_Success = sendNohinNotificationMail()
            End If

        Else
            dbValue.DBSelect(where, "", "", Nothing, 0, True)
            For Each row As DataRow In dbValue.TableValue.Rows
                If row(RRK_EX.sOrgaID).Equals(_dc_loginOGM(OGM.sOrgaID)) Or _dc_loginOGM(OGM.sOrgaID).Equals("0") Then
                    ' The default mode copies the posted last print date. State 5 is set only when
                    ' LorsaraRRKStatus is not "1".
                    row(RRK_EX.dLastPrintDate) = Me.Item(RRK_EX.dLastPrintDate)
                    If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraRRKStatus).Equals("1") Then
                    Else
                        '発注完了
                        row(RRK_EX.lState) = Integer.Parse(CStr(5L))
                    End If
                End If
            Next
            register_Success = dbValue.DBUpdate("", False, Nothing, True, True)

        End If

        If Me.Item("hdnMode") = "acceptance" Then
            ' Response.Redirect with True ends the response, so acceptance mode never reaches the
            ' Return.
            Response.Redirect("RRK_List.aspx", True)

        End If

        Return register_Success
    End Function
    Protected Overrides Sub check_EditToken()

        'エラー時のリダイレクト先
        Dim backUrl As String = appName.Split(New Char() {CChar("_")})(0) & "_List.aspx"
        Try
            Dim isToken As Boolean = True

            clsLog.Debug("isToken : " & isToken, Nothing)

            If isToken Then


            Else
                Response.Redirect(clsWebCommon.SendErrPage("%Register_PageBase_Msg_Error003%", "", Nothing, Nothing, "", ""))
            End If
        Catch ex As Exception
            ' Any exception during the token check sends the user to the same error page as a
            ' failed check.
            Response.Redirect(clsWebCommon.SendErrPage("%Register_PageBase_Msg_Error003%", "", Nothing, Nothing, "", ""))

        End Try
    End Sub

    ''' <summary>
    ''' Sends one delivery notice per row that has an applicant employee number. It returns False if
    ''' any send fails, but still goes on with the remaining rows; in demo mode it sends nothing and
    ''' returns True.
    ''' </summary>
    Protected Function sendNohinNotificationMail() As Boolean
        Dim result As Boolean = False
        Dim syainNo As String
        If clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
            'DEMOモードの時、メール送信しない
            result = True
        Else
            Dim mail As New clsMailer()
            result = True
            Dim l_eMail As New List(Of String)
            Dim dicMail As New Dictionary(Of String, String)
            Dim dicAD As Dictionary(Of String, String)
            Dim db As New clsDataTable(ADM.tableName, DBConnection)
            Dim dcWhere As New Dictionary(Of String, String)

            For Each row As DataRow In dbValue.TableValue.Rows
                syainNo = CStr(row(RRK_EX.sShinseiSyainNo))
                If Not syainNo = "" Then
                    ' The recipient list is reset for each row, so every mail goes to exactly one
                    ' address.
                    l_eMail.Clear()
                    ' Addresses are cached per employee number, but only non-empty ones, so an
                    ' employee with no address is looked up again on later rows. The lookup
                    ' matches both the organisation and the employee number.
                    If Not dicMail.ContainsKey(syainNo) Then
                        'WHERE設定の読込
                        dcWhere.Clear()
                        dcWhere.Add(ADM.sOrgaID, CStr(row(RRK_EX.sOrgaID)))
                        dcWhere.Add(ADM.sSyainNo, syainNo)
                        db.DBSelect(db.createWhere(dcWhere, False, True, True, False), "", "", Nothing, 0, True)

                        If db.TableValue.Rows.Count > 0 Then
                            dicAD = db.getRow2dc(Nothing)
                            If Not dicAD(ADM.sEMail) = "" Then
                                l_eMail.Add(dicAD(ADM.sEMail))
                                dicMail.Add(syainNo, dicAD(ADM.sEMail))
                            End If
                        End If

                    Else
                        l_eMail.Add(dicMail(syainNo))
                    End If
                    If l_eMail.Count > 0 Then
                        '送信処理
                        Dim autoTitle As String = ""
                        Dim body As String = clsWebCommon.getMailTemplate("NohinNotification", stringResources, autoTitle)
                        body = body.Replace("%SHONIN%", row(RRK_EX.sApp_NameSei) & " " & row(RRK_EX.sApp_NameMei))
                        body = body.Replace("%APP%", row(RRK_EX.sNameSei) & " " & row(RRK_EX.sNameMei))
                        body = body.Replace("%ORGAID%", CStr(row(RRK_EX.sOrgaID)))
                        body = body.Replace("%SYAIN%", CStr(row(RRK_EX.sSyainNo)))
                        body = body.Replace("%MEISHINO%", CStr(row(RRK_EX.sMeishiNo)))
                        ' A paper mode of "1" selects the PrintSide1 text; any other value selects
                        ' PrintSide0.
                        body = body.Replace("%PRINTSIDE%", IIf(row(RRK_EX.lPAPR_MODE).ToString.Equals("1"), getMessage("Edit_str_PrintSide1"), getMessage("Edit_str_PrintSide0")))
                        body = body.Replace("%HAKO%", CStr(row(MSK.lMoskmNum)))
                        body = body.Replace("%BIKO%", CStr(row(MSK.sBikoHacchu)))
                        ' A failed send only clears the result; the loop goes on.
                        If Not mail.SendMail(l_eMail, autoTitle, body, "") Then result = False
                    End If
                End If
            Next
        End If

        Return result

    End Function

End Class
