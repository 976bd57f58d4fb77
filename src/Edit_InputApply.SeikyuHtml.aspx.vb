' Builds HTML fragments and client-side check script for the Edit_InputApply input page. Each
' method either returns a markup string or pushes values into %...% placeholders through
' setReplace_Value. Field values come from backBrowserData, which prefers values posted back by
' the browser (split per row by index) and falls back to a dictionary of stored values.
' make_SeikyuHtml and make_MelrevanHiyoCode are called with a row index and that dictionary, and
' the Seikyu rows are kept in dbSeikyu across calls. Most output is gated by flags in _dc_loginOGM
' and by settings read from clsSettingXML, and make_titleStr chooses the title and button wiring
' from those flags and the mode request value.
Imports log4net

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

    ''' <summary>
    ''' Returns one row's value for key. When Me.Item(key) is not empty it takes element index of
    ''' splitBrowseData(key); otherwise it reads dcMSD(key). A posted value wins only as a whole: if
    ''' the posted list is too short for index, the result is "" and dcMSD is not consulted.
    ''' Example: three posted values and index 3 give "", since Count 3 is not greater than 3. A key
    ''' missing from both sources also yields "".
    ''' </summary>
    Protected Function backBrowserData(ByVal dcMSD As Dictionary(Of String, String), ByVal key As String, Optional ByVal index As Integer = 0)
        Dim ret As Object = ""

        If Not Me.Item(key).Equals("") Then
            If splitBrowseData(key).Count > index Then
                ret = splitBrowseData(key)(index)
            End If
        Else
            If dcMSD.Keys.Contains(key) Then
                ret = dcMSD(key)
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Same posted-value lookup as the overload above but with no stored fallback. A key that is
    ''' empty in the request, or a posted list with no element at index, returns "".
    ''' </summary>
    Protected Function backBrowserData(ByVal key As String, Optional ByVal index As Integer = 0)
        Dim ret As Object = ""

        If Not Me.Item(key).Equals("") Then
            If splitBrowseData(key).Count > index Then
                ret = splitBrowseData(key)(index)
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns the Seikyu block for row index, or "" when _dc_loginOGM(OGM.iSeikyu) is not "1".
    ''' When the brimelixEditInput setting equals the organisation ID it emits a free-text name box.
    ''' Otherwise it emits a select built from the rows of dbSeikyu, marking the option that matches
    ''' the posted or stored sSeikyuCode. An empty list redirects to the error page instead of
    ''' returning markup.
    ''' </summary>
    Protected Function make_SeikyuHtml(ByVal index As Integer, ByVal dcMSD As Dictionary(Of String, String)) As String
        Dim retStr As String = ""

        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            ' This comparison with the organisation ID is an exact string match, unlike the
            ' comma-separated ID lists checked further down, which ignore case.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then

                retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
                retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Seikyu%</label>" & vbCrLf
                retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                retStr += (New clsWebCommon).gTab(4) & "<input type=""hidden"" name=""sSeikyuCode"" value="""">" & vbCrLf
                ' In the text-entry variant only sSeikyuName_text carries a value, HTML-encoded
                ' from the posted or stored sSeikyuName for this row. The hidden sSeikyuCode and
                ' sSeikyuName fields are written with empty values.
                retStr += (New clsWebCommon).gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""100"" size=""50"" name=""sSeikyuName_text"" value=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sSeikyuName, index)) & """>" & vbCrLf
                retStr += (New clsWebCommon).gTab(4) & "<input type=""hidden"" name=""sSeikyuName"" value="""">" & vbCrLf
                retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
                retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf
            Else

                retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
                retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Seikyu%</label>" & vbCrLf
                retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-8"">" & vbCrLf

                ' With SAPUserSelectMode ON, the select gets a data-id carrying the row index and
                ' an onchange calling changeSeikyu(index), so client script can tell rows apart.
                ' Example: index 2 yields data-id "sSeikyuCode2" and changeSeikyu(2).
                If dc_loginOGM(OGM.iSeikyu).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                    '20151204対応
                    retStr += (New clsWebCommon).gTab(4) & "<select id=""radius"" class=""form-control"" data-id=""sSeikyuCode" & index & """ NAME=""sSeikyuCode"" onchange=""JavaScript:changeSeikyu(" & index & ");"">" & vbCrLf
                Else
                    retStr += (New clsWebCommon).gTab(4) & "<select id=""radius"" class=""form-control"" NAME=""sSeikyuCode"">" & vbCrLf
                End If

                Dim dc As Dictionary(Of String, String)
                Dim RET_sKey As List(Of String)

                ' The list is loaded once per page object and reused for every index, so all rows
                ' share one query and one list filtered by _dc_loginOGM(OGM.sOrgaID).
                If IsNothing(dbSeikyu) Then
                    '2021.05.25
                    dbSeikyu = New clsDataTable(tableNameList.tblSeikyu, Me.DBConnection)
                    dc = New Dictionary(Of String, String)
                    dc.Add(tblSeikyu.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    ' Rows are ordered by sOrgaID, lSort, sSeikyuCode, so the options appear in
                    ' lSort order and then by code within the organisation.
                    dbSeikyu.DBSelect(dbSeikyu.createWhere(dc, False, True, True, False), "sOrgaID,lSort,sSeikyuCode", "", RET_sKey, 0, True)
                End If


                ' With no rows, the method logs and redirects to the error page, which leads back
                ' to MenuOrderSystem.aspx. Response.Redirect with only a URL ends the response, so
                ' the partly built select is never returned.
                If dbSeikyu.TableValue.Rows.Count = 0 Then
                    '請求先未登録
                    clsLog.Debug("請求先未登録", Nothing)
                    Response.Redirect(clsWebCommon.SendErrPage("%Edit_InputApply_Msg_Error002%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
                Else

                    '2019.11.18
                    If clsSettingXML._dcXMLValue(ConfigKeys.seikyuCodeUnselected).Equals("ON") Then
                        retStr += (New clsWebCommon).gTab(5) & "<OPTION VALUE="""">-----</OPTION>" & vbCrLf
                    Else
                        '特定の企業で必須機能
                        If clsSettingXML._dcXMLValue(ConfigKeys.seikyuCodeUnselected) <> "" Then
                            Dim strOGM() As String = clsSettingXML._dcXMLValue(ConfigKeys.seikyuCodeUnselected).Split(",")
                            For Each ogmVal As String In strOGM
                                ' This compares with the login organisation, not
                                ' _dc_loginOGM(OGM.sOrgaID) used for the query. An ID listed twice adds
                                ' the blank option twice.
                                If ogmVal.ToLower = Me.dc_loginOGM(OGM.sOrgaID).ToLower Then
                                    retStr += (New clsWebCommon).gTab(5) & "<OPTION VALUE="""">-----</OPTION>" & vbCrLf
                                End If
                            Next
                        End If
                    End If


                    Dim selected As String
                    ' seikyuCode is this row's posted code, or the stored one when nothing was
                    ' posted. Each table row's sSeikyuCode is compared with it to mark the
                    ' selected option.
                    Dim seikyuCode As String = backBrowserData(dcMSD, MSD.sSeikyuCode, index)
                    Dim selectCode As String

                    'Avex会計拡張用対応 2015/10/14
                    selectCode = ""
                    ' With Solnero_ADMExpansion set to "1", selection is driven by the login
                    ' user's ADM.sJigyosho value instead. Inside the loop that value is matched
                    ' against each row's sSeikyuName, not its code, and the code match is
                    ' discarded.
                    If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion).Equals("1") Then selectCode = Me._dc_loginADM(ADM.sJigyosho) '事業所

                    Dim canSelect As Boolean
                    For Each row As DataRow In dbSeikyu.TableValue.Rows
                        ' selected is reset for each row, so only rows that pass the current match
                        ' carry the attribute.
                        selected = ""
                        If row.Item(tblSeikyu.sSeikyuCode).Equals(seikyuCode) Then selected = " selected "

                        'Avex会計拡張用対応 2015/10/14
                        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion).Equals("1") Then
                            selected = ""
                            If row.Item(tblSeikyu.sSeikyuName).Equals(selectCode) Then selected = " selected "
                        End If

                        ' In approval mode the clearing step below is skipped, so a posted or
                        ' stored code stays selected.
                        If Me.Item("mode") = "approval" Then

                        Else
                            ' When canSelect ends up true, the request carries no sSeikyuCode and
                            ' dcMSD has one, the selection is dropped. The browser then falls back
                            ' to the first option, which is the blank one if it was added.
                            ' EditInputApply_seikyuCodeClear is read like seikyuCodeUnselected:
                            ' "ON" applies to everyone, otherwise it is a comma list of
                            ' organisation IDs compared case-insensitively.
                            canSelect = False

                            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_seikyuCodeClear).Equals("ON") Then
                                canSelect = True
                            Else
                                '特定の企業で必須機能
                                If (clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_seikyuCodeClear) <> "") Then
                                    Dim strOGM() As String = clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_seikyuCodeClear).Split(",")

                                    For Each ogmVal As String In strOGM
                                        If (ogmVal.ToLower = dc_loginOGM(OGM.sOrgaID).ToLower) Then
                                            canSelect = True
                                        End If
                                    Next
                                End If
                            End If

                            If canSelect Then
                                ' Example: on first display with nothing posted and a stored code
                                ' "A01", the "A01" row was marked selected above, but this branch
                                ' clears it. After a postback that includes sSeikyuCode, Me.Item
                                ' is not empty and the posted choice is kept.
                                If Me.Item(MSD.sSeikyuCode).Equals("") Then
                                    If dcMSD.Keys.Contains(MSD.sSeikyuCode) Then
                                        selected = ""
                                    End If
                                End If
                            End If
                        End If

                        ' The code and the name both come from the table and are HTML-encoded
                        ' before being placed into the option's value and text.
                        retStr += (New clsWebCommon).gTab(5) & "<OPTION VALUE=""" & System.Web.HttpUtility.HtmlEncode(row.Item(tblSeikyu.sSeikyuCode)) & """" & selected & ">" & System.Web.HttpUtility.HtmlEncode(row.Item(tblSeikyu.sSeikyuName)) & "</OPTION>" & vbCrLf
                    Next

                    ' These closing tags are written only on the non-empty-list path; the redirect
                    ' path never reaches them.
                    retStr += (New clsWebCommon).gTab(4) & "</select>" & vbCrLf
                    retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
                    retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf
                End If
            End If

        End If

        Return retStr
    End Function

    '往復判定用ラベル出力
    Protected Function make_MelrevanHiyoCode(ByVal index As Integer, ByVal dcMSD As Dictionary(Of String, String)) As String

        ' When _dc_loginOGM(OGM.iHiyoCode) is "1", builds four per-row inputs and a read-only
        ' account code. Whatever the flag, %HIYOCODECHECKSCRIPT% is set at the end: to the
        ' matching validation script when the flag is on, or to "" when it is off.
        Dim retStr As String = ""
        Dim Modify As String = ""

        If _dc_loginOGM(OGM.iHiyoCode).Equals("1") Then
            Dim inputVal As String
            Dim flg As Boolean

            ' flg is computed once from whether the browser data holds sBumonCode, and it picks
            ' the source for all four fields: posted values split by index, or dcMSD entries. With
            ' flg False, dcMSD must contain sBumonCode, sTantouNo, sKanriCode and sKakariCode,
            ' because the Dictionary indexer throws KeyNotFoundException for a missing key.
            If browserData.Keys.Contains("sBumonCode") Then
                flg = True
            Else
                flg = False
            End If
            '部門コード
            If flg Then
                inputVal = System.Web.HttpUtility.HtmlEncode(backBrowserData("sBumonCode", index))
            Else
                inputVal = System.Web.HttpUtility.HtmlEncode(dcMSD("sBumonCode"))
            End If

            retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">部門コード</label>" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-2"">" & vbCrLf
            ' MAXLENGTH 4 caps typing at four characters, in line with the 3-or-4 length rule in
            ' the script below. The other inputs are capped at 5, 6 and 2.
            retStr += (New clsWebCommon).gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""4"" SIZE=""40"" NAME=""sBumonCode"" VALUE=""" & inputVal & """>"
            retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
            retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf


            '勘定科目コード
            retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">勘定科目コード</label>" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-2 read-only"">" & vbCrLf

            ' The account code is a fixed literal written as read-only text with no form field, so
            ' it is not posted with the form.
            retStr += (New clsWebCommon).gTab(4) & "9906501200"

            retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
            retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf



            '担当者No
            If flg Then
                inputVal = System.Web.HttpUtility.HtmlEncode(backBrowserData("sTantouNo", index))
            Else
                inputVal = System.Web.HttpUtility.HtmlEncode(dcMSD("sTantouNo"))
            End If

            retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">担当者No</label>" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-2"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""5"" SIZE=""40"" NAME=""sTantouNo"" VALUE=""" & inputVal & """>"
            retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
            retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf

            '管理コード
            If flg Then
                inputVal = System.Web.HttpUtility.HtmlEncode(backBrowserData("sKanriCode", index))
            Else
                inputVal = System.Web.HttpUtility.HtmlEncode(dcMSD("sKanriCode"))
            End If
            retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">管理コード</label>" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-2"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""6"" SIZE=""40"" NAME=""sKanriCode"" VALUE=""" & inputVal & """>"
            retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
            retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf

            '係コード
            If flg Then
                inputVal = System.Web.HttpUtility.HtmlEncode(backBrowserData("sKakariCode", index))
            Else
                inputVal = System.Web.HttpUtility.HtmlEncode(dcMSD("sKakariCode"))
            End If
            retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">係コード</label>" & vbCrLf
            retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-2"">" & vbCrLf
            retStr += (New clsWebCommon).gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""2"" SIZE=""40"" NAME=""sKakariCode"" VALUE=""" & inputVal & """>"
            retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
            retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf


            '枝番修正
            Modify = Modify & (New clsWebCommon).gTab(2) & "if (arrFlg) {" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf

            ' sBumonCode is required, must be 3 or 4 bytes long as counted by bytelength, and must
            ' pass CheckStringRegExp with [0-9A-Z]. Both checks run, so one value can add two
            ' messages.
            Modify = Modify & (New clsWebCommon).gTab(4) & "if (document.frm.sBumonCode[i].value == """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""部門コードが入力されていません。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "} else {" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "if (bytelength(document.frm.sBumonCode[i].value) != 3 && bytelength(document.frm.sBumonCode[i].value) != 4 ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""部門コードは半角3文字または4文字で入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sBumonCode[i].value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""部門コードは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf

            ' sTantouNo and sKakariCode are optional and checked only when non-empty; when given,
            ' sTantouNo must be exactly 5 bytes. sKanriCode is required but gets only the
            ' character check, with no length rule here.
            Modify = Modify & (New clsWebCommon).gTab(4) & "if (document.frm.sTantouNo[i].value != """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "if (bytelength(document.frm.sTantouNo[i].value) != 5 ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""担当者Noは半角5文字で入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sTantouNo[i].value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""担当者Noは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(4) & "if (document.frm.sKanriCode[i].value == """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""管理コードが入力されていません。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "} else {" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sKanriCode[i].value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""管理コードは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(4) & "if (document.frm.sKakariCode[i].value != """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sKakariCode[i].value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""係コードは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(3) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(2) & "}else{" & vbCrLf

            ' The single-row branch applies the same rules as the loop, without the row-number
            ' prefix.
            Modify = Modify & (New clsWebCommon).gTab(3) & "if (document.frm.sBumonCode.value == """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "sErrMsg += ""\n"" + ""部門コードが入力されていません。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "} else {" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "if (bytelength(document.frm.sBumonCode.value) != 3 && bytelength(document.frm.sBumonCode.value) != 4 ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" + ""部門コードは半角3文字または4文字で入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sBumonCode.value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" + ""部門コードは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(3) & "if (document.frm.sTantouNo.value != """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "if (bytelength(document.frm.sTantouNo.value) != 5 ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" + ""担当者Noは半角5文字で入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sTantouNo.value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" + ""担当者Noは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(3) & "if (document.frm.sKanriCode.value == """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "sErrMsg += ""\n"" + ""管理コードが入力されていません。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "} else {" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sKanriCode.value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" + ""管理コードは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(3) & "if (document.frm.sKakariCode.value != """"){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "if ( CheckStringRegExp('[0-9A-Z]',document.frm.sKakariCode.value) == false ){" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(5) & "sErrMsg += ""\n"" + ""係コードは半角数字または大文字アルファベットで入力してください。"";" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(4) & "}" & vbCrLf
            Modify = Modify & (New clsWebCommon).gTab(3) & "}" & vbCrLf

            Modify = Modify & (New clsWebCommon).gTab(2) & "}" & vbCrLf

        End If

        ' This runs even when the flag is off, so the placeholder is replaced with an empty script
        ' rather than left in the page.
        Me.setReplace_Value("%HIYOCODECHECKSCRIPT%", Modify)

        Return retStr
    End Function


    ''' <summary>
    ''' Returns a read-only date block for row index. The date comes from
    ''' clsWebCommon.make_ScheduleHassoDate, given the login data, the current time and haisoType,
    ''' and is formatted with clsWebCommon.dateFormat. The id "shimeDateLabel_" plus index lets rows
    ''' be addressed separately; index 0 gives shimeDateLabel_0.
    ''' </summary>
    Protected Function make_ShimeDateHtml(ByVal haisoType As Integer, ByVal index As Integer) As String
        Dim retStr As String = ""

        retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
        retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_DeliveryDate%</label>" & vbCrLf
        retStr += (New clsWebCommon).gTab(3) & "<div id=""shimeDateLabel_" & index & """ class=""col-md-5 read-only"">" & vbCrLf
        ' Date.Now is read at render time, so the shown date can differ between two requests for
        ' the same row.
        retStr += Format(clsWebCommon.make_ScheduleHassoDate(Me.dc_loginADM, Me.dc_loginOGM, Date.Now, haisoType, Nothing, Me.DBConnection), clsWebCommon.dateFormat)
        retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
        retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf

        Return retStr
    End Function

    ''' <summary>
    ''' Returns a fixed price block holding an empty div of class Price; no price value is written
    ''' on the server.
    ''' </summary>
    Protected Function make_kakaku() As String
        Dim retStr As String = ""

        retStr += (New clsWebCommon).gTab(2) & "<div class=""form-group"">" & vbCrLf
        retStr += (New clsWebCommon).gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Price%</label>" & vbCrLf
        retStr += (New clsWebCommon).gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf
        retStr += (New clsWebCommon).gTab(3) & "<div class=""Price""></div>" & vbCrLf
        retStr += (New clsWebCommon).gTab(3) & "</div>" & vbCrLf
        retStr += (New clsWebCommon).gTab(2) & "</div>" & vbCrLf
        Return retStr
    End Function

    ''' <summary>
    ''' Sets the title, info, button and help placeholders of the page through setReplace_Value and
    ''' returns nothing. Each branch assigns every title variable, so all eight placeholders always
    ''' get a value.
    ''' </summary>
    Protected Sub make_titleStr()

        Dim TOP_TITLE As String = ""
        Dim DIRECT_TITLE As String = ""
        Dim DIRECT_INFOA As String = ""
        Dim DIRECT_INFOB As String = ""
        Dim DIRECT_SUBTITLE As String = ""
        Dim DIRECT_BUTTON As String = ""
        Dim DIRECT_BUTTON_ID As String = ""
        Dim DIRECT_BUTTON_PROC As String = ""

        Dim HELPMSG As String

        Dim flgDirect As Boolean = False

        ' In VB, And binds tighter than Or, so flgDirect is true when iDirectOrder is "2", or when
        ' it is "1" and ADM.iCompetence is "0". Example: iDirectOrder "1" with iCompetence "1"
        ' falls through to the mode-based choice.
        If _dc_loginOGM(OGM.iDirectOrder).Equals("2") Or _dc_loginOGM(OGM.iDirectOrder).Equals("1") And Me._dc_loginADM(ADM.iCompetence).Equals("0") Then
            flgDirect = True
        End If

        ' The direct branch ignores the mode request value. Only the other branch reads it:
        ' "approval" is matched exactly, and any other value, including empty, selects the normal
        ' apply texts.
        If flgDirect Then
            '直接発注
            clsLog.Debug("直接発注モードで遷移", Nothing)
            'direct/shohin/input/shohin_input （Edit_InputApply.aspx）
            TOP_TITLE = "%Edit_InputApply_Title2%"

            'BOXタイトル
            DIRECT_TITLE = "%Edit_InputApply_DirectTitle2%"

            DIRECT_INFOA = "%Edit_InputApply_DirectInfo0012%"
            DIRECT_INFOB = "%Edit_InputApply_DirectButtonTitle2%"

            'サブタイトル
            DIRECT_SUBTITLE = "%Edit_InputApply_DirectSubTitle2%"

            DIRECT_BUTTON = "%Edit_InputApply_DirectButtonTitle2%"
            ' The button ID and the ApplyProc argument differ per branch, so the three paths send
            ' 'order', 'approval' or 'apply' to the client handler.
            DIRECT_BUTTON_ID = "btnConfirmOrder"
            DIRECT_BUTTON_PROC = "ApplyProc('order')"
        Else
            'WEB申請や承認からの遷移
            clsLog.Debug("mode : " & Me.Item("mode"), Nothing)
            Select Case Me.Item("mode")
                Case "approval"
                    '承認発注
                    clsLog.Debug("承認発注モードで遷移", Nothing)
                    TOP_TITLE = "%Edit_InputApply_Title1%"
                    DIRECT_TITLE = "%Edit_InputApply_DirectTitle%"
                    DIRECT_INFOA = "%Edit_InputApply_DirectInfo001%"
                    DIRECT_INFOB = "%Edit_InputApply_DirectButtonTitle%"
                    DIRECT_SUBTITLE = "%Edit_InputApply_DirectSubTitle%"
                    DIRECT_BUTTON = "%Edit_InputApply_DirectButtonTitle%"
                    DIRECT_BUTTON_ID = "btnChange"
                    DIRECT_BUTTON_PROC = "ApplyProc('approval')"

                Case Else
                    '通常の申請
                    clsLog.Debug("通常申請モードで遷移", Nothing)
                    TOP_TITLE = "%Edit_InputApply_Title%"
                    DIRECT_TITLE = "%Edit_InputApply_DirectTitle1%"
                    DIRECT_INFOA = "%Edit_InputApply_DirectInfo0011%"
                    DIRECT_INFOB = "%Edit_InputApply_DirectButtonTitle1%"
                    DIRECT_SUBTITLE = "%Edit_InputApply_DirectSubTitle1%"
                    DIRECT_BUTTON = "%Edit_InputApply_DirectButtonTitle1%"
                    DIRECT_BUTTON_ID = "btnApply"
                    DIRECT_BUTTON_PROC = "ApplyProc('apply')"
            End Select
        End If

        ' The values set here are %...% tokens rather than display text.
        Me.setReplace_Value("%TOP_TITLE%", TOP_TITLE)
        Me.setReplace_Value("%DIRECT_TITLE%", DIRECT_TITLE)
        Me.setReplace_Value("%DIRECT_INFOA%", DIRECT_INFOA)
        Me.setReplace_Value("%DIRECT_INFOB%", DIRECT_INFOB)
        Me.setReplace_Value("%DIRECT_SUBTITLE%", DIRECT_SUBTITLE)
        Me.setReplace_Value("%DIRECT_BUTTON%", DIRECT_BUTTON)
        Me.setReplace_Value("%DIRECT_BUTTON_ID%", DIRECT_BUTTON_ID)
        Me.setReplace_Value("%DIRECT_BUTTON_PROC%", DIRECT_BUTTON_PROC)

        'ヘルプ
        HELPMSG = ""

        ' Proc_Mode "D" selects the HelpMsgToList token; any other value, including empty, selects
        ' HelpMsgToEdit.
        Select Case Me.Item("Proc_Mode")
            Case "D"
                HELPMSG += "%Edit_InputApply_HelpMsgToList%"
            Case Else
                HELPMSG += "%Edit_InputApply_HelpMsgToEdit%"
        End Select
        Me.setReplace_Value("%HELPMSG%", HELPMSG)

        ' Proc_Mode and mode come from the request and are HTML-encoded before being written back
        ' into the page, unlike the fixed token values above.
        Me.setReplace_Value("%Proc_Mode%", System.Web.HttpUtility.HtmlEncode(Me.Item("Proc_Mode")))
        Me.setReplace_Value("%mode%", System.Web.HttpUtility.HtmlEncode(Me.Item("mode")))

    End Sub

End Class
