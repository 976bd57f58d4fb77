' Builds the page for editing one organization's input-form layout, with one table row per form
' item and one column per setting. mainProc loads the organization into dcOGM, fills page
' placeholders and calls makeHTML, which builds the ordered column list and passes it to the base
' page's Make_ListHTML. The overrides Make_View and Make_LINE write the header cells and body rows
' from that list shape. Make_LINE asks check_isHiddenItem, for each cell, whether to write a
' hidden input instead of a control, and it gets each cell's value from valueConvertTableData.
' dcOGM and dbMSD are set in mainProc and read during rendering, so setOrgaID must run before
' makeHTML.
Imports BizCardWEB.clsCommon
Imports System.Text
Imports System.Web
Imports BizCardWEB.ConfigKeys
Imports BizCardWEB.clsWebCommon

Public Class MakeInputForm_Edit
    Inherits List_PageBase
    ''' <summary>
    ''' Table object created in mainProc. Make_LINE uses its column list to decide which form items
    ''' get a row, and each column's MaxLength to show the input size limit.
    ''' </summary>
    Protected dbMSD As clsMSDTable
    ''' <summary>
    ''' Row of the OGM table for the organization being edited, keyed by column name. makeHTML,
    ''' Make_LINE and Make_View read its iInputRestrictIppan and iInputRestrictShonin flags to
    ''' decide whether the read-only columns appear.
    ''' </summary>
    Protected dcOGM As Dictionary(Of String, String)

#Region "初期処理"
    ''' <summary>
    ''' The isStartProc flag makes this setup run at most once per page instance, even if startProc
    ''' is called again.
    ''' </summary>
    Protected Overrides Sub startProc()
        If isStartProc = True Then Exit Sub

        getDBsessionData()
        setBackURL()
        setSideBar()
        isStartProc = True

        'EDITの場合
        replace_editUnload()
    End Sub

#End Region
    Public Overrides Sub mainProc()
        ' Must be created before makeHTML, because Make_LINE reads its columns for row filtering
        ' and for size limits.
        dbMSD = New clsMSDTable("", DBConnection)
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        'レイアウト選択
        HTMLFileName = "MakeInputForm_Edit.html"

        ' Must come before makeHTML, which reads dcOGM directly when it decides on the read-only
        ' column.
        setOrgaID()
        setBackURLPage()

        setPrintSide()

        'フィルタ付きドロップダウン検索機能
        If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
            ' With the filtered dropdown feature on, the page template's placeholder loads the
            ' search script. When it is off, the placeholder becomes empty so no script tag is
            ' left behind.
            setReplace_Value("%filterEditDdl_js%", "<script src=""../js/SentakuSearch.js""></script>")
        Else
            setReplace_Value("%filterEditDdl_js%", "")
        End If


        ' Runs last, after the org, print side and script placeholders have been set.
        makeHTML()
    End Sub

    '使用中の企業ＩＤを取得
    Protected Sub setOrgaID()
        ' Stays empty unless the logged-in admin's org ID is "0". In that case the %ORGAIDVALUE%
        ' placeholder is filled with an empty string.
        Dim sOrgaID As String = ""

        Dim getParamDic As New Dictionary(Of String, String)
        ' md=7 is sent with every error redirect, so the error page links back to the same org
        ' selection mode that setBackURLPage uses.
        getParamDic.Add("md", "7")

        ' Only a login whose org ID is "0" picks the organization from the request. The org ID is
        ' read from Me.Item("sOrgaID"), and dcOGM is loaded only in this branch.
        If dc_loginADM("sOrgaID").Equals("0") Then
            Try
                clsLog.Debug("編集を行う企業のID : " & Me.Item("sOrgaID"))
                ' A request with no organization ID goes straight to the error page, which links
                ' back to SelectOrga.aspx.
                If Me.Item("sOrgaID").Equals("") Then Response.Redirect(SendErrPage("%MakeInputForm_Edit_Msg_Error001%", "SelectOrga.aspx", getParamDic))
                sOrgaID = Me.Item("sOrgaID")
                Dim dbOGM As New clsDataTable("OGM", Me.DBConnection)
                Dim dicWhere As New Dictionary(Of String, String)
                dicWhere.Add("sOrgaID", Me.Item("sOrgaID"))
                dbOGM.DBSelect(dbOGM.createWhere(dicWhere))
                ' An ID with no matching OGM row is treated like a missing ID and sent to the same
                ' error page.
                If dbOGM.TableValue.Rows.Count > 0 Then
                    dcOGM = dbOGM.getRow2dc
                Else
                    Response.Redirect(SendErrPage("%MakeInputForm_Edit_Msg_Error001%", "SelectOrga.aspx", getParamDic))
                End If
            Catch ex As Exception
                clsLog.Err(ex.Message, ex)
                Response.Redirect(SendErrPage("%MakeInputForm_Edit_Msg_Error001%", "SelectOrga.aspx", getParamDic))
            End Try
        End If
        clsLog.Debug("sOrgaID" & sOrgaID)
        setReplace_Value("%ORGAIDVALUE%", sOrgaID)
    End Sub

    Protected Sub setBackURLPage()
        ' The back link always returns to the organization selection page in mode 7. It does not
        ' depend on where the user came from.
        Dim strBackURL As String = "SelectOrga.aspx?md=7"
        setReplace_Value("%BACK_URL%", strBackURL)
    End Sub

    Protected Sub setPrintSide()
        Dim printSideStr = String.Empty
        ' Defaults to "0". It only becomes "1" for an explicit "1" in the request. For example, a
        ' value of "2" matches neither case, so the caption stays empty and side 0 is written out.
        Dim lPrintSide As String = CStr(0)
        Select Case Me.Item("lPrintSide")
            Case "", "0"
                printSideStr = "%MakeInputForm_Edit_str_PrintSide0%"
                ' An empty or missing print side is normalized to "0" in the browser data, so
                ' later reads of lPrintSide see "0" rather than "".
                Me.browserData("lPrintSide") = "0"
            Case "1"
                printSideStr = "%MakeInputForm_Edit_str_PrintSide1%"
                lPrintSide = "1"
        End Select
        setReplace_Value("%printSideStr%", printSideStr)
        setReplace_Value("%lPrintSide%", lPrintSide)
    End Sub
    Protected Sub makeEditInputForm()

    End Sub

    Protected Sub makeHTML()
        ' Each entry is {column name, caption placeholder, list flag}. The order of entries is the
        ' left-to-right order of the table columns, both in the header and in every row.
        Dim ViewColumnList = New List(Of List(Of String))
        Dim Column As List(Of String)
        ' One scratch list is cleared and refilled for each column. Each entry is stored as a new
        ' copy, so the next Clear does not empty the entries already added.
        Column = New List(Of String)
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.isHidden, "%MakeInputForm_Edit_str_IsHidden%", clsCommon.ListFlg.noAction})
        ViewColumnList.Add(New List(Of String)(Column))
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.lSort, "%MakeInputForm_Edit_str_SortAction%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))

        Column.Clear()
        ' A pseudo-column that has no database field of its own. Make_LINE fills it with the
        ' default view name from the org-"0" template rows.
        Column.AddRange(New String() {"baseViewName_action", "%MakeInputForm_Edit_str_BaseViewName%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.sViewName, "%MakeInputForm_Edit_str_ViewName%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.sGroupName, "%MakeInputForm_Edit_str_GroupName%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))

        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.minStrCount, "%MakeInputForm_Edit_str_MinStrCount%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.dispSize, "%MakeInputForm_Edit_str_DispSize%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.iNeed, "%MakeInputForm_Edit_str_Need%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))

        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.inputHan, "%MakeInputForm_Edit_str_InputHan%", clsCommon.ListFlg.noAction})
        ViewColumnList.Add(New List(Of String)(Column))

        ' Optional columns are added only when their setting is switched on. The table's width
        ' therefore changes with the configuration, and header and rows stay aligned because both
        ' are built from this one list.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") Then
            Column.Clear()
            Column.AddRange(New String() {MakeInputForm.HankakuCheck, "%MakeInputForm_Edit_str_HankakuCheck%", clsCommon.ListFlg.noAction})
            ViewColumnList.Add(New List(Of String)(Column))
        End If

        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.inputZen, "%MakeInputForm_Edit_str_InputZen%", clsCommon.ListFlg.noAction})
        ViewColumnList.Add(New List(Of String)(Column))


        If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
            Column.Clear()
            Column.AddRange(New String() {MakeInputForm.filterEditDdlFlg, "%MakeInputForm_Edit_str_filterEditDdlFlg%", clsCommon.ListFlg.noAction})
            ViewColumnList.Add(New List(Of String)(Column))
        End If

        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.genkoType, "%MakeInputForm_Edit_str_GenkoType%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))

        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.exampleSentence, "%MakeInputForm_Edit_str_ExampleSentence%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))
        Column.Clear()
        Column.AddRange(New String() {MakeInputForm.iIndependentFlg, "%MakeInputForm_Edit_str_IndependentFlg%", clsCommon.ListFlg.view})
        ViewColumnList.Add(New List(Of String)(Column))

        ' The read-only column appears when either restriction (general or approver) is enabled
        ' for the organization. Make_View and Make_LINE then write one cell for each enabled
        ' restriction.
        If dcOGM(OGM.iInputRestrictIppan).Equals("1") _
            Or dcOGM(OGM.iInputRestrictShonin).Equals("1") Then
            Column.Clear()
            Column.AddRange(New String() {"readOnlyType_action", "%MakeInputForm_Edit_str_ReadOnlyType%", clsCommon.ListFlg.noAction})
            ViewColumnList.Add(New List(Of String)(Column))
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_checkCode).Equals("1") Then
            Column.Clear()
            Column.AddRange(New String() {MakeInputForm.codeCheck, "%MakeInputForm_Edit_str_codeCheck%", clsCommon.ListFlg.view})
            ViewColumnList.Add(New List(Of String)(Column))
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_AlertOnFocus).Equals("ON") Then
            Column.Clear()
            Column.AddRange(New String() {MakeInputForm.AlertOnFocus, "%MakeInputForm_Edit_str_AlertOnFocus%", clsCommon.ListFlg.view})
            ViewColumnList.Add(New List(Of String)(Column))
        End If

        ' Passes the finished column list and the MakeInputForm table name to the shared list
        ' builder.
        Make_ListHTML(MakeInputForm.tableName, ViewColumnList, Nothing, 1, 99)
    End Sub

    Protected Overrides Sub setBackValue()
    End Sub


    ''' <summary>
    ''' Returns the text that Make_LINE puts into each control. For flag columns it returns the
    ''' attribute "checked" or nothing, and for other columns it returns the HTML-encoded database
    ''' value. A DBNull value becomes an empty string first.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        Select Case ColumnName
            Case MakeInputForm.isHidden, MakeInputForm.iNeed, MakeInputForm.inputHan, MakeInputForm.inputZen,
                  MakeInputForm.iIndependentFlg, MakeInputForm.filterEditDdlFlg, MakeInputForm.HankakuCheck
                ' Only the exact string "1" counts as on. For example, a value of 0, NULL or
                ' "true" gives "", so the checkbox is left unchecked.
                Return IIf(DBNull2String(row(ColumnName)).Equals("1"), "checked", "")
            Case "readOnlyType_action"
                ' Returns the raw readOnlyType code ("1", "2" or "3"). Make_LINE turns it into the
                ' two checkboxes.
                Return DBNull2String(row("readOnlyType"))
            Case "baseViewName_action", "lSort_action"
                ' These pseudo-columns have no row value. Make_LINE writes their cells directly
                ' from the row and does not use this result.
                Return False
            Case Else
                ' Encoding here means the value can go straight into a value="..." attribute in
                ' Make_LINE.
                Return HttpUtility.HtmlEncode(DBNull2String(row(ColumnName)))
        End Select
    End Function


    ''' <summary>
    ''' Writes the table body, one &lt;tr&gt; per form item. Within a row, the cells follow the
    ''' order of ViewColumnList, and then come hidden inputs that carry the row's keys so that each
    ''' posted row can be matched back to its record.
    ''' </summary>
    Public Overrides Function Make_LINE(ByVal dbList As clsDataTable, ByVal ViewColumnList As List(Of List(Of String)), Optional ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional boxState As Integer = 1) As String
        Dim Tag As New StringBuilder
        ' These are the table's key columns, plus three extra fields added below, all posted as
        ' hidden inputs after every row's cells.
        Dim keyColumns As List(Of String) = dbList.GetTableKey
        ' InputType, ItemType and sColumn are added so they are posted with each row's keys.
        keyColumns.Add("InputType") '判定フラグを追加
        keyColumns.Add("ItemType") '判定フラグを追加
        keyColumns.Add("sColumn") '登録で項目名の既定値を引く項目

        Dim dcRow As Integer = 1
        ' Loads the template rows of organization "0" for the same print side. Their sViewName
        ' values appear as the default-name column beside the organization's own names.
        Dim dbMakeFm As New clsDataTable("MakeInputForm", Me.DBConnection)
        Dim dic As New Dictionary(Of String, String)
        dic.Add("sOrgaID", "0")
        dic.Add("lPrintSide", Me.Item("lPrintSide"))

        dbMakeFm.DBSelect(dbMakeFm.createWhere(dic))

        Dim dcColumn = New Dictionary(Of String, DataRow)
        For Each dr As DataRow In dbMakeFm.TableValue.Rows
            ' Keyed by sColumn, so two template rows with the same sColumn would make Add throw.
            ' The baseViewName cell later looks up every displayed row's sColumn in this
            ' dictionary.
            dcColumn.Add(dr("sColumn"), dr)
        Next

        Dim lstMSDColumn = dbMSD.GetColumns

        For Each row As DataRow In dbList.TableValue.Rows
            ' A row is skipped when its sColumn is not a column of the MSD table, or when it is
            ' one of the four split name/reading fields, unless its sColumn is exactly "Name" or
            ' "Rubi". For example, "sNameSei" is skipped, while "Name" is kept even if the MSD
            ' table has no such column.
            If lstMSDColumn.Contains(row("sColumn")) = False Or row("sColumn").Equals("sNameSei") _
                                 Or row("sColumn").Equals("sNameMei") Or row("sColumn").Equals("sRubiStsSei") Or row("sColumn").Equals("sRubiStsMei") Then
                If row("sColumn").Equals("Name") = False And row("sColumn").Equals("Rubi") = False Then
                    Continue For
                End If
            End If

            '行
            Tag.AppendLine(gTab(6) & "<tr>")
            For Each ViewColumn As List(Of String) In ViewColumnList
                Dim columnName As String = ViewColumn(0)
                Dim viewName As String = ViewColumn(1)
                ' A cell counts as disabled when the list flag string is "2". In that case only
                ' the checkbox cells get an extra noaction class.
                Dim disabled As Boolean = ViewColumn(2).Equals("2")

                Dim strValue = valueConvertTableData(columnName, row)

                '非表示項目の場合、そのままinputタグのHIDDENへ
                If Me.check_isHiddenItem(row, columnName) Then
                    Tag.AppendLine(gTab(7) & "<td nowrap="""">")
                    Tag.Append("<INPUT TYPE=""hidden"" NAME=""" & columnName & """ value=""" & HttpUtility.HtmlEncode(row(columnName)) & """>")
                    If columnName.Equals("dispSize") Then
                        ' A hidden dispSize also posts inputSize with the same value, so the
                        ' posted fields match those of a visible dispSize cell, which writes
                        ' inputSize too.
                        Tag.Append("<INPUT TYPE=""hidden"" NAME=""inputSize"" value=""" & HttpUtility.HtmlEncode(row(columnName)) & """>")
                    End If
                    Tag.Append("</td>")
                Else
                    ' Pseudo-columns whose names contain "action" are let through even though
                    ' dbList has no such field. For any other column missing from dbList, nothing
                    ' is written except the log line.
                    If dbList.GetColumns.Contains(columnName) Or columnName.Contains("action") Then
                        Select Case columnName
                            Case MakeInputForm.isHidden, MakeInputForm.iNeed, MakeInputForm.inputHan, MakeInputForm.inputZen,
                                 MakeInputForm.iIndependentFlg, MakeInputForm.HankakuCheck

                                Tag.Append(gTab(7) & "<td class=center ")
                                If disabled Then Tag.Append(" class=""noaction""")
                                Tag.Append(">")
                                ' The checkbox's onclick calls disChecked with this column's
                                ' checkboxes and its chkAll_ header box, which Make_View writes
                                ' for the same columns.
                                Tag.AppendLine("<input type=""checkbox"" name=""" & columnName & """ value=""1"" onclick=""JavaScript:disChecked(document.frm." & columnName & ",document.frm.chkAll_" & columnName & ");"" " & strValue & " >  </td>")
                            Case MakeInputForm.filterEditDdlFlg
                                Tag.Append(gTab(7) & "<td class=center ")
                                If disabled Then Tag.Append(" class=""noaction""")
                                Tag.Append(">")
                                ' Item types 1, 6 and 8 get a checkbox, unless the "selection
                                ' lists only" setting is on, in which case a hidden "0" is
                                ' written. sPartsSentaku1 to sPartsSentaku4 always get a checkbox.
                                ' Every other item posts a hidden 0.
                                If row(MakeInputForm.genkoType).Equals(1) Or row(MakeInputForm.genkoType).Equals(6) Or row(MakeInputForm.genkoType).Equals(8) Then
                                    If clsSettingXML._dcXMLValue(FilterEditDdlSentakuOnly).Equals("ON") Then
                                        Tag.AppendLine("<input type=""hidden"" name=""" & columnName & """ value=""0"" " & strValue & " >  </td>")
                                    Else
                                        Tag.AppendLine("<input type=""checkbox"" name=""" & columnName & """ value=""1"" " & strValue & " >  </td>")
                                    End If
                                ElseIf row(MakeInputForm.sColumn).Equals("sPartsSentaku1") Or row(MakeInputForm.sColumn).Equals("sPartsSentaku2") Or row(MakeInputForm.sColumn).Equals("sPartsSentaku3") Or row(MakeInputForm.sColumn).Equals("sPartsSentaku4") Then
                                    Tag.AppendLine("<input type=""checkbox"" name=""" & columnName & """ value=""1"" " & strValue & " >  </td>")
                                Else
                                    Tag.AppendLine("<input type=""hidden"" name=""" & columnName & """ value=""0"" " & strValue & " >  </td>")
                                End If

                            Case "readOnlyType_action"
                                Dim chkd_i() As String = {"", ""}
                                ' readOnlyType is a two-bit code: 1 = general restricted, 2 =
                                ' approver restricted, 3 = both. For example, a stored 3 checks
                                ' both boxes. Each checkbox posts its own value (1 or 2), so the
                                ' two posted values add back to the code.
                                Select Case strValue
                                    Case "1"
                                        chkd_i(0) = "checked"
                                    Case "2"
                                        chkd_i(1) = "checked"
                                    Case "3"
                                        chkd_i(0) = "checked"
                                        chkd_i(1) = "checked"
                                End Select

                                ' A cell is written only for each restriction the organization has
                                ' enabled. This matches the header, which has colspan 1 or 2 and
                                ' one subhead per enabled restriction.
                                If dcOGM("iInputRestrictIppan").Equals("1") Then
                                    Tag.Append(gTab(7) & "<td class=center class=""noaction"">")
                                    Tag.Append("<input type=""checkbox"" name=""ippan"" value=""1"" onclick=""JavaScript:disChecked(document.frm.ippan,document.frm.chkAll_ippan);"" " & chkd_i(0) & " ></td>")
                                End If
                                If dcOGM("iInputRestrictShonin").Equals("1") Then
                                    Tag.Append(gTab(7) & "<td class=center class=""noaction"" >")
                                    Tag.Append("<input type=""checkbox"" name=""shonin"" value=""2""  onclick=""JavaScript:disChecked(document.frm.shonin,document.frm.chkAll_shonin);"" " & chkd_i(1) & " ></td>")
                                End If

                            Case "baseViewName_action"
                                ' Shows the org-"0" template's name for the same sColumn. An
                                ' sColumn that has no template row would make the dictionary
                                ' lookup throw.
                                Tag.Append("<td id=""" & row("sColumn") & """ nowrap="""" align=""right"">" & HttpUtility.HtmlEncode(dcColumn(row("sColumn"))("sViewName")) & "</td>")
                            Case "lSort_action"
                                ' The lPatternID row is shown with an empty sort cell.
                                If row("sColumn").Equals("lPatternID") Then
                                    Tag.Append("<td nowrap="""" align=""center""></td>")
                                Else
                                    Tag.Append("<td nowrap="""" align=""center"">" & row("lSort") & "</td>")
                                End If
                            Case MakeInputForm.genkoType
                                ' The seven slots map to option values 0, 1, 6, 7, 8, 10 and 11,
                                ' in that order. An unknown stored value marks option 0 as
                                ' selected. Options 7, 8, 10 and 11 are written only under the
                                ' conditions below, so a stored value whose option is not written
                                ' leaves nothing selected, and the browser then shows the first
                                ' option.
                                Dim chkd_g() As String = {"", "", "", "", "", "", ""}
                                Select Case strValue
                                    Case "0"
                                        chkd_g(0) = "selected"
                                    Case "1"
                                        chkd_g(1) = "selected"
                                    Case "6"
                                        chkd_g(2) = "selected"
                                    Case "7"
                                        chkd_g(3) = "selected"
                                    Case "8"
                                        chkd_g(4) = "selected"
                                    Case "10"
                                        chkd_g(5) = "selected"
                                    Case "11"
                                        chkd_g(6) = "selected"
                                    Case Else
                                        chkd_g(0) = "selected"
                                End Select
                                Tag.AppendLine("<td nowrap="""" align=""right"">")
                                Tag.AppendLine("<SELECT name=""genkoType"" class=""form-control width-auto"">")
                                Tag.AppendLine("<option value=""0"" " & chkd_g(0) & " >%MakeInputForm_Edit_str_Text%</option>")
                                Tag.AppendLine("<option value=""1"" " & chkd_g(1) & " >%MakeInputForm_Edit_str_Select%</option>")
                                Tag.AppendLine("<option value=""6"" " & chkd_g(2) & " >%MakeInputForm_Edit_str_TextAndSelect%</option>")

                                ' The domain option (7) is offered only for items whose sColumn
                                ' contains "sEmail".
                                If row("sColumn").contains("sEmail") Then
                                    Tag.AppendLine("<option value=""7"" " & chkd_g(3) & " >%MakeInputForm_Edit_str_Domain%</option>")
                                End If

                                ' The Kyoten option (8) needs both the Kyoten master mode and one
                                ' of the three department-name columns.
                                If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
                                    Select Case row("sColumn")
                                        Case "sBusyoNm1", "sBusyoNm2", "sBusyoNm3"
                                            Tag.AppendLine("<option value=""8"" " & chkd_g(4) & " >%MakeInputForm_Edit_str_Kyoten%</option>")
                                    End Select
                                End If

                                If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_AddGenkoType).Equals("ON") Then
                                    ' The comparison is case-insensitive, so the two combined
                                    ' types (10 and 11) are offered for every item except the
                                    ' three email columns.
                                    Select Case row("sColumn").ToString.ToLower
                                        Case "semail", "semail2", "semail3"
                                        Case Else
                                            Tag.AppendLine("<option value=""10"" " & chkd_g(5) & " >%MakeInputForm_Edit_str_TextSelect%</option>")
                                            Tag.AppendLine("<option value=""11"" " & chkd_g(6) & " >%MakeInputForm_Edit_str_SelectText%</option>")
                                    End Select
                                End If

                                Tag.AppendLine("</SELECT>")
                                Tag.AppendLine("</td>")

                            Case MakeInputForm.dispSize

                                Tag.AppendLine("<td nowrap="""">")

                                ' Defaults to -1 when the MSD table has no column with this item's
                                ' name. A non-string DataColumn also reports a MaxLength of -1.
                                Dim inputSize As Integer = "-1"
                                If Not IsNothing(dbMSD.TableValue.Columns.Item(row("sColumn"))) _
                                    Then inputSize = dbMSD.TableValue.Columns.Item(row("sColumn")).MaxLength

                                ' inputSize is always posted, so the limit comes back with the
                                ' form, whether the size box is shown or not.
                                Tag.AppendLine("<INPUT TYPE=""hidden"" NAME=""inputSize"" value=""" & inputSize.ToString & """>")

                                If inputSize > 0 Then
                                    ' Only items that have a positive length limit get an editable
                                    ' size box, with the limit shown after it. For example, a
                                    ' MaxLength of 50 shows a box followed by "(50)".
                                    Tag.AppendLine("<input  class=""form-control ime_on"" style=""width:initial;width:auto;""size=""3"" type=""text"" name=""" & columnName & """ value=""" & strValue & """ >(" & inputSize.ToString & ")")
                                Else
                                    ' Items without a limit post the -1 (or 0) as their dispSize
                                    ' value in place of a visible box.
                                    Tag.AppendLine("<INPUT TYPE=""hidden"" NAME=""" & columnName & """ value=""" & inputSize.ToString & """>")
                                End If


                                Tag.AppendLine("</td>")

                            Case MakeInputForm.lSort
                                If row("sColumn").Equals("lPatternID") Then
                                    Tag.Append("<td nowrap="""" align=""center"" name=""num_data""></td>")
                                Else
                                    Tag.Append("<td nowrap="""" align=""center"" name=""num_data"">" & row("lSort") & "</td>")
                                End If
                                ' The sort value is both shown in the num_data cell and posted as
                                ' a hidden lSort. The lPatternID row shows an empty cell but still
                                ' posts its sort value.
                                Tag.AppendLine("<INPUT TYPE=""hidden"" NAME=""lSort"" value=""" & row("lSort") & """>")

                            Case MakeInputForm.exampleSentence, MakeInputForm.AlertOnFocus
                                Tag.Append("<td nowrap="""">")
                                ' The visible box is named with a _text suffix, and the same value
                                ' goes into a hidden input under the real column name, so each row
                                ' posts both fields.
                                Tag.Append("<input  class=""form-control ime_on width-l"" size=""20"" type=""text"" name=""" & columnName & "_text" & """ value=""" & strValue & """ >")
                                Tag.Append("<input  type=""hidden"" name=""" & columnName & """ value=""" & strValue & """ >")
                                Tag.Append("</td>")

                            Case MakeInputForm.sViewName, MakeInputForm.sGroupName
                                Tag.Append("<td nowrap="""">")
                                Tag.Append("<input  class=""form-control ime_on width-l"" size=""20"" type=""text"" name=""" & columnName & "_text" & """ value=""" & strValue & """ >")
                                Tag.Append("<input  type=""hidden"" name=""" & columnName & """ value=""" & strValue & """ >")
                                Tag.Append("</td>")

                            Case MakeInputForm.codeCheck
                                Dim chkd_c() As String = {"", ""}
                                Select Case strValue
                                    Case "1"
                                        chkd_c(1) = "selected"
                                    Case Else
                                        chkd_c(0) = "selected"
                                End Select
                                Tag.AppendLine("<td nowrap="""" align=""right"">")
                                Tag.AppendLine("<SELECT name=""codeCheck"" class=""form-control width-auto"">")
                                Tag.AppendLine("<option value=""0"" " & chkd_c(0) & " >%MakeInputForm_Edit_str_codeCheck_non%</option>")
                                Tag.AppendLine("<option value=""1"" " & chkd_c(1) & " >%MakeInputForm_Edit_str_codeCheck_alfahan%</option>")
                                Tag.AppendLine("</SELECT>")
                                Tag.AppendLine("</td>")
                            Case Else
                                ' Fallback for the remaining database columns, such as
                                ' minStrCount. Integer columns get a narrow box with ime_off, and
                                ' all others get a width-20 box with ime_on.
                                Dim input_format As String = ""
                                Tag.Append("<td nowrap="""">")
                                Dim dbType As String = ""
                                dbType = dbList.TableValue.Columns(columnName).DataType.ToString
                                If dbType.Contains("Int") Then
                                    ' This string closes the class attribute's quote and adds a
                                    ' size attribute, so that the next line writes, for example,
                                    ' class="form-control ime_off" size="3".
                                    input_format = "ime_off"" size=""3"
                                Else
                                    input_format = "ime_on "" size=""20"
                                End If

                                Tag.Append("<input  class=""form-control " & input_format & """ type=""text"" name=""" & columnName & """ value=""" & strValue & """ >")

                                Tag.Append("</td>")
                        End Select
                    Else
                        clsLog.Debug(columnName & "はDB" & dbList.TableName & "に存在しないカラムです。")
                    End If
                    Tag.AppendLine("")
                End If
            Next
            'キー項目の受け渡し
            For Each strKeyColumn As String In keyColumns
                ' Each key column, and also InputType, ItemType and sColumn, is posted as an
                ' HTML-encoded hidden value for the row.
                Tag.Append("<INPUT TYPE=""hidden"" NAME=""" & strKeyColumn & """ VALUE=""" & HttpUtility.HtmlEncode(row(strKeyColumn).ToString) & """>" & vbCrLf)
            Next

            Tag.Append(gTab(6) & "</tr>" & vbCrLf)
        Next

        Return Tag.ToString
    End Function

    ''' <summary>
    ''' Decides whether a cell is written as a hidden input instead of an editable control. The
    ''' item's sColumn name is checked first, and then its item type.
    ''' </summary>
    Protected Function check_isHiddenItem(row As DataRow, column As String) As Boolean
        Dim ret As Boolean = False
        ' The row's ItemType must parse as an integer. A value of 0 falls back to genkoType, so an
        ' item with no explicit type is judged by its input type. For example, ItemType 0 with
        ' genkoType 1 is treated as type 1 below.
        Dim itemType As Integer = Integer.Parse(row("ItemType"))
        If itemType.Equals(0) Then itemType = Integer.Parse(row("genkoType"))

        ' The checks use substrings and are tried in order, so an sColumn containing "Name" is
        ' matched here before the Rubi, Gaiji, Busho and Biko checks. A column that is listed for
        ' the matched name returns at once, while any other column falls through to the item-type
        ' rules.
        If row("sColumn").Contains("Name") Then
            Select Case column
                Case "isHidden", "dispSize", "minStrCount", "inputHan", "inputZen", "genkoType",
                    "filterEditDdlFlg", "AlertOnFocus"
                    ' On print side 1, the name item's isHidden checkbox stays editable, and the
                    ' listed column returns false without reaching the item-type rules.
                    If row("lPrintSide") = 1 And column.Equals("isHidden") Then
                    Else
                        ret = True
                    End If
                    Return ret
            End Select
        ElseIf row("sColumn").Contains("Rubi") Then
            Select Case column
                Case "dispSize", "minStrCount", "genkoType",
                    "filterEditDdlFlg", "AlertOnFocus"
                    ret = True
                    Return ret
            End Select
        ElseIf row("sColumn").Contains("sGaiji") Then
            Select Case column
                Case "dispSize", "minStrCount", "inputHan", "inputZen", "genkoType",
                    "filterEditDdlFlg", "codeCheck", "AlertOnFocus"
                    ret = True
                    Return ret
            End Select
        ElseIf row("sColumn").Contains("sBusho") Then
            Select Case column
                Case "inputHan", "inputZen", "filterEditDdlFlg"
                    ret = True
                    Return ret
                Case "AlertOnFocus"
                    ' The focus alert is hidden only for selection-type (genkoType "1") items. For
                    ' other input types, AlertOnFocus falls through to the item-type check.
                    If row("genkoType") = "1" Then
                        ret = True
                        Return ret
                    End If
            End Select
        ElseIf row("sColumn").Contains("sBiko") Then
            Select Case column
                Case "filterEditDdlFlg"
                    ret = True
                    Return ret
                Case "AlertOnFocus"
                    If row("genkoType") = "1" Then
                        ret = True
                        Return ret
                    End If
            End Select
        End If

        Select Case itemType
            ' Type 5 hides every listed setting, leaving editable only unlisted columns such as
            ' sort, view name and group name.
            Case 5 '※新IDでも対応
                Select Case column
                    Case "isHidden", "dispSize", "minStrCount", "inputHan", "inputZen", "genkoType",
                        "iIndependentFlg", "filterEditDdlFlg", "codeCheck", "HankakuCheck", "AlertOnFocus",
                        "iNeed"
                        ret = True
                End Select
            Case 1
                Select Case column
                    Case "dispSize", "minStrCount", "inputHan", "inputZen", "codeCheck", "AlertOnFocus"
                        ret = True
                    Case "genkoType"
                        ' For type 1 items, the input type stays selectable except on items whose
                        ' sColumn contains "Sentaku".
                        If row("sColumn").Contains("Sentaku") Then
                            ret = True
                        End If
                End Select
        End Select


        Return ret
    End Function

    ''' <summary>
    ''' Writes the header cells in ViewColumnList order and stores them in %LIST_VIEW%. Checkbox
    ''' columns get a check-all box named chkAll_&lt;column&gt;, which matches the name used by the
    ''' row checkboxes in Make_LINE.
    ''' </summary>
    Public Overrides Sub Make_View(ViewColumnList As List(Of List(Of String)), isInner As Boolean, Optional boxState As Integer = 1)
        Dim Tag As New StringBuilder
        Dim columnName As String = ""
        Dim setLayout As Boolean = False

        For Each viewColumn As List(Of String) In ViewColumnList
            columnName = viewColumn(0)
            Select Case columnName
                Case "isHidden", "iIndependentFlg",
                        "inputZen", "inputHan", "iNeed",
                        "HankakuCheck"
                    ' The check-all box calls OnCheckAll with this column's row checkboxes.
                    ' disChecked in each row refers back to the same chkAll_ box.
                    Tag.AppendLine(gTab(7) & "<th rowspan=""2"" nowrap=""nowrap"" class=""center"">" & viewColumn(1) & "<br><input name=""chkAll_" & columnName & """ onclick=""JavaScript:OnCheckAll(document.frm." & columnName & ",document.frm.chkAll_" & columnName & ");"" type=""checkbox""></th>")
                Case "readOnlyType_action"
                    ' The read-only header spans one column per restricted group and opens a second
                    ' header row for the general and approver subheads. All other headers use
                    ' rowspan 2 to reach across both rows.
                    Tag.AppendLine(gTab(7) & "<th colspan=""" & If(dcOGM("iInputRestrictIppan").Equals("1") AndAlso dcOGM("iInputRestrictShonin").Equals("1"), "2", "1") & """ nowrap=""nowrap"">" & viewColumn(1) & "</th>" & vbCrLf)
                    setLayout = True
                Case Else
                    Tag.AppendLine(gTab(7) & "<th rowspan=""2"" nowrap=""nowrap"">" & viewColumn(1) & "</th>" & vbCrLf)
            End Select
        Next
        ' Only when the read-only column was written does the first header row close and a second
        ' one open, holding one subhead per enabled restriction, in the same order (general, then
        ' approver) as the row cells.
        If (setLayout) Then
            Tag.AppendLine(gTab(6) & "</tr>")
            Tag.AppendLine(gTab(6) & "<tr>")

            If dcOGM("iInputRestrictIppan").Equals("1") Then
                columnName = "ippan"
                Tag.AppendLine(gTab(7) & "<th nowrap=""nowrap"" class=""center"">%MakeInputForm_Edit_str_Ippan%<br><input name=""chkAll_" & columnName & """ onclick=""JavaScript:OnCheckAll(document.frm." & columnName & ",document.frm.chkAll_" & columnName & ");"" type=""checkbox""></th>" & vbCrLf)
            End If

            If dcOGM("iInputRestrictShonin").Equals("1") Then
                columnName = "shonin"
                Tag.AppendLine(gTab(7) & "<th nowrap=""nowrap"" class=""center"">%MakeInputForm_Edit_str_Shonin%<br><input name=""chkAll_" & columnName & """ onclick=""JavaScript:OnCheckAll(document.frm." & columnName & ",document.frm.chkAll_" & columnName & ");"" type=""checkbox""></th>" & vbCrLf)
            End If
        End If
        ' The header markup replaces the %LIST_VIEW% placeholder in the page template.
        setReplace_Value("%LIST_VIEW%", Tag.ToString)
    End Sub

End Class
