Imports System.Web

''' <summary>
''' SAPユーザーADM一覧画面クラス
''' </summary>
''' <remarks></remarks>
Public Class SAPUserADM_List

    Inherits List_PageBase

    ''' <summary>
    ''' Builds the list screen: it loads the template, runs reURL, and echoes the previous screen's
    ''' parameters. It then describes three columns and hands them to Make_ListHTML. Each column
    ''' spec is a list of column name, title placeholder, display flag and cell position. The call
    ''' passes Nothing for the inner-column dictionary, so Make_LINE emits an empty accordion detail
    ''' row for every record.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "SAPUserADM_List.html"
        reURL()
        ' 前画面から受け取ったパラメータを設定
        setBackValue()
        '一覧サイズ指定
        Dim rowbox As List(Of String) = New List(Of String)
        Dim ListBox As List(Of List(Of String)) = New List(Of List(Of String))

        ' rowbox is reused as a scratch list for each column. New List(Of String)(rowbox) copies
        ' it before it is added. Without the copy, all three entries in ListBox would be the same
        ' object and would end up holding only the last column's values.
        rowbox.Clear()
        ' The first column is named by the literal "sSeikyuCode", not by a tblSAPUser field.
        ' Make_LINE renders a column only when dbList has a column of that name or the name
        ' contains "action". Otherwise it only writes a debug log line.
        rowbox.AddRange({"sSeikyuCode", "%SAPUserADM_str_HojinCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ListBox.Add(New List(Of String)(rowbox))
        rowbox.Clear()
        rowbox.AddRange({tblSAPUser.sSyainNo, "%SAPUserADM_str_SyainNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ListBox.Add(New List(Of String)(rowbox))
        rowbox.Clear()
        rowbox.AddRange({tblSAPUser.sName, "%SAPUserADM_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ListBox.Add(New List(Of String)(rowbox))

        '   一覧サイズ指定	ListBox(カラム名,カラムタイトル,非表示フラグ,カラム位置)
        Make_ListHTML(tblSAPUser.tableName, ListBox, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' 前画面から受け取ったパラメータを設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub setBackValue()
        '   パラメータで受け取った条件を設定し、画面表示時は、初期表示する 
        setReplace_Value(tblSAPUser.sSeikyuCode & MV_BACK_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sSeikyuCode)))
        ' Each value is stored under its key plus MV_BACK_VALUE so the template can refill the
        ' search conditions. The organization id comes from the login dictionary _dc_loginADM
        ' rather than from Me, so it reflects the logged-in account.
        setReplace_Value(tblSAPUser.sOrgaID & MV_BACK_VALUE, _dc_loginADM(OGM.sOrgaID))
        setReplace_Value(tblSAPUser.sSyainNo & MV_BACK_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sSyainNo)))
        setReplace_Value(ADM.sNameSei & MV_BACK_VALUE, HttpUtility.HtmlEncode(Me(ADM.sNameSei)))
        setReplace_Value(ADM.sNameMei & MV_BACK_VALUE, HttpUtility.HtmlEncode(Me(ADM.sNameMei)))
        ' The "login" and "MSD" suffixes give two more employee-number values their own keys, so
        ' each one is echoed back separately from the plain sSyainNo.
        setReplace_Value(tblSAPUser.sSyainNo & "login" & MV_BACK_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sSyainNo & "login")))
        setReplace_Value(tblSAPUser.sSyainNo & "MSD" & MV_BACK_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sSyainNo & "MSD")))
        ' Index and token are passed on. SAPUserADM_Search.mainProc redirects to the error page
        ' unless Me(MV_TOKEN) equals the token stored in DBsessionData.
        setReplace_Value(MV_INDEX, HttpUtility.HtmlEncode(Me(MV_INDEX)))
        setReplace_Value(MV_TOKEN, HttpUtility.HtmlEncode(Me(MV_TOKEN)))
    End Sub

    ''' <summary>
    ''' データに変換処理を入れる。
    ''' </summary>
    ''' <param name="ColumnName">カラム名称</param>
    ''' <param name="row">データソース行</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks></remarks>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String
        ' sParentName only holds the final trimmed value. The method's result is whatever wkValue
        ' ends up as.
        Dim sParentName As String = ""
        Dim wkValue As String = ""
        Dim errFlg As Boolean = False
        ' Chooses the rendering per column. Name cells carry the encoded name plus a hidden input
        ' named "Name" with the same value. For example, "A&B" becomes A&amp;B followed by <input
        ' type="hidden" name="Name" value="A&amp;B" />.
        Select Case ColumnName
            Case tblSAPUser.sName
                wkValue = HttpUtility.HtmlEncode(DBNull2String(row(ColumnName)))
                wkValue = wkValue & "<input type=""hidden"" name=""Name"" value=""" & wkValue & """ />"
            ' For the sSeikyuCode column every row shows the same value, the encoded
            ' Me("sSeikyuName"). The row's own data is ignored.
            Case tblSAPUser.sSeikyuCode
                wkValue = HttpUtility.HtmlEncode(Me("sSeikyuName"))
            Case Else
                ' errFlg does not mark a failure here. It selects the default path, which shows
                ' the row's value HTML-encoded, with DBNull mapped by DBNull2String.
                errFlg = True
        End Select
        If errFlg Then
            wkValue = HttpUtility.HtmlEncode(DBNull2String(row(ColumnName)))
        End If
        ' Trim runs on the whole assembled string. For a name cell only the outer whitespace goes,
        ' and any spaces inside the hidden input's value stay.
        wkValue = wkValue.Trim()
        sParentName = wkValue
        Return sParentName
    End Function

    ''' <summary>
    ''' 取得してきたPKで、hidden用のタグを作成する。(一覧)
    ''' </summary>
    ''' <param name="primarykeys">テーブルキー</param>
    ''' <param name="row">データソース</param>
    ''' <returns>生成文字列</returns>
    ''' <remarks></remarks>
    Protected Overrides Function setHiddenPK(ByVal primarykeys As List(Of String), ByVal row As DataRow) As String

        ' Emits one hidden input per primary key, each value encoded with WebUtility.HtmlEncode.
        ' An sSyainNo hidden input is then always appended, so the selected row's employee number
        ' is posted whatever the table keys are.
        Dim val As String = ""
        For Each key As String In primarykeys
            val &= "<INPUT TYPE=""hidden"" NAME=""" & key & """ value=""" & System.Net.WebUtility.HtmlEncode(row(key).ToString) & """>" & vbCrLf
        Next
        val &= "<INPUT TYPE=""hidden"" NAME=""sSyainNo"" value=""" & System.Net.WebUtility.HtmlEncode(row(tblSAPUser.sSyainNo).ToString) & """>" & vbCrLf
        Return val
    End Function

    ''' <summary>
    ''' dbListの検索結果をHTMLテーブルデータに変換する
    ''' </summary>
    ''' <param name="dbList">データベース情報</param>
    ''' <param name="ViewColumnList">View側にデータ転送するデータリスト</param>
    ''' <param name="ViewInnerColumnDictionary">隠し列へのデータ転送リスト</param>
    ''' <param name="boxState">選択列動作指示</param>
    ''' <returns>HTMLデータ</returns>
    ''' <remarks></remarks>
    Public Overrides Function Make_LINE(ByVal dbList As clsDataTable, _
                                        ByVal ViewColumnList As List(Of List(Of String)), _
                                        Optional ByVal ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, _
                                        Optional ByVal boxState As Integer = clsCommon.boxState.Noraml) As String

        ' Renders the table body. For each data row it writes one visible row with selection cell,
        ' data cells, hidden key inputs and accordion button cell. A second row follows for the
        ' accordion detail, so each record produces two tr elements.
        Dim link As New System.Text.StringBuilder
        Dim tableKey As List(Of String) = dbList.GetTableKey
        Dim rowcnt As Integer = 1 '  行番号
        Dim colNo As Integer = 0
        Dim index As Integer = 0
        For Each row As DataRow In dbList.TableValue.Rows
            link.Append(clsCommon.gTab(3 + 3) & "<tr>" & vbCrLf)
            ' Selection cell by boxState. Single gives radios where only the first row (index 0)
            ' is pre-checked. Multi gives checkboxes, and None gives a hidden input, all named
            ' chkSentaku with value "0". Any other state, including the default Noraml, writes no
            ' selection cell.
            Select Case boxState
                Case clsCommon.boxState.Single
                    If index = 0 Then
                        link.Append(clsCommon.gTab(3 + 4) & "<td class=""noaction chkcell""><label><input type=""radio"" name=""chkSentaku"" value=""0"" checked></label></td>" & vbCrLf)
                    Else
                        link.Append(clsCommon.gTab(3 + 4) & "<td class=""noaction chkcell""><label><input type=""radio"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
                    End If

                Case clsCommon.boxState.Multi
                    link.Append(clsCommon.gTab(3 + 4) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
                Case clsCommon.boxState.None
                    link.Append(clsCommon.gTab(3 + 4) & "<input type=""hidden"" name=""chkSentaku"" value=""0"">" & vbCrLf)
            End Select
            '列全体でループ
            For Each ColumnList As List(Of String) In ViewColumnList
                ' Empty specs are skipped. A non-empty spec must hold at least four entries (name,
                ' title, flag, position), or the indexing below throws.
                If ColumnList.Count > 0 Then
                    Dim ColumnName As String = ColumnList(0) '   列名
                    Dim ColumnTitle As String = ColumnList(1) '   表示見出し
                    ' spHidden adds the hidden-sp class and noAction adds noaction.
                    ' hidden_noAction, checked just below, sets both.
                    Dim hidden As Boolean = ColumnList(2).Equals(clsCommon.ListFlg.spHidden) '  非表示
                    Dim noAction As Boolean = ColumnList(2).Equals(clsCommon.ListFlg.noAction) '  アクション無効(リンクなし)
                    Dim check_Position As String = ColumnList(3)
                    Dim check_Width As String = String.Empty

                    If ColumnList(2).Equals(clsCommon.ListFlg.hidden_noAction) = True Then
                        hidden = True
                        noAction = True
                    End If

                    ' The fifth entry, a style string, is optional. When it is missing the index
                    ' throws, the exception is swallowed, and check_Width stays empty so no style
                    ' attribute is written.
                    Try
                        check_Width = ColumnList(4)
                    Catch ex As Exception

                    End Try

                    '   Viewデータセットカラムに存在するカラムか？チェック（表示文字列の場合、例外実施）
                    If dbList.GetColumns().Contains(ColumnName) Or ColumnName.Contains("action") Then
                        '   テーブルの値に置き換えHTML編集する 
                        Dim sValue As String

                        sValue = valueConvertTableData(ColumnName, row)

                        ' Flag "4" appends the converted value raw, without a td wrapper. Any
                        ' markup in it goes straight into the row.
                        If ColumnList(2).Equals("4") Then
                            link.Append(sValue & vbCrLf)
                        Else
                            ' Example: spec {"sName", "%T%", flag, "left"} with no width and no
                            ' hidden or noAction flag produces <td class="left"
                            ' data-label="%T%">value</td>.
                            link.Append(clsCommon.gTab(3 + 4) & "<td")
                            link.Append(" class=""" & check_Position)
                            If hidden Then
                                link.Append(" hidden-sp")
                            End If
                            If noAction Then
                                link.Append(" noaction")
                            End If
                            link.Append("""")

                            If check_Width.Equals("") = False Then
                                link.Append(" style=""" & check_Width & """ ")
                            End If

                            link.Append(" data-label=""" & ColumnTitle & """>" & sValue & "</td>" & vbCrLf)
                        End If
                    Else
                        clsLog.Debug(ColumnName & "はDB" & dbList.TableName & "に存在しないカラムです。")
                    End If
                End If
            Next ' For Each ColumnList As List(Of String) In ViewColumnList
            ' Hidden key inputs are written after the data cells, inside the same tr.
            link.AppendLine(setHiddenPK(tableKey, row))


            ' colspan counts the column specs plus one. With three specs it is 4, and it rises to
            ' 5 when inner columns exist so the detail cell spans the extra selection column.
            Dim colspan As Integer = ViewColumnList.Count + 1 '   結合列数
            Dim accOpen As Boolean = True
            ' Accordion content is shown only when the dictionary is non-null and non-empty.
            ' Otherwise the button cell gets shown-sp.
            If IsNothing(ViewInnerColumnDictionary) Then
                accOpen = False
                'アコーディオンボタンのセル出力
            ElseIf ViewInnerColumnDictionary.Count = 0 Then
                accOpen = False
            End If
            link.Append(clsCommon.gTab(3 + 4) & "<td")
            If Not accOpen Then
                link.Append(" class=""center shown-sp""")
            Else
                link.Append(" class=""center""")
                colspan = colspan + 1
            End If
            ' The accordion toggle cell is written for every row, whether or not it has detail
            ' content.
            link.Append("><span class=""center accordion icon-plus""></span></td>" & vbCrLf)

            link.Append(clsCommon.gTab(3 + 3) & "</tr>" & vbCrLf)

            ' Each inner column becomes a dl. The dictionary value is the title and
            ' valueConvertTableData(key, row) is the content, so the same conversion rules apply
            ' as for visible cells.
            If accOpen Then
                Dim strColNm As String = ""
                Dim strColVal As String = ""
                Dim strHide As Boolean = False
                link.Append(clsCommon.gTab(3 + 3) & "<tr>" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 4) & "<td COLSPAN=""" & colspan & """>" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 5) & "<div class=""inner-data inner-browse"">" & vbCrLf)

                For Each innerKey As String In ViewInnerColumnDictionary.Keys
                    link.Append(clsCommon.gTab(3 + 6) & "<dl>" & vbCrLf)
                    link.Append(clsCommon.gTab(3 + 7) & "<dt>" & ViewInnerColumnDictionary(innerKey) & "</dt><dd>" & valueConvertTableData(innerKey, row) & "</dd>" & vbCrLf)
                    link.Append(clsCommon.gTab(3 + 6) & "</dl>" & vbCrLf)
                Next
                link.Append(clsCommon.gTab(3 + 5) & "</div>" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 4) & "</td>" & vbCrLf)
            Else
                ' Without inner columns an empty detail row is still written, which keeps every
                ' record at two table rows.
                link.Append(clsCommon.gTab(3 + 3) & "<tr>" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 4) & "<td COLSPAN=""" & colspan & """>" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 5) & "<div class=""inner-data inner-browse"">" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 5) & "</div>" & vbCrLf)
                link.Append(clsCommon.gTab(3 + 4) & "</td>" & vbCrLf)
            End If
            link.Append(clsCommon.gTab(3 + 3) & "</tr>" & vbCrLf)
            ' index only feeds the Single-mode check that pre-checks the first radio.
            index += 1
        Next
        Return link.ToString
    End Function

End Class
