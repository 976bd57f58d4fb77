''' <summary>
''' Renders the quotation items as nested table rows. mainProc checks the login's competence and the
''' organisation's quotation flag, echoes the search values through setBackValue and passes a
''' five-column definition to Make_ListHTML. Make_LINE, overridden here, hands the table to
''' Make_LINE_LEVEL1, which writes rows whose lParentID matches no loaded row and then calls
''' Make_LINE_CHILD. Make_LINE_CHILD recurses through children by lParentID. Cell text comes from
''' valueConvertTableDataForQuotation_List, and child rows carry one class per ancestor ID and start
''' hidden.
''' </summary>
Public Class Quotation_List
    Inherits List_PageBase

    Sub New()

    End Sub
    Private alredyShowItemList As Dictionary(Of String, String)
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")
        Me.HTMLFileName = "Quotation_List.html"
        Me.SplitReadFlg = False

        ' Phone requests stop here, before the competence check.
        If isMobile() Then
            'スマーフォンから呼ばれた時の処理
            mobileError()
            Exit Sub
        End If

        Dim blnNotCompetence As Boolean = False
        Try
            ' ippan, shonin and dairiShinsei are always refused. kanri and dairiKanri need
            ' the organisation's quotation flag set to "1".
            Select Case Int32.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    blnNotCompetence = True
                Case clsCommon.iCompetence.shonin
                    blnNotCompetence = True
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    If Me.dc_loginOGM(OGM.iQuotationFlg).Equals("1") = False Then
                        blnNotCompetence = True
                    End If
                Case clsCommon.iCompetence.dairiShinsei
                    blnNotCompetence = True
            End Select
        Catch ex As Exception
            ' A competence that does not parse, or a failing lookup, counts as refused; competence
            ' values matched by no Case are allowed.
            blnNotCompetence = True

        End Try

        If blnNotCompetence Then
            notCompetenceError()
        End If

        clsLog.Debug("reURL start")
        Me.reURL()
        clsLog.Debug("reURL end")
        Me.setBackValue()

        ' Each inner list is {column name, label placeholder, ListFlg value, alignment}; the row
        ' builders read index 0 as the column and compare index 2 with "1" and "2".
        Dim ColumnList As New List(Of String)
        Dim viewColumnList As New List(Of List(Of String))
        '---見積タイプ
        ColumnList.Clear()
        ColumnList.AddRange(New String() _
                            {QuotationTable.sType, "%Quotation_str_Type%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        ' A copy is added because ColumnList is cleared and refilled for the next column; adding
        ' ColumnList itself would leave every entry pointing at the same emptied list.
        viewColumnList.Add(New List(Of String)(ColumnList))
        '---面数
        ColumnList.Clear()
        ColumnList.AddRange(New String() _
                            {QuotationTable.iSide, "%Quotation_str_PrindSide%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        viewColumnList.Add(New List(Of String)(ColumnList))
        '---表示順
        ColumnList.Clear()
        ColumnList.AddRange(New String() _
                            {QuotationTable.lSort, "%Quotation_str_Sort%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        viewColumnList.Add(New List(Of String)(ColumnList))
        '--表示名称
        ColumnList.Clear()
        ColumnList.AddRange(New String() _
                            {QuotationTable.sDisplay, "%Quotation_str_Display%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        viewColumnList.Add(New List(Of String)(ColumnList))
        '--初期表示文字
        ColumnList.Clear()
        ColumnList.AddRange(New String() _
                            {QuotationTable.sText, "%Quotation_str_InputValue%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        viewColumnList.Add(New List(Of String)(ColumnList))


        'カラムリストもとに一覧作成
        Make_ListHTML(QuotationTable.tableName, viewColumnList)

        clsLog.Debug("mainProc end")
    End Sub
    ''' <summary>
    ''' Returns an empty string for every column; the row builders below use
    ''' valueConvertTableDataForQuotation_List instead.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String

        Return ""
    End Function
    ''' <summary>
    ''' Columnの場合値を変換します
    ''' </summary>
    ''' <param name="ColumnName">カラム名</param>
    ''' <param name="row">レコード情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function valueConvertTableDataForQuotation_List(ByVal ColumnName As String, ByVal row As DataRow, dbList As clsDataTable, level As Integer) As String
        Dim retValue As String = ""

        Dim line2text As New System.Text.StringBuilder
        Dim isReplaceText As Boolean = False

        Dim showAccordion As String = "<span class=""accordion icon-triangle-right"">" & "</span>"
        ' level is the nesting depth: 0 for root rows and the number of ancestors for child rows.
        Select Case ColumnName
            Case QuotationTable.sType
                ' Counts this row's children among the loaded rows of the same organisation. A
                ' count above zero adds the accordion marker, e.g. a row with lID 5 gets it when
                ' two rows have lParentID 5.
                Dim SelectSQL = "sOrgaID ='" & dc_loginOGM(OGM.sOrgaID) & "' AND lParentID =" & row(QuotationTable.lID) '子データを取得
                Dim resultCount As Integer = dbList.TableValue.Select(SelectSQL).Count

                line2text.Append("".PadLeft(level, ChrW(&H3000)))
                ' The sType code is mapped through getGenkoMasterDBItem and DBNull2String and then
                ' HTML-encoded; the marker markup is added unencoded.
                line2text.Append(IIf(resultCount > 0, showAccordion, "") & System.Net.WebUtility.HtmlEncode(clsCommon.DBNull2String(clsCommon.getGenkoMasterDBItem(CStr(row(ColumnName))))))

            Case QuotationTable.iSide
                ' Only 0 maps to PrindSide0; every other side value maps to PrindSide1.
                line2text.Append(IIf(row(ColumnName) = 0, "%Quotation_str_PrindSide0%", "%Quotation_str_PrindSide1%"))
            Case Else
                isReplaceText = True
        End Select

        If isReplaceText Then
            ' Other columns show their raw value, passed through DBNull2String and then
            ' HTML-encoded.
            line2text.Append(System.Net.WebUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName))))
        End If
        retValue = line2text.ToString.Trim()
        Return retValue
    End Function
    Protected Overrides Sub setBackValue()

        clsLog.Debug("setBackValue start")

        clsLog.Debug("iSide = " & Me(QuotationTable.iSide))
        clsLog.Debug("sType = " & Me(QuotationTable.sType))
        clsLog.Debug("sText = " & Me(QuotationTable.sText))
        clsLog.Debug("sDisplay = " & Me(QuotationTable.sDisplay))

        ' Each submitted search value is HTML-encoded into its placeholder, so the search fields
        ' show what was sent.
        Me.setReplace_Value("%SIDEVALUE%", System.Net.WebUtility.HtmlEncode(Me(QuotationTable.iSide)))
        Me.setReplace_Value("%TYPEVALUE%", System.Net.WebUtility.HtmlEncode(Me(QuotationTable.sType)))
        Me.setReplace_Value("%TEXTVALUE%", System.Net.WebUtility.HtmlEncode(Me(QuotationTable.sText)))
        Me.setReplace_Value("%DISPLAYVALUE%", System.Net.WebUtility.HtmlEncode(Me(QuotationTable.sDisplay)))

        clsLog.Debug("setBackValue end")
    End Sub
    Public Overrides Function Make_LINE(dbList As BizCardWEB.clsDataTable, ViewColumnList As List(Of List(Of String)), Optional ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional boxState As Integer = 1) As String
        clsLog.Debug("Make_LINE start")
        ' boxState is passed as isCheckbox, so any nonzero value, such as the default 1, becomes
        ' True.
        Return Make_LINE_LEVEL1(dbList, ViewColumnList, ViewInnerColumnDictionary, boxState)
    End Function
    ''' <summary>
    ''' TRのマークアップで作成します。行ごとにHTMLを作成します。
    ''' </summary>
    ''' <param name="dbList">clsDataTableオブジェクト</param>
    ''' <param name="ViewColumnList">表示するカラム名とタイプ、テキストのLIST</param>
    ''' <param name="ViewInnerColumnDictionary">カラム値を元に名称を返すDictionary</param>
    ''' <param name="isCheckbox">チェックボックス指定</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Make_LINE_LEVEL1(dbList As clsDataTable, ViewColumnList As List(Of List(Of String)), Optional ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional isCheckbox As Boolean = True) As String
        clsLog.Debug("Make_LINE_LEVEL1 start isCheckbox=" & isCheckbox)

        Dim tableHTML As New System.Text.StringBuilder

        Dim tableKeys As List(Of String) = dbList.GetTableKey

        Dim accordionLevel As Integer = 1

        For Each row As DataRow In dbList.TableValue.Rows

            Dim strPhaseID As String = String.Empty
            Dim childrenPhase As Boolean = False

            ' A row whose lParentID equals the lID of a loaded row is skipped here because
            ' Make_LINE_CHILD writes it under that parent; all other rows are roots.
            If isChildItem(dbList, row(QuotationTable.lParentID)) Then
                '子である行はBUILDしない
                Continue For
            End If

            ' 要素を作成します。 
            strPhaseID = " id=""" & row(QuotationTable.lID) & """"
            ' Root rows get data-nest 0 and no display style, so they show when the page loads.
            tableHTML.Append(clsCommon.gTab(6) & "<tr name=""parentTr"" " & strPhaseID & " class=""visibleItem"" data-nest=""0"">" & vbCrLf)
            tableHTML.Append(clsCommon.gTab(7) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
            For Each areColumnList As List(Of String) In ViewColumnList
                Dim columnName As String = areColumnList(0)
                Dim columnComment As String = areColumnList(1)
                Dim isView As Boolean = areColumnList(2).Equals("1")
                Dim needWindowLocationChange As Boolean = areColumnList(2).Equals("2")

                '列を見る場合
                If (dbList.GetColumns.Contains(columnName) Or columnName.Contains("action")) Then
                    Dim result As String = valueConvertTableDataForQuotation_List(columnName, row, dbList, 0)
                    tableHTML.Append(clsCommon.gTab(7) & "<td")

                    tableHTML.Append(">" & result & "</td>" & vbCrLf)

                Else
                    '列を見ない場合
                    clsLog.Debug(columnName & "はDB" & dbList.TableName & "に存在しないカラムです。")
                End If
            Next
            '-- hidden項目の作成
            For Each keyName In tableKeys
                ' Each table key is written as an HTML-encoded hidden input inside the row.
                tableHTML.Append("<INPUT TYPE=""hidden"" NAME=""" & keyName & """ VALUE=""" & System.Net.WebUtility.HtmlEncode(row(keyName).ToString) & """>" & vbCrLf)
            Next

            tableHTML.Append(clsCommon.gTab(6) & "</tr>" & vbCrLf)

            Dim ParentID As Integer = row(QuotationTable.lID)
            ' The ancestor list for the child pass starts with this row's ID.
            Dim parentIDs As Integer() = {ParentID}

            '子行を作成するメソッドを呼び出します。
            tableHTML.Append(Make_LINE_CHILD(dbList, ViewColumnList, ParentID, parentIDs))

        Next
        Make_LINE_LEVEL1 = tableHTML.ToString
        clsLog.Debug("Make_LINE_LEVEL1 end")
    End Function
    ''' <summary>
    ''' TRのマークアップで作成します。行ごとにHTMLを作成します。
    ''' </summary>
    ''' <param name="dbList">clsDataTableオブジェクト</param>
    ''' <param name="ViewColumnList">列定義</param>
    ''' <param name="lParentID">親ノードのID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Make_LINE_CHILD(ByVal dbList As clsDataTable, ByVal ViewColumnList As List(Of List(Of String)), ByVal lParentID As String, ByVal parentIDs() As Integer) As String
        ' Children are found by lParentID alone. With none, the method returns an empty string,
        ' which is where the recursion stops, so the parent links must form a tree.
        Dim childList As DataRow() = dbList.TableValue.Select("lParentID =" & lParentID)
        If childList.Count = 0 Then
            Return ""
        End If

        Dim tableHTML As New System.Text.StringBuilder

        Dim tableKeys As List(Of String) = dbList.GetTableKey

        Dim relationClass As String = String.Empty
        ' Each child row gets one class per ancestor, e.g. ancestors {5, 12} give "childItem5
        ' childItem12 ", so a row can be found by any of its ancestors' IDs.
        For Each parentID As Integer In parentIDs
            relationClass &= "childItem" & parentID & " "
        Next

        For Each row As DataRow In childList

            ' 要素を作成します。 
            tableHTML.Append(clsCommon.gTab(9) & "<tr name=""parentTr"" id=""" & row(QuotationTable.lID) & """ class=""" & relationClass & " visibleItem"" style=""display:none;"" data-nest=""" & parentIDs.Length & """>" & vbCrLf)
            tableHTML.Append(clsCommon.gTab(10) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)

            For Each areColumnList As List(Of String) In ViewColumnList
                Dim columnName As String = areColumnList(0)
                Dim columnComment As String = areColumnList(1)
                Dim isView As Boolean = areColumnList(2).Equals("1")
                Dim needWindowLocationChange As Boolean = areColumnList(2).Equals("2")

                '列を見る場合
                If (dbList.GetColumns.Contains(columnName) Or columnName.Contains("action")) Then
                    ' parentIDs.Length is passed as the nesting level.
                    Dim result As String = valueConvertTableDataForQuotation_List(columnName, row, dbList, parentIDs.Length)
                    Dim paddingBackColor As String = String.Empty
                    tableHTML.Append(clsCommon.gTab(7) & "<td")

                    tableHTML.Append(">" & result & "</td>" & vbCrLf)

                Else
                    '列を見ない場合
                    clsLog.Debug(columnName & "はDB" & dbList.TableName & "に存在しないカラムです。")
                End If
            Next
            '-- hidden項目の作成
            For Each keyName In tableKeys
                tableHTML.Append("<INPUT TYPE=""hidden"" NAME=""" & keyName & """ VALUE=""" & System.Net.WebUtility.HtmlEncode(row(keyName).ToString) & """>" & vbCrLf)
            Next

            tableHTML.Append(clsCommon.gTab(9) & "</tr>" & vbCrLf)

            Dim childID As Integer = row(QuotationTable.lID)
            ' VB array bounds are upper indexes, so this array holds parentIDs.Length + 1 entries:
            ' the ancestors copied in order and this row's ID last, e.g. {5} becomes {5, 12}.
            Dim newParentIDs(parentIDs.Length) As Integer
            Array.Copy(parentIDs, newParentIDs, parentIDs.Length)
            newParentIDs(parentIDs.Length) = childID
            '子行を作成するメソッドを呼び出します。
            tableHTML.Append(Make_LINE_CHILD(dbList, ViewColumnList, childID, newParentIDs))

        Next

        Return tableHTML.ToString
    End Function

    ''' <summary>
    ''' Returns True when some loaded row has an lID equal to the given parent ID.
    ''' </summary>
    Private Function isChildItem(dbList As clsDataTable, lParentID As Integer) As Boolean
        isChildItem = False
        Dim parentList As DataRow() = dbList.TableValue.Select("lID =" & lParentID)
        If parentList.Count > 0 Then
            isChildItem = True
        End If
        Return isChildItem
    End Function

End Class
