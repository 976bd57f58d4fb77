' Builds the Haiso parts of the Edit_InputApply page: JavaScript array assignments that set which
' Haiso fields each of four configured delivery types shows, an HTML fragment for the Haiso block,
' and a Boolean check over MSD and PTM rows. The two builders read switches from
' clsSettingXML._dcXMLValue and push their output into page placeholders through setReplace_Value.
' TokureiShoninCheck reads key values from browserData through cKey.DecryptString, then queries
' MSD and PTM through clsDataTable. make_HaisoHtml_BushoMaster loads the tblHaiso rows into
' dbHaiso on its first call, and later calls on the same page instance reuse them.
Imports System.Web
Imports BizCardWEB.clsCommonFunction.Session_WebCam
Imports BizCardWEB.clsCommonFunction

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

#Region "メンバー変数"
#End Region

#Region "処理前"
    ''' <summary>
    ''' Fills the %arr_display1%..%arr_check4% placeholders with JavaScript array assignments, one
    ''' set for each of the four delivery types. When NorrarixHaisoSelect is not "ON", all sixteen
    ''' placeholders are replaced with empty strings.
    ''' </summary>
    Public Sub make_NorrarixDeliveryTypeScript()
        ' Each pass handles one delivery type n from 1 to 4 and fills that type's four
        ' placeholders. The four accumulators are reset at the start of each pass, so lines from
        ' one type never leak into the next.
        For intNum As Integer = 1 To 4
            Dim sDeliveryType As String
            Dim sDeliveryTypeSplit As String()
            Dim sDeliveryTypeSplit2 As String()
            Dim display_result As String

            Dim errTitle As String
            Dim disabled As String
            Dim check As String
            Dim isMatch As Boolean

            'リセット用
            display_result = ""
            errTitle = ""
            disabled = ""
            check = ""

            ' The setting must equal exactly "ON", compared case-sensitively by Equals. Any other
            ' value leaves all four accumulators empty, and the placeholders receive those empty
            ' strings.
            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                ' Each id's position in this list is the JavaScript array index it is written to.
                ' Every Case below writes the same index as that position, so arr_*[i] always
                ' refers to the i-th id here.
                Dim arrconId As New List(Of String)
                arrconId.Clear()
                arrconId.Add("selhaiso")
                arrconId.Add("shaisoname")
                arrconId.Add("shaisosendname")
                arrconId.Add("shaisoyubin")
                arrconId.Add("shaisoadd1")
                arrconId.Add("shaisoadd2")
                arrconId.Add("shaisoadd3")
                arrconId.Add("shaisocontact")

                Select Case intNum
                    Case 1
                        sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType1)
                        Exit Select
                    Case 2
                        sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType2)
                        Exit Select
                    Case 3
                        sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType3)
                        Exit Select
                    Case 4
                        sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType4)
                        Exit Select
                End Select
                ' The setting is a '|'-separated list of entries, each of the form
                ' 'id,title,disabled,check'. An empty setting splits into one empty entry that
                ' matches no id, so all eight slots come out hidden.
                sDeliveryTypeSplit = sDeliveryType.Split("|"c)

                For itemCount As Integer = 0 To (arrconId.Count - 1)
                    isMatch = False

                    ' Looks for the entry whose first field, lower-cased, equals the current id.
                    ' The first match wins, and sDeliveryTypeSplit2 keeps that entry for the
                    ' Select Case below.
                    For count As Integer = 0 To (sDeliveryTypeSplit.Count - 1)
                        sDeliveryTypeSplit2 = sDeliveryTypeSplit(count).Split(","c)

                        'arrconIdの要素と一致していれば内容をセット
                        If arrconId(itemCount) = sDeliveryTypeSplit2(0).ToLower() Then
                            isMatch = True
                            Exit For
                        End If
                    Next count

                    '一致している場合は内容をセット
                    If isMatch = True Then
                        ' A matched entry must have at least four comma-separated fields, because
                        ' indexes 1 to 3 are read. For example, 'ShaisoName,Name,false,true' at
                        ' itemCount 1 yields arr_display[1] = '';, arr_title[1] = 'Name';,
                        ' arr_disabled[1] = false; and arr_check[1] = true;. The title is wrapped
                        ' in single quotes, while disabled and check are inserted as raw
                        ' JavaScript text.
                        Select Case sDeliveryTypeSplit2(0).ToLower()
                            Case "selhaiso"
                                isMatch = True
                                display_result &= "arr_display[0] = '';" & vbCrLf
                                errTitle &= "arr_title[0] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[0] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[0] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisoname"
                                isMatch = True
                                display_result &= "arr_display[1] = '';" & vbCrLf
                                errTitle &= "arr_title[1] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[1] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[1] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisosendname"
                                isMatch = True
                                display_result &= "arr_display[2] = '';" & vbCrLf
                                errTitle &= "arr_title[2] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[2] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[2] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisoyubin"
                                isMatch = True
                                display_result &= "arr_display[3] = '';" & vbCrLf
                                errTitle &= "arr_title[3] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[3] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[3] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisoadd1"
                                isMatch = True
                                display_result &= "arr_display[4] = '';" & vbCrLf
                                errTitle &= "arr_title[4] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[4] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[4] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisoadd2"
                                isMatch = True
                                display_result &= "arr_display[5] = '';" & vbCrLf
                                errTitle &= "arr_title[5] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[5] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[5] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisoadd3"
                                isMatch = True
                                display_result &= "arr_display[6] = '';" & vbCrLf
                                errTitle &= "arr_title[6] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[6] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[6] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                            Case "shaisocontact"
                                isMatch = True
                                display_result &= "arr_display[7] = '';" & vbCrLf
                                errTitle &= "arr_title[7] = '" & sDeliveryTypeSplit2(1) & "';" & vbCrLf
                                disabled &= "arr_disabled[7] = " & sDeliveryTypeSplit2(2) & ";" & vbCrLf
                                check &= "arr_check[7] = " & sDeliveryTypeSplit2(3) & ";" & vbCrLf
                                Exit Select
                        End Select
                    Else
                        ' Ids absent from the setting get display 'none', an empty title and false
                        ' for both flags. As a result, each of the eight indexes is assigned on
                        ' every ON pass, matched or not.
                        display_result &= "arr_display[" & itemCount & "] = 'none';" & vbCrLf
                        errTitle &= "arr_title[" & itemCount & "] = '';" & vbCrLf
                        disabled &= "arr_disabled[" & itemCount & "] = false;" & vbCrLf
                        check &= "arr_check[" & itemCount & "] = false;" & vbCrLf
                    End If
                Next itemCount
            End If


            ' Placeholder names carry the type number. For example, pass 3 fills %arr_display3%,
            ' %arr_title3%, %arr_disabled3% and %arr_check3%.
            setReplace_Value("%arr_display" & intNum & "%", display_result)
            setReplace_Value("%arr_title" & intNum & "%", errTitle)
            setReplace_Value("%arr_disabled" & intNum & "%", disabled)
            setReplace_Value("%arr_check" & intNum & "%", check)
        Next
    End Sub

#End Region


#Region "処理後"
    ''' <summary>
    ''' Returns True only when both gates pass and the PTM rows behind the current MSD record have
    ''' iTokureiShinsei = 1 on every side in use. That means side 0 alone, or sides 0 and 1 when
    ''' lPAPR_MODE is "1". Every Exit Function path returns the Boolean default, False.
    ''' </summary>
    Private Function TokureiShoninCheck() As Boolean

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei)=" & clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei), Nothing)


        ' The setting is compared with the string "1", and the login organization value below is
        ' compared with the number 1. Failing either gate ends the check with False.
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei) <> "1" Then
            Exit Function
        End If
        clsLog.Debug("_dc_loginOGM(OGM.iTokureiShinsei)=" & _dc_loginOGM(OGM.iTokureiShinsei), Nothing)

        If _dc_loginOGM(OGM.iTokureiShinsei) <> 1 Then
            Exit Function
        End If

        Dim sOrgaID As String = ""
        Dim sSyainNo As String = ""
        Dim sMeishiNo As String = ""
        Dim lKigawari As String = ""

        ' If any of the four decryptions throws, the check returns False instead of letting the
        ' exception propagate.
        Try
            sOrgaID = cKey.DecryptString(browserData(MSD.sOrgaID), "")
            sSyainNo = cKey.DecryptString(browserData(MSD.sSyainNo), "")
            sMeishiNo = cKey.DecryptString(browserData(MSD.sMeishiNo), "")
            lKigawari = cKey.DecryptString(browserData(MSD.lKigawari), "")
        Catch ex As Exception
            Exit Function

        End Try

        clsLog.Debug("sOrgaID=" & sOrgaID, Nothing)
        clsLog.Debug("sSyainNo=" & sSyainNo, Nothing)
        clsLog.Debug("sMeishiNo=" & sMeishiNo, Nothing)
        clsLog.Debug("lKigawari=" & lKigawari, Nothing)

        Dim lPtmTokureiOmt As Long = -1
        Dim lPtmTokureiUra As Long = -1

        ' Loads the MSD row for print side 0 that matches all five key values. That row's sOrgaID
        ' and lPatternID then select the side-0 PTM row.
        Dim dtMSD As New clsDataTable(tableNameList.MSD, Nothing)
        Dim dicKeyValue As New Dictionary(Of String, String)
        Dim where As String
        dicKeyValue.Clear()
        dicKeyValue.Add(MSD.sOrgaID, sOrgaID)
        dicKeyValue.Add(MSD.sSyainNo, sSyainNo)
        dicKeyValue.Add(MSD.sMeishiNo, sMeishiNo)
        ' The integer 0 is converted to the string "0" so it fits the Dictionary(Of String,
        ' String).
        dicKeyValue.Add(MSD.lPrintSide, 0)
        dicKeyValue.Add(MSD.lKigawari, lKigawari)
        where = dtMSD.createWhere(dicKeyValue, False, True, True, False)
        dtMSD.DBSelect(where, "", "", Nothing, 0, True)

        Dim dtPtm As New clsDataTable(tableNameList.PTM, Nothing)
        Dim dicPtmKeyValue As New Dictionary(Of String, String)

        ' Requires the MSD query to have returned at least one row, because Rows(0) is read
        ' directly.
        dicPtmKeyValue.Add(PTM.sOrgaID, dtMSD.TableValue.Rows(0).Item(MSD.sOrgaID))
        dicPtmKeyValue.Add(PTM.iSide, 0)
        dicPtmKeyValue.Add(PTM.lID, dtMSD.TableValue.Rows(0).Item(MSD.lPatternID))
        Dim ptmwhere As String = dtPtm.createWhere(dicPtmKeyValue, False, True, True, False)
        dtPtm.DBSelect(ptmwhere, "", "", Nothing, 0, True)
        ' If no PTM row exists for the pattern's side 0, the result is False.
        If dtPtm.TableValue.Rows.Count = 0 Then
            Exit Function
        End If
        lPtmTokureiOmt = dtPtm.TableValue.Rows(0).Item(PTM.iTokureiShinsei)

        clsLog.Debug("dtMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE)=" & dtMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE), Nothing)

        'パターン変更の表裏判定
        If dtMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE) = "1" Then
            ' When lPAPR_MODE is "1", the side-1 check is added: the same MSD keys with lPrintSide
            ' 1, then the PTM row for side 1 of that row's pattern. dtMSD is reloaded here, so
            ' from this point it holds the side-1 row.
            dicKeyValue.Clear()
            dicKeyValue.Add(MSD.sOrgaID, sOrgaID)
            dicKeyValue.Add(MSD.sSyainNo, sSyainNo)
            dicKeyValue.Add(MSD.sMeishiNo, sMeishiNo)
            dicKeyValue.Add(MSD.lPrintSide, 1)
            dicKeyValue.Add(MSD.lKigawari, lKigawari)
            where = dtMSD.createWhere(dicKeyValue, False, True, True, False)
            dtMSD.DBSelect(where, "", "", Nothing, 0, True)

            dicPtmKeyValue.Clear()
            dicPtmKeyValue.Add(PTM.sOrgaID, dtMSD.TableValue.Rows(0).Item(MSD.sOrgaID))
            dicPtmKeyValue.Add(PTM.iSide, 1)
            dicPtmKeyValue.Add(PTM.lID, dtMSD.TableValue.Rows(0).Item(MSD.lPatternID))
            ptmwhere = dtPtm.createWhere(dicPtmKeyValue, False, True, True, False)
            dtPtm.DBSelect(ptmwhere, "", "", Nothing, 0, True)
            If dtPtm.TableValue.Rows.Count = 0 Then
                Exit Function
            End If
            lPtmTokureiUra = dtPtm.TableValue.Rows(0).Item(PTM.iTokureiShinsei)
        End If


        Dim bTokurei As Boolean = False
        clsLog.Debug("dtMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE)=" & dtMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE), Nothing)
        clsLog.Debug("lPtmTokureiOmt=" & lPtmTokureiOmt, Nothing)
        clsLog.Debug("lPtmTokureiUra=" & lPtmTokureiUra, Nothing)


        ' This reads lPAPR_MODE from the side-1 row if the branch above ran, and from the side-0
        ' row otherwise. For example, lPAPR_MODE "1" with front 1 and back 0 gives False.
        ' lPAPR_MODE "0" with front 1 gives True, and the back value stays at its unused initial
        ' -1.
        If dtMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE) = "1" Then
            If lPtmTokureiOmt = 1 And lPtmTokureiUra = 1 Then
                bTokurei = True
            End If
        Else
            If lPtmTokureiOmt = 1 Then
                bTokurei = True
            End If
        End If

        clsLog.Debug("bTokurei=" & bTokurei, Nothing)

        Return bTokurei


    End Function

#End Region

    ''' <summary>
    ''' Builds the HTML for the Haiso block: read-only name and address boxes, a select of the login
    ''' organization's tblHaiso codes, and editable postal-code and send-name boxes. Labels are left
    ''' as %...% placeholders. Values come from backBrowserData for dcMSD and index. The code-clear
    ''' step may blank entries of dcMSD in place, so the caller's dictionary sees the blanked
    ''' values.
    ''' </summary>
    Protected Function make_HaisoHtml_BushoMaster(ByVal index As Integer, ByVal dcMSD As Dictionary(Of String, String)) As String

        Dim result As String = ""

        Dim bCodeClear As Boolean = False

        ' Code clearing never applies in "approval" mode. Otherwise, EditInputApply_HaisoCodeClear
        ' set to "ON" turns it on for every organization. Any other non-empty value is a comma
        ' list of organization IDs compared case-insensitively; for example, "a01,B02" turns it on
        ' for login organization "b02".
        If Me("mode") <> "approval" Then
            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_HaisoCodeClear).Equals("ON") Then
                bCodeClear = True
            ElseIf clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_HaisoCodeClear) <> "" Then
                Dim strOrgaCode As String() = clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_HaisoCodeClear).Split(","c)
                For Each OrgaCode As String In strOrgaCode
                    If OrgaCode.ToLower() = dc_loginOGM(OGM.sOrgaID).ToLower() Then
                        bCodeClear = True
                        Exit For
                    End If
                Next
            End If
        End If

        ' Blanking happens only when the page value for MSD.sHaisoCode is empty. Only keys that
        ' dcMSD already holds are blanked, so no key is ever added.
        If bCodeClear = True Then
            If Me(MSD.sHaisoCode).Equals("") Then
                If dcMSD.Keys.Contains(MSD.sHaisoCode) Then
                    dcMSD(MSD.sHaisoCode) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoName) Then
                    dcMSD(MSD.sHaisoName) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoSendName) Then
                    dcMSD(MSD.sHaisoSendName) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoYubin) Then
                    dcMSD(MSD.sHaisoYubin) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoAdd1) Then
                    dcMSD(MSD.sHaisoAdd1) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoAdd2) Then
                    dcMSD(MSD.sHaisoAdd2) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoAdd3) Then
                    dcMSD(MSD.sHaisoAdd3) = ""
                End If
                If dcMSD.Keys.Contains(MSD.sHaisoContact) Then
                    dcMSD(MSD.sHaisoContact) = ""
                End If
            End If
        End If

        ' The timestamp query string gives the script URL a new value on each render, so the
        ' browser fetches the current file instead of a cached copy.
        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
            setReplace_Value("%HaisoJS%", "<script src=""../js/" & _dc_loginOGM(OGM.sOrgaID) & "/" & _dc_loginOGM(OGM.sOrgaID) & "_Haiso.js?" & Format(Now, "yyyyMMddHHmmssfffff") & """></script>")
            ' The delivery pages write the script when the addresses change; an organization whose
            ' addresses were never changed has none yet.
            If Not System.IO.File.Exists(clsCommon.getBaseDirectory() & "js\" & _dc_loginOGM(OGM.sOrgaID) & "\" & _dc_loginOGM(OGM.sOrgaID) & "_Haiso.js") Then clsWebCommon.create_js_Haiso(_dc_loginOGM(OGM.sOrgaID))
        End If

        result &= clsCommon.gTab(2) & "<div class=""form-group haisoname"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%haisoName%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"" style=""width:620px;"">" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""100"" size=""50"" name=""sHaisoContact_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoName, index)) & """ readonly>" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sHaisoContact"" value="""">" & vbCrLf
        ' %MODE% and %Token% are replaced right after this line, producing
        ' window.open('./Busho_Search.aspx?Mode=S&Token='+document.frm.Token.value). The Replace
        ' calls scan the whole result built so far, so earlier markup must not contain these
        ' tokens.
        result &= clsCommon.gTab(4) & "<input type=""button"" class=""btn btn-sub"" name=""BushoSearch"" onClick=""window.open('./Busho_Search.aspx?Mode=" & "%MODE%" & "&Token='%Token%);"" value=""部署検索"">" & vbCrLf
        result = result.Replace("%MODE%", "S")
        result = result.Replace("%Token%", "+document.frm.Token.value")
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf

        result &= clsCommon.gTab(2) & "<div class=""form-group address1"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%address1%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""100"" size=""50"" name=""sHaisoAdd1_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd1, index)) & """ readonly>" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sHaisoAdd1"" value="""">" & vbCrLf
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf

        result &= clsCommon.gTab(2) & "<div class=""form-group address2"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%address2%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""100"" size=""50"" name=""sHaisoAdd2_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd2, index)) & """ readonly>" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sHaisoAdd2"" value="""">" & vbCrLf
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf

        result &= clsCommon.gTab(2) & "<div class=""form-group address3"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%address3%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""100"" size=""50"" name=""sHaisoAdd3_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoAdd3, index)) & """ readonly>" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sHaisoAdd3"" value="""">" & vbCrLf
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf

        ' dbHaiso is loaded only while it is Nothing, filtered by the login organization and
        ' sorted by sOrgaID, lSort, sHaisoCode. Later calls on the same instance reuse these rows,
        ' and that sort is the order of the options below.
        If IsNothing(dbHaiso) = True Then
            dbHaiso = New clsDataTable(tableNameList.tblHaiso, DBConnection)
            Dim dicKeyValue2 As New Dictionary(Of String, String)
            dicKeyValue2.Add(tblHaiso.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            Dim where As String = dbHaiso.createWhere(dicKeyValue2, False, True, True, False)
            dbHaiso.DBSelect(where, "sOrgaID,lSort,sHaisoCode", "", Nothing, 0, True)
        End If

        result &= clsCommon.gTab(2) & "<div class=""form-group selecthaiso"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelselhaiso"">%haisoCode%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        result &= clsCommon.gTab(4) & "<select id=""selHaiso"" class=""form-control"" NAME=""selHaiso"" onchange=""HaisoChangeNoTextChange();"">" & vbCrLf
        result &= clsCommon.gTab(5) & "<OPTION VALUE="""">-----</OPTION>" & vbCrLf
        Dim add1 As String
        Dim selected1 As String
        ' The preselected code is the posted selHaiso value, falling back to dcMSD's sHaisoCode
        ' when that is empty, so dcMSD must contain that key. After a code clear the fallback is
        ' empty, and no option is marked selected unless a row has an empty code.
        add1 = backBrowserData(dcMSD, "selHaiso", index)
        If add1.Equals("") Then add1 = dcMSD(MSD.sHaisoCode)
        For Each r2 As DataRow In dbHaiso.TableValue.Rows
            selected1 = ""
            If r2(tblHaiso.sHaisoCode).Equals(add1) Then selected1 = " selected "
            result &= clsCommon.gTab(5) & "<OPTION VALUE=""" & HttpUtility.HtmlEncode(r2(tblHaiso.sHaisoCode)) & """" & selected1 & ">" & HttpUtility.HtmlEncode(r2(tblHaiso.sHaisoName)) & "</OPTION>" & vbCrLf
        Next
        result &= clsCommon.gTab(4) & "</select>" & vbCrLf
        ' The hidden sHaisoCode field carries the same resolved code as the selection. It is
        ' written even when that code matches none of the loaded rows.
        result &= clsCommon.gTab(3) & "<input type=""hidden"" name=""sHaisoCode"" value=""" & HttpUtility.HtmlEncode(add1) & """ > " & vbCrLf
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf


        result &= clsCommon.gTab(2) & "<div class=""form-group yubin"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%Yubin%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""8"" size=""8"" name=""sHaisoYubin_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoYubin, index)) & """>" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sHaisoYubin"" value="""">" & vbCrLf
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf

        result &= clsCommon.gTab(2) & "<div class=""form-group sendname"">" & vbCrLf
        result &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label labelhaisosendname"">%sendName%</label>" & vbCrLf
        result &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        ' %HAISOSENDNAMEMAX% is not replaced here and stays in the returned markup for both
        ' maxlength and size.
        result &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""%HAISOSENDNAMEMAX%"" size=""%HAISOSENDNAMEMAX%"" name=""sHaisoSendName_text"" value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, MSD.sHaisoSendName, index)) & """>" & vbCrLf
        result &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sHaisoSendName"" value="""">" & vbCrLf
        result &= clsCommon.gTab(3) & "</div>" & vbCrLf
        result &= clsCommon.gTab(2) & "</div>" & vbCrLf

        ' Clears %HAISO_VALUE_INPUT% and fills %YubinBangoJS% with the HaisoYubinBangoJS setting
        ' inserted as-is.
        setReplace_Value("%HAISO_VALUE_INPUT%", "")
        setReplace_Value("%YubinBangoJS%", clsSettingXML._dcXMLValue(ConfigKeys.HaisoYubinBangoJS))

        Return result

    End Function

End Class
