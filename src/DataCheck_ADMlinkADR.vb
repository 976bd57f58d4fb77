' Builds the list-page query clauses for the tblADMlinkADR table and validates imported rows for
' it, using members inherited from DataCheck_base. createPageWhere turns the browser's search
' values into a WHERE clause through clsDataTable.createWhere and then adds a condition on the
' logged-in user's sOrgaID, so dc_loginADM must be set first. createPageOrderBy sorts by sOrgaID,
' then sOfficeCode. deleteDataCheck and registerDataChecklist each check a copy of every passed
' row, append numbered row reports to the ByRef ErrMSG, and return False when a row fails or an
' exception is caught. Only deleteDataCheck removes failing rows from the caller's list and
' returns them as CSV.
Partial Public Class DataCheck_ADMlinkADR
    Inherits DataCheck_base

    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 画面表示用のWHERE句を作成する。
    ''' </summary>
    ''' <param name="dbList">対象テーブルのDataInfo</param>
    ''' <returns>WHERE句(" AAA = '999' AND BBB = CCC " 的なもの)</returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        ' Stays empty when the login check below fails, so the caller then receives no WHERE
        ' clause at all.
        Dim _rtn As String = ""

        ' The organisation filter at the end reads dc_loginADM, so without the web initialisation
        ' the method logs an error and returns an empty string instead.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Return _rtn
        End If


        ' Reused twice: first for the search conditions, then, after Clear, for the organisation
        ' condition alone.
        Dim _addQueDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim _qpw As String = ""

        '検索条件
        If Not IsNothing(browserData) Then
            ' Only keys present in browserData are considered, but each value is read through
            ' Me.Item.
            For Each qs As String In browserData.Keys
                Select Case qs
                    ' For lPrintSide a value of "-1" means no filter, while "0" or "1" adds a
                    ' condition; for every other key an empty value means no filter.
                    Case tblADMlinkADR.lPrintSide
                        If Not Me.Item(qs).Equals("-1") Then
                            _addQueDic.Add(qs, Me.Item(qs))
                        End If

                    Case Else
                        If Not Me.Item(qs).Equals("") Then
                            _addQueDic.Add(qs, Me.Item(qs))
                        End If

                End Select
            Next
        End If

        ' The search conditions and the organisation condition below pass the same last four flags
        ' and differ only in the first argument, True here and False there.
        _qpw = dbList.createWhere(_addQueDic, True, True, True, False)
        _addQueDic.Clear()

        ' The organisation ID comes from the logged-in user rather than from the browser, so the
        ' list is always limited to that user's organisation.
        _addQueDic.Add(tblADMlinkADR.sOrgaID, dc_loginADM.Item(ADM.sOrgaID))
        ' AND is inserted only when search conditions exist; with no search input the result is
        ' just the organisation condition.
        If Not _qpw.Equals("") Then
            _qpw = _qpw & " AND "
        End If
        _rtn = _qpw & dbList.createWhere(_addQueDic, False, True, True, False)

        clsLog.Debug("createPageWhere = " & _rtn, Nothing)

        Return _rtn
    End Function

    ''' <summary>
    ''' 画面表示用のORDER BY句を作成する。
    ''' </summary>
    ''' <returns>ORDER BY句("AAA DESC , BBB ASC"的なもの)</returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageOrderBy(dblist As clsDataTable) As String
        ' Fixed ordering that ignores dblist and any search input.
        Return tblADMlinkADR.sOrgaID & " , " & tblADMlinkADR.sOfficeCode

    End Function

    ''' <summary>
    ''' Validates rows scheduled for deletion: each key column must be half-width, the row must
    ''' match an existing record, and any cell flagged by isInStr_Semicolon fails. On an empty list,
    ''' a failing row or an exception it returns False with ErrMSG set; failing rows are then
    ''' removed from dbList and returned in ErrCsv.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        ' Assumed successful until a check fails; each failure path sets it to False.
        deleteDataCheck = True
        Dim _iLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance
        _iLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek" & "開始", Nothing)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try

            ' An empty list is an error; Exit Try skips all checks, so the function returns False.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                deleteDataCheck = False
                Exit Try
            End If

            Dim _msg As String = ""
            Dim _oneMsg As String = ""
            Dim _errCnt As Integer = 0
            '元のListからコピー元とコピー先を指定して要素名とその他処理
            Dim _CommonTable As clsDataTable = New clsDataTable(tblADMlinkADR.tableName, DBConnection)
            Dim _Where As New Dictionary(Of String, String)
            Dim _workDB As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            ' Rows are copied so the checks iterate over their own dictionaries while dbList
            ' itself is later changed by RemoveAt.
            For Each _srcRow As Dictionary(Of String, String) In dbList
                _workDB.Add(New Dictionary(Of String, String)(_srcRow))
            Next

            Dim _errorDB As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            Dim _delNum As New List(Of Integer)

            For Each _workRow As Dictionary(Of String, String) In _workDB
                ' 1-based row number used in messages; _errCnt - 1 is the matching index in
                ' dbList.
                _errCnt = _errCnt + 1
                _msg = ""

                'データが存在するか？

                _Where.Clear()
                ' Builds the lookup condition from the table's key columns; a key missing from the
                ' row makes Dictionary.Item throw, and the Catch turns that into ErrMSG.
                For Each setKye In _CommonTable.GetTableKey
                    _Where.Item(setKye) = _workRow.Item(setKye)
                    ' StrConv with vbNarrow converts full-width characters to half-width, so a
                    ' changed result means the key held full-width characters; e.g. a full-width
                    ' "１" becomes "1" and the row is reported.
                    If Not StrConv(_workRow.Item(setKye), vbNarrow).Equals(_workRow.Item(setKye)) Then
                        _msg = _msg & "%DataCheck_Msg_Err002_0%" & setKye & "%DataCheck_Msg_Err002_1%"
                    End If
                Next

                Dim _whereStr As String = _CommonTable.createWhere(_Where, False, True, True, False)
                ' A row must match at least one existing record; a count of zero adds the
                ' not-found message.
                If _CommonTable.DBSelectCount(_whereStr, True) > 0 Then
                Else
                    _msg = _msg & "%DataCheck_Msg_Err003%" & vbCrLf
                End If


                ' Every column of the row is scanned, not only the keys.
                For Each keyName As String In _workRow.Keys
                    _oneMsg = ""

                    '「;」「|」があったら取込みエラーにする
                    If clsCommon.isInStr_Semicolon(_workRow.Item(keyName).ToString) Then
                        _oneMsg = _oneMsg & clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    '要素名その他処理
                    Select Case keyName
                        ' None of these arms adds a message, so per-column output comes only from
                        ' the separator check above.
                        Case tblADMlinkADR.sOrgaID  '組織ID
                            '何もしない
                        Case tblADMlinkADR.lPrintSide,
                             tblADMlinkADR.sAddressA2, tblADMlinkADR.sAddressA3,
                             tblADMlinkADR.sAddressB2, tblADMlinkADR.sAddressB3,
                             tblADMlinkADR.sAddressC2, tblADMlinkADR.sAddressC3,
                             tblADMlinkADR.sAddressNm2, tblADMlinkADR.sAddressNm3,
                             tblADMlinkADR.sFax1, tblADMlinkADR.sFax2, tblADMlinkADR.sFax3,
                             tblADMlinkADR.sTelA2, tblADMlinkADR.sTelA2, tblADMlinkADR.sTelA3,
                             tblADMlinkADR.sTelB2, tblADMlinkADR.sTelB3,
                             tblADMlinkADR.sTelFaxD1, tblADMlinkADR.sTelFaxD2, tblADMlinkADR.sTelFaxD3,
                             tblADMlinkADR.sTelFaxE1, tblADMlinkADR.sTelFaxE2, tblADMlinkADR.sTelFaxE3,
                             tblADMlinkADR.sTelFaxF1, tblADMlinkADR.sTelFaxF2, tblADMlinkADR.sTelFaxF3,
                             tblADMlinkADR.sU_AddressA2, tblADMlinkADR.sU_AddressA3,
                             tblADMlinkADR.sU_AddressB2, tblADMlinkADR.sU_AddressB3,
                             tblADMlinkADR.sU_AddressC2, tblADMlinkADR.sU_AddressC3,
                             tblADMlinkADR.sU_AddressNm2, tblADMlinkADR.sU_AddressNm3,
                             tblADMlinkADR.sU_Fax1, tblADMlinkADR.sU_Fax2, tblADMlinkADR.sU_Fax3,
                             tblADMlinkADR.sU_TelA2, tblADMlinkADR.sU_TelA3,
                             tblADMlinkADR.sU_TelB2, tblADMlinkADR.sU_TelB3,
                             tblADMlinkADR.sU_TelFaxD1, tblADMlinkADR.sU_TelFaxD2, tblADMlinkADR.sU_TelFaxD3,
                             tblADMlinkADR.sU_TelFaxF1, tblADMlinkADR.sU_TelFaxF2, tblADMlinkADR.sU_TelFaxF3,
                             tblADMlinkADR.sU_Yubin2, tblADMlinkADR.sU_Yubin3,
                             tblADMlinkADR.sYubin2, tblADMlinkADR.sYubin3
                        Case Else
                    End Select

                    ' Per-column messages are grouped under a header carrying the column's key
                    ' name.
                    If Not (_oneMsg.Equals("")) Then
                        _msg = _msg & vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%" & "：" & keyName & vbCrLf & _oneMsg
                    End If
                Next
                ' A row with any message is reported under its number, copied to _errorDB for the
                ' CSV, and its dbList index is recorded for removal.
                If _msg.Length > 0 Then
                    ErrMSG = ErrMSG & _errCnt.ToString & "%DataCheck_str_RowNum%" & _msg
                    _errorDB.Add(New Dictionary(Of String, String)(_workRow))
                    _delNum.Add(_errCnt - 1)
                End If
            Next


            '入力データにエラーあり
            If ErrMSG.Length > 0 Then
                deleteDataCheck = False
                ' Indexes are removed from highest to lowest so earlier removals do not shift
                ' later ones; e.g. with five rows, removing index 1 and then index 3 in ascending
                ' order would delete the original fifth row instead of the fourth.
                _delNum.Sort()
                _delNum.Reverse()
                For Each row As Integer In _delNum
                    dbList.RemoveAt(row)
                Next

                ' The failing rows are exported with a comma separator so the caller receives them
                ' back as CSV text.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(_errorDB, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            ' Any exception replaces the accumulated ErrMSG with the exception message and fails
            ' the check.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            deleteDataCheck = False
        End Try

    End Function

    ''' <summary>
    ''' データの入力チェックを行う
    ''' </summary>
    ''' <param name="dbList">チェック対象のデータリスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <returns>チェック対象がすべて正常ならTrue</returns>
    ''' <remarks></remarks>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean

        ' Validates rows for registration column by column; unlike deleteDataCheck it leaves
        ' dbList unchanged and produces no CSV.
        registerDataChecklist = True
        Dim _iLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim _msg As String = ""
            Dim _oneMsg As String = ""
            Dim _errCnt As Integer = 0
            '元のListからコピー元とコピー先を指定して要素名とその他処理
            Dim _CommonTable As clsDataTable = New clsDataTable(tblADMlinkADR.tableName, DBConnection)

            Dim cnt As Integer = 0
            Dim _Where As New Dictionary(Of String, String)

            Dim _workDB As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            For Each _srcRow As Dictionary(Of String, String) In dbList
                _workDB.Add(New Dictionary(Of String, String)(_srcRow))
            Next

            For Each _workRow As Dictionary(Of String, String) In _workDB
                _errCnt = _errCnt + 1
                _msg = ""

                _Where.Clear()
                If _msg.Length = 0 Then
                    For Each keyName As String In _workRow.Keys
                        _oneMsg = ""

                        ' checkDataCommon supplies the table-driven checks for the column; the
                        ' checks below either append to its message or replace it.
                        _oneMsg = checkDataCommon(_workRow.Item(keyName), keyName, _CommonTable)


                        '「|」があったら取込みエラーにする
                        If _workRow.Item(keyName).Contains("|") Then
                            ' A "|" in any value adds its own message after the common check's.
                            _oneMsg = _oneMsg & "%Common_Msg_alert013%" & vbCrLf
                        End If

                        '要素名その他処理
                        Select Case keyName
                            ' For sOfficeCode an empty value passes here; a non-empty value fails
                            ' on a half-width comma, or otherwise on any non-half-width character,
                            ' and either message replaces what _oneMsg held.
                            Case tblADMlinkADR.sOfficeCode  '事業所コード
                                If _workRow.Item(keyName).Equals("") Then
                                Else
                                    ''カンマ(半角)が入力されていないことをチェック
                                    If clsCommon.isInStr_Comma(_workRow.Item(keyName)) Then
                                        _oneMsg = "%DataCheck_Msg_Err104%"
                                    ''半角で入力されていることをチェック
                                    ElseIf Not clsCommon.isString_Hankaku(_workRow.Item(keyName)) Then
                                        _oneMsg = "%DataCheck_Msg_Err016%"
                                    End If
                                End If
                            ' lPrintSide must be present and exactly "0" or "1"; e.g. "2" or " 1"
                            ' gets the out-of-range message.
                            Case tblADMlinkADR.lPrintSide  '出力面
                                If _workRow.Item(keyName).Equals("") Then
                                    _oneMsg = "%DataCheck_Msg_Err006%"
                                Else
                                    Select Case clsCommon.DBNull2String(_workRow.Item(keyName))    '出力面
                                        Case "0"
                                        Case "1"
                                        Case Else : _oneMsg = "%DataCheck_Msg_Err111%"
                                    End Select
                                End If
                            Case tblADMlinkADR.sAddressA2, tblADMlinkADR.sAddressA3,
                                 tblADMlinkADR.sAddressB2, tblADMlinkADR.sAddressB3,
                                 tblADMlinkADR.sAddressC2, tblADMlinkADR.sAddressC3,
                                 tblADMlinkADR.sAddressNm2, tblADMlinkADR.sAddressNm3,
                                 tblADMlinkADR.sFax1, tblADMlinkADR.sFax2, tblADMlinkADR.sFax3,
                                 tblADMlinkADR.sTelA2, tblADMlinkADR.sTelA2, tblADMlinkADR.sTelA3,
                                 tblADMlinkADR.sTelB2, tblADMlinkADR.sTelB3,
                                 tblADMlinkADR.sTelFaxD1, tblADMlinkADR.sTelFaxD2, tblADMlinkADR.sTelFaxD3,
                                 tblADMlinkADR.sTelFaxE1, tblADMlinkADR.sTelFaxE2, tblADMlinkADR.sTelFaxE3,
                                 tblADMlinkADR.sTelFaxF1, tblADMlinkADR.sTelFaxF2, tblADMlinkADR.sTelFaxF3,
                                 tblADMlinkADR.sU_AddressA2, tblADMlinkADR.sU_AddressA3,
                                 tblADMlinkADR.sU_AddressB2, tblADMlinkADR.sU_AddressB3,
                                 tblADMlinkADR.sU_AddressC2, tblADMlinkADR.sU_AddressC3,
                                 tblADMlinkADR.sU_AddressNm2, tblADMlinkADR.sU_AddressNm3,
                                 tblADMlinkADR.sU_Fax1, tblADMlinkADR.sU_Fax2, tblADMlinkADR.sU_Fax3,
                                 tblADMlinkADR.sU_TelA2, tblADMlinkADR.sU_TelA3,
                                 tblADMlinkADR.sU_TelB2, tblADMlinkADR.sU_TelB3,
                                 tblADMlinkADR.sU_TelFaxD1, tblADMlinkADR.sU_TelFaxD2, tblADMlinkADR.sU_TelFaxD3,
                                 tblADMlinkADR.sU_TelFaxF1, tblADMlinkADR.sU_TelFaxF2, tblADMlinkADR.sU_TelFaxF3,
                                 tblADMlinkADR.sU_Yubin2, tblADMlinkADR.sU_Yubin3,
                                 tblADMlinkADR.sYubin2, tblADMlinkADR.sYubin3
                                ' Every column listed above must be left empty, and any value gets
                                ' the Err128 message.
                                If Not _workRow.Item(keyName).Equals("") Then _oneMsg = "%DataCheck_Msg_Err128%"

                            Case Else
                        End Select

                        ' Each failing column contributes its message, physical column name,
                        ' logical name and HTML-encoded value, with commas converted by
                        ' convertCommaToHtmlString.
                        If Not (_oneMsg.Equals("")) Then
                            _msg = _msg & vbCrLf
                            _msg = _msg & clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(_oneMsg) & vbCrLf
                            _msg = _msg & clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & keyName & vbCrLf
                            _msg = _msg & clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(tblAddMaster.tableName, keyName) & vbCrLf
                            _msg = _msg & clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(_workRow.Item(keyName))) & vbCrLf
                        End If
                    Next
                End If
                ' A failing row adds its numbered report and fails the result; a passing row
                ' writes an import-log entry.
                If _msg.Length > 0 Then
                    ErrMSG = ErrMSG & _errCnt.ToString & "%DataCheck_str_RowNum%" & _msg
                    registerDataChecklist = False
                Else
                    _iLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                End If
            Next

            ' ErrMSG may already hold text from the caller, so a non-empty value here fails the
            ' result even if every row passed.
            If ErrMSG.Count > 0 Then
                registerDataChecklist = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            ' An exception discards the row reports and leaves only its own message.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            registerDataChecklist = False
        End Try

    End Function

End Class
