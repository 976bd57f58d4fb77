' Provides the shared base for per-table import checks: subclasses implement registration,
' deletion and WHERE-clause building, while this class validates single cell strings against a
' DataColumn definition and builds SQL fragments for pipe-delimited ID lists. GetInstance picks
' the subclass from a table or view name. Proc_init stores login and browser dictionaries that the
' indexer and setOrgaIDFromDatabaseValue read later, so it must run before either is used.
' Validation results are message tokens such as "%ImportLog_msg002%", with an empty string meaning
' the value passed.
Option Strict Off
Option Explicit On

Imports ClosedXML.Excel
Imports operation_core
Imports BizCardWEB.ImportError

Public MustInherit Class DataCheck_base

    ''' <summary>
    ''' Login and browser dictionaries stay Nothing until Proc_init sets them; dc_loginOGM supplies
    ''' values to setOrgaIDFromDatabaseValue and browserData backs the default indexer.
    ''' </summary>
    Protected dc_loginOGM As Dictionary(Of String, String)
    Protected dc_loginADM As Dictionary(Of String, String)
    Protected browserData As Dictionary(Of String, String)

    ''' <summary>
    ''' Subclasses return True on success and report failure text through ErrMSG by reference.
    ''' </summary>
    Public MustOverride Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean

    Public MustOverride Function createPageWhere(ByVal dbList As clsDataTable) As String

    Public MustOverride Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean

#Region "サブクラスで使うもの"


    ''' <summary>
    ''' ログイン情報とブラウザデータを設定する
    ''' </summary>
    Public Sub Proc_init(Optional ByVal dcLoginadm As Dictionary(Of String, String) = Nothing,
                         Optional ByVal dcLoginogm As Dictionary(Of String, String) = Nothing,
                         Optional ByVal browData As Dictionary(Of String, String) = Nothing)
        ' Every parameter is optional, so an omitted argument overwrites any earlier value with
        ' Nothing.
        Me.browserData = browData
        Me.dc_loginADM = dcLoginadm
        Me.dc_loginOGM = dcLoginogm
    End Sub

    ''' <summary>
    ''' 列の定義に合わせてデータをチェックする
    ''' </summary>
    ''' <param name="data">文字列</param>
    ''' <param name="columnName">列名</param>
    ''' <param name="importDataTable">比較対象のテーブルクラス</param>
    ''' <returns>エラーメッセージ（なければ空文字）</returns>
    Public Function checkDataCommon(ByVal data As String, ByVal columnName As String, ByRef importDataTable As clsDataTable) As String

        Try
            ' The DataColumnCollection indexer returns Nothing for an unknown name, so columns
            ' missing from the table pass unchecked.
            Dim targetColumn As DataColumn = importDataTable.TableValue.Columns(columnName)
            If targetColumn Is Nothing Then Return ""  'Nullチェックは基本的に返す

            ' Later checks assign sErr without testing it, so only the last failing check is
            ' reported; for example, an over-long bad number returns the length message, not
            ' msg002.
            Dim sErr As String = ""

            'データ型のチェック
            Select Case targetColumn.DataType.ToString
                ' String columns skip the type test and get only the length, empty and semicolon
                ' checks below.
                Case "System.String"
                Case "System.Int16" '文字列型整数 Smallint相当
                    ' IsNumeric accepts forms such as "1e5" that contain no '.', but Int32.Parse
                    ' then throws and the Catch returns msg003; "40000" parses and fails the range
                    ' test with msg003.
                    If Not IsNumeric(data) Or data.Contains(".") Then
                        sErr = "%ImportLog_msg002%"
                    Else
                        Try
                            If Int32.Parse(data) < -32768 Or Int32.Parse(data) > 32767 Then
                                sErr = "%ImportLog_msg003%"
                            End If
                        Catch ex As Exception
                            sErr = "%ImportLog_msg003%"
                        End Try
                    End If
                Case "System.Int32" '文字列型整数 Int相当
                    If Not IsNumeric(data) Or data.Contains(".") Then
                        sErr = "%ImportLog_msg002%"
                    Else
                        Try
                            ' Int64.Parse reads values beyond this range, so they get msg004. Input
                            ' beyond the Int64 range throws and ends in the Catch, also with msg004.
                            If Int64.Parse(data) < -2147483648L Or Int64.Parse(data) > 2147483647L Then
                                sErr = "%ImportLog_msg004%"
                            End If
                        Catch ex As Exception
                            sErr = "%ImportLog_msg004%"
                        End Try
                    End If
                Case "System.DateTime"
                    ' IsDate follows VB date parsing, so which text is accepted depends on the
                    ' current culture.
                    If Not IsDate(data) Then
                        sErr = "%ImportLog_msg005%"
                    End If
                    '数値型のみを対象としたチェック
                Case "System.Decimal"
                    ' Decimal columns still require integer-looking text: "12.5" or "" fails with
                    ' msg002.
                    If Not IsNumeric(data) Or data.Contains(".") Then
                        ' For lID of tblGaiji an empty value is allowed; a non-empty value repeats
                        ' the same test and still ends in msg002.
                        If targetColumn.ColumnName = "lID" And importDataTable.TableName = "tblGaiji" Then

                            If data <> "" Then
                                If Not IsNumeric(data) Or data.Contains(".") Then
                                    sErr = "%ImportLog_msg002%"
                                End If
                            End If

                        Else
                            sErr = "%ImportLog_msg002%"
                        End If
                    End If
                Case Else
                    ' Types not listed get no type check; their definition is only logged, and the
                    ' length and empty checks below still apply.
                    Call clsLog.Debug("DataType：Else")  '文字列
                    Call clsLog.Debug("columnName : " & targetColumn.ColumnName)
                    Call clsLog.Debug("DataType : " & targetColumn.DataType.ToString)
                    Call clsLog.Debug("MaxLength : " & targetColumn.MaxLength)
            End Select

            '文字数が0より大きい場合（最大文字数が定義されている場合）データの長さをチェックする
            If targetColumn.MaxLength > 0 Then
                If data.Length > targetColumn.MaxLength Then
                    sErr = targetColumn.MaxLength & "%ImportLog_msg006%"
                End If
            End If

            If data.Equals("") Then
                ' An empty value in a non-nullable column is rejected, except lID of tblGaiji,
                ' matching the Decimal exception above.
                If (Not targetColumn.AllowDBNull) Then
                    If targetColumn.ColumnName = "lID" And importDataTable.TableName = "tblGaiji" Then
                    Else
                        sErr = "%DataCheck_Msg_Err006%"
                    End If
                End If
            End If

            'セミコロンがあればエラー
            If sErr.Equals("") Then
                If clsCommon.isInStr_Semicolon(data) Then
                    sErr = "%DataCheck_Msg_Err004%"
                End If
            End If

            Return sErr
        Catch ex As Exception
            ' The exception text itself is returned as the error; a Nothing data value throws here
            ' at the latest at data.Equals.
            Call clsLog.Debug(ex.Message, ex)
            Return ex.Message
        End Try

    End Function

#End Region


    ''' <summary>
    ''' SELECT文のWHERE句を作成する
    ''' </summary>
    Public Overridable Function createPageWhereMSD(ByVal dbList As clsDataTable) As String
        'MSD用処理
        Return ""
    End Function

    ''' <summary>
    ''' SELECT文のWHERE句を作成する
    ''' </summary>
    Public Overridable Function createPageWhere_Edit_ChangeSyain(ByVal dbList As clsDataTable) As String
        '個人情報変更用処理
        Return ""
    End Function


    ''' <summary>
    ''' Base implementation adds no ORDER BY text; subclasses override it when needed.
    ''' </summary>
    Public Overridable Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        'MSD用処理
        Return ""

    End Function
    ''' <summary>
    ''' Base returns an empty string whatever bOrder is.
    ''' </summary>
    Public Overridable Function createPageOrderByMSD(ByVal dblist As clsDataTable, ByVal bOrder As Boolean) As String
        'MSD用処理
        Return ""

    End Function

    ''' <summary>
    ''' Base supplies no default value for any column.
    ''' </summary>
    Public Overridable Function setDefaultValue(ByVal columnName As String) As String
        'MSD用処理
        Return ""
    End Function

    ''' <summary>
    ''' Base performs no cross-row checks and returns an empty string.
    ''' </summary>
    Public Overridable Function checkAllData(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef DBConnection As clsDBConnection) As String
        '(内部ユーザー登録)
        Return ""
    End Function


    ''' <summary>
    ''' browserDataをキーからとってくる
    ''' </summary>
    ''' <param name="key">取得したい</param>
    ''' <returns>値（なければ空文字）</returns>
    Default Public ReadOnly Property _browserData(ByVal key As String) As String
        Get
            ' A missing key or a failure yields an empty string rather than an exception.
            Dim rtnData As String = ""
            Try
                ' Before Proc_init browserData is Nothing, which throws here and is caught,
                ' returning "".
                If browserData.Keys.Contains(key) Then
                    rtnData = browserData(key)
                Else
                    ' A missing key is logged as an error but still returns an empty string.
                    clsLog.Err(key & "はbrowserDataに含まれていません。")
                End If
            Catch ex As Exception
                rtnData = ""
            End Try
            Return rtnData
        End Get
    End Property

    ''' <summary>
    ''' Named alias of the default indexer with the same lookup and fallback.
    ''' </summary>
    Public ReadOnly Property Item(ByVal key As String) As String
        Get
            Return _browserData(key)
        End Get
    End Property

    ''' <summary>
    ''' データチェックオブジェクトを返す
    ''' </summary>
    ''' <param name="dbName">DB.tablename もしくはDB.viewname</param>
    Public Shared Function GetInstance(ByVal dbName As String) As DataCheck_base
        ' Matching is exact and case-sensitive on the given name.
        Select Case dbName
            Case "ADM"
                ' The True argument lets Activator use a non-public parameterless constructor.
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_ADM), True), DataCheck_base)
            Case "OGM"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_OGM), True), DataCheck_base)
            Case "PTM"
                Return New DataCheck_PTM
            Case "tblAddMaster"
                Return New DataCheck_ADD
            Case "RRK_EX"
                Return New DataCheck_RRK
            Case "tblSeikyu"
                Return New DataCheck_Seikyu
            Case "tblHaiso"
                Return New DataCheck_Haiso
            Case "MSD"
                Return New DataCheck_MSD
            Case "MSD1Row"
                Return New DataCheck_MSD1Row
            Case "tblGaiji"
                Return New DataCheck_Gaiji
            Case "tblProduct"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_Product), True), DataCheck_base)
            Case "tblProductPTM"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_ProductPTM), True), DataCheck_base)
            Case "tblPriceTable"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_PriceTable), True), DataCheck_base)
            Case "QuotationTable"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_Quotation), True), DataCheck_base)
            Case "KyotenMaster"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_KyotenMaster), True), DataCheck_base)
            Case "tblAutoInsert"
                Return New DataCheck_AutoInsert
            Case "tblHoliday"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_Holiday), True), DataCheck_base)
            Case "MakeInputForm"
                Return New DataCheck_MakeInputForm
            Case "tblADMTmpRegist"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_SignUp), True), DataCheck_base)
            Case "tblSAPUser"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_SAPUser), True), DataCheck_base)
            Case "tblADMlinkADR"
                Return New DataCheck_ADMlinkADR
            Case "tblDratatiaAgency"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_DratatiaAgencyADM), True), DataCheck_base)
            Case "tblKyoten"
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_KyotenMasterMY), True), DataCheck_base)
            Case "tblSelPrtPermission"
                Return New DataCheck_SelectPartsPermission
            Case "tblBushoMaster"
                Return New DataCheck_Busho
            Case "tblPaymentMaster"
                Return New DataCheck_PaymentMaster
            Case Else
                ' Unknown names are logged with the name that was passed.
                clsLog.Err(dbName & "データチェッククラスが存在しないか、間違ったテーブルを参照しています。")
                Return DirectCast(Activator.CreateInstance(GetType(DataCheck_base), True), DataCheck_base)
        End Select

    End Function


    ''' <summary>
    ''' 複数の管理ID指定のWHERE条件を生成
    ''' </summary>
    ''' <param name="sDBCol">DB列名</param>
    ''' <param name="sKanriID">管理ID</param>
    ''' <returns>作成されたwhere条件</returns>
    ''' <remarks></remarks>
    Public Shared Function makeMultiKanriIDWhere(ByVal sDBCol As String, ByVal sKanriID As String) As String
        Dim where As String = ""
        ' With sKanriID "A|B" the loop yields " ( col = 'A' or col like 'A|%' or col like '%|A' or
        ' col like '%|A|%' or col = 'B' ... ) ", matching rows whose pipe-delimited value holds
        ' either ID as a whole item.
        Dim lnum As String() = sKanriID.Split("|")
        where &= " ( "
        ' An empty sKanriID splits into one empty element, giving tests against '' and the bare
        ' '|' patterns.
        For i As Integer = 0 To lnum.Count - 1
            ' Single quotes are doubled so each ID stays inside its SQL string literal.
            Dim sID As String = lnum(i).Replace("'", "''")
            If i <> 0 Then
                where &= " or "
            End If
            where &= sDBCol & " = '" & sID & "'"
            where &= " or " & sDBCol & " like '" & sID & "|%'"
            where &= " or " & sDBCol & " like '%|" & sID & "'"
            where &= " or " & sDBCol & " like '%|" & sID & "|%'"
        Next
        where &= " ) "

        Return where
    End Function

    ''' <summary>
    ''' インポート時のヘッダチェック
    ''' </summary>
    Public Overridable Function headerCheck(ByRef dbList As List(Of String)) As Boolean
        ' Base accepts any header list; subclasses override to reject mismatches.
        Return True
    End Function

    Public Function CheckFileExist(ByVal path As String) As Boolean
        ' Delegates to clsCommon with the same path.
        Return clsCommon.CheckFileExist(path)
    End Function

    Protected Sub setOrgaIDFromDatabaseValue(ByRef dbList As List(Of Dictionary(Of String, String)), ByVal rowCount As Integer, ByVal column As String)
        ' Copies the logged-in organisation value for the same column name into the row; a
        ' Dictionary without that key throws KeyNotFoundException, and Nothing (no Proc_init)
        ' throws too.
        dbList(rowCount)(column) = dc_loginOGM(column)
    End Sub

End Class
