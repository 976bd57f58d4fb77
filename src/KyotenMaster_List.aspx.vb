Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Text

Public Class KyotenMaster_List
    Inherits List_PageBase

    Private alredyShowItemList As Dictionary(Of String, String)

    ''' <summary>
    ''' Builds the hierarchical list page. It first applies the same competence gate as the import
    ''' page. It then restores the posted search values into the template and passes the column
    ''' definitions to Make_ListHTML.
    ''' </summary>
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start", Nothing)
        HTMLFileName = "KyotenMaster_List.html"
        SplitReadFlg = False
        If isMobile() Then
            mobileError()
        Else
            Dim bcError As Boolean = False
            Try
                ' Competence 3 or any number above 5 falls through the Select and raises no error.
                ' A value that cannot be parsed is refused through the Catch.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        bcError = True
                    Case 1
                        bcError = True
                    Case 2, 5
                        If Not dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1") Then
                            bcError = True
                        End If
                    Case 4
                        bcError = True
                End Select
            Catch ex As Exception
                bcError = True
            End Try

            If bcError Then
                notCompetenceError()
            End If

            reURL()
            ' Writes the request's search values into the template placeholders before the list is
            ' built.
            setBackValue()

            ' 一覧部の構成を定義する宣言部
            ' 一覧列数は6列固定だが、出力内容が多いため任意
            Dim ViewColumnList As List(Of String)
            Dim ViewColumns As List(Of List(Of String))
            ' 共通・独自項目の両方を定義するための宣言部

            ' ***********************************************
            '　一覧列定義部START
            ' ***********************************************
            ViewColumnList = New List(Of String)
            ' Each entry is a four-string list: column key, header token, list flag and alignment.
            ' The row builders below read the key at index 0 and the flag at index 2.
            ViewColumns = New List(Of List(Of String))

            ' One list object is reused for every column, so it is cleared first and copied into a
            ' new List before it is added. Adding it directly would leave every entry pointing at
            ' the last column defined.
            ViewColumnList.Clear()
            '必須用。 キー値（ｓID）　、　ヘッダー名、　表示フラグ 1:表示、0:非表示
            ViewColumnList.AddRange(New String() {KyotenMasterTable.sID, "%KyotenMaster_str_ID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            'メモリに追加
            ViewColumns.Add(New List(Of String)(ViewColumnList))


            ViewColumnList.Clear()
            '必須用。 キー値（種別）　、　ヘッダー名、　表示フラグ 1:表示、0:非表示
            ViewColumnList.AddRange(New String() {KyotenMasterTable.sType, "%KyotenMaster_str_Type%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            'メモリに追加
            ViewColumns.Add(New List(Of String)(ViewColumnList))


            ViewColumnList.Clear()
            '必須用。 キー値（どこの箇所）　、　ヘッダー名、　表示フラグ 1:表示、0:非表示
            ViewColumnList.AddRange(New String() {KyotenMasterTable.iSide, "%KyotenMaster_str_PrindSide%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            'メモリに追加
            ViewColumns.Add(New List(Of String)(ViewColumnList))

            ViewColumnList.Clear()
            '必須用。 キー値（表示順<ソート>）　、　ヘッダー名、　表示フラグ 1:表示、0:非表示
            ViewColumnList.AddRange(New String() {KyotenMasterTable.lSort, "%KyotenMaster_str_Sort%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
            'メモリに追加
            ViewColumns.Add(New List(Of String)(ViewColumnList))

            ViewColumnList.Clear()
            '必須用。 キー値（表示名）　、　ヘッダー名、　表示フラグ 1:表示、0:非表示
            ViewColumnList.AddRange(New String() {KyotenMasterTable.sDisplay, "%KyotenMaster_str_Display%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})

            'メモリに追加
            ViewColumns.Add(New List(Of String)(ViewColumnList))


            ViewColumnList.Clear()
            '必須用。 キー値（入力値）　、　ヘッダー名、　表示フラグ 1:表示、0:非表示
            ViewColumnList.AddRange(New String() {KyotenMasterTable.sText, "%KyotenMaster_str_InputValue%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})

            'メモリに追加
            ViewColumns.Add(New List(Of String)(ViewColumnList))

            ' The definitions go in the order built above, and Make_LINE_LEVEL1 and
            ' Make_LINE_CHILD render cells in that same order.
            Call Make_ListHTML(KyotenMasterTable.tableName, ViewColumns, Nothing, 1, 0)
            clsLog.Debug("mainProc end", Nothing)
        End If
    End Sub


    ''' <summary>
    ''' 指定カラムのデータを、変換してかえす
    ''' </summary>
    ''' <param name="ColumnName">定義名（ID）</param>
    ''' <param name="row">DBデーブルの１行</param>
    ''' <returns>変換結果を返します（エンコード、変換が必用な場合して変換する）</returns>
    ''' <remarks></remarks>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String
        ' Returns an empty string for every column. This page's cells are produced by
        ' valueConvertTableDataForKyotenMaster_List, which Make_LINE_LEVEL1 and Make_LINE_CHILD
        ' call directly.
        Return ""
    End Function

    ''' <summary>
    ''' 指定カラムのデータを、変換してかえす
    ''' </summary>
    ''' <param name="ColumnName">定義名（ID）</param>
    ''' <param name="row">DBデーブルの１行</param>
    ''' <returns>変換結果を返します（エンコード、変換が必用な場合して変換する）</returns>
    ''' <remarks></remarks>
    Protected Function valueConvertTableDataForKyotenMaster_List(ByVal ColumnName As String, ByVal row As DataRow, ByVal dbList As clsDataTable, ByVal level As Integer) As String

        Dim result As String = ""
        Dim tmpText As New Text.StringBuilder
        Dim encode As Boolean = False
        ' Marker that is prepended to the type cell of any row that has children in the loaded
        ' data.
        Dim genkoIcon As String = "<span class=""accordion icon-triangle-right""></span>"

        Select Case ColumnName
            Case KyotenMasterTable.sType
                ' Counts rows of the login organisation whose sParentID equals this row's sID. For
                ' a row with two children the count is 2 and the icon is added; for a leaf the
                ' count is 0 and nothing is added.
                Dim count As Integer = dbList.TableValue.Select("sOrgaID ='" & dc_loginOGM(OGM.sOrgaID) & "' AND sParentID ='" & row(KyotenMasterTable.sID) & "'").Count
                tmpText.Append("".PadLeft(level, "　"c))
                ' The type is looked up through getGenkoMasterDBItem, converted from DBNull and
                ' HTML-encoded. Only the icon markup stays raw.
                tmpText.Append(IIf(count > 0, genkoIcon, "") & System.Net.WebUtility.HtmlEncode(clsCommon.DBNull2String(clsCommon.getGenkoMasterDBItem(row(ColumnName)))))
            Case KyotenMasterTable.iSide
                'HTML表示用への変換（利用する内容のみ）
                tmpText.Append(IIf(row(ColumnName) = 0, "%KyotenMaster_str_PrindSide0%", "%KyotenMaster_str_PrindSide1%"))
            Case Else
                ' Every other column (ID, sort, display name, input value) shows its raw DB value,
                ' with DBNull turned into a string and then HTML-encoded.
                encode = True
        End Select

        If encode = True Then
            tmpText.Append(System.Net.WebUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName))))
        End If

        result = tmpText.ToString.Trim


        Return result
    End Function

    Protected Overrides Sub setBackValue()
        clsLog.Debug("setBackValue start", Nothing)
        clsLog.Debug("iSide = " & Me.Item(KyotenMasterTable.iSide), Nothing)
        clsLog.Debug("sType = " & Me.Item(KyotenMasterTable.sType), Nothing)
        clsLog.Debug("sText = " & Me.Item(KyotenMasterTable.sText), Nothing)
        clsLog.Debug("sDisplay = " & Me.Item(KyotenMasterTable.sDisplay), Nothing)
        ' Echoes the posted search fields back into the search form placeholders, HTML-encoded
        ' before they are inserted into the markup.
        setReplace_Value("%SIDEVALUE%", Net.WebUtility.HtmlEncode(Me.Item(KyotenMasterTable.iSide)))
        setReplace_Value("%TYPEVALUE%", Net.WebUtility.HtmlEncode(Me.Item(KyotenMasterTable.sType)))
        setReplace_Value("%TEXTVALUE%", Net.WebUtility.HtmlEncode(Me.Item(KyotenMasterTable.sText)))
        setReplace_Value("%DISPLAYVALUE%", Net.WebUtility.HtmlEncode(Me.Item(KyotenMasterTable.sDisplay)))
        clsLog.Debug("setBackValue end", Nothing)
    End Sub

    ''' <summary>
    ''' 一覧表のラインを返します
    ''' </summary>
    ''' <param name="dbList">出力データ</param>
    ''' <param name="ViewColumnList">列設定</param>
    ''' <param name="ViewInnerColumnDictionary"> 処理フラグ</param>
    ''' <param name="boxState"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Make_LINE(
                                        ByVal dbList As clsDataTable,
                                        ByVal ViewColumnList As List(Of List(Of String)),
                                        Optional ByVal ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing,
                                        Optional ByVal boxState As Integer = 1) As String

        clsLog.Debug("Make_LINE start", Nothing)
        ' boxState is passed as the Boolean isCheckbox, so the default 1 becomes True.
        ' Make_LINE_LEVEL1 only logs that value, and every row gets a checkbox cell either way.
        Return Make_LINE_LEVEL1(dbList, ViewColumnList, ViewInnerColumnDictionary, boxState)
    End Function

    ''' <summary>
    ''' 一覧表のラインを返します
    ''' </summary>
    ''' <param name="dbList">出力データ</param>
    ''' <param name="ViewColumnList">列設定</param>
    ''' <param name="ViewInnerColumnDictionary"> 処理フラグ</param>
    ''' <param name="isCheckbox"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Make_LINE_LEVEL1(
                                    ByVal dbList As clsDataTable,
                                    ByVal ViewColumnList As List(Of List(Of String)),
                                    Optional ByVal ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing,
                                    Optional ByVal isCheckbox As Boolean = True) As String

        clsLog.Debug("Make_LINE_LEVEL1 start isCheckbox=" & isCheckbox, Nothing)
        Dim result As New StringBuilder

        ' These are the table's key column names. Each row's values for these columns are written
        ' as hidden inputs after its cells.
        Dim keyColumns As List(Of String) = dbList.GetTableKey()
        Dim iPos As Integer = 1

        ' Rows are visited in table order, and only top-level rows start output here. Each one is
        ' followed at once by its whole subtree, so a parent always precedes all of its
        ' descendants in the HTML.
        For Each row As DataRow In dbList.TableValue.Rows
            Dim parentID As String = String.Empty
            Dim parent As Boolean = False
            '子要素であればスキップする
            If Me.isChildItem(dbList, row(KyotenMasterTable.sParentID)) Then
                Continue For
            End If
            parentID = " id=""" & row(KyotenMasterTable.sID) & """"
            ' A top-level row is visible, uses its sID as the element id, and has nesting depth 0.
            result.Append(clsCommon.gTab(6) & "<tr name=""parentTr"" " & parentID & " class=""visibleItem"" data-nest=""0"">" & vbCrLf)

            '一覧表行スタートタグ出力
            '一覧表行内容スタートタグ出力
            result.Append(clsCommon.gTab(7) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)

            '一覧表項目作成
            For Each ViewColumn As List(Of String) In ViewColumnList
                Dim ColumnName As String = ViewColumn(0)
                Dim DisplayName As String = ViewColumn(1)
                Dim DisplayFlg As Boolean = ViewColumn(2).Equals("1")
                Dim LinkFlg As Boolean = ViewColumn(2).Equals("2")
                ' A column is rendered only if the loaded table contains it or its key contains
                ' "action". Any other definition is logged and skipped.
                If dbList.GetColumns.Contains(ColumnName) Or ColumnName.Contains("action") Then
                    Dim rowValue As String = valueConvertTableDataForKyotenMaster_List(ColumnName, row, dbList, 0)
                    result.Append(clsCommon.gTab(7) & "<td")
                    result.Append(">" & rowValue & "</td>" & vbCrLf)
                Else
                    clsLog.Debug(ColumnName & "はDB" & dbList.TableName & "に存在しないカラムです。", Nothing)
                End If
            Next

            For Each Id As String In keyColumns
                ' Key values go into an attribute, so they are HTML-encoded.
                result.Append("<INPUT TYPE=""hidden"" NAME=""" & Id & """ VALUE=""" & System.Net.WebUtility.HtmlEncode(row(Id).ToString()) & """>" & vbCrLf)
            Next

            '一覧表行エンドタグ出力
            result.Append(clsCommon.gTab(6) & "</tr>" & vbCrLf)

            '子要素の出力
            Dim parentIDs(0) As String
            ' The ancestor chain passed to the children starts with just this row's ID.
            parentIDs(0) = row(KyotenMasterTable.sID)
            result.Append(Make_LINE_CHILD(dbList, ViewColumnList, row(KyotenMasterTable.sID), parentIDs))
        Next

        clsLog.Debug("Make_LINE_LEVEL1 end", Nothing)
        Return result.ToString
    End Function

    ''' <summary>
    ''' 一覧表のラインを返します
    ''' </summary>
    ''' <param name="dbList">子要素をふくむ、全体の出力データ</param>
    ''' <param name="ViewColumnList">列設定</param>
    ''' <param name="sParentID">子要素をもつ親要素のsParentID</param>
    ''' <param name="parentIDs">親要素のID一覧</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Make_LINE_CHILD(
                                    ByVal dbList As clsDataTable,
                                    ByVal ViewColumnList As List(Of List(Of String)),
                                    ByVal sParentID As String,
                                    ByVal parentIDs() As String
                                    ) As String

        ' Direct children are the rows whose sParentID equals the given ID. When there are none,
        ' the method returns an empty string, and that ends the recursion at leaves.
        Dim ChildNows As DataRow() = dbList.TableValue.Select("sParentID ='" & sParentID & "'")
        If ChildNows.Count = 0 Then
            Return ""
        End If

        Dim result As New StringBuilder

        Dim keyColumns As List(Of String) = dbList.GetTableKey()

        ' Builds one class for each ancestor. For example, parentIDs {R, C} gives "childItemR
        ' childItemC ", so a row carries the class of every ancestor above it.
        Dim childItems As String = String.Empty
        For Each index2 As String In parentIDs
            childItems &= "childItem" & index2 & " "
        Next

        For Each childRow As DataRow In ChildNows
            ' Child rows start hidden, and data-nest holds their depth: 1 directly under a
            ' top-level row, 2 one level further down.
            result.Append(clsCommon.gTab(9) & "<tr name=""parentTr"" id=""" & childRow(KyotenMasterTable.sID) & """ class=""" & childItems & " visibleItem"" style=""display:none;"" data-nest=""" & parentIDs.Length & """>" & vbCrLf)
            result.Append(clsCommon.gTab(10) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)

            '一覧表項目作成
            For Each ViewColumn As List(Of String) In ViewColumnList
                Dim ColumnName As String = ViewColumn(0)
                Dim DisplayName As String = ViewColumn(1)
                Dim DisplayFlg As Boolean = ViewColumn(2).Equals("1")
                Dim LinkFlg As Boolean = ViewColumn(2).Equals("2")

                If dbList.GetColumns.Contains(ColumnName) Or ColumnName.Contains("action") Then
                    ' The depth is passed as the level argument, which the type cell uses for left
                    ' padding.
                    Dim rowValue As String = valueConvertTableDataForKyotenMaster_List(ColumnName, childRow, dbList, parentIDs.Length)
                    Dim aClass As String = String.Empty
                    result.Append(clsCommon.gTab(7) & "<td")
                    result.Append(">" & rowValue & "</td>" & vbCrLf)
                Else
                    clsLog.Debug(ColumnName & "はDB" & dbList.TableName & "に存在しないカラムです。", Nothing)
                End If
            Next

            For Each Id As String In keyColumns
                result.Append("<INPUT TYPE=""hidden"" NAME=""" & Id & """ VALUE=""" & System.Net.WebUtility.HtmlEncode(childRow(Id).ToString()) & """>" & vbCrLf)
            Next

            '一覧表行エンドタグ出力
            result.Append(clsCommon.gTab(9) & "</tr>" & vbCrLf)

            Dim ChildID As String = childRow(KyotenMasterTable.sID)
            ' buf has one more slot than parentIDs. The ancestors are copied in and this child's
            ' ID is appended, so {R} becomes {R, C} for C's children and the caller's array is
            ' left unchanged.
            Dim buf(parentIDs.Length) As String
            System.Array.Copy(parentIDs, buf, parentIDs.Length)
            buf(parentIDs.Length) = ChildID
            ' Recurses depth-first, so each child's descendants come directly after it, before its
            ' next sibling.
            result.Append(Make_LINE_CHILD(dbList, ViewColumnList, ChildID, buf))
        Next
        Return result.ToString
    End Function

    ''' <summary>
    ''' Returns True when some loaded row's sID equals the given value, meaning the row that owns
    ''' this sParentID has its parent in the same data set.
    ''' </summary>
    Private Function isChildItem(dbList As clsDataTable, ByVal sParentID As String) As Boolean

        Dim result As Boolean = False

        Dim ParentNows As DataRow() = dbList.TableValue.Select("sID ='" & sParentID & "'")
        If ParentNows.Count > 0 Then
            result = True
        End If

        Return result
    End Function

End Class
