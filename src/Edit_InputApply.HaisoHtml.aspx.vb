' Builds the delivery-destination part of the order-input form for the row given by index and
' returns it as an HTML string. It also sets three page placeholders through setReplace_Value:
' %HaisoJS%, %YubinBangoJS% and %HAISO_VALUE_INPUT%. There are three paths. The first applies when
' the login organization has the delivery feature on. It may blank saved delivery fields in dcMSD,
' loads the organization's delivery master into the shared dbHaiso field on first use, and renders
' a selector followed by per-field inputs chosen by settings. The second is a single manual name
' input with client-side validation. The third adds no HTML. dcMSD is changed in place, so the
' caller sees any fields blanked here.
Option Explicit On
Imports System.Web
Imports System.Web.UI
Imports BizCardC
Imports System.Net.Mail
Imports System.Collections.Generic
Imports Ionic.Zip
Imports System.Linq

Partial Public Class Edit_InputApply : Inherits Edit_PageBase

    '*****************************************************************************************
    '* 配送セレクターHtml作成
    '* 
    '* @param   index              行index　
    '* @param   dcMSD              発注テーブル値
    '* 
    '* @returns HAISO HTML
    '*****************************************************************************************
    Protected Function make_HaisoHtml(ByVal index As Integer, ByVal dcMSD As Dictionary(Of String, String)) As String

        ' Accumulates the returned markup. It stays empty when neither the delivery feature nor
        ' manual location input is enabled.
        Dim HtmlWK As String = ""

        ' Later read-only tests use String.Contains on this whole setting string, so each test is
        ' a substring match rather than a match against separate list items. Name fields are
        ' tested as "sHaisoName" and "sHaisoSendName". The postal code, address and phone fields
        ' are tested by master column names such as "sYubin", "sAdd1" and "sTel".
        Dim readonly_column As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoReadOnly_Column)
        ' Client script text that ends up in %HAISO_VALUE_INPUT%. It is emptied at the end when
        ' the approval-select setting is "1".
        Dim sJSHaisoClick As String = ""

        ' A value of "1" in the login organization data enables the delivery branch. Any other
        ' value falls through to the manual-input check or to the empty path.
        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
            'codeを半角英数字にする仕様のため、クリアフラグを立てる
            Dim sClearHaisoCode As Boolean = False

            ' Approval mode never clears saved delivery data. The flag stays False whatever the
            ' clear setting holds.
            If Me("mode") = "approval" Then
            Else
                ' The clear setting either applies to every organization ("ON") or lists
                ' organization IDs. An empty value disables clearing.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_HaisoCodeClear).Equals("ON") Then
                    sClearHaisoCode = True
                ElseIf clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_HaisoCodeClear) <> "" Then
                    ' IDs are compared case-insensitively but are not trimmed. For example,
                    ' "AAA,bbb" clears for login organization "BBB", while "AAA, BBB" does not,
                    ' because the item becomes " BBB".
                    Dim strOrgas() As String = clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_HaisoCodeClear).Split(","c)
                    For Each strOrgaID In strOrgas
                        If strOrgaID.ToLower = dc_loginOGM(OGM.sOrgaID).ToLower Then
                            sClearHaisoCode = True
                            Exit For
                        End If
                    Next
                End If
            End If

            'codeを半角英数字にする仕様のため、クリアフラグを立てる
            If sClearHaisoCode Then

                ' Clearing only happens when the page's own sHaisoCode value is empty, so a code
                ' already present there keeps the saved fields intact.
                If Me(MSD.sHaisoCode).Equals("") Then
                    ' Each field is blanked only if its key exists, so a dcMSD without some
                    ' delivery keys does not fail here.
                    If dcMSD.Keys.Contains(MSD.sHaisoCode) Then dcMSD(MSD.sHaisoCode) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoName) Then dcMSD(MSD.sHaisoName) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoSendName) Then dcMSD(MSD.sHaisoSendName) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoYubin) Then dcMSD(MSD.sHaisoYubin) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoAdd1) Then dcMSD(MSD.sHaisoAdd1) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoAdd2) Then dcMSD(MSD.sHaisoAdd2) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoAdd3) Then dcMSD(MSD.sHaisoAdd3) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoContact) Then dcMSD(MSD.sHaisoContact) = ""
                End If
            End If

            ' Loads a per-organization script from a folder named by the organization ID. The
            ' timestamp query string, down to fractions of a second, gives each render a new URL
            ' so browsers fetch the file instead of reusing a cached copy.
            setReplace_Value("%HaisoJS%", "<script src=""../js/" & _dc_loginOGM(OGM.sOrgaID) & "/" & _dc_loginOGM(OGM.sOrgaID) & "_Haiso.js?" & Format(Now, "yyyyMMddHHmmssfffff") & """></script>")

            ''ヒアリング（配送機能有、発注時選択がなしの場合選択肢を表示しない）
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then

                ' When the configured organization ID equals the login organization, only a
                ' free-text name box is shown. Every other delivery field, including selHaiso and
                ' sHaisoCode, is an empty hidden input, and the delivery master is not queried on
                ' this path.
                HtmlWK += gTab(2) & "<div class=""form-group"">" & vbCrLf
                HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Haiso%</label>" & vbCrLf
                HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                ' The hidden selHaiso and sHaisoCode replace the selector that the other path
                ' renders, so the same field names are still posted.
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""selHaiso"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoCode"" value="""">" & vbCrLf
                ' The name box is pre-filled from backBrowserData for this row and HTML-encoded,
                ' so quotes or angle brackets in a saved name cannot break the attribute.
                HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""100"" size=""50"" name=""sHaisoName_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoName, index)) & """>" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoName"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoSendName"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoYubin"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd1"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd2"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd3"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoContact"" value="""">" & vbCrLf

                ' Empty hidden _text fields are emitted alongside the value fields. The copy
                ' script built below looks for sHaisoAdd3_text, and it finds this hidden one on
                ' this path.
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoSendName_text"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoYubin_text"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd1_text"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd2_text"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd3_text"" value="""">" & vbCrLf
                HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoContact_text"" value="""">" & vbCrLf

                HtmlWK += gTab(3) & "</div>" & vbCrLf
                HtmlWK += gTab(2) & "</div>" & vbCrLf
            Else

                '------------------------------------------------------------------------
                '2020/9/9 追加
                '------------------------------------------------------------------------
                If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                    ' The delivery-type selector is optional and rendered above the destination
                    ' selector. Its items are "|"-separated "value,label" pairs.
                    Dim Norrarix_DeliveryTypes As String = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelectType)
                    Dim aryDeliveryType() As String = Norrarix_DeliveryTypes.Split("|"c)
                    Dim aryItemKeyValue() As String
                    ' The saved delivery type for this row is compared as a string with each
                    ' option value to decide which option is marked selected.
                    Dim deliveryType As String = CStr(backBrowserData(dcMSD, MSD.lDeliveryType, index))
                    Dim selectedType As String = ""

                    HtmlWK += gTab(2) & "<div class=""form-group"">" & vbCrLf
                    HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%Haiso_Norrarix_DeliveryType%</label>" & vbCrLf
                    HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                    ' The change handler receives the row index and true. The handler itself comes
                    ' from client script outside this method.
                    HtmlWK += gTab(4) & "<select id=""lDeliveryType"" class=""form-control"" NAME=""lDeliveryType"" onchange=""HaisoTypeChange(" & index.ToString & ",true);"">" & vbCrLf
                    For i As Integer = 0 To aryDeliveryType.Count - 1
                        ' Each item in NorrarixHaisoSelectType must contain a comma, or reading
                        ' index 1 fails. This includes the single empty item produced by an empty
                        ' setting. The value is the text before the first comma and the label the
                        ' text after it; anything after a second comma is dropped. For example,
                        ' "1,X|2,Y" gives two options, and the one with value "1" is selected when
                        ' the saved type is "1".
                        aryItemKeyValue = aryDeliveryType(i).Split(","c)
                        ' Reset on every pass so that only options matching the saved type carry
                        ' the attribute. If none match, no option is marked and the browser shows
                        ' the first one.
                        selectedType = ""
                        If aryItemKeyValue(0) = deliveryType Then
                            selectedType = " selected"
                        End If
                        HtmlWK += gTab(5) & "<OPTION VALUE=""" & aryItemKeyValue(0) & """" & selectedType & ">" & aryItemKeyValue(1) & "</OPTION>" & vbCrLf
                    Next
                    HtmlWK += gTab(4) & "</select>" & vbCrLf
                    HtmlWK += gTab(3) & "</div>" & vbCrLf
                    HtmlWK += gTab(2) & "</div>" & vbCrLf

                End If
                '2020/9/9 終了
                '------------------------------------------------------------------------

                '配送対応機能有
                HtmlWK += gTab(2) & "<div class=""form-group selecthaiso"">" & vbCrLf
                ' When the print setting is "ON", the labels change to area, shop number,
                ' department and group wording, and the third address line is not rendered at all.
                If clsSettingXML._dcXMLValue(ConfigKeys.SouhuNohinPrint).Equals("ON") Then
                    HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%areaName%</label>" & vbCrLf
                Else
                    HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelselhaiso"">%Edit_str_Haiso%</label>" & vbCrLf
                End If

                HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf

                ' The filter box and its remarks placeholder are emitted only when the filter
                ' setting is "ON". Nothing in this method reads txtHaiso.
                If clsSettingXML._dcXMLValue(ConfigKeys.HaisoFilter).Equals("ON") Then
                    HtmlWK += gTab(4) & "<div style=""margin-bottom: 15px;"">" & vbCrLf
                    HtmlWK += gTab(5) & "%Filter%" & vbCrLf
                    HtmlWK += gTab(5) & "<input type=""text"" id=""txtHaiso"" class=""form-control"" style=""width:300px;"">" & vbCrLf
                    HtmlWK += gTab(5) & "<br>" & vbCrLf
                    HtmlWK += gTab(5) & "%Filter_Remarks%" & vbCrLf
                    HtmlWK += gTab(4) & "</div>" & vbCrLf
                End If

                ' The selector posts as selHaiso and calls HaisoChange with this row's index on
                ' change.
                HtmlWK += gTab(4) & "<select id=""selHaiso"" class=""form-control"" NAME=""selHaiso"" onchange=""HaisoChange(" & index.ToString & ");"">" & vbCrLf
                ' The leading blank option has an empty value, so submitting without choosing
                ' posts an empty selHaiso.
                HtmlWK += gTab(5) & "<OPTION VALUE="""">-----</OPTION>" & vbCrLf
                ' dbHaiso is a class field. It is queried only when still Nothing, so later calls
                ' for other rows reuse the same rows. The query is filtered by the login
                ' organization and ordered by organization, lSort, then code, which sets the
                ' option order.
                If IsNothing(dbHaiso) Then
                    dbHaiso = New clsDataTable(tableNameList.tblHaiso, DBConnection)
                    Dim where_info As New Dictionary(Of String, String)
                    where_info.Add(tblHaiso.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    dbHaiso.DBSelect(dbHaiso.createWhere(where_info, False, True, True, False), "sOrgaID,lSort,sHaisoCode", "", Nothing, 0, True)
                End If
                ' With no delivery destinations registered, the user is sent to the error page,
                ' which carries a message placeholder and a link back to the order menu.
                ' Response.Redirect with only a URL ends the response. Exit Function would
                ' otherwise return Nothing rather than the partial markup.
                If dbHaiso.TableValue.Rows.Count = 0 Then
                    clsLog.Debug("配送先未登録", Nothing)
                    Response.Redirect(clsWebCommon.SendErrPage("%Edit_InputApply_Msg_Error001%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
                    Exit Function
                End If
                Dim selected As String
                ' The pre-selected code comes first from this row's posted selHaiso. If that is
                ' empty, it falls back to the saved sHaisoCode and records that fallback. For
                ' example, an empty posted value with a saved "A01" gives "A01", and
                ' reSelHaisoCode becomes True.
                Dim sentakuHaiso_value As String = CStr(backBrowserData(dcMSD, "selHaiso", index))
                Dim reSelHaisoCode As Boolean = False
                Dim existFlg As Boolean = False
                If sentakuHaiso_value.Equals("") Then
                    sentakuHaiso_value = dcMSD(MSD.sHaisoCode)
                    If sentakuHaiso_value <> "" Then reSelHaisoCode = True
                End If
                For Each r As DataRow In dbHaiso.TableValue.Rows
                    selected = ""
                    ' Each master row is compared with the chosen code. A match marks the option
                    ' selected and sets existFlg, which the stale-code check below relies on.
                    If r(tblHaiso.sHaisoCode).Equals(sentakuHaiso_value) Then
                        selected = " selected "
                        existFlg = True
                    End If
                    ' Both the option value and the visible name are HTML-encoded, so codes or
                    ' names containing quotes render correctly.
                    HtmlWK += gTab(5) & "<OPTION VALUE=""" & HttpUtility.HtmlEncode(r(tblHaiso.sHaisoCode)) & """" & selected & ">" & HttpUtility.HtmlEncode(r(tblHaiso.sHaisoName)) & "</OPTION>" & vbCrLf
                Next

                '販売サイトからバックオーダー再発注時に配送先がリセットされて再選択を求められるが、再発注に使った配送先情報が反映されない不具合の是正
                '配送先が無い場合、配送先をクリア
                If (reSelHaisoCode And existFlg = False) Then
                    ' Runs only when the code came from saved data and no master row matched, for
                    ' example a saved "Z99" that is no longer in the master. A posted selHaiso
                    ' that is missing from the master is left as it is. Blanking dcMSD here also
                    ' empties the hidden fallbacks below that read dcMSD directly.
                    clsLog.Debug("前回値の配送先コードが配送先プルダウンに存在せず、配送先マスタから消された配送先のため配送先をクリアする", Nothing)
                    If dcMSD.Keys.Contains(MSD.sHaisoCode) Then dcMSD(MSD.sHaisoCode) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoName) Then dcMSD(MSD.sHaisoName) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoSendName) Then dcMSD(MSD.sHaisoSendName) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoYubin) Then dcMSD(MSD.sHaisoYubin) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoAdd1) Then dcMSD(MSD.sHaisoAdd1) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoAdd2) Then dcMSD(MSD.sHaisoAdd2) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoAdd3) Then dcMSD(MSD.sHaisoAdd3) = ""
                    If dcMSD.Keys.Contains(MSD.sHaisoContact) Then dcMSD(MSD.sHaisoContact) = ""
                    sentakuHaiso_value = ""
                End If

                HtmlWK += gTab(4) & "</select>" & vbCrLf
                ' The resolved code is repeated in a hidden sHaisoCode outside the selector. It is
                ' empty after the stale-code clear.
                HtmlWK += gTab(3) & "<input type=""hidden"" name=""sHaisoCode"" value=""" & HttpUtility.HtmlEncode(sentakuHaiso_value) & """ > " & vbCrLf
                HtmlWK += gTab(3) & "</div>" & vbCrLf
                HtmlWK += gTab(2) & "</div>" & vbCrLf

                '2021/01/04　表示項目の制御
                '*********************************************************************************************
                Dim sHaisodispList As String = clsSettingXML._dcXMLValue(ConfigKeys.Haisodisp_Column)
                ' An empty display list means every field is shown. Otherwise each field is shown
                ' when its master column name occurs anywhere in the list string, because this is
                ' a substring test.
                Dim isEmptyItem As Boolean = (sHaisodispList = "")
                clsLog.Debug("表示する配送カラム : " & sHaisodispList, Nothing)

                ' This list is split on commas and tested with exact item matches, unlike the
                ' substring tests above. Items are not trimmed, so "sYubin, sTel" sets bYubin but
                ' not bTel.
                Dim goodsInput_dispCls As String() = Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoMasterDispColumn), ",")

                ' These flags only choose between the ElseIf and Else branches of each hidden
                ' field below. For every field, both branches emit the same pair of hidden inputs.
                Dim bSendName As Boolean = goodsInput_dispCls.Contains("sSendName")
                Dim bYubin As Boolean = goodsInput_dispCls.Contains("sYubin")
                Dim bAdd1 As Boolean = goodsInput_dispCls.Contains("sAdd1")
                Dim bAdd2 As Boolean = goodsInput_dispCls.Contains("sAdd2")
                Dim bAdd3 As Boolean = goodsInput_dispCls.Contains("sAdd3")
                Dim bTel As Boolean = goodsInput_dispCls.Contains("sTel")

                ' The name field needs both the name-display setting "ON" and a display-list
                ' match. When it is not shown, no sHaisoName input is emitted at all, unlike the
                ' other fields, which fall back to hidden inputs.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
                    If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sHaisoName) Then

                        '納品先名
                        HtmlWK += gTab(2) & "<div class=""form-group haisoname"">" & vbCrLf
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisoname"">%haisoName%</label>" & vbCrLf
                        HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                        ' Read-only only adds the readonly attribute. The value is still filled
                        ' from backBrowserData and posted as sHaisoName_text, while the companion
                        ' hidden sHaisoName is emitted empty.
                        If readonly_column.Contains("sHaisoName") Then
                            HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISONAMEMAX%"" size=""%HAISONAMEMAX%"" name=""sHaisoName_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoName, index)) & """>" & vbCrLf
                        Else
                            HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISONAMEMAX%"" size=""%HAISONAMEMAX%"" name=""sHaisoName_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoName, index)) & """>" & vbCrLf
                        End If
                        HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoName"" value="""">" & vbCrLf
                        HtmlWK += gTab(3) & "</div>" & vbCrLf
                        HtmlWK += gTab(2) & "</div>" & vbCrLf


                    End If
                End If
                ' The send-name field is shown when the list is empty or names the sSendName
                ' column. Otherwise it is carried in hidden inputs.
                If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sSendName) Then

                    '納品先担当者
                    HtmlWK += gTab(2) & "<div class=""form-group sendname"">" & vbCrLf
                    HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%sendName%</label>" & vbCrLf
                    HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                    If readonly_column.Contains("sHaisoSendName") Then
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOSENDNAMEMAX%"" size=""%HAISOSENDNAMEMAX%"" name=""sHaisoSendName_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoSendName, index)) & """>" & vbCrLf
                    Else
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOSENDNAMEMAX%"" size=""%HAISOSENDNAMEMAX%"" name=""sHaisoSendName_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoSendName, index)) & """>" & vbCrLf
                    End If
                    HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoSendName"" value="""">" & vbCrLf
                    HtmlWK += gTab(3) & "</div>" & vbCrLf
                    HtmlWK += gTab(2) & "</div>" & vbCrLf
                ElseIf bSendName Then
                    ' Hidden fallback value: a non-empty dcMSD value wins over browserData, and
                    ' both are HTML-encoded. For example, browserData "X" with dcMSD "" gives "X",
                    ' and dcMSD "Y" gives "Y". With neither, the value is empty, and the same
                    ' value fills both the _text and the plain hidden input.
                    Dim sHaisoSendName As String = ""
                    'sHaisoSendNameに値がある場合、nameは表示値(sHaisoSendName_text)を優先する。
                    If browserData.ContainsKey("sHaisoSendName") Then sHaisoSendName = HttpUtility.HtmlEncode(browserData("sHaisoSendName"))

                    If Not dcMSD("sHaisoSendName").Equals("") Then sHaisoSendName = HttpUtility.HtmlEncode(dcMSD("sHaisoSendName"))
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoSendName_text"" value=""" & sHaisoSendName & """>" & vbCrLf

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoSendName"" value=""" & sHaisoSendName & """>" & vbCrLf
                Else
                    Dim sHaisoSendName As String = ""
                    'sHaisoSendNameに値がある場合、nameは表示値(sHaisoSendName_text)を優先する。
                    If browserData.ContainsKey("sHaisoSendName") Then sHaisoSendName = HttpUtility.HtmlEncode(browserData("sHaisoSendName"))

                    If Not dcMSD("sHaisoSendName").Equals("") Then sHaisoSendName = HttpUtility.HtmlEncode(dcMSD("sHaisoSendName"))
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoSendName_text"" value=""" & sHaisoSendName & """>" & vbCrLf

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoSendName"" value=""" & sHaisoSendName & """>" & vbCrLf
                End If

                '郵便番号
                If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sYubin) Then
                    ' The postal-code block uses a narrower col-md-2 column and swaps its label to
                    ' shop number when the print setting is "ON".
                    HtmlWK += gTab(2) & "<div class=""form-group yubin"">" & vbCrLf
                    If clsSettingXML._dcXMLValue(ConfigKeys.SouhuNohinPrint).Equals("ON") Then
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%shopNumber%</label>" & vbCrLf
                    Else
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisoyubin"">%Yubin%</label>" & vbCrLf
                    End If
                    HtmlWK += gTab(3) & "<div class=""col-md-2"">" & vbCrLf
                    Dim strClass As String = ""
                    ' With the postal-dictionary setting "ON", the postal-code box and the address
                    ' boxes get h-adr microformat property classes (p-postal-code, p-region,
                    ' p-locality and so on), and a hidden country-name span is added so a
                    ' postal-code autofill script can locate the fields.
                    If clsSettingXML._dcXMLValue(ConfigKeys.HaisoYubinDictionary).Equals("ON") Then
                        HtmlWK += gTab(4) & "<span class=""p-country-name"" style=""display:none;"">Japan</span>" & vbCrLf
                        strClass = " p-postal-code"
                    End If
                    ' The read-only test here uses the master column name "sYubin", not the form
                    ' field name "sHaisoYubin".
                    If readonly_column.Contains("sYubin") Then
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control" & strClass & """ maxlength=""%HAISOYUBINMAX%"" size=""%HAISOYUBINMAX%"" name=""sHaisoYubin_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoYubin, index)) & """>" & vbCrLf
                    Else
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control" & strClass & """ maxlength=""%HAISOYUBINMAX%"" size=""%HAISOYUBINMAX%"" name=""sHaisoYubin_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoYubin, index)) & """>" & vbCrLf
                    End If

                    HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoYubin"" value="""">" & vbCrLf
                    HtmlWK += gTab(3) & "</div>" & vbCrLf
                    HtmlWK += gTab(2) & "</div>" & vbCrLf
                ElseIf bYubin Then
                    ' Same priority as the send-name fallback: a non-empty dcMSD value overrides
                    ' browserData, and the result is encoded and written to both hidden inputs.
                    Dim sHaisoYubin As String = ""
                    If browserData.ContainsKey("sHaisoYubin") Then sHaisoYubin = HttpUtility.HtmlEncode(browserData("sHaisoYubin"))
                    If Not dcMSD("sHaisoYubin").Equals("") Then sHaisoYubin = HttpUtility.HtmlEncode(dcMSD("sHaisoYubin"))
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoYubin_text"" value=""" & sHaisoYubin & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoYubin"" value=""" & sHaisoYubin & """>" & vbCrLf
                Else
                    Dim sHaisoYubin As String = ""
                    If browserData.ContainsKey("sHaisoYubin") Then sHaisoYubin = HttpUtility.HtmlEncode(browserData("sHaisoYubin"))
                    If Not dcMSD("sHaisoYubin").Equals("") Then sHaisoYubin = HttpUtility.HtmlEncode(dcMSD("sHaisoYubin"))
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoYubin_text"" value=""" & sHaisoYubin & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoYubin"" value=""" & sHaisoYubin & """>" & vbCrLf
                End If

                '住所１
                If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sAdd1) Then
                    ' The first address line becomes the department field when the print setting
                    ' is "ON". With the postal dictionary on, it receives the p-region class so
                    ' autofill writes the prefecture part here.
                    HtmlWK += gTab(2) & "<div class=""form-group add1"">" & vbCrLf
                    If clsSettingXML._dcXMLValue(ConfigKeys.SouhuNohinPrint).Equals("ON") Then
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%bushoName%</label>" & vbCrLf
                    Else
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisoadd1"">%address1%</label>" & vbCrLf
                    End If

                    HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                    Dim strClass As String = ""
                    If clsSettingXML._dcXMLValue(ConfigKeys.HaisoYubinDictionary).Equals("ON") Then
                        strClass = " p-region"
                    End If
                    If readonly_column.Contains("sAdd1") Then
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control" & strClass & """ maxlength=""%HAISOADD1MAX%"" size=""%HAISOADD1MAX%"" name=""sHaisoAdd1_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd1, index)) & """>" & vbCrLf
                    Else
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control" & strClass & """ maxlength=""%HAISOADD1MAX%"" size=""%HAISOADD1MAX%"" name=""sHaisoAdd1_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd1, index)) & """>" & vbCrLf
                    End If

                    HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd1"" value="""">" & vbCrLf
                    HtmlWK += gTab(3) & "</div>" & vbCrLf
                    HtmlWK += gTab(2) & "</div>" & vbCrLf
                ElseIf bAdd1 Then
                    ' Hidden first-address-line fallback using the same dcMSD-over-browserData
                    ' priority, with the value encoded.
                    Dim sHaisoAdd1 As String = ""
                    If browserData.ContainsKey("sHaisoAdd1") Then sHaisoAdd1 = HttpUtility.HtmlEncode(browserData("sHaisoAdd1"))
                    If Not dcMSD("sHaisoAdd1").Equals("") Then sHaisoAdd1 = HttpUtility.HtmlEncode(dcMSD("sHaisoAdd1"))

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd1_text"" value=""" & sHaisoAdd1 & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd1"" value=""" & sHaisoAdd1 & """>" & vbCrLf
                Else
                    Dim sHaisoAdd1 As String = ""
                    If browserData.ContainsKey("sHaisoAdd1") Then sHaisoAdd1 = HttpUtility.HtmlEncode(browserData("sHaisoAdd1"))
                    If Not dcMSD("sHaisoAdd1").Equals("") Then sHaisoAdd1 = HttpUtility.HtmlEncode(dcMSD("sHaisoAdd1"))

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd1_text"" value=""" & sHaisoAdd1 & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd1"" value=""" & sHaisoAdd1 & """>" & vbCrLf
                End If

                '住所２（区、市、道) 
                If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sAdd2) Then
                    ' The second address line takes three autofill classes (locality, street,
                    ' extended address), so one box receives everything after the region.
                    HtmlWK += gTab(2) & "<div class=""form-group add2"">" & vbCrLf
                    If clsSettingXML._dcXMLValue(ConfigKeys.SouhuNohinPrint).Equals("ON") Then
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%groupName%</label>" & vbCrLf
                    Else
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisoadd2"">%address2%</label>" & vbCrLf
                    End If

                    HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                    Dim strClass As String = ""
                    If clsSettingXML._dcXMLValue(ConfigKeys.HaisoYubinDictionary).Equals("ON") Then
                        strClass = " p-locality p-street-address p-extended-address"
                    End If
                    If readonly_column.Contains("sAdd2") Then
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control" & strClass & """ maxlength=""%HAISOADD2MAX%"" size=""%HAISOADD2MAX%"" name=""sHaisoAdd2_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd2, index)) & """>" & vbCrLf
                    Else
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control" & strClass & """ maxlength=""%HAISOADD2MAX%"" size=""%HAISOADD2MAX%"" name=""sHaisoAdd2_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd2, index)) & """>" & vbCrLf
                    End If

                    HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd2"" value="""">" & vbCrLf
                    HtmlWK += gTab(3) & "</div>" & vbCrLf
                    HtmlWK += gTab(2) & "</div>" & vbCrLf
                ElseIf bAdd2 Then
                    ' Hidden second-address-line fallback with the same priority and encoding as
                    ' the other fields.
                    Dim sHaisoAdd2 As String = ""
                    If browserData.ContainsKey("sHaisoAdd2") Then sHaisoAdd2 = HttpUtility.HtmlEncode(browserData("sHaisoAdd2"))
                    If Not dcMSD("sHaisoAdd2").Equals("") Then sHaisoAdd2 = HttpUtility.HtmlEncode(dcMSD("sHaisoAdd2"))

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd2_text"" value=""" & sHaisoAdd2 & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd2"" value=""" & sHaisoAdd2 & """>" & vbCrLf
                Else
                    Dim sHaisoAdd2 As String = ""
                    If browserData.ContainsKey("sHaisoAdd2") Then sHaisoAdd2 = HttpUtility.HtmlEncode(browserData("sHaisoAdd2"))
                    If Not dcMSD("sHaisoAdd2").Equals("") Then sHaisoAdd2 = HttpUtility.HtmlEncode(dcMSD("sHaisoAdd2"))

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd2_text"" value=""" & sHaisoAdd2 & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd2"" value=""" & sHaisoAdd2 & """>" & vbCrLf
                End If

                ' When the print setting is "ON", the third address line produces no inputs at
                ' all, so the copy script below finds no sHaisoAdd3_text and does nothing.
                If clsSettingXML._dcXMLValue(ConfigKeys.SouhuNohinPrint).Equals("ON") Then
                Else
                    '住所３（番地） 
                    If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sAdd3) Then
                        HtmlWK += gTab(2) & "<div class=""form-group add3"">" & vbCrLf
                        HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisoadd3"">%address3%</label>" & vbCrLf

                        HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                        If readonly_column.Contains("sAdd3") Then
                            ' The read-only test uses "sAdd3", and the text box is pre-filled from
                            ' backBrowserData for this row.
                            HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOADD3MAX%"" size=""%HAISOADD3MAX%"" name=""sHaisoAdd3_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd3, index)) & """>" & vbCrLf
                        Else
                            HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOADD3MAX%"" size=""%HAISOADD3MAX%"" name=""sHaisoAdd3_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd3, index)) & """>" & vbCrLf
                        End If

                        HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoAdd3"" value="""">" & vbCrLf
                        HtmlWK += gTab(3) & "</div>" & vbCrLf
                        HtmlWK += gTab(2) & "</div>" & vbCrLf
                    ElseIf bAdd3 Then
                        ' Unlike the other hidden fallbacks, the third address line takes its
                        ' value from backBrowserData for this row rather than from the browserData
                        ' and dcMSD priority.
                        Dim sHaisoAdd3 As String = HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd3, index))
                        HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd3_text"" value=""" & sHaisoAdd3 & """>" & vbCrLf
                        HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd3"" value=""" & sHaisoAdd3 & """>" & vbCrLf
                    Else
                        Dim sHaisoAdd3 As String = HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd3, index))
                        HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd3_text"" value=""" & sHaisoAdd3 & """>" & vbCrLf
                        HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoAdd3"" value=""" & sHaisoAdd3 & """>" & vbCrLf
                    End If
                End If

                '電話番号
                If isEmptyItem Or sHaisodispList.Contains(tblHaiso.sTel) Then
                    ' The phone field is matched in the display and read-only lists as sTel, but
                    ' its inputs are named sHaisoContact.
                    HtmlWK += gTab(2) & "<div class=""form-group tel"">" & vbCrLf
                    HtmlWK += gTab(3) & "<label class=""col-md-3 control-label labelhaisocontact"">%tel%</label>" & vbCrLf
                    HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                    If readonly_column.Contains("sTel") Then
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOTELMAX%"" size=""%HAISOTELMAX%"" name=""sHaisoContact_text"" readonly=""readonly"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoContact, index)) & """>" & vbCrLf
                    Else
                        HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOTELMAX%"" size=""%HAISOTELMAX%"" name=""sHaisoContact_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoContact, index)) & """>" & vbCrLf
                    End If
                    HtmlWK += gTab(4) & "<input type=""hidden"" name=""sHaisoContact"" value="""">" & vbCrLf
                    HtmlWK += gTab(3) & "</div>" & vbCrLf
                    HtmlWK += gTab(2) & "</div>" & vbCrLf

                ElseIf bTel Then
                    ' Hidden phone fallback: a non-empty dcMSD value wins over browserData, and
                    ' the result is encoded into both hidden inputs.
                    Dim sHaisoContact As String = ""
                    If browserData.ContainsKey("sHaisoContact") Then sHaisoContact = HttpUtility.HtmlEncode(browserData("sHaisoContact"))

                    If Not dcMSD("sHaisoContact").Equals("") Then sHaisoContact = HttpUtility.HtmlEncode(dcMSD("sHaisoContact"))

                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoContact_text"" value=""" & sHaisoContact & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoContact"" value=""" & sHaisoContact & """>" & vbCrLf
                Else
                    Dim sHaisoContact As String = ""
                    If browserData.ContainsKey("sHaisoContact") Then sHaisoContact = HttpUtility.HtmlEncode(browserData("sHaisoContact"))
                    If Not dcMSD("sHaisoContact").Equals("") Then sHaisoContact = HttpUtility.HtmlEncode(dcMSD("sHaisoContact"))
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoContact_text"" value=""" & sHaisoContact & """>" & vbCrLf
                    HtmlWK += gTab(2) & "<input type=""hidden"" name=""sHaisoContact"" value=""" & sHaisoContact & """>" & vbCrLf
                End If

            End If

            '配送歯科医院選択
            sJSHaisoClick += "if(!document.frm.sHaisoAdd3_text){" & vbCrLf & "}else if(document.frm.sHaisoAdd3_text.length > 1){" & vbCrLf
            ' The generated script does nothing when no sHaisoAdd3_text exists. When several
            ' inputs share that name, document.frm returns a collection and each value is copied
            ' by position into sHaisoAdd3. A single input has no length, so the else branch copies
            ' just that one. Only the third address line is copied this way.
            sJSHaisoClick += gTab(2) & "for (i = 0; i < document.frm.sHaisoAdd3_text.length; i++) {" & vbCrLf
            sJSHaisoClick += gTab(3) & "document.frm.sHaisoAdd3[i].value=document.frm.sHaisoAdd3_text[i].value;" & vbCrLf
            sJSHaisoClick += gTab(2) & "}" & vbCrLf
            sJSHaisoClick += gTab(1) & "}else{" & vbCrLf
            sJSHaisoClick += gTab(2) & "document.frm.sHaisoAdd3.value=document.frm.sHaisoAdd3_text.value;" & vbCrLf
            sJSHaisoClick += gTab(1) & "}" & vbCrLf

            '配送機能無かつ納品先を手入力にできる場合
        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_LocationInput).Equals("1") Then

            '納品先名
            HtmlWK += gTab(2) & "<div class=""form-group"">" & vbCrLf
            ' Manual path, used when the delivery feature is off and the location-input setting is
            ' "1": a single text box posted directly as sHaisoName, with no _text and hidden pair,
            ' pre-filled for this row.
            HtmlWK += gTab(3) & "<label class=""col-md-3 control-label"">%sendName%</label>" & vbCrLf
            HtmlWK += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
            HtmlWK += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOSENDNAMEMAX%"" size=""%HAISOSENDNAMEMAX%"" name=""sHaisoName"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoName, index)) & """>" & vbCrLf

            HtmlWK += gTab(3) & "</div>" & vbCrLf
            HtmlWK += gTab(2) & "</div>" & vbCrLf


            ' The validation script uses bare return statements, so it only works when placed
            ' inside a client function body. It stops at the first failed check, and the length
            ' check uses a fixed limit of 40.
            sJSHaisoClick += " " & vbTab & "rtn = InputCheck( document.frm.sHaisoName, ""%sendName%"");" & vbCrLf
            sJSHaisoClick += " " & vbTab & "if ( rtn==false ){" & vbCrLf
            sJSHaisoClick += " " & vbTab & vbTab & "return;" & vbCrLf
            sJSHaisoClick += " " & vbTab & "}" & vbCrLf

            sJSHaisoClick += " " & vbTab & "rtn = InputStrLengthChk( document.frm.sHaisoName, ""%sendName%"", 40);" & vbCrLf
            sJSHaisoClick += " " & vbTab & "if ( rtn==false ){" & vbCrLf
            sJSHaisoClick += " " & vbTab & vbTab & "return;" & vbCrLf
            sJSHaisoClick += " " & vbTab & "}" & vbCrLf
            ' No per-organization delivery script is loaded on the manual path or on the path with
            ' delivery off.
            setReplace_Value("%HaisoJS%", "")
        Else
            ''配送機能無し
            setReplace_Value("%HaisoJS%", "")
        End If

        ' When the approval-select setting is "1", any client script built on any path above is
        ' discarded before the placeholder is set.
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            sJSHaisoClick = ""
        End If

        '2013/3/4：郵便番号・住所の自動入力はThemeFileで制御
        Dim sYubinJS As String = ""

        ' The postal-code script placeholder receives the setting's text, or an empty string when
        ' the setting is empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.HaisoYubinBangoJS) <> "" Then
            sYubinJS = clsSettingXML._dcXMLValue(ConfigKeys.HaisoYubinBangoJS)
        End If


        setReplace_Value("%YubinBangoJS%", sYubinJS)
        ' Both placeholders are set on every call, so the last row rendered decides their final
        ' content.
        setReplace_Value("%HAISO_VALUE_INPUT%", sJSHaisoClick)

        ' The markup is returned to the caller. It is empty when delivery is off and manual
        ' location input is not enabled.
        Return HtmlWK

    End Function

End Class
