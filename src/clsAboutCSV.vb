' Converts tabular data between delimited text files, lists of string dictionaries,
' DataTable/clsDataTable objects and xlsx workbooks. On import, csv2List_Dictionary reads a file
' through clsCommon.OpenFile_getString, takes the delimiter from the header line and turns each
' data line into a dictionary keyed by header name. importCSV2clsDataTable then copies those
' dictionaries into a clone of the target table's schema, adding table-specific defaults, ID
' numbering and lookups. On export, the CSV and xlsx writers pass column names through
' ConvertColumnList, skip excluded columns, apply header overrides and write rows in column order.
' Delimiter, split pattern and column-count checking come from clsSettingXML._dcXMLValue, and no
' state is kept between calls.
Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel
Imports System.Linq
Imports System.Web

''' <summary>
''' Every member is Shared, so callers use the class without an instance.
''' </summary>
Public Class clsAboutCSV
    Public Shared Sub ini()

    End Sub

#Region "CSVDataTable"
    ''' <summary>
    ''' Reads the file into dictionaries and passes them to the list overload with no existing
    ''' table, so the result is always a new clsDataTable named TableName. Any exception is logged
    ''' with its message and replaced by a new exception with a fixed message.
    ''' </summary>
    Public Shared Function importCSV2clsDataTable(TableName As String, csvFileName As String, csvDir As String, separate_str As String) As clsDataTable
        Try
            '引数をログ出力
            clsLog.Debug("引数： ", Nothing)
            clsLog.Debug("TableName = " + TableName, Nothing)
            ' No extra header line is passed, so the file's own first non-blank line is the
            ' header. separate_str only matters until that header is read, because the reader then
            ' picks tab or comma itself.
            Dim dt As List(Of Dictionary(Of String, String)) = csv2List_Dictionary(csvFileName, csvDir, separate_str, "")
            Return importCSV2clsDataTable(TableName, dt, Nothing)
        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            Throw New Exception("clsAboutCSVで発生したエラー")
        End Try
    End Function

    ''' <summary>
    ''' Builds the rows in a clone of the target schema and puts that clone into TableValue at the
    ''' end. When a table is supplied, its schema is used, but any rows it held are not carried
    ''' over. CSV keys with no matching column are ignored. Columns the CSV lacks keep their default
    ''' value.
    ''' </summary>
    Public Shared Function importCSV2clsDataTable(TableName As String _
                                           , LstDataTable As List(Of Dictionary(Of String, String)) _
                                           , Optional ByVal DataTable As clsDataTable = Nothing) As clsDataTable
        Dim dataTableValue As clsDataTable

        '外字マスタ用
        Dim iCounter = 0

        ' Keeps the database read for the lID seed to one per call, however many rows have an
        ' empty ID.
        Dim flag_tblGaiji As Boolean = False

        Try
        Catch ex As Exception

        End Try

        If IsNothing(DataTable) Then
            dataTableValue = New clsDataTable(TableName, Nothing)
        Else
            dataTableValue = DataTable
        End If

        '年月取込のみ追加カラム
        If TableName.Equals(PTM.tableName) Then
            ' The two extra columns must be added before the Clone below, so that the working copy
            ' and the rows built from it carry them.
            If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
                dataTableValue.TableValue.Columns.Add(PTM.sDisableCol)
                dataTableValue.TableValue.Columns.Add(PTM.sNeedCol)
            End If
        End If

        Dim dttblCSV As New DataTable
        ' Clone copies the columns and the primary key but no rows. That key is what makes
        ' Rows.Add raise ConstraintException when the import holds a duplicate key.
        dttblCSV = dataTableValue.TableValue.Clone()

        For Each dcRow As Dictionary(Of String, String) In LstDataTable
            Dim Row As DataRow = dttblCSV.NewRow
            For Each strColumn As String In dcRow.Keys
                '貼付用フォームの場合
                If dataTableValue.GetColumns.Contains(strColumn) Then
                    ''フィールド名
                    '外字マスタ
                    If TableName = "tblGaiji" And strColumn = "lID" Then
                        ' An empty lID is stored as "0", which marks the row for automatic
                        ' numbering further down.
                        If dcRow(strColumn) = "" Then
                            Row(strColumn) = "0"
                            clsLog.Debug("外字マスタでIDが空のため0を代入", Nothing)
                        Else
                            Row(strColumn) = dcRow(strColumn)
                        End If
                    Else
                        Row(strColumn) = dcRow(strColumn)
                    End If
                    '外字マスタ end
                End If
            Next strColumn

            ' Rows for this table always get both output flags set to "1", whatever the CSV held.
            ' dSCDAY is replaced with the current time only when the config value is exactly "1".
            If TableName.Equals(MSD.tableName) Then
                ''フォーム入力を商品マスタ出力連動する
                Row(MSD.lSeiOut) = "1"
                Row(MSD.lMeiOut) = "1"
                clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.GenkoMaster_EnforceUpSCDay)=" & clsSettingXML._dcXMLValue(ConfigKeys.GenkoMaster_EnforceUpSCDay), Nothing)
                clsLog.Debug("row(MSD.dSCDAY)=" & Row(MSD.dSCDAY), Nothing)

                ''全体公開日の更新
                If clsSettingXML._dcXMLValue(ConfigKeys.GenkoMaster_EnforceUpSCDay).Equals("1") Then
                    '全体公開日時を取込の日付にする
                    Row(MSD.dSCDAY) = Now
                End If
                clsLog.Debug("row(MSD.dSCDAY)=" & Row(MSD.dSCDAY), Nothing)
            ElseIf TableName.Equals("MSD1Row") Then
                ''フォーム入力を商品マスタ出力連動する
                Row("omote_lSeiOut") = "1"
                ' Same flag rule for the one-row-per-item layout, where front and back each have
                ' their own pair of flags.
                Row("omote_lMeiOut") = "1"
                Row("ura_lSeiOut") = "1"
                Row("ura_lMeiOut") = "1"
            End If

            '外字マスタ採番
            If TableName = "tblGaiji" Then
                ' Matches both an explicit "0" and an empty ID turned into "0" above. For example,
                ' if the seed is 41, the first three such rows get 42, 43 and 44. Rows with their
                ' own non-zero ID do not move the counter.
                If Row("lID") = "0" Then
                    clsLog.Debug("外字マスタでIDが空", Nothing)

                    '初回ならMAX読み取り
                    If flag_tblGaiji = False Then
                        Dim doc As New clsDataTable(tableNameList.tblGaiji, Nothing)
                        ' The value comes from DBSelectAutoNumberValue on a fresh tblGaiji table
                        ' and is read only on the first row that needs a number.
                        iCounter = doc.DBSelectAutoNumberValue
                        flag_tblGaiji = True
                        clsLog.Debug("初回外字マスタのMAXを取得:" & iCounter, Nothing)
                    End If

                    '登録対象レコードの番号をカウント
                    iCounter += 1

                    'カウントをlIDへ
                    Row("lID") = iCounter
                    clsLog.Debug("登録する外字ID:" & iCounter, Nothing)
                End If
            End If

            '会社課コード自動代入処理
            If TableName = "tblSAPUser" Then
                ' Runs one tblSeikyu query per imported row, filtered on that row's sOrgaID.
                Dim dtltblSeikyu As New clsDataTable(tblSeikyu.tableName, Nothing)
                Dim dcColumnValue As New Dictionary(Of String, String)
                dcColumnValue.Add(tblSeikyu.sOrgaID, Row("sOrgaID"))
                dtltblSeikyu.DBSelect(dtltblSeikyu.createWhere(dcColumnValue, False, True, True, False), "", "", Nothing, 0, True)

                clsLog.Debug("dttblSeikyu.TableValue.Rows.Count=" & dtltblSeikyu.TableValue.Rows.Count, Nothing)
                If dtltblSeikyu.TableValue.Rows.Count > 0 Then

                    ' Takes sSeikyuCode from the first tblSeikyu row whose sSeikyuName equals this
                    ' row's sCorporateCode. When nothing matches, the row keeps whatever
                    ' sSeikyuCode the CSV supplied.
                    For i As Long = 0 To dtltblSeikyu.TableValue.Rows.Count - 1
                        If Row("sCorporateCode") = dtltblSeikyu.TableValue.Rows(i)(tblSeikyu.sSeikyuName) Then
                            Row("sSeikyuCode") = dtltblSeikyu.TableValue.Rows(i)(tblSeikyu.sSeikyuCode)
                            Exit For
                        End If
                    Next
                End If
            End If

            ' A key that repeats an earlier line of the same import is resolved in the handler
            ' below instead of stopping the import.
            Try
                '2018.07.13 負荷対策のためPreDataTable連動なし取消
                dttblCSV.Rows.Add(Row)
            Catch ce As ConstraintException
                clsLog.Debug("一つのCSVファイルに同一のPK行が含まれている。", Nothing)
                ' Searches the rows already added for the one whose primary-key values all equal
                ' the new row's. cntRow ends at that row's position.
                Dim cntRow = 0
                Dim flgColumnCheck As Boolean = False
                For Each listRow As DataRow In dttblCSV.Rows
                    flgColumnCheck = True
                    For Each dcCol As DataColumn In dttblCSV.PrimaryKey
                        If listRow.Item(dcCol).Equals(Row.Item(dcCol)) Then
                            flgColumnCheck = True
                        Else
                            flgColumnCheck = False
                            Exit For
                        End If
                    Next dcCol
                    If flgColumnCheck Then Exit For
                    cntRow += 1
                Next
                ' The earlier row is removed and the new row is appended, so the later line wins
                ' and moves to the end. For example, with lines A(key 1), B(key 2) and C(key 1),
                ' the table ends as B, C.
                If flgColumnCheck Then
                    dttblCSV.Rows.RemoveAt(cntRow)
                    dttblCSV.Rows.Add(Row)
                    clsLog.Debug(cntRow + 1.ToString & "行目のデータを削除:後ろの行を優先し追加", Nothing)
                End If
            Catch ex As Exception
                clsLog.Err(ex.Message, Nothing)
                ' Any other exception while adding is logged and rethrown, which ends the import.
                Throw ex
            End Try
        Next

        ' Replaces TableValue with the working copy, so the returned object holds only the
        ' imported rows.
        dataTableValue.TableValue = dttblCSV

        Return dataTableValue
    End Function
#End Region

#Region "DataSet2CSV"
    ''' <summary>
    ''' dataTableの値をCSV用文字列に変換して返す
    ''' </summary>
    ''' <param name="dt">対象となるDT</param>
    ''' <param name="separate_str">区切り文字 ""の時、クエリから取得</param>
    ''' <param name="ExclusionList">除外するカラム名</param>
    Public Shared Function DataTable2ExportCSV(dt As DataTable _
                                              , Optional ByVal separate_str As String = "" _
                                              , Optional ByRef ExclusionList As List(Of String) = Nothing _
                                              , Optional ByRef dcHeader As Dictionary(Of String, String) = Nothing _
                                              , Optional ByVal bHeaderOutput As Boolean = True) As String
        ' Header names are written without quotes and data values inside quotes. Every line, the
        ' header included, ends with CR LF.
        clsLog.Debug("DataTable2ExportCSV start", Nothing)

        ' An empty separator means the configured SEPARATE_STR value is used.
        If separate_str.Equals("") Then
            separate_str = clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR)
        End If

        If ExclusionList Is Nothing Then
            ExclusionList = New List(Of String)
        End If

        If dcHeader Is Nothing Then
            dcHeader = New Dictionary(Of String, String)
        End If

        DataTable2ExportCSV = ""
        Dim bFlgSeparate = True

        Dim sb As New StringBuilder

        ' Removes the salt column from the caller's DataTable itself, so the caller no longer sees
        ' it after this call.
        If dt.Columns.Contains("salt") Then
            dt.Columns.Remove("salt")
        End If

        Dim lstColumn As New List(Of String)

        For Each col As DataColumn In dt.Columns
            lstColumn.Add(col.ToString)
        Next

        ' lstColname lines up by position with lstColumn and dt.Columns, mapping MSD phone and fax
        ' names to their export names.
        Dim lstColname As List(Of String) = ConvertColumnList(lstColumn.ToArray())

        If bHeaderOutput Then
            'カラム名の出力
            For Each col As String In lstColname
                ' A column is skipped if either its export name or its original DataTable name is
                ' in ExclusionList.
                If ExclusionList.Contains(col) OrElse ExclusionList.Contains(lstColumn(lstColname.IndexOf(col))) Then
                    Continue For
                End If

                If bFlgSeparate = True Then
                    bFlgSeparate = False
                Else
                    'セパレートストリング追加
                    sb.Append(separate_str)
                End If

                Dim outKey As String = col
                ' dcHeader is keyed by the export name, after ConvertColumnList, not by the
                ' DataTable column name.
                If dcHeader.ContainsKey(outKey) Then
                    outKey = dcHeader(outKey)
                End If
                sb.Append(outKey)
            Next
            sb.Append(vbCrLf)
        End If


        'データ行の出力
        For Each row As DataRow In dt.Rows
            ' The separator flag resets on each row, so no line starts with a separator.
            bFlgSeparate = True
            For Each column As DataColumn In dt.Columns
                ' Uses the same position-based exclusion test as the header, so header and data
                ' columns stay aligned.
                If ExclusionList.Contains(column.ColumnName) OrElse ExclusionList.Contains(lstColname(dt.Columns.IndexOf(column))) Then
                    Continue For
                End If
                If bFlgSeparate = True Then
                    bFlgSeparate = False
                Else
                    'セパレートストリング追加
                    sb.Append(separate_str)
                End If

                ' The separator has already been written by this point, so sPassword comes out as
                ' an empty field and the column count still matches the header.
                If (column.ToString.Equals("sPassword")) Then
                    Continue For
                End If

                ' Each value is wrapped in double quotes with inner quotes doubled, and DBNull
                ' writes as an empty string.
                sb.Append(Chr(34)).Append(row(column.ColumnName).ToString().Replace("""", """""")).Append(Chr(34))

            Next
            sb.Append(vbCrLf)
        Next

        DataTable2ExportCSV = sb.ToString
        clsLog.Debug("DataTable2ExportCSV exit", Nothing)
    End Function
#End Region
#Region "listDictionary2CSV"
    ''' <summary>
    ''' dataTableの値をCSV用文字列に変換して返す
    ''' </summary>
    ''' <param name="listDc">listDc型の対象</param>
    ''' <param name="separate_str">区切り文字 ""の時、クエリから取得</param>
    ''' <param name="ExclusionList">除外するカラム名</param>
    ''' <param name="listNoQuote">文字列としてでなく値を入れるキーリスト</param>
    Public Shared Function ListDictionary2ExportCSV(listDc As List(Of Dictionary(Of String, String)) _
                                              , Optional ByVal separate_str As String = "," _
                                              , Optional ByRef ExclusionList As List(Of String) = Nothing _
                                              , Optional ByRef dcHeader As Dictionary(Of String, String) = Nothing _
                                              , Optional ByRef listNoQuote As List(Of String) = Nothing _
                                              , Optional ByVal sTableName As String = "" _
                                              , Optional ByRef dc_loginOGM As Dictionary(Of String, String) = Nothing) As String
        ' Only the first dictionary's keys decide the columns. Every later dictionary must contain
        ' each of those keys, or the lookup throws, and any extra keys are ignored.
        clsLog.Debug("ListDictionary2ExportCSV start", Nothing)

        ' The default is a comma, but passing an empty string still switches to the configured
        ' separator.
        If separate_str.Equals("") Then
            separate_str = clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR)
        End If

        If ExclusionList Is Nothing Then
            ExclusionList = New List(Of String)
        End If

        If dcHeader Is Nothing Then
            dcHeader = New Dictionary(Of String, String)
        End If

        ListDictionary2ExportCSV = ""
        Dim bFlgSeparate = True

        Dim sb As New StringBuilder

        ' An empty list gives an empty string, with no header line.
        If listDc.Count = 0 Then
            Return ""
        End If

        'カラム名の出力
        Dim lstColumn As List(Of String) = ConvertColumnList(listDc(0).Keys.ToArray())
        For Each col As String In lstColumn
            If ExclusionList.Contains(col) Then
                Continue For
            End If
            If bFlgSeparate = True Then
                bFlgSeparate = False
            Else
                'セパレートストリング追加
                sb.Append(separate_str)
            End If

            ' dcHeader renames a header only when RirekiForJR is "ON". Otherwise the converted
            ' name is written as is.
            If clsSettingXML._dcXMLValue(ConfigKeys.RirekiForJR).Equals("ON") Then
                '─────────────────────────────────────
                '　ヘッダー名称置き換え処理　
                '─────────────────────────────────────
                Dim outKey As String = col
                If dcHeader.ContainsKey(outKey) Then
                    col = dcHeader(outKey)
                End If
            End If
            sb.Append(col)
        Next
        sb.Append(vbCrLf)

        Dim sTD As String = ""
        'データ行の出力
        For Each dcRow As Dictionary(Of String, String) In listDc
            bFlgSeparate = True
            ' Data columns follow the first dictionary's key order, matching the header built
            ' above.
            For Each strColumn As String In listDc(0).Keys
                If ExclusionList.Contains(strColumn) Then
                    Continue For
                End If
                If bFlgSeparate = True Then
                    bFlgSeparate = False
                Else
                    'セパレートストリング追加
                    sb.Append(separate_str)
                End If

                ' A listNoQuote column that is also the order price is parsed and written with two
                ' decimals. For example, "1234.5" becomes 1234.50. An empty or non-numeric value
                ' makes Double.Parse throw.
                If Not IsNothing(listNoQuote) AndAlso listNoQuote.Contains(strColumn) _
                    And strColumn.Equals(RRK_EX.iPTOrderPrice) Then

                    '金額の場合は小数表記
                    Dim cost As Double = Double.Parse(dcRow(strColumn))
                    sb.Append(cost.ToString("0.00"))
                ElseIf Not IsNothing(listNoQuote) AndAlso listNoQuote.Contains(strColumn) Then
                    ' Any other listNoQuote column is written raw, without quotes or quote
                    ' doubling.
                    sb.Append(dcRow(strColumn))
                Else
                    sb.Append(Chr(34))

                    sTD = dcRow(strColumn)

                    ' Column names are matched in lower case, so the ruby columns are caught in
                    ' any casing.
                    Select Case strColumn.ToLower
                        Case "srubisei", "srubimei" '名前はルビ分離指定なら、名前を配列にする
                            ' The ruby handling applies only when RirekiForJR is "ON" and
                            ' sTableName is "RRK_EX". In that case dc_loginOGM must be supplied
                            ' and must contain iModeOfRubi.
                            If clsSettingXML._dcXMLValue(ConfigKeys.RirekiForJR).Equals("ON") And sTableName = "RRK_EX" Then
                                Dim bModeOfRubi As Boolean = IIf(dc_loginOGM("iModeOfRubi") = 1, True, False)

                                ' sTD is passed to clsCommon.unFormatRubi before it is escaped and
                                ' written, along with a flag that is True only when iModeOfRubi is
                                ' 1.
                                clsCommon.unFormatRubi(bModeOfRubi, sTD, "", Nothing)

                            End If

                    End Select

                    ' Each double quote in the value is doubled before the closing quote is added,
                    ' so a"b is written as "a""b".
                    sb.Append(sTD.Replace("""", """"""))

                    sb.Append(Chr(34))
                End If


            Next
            sb.Append(vbCrLf)
        Next

        ListDictionary2ExportCSV = sb.ToString
        clsLog.Debug("ListDictionary2ExportCSV exit", Nothing)
    End Function
#End Region

#Region "CSV2List(Of Dictionary(Of String, String))"
    ''' <summary>
    ''' CSV読み込み
    ''' </summary>
    ''' <param name="csvFileName"></param>
    ''' <param name="csvDir"></param>
    ''' <param name="separate_str"></param>
    ''' <param name="sAddHeader">返り値の先頭に追加するヘッダー</param>
    ''' <returns></returns>
    Public Shared Function csv2List_Dictionary(csvFileName As String _
                                                   , csvDir As String _
                                                   , Optional ByVal separate_str As String = "" _
                                                   , Optional ByVal sAddHeader As String = "") As List(Of Dictionary(Of String, String))
        ''引数がない場合初期値を設定
        If separate_str.Equals("") Then
            ' This value only affects blank-line detection before the header. The header line then
            ' sets the real delimiter.
            separate_str = clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR)
        End If
        '引数をログ出力
        clsLog.Debug("引数： ", Nothing)
        clsLog.Debug("csvFileName = " + csvFileName, Nothing)
        clsLog.Debug("csvDir = " + csvDir, Nothing)
        clsLog.Debug("separate_str = " + separate_str, Nothing)

        ' Counts non-blank data lines after the header. It gives the 1-based row number used in
        ' column-count errors.
        Dim lRowCount As Integer = 0
        Dim bHeader As Boolean = True

        Dim allStr As String
        Dim lstColumns As New List(Of String)
        Dim DcDataRow As New Dictionary(Of String, String)
        Dim lstDcDatarow As New List(Of Dictionary(Of String, String))

        csv2List_Dictionary = New List(Of Dictionary(Of String, String))

        Dim exError As Exception = Nothing

        ' The path is csvDir and csvFileName joined directly, so csvDir must already end with a
        ' directory separator. A read failure comes back in exError rather than as a thrown
        ' exception.
        allStr = clsCommon.OpenFile_getString(csvDir + csvFileName, FileShare.ReadWrite, exError, True)

        '2021.03.05 文字化け確認
        clsLog.Debug("ファイルの中身を表示" + vbCrLf + allStr, Nothing)

        'ファイル読み込み失敗チェック
        clsLog.Debug(IsNothing(exError), Nothing)
        ' The read error is logged and rethrown as is, so the caller sees the original exception.
        If Not IsNothing(exError) Then
            '失敗メッセージを発行
            clsLog.Debug(exError.Message, Nothing)
            clsLog.Err("ファイル読み込みの失敗", Nothing)
            '後続処理で認識できるようThrow
            Throw exError
        End If

        Dim lstLine As New List(Of String)

        ' Lines split only on CR LF pairs. A lone CR or LF stays inside its line and is stripped
        ' from field values further down.
        lstLine.AddRange(Split(allStr, vbCrLf))

        '当処理で最初に追加されたヘッダーを先頭に追加
        If Not sAddHeader = "" Then
            ' The supplied header becomes the first line, so the file's own first line is then
            ' read as data.
            lstLine.Insert(0, sAddHeader)
        End If

        For Each strLine As String In lstLine
            ' A line that is empty once the delimiter and whitespace are trimmed, such as ",,,",
            ' is skipped before or after the header.
            If strLine.Trim(separate_str).Trim.Length <= 0 Then
                clsLog.Debug("空行をスルー", Nothing)
                Continue For
            Else
                If bHeader Then   'ヘッダー
                    'タブ区切りが検出できたらタブ区切りに変換
                    If strLine.Contains(vbTab) Then
                        separate_str = vbTab
                    Else
                        separate_str = ","
                    End If

                    ' The import direction maps export names back to MSD names, so the dictionary
                    ' keys are the MSD names.
                    lstColumns = ConvertColumnList(strLine.Split(separate_str), False)
                    bHeader = False
                Else
                    Dim rowStingFields() As String

                    lRowCount += 1

                    '区切り文字が１行に検出できない場合は読み込みを終了
                    If strLine.Split(separate_str).Length <= 1 Then
                        Exit For
                    End If

                    If separate_str.Equals(vbTab) Then
                        rowStingFields = strLine.Split(separate_str)
                    Else
                        ' Splits on commas, with any surrounding whitespace, that are followed by
                        ' an even number of quotes up to the end of the line, so commas inside
                        ' quoted fields are kept. For example, a, "b,c" ,d gives a, "b,c" and d. A
                        ' non-empty ImportRegSplitFmt setting replaces this pattern.
                        Dim separatePatern As String = "\s*,\s*(?=(?:[^""]*""[^""]*"")*[^""]*$)"
                        If clsSettingXML._dcXMLValue(ConfigKeys.ImportRegSplitFmt).Length > 0 Then
                            separatePatern = clsSettingXML._dcXMLValue(ConfigKeys.ImportRegSplitFmt)
                        End If
                        rowStingFields = Regex.Split(strLine, separatePatern)
                    End If

                    Dim cntColumn = 0
                    '行の先頭セルから順に読み取り、カラム名と合わせる
                    For Each strColumn As String In rowStingFields
                        Dim catchCSV As String

                        ' More fields than headers: with Import_NotCheckHeaderDataColumnNum "ON"
                        ' the extra fields are dropped. Otherwise the import throws a message made
                        ' of the row number and a message-key token.
                        If cntColumn >= lstColumns.Count Then
                            If clsSettingXML._dcXMLValue(ConfigKeys.Import_NotCheckHeaderDataColumnNum) = "ON" Then
                                ''警告検出時実行止処理を行わない場合抜ける
                                Exit For
                            Else
                                Dim erMsg As String = lRowCount.ToString & "%ImportLog_msg_Error005%"
                                clsLog.Err(erMsg, Nothing)
                                clsLog.Debug("cntColumn : " & cntColumn.ToString, Nothing)
                                clsLog.Debug("LstColumns.Count : " & lstColumns.Count.ToString, Nothing)
                                Throw New Exception(erMsg)
                            End If
                        End If

                        catchCSV = strColumn

                        If Not separate_str.Equals(vbTab) Then
                            If Not catchCSV = "" Then
                                ' For comma files, a field that starts and ends with a quote loses
                                ' those quotes and its doubled quotes collapse, so "say ""hi"""
                                ' becomes say "hi". Tab-delimited fields keep their quotes.
                                If catchCSV.Substring(0, 1) = ControlChars.Quote And catchCSV.Substring(catchCSV.Length - 1, 1) = ControlChars.Quote Then
                                    catchCSV = catchCSV.Substring(1, catchCSV.Length - 2)
                                    catchCSV = catchCSV.Replace(ControlChars.Quote & ControlChars.Quote, ControlChars.Quote)
                                End If
                            End If
                        End If
                        ' CR LF pairs go first, then any lone CR or LF, so no line-break character
                        ' remains in a stored value.
                        catchCSV = catchCSV.Replace(vbCrLf, "")
                        catchCSV = catchCSV.Replace(vbCr, "")
                        catchCSV = catchCSV.Replace(vbLf, "")

                        ' Two header columns with the same name make Dictionary.Add throw on the
                        ' first data row.
                        DcDataRow.Add(lstColumns(cntColumn), catchCSV)
                        cntColumn += 1
                    Next

                    ' Fewer fields than headers is accepted when the check is "ON", so rows can
                    ' then have fewer keys than the header. Otherwise it throws the same
                    ' row-numbered error as above.
                    If lstColumns.Count = DcDataRow.Count Then

                    Else
                        If clsSettingXML._dcXMLValue(ConfigKeys.Import_NotCheckHeaderDataColumnNum) = "ON" Then
                            '警告検出時実行止処理を行わない場合そのまま追加
                        Else
                            Dim erMsg As String = lRowCount.ToString & "%ImportLog_msg_Error005%"
                            clsLog.Err(erMsg, Nothing)
                            clsLog.Debug("DcDataRow.Count : " & DcDataRow.Count.ToString, Nothing)
                            clsLog.Debug("LstColumns.Count : " & lstColumns.Count.ToString, Nothing)
                            Throw New Exception(erMsg)
                        End If
                    End If
                    'DataTableに1行を追加
                    lstDcDatarow.Add(New Dictionary(Of String, String)(DcDataRow))
                    DcDataRow.Clear()
                End If
            End If
        Next
        Return lstDcDatarow
    End Function

    ''' <summary>
    ''' Returns the converted column names from the file's first line only. If that line is blank,
    ''' the result is an empty list, because the loop ends at the first blank line instead of
    ''' skipping it.
    ''' </summary>
    Public Shared Function getListCsvHeader(ByVal csvFileName As String _
                                                   , ByVal csvDir As String _
                                                   , Optional ByVal separate_str As String = "") As List(Of String)

        ''引数がない場合初期値を設定
        If separate_str.Equals("") Then
            separate_str = clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR)
        End If

        Dim allStr As String
        Dim lstColumns As List(Of String)

        getListCsvHeader = New List(Of String)

        Dim exError As Exception = Nothing

        ' Same read-and-rethrow rule as csv2List_Dictionary: csvDir is joined directly to the file
        ' name.
        allStr = clsCommon.OpenFile_getString(csvDir + csvFileName, FileShare.ReadWrite, exError, True)

        'ファイル読み込み失敗チェック
        If Not IsNothing(exError) Then
            '失敗メッセージを発行
            clsLog.Debug(exError.Message, Nothing)
            clsLog.Err("ファイル読み込みの失敗", Nothing)
            '後続処理で認識できるようThrow
            Throw exError
        End If

        Dim lstLine As New List(Of String)

        lstLine.AddRange(Split(allStr, vbCrLf))

        lstColumns = New List(Of String)

        For Each strLine As String In lstLine
            If strLine.Trim(separate_str).Trim.Length <= 0 Then
                clsLog.Debug("空行をスルー", Nothing)
                Exit For
            Else
                'タブ区切りが検出できたらタブ区切りに変換
                If strLine.Contains(vbTab) Then
                    separate_str = vbTab
                Else
                    separate_str = ","
                End If

                ' Uses the import direction, so the names match the keys csv2List_Dictionary would
                ' produce.
                lstColumns = ConvertColumnList(strLine.Split(separate_str), False)

                Exit For
            End If
        Next

        Return lstColumns
    End Function

    ''' <summary>
    ''' Collects the distinct non-empty sOrgaID values from the file in first-seen order.
    ''' csvFileName is a full path here, not joined to a directory.
    ''' </summary>
    Public Shared Function getOrgaIDListForCSV(ByVal csvFileName As String) As List(Of String)

        Dim separate_str As String

        getOrgaIDListForCSV = New List(Of String)

        Dim exError As Exception = Nothing

        Dim allStr As String = clsCommon.OpenFile_getString(csvFileName, FileShare.ReadWrite, exError, True)

        'ファイル読み込み失敗チェック
        If Not IsNothing(exError) Then
            '失敗メッセージを発行
            clsLog.Debug(exError.Message, Nothing)
            clsLog.Err("ファイル読み込みの失敗", Nothing)
            '後続処理で認識できるようThrow
            Throw exError
        End If

        Dim lstLine As New List(Of String)

        lstLine.AddRange(Split(allStr, vbCrLf))

        Dim lstColumns, lstOrgaIDList As New List(Of String)

        Dim column_idx As Integer = 0

        '区切り文字を判定
        If lstLine(0).Contains(vbTab) Then
            separate_str = vbTab
        Else
            separate_str = ","
        End If

        '対象カラムのindexを取得
        For Each column As String In lstLine(0).Split(separate_str)
            If column = "sOrgaID" Then
                Exit For
            End If
            column_idx += 1
        Next

        Dim bHead As Boolean = True
        Dim sOrgaID As String = ""

        '重複のないOrgaID資格をリストに格納
        For Each strLine As String In lstLine
            If (bHead) Then
                bHead = False
            Else
                'タブ区切りが検出できたらタブ区切りに変換
                If strLine.Contains(vbTab) Then
                    separate_str = vbTab
                Else
                    separate_str = ","
                End If

                ' Reading stops at the first blank data line, so later lines are ignored.
                If strLine.Trim(separate_str).Trim.Length <= 0 Then
                    clsLog.Debug("空行をスルー", Nothing)
                    Exit For
                Else
                    Dim orgaFields() As String
                    If separate_str.Equals(vbTab) Then
                        orgaFields = strLine.Split(separate_str)
                    Else
                        ' Uses the built-in quote-aware comma pattern. The ImportRegSplitFmt
                        ' setting does not apply here.
                        orgaFields = Regex.Split(strLine, "\s*,\s*(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                    End If
                    sOrgaID = orgaFields(column_idx)
                    ' Surrounding quotes are removed and doubled quotes collapsed only when the
                    ' field starts and ends with a quote, so "AB""1" becomes AB"1.
                    If sOrgaID.Length >= 2 AndAlso sOrgaID.StartsWith("""") AndAlso sOrgaID.EndsWith("""") Then
                        sOrgaID = sOrgaID.Substring(1, sOrgaID.Length - 2).Replace("""""", """")
                    End If
                    ' Empty IDs are dropped, and repeats are dropped by a list search, so the
                    ' result holds no duplicates.
                    If Not sOrgaID = "" And Not lstOrgaIDList.Contains(sOrgaID) Then
                        lstOrgaIDList.Add(sOrgaID)
                    End If
                End If
            End If
        Next
        Return lstOrgaIDList
    End Function

    ''' <summary>
    ''' Each input dictionary becomes two rows appended in order, front then back, so the result
    ''' always holds twice as many rows as the input. Keys with no matching column after the rename
    ''' are dropped.
    ''' </summary>
    Public Shared Function row1ImportCSV2clsMSD(row1CSV As List(Of Dictionary(Of String, String)), ByRef DBConnection As clsDBConnection) As clsMSDTable
        Dim dbMSD As New clsMSDTable("", DBConnection)

        Dim row As DataRow = dbMSD.TableValue.NewRow
        Dim rowUra As DataRow = dbMSD.TableValue.NewRow


        For Each dcRow As Dictionary(Of String, String) In row1CSV
            row = dbMSD.TableValue.NewRow
            rowUra = dbMSD.TableValue.NewRow

            ' Column routing is decided per key, so one dictionary can fill both rows.
            For Each strColumn As String In dcRow.Keys
                ''フィールド名
                ''取込データ種別[1行１商品(Omote,Uraはカラム名に含める)]
                ''出力印刷面Omote:0/Ura:1
                If strColumn = "lPrintSide" Then
                    'PAPR_MODE	1:tblTorihikisaki 2:tblForamAssign 4:tblExportFileFormat
                    row("lPAPR_MODE") = dcRow(strColumn)
                    rowUra("lPAPR_MODE") = dcRow(strColumn)
                    row(strColumn) = "0"
                    rowUra(strColumn) = "1"
                    Continue For
                End If

                Dim lstM As String = ""
                ' Omote is tested first, so a key containing both markers goes to the front row.
                ' Every occurrence of the marker is removed. For example, sNameOmote sets sName on
                ' the front row, and sNameUra sets sName on the back row.
                If strColumn.Contains("Omote") Then 'Omoteの時
                    lstM = strColumn.Replace("Omote", "")
                    If dbMSD.TableValue.Columns.Contains(lstM) Then
                        row(lstM) = dcRow(strColumn)
                    End If
                ElseIf strColumn.Contains("Ura") Then 'Uraの時
                    lstM = strColumn.Replace("Ura", "")
                    If dbMSD.TableValue.Columns.Contains(lstM) Then
                        rowUra(lstM) = dcRow(strColumn)
                    End If
                Else 'どっちでもない
                    ' A plain key that matches a column is copied to both rows.
                    If dbMSD.TableValue.Columns.Contains(strColumn) Then
                        row(strColumn) = dcRow(strColumn)
                        rowUra(strColumn) = dcRow(strColumn)
                    End If
                End If
            Next
            dbMSD.TableValue.Rows.Add(row)
            dbMSD.TableValue.Rows.Add(rowUra)
        Next
        Return dbMSD
    End Function
#End Region

    ''' <summary>
    ''' clsDataTableをList(Of Dictionary(Of String, String)型に
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function clsDataTable2listDictionary(db As clsDataTable, Optional ByVal bHtmlEncode As Boolean = True) As List(Of Dictionary(Of String, String))
        ' Values are HTML-encoded unless bHtmlEncode is False, so a&b becomes a&amp;b. DBNull
        ' becomes an empty string.
        clsDataTable2listDictionary = New List(Of Dictionary(Of String, String))
        Dim dcRow As New Dictionary(Of String, String)

        ' Each row becomes a new dictionary keyed by column name, in column order. A table with no
        ' rows gives an empty list.
        For Each row As DataRow In db.TableValue.Rows
            dcRow = New Dictionary(Of String, String)

            For Each column As DataColumn In db.TableValue.Columns
                If bHtmlEncode Then
                    dcRow.Add(column.ToString, HttpUtility.HtmlEncode(row(column).ToString))
                Else
                    dcRow.Add(column.ToString, row(column).ToString)
                End If
            Next

            clsDataTable2listDictionary.Add(New Dictionary(Of String, String)(dcRow))

        Next

    End Function

    ''' <summary>
    ''' The result holds two dictionaries, front at index 0 and back at index 1, each keyed by
    ''' sDbName. When the file is not found, the result is an empty list, not two empty
    ''' dictionaries.
    ''' </summary>
    Public Shared Function fgfFile2listDictionary(fgfFilePathName As String) As List(Of Dictionary(Of String, Dictionary(Of String, String)))
        fgfFile2listDictionary = New List(Of Dictionary(Of String, Dictionary(Of String, String)))

        Dim dcFGFOmote As New Dictionary(Of String, Dictionary(Of String, String))
        Dim dcFGFUra As New Dictionary(Of String, Dictionary(Of String, String))

        Dim allStr As String = clsCommon.OpenFile_getString(fgfFilePathName, FileShare.ReadWrite, Nothing, True)
        ' The reader reports a missing file with the returned string "notfile" rather than an
        ' exception.
        If allStr.Equals("notfile") Then
            clsLog.Err("fgfファイルの読み込み失敗", Nothing)
        Else
            Dim lstLine As List(Of String) = New List(Of String)
            lstLine.AddRange(Split(allStr, vbCrLf))

            Dim bFlgUra As Boolean = False
            clsLog.Debug("FGF表面取得", Nothing)

            ' Starts at index 1, so the file's first line is always skipped.
            For i As Integer = 1 To lstLine.Count - 1
                'side_B以降は裏面の登録の為その行以降は処理をスキップ
                If (lstLine(i).Equals("Side_B")) Then
                    bFlgUra = True
                    clsLog.Debug("FGF裏面取得", Nothing)
                    Continue For
                End If
                '空行判定
                If lstLine(i).Equals("") Then
                    Exit For
                End If

                Dim lstColumnsFGF As New List(Of String)

                lstColumnsFGF.AddRange(lstLine(i).Split(vbTab))

                Dim cntColumn As Integer = 0
                Dim DcDataRow As New Dictionary(Of String, String)

                ' Tab-separated fields map by position onto the column list. A line with fewer
                ' fields than that list throws, and any extra fields are ignored.
                For Each strColumn As String In getFGFColumnList()
                    DcDataRow.Add(strColumn, lstColumnsFGF(cntColumn))
                    cntColumn = cntColumn + 1
                Next
                '表・裏で処理を分割
                If bFlgUra Then
                    ' A repeated sDbName within the same side makes Dictionary.Add throw.
                    dcFGFUra.Add(DcDataRow("sDbName"), New Dictionary(Of String, String)(DcDataRow))
                Else
                    dcFGFOmote.Add(DcDataRow("sDbName"), New Dictionary(Of String, String)(DcDataRow))
                End If
            Next

            fgfFile2listDictionary.Add(New Dictionary(Of String, Dictionary(Of String, String))(dcFGFOmote))
            fgfFile2listDictionary.Add(New Dictionary(Of String, Dictionary(Of String, String))(dcFGFUra))

            clsLog.Debug("FGFFile読み込み完了", Nothing)
        End If

    End Function

    ''' <summary>
    ''' Colorfgf.txtの読み込みカラム取得
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function getFGFColumnList() As List(Of String)
        ' The list order has to match the field order of each tab-separated line, because fields
        ' are assigned by position.
        Dim lstColums As New List(Of String)

        lstColums.Add("iOrder")
        lstColums.Add("iId")

        lstColums.Add("sDbName")
        lstColums.Add("iItemType")
        lstColums.Add("iInputType")
        lstColums.Add("sGroupName")
        lstColums.Add("sName")
        lstColums.Add("iSize")
        lstColums.Add("iSizeDisp")
        lstColums.Add("iFlgInput")
        lstColums.Add("iFlgAdmin")
        lstColums.Add("sComment")
        lstColums.Add("iNeed")
        lstColums.Add("txtMinSize")
        lstColums.Add("iInputHan")
        lstColums.Add("iInputZen")
        lstColums.Add("iGenkoType")

        lstColums.Add("sFocusAlert")
        lstColums.Add("sMatching")
        lstColums.Add("sExampleSentence")

        Return lstColums
    End Function

    ''' <summary>
    ''' ＣＳＶインポートカラム名を実際のカラム名に変換
    ''' インポート時 インポート用カラム名を見出信号のカラム名に変換する 
    ''' エクスポート時 インポート用カラム名を見出信号のカラム名に変換する 
    ''' </summary>
    ''' <param name="columns">変換対象</param>
    ''' <param name="isExport">エクスポート時True</param>
    ''' <returns></returns>
    Public Shared Function ConvertColumnList(columns() As String, Optional isExport As Boolean = True) As List(Of String)
        ' Maps each name through 18 fixed pairs of MSD and RRK_EX phone and fax column names. The
        ' result always has the same length and order as the input, and names not in the table
        ' pass through unchanged.
        Dim result As New List(Of String)

        Dim dicColumn = New Dictionary(Of String, String)
        'インポート用カラムと実際のカラムをマッピング
        dicColumn.Add(MSD.sTelA1, RRK_EX.sTelFaxA1)
        dicColumn.Add(MSD.sTelB1, RRK_EX.sTelFaxB1)
        dicColumn.Add(MSD.sFax1, RRK_EX.sTelFaxC1)
        dicColumn.Add(MSD.sTelFaxD1, RRK_EX.sTelFaxD1)
        dicColumn.Add(MSD.sTelFaxE1, RRK_EX.sTelFaxE1)
        dicColumn.Add(MSD.sTelFaxF1, RRK_EX.sTelFaxF1)

        dicColumn.Add(MSD.sTelA2, RRK_EX.sTelFaxA2)
        dicColumn.Add(MSD.sTelB2, RRK_EX.sTelFaxB2)
        dicColumn.Add(MSD.sFax2, RRK_EX.sTelFaxC2)
        dicColumn.Add(MSD.sTelFaxD2, RRK_EX.sTelFaxD2)
        dicColumn.Add(MSD.sTelFaxE2, RRK_EX.sTelFaxE2)
        dicColumn.Add(MSD.sTelFaxF2, RRK_EX.sTelFaxF2)

        dicColumn.Add(MSD.sTelA3, RRK_EX.sTelFaxA3)
        dicColumn.Add(MSD.sTelB3, RRK_EX.sTelFaxB3)
        dicColumn.Add(MSD.sFax3, RRK_EX.sTelFaxC3)
        dicColumn.Add(MSD.sTelFaxD3, RRK_EX.sTelFaxD3)
        dicColumn.Add(MSD.sTelFaxE3, RRK_EX.sTelFaxE3)
        dicColumn.Add(MSD.sTelFaxF3, RRK_EX.sTelFaxF3)

        ' Export looks up MSD to RRK_EX by key. For example, MSD.sFax1 becomes RRK_EX.sTelFaxC1.
        For Each c In columns
            If isExport Then
                If dicColumn.Keys.Contains(c) Then
                    result.Add(dicColumn(c))
                Else
                    result.Add(c)
                End If
            Else
                ' Import searches the values for an exact match and returns the MSD key, so
                ' RRK_EX.sTelFaxC1 becomes MSD.sFax1 again.
                Dim blFound As Boolean = False
                For Each key In dicColumn.Keys
                    If dicColumn(key).Equals(c) Then
                        result.Add(key)
                        blFound = True
                        Exit For
                    End If
                Next
                If Not blFound Then
                    result.Add(c)
                End If
            End If
        Next
        Return result
    End Function

#Region "xlsx"
    ''' <summary>
    ''' DataTable→Excel ※DataTable→CSVコードを参考にしています 2020.8.20
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="FilePath"></param>
    ''' <param name="ExclusionList"></param>
    ''' <param name="dcHeader"></param>
    ''' <returns></returns>
    Public Shared Function DataTable2xlsx(dt As DataTable _
                                          , FilePath As String _
                                          , Optional ByRef ExclusionList As List(Of String) = Nothing _
                                          , Optional ByRef dcHeader As Dictionary(Of String, String) = Nothing) As Boolean
        ' Returns True after saving the workbook, or False after logging any exception, including
        ' a failed save.
        Try
            '引数がない場合初期値を設定
            If ExclusionList Is Nothing Then
                ExclusionList = New List(Of String)
            End If
            If dcHeader Is Nothing Then
                dcHeader = New Dictionary(Of String, String)
            End If
            Dim sfDownload As New XLWorkbook  'ファイルダウンロードするためのブック
            Dim rowCount As Integer = 1 '追加行カウント
            Dim columnCount As Integer = 1 '追加列カウント

            Dim sheet = sfDownload.AddWorksheet("sheet1")

            Dim bFlgSeparate = True

            ' As in the CSV export, the salt column is removed from the caller's DataTable.
            If dt.Columns.Contains("salt") Then
                dt.Columns.Remove("salt")
            End If

            Dim lstColumn As New List(Of String)

            For Each col As DataColumn In dt.Columns
                lstColumn.Add(col.ToString)
            Next

            Dim lstColname As List(Of String) = ConvertColumnList(lstColumn.ToArray())

            'カラム名の出力
            For Each col As String In lstColname
                ' The header checks exclusions against converted names only, while data rows check
                ' DataTable column names.
                If ExclusionList.Contains(col) Then
                    Continue For
                End If

                If bFlgSeparate = True Then
                    bFlgSeparate = False
                End If
                Dim outKey As String = col
                If dcHeader.ContainsKey(outKey) Then
                    outKey = dcHeader(outKey)
                End If

                sheet.Cell(rowCount, columnCount).Value = outKey
                columnCount = columnCount + 1
            Next

            rowCount = rowCount + 1
            '列番号初期化
            columnCount = 1

            'データ行の出力
            For Each row As DataRow In dt.Rows
                bFlgSeparate = True
                For Each column As DataColumn In dt.Columns
                    If ExclusionList.Contains(column.ColumnName) Then
                        Continue For
                    End If
                    If bFlgSeparate = True Then
                        bFlgSeparate = False
                    End If
                    If (column.ToString.Equals("sPassword")) Then
                    Else
                        ' Values are written with an apostrophe prefixed to the string, and the
                        ' cell is set to Text type.
                        sheet.Cell(rowCount, columnCount).Value = "'" & row(column.ColumnName)
                        sheet.Cell(rowCount, columnCount).DataType = XLDataType.Text
                    End If

                    ' The column index also advances for sPassword, whose cell stays empty, so
                    ' data stays under its header.
                    columnCount = columnCount + 1
                Next
                columnCount = 1
                rowCount = rowCount + 1
            Next
            '書き込み
            sfDownload.SaveAs(FilePath)

            Return True
        Catch ex As Exception
            clsLog.Debug(ex.Message, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' listDictionaryの値をExcelファイルに出力する
    ''' </summary>
    Public Shared Function ListDictionary2xlsx(listDc As List(Of Dictionary(Of String, String)) _
                                              , FilePath As String _
                                              , Optional ByRef ExclusionList As List(Of String) = Nothing _
                                              , Optional ByRef dcHeader As Dictionary(Of String, String) = Nothing) As String
        ' The declared return type is String, so callers get the Boolean outcome as its String
        ' form. An empty listDc makes the listDc(0) lookup throw, so the result is the False form.
        clsLog.Debug("ListDictionary2xlsx start", Nothing)

        Try
            '引数がない場合初期値を設定
            If ExclusionList Is Nothing Then
                ExclusionList = New List(Of String)
            End If
            If dcHeader Is Nothing Then
                dcHeader = New Dictionary(Of String, String)
            End If

            Dim bFlgSeparate = True

            Dim sb As New StringBuilder

            Dim sfDownload As New XLWorkbook ' ファイルダウンロードするためのブック
            Dim rowCount As Integer = 1 '追加行カウント
            Dim columnCount As Integer = 1 '追加列カウント

            Dim sheet = sfDownload.AddWorksheet("sheet1")

            '■■■カラム名の出力
            Dim lstColumn As List(Of String) = ConvertColumnList(listDc(0).Keys.ToArray())
            For Each col As String In lstColumn
                If ExclusionList.Contains(col) Then
                    Continue For
                End If
                If bFlgSeparate = True Then
                    bFlgSeparate = False
                End If
                Dim outKey As String = col
                If dcHeader.ContainsKey(outKey) Then
                    outKey = dcHeader(outKey)
                End If
                sheet.Cell(rowCount, columnCount).Value = outKey

                columnCount = columnCount + 1
            Next

            rowCount = rowCount + 1
            columnCount = 1

            'データ行の出力
            'DICT型を一つずつ読み込んでデータ行を作成
            For Each dcRow As Dictionary(Of String, String) In listDc

                bFlgSeparate = True
                'キーの一覧からキーに合致する値をデータから代入
                For Each strColumn As String In dcRow.Keys

                    If ExclusionList.Contains(strColumn) Then
                        Continue For
                    End If
                    If bFlgSeparate = True Then
                        bFlgSeparate = False
                    End If

                    If (strColumn.ToString.Equals("sPassword")) Then
                    Else
                        ' Each cell gets the same apostrophe prefix and Text type as in
                        ' DataTable2xlsx. The column index also advances for sPassword, whose cell
                        ' stays empty.
                        sheet.Cell(rowCount, columnCount).Value = "'" & dcRow(strColumn)
                        sheet.Cell(rowCount, columnCount).DataType = XLDataType.Text
                    End If

                    columnCount = columnCount + 1

                Next
                columnCount = 1
                rowCount = rowCount + 1

            Next

            sfDownload.SaveAs(FilePath)

            ListDictionary2xlsx = True
        Catch ex As Exception
            ListDictionary2xlsx = False
        End Try
        clsLog.Debug("ListDictionary2xlsx end : " & ListDictionary2xlsx.ToString, Nothing)

    End Function

    ''' <summary>
    ''' Removes columns from befDT itself and returns the same object. Each named column must exist,
    ''' because DataColumnCollection.Remove throws for a missing name.
    ''' </summary>
    Public Shared Function createDataTable_ExportMSD(befDT As DataTable, ByRef dc_loginOGM As Dictionary(Of String, String), ByRef dc_loginADM As Dictionary(Of String, String)) As Data.DataTable
        '''商品マスタEXCEL、CSVに おいて不要なカラムを削除

        Dim lstExclusion As New List(Of String)

        lstExclusion.Add("")

        '商品マスタEXCEL作成時不要なカラムを削除
        If clsSettingXML._dcXMLValue(ConfigKeys.GenkoCSV1Row).Equals("ON") Then
            befDT.Columns.Remove("omote_lSeiOut")
            befDT.Columns.Remove("omote_lMeiOut")
            befDT.Columns.Remove("ura_lSeiOut")
            befDT.Columns.Remove("ura_lMeiOut")
        Else
            befDT.Columns.Remove("lSeiOut")
            befDT.Columns.Remove("lMeiOut")
        End If


        '商品マスタCSV項目のexcelヘッダーについての修正　従来ではExcel列と曖昧な一致で商品マスタのカラム全てが参照される状態のため関係ない項目も入っていた
        If Not dc_loginOGM(OGM.iHaiso).Equals("1") Then befDT.Columns.Remove(MSD.sHaisoCode)
        If Not dc_loginOGM(OGM.iSeikyu).Equals("1") Then befDT.Columns.Remove(MSD.sSeikyuCode)
        ' lKigawari is dropped for ippan, shonin and dairiShinsei competence, and every other value keeps
        ' it.
        Select Case dc_loginADM(ADM.iCompetence)
            Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin
                befDT.Columns.Remove(MSD.lKigawari)
            Case clsCommon.iCompetence.dairiShinsei
                befDT.Columns.Remove(MSD.lKigawari)
        End Select
        createDataTable_ExportMSD = befDT
    End Function
    ''' <summary>
    ''' Works like DataTable2xlsx but adds dcEndValue as trailing columns. Its keys become extra
    ''' header cells, and the same values are repeated on every data row. For example, {Status:
    ''' Done} after three visible columns puts Status in the fourth header cell and Done in the
    ''' fourth cell of every row.
    ''' </summary>
    Public Shared Function DataTable2xlsx_End(dt As DataTable _
                                          , FilePath As String _
                                          , ByVal dcEndValue As Dictionary(Of String, String) _
                                          , Optional ByRef ExclusionList As List(Of String) = Nothing _
                                          , Optional ByRef dcHeader As Dictionary(Of String, String) = Nothing) As Boolean
        Try
            '引数がない場合初期値を設定
            If ExclusionList Is Nothing Then
                ExclusionList = New List(Of String)
            End If
            If dcHeader Is Nothing Then
                dcHeader = New Dictionary(Of String, String)
            End If
            Dim sfDownload As New XLWorkbook  'ファイルダウンロードするためのブック
            Dim rowCount As Integer = 1 '追加行カウント
            Dim columnCount As Integer = 1 '追加列カウント

            Dim sheet = sfDownload.AddWorksheet("sheet1")

            Dim bFlgSeparate = True

            ' The salt column is removed from the caller's table here as well.
            If dt.Columns.Contains("salt") Then
                dt.Columns.Remove("salt")
            End If

            Dim lstColumn As New List(Of String)

            For Each col As DataColumn In dt.Columns
                lstColumn.Add(col.ToString)
            Next

            Dim lstColname As List(Of String) = ConvertColumnList(lstColumn.ToArray())

            'カラム名の出力
            For Each col As String In lstColname
                If ExclusionList.Contains(col) Then
                    Continue For
                End If

                If bFlgSeparate = True Then
                    bFlgSeparate = False
                End If
                Dim outKey As String = col
                If dcHeader.ContainsKey(outKey) Then
                    outKey = dcHeader(outKey)
                End If

                sheet.Cell(rowCount, columnCount).Value = outKey
                columnCount = columnCount + 1
            Next
            ' The extra header cells follow straight after the last non-excluded column.
            For Each col As String In dcEndValue.Keys
                sheet.Cell(rowCount, columnCount).Value = col
                columnCount = columnCount + 1
            Next

            rowCount = rowCount + 1
            '列番号初期化
            columnCount = 1

            'データ行の出力
            For Each row As DataRow In dt.Rows
                bFlgSeparate = True
                For Each column As DataColumn In dt.Columns
                    If ExclusionList.Contains(column.ColumnName) Then
                        Continue For
                    End If
                    If bFlgSeparate = True Then
                        bFlgSeparate = False
                    End If
                    If (column.ToString.Equals("sPassword")) Then
                    Else
                        ' Table values get the apostrophe prefix and Text type. The dcEndValue
                        ' cells written below are set without either.
                        sheet.Cell(rowCount, columnCount).Value = "'" & row(column.ColumnName)
                        sheet.Cell(rowCount, columnCount).DataType = XLDataType.Text
                    End If

                    columnCount = columnCount + 1
                Next
                ' Trailing values are written in dcEndValue key order, matching the header cells.
                For Each strkey As String In dcEndValue.Keys
                    sheet.Cell(rowCount, columnCount).Value = dcEndValue(strkey)
                    columnCount = columnCount + 1
                Next
                columnCount = 1
                rowCount = rowCount + 1
            Next
            '書き込み
            sfDownload.SaveAs(FilePath)

            Return True
        Catch ex As Exception
            ' Any failure is logged and turned into a False result instead of being thrown.
            clsLog.Debug(ex.Message, Nothing)
            Return False
        End Try
    End Function
#End Region

End Class
