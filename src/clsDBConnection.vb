' Wraps one ODBC connection and its command so callers can run statements and fill DataTables,
' opening the connection on demand from the DSN and timeouts read out of settings. Every query and
' begin call goes through DBConnect, which reuses an open connection or builds a new connection
' and command. The transaction state lives in isTransact. While it is set, closeCheck and
' connectCheck do nothing, so the bDBClose flags only close the connection outside a transaction.
' DBCommit and DBRollBack clear the flag before closing, so a caller that begins a transaction
' must end it with one of them to release the connection.
Imports System.Data.Odbc

Public Class clsDBConnection
    Friend oConn As New OdbcConnection
    Friend oCmd As New OdbcCommand
    Friend oTran As OdbcTransaction
    Friend sDSN As String
    ''' <summary>
    ''' -1 means no setting, and the driver default then stays in place for both timeouts.
    ''' </summary>
    Friend ConnectionTimeout As Integer = -1
    Friend CommandTimeout As Integer = -1

    Private ReadOnly Property isConnect As Boolean
        Get
            Return oConn.State.Equals(ConnectionState.Open)
        End Get
    End Property

    Private _isTransact As Boolean
    Public Property isTransact As Boolean
        Get
            Return _isTransact
        End Get
        Private Set(value As Boolean)
            _isTransact = value
        End Set
    End Property

    Sub New()
        isTransact = False
        DB_Init()
    End Sub

    Sub DB_Init()
        sDSN = clsSettingXML._dcXMLValue(ConfigKeys.DSN)
        ' A value that Integer.Parse cannot read throws, the exception is swallowed, and the
        ' timeout stays -1.
        Try
            ConnectionTimeout = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.CONNECTION_TIMEOUT))
        Catch ex As Exception
        End Try

        Try
            CommandTimeout = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.COMMAND_TIMEOUT))
        Catch ex As Exception
        End Try
    End Sub

    Function DBConnect() As Boolean
        ' When the connection is already open it returns True without rebuilding anything, so oCmd
        ' and its transaction link carry over between calls.
        If Not isConnect Then
            Try
                oConn = New OdbcConnection(sDSN)
                If ConnectionTimeout <> -1 Then oConn.ConnectionTimeout = ConnectionTimeout
                oConn.Open()
                oCmd = New OdbcCommand
                oCmd.Connection = oConn
                If CommandTimeout <> -1 Then oCmd.CommandTimeout = CommandTimeout
            Catch ex As Exception
                Throw ex
            End Try
        End If
        Return isConnect
    End Function

    Function DBClose() As Boolean
        Dim bRet As Boolean = False
        ' This returns False when the connection was already closed, so False does not always mean
        ' the close failed.
        If isConnect Then
            Try
                oCmd.Dispose()
                oConn.Close()
                oConn.Dispose()
                bRet = True
                isTransact = False
            Catch ex As Exception
                clsLog.Err(ex.ToString)
                clsLog.Err("Err.Number" & Err.Number)
                bRet = False
            End Try
        End If
        Return bRet
    End Function

    'トランザクションの開始
    Function DBBeginTransaction() As Boolean
        If DBConnect() Then
            Try
                ' Beginning again while a transaction is active changes nothing and returns True,
                ' so nested calls share one transaction.
                If Not isTransact Then
                    oTran = oConn.BeginTransaction()
                    ' ADO.NET requires a command on a connection with a pending local transaction
                    ' to carry that transaction.
                    oCmd.Transaction = oTran
                    isTransact = True
                End If
            Catch ex As Exception
                clsLog.Err(ex.ToString)
                clsLog.Err("Err.Number" & Err.Number)
                isTransact = False
            End Try
        End If
        Return isTransact
    End Function

    'トランザクションのコミット
    Function DBCommit(Optional bDBClose As Boolean = True) As Boolean
        'STARTとコミットの間でエラーが発生した場合、コミットが実行できずDBクローズもできない
        'コミットできる状態かどうか確認する必要はある
        Dim bRet As Boolean = False
        If isTransact Then
            Try
                oTran.Commit()
                oTran.Dispose()
                isTransact = False
                bRet = True
            Catch ex As Exception
                clsLog.Err(ex.ToString)
                clsLog.Err("Err.Number" & Err.Number)
                bRet = False
            End Try
        End If
        ' This runs even when the commit failed; isTransact is then still True, so closeCheck
        ' returns early and the connection stays open.
        If bDBClose Then closeCheck()
        Return bRet
    End Function

    'トランザクションのロールバック
    Function DBRollBack(Optional bDBClose As Boolean = True) As Boolean
        'DBの处理を巻き戻す
        clsLog.Debug("処理の巻き戻しを行う")
        Dim bRet As Boolean = False
        If isTransact Then
            Try
                oTran.Rollback()
                oTran.Dispose()
                isTransact = False
                bRet = True
            Catch ex As Exception
                clsLog.Err(ex.ToString)
                clsLog.Err("Err.Number" & Err.Number)
                bRet = False
            End Try
        End If
        If bDBClose Then closeCheck()
        Return bRet
    End Function

    'レコード無しのSQL実行
    Function QueryExecute(sSQL As String, Optional bDBClose As Boolean = True) As Boolean
        Dim bRet As Boolean = False
        If DBConnect() Then
            clsLog.Debug(sSQL)
            oCmd.CommandText = sSQL
            Try
                oCmd.ExecuteNonQuery()
                bRet = True
            Catch ex As OdbcException
                bRet = False
                clsLog.Err(ex.ToString)
            Catch ex As Exception
                ' This uses the default bDBClose of True, so the connection is closed after the
                ' rollback, and the Finally close then finds nothing open.
                DBRollBack()
                clsLog.Err(ex.ToString)
                If Err.Number <> 0 Then
                    clsLog.Err("Err.Number" & Err.Number)
                End If
                bRet = False
            Finally
                If bDBClose Then closeCheck()
            End Try
        End If
        Return bRet
    End Function

    'レコードの取得
    Function QueryExecuteReader(sSQL As String, ByRef dt As DataTable, Optional ByRef arView As List(Of String) = Nothing, Optional bDBClose As Boolean = True, Optional bLogOut As Boolean = True) As Boolean
        Dim bRet As Boolean = False
        ' With no column list, every column of dt is copied by name. For example, with columns ID
        ' and NAME, a result lacking NAME throws inside the loop, and the method logs the error
        ' and returns False while keeping the rows already added.
        If arView Is Nothing Then
            arView = New List(Of String)
            For Each c As DataColumn In dt.Columns
                arView.Add(c.ToString)
            Next
        End If

        If DBConnect() Then
            If bLogOut Then
                clsLog.Debug(sSQL)
            End If
            ' The shared oCmd is replaced by a fresh command, so the timeout and transaction have
            ' to be set on it again.
            oCmd = oConn.CreateCommand
            If CommandTimeout <> -1 Then oCmd.CommandTimeout = CommandTimeout
            oCmd.CommandText = sSQL
            If isTransact Then
                oCmd.Transaction = oTran
            End If
            ' ExecuteReader sits outside the Try, so its exceptions reach the caller without the
            ' Finally cleanup.
            Dim odr As OdbcDataReader = oCmd.ExecuteReader()
            Try
                Dim dr As DataRow
                If odr.HasRows Then
                    Do While odr.Read
                        dr = dt.NewRow
                        For i As Integer = 0 To arView.Count - 1
                            dr(arView(i)) = odr(arView(i))
                        Next
                        dt.Rows.Add(dr)

                    Loop
                End If
                odr.Close()
                bRet = True
            Catch ex As Exception
                clsLog.Err(ex.ToString)
            Finally
                If Not odr.IsClosed Then odr.Close()
                If bDBClose Then closeCheck()
            End Try
        Else
            clsLog.Err("QueryExecuteReader Not Connect sSql:" & sSQL)
        End If
        Return bRet
    End Function

    Friend Function getSchema(tablename As String, bDBClose As Boolean) As DataTable
        Dim dt = New DataTable()
        Try
            ' No DBConnect is made here, so oCmd must already be bound to an open connection, and
            ' FillSchema reads only column metadata.
            oCmd.CommandText = "SELECT * FROM " & tablename
            Dim da = New OdbcDataAdapter(oCmd)
            da.FillSchema(dt, SchemaType.Mapped)
            da.Dispose()
            If bDBClose Then closeCheck()
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
        End Try
        Return dt
    End Function

    Protected Sub connectCheck()
        ' Inside a transaction the existing open connection must be kept.
        If isTransact Then Return
        DBConnect()
    End Sub

    Protected Sub closeCheck()
        ' Closing inside a transaction would drop its connection, so the close is left to DBCommit
        ' or DBRollBack.
        If isTransact Then Return
        DBClose()
    End Sub

End Class
