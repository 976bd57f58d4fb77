Imports System.Data.Odbc
Imports System.Globalization
''' <summary>
'''データテーブルのクラス
''' </summary>
Public Class clsDataTable

    ''' <summary>
    ''' テーブルの名前
    ''' </summary>
    ''' <remarks></remarks>
    Private _tablename As String
    ''' <summary>
    ''' Set only by the constructor. The value is pasted unquoted into every generated statement as
    ''' the table identifier. CheckEncryptDecrypt compares it against the table name constants to
    ''' decide whether column values are encrypted.
    ''' </summary>
    Public ReadOnly Property TableName() As String
        Get
            Return _tablename
        End Get
    End Property

    ''' <summary>
    ''' テーブルのデータ
    ''' </summary>
    Protected _dTableValue As DataTable
    ''' <summary>
    ''' Holds the rows that DBSelect fills and TableDataConv appends to. DBInsert, DBUpdate,
    ''' DBUpsert and DBDelete read these rows when no table is passed. GetColumnSQL, GetTableKey and
    ''' the other schema readers use the schema stored in this same field. Assigning a different
    ''' DataTable therefore also changes the column types and primary key that every SQL builder
    ''' uses.
    ''' </summary>
    Public Property TableValue() As DataTable
        Get
            Return _dTableValue
        End Get
        Set(ByVal value As DataTable)
            _dTableValue = value
        End Set
    End Property
    ''' <summary>
    ''' Every query, execute, transaction and close call on this instance goes through this one
    ''' connection object. A connection passed to the constructor is therefore shared with whoever
    ''' else holds it.
    ''' </summary>
    Public dbconnect As clsDBConnection
    ''' <summary>
    ''' True only when the constructor created its own clsDBConnection. The flag is forwarded
    ''' unchanged to every QueryExecute, QueryExecuteReader, getSchema, DBCommit and DBRollBack
    ''' call.
    ''' </summary>
    Public bDBClose As Boolean
    ''' <summary>
    ''' Filled in the constructor from AbstractSingletonClass(Of clsImportLog).GetInstance.
    ''' DBInsert, DBUpdate and both upsert methods write their per-row progress and error entries
    ''' here.
    ''' </summary>
    Protected importlog As clsImportLog
#Region "コンストラクタ"

    ''' <summary>
    ''' Ownership is decided first: with no connection argument a new clsDBConnection is made and
    ''' bDBClose becomes True, otherwise the caller's connection is reused and bDBClose stays False.
    ''' The schema is then loaded. If DBConnect reports failure, a plain Exception with no message
    ''' is thrown and no instance is produced.
    ''' </summary>
    Public Sub New(ByVal sTableName As String, Optional ByVal bydbcon As clsDBConnection = Nothing)
        Me._tablename = sTableName
        ' A placeholder so the field is never Nothing. It is replaced at once by the schema table
        ' when the connection succeeds.
        Me._dTableValue = New DataTable
        Me.importlog = AbstractSingletonClass(Of clsImportLog).GetInstance
        bDBClose = False
        If IsNothing(bydbcon) Then
            'データベース接続のインスタンス生成
            dbconnect = New clsDBConnection()
            bDBClose = True
        Else
            dbconnect = bydbcon

        End If
        ' DBConnect is called even on a connection the caller passed in, so a shared connection
        ' has this called once per clsDataTable built on it.
        If dbconnect.DBConnect Then
            ' Column types, AutoIncrement and AllowDBNull flags, and the PrimaryKey array all come
            ' from whatever getSchema returns. GetColumnSQL, GetTableKey, DBInsert and
            ' TableDataConv depend on them. A table whose schema has no primary key gives an empty
            ' GetTableKey list.
            Me._dTableValue = dbconnect.getSchema(Me._tablename, bDBClose)
        Else
            Throw New Exception

        End If

    End Sub

#End Region

#Region "クエリー場合関数"
    ''================================================================================
    '' <summary>
    '' SQL（SELECT）の実行
    '' </summary>
    '' <param name="sWhere">WHERE条件</param>
    '' <param name="sOrderby">ORDER BY句</param>
    '' <param name="arView">取得項目指定配列番号</param>
    '' <returns>検索結果</returns>
    '================================================================================
    Public Overridable Function DBSelect(
            Optional ByVal sWhere As String = "",
            Optional ByVal sOrderby As String = "",
            Optional ByVal sOFFSET As String = "",
            Optional ByRef arView As List(Of String) = Nothing,
            Optional ByVal lTop As Integer = 0,
            Optional ByVal bLogOut As Boolean = True
            ) As DataTable
        Dim sSQL As String
        Dim sViewColumns As String

        '取得対象項目取得
        sViewColumns = ""
        ' A null arView selects every column. Otherwise the names are joined with commas in list
        ' order, so {"lID","sName"} becomes "lID,sName". Names are not validated against the
        ' schema.
        If Not arView Is Nothing Then
            For i As Integer = 0 To arView.Count - 1
                If i <> 0 Then sViewColumns = sViewColumns & ","
                sViewColumns = sViewColumns & arView(i)
            Next
        Else
            sViewColumns = "*"
        End If

        'クエリ生成
        sSQL = "select " & IIf(lTop = 0, "", "TOP(" & lTop & ") ") & sViewColumns

        ' With lTop 5 and arView {"lID","sName"} the text so far is "select TOP(5) lID,sName", and
        ' the table name follows. An lTop of 0 leaves out the TOP clause entirely.
        sSQL = sSQL & " from " & Me.TableName
        ' This SQL Server table hint reads without taking shared locks. DBSelectCount and
        ' DBDistinct use it too, but DBSelectSum and DBSelectMaxColumnValue do not.
        sSQL = sSQL & " with (nolock)"
        ' sWhere is inserted verbatim after the keyword, so callers pass only the condition, such
        ' as the output of createWhere.
        If sWhere <> "" Then
            sSQL = sSQL & " where " & sWhere
        End If

        ' An explicit sOrderby wins. Otherwise the primary key columns are joined in key order, so
        ' keys lID and sOrgaID give "order by lID , sOrgaID". A table without a key gets no ORDER
        ' BY at all.
        If sOrderby <> "" Then
            sSQL = sSQL & " order by " & sOrderby
        Else
            Dim sOrderBy_by_PrimaryKey = ""
            For Each sColumn As String In GetTableKey()
                If Not sOrderBy_by_PrimaryKey.Equals("") Then
                    sOrderBy_by_PrimaryKey = sOrderBy_by_PrimaryKey & " , "
                End If
                sOrderBy_by_PrimaryKey = sOrderBy_by_PrimaryKey & sColumn
            Next
            If sOrderBy_by_PrimaryKey <> "" Then
                sSQL = sSQL & " order by " & sOrderBy_by_PrimaryKey
            End If
        End If
        'OFFSET
        If sOFFSET <> "" Then
            ' The paging text from createOFFSET goes last. SQL Server only accepts OFFSET/FETCH
            ' after an ORDER BY, which the key fallback above supplies for keyed tables.
            sSQL = sSQL & " " & sOFFSET
        End If

        ' Clearing first makes TableValue hold only this query's result. Rows added earlier by
        ' TableDataConv and not yet written are discarded.
        Me.TableValue.Rows.Clear()
        'クエリーの実行
        dbconnect.QueryExecuteReader(sSQL, Me.TableValue, arView, bDBClose, bLogOut)

        Dim bCrypt = False
        Dim lstExistDBColumn As New List(Of String)
        Dim cipherkey As New clsCipher_Decording
        ' Only tables listed in CheckEncryptDecrypt return True. lstExistDBColumn then holds the
        ' lower-cased names of the configured encrypted columns present in the result, and
        ' cipherkey has been initialised by ini().
        bCrypt = CheckEncryptDecrypt(lstExistDBColumn, Me.TableValue.Columns, cipherkey)

        'データを書き込む
        If bCrypt Then
            ' Decryption happens in place on TableValue, one configured column at a time for every
            ' row. A value whose decryption throws is left in its stored form without any log
            ' entry.
            For Each row As DataRow In TableValue.Rows
                For Each dbcolumn As String In lstExistDBColumn
                    Try
                        ' The row is indexed by the lower-cased name. DataColumnCollection
                        ' resolves such a name case-insensitively when only one column matches it
                        ' that way.
                        row(dbcolumn) = cipherkey.DecryptString(row(dbcolumn), "")
                    Catch ex As Exception

                    End Try

                Next
            Next
        End If

        ' The same DataTable object as TableValue is returned, not a copy, so changes a caller
        ' makes to it show up in this instance.
        Return TableValue
    End Function

    ''' <summary>
    ''' data count from mssql
    ''' </summary>
    ''' <param name="sWhere"></param>
    ''' <returns></returns>
    Public Overridable Function DBSelectCountMSD(
            Optional ByVal sWhere As String = "") As Integer
        ' sWhere here is appended straight after "from" with no table name, so it must carry the
        ' table name and any condition itself, for example "tblX where a = 1". The result is the
        ' count of the last row read, or 0 when the reader returns none.
        Dim ret As Integer = 0
        Dim sSQL = "select count(*) as count from " & sWhere

        Dim tb As New DataTable
        ' The "count" column is declared up front so the reader can fill the count by name. Its
        ' text is then parsed with Integer.Parse.
        tb.Columns.Add("count")
        dbconnect.QueryExecuteReader(sSQL, tb, Nothing, bDBClose, True)
        For Each row As DataRow In tb.Rows
            ret = Integer.Parse(row("count").ToString)
        Next
        Return ret
    End Function

    ''================================================================================
    '' <summary>
    '' SQL（SELECT）の実行
    '' </summary>
    '' <param name="sWhere">WHERE条件</param>
    '' <returns>検索結果件数</returns>
    '================================================================================
    Public Overridable Function DBSelectCount(
            Optional ByVal sWhere As String = "", Optional ByVal bLogOut As Boolean = True) As Integer
        ' Counts rows of this table matching sWhere. DBUpsert uses it row by row to decide between
        ' insert and update, passing a key condition built with GetColumnSQL. The result stays 0
        ' if no row comes back.
        Dim ret As Integer = 0
        Dim sSQL As String

        'クエリ生成
        sSQL = "select count(*) as count"
        sSQL = sSQL & " from " & Me.TableName
        sSQL = sSQL & " with (nolock)"

        If sWhere <> "" Then
            sSQL = sSQL & " where " & sWhere
        End If

        Dim tb As New DataTable
        tb.Columns.Add("count")
        ' bLogOut is passed through to the connection. DBSelectCountMSD and the other aggregate
        ' helpers always pass True instead.
        dbconnect.QueryExecuteReader(sSQL, tb, Nothing, bDBClose, bLogOut)
        For Each row As DataRow In tb.Rows
            ret = Integer.Parse(row("count").ToString)
        Next

        Return ret
    End Function
    ' ''================================================================================
    '''' <summary>
    '''' SQL（SELECT）の実行
    '''' </summary>
    '''' <param name="sSumCol">取得項目</param>
    '''' <param name="sWhere">WHERE条件</param>
    '''' <returns>検索結果</returns>
    ''================================================================================
    Public Overridable Function DBSelectSum(ByVal sSumCol As String, Optional ByVal sWhere As String = "") As Integer
        '戻り値用宣言
        DBSelectSum = 0
        ' SUM over no matching rows yields NULL, which reads as empty text, so the function keeps
        ' its initial 0. Integer.Parse accepts only whole-number text within Int32 range, so the
        ' summed column must produce such a value.
        Dim sSQL As String

        'クエリ生成
        sSQL = "select sum(" & sSumCol & ") as sum"
        sSQL = sSQL & " from " & Me.TableName

        If sWhere <> "" Then
            sSQL = sSQL & " where " & sWhere
        End If

        Dim tb As New DataTable
        tb.Columns.Add("sum")
        dbconnect.QueryExecuteReader(sSQL, tb, Nothing, bDBClose, True)
        For Each row As DataRow In tb.Rows
            If row("sum").ToString <> "" Then DBSelectSum = Integer.Parse(row("sum").ToString)
        Next
    End Function
    ''================================================================================
    '' <summary>
    '' 最大値を選ぶ
    '' </summary>
    '' <param name="column">取得項目</param>
    '' <param name="where">WHERE条件</param>
    '' <returns>検索結果</returns>
    ''================================================================================
    Public Overridable Function DBSelectMaxColumnValue(ByVal column As String, Optional ByVal where As String = "", Optional ByVal noRecordValue As Integer = -1) As Integer
        ' isNull(max(col), noRecordValue) makes an empty match return the fallback: with the
        ' default, no rows give -1 and a maximum of 7 gives 7. The alias repeats the column name,
        ' which is why tb gets a column of that name.
        Dim ret As Integer = 0
        Dim sSQL As String = ""
        sSQL = "select isNull(max(" & column & ")," & noRecordValue & ") " & column & " from " & Me.TableName
        If where <> "" Then
            sSQL = sSQL & " where " & where
        End If
        Dim tb As New DataTable
        tb.Columns.Add(column)
        dbconnect.QueryExecuteReader(sSQL, tb, Nothing, bDBClose, True)
        For Each row As DataRow In tb.Rows
            ret = Integer.Parse(row(column).ToString)
        Next
        Return ret
    End Function
    ''================================================================================
    '' <summary>
    '' SQL（Insert）の実行
    '' </summary>
    '' <param name="dtDataTable">更新データのデータテーブル</param>
    ''================================================================================
    Public Overridable Function DBInsert(Optional ByVal dtDataTable As DataTable = Nothing) As Boolean
        Dim sSQL As String
        Dim sColumn As String
        Dim sValue As String
        sSQL = ""
        sColumn = ""
        sValue = ""
        DBInsert = False

        '更新対象の項目をすべて自動生成
        If IsNothing(dtDataTable) Then dtDataTable = Me.TableValue.Copy

        ' The table used is either the caller's or a Copy of TableValue. Marking or clearing rows
        ' is not done here, so TableValue itself is never changed by an insert.
        Dim colcollect = dtDataTable.Columns
        Dim lstExistDBColumn As New List(Of String)
        Dim cipherkey As New clsCipher_Decording
        ' Encryption is decided once for the whole batch from the columns of the table being
        ' inserted. GetColumnSQL later looks each name up in TableValue's schema, so every column
        ' of dtDataTable must also exist there.
        Dim has_encrypt = Me.CheckEncryptDecrypt(lstExistDBColumn, colcollect, cipherkey)

        Dim bResult As Boolean = True
        ' bAllResult only ever moves from True to False. Every row is still attempted after a
        ' failure, unlike DBUpdate, which stops at the first failing row.
        Dim bAllResult As Boolean = True        '複数行を処理する際は、処理に問題があった事を記録する必要がある
        For Each row As DataRow In dtDataTable.Rows
            sSQL = ""
            sColumn = ""
            sValue = ""
            For Each column As DataColumn In colcollect
                ' AutoIncrement columns are left out of both lists so the database assigns their
                ' values. For columns lID (auto), sName (String) and lAge (Int32) with values
                ' "abc" and "5", the statement becomes Insert into T (sName,lAge)
                ' values(N'abc',5).
                If column.AutoIncrement = False Then
                    If Not sColumn.Equals("") Then
                        sColumn = sColumn & ","
                        sValue = sValue & ","
                    End If
                    sColumn = sColumn & column.ColumnName
                    If (has_encrypt) Then
                        ' The value is encrypted, when its column is in lstExistDBColumn, before
                        ' GetColumnSQL quotes it. Both branches format with isLIKE False and the N
                        ' prefix.
                        sValue = sValue & GetColumnSQL(column.ColumnName, valueEncrypt(lstExistDBColumn, cipherkey, column.ColumnName, row(column).ToString), False, True)
                    Else
                        sValue = sValue & GetColumnSQL(column.ColumnName, row(column).ToString, , True)
                    End If
                End If
            Next
            ' Here RemoveCharControl runs once over the already quoted and joined value list.
            ' DBUpdate instead applies it to each raw value before formatting.
            sValue = clsCommon.RemoveCharControl(sValue)
            ' The column list and VALUES part are assembled first, and the "Insert into T ("
            ' prefix is put in front on the next line.
            sSQL = sSQL & sColumn & ") " & "values(" & sValue & ")"
            sSQL = "Insert into " & Me.TableName & " (" & sSQL
            bResult = dbconnect.QueryExecute(sSQL, bDBClose)
            If bResult = False Then
                bAllResult = False 'いずれか１件でもエラーが生じた場合、エラーとみなす
            End If

            'データインポートログ出力
            'エラー発生時は、エラーログも出力する。（エラー発生行を確認する為）
            importlog.importLog("%ImportLog_msg_DataTable001%", 0, True)
            ' Each row gets a progress entry through importLog. A failing row additionally gets a
            ' debug line and an error-level entry, so the failing position can be located in the
            ' log.
            If bResult = False Then
                clsLog.Debug("Insertに失敗", Nothing)
                importlog.importLog("%ImportLog_msg_DataTable002%", 2, False)
            End If
            '-----------------------------------------------------------------------

        Next
        clsLog.Debug("result = " + bAllResult.ToString, Nothing)
        Return bAllResult
    End Function
    ''' <summary>
    ''' Encryption applies only to the tables named by ADM, MSK, RRK_EX, tableNameList.GNK and
    ''' tblADMTmpRegist. For those, the comma-separated setting ConfigKeys.EncryptDBColumn is
    ''' matched case-insensitively against arColumn. With setting "sMail,sTel" and columns sMail and
    ''' sName, the list gains "smail". Entries are split on commas without trimming, so a name
    ''' written with a surrounding space never matches. cKey.ini() runs only when encryption
    ''' applies, and the method appends to whatever list it is given.
    ''' </summary>
    Private Function CheckEncryptDecrypt(ByRef lstExistDBColumn As List(Of String), ByRef arColumn As DataColumnCollection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim hasEncrypt As Boolean = False
        Select Case Me.TableName
            Case ADM.tableName, MSK.tableName, RRK_EX.tableName, tableNameList.GNK
                hasEncrypt = True
        End Select

        'データベース暗号化の処理

        If Me.TableName = tblADMTmpRegist.tableName Then
            hasEncrypt = True
        End If
        If hasEncrypt Then
            Dim sBuf As String
            sBuf = clsSettingXML._dcXMLValue(ConfigKeys.EncryptDBColumn)
            Dim ArrCols As String() = sBuf.Split(",")
            For Each column As String In ArrCols
                For Each dbcolumn As DataColumn In arColumn
                    If dbcolumn.ColumnName.ToLower = column.ToLower Then
                        lstExistDBColumn.Add(column.ToLower)
                        Exit For
                    End If
                Next
            Next
            cKey.ini()
        End If
        Return hasEncrypt
    End Function
    ''' <summary>
    ''' Values in a listed column are passed through EncryptString. Otherwise the input is returned
    ''' unchanged. If encryption throws, the plain value is returned, so the row is still written.
    ''' </summary>
    Private Function valueEncrypt(ByRef lstEncryptDBColumn As List(Of String), ByRef cKey As clsCipher_Decording, sColumnName As String, sValue As String) As String
        Dim result As String = sValue
        If lstEncryptDBColumn.Contains(sColumnName.ToLower) Then
            'データを暗号化する
            Try
                sValue = cKey.EncryptString(sValue, "")
                result = sValue
            Catch ex As Exception
                'データの暗号化に失敗
            End Try
        End If
        Return result
    End Function
    ''================================================================================
    '' <summary>
    '' SQL（Update）の実行
    '' </summary>
    '' <param name="sWhere">WHERE条件</param>
    '' <param name="isEmpryWrite">NULLデータの書込み有無</param>
    '' <param name="dtDataTable">更新データのデータテーブル</param>
    ''================================================================================
    Public Overridable Function DBUpdate(Optional ByVal sWhere As String = "", _
                                         Optional ByVal isEmpryWrite As Boolean = False, _
                                         Optional ByVal dtDataTable As DataTable = Nothing, _
                                         Optional ByVal bImportLog As Boolean = True, _
                                         Optional ByVal bDebugOut As Boolean = True _
                                         ) As Boolean

        Dim sSQL As String
        Dim isFirstColumn As Boolean
        Dim bResult As Boolean

        ' With no rows in dtDataTable the loop never runs and bResult keeps its default False,
        ' which is what the method returns.
        DBUpdate = False

        '更新対象の項目をすべて自動生成
        If IsNothing(dtDataTable) Then dtDataTable = Me.TableValue.Copy

        Dim lstExistDBColumn As New List(Of String)
        Dim cipherkey As New clsCipher_Decording
        ' As in DBInsert, GetColumnSQL types each value by TableValue's schema, so dtDataTable may
        ' use only column names that TableValue also has.
        Dim has_encrypt = Me.CheckEncryptDecrypt(lstExistDBColumn, dtDataTable.Columns, cipherkey)
        Dim strDataValue As String
        ' One UPDATE statement is built and executed per row. Each row either targets its own
        ' primary key values or shares the caller's sWhere.
        For Each row As DataRow In dtDataTable.Rows
            sSQL = "update " & Me.TableName & " set "

            'データの設定処理
            isFirstColumn = True
            For Each column As DataColumn In dtDataTable.Columns
                '#2025-02-19 汎用アップロードにて年月日と時分秒を分けた場合に以下のNULL参照の対応を 戻し
                If row(column) IsNot DBNull.Value Then
                    If (isEmpryWrite Or Not row(column).Equals("")) And column.AutoIncrement = False Then
                        If isFirstColumn = False Then sSQL = sSQL & ","
                        ' RemoveCharControl cleans each value before encryption and quoting. It is
                        ' applied to the raw value, not the formatted SQL.
                        strDataValue = row(column).ToString()
                        'ゼロ幅スペースが登録項目に含まれる場合は、削除する
                        strDataValue = clsCommon.RemoveCharControl(strDataValue)

                        If (has_encrypt) Then
                            ' For a String column sName holding "x", this appends sName=N'x'. An
                            ' encrypted column gets the cipher text in the same quoted form.
                            sSQL = sSQL & column.ToString & "=" & GetColumnSQL(column.ToString, valueEncrypt(lstExistDBColumn, cipherkey, column.ColumnName, strDataValue), , True)
                        Else
                            sSQL = sSQL & column.ToString & "=" & GetColumnSQL(column.ToString, strDataValue, , True)
                        End If
                        isFirstColumn = False
                    End If
                End If
            Next
            'where句の設定
            If sWhere.Equals("") Then
                ' With no caller condition the row's own key values select the target row. For key
                ' lID and value 3 the full statement reads update T set sName=N'x' where lID = 3.
                ' Key columns that are not AutoIncrement also appear in SET with their unchanged
                ' values.
                sSQL = sSQL & " where "
                isFirstColumn = True
                For Each sColumn As String In GetTableKey()
                    If isFirstColumn = False Then sSQL = sSQL & " and "
                    sSQL = sSQL & sColumn & " = " & GetColumnSQL(sColumn, row(sColumn).ToString, , True)
                    isFirstColumn = False
                Next
            Else
                ' A caller-supplied sWhere is the same for every row, so each row's SET is applied
                ' to the same set of database rows in turn.
                sSQL = sSQL & " where " & sWhere
            End If

            ' Execution goes row by row through the shared connection. Rows already executed
            ' before a failure are not undone here.
            bResult = dbconnect.QueryExecute(sSQL, bDBClose)
            If bImportLog Then
                importlog.importLog("%ImportLog_msg_DataTable003%", 0, True)
            End If
            ' Processing stops at the first failing row and the remaining rows are skipped. The
            ' returned bResult is that of the last executed statement.
            If bResult = False Then
                'エラー発生時は、即時処理を終了し、その後の件数は処理しない
                clsLog.Debug("Updateに失敗", Nothing)
                Exit For
            End If

        Next 'データの更新処理終了
        If bDebugOut Then
            clsLog.Debug("result = " + bResult.ToString, Nothing)
        End If
        Return bResult
    End Function
    ''================================================================================
    '' <summary>
    '' SQL（update）の実行
    '' </summary>
    '' <param name="sSet">set句</param>
    '' <param name="sWhere">WHERE条件</param>
    ''================================================================================
    Public Overridable Function DBUpdate(ByVal sSet As String, Optional ByVal sWhere As String = "") As Boolean
        ' sSet must be a complete SET list such as "a = 1, b = N'x'". It is cleaned by
        ' RemoveCharControl and placed unchanged after "set". With an empty sWhere no WHERE clause
        ' is added, so the statement applies to the whole table.
        Dim bResult As Boolean
        Dim sSQL As String

        DBUpdate = False
        'ゼロ幅スペースが登録項目に含まれる場合は、削除する
        sSet = clsCommon.RemoveCharControl(sSet)

        'クエリ生成
        sSQL = "update " & Me.TableName & " set " & sSet
        If sWhere <> "" Then sSQL = sSQL & " where " & sWhere

        bResult = dbconnect.QueryExecute(sSQL, bDBClose)

        If bResult = False Then clsLog.Debug("Updateに失敗", Nothing)

        Return bResult
    End Function
    ''================================================================================
    '' <summary>
    '' SQL（marged）の実行
    '' </summary>
    '' <param name="sWhere">WHERE条件</param>
    '' <param name="dtDataTable">更新データのデータテーブル</param>
    '' <param name="isEmpryWrite">NULLデータの書込み有無</param>
    ''================================================================================
    Public Overridable Function DBMarge(Optional ByVal sWhere As String = "",
                                        Optional ByVal dtDataTable As DataTable = Nothing,
                                        Optional ByVal isEmpryWrite As Boolean = False) As Boolean
        Dim sSQL As String
        Dim lstTableKey As List(Of String) = New List(Of String)
        Dim lstTableColumns As List(Of String) = New List(Of String)
        Dim strUpdate As String = ""
        Dim strInsertColumn As String = ""
        Dim strInsertValue As String = ""
        Dim strValue As String = ""
        Dim isFirstColumn As Boolean

        DBMarge = False

        '更新対象の項目をすべて自動生成
        If IsNothing(dtDataTable) Then dtDataTable = Me.TableValue.Copy

        lstTableColumns = Me.GetColumns

        For Each row As DataRow In dtDataTable.Rows
            'merge行時の処理
            sSQL = "MERGE INTO " & Me.TableName & "AS DTable USING ( SELECT * ) AS STable ON ( "
            For Each sColumn As String In GetTableKey()
                sSQL = sSQL & "DTable." & sColumn & " = STable." & sColumn
                sSQL = sSQL & vbCrLf
            Next
            sSQL = sSQL & "WHEN MATCHED THEN" & vbCrLf
            sSQL = sSQL & "UPDATE SET " & vbCrLf
            'insertとupdateで記号が異なる
            isFirstColumn = True
            For Each column As DataColumn In Me.TableValue.Columns
                If Not (isEmpryWrite And row(column).Equals("")) Then
                    If isFirstColumn = False Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & column.ColumnName & "=" & GetColumnSQL(column.ColumnName, row(column).ToString(), False, True)

                    If column.AutoIncrement = False Then
                        If Not strInsertColumn.Equals("") Then
                            strInsertColumn = strInsertColumn & ","
                            strInsertValue = strInsertValue & ","
                        End If
                        strInsertColumn = strInsertColumn & column.ColumnName
                        strInsertValue = strInsertValue & GetColumnSQL(column.ColumnName, row(column).ToString(), False, True)
                    End If
                    isFirstColumn = False
                End If
            Next
            clsLog.Debug(sSQL, Nothing)
        Next
        Return False
    End Function
    ''================================================================================
    '' <summary>
    '' テーブルデータのUpSert
    '' </summary>
    '' <returns>更新結果</returns>
    '' <remarks>テーブルデータが存在している場合は更新、存在していない場合は新規追加</remarks>
    ''================================================================================
    Public Overridable Function DBUpsert(Optional ByVal isEmpryWrite As Boolean = False, Optional ByVal isNotUpdate As Boolean = False, Optional ByRef dtInsert As DataTable = Nothing) As Boolean
        ' Decides row by row whether each TableValue row already exists, collects rows into
        ' separate insert and update tables, then runs DBInsert followed by DBUpdate. For three
        ' rows of which one exists, dtInsert gets two rows and dtUpdate one.
        Dim dtAll As DataTable

        Dim dtUpdate As DataTable

        Dim drUpdate As DataRow

        Dim bResult As Boolean

        Dim bResultIns As Boolean, bResultUpdate As Boolean

        Dim sWhere As String
        Dim isExist As Boolean

        'データテーブルの複製
        dtAll = Me.TableValue.Copy

        'テーブルデータの作成
        dtInsert = dtAll.Clone
        dtUpdate = dtAll.Clone

        Try
            '存在チェックとデータテーブル作成
            For Each dmRowAll As DataRow In dtAll.Rows

                'キーの作成
                sWhere = ""
                ' The existence check matches on the primary key. Key lID with value 3 gives "lID
                ' = 3", and a two-column key joins its terms with AND.
                For Each column As String In Me.GetTableKey
                    If sWhere.Equals("") = False Then
                        sWhere = sWhere & " AND "
                    End If
                    sWhere = sWhere & column & " = " & GetColumnSQL(column, dmRowAll(column).ToString, , True)
                Next

                ' dtAll.TableName is the DataTable's own name, which Copy carries over from
                ' TableValue, not Me.TableName. For tblSAPUser the key test is replaced by
                ' sOrgaID, sCorporateCode and sSyainNo, each quoted with single quotes doubled.
                ' The later DBUpdate still targets rows by the schema's primary key.
                If dtAll.TableName = "tblSAPUser" Then
                    sWhere = ""
                    sWhere = sWhere & " sOrgaID='" & dmRowAll("sOrgaID").ToString().Replace("'", "''") & "'"
                    sWhere = sWhere & " and sCorporateCode='" & dmRowAll("sCorporateCode").ToString().Replace("'", "''") & "'"
                    sWhere = sWhere & " and sSyainNo='" & dmRowAll("sSyainNo").ToString().Replace("'", "''") & "'"
                End If

                ' One COUNT query is issued per row before any write. All existence decisions are
                ' therefore made against the table as it stood before this batch.
                isExist = (Me.DBSelectCount(sWhere) > 0)
                If isExist Then
                    '更新処理の場合
                    If isNotUpdate = False Then
                        drUpdate = dtUpdate.NewRow
                        CopyDataRow(dmRowAll, drUpdate)
                        dtUpdate.Rows.Add(drUpdate)
                    End If
                Else
                    '新規処理の場合

                    Dim drInsert As DataRow

                    drInsert = dtInsert.NewRow
                    CopyDataRow(dmRowAll, drInsert)
                    dtInsert.Rows.Add(drInsert)
                End If
                importlog.importLog("%ImportLog_msg_DataTable004%", 0, True)

            Next

            ' Inserts run before updates. Each step is skipped when it has no rows, and its flag
            ' then stays True.
            bResultIns = True
            If dtInsert.Rows.Count > 0 Then
                bResultIns = Me.DBInsert(dtInsert)
            End If

            bResultUpdate = True
            If dtUpdate.Rows.Count > 0 Then

                ' An empty sWhere makes DBUpdate target each row by its own primary key.
                ' isEmpryWrite decides whether empty strings overwrite stored values.
                bResultUpdate = Me.DBUpdate("", isEmpryWrite, dtUpdate)

            End If

            bResult = bResultIns And bResultUpdate
            clsLog.Debug("result = " + bResult.ToString, Nothing)

        Catch exApp As Exception
            clsLog.Err(exApp.Message, Nothing)
            importlog.importLog("%ImportLog_msg_DataTable005%", 2, False)

            clsLog.Debug("登録に失敗", Nothing)
        End Try

        Return bResult


    End Function
    ''================================================================================
    '' <summary>
    '' 重複削除したレコードの取得
    '' </summary>
    '' <returns>検索結果</returns>
    ''================================================================================
    Public Overridable Function DBDistinct(columns As List(Of String)) As DataTable
        ' Builds "Select DISTINCT a,b from T with (nolock)" from the given names and reads it into
        ' a new table, not into TableValue.
        Dim strsql As String = ""
        strsql = strsql + "Select DISTINCT "

        Dim table As New DataTable
        Dim strcolumns As String = ""
        For Each col In columns
            If Not strcolumns.Equals("") Then
                strcolumns = strcolumns + ","
            End If
            ' The result columns are created untyped, so they default to String, whatever the
            ' database types are.
            table.Columns.Add(col)
            strcolumns = strcolumns + col
        Next
        strsql = strsql & strcolumns
        'クエリ生成
        strsql = strsql & " from " & Me.TableName
        strsql = strsql & " with (nolock)"
        ' A failing query is only logged, and the table is returned with whatever rows were read,
        ' possibly none.
        Try
            dbconnect.QueryExecuteReader(strsql, table, Nothing, bDBClose, True)
        Catch ex As Exception
            clsLog.Err("DBDistinct失敗 : " + ex.Message, Nothing)
        End Try
        Return table
    End Function
    ''' <summary>
    ''' テーブルデータの新規行の作成
    ''' </summary>
    ''' <param name="dcValue"> キーはカラム値、値はデータ  </param>
    ''' <param name="bGetNewID"></param>
    ''' <param name="sWhere"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function TableDataConv(ByRef dcValue As Dictionary(Of String, String), Optional ByVal bGetNewID As Boolean = False, Optional ByVal sWhere As String = "") As Long
        ' Builds one new row from TableValue's schema, fills it from dcValue, optionally assigns
        ' lID, and appends it to TableValue. It returns the assigned ID or 0. The row reaches the
        ' database only through a later DBInsert, DBUpdate or DBUpsert.
        Dim drNew As DataRow
        Dim lID As Long = 0
        Dim sColumnName As String = ""
        '新規行の作成
        drNew = Me.TableValue.NewRow
        For Each dccol As DataColumn In drNew.Table.Columns
            ' Only non-nullable columns get defaults: False for Boolean, 0 for Int32 and Int64, ""
            ' for String, and "1980-01-01" converted into a DateTime. Other non-nullable types
            ' keep the column's DefaultValue.
            If dccol.AllowDBNull = False Then
                Select Case dccol.DataType.ToString()
                    Case System.Type.GetType("System.Boolean").ToString
                        drNew(dccol.ColumnName) = False
                    Case System.Type.GetType("System.Int32").ToString
                        drNew(dccol.ColumnName) = 0
                    Case System.Type.GetType("System.Int64").ToString
                        drNew(dccol.ColumnName) = 0
                    Case System.Type.GetType("System.String").ToString
                        drNew(dccol.ColumnName) = ""
                    Case System.Type.GetType("System.DateTime").ToString
                        drNew(dccol.ColumnName) = "1980-01-01"
                    Case Else

                End Select
            End If
        Next

        '値の設定
        For Each sColumnName In dcValue.Keys
            ' Keys that are not column names and empty values are skipped, so an empty entry
            ' leaves the default from above. The DataRow setter converts the text to the column
            ' type and throws on text that cannot be converted.
            If drNew.Table.Columns.Contains(sColumnName) Then
                If dcValue(sColumnName) <> "" Then
                    drNew(sColumnName) = dcValue(sColumnName)
                End If
            End If
        Next
        '新しいＩＤの取得指定がある場合は、ＩＤの最大値を求める
        If bGetNewID = True Then
            ' The maximum is read from the database by DBGetMax, not from TableValue. A stored
            ' maximum of 41 gives 42, and an empty match gives 1. Two calls with no insert in
            ' between return the same ID. The table must have an lID column.
            lID = DBGetMax("lID", sWhere) + 1
            drNew("lID") = lID
        End If

        '作成した行をテーブルへ追加
        Me.TableValue.Rows.Add(drNew)

        Return lID
    End Function
    ''================================================================================
    '' <summary>
    '' データの削除
    '' </summary>
    '' <param name="arDelID">ID配列</param>
    ''================================================================================
    Public Overridable Function DBDelete(ByVal arDelID As List(Of String)) As Boolean
        ' Each ID is compared with every primary key column, so this suits single-column keys. Key
        ' lID and IDs {"3","5"} give "delete from T where lID=3" and then "delete from T where
        ' lID=5". An empty list returns True without running any query.
        Dim bResult As Boolean
        Dim sSQL As String

        DBDelete = False
        bResult = True
        For Each sDelID As String In arDelID
            sSQL = "delete from " & Me.TableName
            sSQL = sSQL & " where "
            '主キーを利用したデータ整合
            For Each sDelCol As String In GetTableKey()
                ' A statement that still ends with " where " has no condition yet. Every later key
                ' column is joined with AND.
                If Not sSQL.EndsWith(" where ") Then sSQL = sSQL & " AND "
                sSQL = sSQL & sDelCol & "=" & GetColumnSQL(sDelCol, sDelID, , True)
            Next
            clsLog.Debug(sSQL, Nothing)
            bResult = dbconnect.QueryExecute(sSQL, bDBClose)
            ' Deletion stops at the first failure, and IDs already deleted stay deleted.
            If bResult = False Then
                clsLog.Debug("Deleteに失敗", Nothing)
                Exit For
            End If
        Next
        Return bResult
    End Function


    ''================================================================================
    '' <summary>
    '' データの削除
    '' </summary>
    '' <param name="sWhere">削除対象レコードの条件</param>
    ''================================================================================
    Public Overridable Function DBDelete(Optional ByVal sWhere As String = "") As Boolean
        ' With no condition, every row currently in TableValue is deleted by its own primary key
        ' values, one statement per row. With a condition, a single statement using it verbatim
        ' runs instead.
        Dim bResult As Boolean
        Dim sSQL As String

        DBDelete = False
        bResult = True
        If sWhere.Equals("") Then
            'データテーブル内を主キーを利用して検索して実装
            Try
                For Each row As DataRow In Me._dTableValue.Rows
                    sSQL = "delete from " & Me.TableName
                    ' sWhere is reused here as a per-row buffer and rebuilt for each row, so that
                    ' row's key values form its own WHERE text.
                    sWhere = ""
                    '主キーを利用したデータ整合
                    For Each sDelCol As String In GetTableKey()
                        If sWhere.Equals("") Then
                            sWhere = " where "
                        Else
                            sWhere = sWhere & " AND "
                        End If
                        sWhere = sWhere & sDelCol & " = " & GetColumnSQL(sDelCol, row(sDelCol).ToString, , True)
                    Next

                    sSQL = sSQL & sWhere
                    bResult = dbconnect.QueryExecute(sSQL, bDBClose)
                    If bResult = False Then
                        Exit For
                    End If

                Next
            Catch ex As Exception
                clsLog.Err(ex.Message, Nothing)
                bResult = False
            End Try


        Else
            'クエリを生成
            sSQL = "delete from " & Me.TableName
            sSQL = sSQL & " where " & sWhere
            bResult = dbconnect.QueryExecute(sSQL, bDBClose)
        End If
        clsLog.Debug("bResult : " & bResult, Nothing)
        If bResult = False Then clsLog.Debug("Deleteに失敗", Nothing)
        Return bResult
    End Function

    'tblDratatiaAgencyの全データ削除
    Public Overridable Function DBDelete_All_tblDratatiaAgency(ByVal tableName As String) As Boolean
        ' The delete runs only when the argument equals tblDratatiaAgency.tablename. Any other
        ' name returns False without touching the database. The statement uses the argument, not
        ' Me.TableName, and "where 1=1" matches every row.
        Dim bResult As Boolean
        Dim sSQL As String

        DBDelete_All_tblDratatiaAgency = False
        bResult = True
        If tableName = tblDratatiaAgency.tablename Then

            Try
                sSQL = "delete from " & tableName
                sSQL = sSQL & " where 1=1"
                bResult = dbconnect.QueryExecute(sSQL, bDBClose)
            Catch ex As Exception
                clsLog.Err(ex.Message, Nothing)
                bResult = False
            End Try
        Else
            bResult = False
        End If

        clsLog.Debug("bResult : " & bResult, Nothing)
        If bResult = False Then clsLog.Debug("Deleteに失敗", Nothing)
        Return bResult
    End Function

    ''================================================================================
    '' <summary>
    '' カラムの最大値の取得
    '' </summary>
    '' <param name="sID">列名</param>
    '' <param name="sWhere">対象レコードの条件</param>
    '' <returns>最大値</returns>
    ''================================================================================
    Public Overridable Function DBGetMax(ByVal sColumn As String, Optional ByVal sWhere As String = "") As Long
        ' Unlike the other readers, this one executes directly on dbconnect.oCmd and does not
        ' forward bDBClose. A NULL maximum, or no row at all, gives 0. Otherwise the text of the
        ' first column is converted to Long.
        Dim rs As OdbcDataReader
        Dim sSQL As String
        Dim lMax As Long

        'クエリ生成
        sSQL = "select max(" & sColumn & ") from " & Me.TableName
        If sWhere <> "" Then sSQL = sSQL & " where " & sWhere

        'デフォルト初期化
        lMax = 0
        ' Setting CommandText overwrites whatever statement the shared command held before.
        dbconnect.oCmd.CommandText = sSQL
        rs = dbconnect.oCmd.ExecuteReader(CommandBehavior.KeyInfo)
        Try
            If rs.HasRows Then
                While rs.Read()
                    If IsDBNull(rs.Item(0)) Then
                        lMax = 0
                    Else
                        ' The value is assigned as text and converted implicitly to Long, so a
                        ' fractional maximum would have to convert to a whole number.
                        lMax = rs.Item(0).ToString
                    End If
                End While
            End If
            rs.Close()
        Finally

        End Try
        Return lMax
    End Function
#End Region

#Region "クエリなしの場合関数"
    ''================================================================================
    '' <summary>
    '' データの取得（主キーに紐していないデータも取得可能）
    '' </summary>
    '' <param name="sIDCol">検索列</param>
    '' <param name="sIDValue">列値</param>
    '' <param name="sValueCol">取得列名</param>
    '' <returns>検索結果</returns>
    '' <remarks>主キー以外の検索は失敗する場合が有

    '================================================================================
    Public Overridable Function GetValue(ByVal sIDCol As String, _
                                         ByVal sIDValue As String, _
                                         ByVal sValueCol As String) As String

        ' Searches only the in-memory TableValue rows and never queries the database. It returns
        ' the first row whose sIDCol text exactly equals sIDValue, or "" when the column is
        ' missing or nothing matches. A missing sValueCol throws only when a match is found.
        GetValue = ""
        If Me._dTableValue.Columns.Contains(sIDCol) = False Then Exit Function
        'レコード数の数だけ回す

        For Each tbRow As DataRow In Me._dTableValue.Rows
            '引数の値と同じ行を見つける
            If tbRow(sIDCol).ToString.Equals(sIDValue) Then
                '値を格納し、抜ける
                GetValue = tbRow(sValueCol).ToString
                Exit For
            End If
        Next
        Return GetValue
    End Function

    ''================================================================================
    '' <summary>
    '' データの取得（主キーに紐していないデータも取得可能）
    '' </summary>
    '' <param name="sValueCol">取得列名</param>
    '' <returns>検索結果</returns>
    '' <remarks>主キー以外の検索は失敗する場合が有

    '================================================================================
    Public Function GetValue(ByVal sValueCol As String) As String
        ' Reads the named column of the first row of TableValue. No rows and DBNull both give "",
        ' and a missing column name throws.
        GetValue = ""
        If Me._dTableValue.Rows.Count <= 0 Then Exit Function
        If Not IsDBNull(Me._dTableValue.Rows(0)(sValueCol)) Then
            GetValue = Me._dTableValue.Rows(0)(sValueCol).ToString
        End If
    End Function
    ''================================================================================
    '' <summary>
    '' テーブル内の主キーのカラムの取得
    '' </summary>
    '' <returns>主キーカラム配列</returns>
    '' <remarks>数の制限などを行い、１個の場合にエラーが発生する場合


    '================================================================================
    Public Overridable Function GetTableKey() As List(Of String)
        ' The key list follows the order of the schema's PrimaryKey array. That order sets the
        ' default ORDER BY in DBSelect and the WHERE terms built by DBUpdate, DBUpsert and
        ' DBDelete. No primary key gives an empty list.
        GetTableKey = New List(Of String)
        For Each column As DataColumn In Me._dTableValue.PrimaryKey
            GetTableKey.Add(column.ColumnName)
        Next
    End Function
    ''================================================================================
    '' <summary>
    '' テーブル内の項目名一覧の取得
    '' </summary>
    '' <returns>カラム一覧</returns>
    '' <remarks></remarks>
    '================================================================================
    Public Overridable Function GetColumns() As List(Of String)
        ' The names are listed in schema order. createWhere uses this list to ignore dictionary
        ' keys that are not columns of this table.
        GetColumns = New List(Of String)

        For Each column As DataColumn In Me._dTableValue.Columns
            GetColumns.Add(column.ColumnName)
        Next
    End Function
    ''================================================================================
    '' <summary>
    '' テーブル内のカラム情報一覧の取得
    '' </summary>
    '' <returns>カラム情報一覧</returns>
    '' <remarks></remarks>
    '================================================================================
    Public Overridable Function GetDataColumns() As List(Of DataColumn)
        ' The list holds the schema's own DataColumn objects, so changes made through them alter
        ' TableValue's schema.
        GetDataColumns = New List(Of DataColumn)

        For Each column As DataColumn In Me._dTableValue.Columns
            GetDataColumns.Add(column)
        Next
    End Function
    ''================================================================================
    '' <summary>
    '' クエリー場合指標
    '' </summary>
    '' <param name="sValue">クエリー場合指標</param>
    '' <remarks>クエリー場合指標

    '================================================================================
    Public Function Query_Value_Check(ByVal sValue As String) As Boolean
        ' The check is a plain substring test. The function either returns True or throws an
        ' exception whose message is the key "%Common_Msg_Err009%".
        Query_Value_Check = True

        If sValue.Contains("'") Or sValue.Contains("--") Then
            Query_Value_Check = False
            Throw New Exception("%Common_Msg_Err009%")
        End If
    End Function

    ''' <summary>
    ''' SQLの「WHERE」句に使用する文字列を生成して返す
    ''' </summary>
    ''' <param name="sDBColumn">テーブル上の対象とするカラム名</param>
    ''' <param name="sValue">取り出された値</param>
    ''' <param name="isLIKE">LIKE検索の場合、TRUE、通常はFALSE</param>
    ''' <returns>生成された文字列</returns>
    ''' <remarks>「WHERE項目=値」などの文字のみを生成する</remarks>
    Public Overridable Function GetColumnSQL(ByVal sDBColumn As String, ByVal sValue As String, Optional ByVal isLIKE As Boolean = False, Optional ByVal isNPrefix As Boolean = True) As String
        ' The formatting follows the column type in TableValue's schema, not the runtime type of
        ' the value. A name missing from the schema leaves column as Nothing, and the resulting
        ' exception is rethrown.
        Dim column As DataColumn
        Try
            column = Me._dTableValue.Columns(sDBColumn)
            Select Case column.DataType.ToString()
                Case "System.String"
                    ' String values go through clsCommon.sqlStrFilter before quoting. With the
                    ' defaults "abc" becomes N'abc', and with isLIKE it becomes N'%abc%'.
                    sValue = clsCommon.sqlStrFilter(sValue, False)
                    If isLIKE Then
                        If isNPrefix Then
                            GetColumnSQL = "N'%" & sValue & "%'"
                        Else
                            GetColumnSQL = "'%" & sValue & "%'"
                        End If
                    Else
                        If isNPrefix Then
                            GetColumnSQL = "N'" & sValue & "'"
                        Else
                            GetColumnSQL = "'" & sValue & "'"
                        End If
                    End If
                    Try
                        If Not sValue.Equals("") Then
                            Dim info = New StringInfo(sValue)
                            ' A text element can span several UTF-16 units. For example, a
                            ' character outside the Basic Multilingual Plane has Length 2 but
                            ' counts as one element, and such text gets the japanese_90_bin2
                            ' collation appended. Plain single-unit text is left without a COLLATE
                            ' clause.
                            If Not info.LengthInTextElements = sValue.Length Then
                                GetColumnSQL = GetColumnSQL & " COLLATE japanese_90_bin2"
                            End If
                        End If
                    Catch ex As Exception
                        clsLog.Debug("正しく文字列の取得が行えなかった", Nothing)
                        clsLog.Debug(ex.Message, Nothing)
                    End Try

                Case "System.DateTime"
                    ' Non-empty text must pass IsDate or at least IsNumeric, or the message key
                    ' "%RRK_List_Msg_alert002%" is thrown. Accepted values are quoted without the
                    ' N prefix and without sqlStrFilter.
                    If Not IsDate(sValue) And sValue.Equals("") = False Then
                        If Not IsNumeric(sValue) Then
                            clsLog.Debug("sValue : " + sValue, Nothing)
                            Throw New Exception("%RRK_List_Msg_alert002%")
                        End If
                    End If
                    If isLIKE Then
                        Return "'%" & sValue & "%'"
                    Else
                        Return "'" & sValue & "'"
                    End If
                ' Int32, Int16 and Decimal accept only empty or numeric text, otherwise
                ' "%DataCheck_Msg_Err092%" is thrown. "12" is returned as the bare literal 12, and
                ' "" as the quoted empty string ''.
                Case "System.Int32", "System.Int16", "System.Decimal"
                    If Not (sValue.Equals("") Or IsNumeric(sValue)) Then
                        'エラーにする
                        Throw New Exception("%DataCheck_Msg_Err092%")

                    End If
                    If sValue.Equals("") Then
                        Return "'" & sValue & "'"
                    Else
                        Return sValue
                    End If

                ' All other types, such as Int64, Boolean or Double, are returned bare when
                ' numeric. Otherwise they are quoted with embedded single quotes doubled, so
                ' "True" becomes 'True' and "" becomes ''.
                Case Else
                    If sValue.Equals("") = True Then
                        Return "'" & sValue & "'"
                    ElseIf IsNumeric(sValue) Then
                        Return sValue
                    Else
                        Return "'" & sValue.Replace("'", "''") & "'"
                    End If
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''================================================================================
    '' <summary>
    '' WHERE句の作成
    '' </summary>
    '' <param name="dcWhere">Where句対象のカラムと値のDictionary</param>
    '' <param name="isLIKE">LIKE検索指定</param>
    '' <param name="isNPrefix">NPrfix指定</param>
    '' <returns>Where文字列</returns>
    '================================================================================
    Public Overridable Function createWhere(ByVal dcWhere As Dictionary(Of String, String), _
                                                Optional ByVal isLIKE As Boolean = False, _
                                                Optional ByVal separateAND As Boolean = True, _
                                                Optional ByVal isNPrefix As Boolean = True, _
                                                Optional ByVal isNull As Boolean = False _
                                           ) As String
        ' Turns a column-to-value dictionary into a condition without the "where" keyword, ready
        ' for DBSelect or DBSelectCount. Keys that are not columns of this table are ignored.
        ' Terms follow the dictionary's enumeration order and are joined with AND, or with OR when
        ' separateAND is False.
        Dim sWhere As String = ""
        Dim lstValdColumn As List(Of String)

        Try
            '検索対象のカラム一覧を取得
            lstValdColumn = GetColumns
            'Where句を生成する
            For Each dccol As String In dcWhere.Keys
                ' Empty values are skipped unless isNull is True. In that case they become a
                ' comparison with the empty string '', not an IS NULL test.
                If dcWhere.Item(dccol).Equals("") = False Then
                    '値がある場合

                    If lstValdColumn.Contains(dccol) Then

                        '対象カラムがデータベースのテーブルに存在する場合
                        '追加項目にANDを挿入
                        If Not sWhere.Equals("") Then
                            If separateAND Then
                                sWhere = sWhere & " AND "
                            Else
                                sWhere = sWhere & " OR "
                            End If
                        End If

                        '挿入値をデータの型にあわせてフォーマット化
                        Dim column As DataColumn = Me._dTableValue.Columns(dccol)

                        ' Int16, Int32 and Decimal columns bypass GetColumnSQL here. The value
                        ' must be numeric and is written bare with "=", even when isLIKE is True.
                        Dim isInt As Boolean = False

                        Select Case column.DataType.ToString()
                            Case "System.Int16", "System.Int32", "System.Decimal"
                                isInt = True
                        End Select

                        If isInt Then
                            If Not IsNumeric(dcWhere.Item(dccol)) Then
                                Throw New Exception("%DataCheck_Msg_Err092%")
                            End If
                            sWhere = sWhere & dccol & " = " & dcWhere.Item(dccol)
                        Else
                            ' For other types the operator follows isLIKE. With isLIKE,
                            ' {"sName":"ab","lAge":"3"} yields "sName LIKE N'%ab%' AND lAge = 3".
                            sWhere &= dccol & IIf(isLIKE, " LIKE ", " = ") & GetColumnSQL(dccol, dcWhere.Item(dccol), isLIKE, isNPrefix)
                        End If
                    End If

                Else
                    If isNull Then
                        If lstValdColumn.Contains(dccol) Then
                            If Not sWhere.Equals("") Then
                                If separateAND Then
                                    sWhere = sWhere & " AND "
                                Else
                                    sWhere = sWhere & " OR "
                                End If
                            End If

                            Dim column As DataColumn = Me._dTableValue.Columns(dccol)

                            Dim isInt As Boolean = False

                            Select Case column.DataType.ToString()
                                Case "System.Int16", "System.Int32", "System.Decimal"
                                    isInt = True
                            End Select

                            If isInt Then
                                If Not (dcWhere.Item(dccol).Equals("") Or IsNumeric(dcWhere.Item(dccol))) Then
                                    Throw New Exception("%DataCheck_Msg_Err092%")
                                End If
                                ' In this branch the value is always empty, so GetColumnSQL yields
                                ' '' and the term reads "lAge = ''".
                                sWhere = sWhere & dccol & " = " & GetColumnSQL(dccol, dcWhere.Item(dccol), False, isNPrefix)
                            Else
                                sWhere &= dccol & IIf(isLIKE, " LIKE ", " = ") & GetColumnSQL(dccol, dcWhere.Item(dccol), isLIKE, isNPrefix)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return sWhere
    End Function

    ''' <param name="PageNum">数"0"始まりページ番号。</param>
    ''' <param name="PageLimit">ページ当たりの件数。</param>
    ''' <returns>"OFFSET","limits"から構成される文字列。。</returns>
    ''' <remarks></remarks>
    Public Function createOFFSET(ByVal PageNum As Integer, ByVal PageLimit As Integer) As String

        ' Produces the paging text that DBSelect appends as sOFFSET. PageNum 3 with PageLimit 20
        ' gives "OFFSET 40 ROWS FETCH NEXT 20 ROWS ONLY".
        Dim offsetLimistWhere As String = ""

        offsetLimistWhere &= "OFFSET "

        ' 0未満は自動的に0にする。
        PageNum = Integer.Parse(IIf(PageNum < 1, 0, PageNum - 1).ToString)

        ' Because of the step above, PageNum 1 and PageNum 0 (or any negative number) all produce
        ' offset 0, and PageNum 2 starts at PageLimit.
        offsetLimistWhere &= (PageNum * PageLimit).ToString

        offsetLimistWhere &= " ROWS FETCH NEXT " & PageLimit & " ROWS ONLY"

        Return offsetLimistWhere

    End Function
    ''================================================================================
    '' <summary>
    '' DataRowのコピー
    '' </summary>
    '' <param name="srcRow">元DataRow</param>
    '' <param name="dstRow">コピー先DataRow</param>
    '' <remarks></remarks>
    '================================================================================
    Protected Sub CopyDataRow(ByRef srcRow As DataRow, ByRef dstRow As DataRow)
        ' Values are copied by column name for every source column that the destination also has.
        ' Destination columns absent from the source keep their defaults. The upsert methods use
        ' this between tables cloned from the same schema, so there every column is copied.
        For Each column As DataColumn In srcRow.Table.Columns
            If dstRow.Table.Columns.Contains(column.ColumnName) Then
                dstRow(column.ColumnName) = srcRow(column)
            Else
                Continue For
                '無い場合はスルー
                '各テーブルで対応するカラムが異なる場合を考慮
            End If
        Next
    End Sub
    ''================================================================================
    '' <summary>
    '' １行のテーブルではなくDictionaryで取り出す関数
    '' </summary>
    '' <param name="row"></param>
    '' <returns></returns>
    '' <remarks></remarks>
    '================================================================================
    Public Function getRow2dc(Optional ByVal row As DataRow = Nothing) As Dictionary(Of String, String)
        ' Without a row argument the first row of TableValue is used. An empty table logs an error
        ' and returns an empty dictionary. Each value is stored as its ToString text, so DBNull
        ' becomes "".
        Dim dc As New Dictionary(Of String, String)
        If IsNothing(row) Then
            If Me.TableValue.Rows.Count > 0 Then
                row = Me.TableValue.Rows(0)
            Else
                clsLog.Err("行が存在しないデータは取り出すことが出来ません", Nothing)
                Return dc
            End If
        End If

        ' Whichever branch runs, every column name maps to its value's ToString text. Column names
        ' are unique within a DataTable, so Add never meets a duplicate key.
        If row.Table.TableName.Equals("tblOshirase") = True Then
            For Each column As DataColumn In row.Table.Columns
                dc.Add(column.ColumnName, row(column).ToString())
            Next
        Else
            For Each column As DataColumn In row.Table.Columns
                dc.Add(column.ColumnName, row(column).ToString)
            Next
        End If
        Return dc
    End Function
#End Region


#Region "未使用のメソッド"

    ''================================================================================
    '' <summary>
    '' 最大値を選ぶ
    '' </summary>
    '' <param name="column">取得項目</param>
    '' <returns>検索結果</returns>
    ''================================================================================
    Public Overridable Function getUnusedNum(ByVal sWhere As String, column As String) As Integer
        ' If no row matching sWhere has column = 1, the result is 1. Otherwise the second query
        ' returns the smallest value+1 that is absent from the column among rows matching sWhere.
        ' With values 1, 2 and 4, the candidates 2, 3 and 5 give 3.
        Dim ret As Integer = 1
        Dim mytable = New DataTable
        Dim sSQL As String = "SELECT count(*) As Cnt FROM " + TableName + " where " + sWhere + " and " + column + "=1"
        Dim CntCol = 0
        mytable.Columns.Add("Cnt")
        dbconnect.QueryExecuteReader(sSQL, mytable, Nothing, bDBClose, True)
        For Each row As DataRow In mytable.Rows
            CntCol = Integer.Parse(row("Cnt").ToString)
        Next
        If CntCol = 0 Then
            Return ret
        End If
        Dim tb = New DataTable

        ' The outer query is not filtered by sWhere, so candidates come from every row of the
        ' table, while the NOT IN list comes only from matching rows.
        sSQL = "SELECT MIN( " + column + "  + 1 ) AS No FROM " + TableName + " where ( " + column + " + 1 ) " +
"NOT IN ( SELECT " + column + " FROM " + TableName + " where " + sWhere + ")"
        tb.Columns.Add("No")
        dbconnect.QueryExecuteReader(sSQL, tb, Nothing, bDBClose, True)
        For Each row As DataRow In tb.Rows
            ret = Integer.Parse(row("No").ToString)
        Next

        Return ret
    End Function
    ''================================================================================
    '' <summary>
    '' テーブルのオートナンバー列から現在ＩＤの取得
    '' </summary>
    '' <remarks></remarks>
    ''================================================================================
    Public Overridable Function DBSelectAutoNumberValue() As Integer
        ' IDENT_CURRENT is the SQL Server function that returns the last identity value generated
        ' for the named table, in any session. The result stays -1 if no row is returned.
        Dim ret As Integer
        Dim sSQL As String = ""

        ret = -1
        sSQL = "SELECT IDENT_CURRENT('" & Me.TableName & "') AS ID"

        Dim tb As New DataTable
        tb.Columns.Add("ID")
        dbconnect.QueryExecuteReader(sSQL, tb, Nothing, bDBClose, True)

        For Each row As DataRow In tb.Rows
            ret = Integer.Parse(row("ID").ToString)
        Next

        Return ret
    End Function

    ''================================================================================
    '' <summary>
    '' テーブルデータのUpSert
    '' </summary>
    '' <param name="orgaID">特定のorgaID</param>
    '' <returns>更新成否</returns>
    '' <remarks>一括インポートの場合の現在ログイン中の組織ID以外の登録に使用
    ''          比較対象は特定のorgaID</remarks>
    ''================================================================================
    Public Overridable Function DBUpsert_otherOrgaID(orgaID As String, Optional ByVal isEmpryWrite As Boolean = False, Optional ByVal isNotUpdate As Boolean = False, Optional ByRef dtInsert As DataTable = Nothing) As Boolean
        ' Follows the same check, split, insert-then-update sequence as DBUpsert. The difference
        ' is that each copied row first has its ADM.sOrgaID column overwritten with orgaID, so
        ' both the key test and the written data use that organisation. There is no tblSAPUser
        ' special case here.
        Dim dtAll As DataTable

        Dim dtUpdate As DataTable

        Dim drUpdate As DataRow

        Dim bResult As Boolean

        Dim bResultIns As Boolean, bResultUpdate As Boolean

        Dim sWhere As String
        Dim isExist As Boolean

        'データテーブルの複製
        dtAll = Me.TableValue.Copy

        'テーブルデータの作成
        dtInsert = dtAll.Clone
        dtUpdate = dtAll.Clone

        Try
            '存在チェックとデータテーブル作成
            For Each dmRowAll As DataRow In dtAll.Rows

                'レコードのキーを「パラメータのorgaID」を指定に変更、これ以降自動生成しない為
                dmRowAll(ADM.sOrgaID) = orgaID

                'キーの作成
                sWhere = ""
                For Each column As String In Me.GetTableKey
                    If sWhere.Equals("") = False Then
                        sWhere = sWhere & " AND "
                    End If
                    sWhere = sWhere & column & " = " & GetColumnSQL(column, dmRowAll(column).ToString, , True)
                Next

                ' Because sOrgaID was replaced above, a key that includes sOrgaID is checked
                ' against orgaID rather than the value originally loaded.
                isExist = (Me.DBSelectCount(sWhere) > 0)
                If isExist Then
                    '更新処理の場合
                    If isNotUpdate = False Then
                        drUpdate = dtUpdate.NewRow
                        CopyDataRow(dmRowAll, drUpdate)
                        dtUpdate.Rows.Add(drUpdate)
                    End If
                Else
                    '新規処理の場合

                    Dim drInsert As DataRow

                    drInsert = dtInsert.NewRow
                    CopyDataRow(dmRowAll, drInsert)
                    dtInsert.Rows.Add(drInsert)
                End If
                importlog.importLog("%ImportLog_msg_DataTable004%", 0, True)

            Next

            bResultIns = True
            If dtInsert.Rows.Count > 0 Then
                bResultIns = Me.DBInsert(dtInsert)
            End If

            bResultUpdate = True
            If dtUpdate.Rows.Count > 0 Then

                bResultUpdate = Me.DBUpdate("", isEmpryWrite, dtUpdate)

            End If

            ' Both flags start True and change only if their step runs. An exception skips this
            ' line and leaves the default False.
            bResult = bResultIns And bResultUpdate
            clsLog.Debug("result = " + bResult.ToString, Nothing)

        Catch exApp As Exception
            clsLog.Err(exApp.Message, Nothing)
            importlog.importLog("%ImportLog_msg_DataTable005%", 2, False)

            clsLog.Debug("登録に失敗", Nothing)
        End Try

        Return bResult


    End Function

#End Region


    ''' <summary>
    ''' トランザクション開始
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DBBeginTransaction() As Boolean
        ' The transaction starts on the shared dbconnect that every query method of this instance
        ' uses. Unlike DBCommit and DBRollBack, bDBClose is not forwarded here.
        clsLog.Debug("BeginTransaction", Nothing)
        Return Me.dbconnect.DBBeginTransaction
    End Function
    ''' <summary>
    ''' コミット
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DBCommit() As Boolean
        clsLog.Debug("CommitTransaction", Nothing)
        ' bDBClose is forwarded, so the connection object receives the same ownership flag that
        ' the query methods pass.
        Return dbconnect.DBCommit(bDBClose)
    End Function
    ''' <summary>
    ''' ロールバック
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DBRollBack() As Boolean
        clsLog.Debug("RollbackTransaction", Nothing)
        ' This mirrors DBCommit and forwards the same ownership flag.
        Return dbconnect.DBRollBack(bDBClose)


    End Function
    ''' <summary>
    ''' DBClose
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DBClose() As Boolean
        clsLog.Debug("DBClose", Nothing)
        ' DBClose is called on the connection whether or not this instance created it, so it also
        ' closes a connection shared through the constructor argument.
        Return dbconnect.DBClose()


    End Function
End Class
