''' <summary>
''' Builds a comparison page of record rows read through clsMSDTable, laid out so that each record
''' is a column and each displayed field is a row, together with an input form for new front and
''' back values. mainProc drives the flow: it rejects mobile clients and checks competence, writes
''' back-navigation and saved search values, and fills the pattern list scripts for both sides. It
''' then assembles the view-column list from the organisation's input-form definitions and calls
''' Make_ListHTML, which counts, queries and passes rows to Make_LINE, and finally makeInputForm. A
''' "ura_" prefix on a view column marks a back-side field: Make_LINE strips the prefix and shows
''' the matching back row instead of the front row. Both the list and the form skip columns in
''' OutOfScopeItemChangeList and columns that clsMSDTable does not report.
''' </summary>
Public Class ItemChange_List
    Inherits BizCardWEB.List_PageBase

    '○意匠変更依頼一覧対象外項目
    Dim OutOfScopeItemChangeList As String() = {"sGaiji", "sRubiStsMei", "sRubiStsSei", "sBiko", "sNameSei", "sNameMei", "sRubiSei", "sRubiMei"}


    ''' <summary>
    ''' ※意匠変更・ローマ字対象外項目
    ''' </summary>
    ''' <remarks></remarks>
    Dim OutOfScopeItemChangeNoInputList As String() = {""}

    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start", Nothing)

        HTMLFileName = "ItemChange_List.html"

        ' Mobile clients leave before any placeholders, list or form are produced.
        If isMobile() Then
            Call mobileError()
            Exit Sub
        End If

        '条件チェック
        '管理者の場合
        Dim CompetenceError As Boolean = False
        Try
            ' Only competence 3 passes unconditionally, and 2 or 5 pass only when the
            ' organisation's iItemChangeFlg is "1". Values not listed here also pass. A
            ' non-integer iCompetence throws here, and the Catch sets CompetenceError.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0  '0:システム管理者
                    CompetenceError = True
                Case 1  '1:オペレータ権限
                    CompetenceError = True
                Case 2, 5  '2:編集権限付加会社管理者 or 5:申請権限
                    If dc_loginOGM(OGM.iItemChangeFlg).Equals("1") = False Then
                        CompetenceError = True
                    End If
                Case 4  '4:会社管理者
                    CompetenceError = True
            End Select
        Catch ex As Exception
            CompetenceError = True
        End Try
        If CompetenceError Then Call notCompetenceError()

        ' With SplitReadFlg False, Make_ListHTML takes its non-paging branch: one count check, no
        ' LIMIT text, and an empty %SELECTPAGE%.
        SplitReadFlg = False

        '戻り値保持のjava script を出力する
        Call reURL()

        '選択情報の保持
        Call setBackValue()

        'パターン 0=omote 1=ura
        setReplace_Value("%PatternOmoteItem%", MakePTM_ListItemScript(0))
        ' Side 1 builds the back-side pattern entries; side 0 above builds the front-side ones.
        setReplace_Value("%PatternUraItem%", MakePTM_ListItemScript(1))

        Dim vc As New List(Of String)
        Dim VCL As New List(Of List(Of String))

        ' This table object is used only for GetColumns, so that form items that are not real
        ' columns are left out of the list.
        Dim dbl As New clsMSDTable("", DBConnection)

        Dim OmoteViewName As New Dictionary(Of String, String)
        Dim OmoteGroupName As New Dictionary(Of String, String)

        ' Dictionary.Add throws on a repeated sColumn, so each column may appear only once per
        ' side. The loops further down walk these dictionaries' keys, so the row order follows
        ' their enumeration.
        Dim OmoteInputFormItems As List(Of Dictionary(Of String, String)) = clsCommon.GetInputFormItems(_dc_loginOGM(OGM.sOrgaID), 0, 0, DBConnection)
        For Each InputFormItem As Dictionary(Of String, String) In OmoteInputFormItems
            OmoteViewName.Add(InputFormItem("sColumn"), InputFormItem("sViewName"))
            OmoteGroupName.Add(InputFormItem("sColumn"), InputFormItem("sGroupName"))
        Next

        Dim UraViewName As New Dictionary(Of String, String)
        Dim UraGroupName As New Dictionary(Of String, String)

        Dim UraInputFormItems As List(Of Dictionary(Of String, String)) = clsCommon.GetInputFormItems(_dc_loginOGM(OGM.sOrgaID), 1, 0, DBConnection)
        For Each InputFormItem As Dictionary(Of String, String) In UraInputFormItems
            UraViewName.Add(InputFormItem("sColumn"), InputFormItem("sViewName"))
            UraGroupName.Add(InputFormItem("sColumn"), InputFormItem("sGroupName"))
        Next

        ' Each entry is {column, caption, group slot}. Ungrouped entries carry ListFlg.view in the
        ' group slot, and Make_LINE reads slot 2 to decide whether to draw a group header.
        vc.Clear()
        vc.AddRange(New String() {"sSyainNo", "%ItemChange_List_SyainNo%", clsCommon.ListFlg.view})
        ' A new list is copied from vc because vc is cleared and reused. Adding vc itself would
        ' make every entry end up as the last one built.
        VCL.Add(New List(Of String)(vc))

        vc.Clear()
        vc.AddRange(New String() {"sMeishiNo", "%ItemChange_List_MeishiNo%", clsCommon.ListFlg.view})
        VCL.Add(New List(Of String)(vc))

        vc.Clear()
        vc.AddRange(New String() {"lPrintSide", "%ItemChange_List_PrintSide%", clsCommon.ListFlg.view})
        VCL.Add(New List(Of String)(vc))

        vc.Clear()
        ' The indexer throws KeyNotFoundException if the front-side form definition has no
        ' sNameSei item. The same applies to sNameMei below.
        vc.AddRange(New String() {"sNameSei", OmoteViewName("sNameSei"), clsCommon.ListFlg.view})
        VCL.Add(New List(Of String)(vc))

        vc.Clear()
        vc.AddRange(New String() {"sNameMei", OmoteViewName("sNameMei"), clsCommon.ListFlg.view})
        VCL.Add(New List(Of String)(vc))

        'ITXMPO-109 カラム追加、少々ソート仕直し
        For Each key In OmoteViewName.Keys
            If dbl.GetColumns.Contains(key) = False Then Continue For

            ' sNameSei and sNameMei are in the exclusion list, so skipping them here keeps them
            ' from being listed a second time after the explicit entries above.
            If OutOfScopeItemChangeList.Contains(key) Then Continue For

            vc.Clear()
            ' Without a group, the side marker is prefixed to the caption. With a group, the
            ' caption stays plain and the group header carries the side marker above the encoded
            ' group name.
            If OmoteGroupName(key).Equals("") = True Then
                vc.AddRange(New String() {key, "%ItemChange_List_Omote%" + OmoteViewName(key), clsCommon.ListFlg.view})
            Else
                ' The group name is HTML-encoded here because Make_LINE writes slot 2 into the
                ' page without encoding.
                vc.AddRange(New String() {key, OmoteViewName(key), "<span>%ItemChange_List_Omote%</span><br>" & Web.HttpUtility.HtmlEncode(OmoteGroupName(key))})
            End If
            VCL.Add(New List(Of String)(vc))
        Next


        For Each key In UraViewName.Keys
            If dbl.GetColumns.Contains(key) = False Then Continue For
            'ITXMPO-109
            If OutOfScopeItemChangeList.Contains(key) Then Continue For

            vc.Clear()
            If UraGroupName(key).Equals("") = True Then
                ' The "ura_" prefix is exactly four characters, which matches the Substring(4) in
                ' Make_LINE that recovers the real column name.
                vc.AddRange(New String() {"ura_" & key, "%ItemChange_List_Ura%" + UraViewName(key), clsCommon.ListFlg.view})
            Else
                vc.AddRange(New String() {"ura_" & key, UraViewName(key), "<span>%ItemChange_List_Ura%</span><br>" & Web.HttpUtility.HtmlEncode(UraGroupName(key))})
            End If
            VCL.Add(New List(Of String)(vc))
        Next


        ' Make_ListHTML must receive the finished list, because Make_LINE turns each entry into
        ' one table row in this order.
        Call Make_ListHTML(VCL)

        Call makeInputForm()

        clsLog.Debug("mainProc end", Nothing)

    End Sub
#Region "検索条件の保持"
	''' <summary>
	''' 戻った時に選択していた情報を選択した状態にする
	''' </summary>
	''' <remarks></remarks>
	Protected Overrides Sub setBackValue()
		clsLog.Debug("setBackValue start", Nothing)
		Dim sSyainNo As String
		Dim selMSD1 As String
		Dim selMSD2 As String
		Dim selMSD3 As String
		Dim selMSD4 As String
		Dim selMSD5 As String

		Dim txtMSD1 As String
		Dim txtMSD2 As String
		Dim txtMSD3 As String
		Dim txtMSD4 As String
		Dim txtMSD5 As String
		Dim lKigawari As String

		' Each request value is written back HTML-encoded into its placeholder, so the search
		' fields show the same selections when the user returns to the page.
		sSyainNo = Me("sSyainNo")

		selMSD1 = Me("selMSD1")
		selMSD2 = Me("selMSD2")
		selMSD3 = Me("selMSD3")
		selMSD4 = Me("selMSD4")
		selMSD5 = Me("selMSD5")

		txtMSD1 = Me("txtMSD1")
		txtMSD2 = Me("txtMSD2")
		txtMSD3 = Me("txtMSD3")
		txtMSD4 = Me("txtMSD4")
		txtMSD5 = Me("txtMSD5")
		lKigawari = Me("lKigawari")

		setReplace_Value("%sSyainNo%", Web.HttpUtility.HtmlEncode(sSyainNo))
		setReplace_Value("%SELMSD1Value%", Web.HttpUtility.HtmlEncode(selMSD1))
		setReplace_Value("%SELMSD2Value%", Web.HttpUtility.HtmlEncode(selMSD2))
		setReplace_Value("%SELMSD3Value%", Web.HttpUtility.HtmlEncode(selMSD3))
		setReplace_Value("%SELMSD4Value%", Web.HttpUtility.HtmlEncode(selMSD4))
		setReplace_Value("%SELMSD5Value%", Web.HttpUtility.HtmlEncode(selMSD5))
		setReplace_Value("%TXTMSD1Value%", Net.WebUtility.HtmlEncode(txtMSD1))
		setReplace_Value("%TXTMSD2Value%", Net.WebUtility.HtmlEncode(txtMSD2))
		setReplace_Value("%TXTMSD3Value%", Net.WebUtility.HtmlEncode(txtMSD3))
		setReplace_Value("%TXTMSD4Value%", Net.WebUtility.HtmlEncode(txtMSD4))
		setReplace_Value("%TXTMSD5Value%", Net.WebUtility.HtmlEncode(txtMSD5))
		setReplace_Value("%lKigawari%", Web.HttpUtility.HtmlEncode(lKigawari))
		clsLog.Debug("setBackValue end", Nothing)
	End Sub
#End Region
    ''' <summary>
    ''' Always returns an empty string. Make_LINE renders its cells through valueConvertTableData2
    ''' instead, because that method needs the print-side flag.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String
        Return ""
    End Function
    ''' <summary>
    ''' For lPrintSide, the result is picked by the index it receives, and Make_LINE passes 1
    ''' whenever a back row exists, not the row's own column value. For other columns, the database
    ''' value is converted from DBNull, HTML-encoded and trimmed. A Nothing row gives an empty
    ''' string, which produces an empty cell.
    ''' </summary>
    Protected Function valueConvertTableData2(ByVal ColumnName As String, ByVal row As DataRow, ByVal lPrintSide As Integer) As String
        Dim sHTML As String = String.Empty

        If row Is Nothing Then Return sHTML

        If ColumnName = "lPrintSide" Then
            ' This array has indexes 0 and 1 only. Make_LINE passes only 0 or 1, and any other
            ' value would raise IndexOutOfRangeException.
            Dim strValue(1) As String
            strValue(0) = "%ItemChange_List_PrintSide0%"        '表
            strValue(1) = "%ItemChange_List_PrintSide1%"        '裏
            sHTML = strValue(lPrintSide)
        Else
            sHTML = Net.WebUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If
        sHTML = sHTML.Trim()

        Return sHTML
    End Function

#Region "View"
    ''' <summary>
    ''' Make_ListHTML still calls this method, but it produces no output here.
    ''' </summary>
    Overrides Sub Make_View(ByVal ViewColumnList As List(Of List(Of String)), ByVal isInner As Boolean, Optional ByVal boxState As Integer = 1)
        'サポートしないためなにもしない。
    End Sub


    ''' <summary>
    ''' 指定されたテーブルからＨＴＭＬを生成します
    ''' </summary>
    ''' <param name="dbList">作成したHTMLの元となるデータテーブル</param>
    ''' <param name="ViewColumnList">HTML内に表示するカラムの情報を設定したリスト　詳細は<see cref="clsCommon.CreateViewColumns.sViewColumns"></see>を参照</param>
    ''' <param name="ViewInnerColumnDictionary">サジェストで表示する場合の表示コラムの情報格納連想配列</param>
    ''' <returns>生成したＨＴＭＬ 行データとして帰します</returns>
    ''' <remarks></remarks>
    Overrides Function Make_LINE(ByVal dbList As clsDataTable, ByVal ViewColumnList As List(Of List(Of String)), ByVal Optional ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, ByVal Optional boxState As Integer = 1) As String
        ' Builds a transposed table. The first row holds a checkbox, a preview button and an edit
        ' button per front record. Each view-column entry then becomes a row with one cell per
        ' front record. The table ends with hidden key inputs for every record.
        clsLog.Debug("Make_LINE start", Nothing)

        Dim sHTML As New Text.StringBuilder
        Dim KeyNames As List(Of String) = dbList.GetTableKey()

        ' Only front rows (lPrintSide 0) become columns. Back rows appear only through rowsDict,
        ' in place of their front row.
        Dim rowsOmote As DataRow() = dbList.TableValue.Select("lPrintSide = 0")

        Dim rowsDict As New Dictionary(Of String, DataRow)

        '裏を先に辞書化する。
        For Each rowOmote As DataRow In rowsOmote
            ' sSyainNo is quoted after sqlStrFilter, while sMeishiNo is inserted unquoted, so the
            ' filter compares it as a number.
            Dim wherets As Object = "sSyainNo='" & clsCommon.sqlStrFilter(CStr(rowOmote("sSyainNo")), False) & "' and sMeishiNo=" & rowOmote("sMeishiNo") & " And lPrintSide = 1"
            Dim rowsUra As DataRow() = dbList.TableValue.Select(wherets)

            If rowsUra.Length > 0 Then
                ' The key joins the two identifiers with a hyphen, for example "A001-2". When
                ' several back rows match, only the first is kept, and a repeated key keeps the
                ' earlier entry.
                Dim key As String = rowOmote("sSyainNo") & "-" & rowOmote("sMeishiNo")
                If rowsDict.ContainsKey(key) = False Then
                    rowsDict.Add(key, rowsUra(0))
                End If
            End If
        Next

        sHTML.Append("<tr>" & vbCrLf)
        ' The heading spans two columns, matching the label area of the rows below: either a group
        ' header plus a caption, or one caption with colspan 2.
        sHTML.Append("<th colspan=""2"">%ItemChange_List_Select%</th>" & vbCrLf)

        For Each rowOmote As DataRow In rowsOmote
            ' Each identifier goes through cKey.EncryptString and then Uri.EscapeUriString before
            ' it is placed inside the quoted onclick JavaScript arguments.
            Dim sOrgaID As String = Uri.EscapeUriString(cKey.EncryptString(CStr(rowOmote("sOrgaID")), ""))
            Dim sSyainNo As String = Uri.EscapeUriString(cKey.EncryptString(CStr(rowOmote("sSyainNo")), ""))
            Dim sMeishiNo As String = Uri.EscapeUriString(cKey.EncryptString(CStr(rowOmote("sMeishiNo")), ""))

            Dim lKigawari As String = Uri.EscapeUriString(cKey.EncryptString(CStr(rowOmote("lKigawari")), ""))

            ' Every edit button receives the same encrypted "0" for this argument.
            Dim lNewOrOld As String = Uri.EscapeUriString(cKey.EncryptString("0", ""))       '普通IDを更新する。

            sHTML.Append("<td class=""noaction chkcell"" nowrap="""" height=""35""><input type=""checkbox"" name=""chkSentaku"">　")

            'プレビューボタン
            sHTML.Append("<button type=""button"" class=""preview btn btn-primary btn-sm"" onclick=""JavaScript:MeishiPreview('")
            sHTML.Append(sOrgaID & "','" & sSyainNo & "','" & sMeishiNo & "','" & lKigawari)
            sHTML.Append("');""><span class=""icon-find_in_page""></span></button>" & vbCrLf)

            'データ編集時
            sHTML.Append("<button id=""btnEdit"" class=""edit btn btn-primary btn-sm""  type=""button"" name=""btnEdit"" ")
            sHTML.Append("onclick=""JavaScript:editMSD('")
            ' The edit call also carries the row's encrypted lPrintSide, which is 0 for every row
            ' here because of the Select filter above.
            sHTML.Append(sOrgaID & "','" & sSyainNo & "','" & sMeishiNo & "','" & lNewOrOld & "','" & lKigawari & "','" & Uri.EscapeUriString(cKey.EncryptString(CStr(rowOmote("lPrintSide")), "")))
            sHTML.Append("');"" /><span class=""icon-pencil""></span></button>" & vbCrLf)

            sHTML.Append("</td>" & vbCrLf)
        Next
        sHTML.Append("</tr>" & vbCrLf)

        ' Holds the group whose header cell was last emitted. Following entries in the same group
        ' skip the header, because its rowspan already covers them.
        Dim sPreGroupName As String = String.Empty
        For iCnt As Integer = 0 To ViewColumnList.Count - 1
            '０　画面表示名
            '１　物理コラム名
            '２　グループ名

            Dim vc As List(Of String) = ViewColumnList(iCnt)
            Dim ColumnName As String = vc(0)

            Dim ura_mode As Boolean = False
            ' IndexOf returning 0 means the name starts with the prefix. The stripped name is then
            ' used to read the back row.
            If ColumnName.IndexOf("ura_") = 0 Then
                ura_mode = True
                ColumnName = ColumnName.Substring(4)
            End If

            sHTML.Append("<tr style=""height:37px"">" & vbCrLf)

            Dim iColSpanVal As Integer = 2
            Dim sGroupName As String = vc(2)
            Dim iRowSpanVal As Integer = 1

            '同一グループならHTMを追加しない
            If sPreGroupName <> sGroupName Then
                '同一グループ上行と違う場合
                If sGroupName <> String.Empty And Not IsNumeric(sGroupName) Then

                    Dim iCntR As Integer
                    ' Counts only the entries that directly follow with the same group. For
                    ' example, group G at index 5, entries 6 and 7 also G, and entry 8 different
                    ' gives rowspan 3.
                    For iCntR = iCnt + 1 To ViewColumnList.Count - 1
                        Dim vc_R As List(Of String) = ViewColumnList(iCntR)
                        If sGroupName = vc_R(2) Then
                            iRowSpanVal += 1
                        Else
                            Exit For
                        End If
                    Next

                    iColSpanVal = 1
                    ' The group name is written raw here; for grouped entries, mainProc has
                    ' already encoded it.
                    sHTML.Append("<th rowspan=""" & iRowSpanVal & """ colspan=""" & iColSpanVal & """>" & sGroupName & "</th>" & vbCrLf)

                    sPreGroupName = sGroupName
                Else
                    ' An empty or numeric group slot draws no header and clears the tracker, so
                    ' the next grouped entry opens a fresh header.
                    sPreGroupName = String.Empty
                End If
            Else
                ' Same group as the previous row: the header's rowspan already fills the first
                ' label column, so the caption takes only one column.
                iColSpanVal = 1
            End If

            sHTML.Append("<th colspan=""" & iColSpanVal & """>" & vc(1) & "</th>" & vbCrLf)

            For Each rowOmote As DataRow In rowsOmote
                ' 裏面があればOMOTEデータ切り替え
                Dim ichange As String = 0
                Dim key As Object = rowOmote("sSyainNo") & "-" & rowOmote("sMeishiNo")
                Dim rowUra As DataRow = Nothing

                ' When a back row exists and this is a "ura_" row, the cell reads from the back
                ' row. With no back row in "ura_" mode, Nothing is used, so the cell is empty.
                ' Reassigning the loop variable only affects this iteration's cell.
                If rowsDict.ContainsKey(key) Then
                    rowUra = rowsDict(key)
                    If ura_mode Then
                        rowOmote = rowUra
                    End If
                ElseIf ura_mode Then
                    rowOmote = Nothing
                End If

                ' The flag depends only on whether a back row exists, not on the mode. So the
                ' print-side row shows the back-side label for every record that has a back row.
                ichange = IIf(rowUra Is Nothing, 0, 1)

                Dim sValue As String = valueConvertTableData2(ColumnName, rowOmote, ichange)
                sHTML.Append("<td nowrap="""">" & sValue & "</td>" & vbCrLf)
            Next
        Next

        'クリックで自画面戻るためのデータを設定する
        For Each rowOmote As DataRow In rowsOmote
            ' Writes one hidden input per table key per front record, HTML-encoded, so that
            ' clicking through can return to this screen with the same records.
            For Each KeyName As String In KeyNames
                sHTML.Append("<INPUT TYPE=""hidden"" NAME=""" & KeyName & """ VALUE=""" & Web.HttpUtility.HtmlEncode(rowOmote(KeyName).ToString) & """>" & vbCrLf)
            Next
        Next

        Make_LINE = sHTML.ToString
        clsLog.Debug("Make_LINE end", Nothing)
    End Function
#End Region
#Region "プルダウンリスト作成"
    ''' <summary>
    ''' Returns the text of JavaScript object literals. The first entry is a "no selection" choice
    ''' with an empty value, followed by one entry per pattern row. For example, lID 3 with caption
    ''' X becomes { text: '3.X',value: '3' }, with the caption escaped for a JavaScript string.
    ''' </summary>
    Private Function MakePTM_ListItemScript(ByVal iSide As Integer) As String
        clsLog.Debug("MakePTM_ListItemScript start iSide=" & iSide, Nothing)

        Dim ptm As New clsDataTable("PTM", DBConnection)
        Dim sWhere As String = ""

        sWhere &= " sOrgaID = '" & clsCommon.sqlStrFilter(_dc_loginADM("sOrgaID"), False) & "'"

        ' A negative iSide would leave out the side filter and list the patterns of both sides.
        ' mainProc passes only 0 and 1.
        If iSide >= 0 Then
            If sWhere <> "" Then sWhere &= " AND "
            sWhere &= " iSide = " & iSide
        End If

        ' No ORDER BY is given, so the entries follow the order in which the rows come back.
        ptm.DBSelect(sWhere, "", "", Nothing, 0, True)

        Dim sValue As String
        Dim ItemCaption As String
        Dim ID As String

        '選択してくださいというのを用意
        sValue = "{ text: '　%ItemChange_List_NoSelect%　',value: '' }"
		For Each row As Object In ptm.TableValue.Rows
			ItemCaption = clsWebCommon.escapeJavascriptString(CStr(row("t")))
			ID = CStr(row("lID"))
			sValue = sValue & "," & vbCrLf & "{ text: '" & ID & "." & ItemCaption & "',value: '" & ID & "' }"
		Next

		clsLog.Debug("MakePTM_ListItemScript end", Nothing)
		Return sValue
	End Function
#End Region
    ''' <summary>
    ''' Runs over side 0 and then side 1 and emits one table row per remaining form item. Field
    ''' names get an "o_" or "u_" prefix, and each text field gets a matching JavaScript check line.
    ''' Both outputs go into %INPUT_FORM% and %CHECK_JS%.
    ''' </summary>
    Private Sub makeInputForm()
        Dim dbm As New clsMSDTable("", DBConnection)


        Dim sHtml As New System.Text.StringBuilder
        Dim sJS As New System.Text.StringBuilder

        ' Starting value for the gtbfieldid attribute. It goes up by one for each emitted row and
        ' carries on from the front side into the back side.
        Dim vno As Integer = 166

        For iCnt = 0 To 1
            Dim sFrontString As Object = IIf(iCnt = 0, "%ItemChange_List_Omote%", "%ItemChange_List_Ura%")
            Dim HiddenString As Object = IIf(iCnt = 0, "o_", "u_")

            Dim InputFormItems As List(Of Dictionary(Of String, String)) = clsCommon.GetInputFormItems(_dc_loginOGM(OGM.sOrgaID), iCnt, 0, DBConnection)

            ' Counts how many rows remain in the current group. When it drops below 1, the next
            ' item is checked for the start of a new group.
            Dim GroupCount As Integer = 0
            For iLoop As Integer = 0 To InputFormItems.Count - 1

                Dim InputFormItem As Dictionary(Of String, String) = InputFormItems(iLoop)

                Dim lColumn As String = InputFormItem("sColumn")

                If OutOfScopeItemChangeList.Contains(lColumn) Then
                    Continue For
                End If

                Dim sDispSize As String = InputFormItem("dispSize")

                Dim bNoinputFlg As Boolean = False

                Dim GroupAddFlg As Boolean = False
                '入力対象の項目かどうか確認する

                If dbm.GetColumns.Contains(lColumn) = False Then Continue For

                'MSD_ITEM_CHANGE_HISTORYから生成するもの
                If OutOfScopeItemChangeNoInputList.Contains(lColumn) Then bNoinputFlg = True

                ' A display size of "0" falls back to the column's MaxLength. The resulting value
                ' becomes both the maxlength attribute and the size argument of the check.
                If sDispSize = 0 Then
                    Dim col As DataColumn = dbm.TableValue.Columns(lColumn)
                    sDispSize = col.MaxLength
                End If

                '入力項目作成
                If GroupCount < 1 Then

                    ' For the first item of a group, the header cell gets a rowspan equal to the
                    ' number of consecutive items in that group. For example, three items give 3,
                    ' and the later decrements bring GroupCount to 2, 1 and then 0.
                    GroupCount = GetGroupCount(InputFormItems, iLoop)
                    If GroupCount > 0 Then
                        'グループに属している => はじめのグループ
                        sHtml.Append("<tr style=""height:37px"">")
                        sHtml.Append("<th rowspan=""" & GroupCount & """ nowrap=""nowrap""><span>" & sFrontString & "</span><br>" & Web.HttpUtility.HtmlEncode(InputFormItem("sGroupName")) & "</th>")
                        GroupAddFlg = True
                    End If
                End If

                ' The group header has already opened the row for the first grouped item. Every
                ' other item opens its own row here, and grouped or no-input rows get a fixed
                ' height.
                If GroupAddFlg = False Then
                    If bNoinputFlg = True Or GroupCount > 0 Then
                        sHtml.Append("<tr style=""height:37px"">")
                    Else
                        sHtml.Append("<tr>")
                    End If

                End If

                ' Grouped items show only their caption, because the group header fills the first
                ' column. Ungrouped items span both label columns and show the side marker.
                If GroupCount > 0 Then

                    sHtml.Append("<th nowrap=""nowrap"">")
                Else
                    sHtml.Append("<th colspan=""2"" nowrap=""nowrap"">")
                    sHtml.Append("<span>" & sFrontString & "</span>")
                End If

                sHtml.Append(InputFormItem("sViewName"))
                sHtml.Append("</th>")
                sHtml.Append("<td nowrap=""nowrap"">")

                If lColumn.Equals("lPatternID") Then
                    'パターン名
                    sHtml.Append("<select class=""form-control"" gtbfieldid=""" & CStr(vno) & """ name=""" & HiddenString & lColumn & """>")
                    sHtml.Append("<option selected=""selected"" value="""">　%ItemChange_List_NoSelect%　</option>")
                    sHtml.Append("</select>")
                Else
                    If bNoinputFlg = True Then
                        'noop
                    Else
                        sHtml.Append("<input class=""form-control"" gtbfieldid=""" & CStr(vno) & """ name=""" & HiddenString & lColumn & """ size=""50"" maxlength=""" & sDispSize & """ type=""text"">")
                    End If
                End If

                sHtml.Append("</td>")

                sHtml.Append("</tr>")
                sHtml.Append(vbCrLf)
                vno = vno + 1

                ' Decremented for every emitted row, so an ungrouped item leaves GroupCount below
                ' 1 and the next item is checked for a group again.
                GroupCount = GroupCount - 1

                'チェック処理追加
                If lColumn.Equals("lPatternID") Or bNoinputFlg = True Then Continue For

                Dim sInputType As String = InputFormItem("InputType")

                ' Any column whose name starts with sPartsSentaku uses check type 3 instead of its
                ' configured InputType.
                If lColumn.IndexOf("sPartsSentaku") = 0 Then
                    sInputType = 3
                End If


                ' If InputTypeLengthCheck returns false, the generated line makes the enclosing
                ' script return false. The caption is inserted without escaping.
                sJS.Append("if (InputTypeLengthCheck(""" & InputFormItem("sViewName") & """, inputForm." & HiddenString & lColumn & "," & sInputType & ", " & sDispSize & ") == false) return false;")
                sJS.Append(vbCrLf)

                ' Adds the bracketed caption to sPypeMsg when IsInStrPipe reports true. The try
                ' block keeps a missing field from stopping the remaining checks.
                sJS.Append("try{ if(IsInStrPipe(inputForm." & HiddenString & lColumn & ".value)) sPypeMsg += ""[" & InputFormItem("sViewName") & "]""; }catch(e){}" & vbCrLf)
            Next
        Next

        setReplace_Value("%INPUT_FORM%", sHtml.ToString)
        setReplace_Value("%CHECK_JS%", sJS.ToString)
    End Sub

    ''' <summary>
    ''' Returns 0 if the item at Index has no group name. Otherwise it returns 1 plus the number of
    ''' directly following items with the same name, stopping at the first different one. For
    ''' example, names G, G, H starting at Index give 2.
    ''' </summary>
    Public Function GetGroupCount(ByRef InputFormItems As List(Of Dictionary(Of String, String)), ByVal Index As Integer) As Integer
        Dim RetCount As Integer = 0

        Dim ptnGroupName As String = clsCommon.DBNull2String(InputFormItems(Index)("sGroupName"))
        If ptnGroupName.Equals("") Then Return RetCount

        RetCount = 1

        For iLoop As Integer = Index + 1 To InputFormItems.Count - 1
            Dim InputFormItem As Dictionary(Of String, String) = InputFormItems(iLoop)
            If clsCommon.DBNull2String(InputFormItem("sGroupName")).Equals(ptnGroupName) = False Then Exit For
            RetCount += 1
        Next

        Return RetCount
    End Function


    ''' <summary>
    ''' 一覧の内容をHTMLに出力します
    ''' </summary>
    ''' <param name="ViewColumnList">表示する内容の情報</param>
    ''' <remarks></remarks>
    Protected Sub Make_ListHTML(ByVal ViewColumnList As List(Of List(Of String)))
        LIST_ROWS = ""
        Dim dbl As clsDataTable = New clsMSDTable("", DBConnection)

        Dim dc As DataCheck_base
        ' The checker must be initialised with the login records and browserData before the WHERE
        ' and ORDER BY text are built from it.
        dc = DataCheck_base.GetInstance(MSD.tableName)
        dc.Proc_init(dc_loginADM, dc_loginOGM, browserData)

        Dim sWhere As String = dc.createPageWhereMSD(dbl)

        Dim WhereModeFlg As Boolean = False

        'pageから遷移してきたものかをBrowserDataで判断しそれ以外はWHEREを書き換える。
        If browserData.ContainsKey("Search") Then
            If browserData.Item("Search") = "Edit_SearchMSD.aspx" And dc_loginADM(ADM.iCompetence).Equals("3") Then
                WhereModeFlg = True
            End If

            If browserData.Item("Search") = "MSD_Search.aspx" And dc_loginADM(ADM.iCompetence).Equals("3") Then
                WhereModeFlg = True
            End If

        End If

        '更新用の対象者選択の場合は、出力MSDのマスク例外を適用するため、mode=selectRefaranceパラメーター設定


        If browserData.ContainsKey("WhereMode") = True Then
            If browserData.Item("WhereMode") = "selectRefarence" Then
                WhereModeFlg = True
            End If
        End If

        Dim sOrderby As String = dc.createPageOrderBy(dbl)

        clsLog.Debug("list sWhere = " & sWhere, Nothing)
        clsLog.Debug("SplitReadFlg = " & SplitReadFlg, Nothing)


        Dim SelectCount As Integer = 0
        Dim ChkSQL As String

        ' Wraps the page WHERE in a subquery over MSD and ADM aliased CNT_TABLE. checkSelectCount
        ' receives this whole text as its count source.
        ChkSQL = "(SELECT MSD.* from MSD, ADM  where "
        ChkSQL += sWhere
        ChkSQL += ")CNT_TABLE"

        Dim sLimit As String = String.Empty

        Dim iPageMaxCount As Integer

        '表示レコード数が設定されていた場合
        If SplitReadFlg = True Then

            Dim CurrentPageNum As Integer          '取得するページ数
            ' The page size comes from the settings. A non-numeric PageNum falls back to page 1,
            ' and the value is logged only when it is not empty.
            iPageMaxCount = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
            CurrentPageNum = 1                  '取得するページ数
            If IsNumeric(Me("PageNum")) Then
                CurrentPageNum = Integer.Parse(Me("PageNum"))
            Else
                If Me("PageNum").Equals("") = False Then
                    Call clsLog.Err("PageNumに数値以外が渡されています。 : " & Me("PageNum"), Nothing)
                End If
            End If

            sLimit = dbl.createOFFSET(CurrentPageNum, iPageMaxCount)

            'PostgreSQL のLimit,Offset　だからこれでレコード数取れちゃってる。
            If checkSelectCount(dbl, ChkSQL, SelectCount) = False Then Exit Sub

            Call PageList_Select(CurrentPageNum, SelectCount, iPageMaxCount)

        Else
            ' Without paging, the row cap is still enforced, and the page selector is blanked.
            If checkSelectCount(dbl, ChkSQL, SelectCount) = False Then Exit Sub

            setReplace_Value("%SELECTPAGE%", "")


        End If

        Dim OmoteFlg As Boolean = True
        OmoteFlg = False

        Make_View(ViewColumnList, OmoteFlg)

        ' When paging is off, sLimit is empty, so every matching row is loaded; the count check
        ' above has already capped that number.
        dbl.DBSelect(sWhere, sOrderby, sLimit, Nothing, 0, True)

        clsLog.Debug("取得件数：" & dbl.TableValue.Rows.Count, Nothing)

        ' With no rows, the "no results" message is shown and the list placeholder is emptied
        ' instead of calling Make_LINE.
        If dbl.TableValue.Rows.Count <= 0 Then
                setMSG("<BR><DIV ALIGN=""center""><FONT COLOR=""#a20000"">%List_PageBase_ResultZeroCount%</FONT></DIV>")
                setReplace_Value("%LIST_ROWS%", "")
        Else
            LIST_ROWS = Make_LINE(dbl, ViewColumnList)
            '"LIST_ROWS"を設定
            setReplace_Value("%LIST_ROWS%", LIST_ROWS)
        End If


    End Sub

    ''' <summary>
    ''' SelectCount is returned ByRef for the paging code. For example, with a maximum of 500, a
    ''' count of 501 sets the error message, clears both placeholders and returns False, while a
    ''' count of 500 returns True.
    ''' </summary>
    Private Function checkSelectCount(ByRef dbList As clsDataTable, ByVal sWhere As String, ByRef SelectCount As Integer) As Boolean
        Dim rtnVal As Boolean = True

        SelectCount = dbList.DBSelectCountMSD(sWhere)

        Dim ExportMaxCount As Integer = 0

        ExportMaxCount = Int(clsSettingXML._dcXMLValue(ConfigKeys.ExportMaxCount))

        If SelectCount > ExportMaxCount Then
            setMSG("<BR><DIV ALIGN=""center""><FONT COLOR=""#a20000"">" & getMessage("Export_PageBase_Msg_Error002", CStr(ExportMaxCount)) & "</FONT></DIV>")
            setReplace_Value("%LIST_ROWS%", "")
            setReplace_Value("%SELECTPAGE%", "")
            rtnVal = False
        End If

        Return rtnVal
    End Function
End Class
