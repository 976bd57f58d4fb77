' Office-code address lookup, preview rendering and consecutive employee-number editing for the
' Edit page, all delivered as template placeholders or HTML fragments. setOfficeCode resolves an
' office code, reads the matching address row and fills the caller's dictionary with address
' values keyed by MSD column names. setPreview_HTML_UseOfficeCodeMaster then overlays that
' dictionary onto the MSD values before building the preview, so the dictionary must be filled
' first. set_Edit_ChangeSyain writes the HTML and JavaScript for switching to another employee's
' record, and getBackURL_Edit_ChangeSyain picks the page to return to.
Imports System.Web.UI
Imports log4net
Imports System.DirectoryServices
Imports ClosedXML.Excel
Imports System.Drawing
Imports System.Web

Partial Public Class Edit
    Inherits Master_PageBase

#Region "オフィスコードからの住所情報取得"
    'オフィスコードから取得した住所情報をMSDにセット
    Protected Function setOfficeCode(ByVal dbMSD As clsMSDTable, ByRef rowMSD As DataRow, ByRef dcOfficeCodeMasterMSD As Dictionary(Of String, String)) As String
        ' Stays empty unless both the config switch and the login OGM flag are on; in that case no
        ' office code field is emitted and the dictionary is left untouched.
        Dim ret As String = String.Empty

        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            'オフィスコードから住所情報取得フラグが1の時、更新
            If _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
                clsLog.Debug("オフィスコードから住所情報を取得")

                ' Print side comes from the first MSD row, so the table must hold a row; "0"
                ' selects the plain address columns and "1" the sU_ columns below.
                Dim ObjectPrintSide = dbMSD.TableValue.Rows(0)(MSD.lPrintSide)
                Dim sOfficeCode As String = String.Empty

                'MSDから取得
                Dim dcMSD As Dictionary(Of String, String) = dbMSD.getRow2dc()
                ' A code posted back from the browser wins over the stored ADM value, so a code
                ' typed but not yet saved drives the lookup.
                If Me.browserData.ContainsKey(tblADMlinkADR.sOfficeCode) Then
                    sOfficeCode = Me.browserData(tblADMlinkADR.sOfficeCode)
                Else
                    ' Falls back to the ADM row for the same organisation ID and employee number
                    ' as the MSD record.
                    Dim tableADM As New clsDataTable(ADM.tableName)
                    Dim dcADM As New Dictionary(Of String, String)
                    Dim whereADM As New Dictionary(Of String, String)
                    whereADM.Add(ADM.sOrgaID, dcMSD(MSD.sOrgaID))
                    whereADM.Add(ADM.sSyainNo, dcMSD(MSD.sSyainNo))
                    tableADM.DBSelect(tableADM.createWhere(whereADM))
                    dcADM = tableADM.getRow2dc()
                    If dcADM.Count > 0 Then
                        sOfficeCode = dcADM(ADM.sOfficeCode)
                    Else
                        ' No ADM row for this organisation and employee number sends the error
                        ' page.
                        Me.Edit_SendErrPage("%Edit_Msg_Error%", 1)
                    End If
                End If

                Dim updOfficeText As String = ""

                '住所を取得
                Dim tableADR As New clsDataTable(tblADMlinkADR.tableName)
                Dim dcADR As New Dictionary(Of String, String)
                Dim whereADR As New Dictionary(Of String, String)
                whereADR.Add(tblADMlinkADR.sOrgaID, dcMSD(MSD.sOrgaID))
                whereADR.Add(tblADMlinkADR.sOfficeCode, sOfficeCode)
                ' The address row is matched on organisation ID plus office code; when nothing
                ' matches, dcADR stays empty and the blank branch below runs.
                tableADR.DBSelect(tableADR.createWhere(whereADR, , , , True))
                If tableADR.TableValue.Rows.Count > 0 Then
                    dcADR = tableADR.getRow2dc()
                End If

                Dim column As String = String.Empty
                ' Maps each sU_ column to its plain counterpart, so on print side "1" a value such
                ' as sU_TelA1 is stored under the sTelA1 key that the MSD row uses.
                Dim dict As New Dictionary(Of String, String) From {
                    {tblADMlinkADR.sU_AddressA1, tblADMlinkADR.sAddressA1},
                    {tblADMlinkADR.sU_AddressB1, tblADMlinkADR.sAddressB1},
                    {tblADMlinkADR.sU_AddressC1, tblADMlinkADR.sAddressC1},
                    {tblADMlinkADR.sU_AddressNm1, tblADMlinkADR.sAddressNm1},
                    {tblADMlinkADR.sU_TelA1, tblADMlinkADR.sTelA1},
                    {tblADMlinkADR.sU_TelB1, tblADMlinkADR.sTelB1},
                    {tblADMlinkADR.sU_Yubin1, tblADMlinkADR.sYubin1},
                    {tblADMlinkADR.sU_AddressA2, tblADMlinkADR.sAddressA2},
                    {tblADMlinkADR.sU_AddressB2, tblADMlinkADR.sAddressB2},
                    {tblADMlinkADR.sU_AddressC2, tblADMlinkADR.sAddressC2},
                    {tblADMlinkADR.sU_AddressA3, tblADMlinkADR.sAddressA3},
                    {tblADMlinkADR.sU_AddressB3, tblADMlinkADR.sAddressB3},
                    {tblADMlinkADR.sU_AddressNm2, tblADMlinkADR.sAddressNm2},
                    {tblADMlinkADR.sU_AddressNm3, tblADMlinkADR.sAddressNm3},
                    {tblADMlinkADR.sU_Fax1, tblADMlinkADR.sFax1},
                    {tblADMlinkADR.sU_Fax2, tblADMlinkADR.sFax2},
                    {tblADMlinkADR.sU_Fax3, tblADMlinkADR.sFax3},
                    {tblADMlinkADR.sU_TelA2, tblADMlinkADR.sTelA2},
                    {tblADMlinkADR.sU_TelA3, tblADMlinkADR.sTelA3},
                    {tblADMlinkADR.sU_TelB2, tblADMlinkADR.sTelB2},
                    {tblADMlinkADR.sU_TelB3, tblADMlinkADR.sTelB3},
                    {tblADMlinkADR.sU_TelFaxD1, tblADMlinkADR.sTelFaxD1},
                    {tblADMlinkADR.sU_TelFaxD2, tblADMlinkADR.sTelFaxD2},
                    {tblADMlinkADR.sU_TelFaxD3, tblADMlinkADR.sTelFaxD3},
                    {tblADMlinkADR.sU_TelFaxE1, tblADMlinkADR.sTelFaxE1},
                    {tblADMlinkADR.sU_TelFaxE2, tblADMlinkADR.sTelFaxE2},
                    {tblADMlinkADR.sU_TelFaxE3, tblADMlinkADR.sTelFaxE3},
                    {tblADMlinkADR.sU_TelFaxF1, tblADMlinkADR.sTelFaxF1},
                    {tblADMlinkADR.sU_TelFaxF2, tblADMlinkADR.sTelFaxF2},
                    {tblADMlinkADR.sU_TelFaxF3, tblADMlinkADR.sTelFaxF3},
                    {tblADMlinkADR.sU_Yubin2, tblADMlinkADR.sYubin2},
                    {tblADMlinkADR.sU_Yubin3, tblADMlinkADR.sYubin3},
                    {tblADMlinkADR.sU_AddressC3, tblADMlinkADR.sAddressC3}
                }
                clsLog.Debug("sOfficeCode：" & sOfficeCode)
                ' Both branches add the same keys; a missing address row stores empty strings, so
                ' the preview shows blank address fields rather than the MSD's own values.
                If dcADR.Count > 0 Then
                    For Each column In tableADR.GetColumns
                        ' Print side "0" keeps only columns without "sU_", and "1" keeps only
                        ' columns with it, so exactly one address set is copied.
                        If ObjectPrintSide = "0" And column.Contains("sU_") Then
                            Continue For
                        ElseIf ObjectPrintSide = "1" And Not column.Contains("sU_") Then
                            Continue For
                        End If

                        Select Case column
                            ' Key columns (print side, office code, organisation ID) are not
                            ' address data and are never copied.
                            Case tblADMlinkADR.lPrintSide, tblADMlinkADR.sOfficeCode, tblADMlinkADR.sOrgaID
                            Case Else
                                If ObjectPrintSide = "0" Then
                                    updOfficeText = column
                                Else
                                    updOfficeText = dict(column)
                                End If
                                ' Dictionary.Add throws on a duplicate key, so the dictionary
                                ' passed in must not already hold these address keys, for example
                                ' from an earlier call.
                                dcOfficeCodeMasterMSD.Add(updOfficeText, dcADR(column))
                                clsLog.Debug(column & "：" & dcADR(column))
                        End Select
                    Next
                Else
                    For Each column In tableADR.GetColumns
                        If ObjectPrintSide = "0" And column.Contains("sU_") Then
                            Continue For
                        ElseIf ObjectPrintSide = "1" And Not column.Contains("sU_") Then
                            Continue For
                        End If

                        Select Case column
                            Case tblADMlinkADR.lPrintSide, tblADMlinkADR.sOfficeCode, tblADMlinkADR.sOrgaID
                            Case Else
                                If ObjectPrintSide = "0" Then
                                    updOfficeText = column
                                Else
                                    updOfficeText = dict(column)
                                End If
                                dcOfficeCodeMasterMSD.Add(updOfficeText, "")
                                clsLog.Debug(column & "：")
                        End Select
                    Next
                End If
                ret &= "<div class=""form-group enabled"">" & vbCrLf
                ret &= "<label class=""col-md-3 control-label"">%Edit_str_OfficeCode%</label>" & vbCrLf
                ret &= "<div class=""col-md-9"">" & vbCrLf
                ' The code is HTML-encoded and the label token is left for later replacement; the
                ' field is posted back under the name sOfficeCode.
                ret &= "<input type=""text"" class=""form-control"" id=""ID_sOfficeCode"" name=""sOfficeCode"" maxlength=""50"" value=""" & HttpUtility.HtmlEncode(sOfficeCode) & """ ime_on>" & vbCrLf
                ret &= "</div>" & vbCrLf
                ret &= "</div>" & vbCrLf
            End If
        End If

        Return ret
    End Function

    'オフィスコードマスタ使用時のプレビューHTML置換
    Protected Sub setPreview_HTML_UseOfficeCodeMaster(ByVal dbMSD As clsMSDTable, ByVal rowMSD As DataRow, ByVal dcOfficeCodeMasterMSD As Dictionary(Of String, String))
        ' Any failure is logged and only %PREVIEWPATH% gets the failure message; placeholders not
        ' yet set at that point stay unset.
        Try
            Dim objPV As New clsPreview
            Dim dcMSD As Dictionary(Of String, String) = dbMSD.getRow2dc()

            'プレビューPathの置換
            clsLog.Debug("プレビューPathの置換")
            Dim previewPath As String = ""
            Dim previewImage As String = ""
            Dim bEdit As Boolean = False
            ' Edit modes "0" and "14" make the preview editable via the bEdit flag passed to
            ' setPreviewHtml.
            Select Case Me("Edit_Mode")
                Case "0", "14"
                    bEdit = True
            End Select

            ' Only keys the MSD dictionary already has are overwritten; other office-code keys are
            ' logged as warnings and dropped.
            For Each Key As String In dcOfficeCodeMasterMSD.Keys
                If dcMSD.ContainsKey(Key) Then
                    dcMSD(Key) = dcOfficeCodeMasterMSD(Key)
                Else
                    clsLog.Warn("MSDにkeyが存在しない：" & Key)
                End If
            Next

            ' The preview is built from the merged values, and %baseURL% tokens in both the path
            ' and the image HTML are then replaced with the page's base URL.
            previewImage = objPV.setPreviewHtml(dcMSD, Nothing, dc_loginADM, dc_loginOGM, bEdit, previewPath, DBConnection, Session.SessionID.ToString(), -1)
            previewPath = previewPath.Replace("%baseURL%", baseURL)
            previewImage = previewImage.Replace("%baseURL%", baseURL)

            'PDFモード時は倍率1.75倍で表示する
            If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then
                Dim dValue As Double
                Dim zoom As String
                Dim zoom_stockURl As String

                Try
                    ' A missing or unparsable ImageScale falls back to 1, i.e. 100%.
                    dValue = Double.Parse(clsSettingXML._dcXMLValue(ConfigKeys.ImageScale))
                Catch ex As Exception
                    dValue = 1
                End Try

                ' With ImageScale "1.5" this builds "#zoom=150", which is swapped for "#zoom=175"
                ' so the PDF opens at 175%; a path without that exact fragment is left as it is.
                zoom = "#zoom=" & (dValue * 100).ToString
                zoom_stockURl = previewPath.Replace(zoom, "#zoom=175")
                setReplace_Value("%ZOOM_JS%", "window.open('" & zoom_stockURl & "','_target');")

            Else
                ' Outside PDF mode the zoom action clicks the preview image to open the lightbox.
                setReplace_Value("%ZOOM_JS%", "$('#PrvImage').trigger('click');")
            End If

            'JQLightBoxHTML
            setReplace_Value("%PREVIEWIMAGE%", previewImage)

            ' Only the text after the last "/" goes into %PREVIEWPATH%: "a/b/c.pdf" gives "c.pdf",
            ' and a path without "/" is used whole.
            Dim previewPaths() As String = previewPath.Split("/")
            Dim previewPathFirstName = previewPaths(previewPaths.Length - 1)
            setReplace_Value("%PREVIEWPATH%", previewPathFirstName)

            setReplace_Value("%previewpagepath%", "PreviewPage.aspx")
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            setReplace_Value("%PREVIEWPATH%", "プレビュー画像の生成に失敗しました。")
        End Try
    End Sub
#End Region

#Region "Edit_ChangeSyain用置換"
    ''' <summary>
    ''' Every placeholder is replaced at the end, with an empty string when the feature is off, so
    ''' no template token is left in the page.
    ''' </summary>
    Protected Sub set_Edit_ChangeSyain(ByVal rowMSD As DataRow)
        Dim S_SyainNo As String = String.Empty
        Dim E_SyainNo As String = String.Empty
        Dim SyainNo_input As String = String.Empty
        Dim Edit_ChangeSyainMode As String = String.Empty
        Dim Edit_ChangeSyainMode_editRtn As String = String.Empty
        Dim Edit_ChangeSyain_sSyainNo As String = String.Empty
        Dim Edit_ChangeSyainProc_js As String = String.Empty
        Dim form_updSyainNo As String = String.Empty
        Dim EditChangeSyainNoCommentOut As String = String.Empty
        Dim EditChangeSyainNo_Alert As String = String.Empty
        Dim EditChangeSyainNo_Alert_Save As String = String.Empty
        Dim EditChangeSyainNo_Alert_NoSave As String = String.Empty

        ' Needs the config switch ON, the OGM lEditChangeSyain flag "1" and iGaikinFlg "1" or "2";
        ' only lEditChangeSyain is checked for presence first.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            If Me.dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) AndAlso _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") AndAlso
                (_dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then

                clsLog.Debug("名刺連続編集フラグ Edit_ChangeSyain_Mode: " & Me("Edit_ChangeSyain_Mode"))
                ' In mode "1" the normal employee-number display is wrapped in HTML comment
                ' markers through %S_SyainNo%/%E_SyainNo% and replaced by an editable field with a
                ' change button.
                If Me("Edit_ChangeSyain_Mode").Equals("1") Then
                    S_SyainNo = "<!--"
                    E_SyainNo = "-->"

                    SyainNo_input &= clsCommon.gTab(4) & "<div class=""form-group"">" & vbCrLf
                    SyainNo_input &= clsCommon.gTab(4) & "<label class=""col-md-3 control-label"">%Edit_str_SyainNo%</label>" & vbCrLf
                    SyainNo_input &= clsCommon.gTab(4) & "<div class=""col-md-9"">" & vbCrLf
                    ' The current employee number is HTML-encoded into the input's value.
                    SyainNo_input &= clsCommon.gTab(4) & "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""50"" SIZE=""12"" NAME=""txt_sSyainNo"" VALUE=""" & HttpUtility.HtmlEncode(rowMSD(MSD.sSyainNo)) & """>" & vbCrLf
                    SyainNo_input &= clsCommon.gTab(4) & "<input type=""button"" class=""btn btn-primary"" value=""変更"" onclick=""JavaScript:Edit_ChangeSyainProc();"">" & vbCrLf
                    SyainNo_input &= clsCommon.gTab(4) & "</div>" & vbCrLf
                    SyainNo_input &= clsCommon.gTab(4) & "</div>" & vbCrLf

                    ' The generated script returns early if an operation is already running,
                    ' rejects an empty or invalid number, copies the number into the editChange
                    ' form and asks before discarding unsaved changes; only then does it submit.
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "if(isOperating()){" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(5) & "return;" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "}" & vbCrLf

                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "if(document.frm.txt_sSyainNo.value == """"){" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(5) & "alert(""募集人コード " & "は必須入力項目です。必ず入力してください。" & """);" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(5) & "return;" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "}" & vbCrLf

                    ' Client-side check of the entered number against the "募集人コード" rules with a
                    ' 50-character limit, the same limit as the input's MAXLENGTH.
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "if(IsOrgaIDsSyainNo( document.frm.txt_sSyainNo, ""募集人コード"", 50 ) == false){" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(5) & "return;" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "}" & vbCrLf

                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "InputCheck(document.frm.txt_sSyainNo, ""%ADM_str_SyainNo%"");" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "document.editChange.sSyainNo.value = document.frm.txt_sSyainNo.value;" & vbCrLf

                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "if(ChangeCheck() == false){" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "if(!confirm(""データが変更されています。データを保存しないで次のデータを編集しますか？"")){" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "return;" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "}" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "}" & vbCrLf

                    ' The operating flag is set before submitting, so a second click is stopped by
                    ' the isOperating check at the top of the script.
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "_isOperating=true;" & vbCrLf
                    ' Submitting is a deliberate navigation, so the before-unload warning is
                    ' turned off first.
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "notBefoewUnload();" & vbCrLf
                    Edit_ChangeSyainProc_js &= clsCommon.gTab(4) & "document.editChange.submit();" & vbCrLf

                    ' Hidden form posted to Edit_ChangeSyainSelect.aspx; the script fills its
                    ' sSyainNo from the text field just before submitting.
                    form_updSyainNo &= clsCommon.gTab(4) & "<form name=""editChange"" action=""Edit_ChangeSyainSelect.aspx"" method=""post"">" & vbCrLf
                    form_updSyainNo &= clsCommon.gTab(4) & "<input type=""hidden"" name=""sSyainNo"" value=""" & HttpUtility.HtmlEncode(rowMSD(MSD.sSyainNo)) & """>" & vbCrLf
                    form_updSyainNo &= clsCommon.gTab(4) & "</form>" & vbCrLf

                    ' The page that opened the editor decides the confirmation texts; coming from
                    ' Edit_ListMSD.aspx emits no confirm blocks and no "//" comment-out marker.
                    Dim backPage_search As String = Me("backPage_search")
                    Dim dlgMsg As String = String.Empty
                    Dim dlgMsgNotMove As String = String.Empty
                    Dim frmMsg As String = String.Empty
                    If backPage_search <> "Edit_ListMSD.aspx" Then
                        ' A back page other than these two still gets the confirm blocks and the
                        ' "//" marker, but with empty message text.
                        If backPage_search = "Edit_ChangeSyainStart.aspx" Then
                            dlgMsg = "検索画面に移動します。宜しいですか？"
                            frmMsg = "データを保存しないで検索画面へ戻りますか？"
                            dlgMsgNotMove = "編集済データ一覧画面へ移動します。宜しいですか？"
                        ElseIf backPage_search = "Edit_ChangeSyainList.aspx" Or backPage_search = "Edit_ChangeSyainList.aspx?EditChange=1" Then
                            dlgMsg = "編集済データ一覧画面へ移動します。宜しいですか？"
                            frmMsg = "データを保存しないで一覧へ戻りますか？"
                            dlgMsgNotMove = "編集済データ一覧画面へ移動します。宜しいですか？"
                        End If

                        EditChangeSyainNoCommentOut = "//"
                        EditChangeSyainNo_Alert &= "if( confirm(""" & dlgMsg & """) == false){" & vbCrLf
                        EditChangeSyainNo_Alert &= clsCommon.gTab(3) & "return;" & vbCrLf
                        EditChangeSyainNo_Alert &= clsCommon.gTab(2) & "}" & vbCrLf

                        EditChangeSyainNo_Alert_Save &= "if( confirm(""" & dlgMsgNotMove & """) == false){" & vbCrLf
                        EditChangeSyainNo_Alert_Save &= clsCommon.gTab(3) & "return;" & vbCrLf
                        EditChangeSyainNo_Alert_Save &= clsCommon.gTab(2) & "}" & vbCrLf

                        EditChangeSyainNo_Alert_NoSave &= "if( confirm(""" & frmMsg & """) == false){" & vbCrLf
                        EditChangeSyainNo_Alert_NoSave &= clsCommon.gTab(3) & "return;" & vbCrLf
                        EditChangeSyainNo_Alert_NoSave &= clsCommon.gTab(2) & "}" & vbCrLf
                    End If

                    ' The return hidden field keeps mode "1" unless the editor was opened from
                    ' Edit_ListMSD.aspx, where it is emptied so that going back leaves consecutive
                    ' mode.
                    If backPage_search <> "Edit_ListMSD.aspx" Then
                        Edit_ChangeSyainMode_editRtn = "<input type=""hidden"" name=""Edit_ChangeSyain_Mode"" value=""1"">"
                    Else
                        Edit_ChangeSyainMode_editRtn = "<input type=""hidden"" name=""Edit_ChangeSyain_Mode"" value="""">"
                    End If
                    ' The forward hidden fields always carry mode "1" and the current employee
                    ' number, HTML-encoded, so the next request stays in consecutive mode.
                    Edit_ChangeSyainMode = "<input type=""hidden"" name=""Edit_ChangeSyain_Mode"" value=""1"">"
                    Edit_ChangeSyain_sSyainNo = "<input type=""hidden"" name=""sSyainNo"" value=""" & HttpUtility.HtmlEncode(rowMSD(MSD.sSyainNo)) & """>"
                Else
                    ' Outside mode "1" only an empty mode field is emitted and all other
                    ' placeholders stay empty.
                    Edit_ChangeSyainMode = clsCommon.gTab(4) & "<input type=""hidden"" name=""Edit_ChangeSyain_Mode"" value="""">"
                End If
            End If
        End If

        setReplace_Value("%S_SyainNo%", S_SyainNo)
        setReplace_Value("%E_SyainNo%", E_SyainNo)
        setReplace_Value("%SyainNo_input%", SyainNo_input)

        setReplace_Value("%hidden_Edit_ChangeSyain_Mode%", Edit_ChangeSyainMode)
        setReplace_Value("%hidden_Edit_ChangeSyain_Mode_editRtn%", Edit_ChangeSyainMode_editRtn)
        setReplace_Value("%hidden_Edit_ChangeSyain_sSyainNo%", Edit_ChangeSyain_sSyainNo)
        setReplace_Value("%Edit_ChangeSyainProc_js%", Edit_ChangeSyainProc_js)

        setReplace_Value("%form_updSyainNo%", form_updSyainNo)
        setReplace_Value("%EditChangeSyainNoCommentOut%", EditChangeSyainNoCommentOut)
        setReplace_Value("%EditChangeSyainNo_Alert%", EditChangeSyainNo_Alert)
        setReplace_Value("%EditChangeSyainNo_Alert_Save%", EditChangeSyainNo_Alert_Save)
        setReplace_Value("%EditChangeSyainNo_Alert_NoSave%", EditChangeSyainNo_Alert_NoSave)
    End Sub

    ''' <summary>
    ''' Returns a page name as an Object; print side "0" chooses between the start page and the
    ''' change list, and any other print side returns Edit_ListMSD.aspx.
    ''' </summary>
    Protected Function getBackURL_Edit_ChangeSyain(ByVal rowMSD As DataRow) As Object
        Dim backURL As Object = "Edit_ChangeSyainStart.aspx"

        If rowMSD(MSD.lPrintSide).ToString = "0" Then
            Dim rec As Integer = 0
            Dim tblchangelist As New clsDataTable(tblEditChangeSyainList.tablename)
            Dim where As New Dictionary(Of String, String)

            ' Counts change-list records for the logged-in user's organisation ID and employee
            ' number.
            where.Add(OGM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
            where.Add(ADM.sSyainNo, dc_loginADM(ADM.sSyainNo))

            rec = tblchangelist.DBSelectCount(tblchangelist.createWhere(where), True)
            ' Any existing record sends the user back to the edited-data list instead of the start
            ' page.
            If rec > 0 Then
                backURL = "Edit_ChangeSyainList.aspx"
            End If

            ' Checked after the count, so these edit modes always return to the list with
            ' EditChange=1, whatever the count.
            Select Case Me("Edit_Mode")
                'PDF作成できなかった場合、一覧に戻す為、遷移先を一覧に設定、絵文字内選択の場合、検索一覧へ戻す
                Case "2", "6", "7", "8", "9", "10", "11", "12", "13"
                    backURL = "Edit_ChangeSyainList.aspx?EditChange=1"
            End Select
        Else
            backURL = "Edit_ListMSD.aspx"
        End If

        Return backURL
    End Function
#End Region

End Class
