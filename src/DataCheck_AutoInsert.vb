''' <summary>
''' Validates AutoInsert rows before they are deleted or registered, and builds the filter and sort
''' order for its list page. Each row is a dictionary from column name to value. The checks walk
''' copies of the caller's list, add messages to ErrMSG under the one-based row number, and return
''' False when any row fails. The delete check also counts matching records by primary key, removes
''' failed rows from the caller's list and returns those rows as CSV in ErrCsv. createPageWhere and
''' the sOrgaID comparisons read dc_loginADM; createPageWhere returns an empty filter when it is
''' Nothing.
''' </summary>
Public Class DataCheck_AutoInsert
    Inherits BizCardWEB.DataCheck_base

    Public Overrides Function createPageWhere(dbList As clsDataTable) As String

        Dim ret As String = ""

        ' Without dc_loginADM the organization condition cannot be built, so the method logs an
        ' error and returns an empty string.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Return ret
        End If

        ' Each key in browserData becomes a filter entry, with its value read through this
        ' object's default indexer.
        Dim hash As New Dictionary(Of String, String)
        If Not IsNothing(Me.browserData) Then
            For Each str As String In Me.browserData.Keys
                hash.Add(str, Me(str))
            Next
        End If

        Dim whereStr As String = dbList.createWhere(hash, True, True, True, False)
        ' The hash is reused for a second fragment that holds only the organization condition,
        ' built with the first flag False instead of True.
        hash.Clear()
        hash.Clear()
        hash.Add(AutoInsert.sOrgaID, dc_loginADM(ADM.sOrgaID))
        ' The two fragments are joined only when the browser filter is not empty: "A" gives "A AND
        ' " plus the organization condition, and "" gives the organization condition alone.
        If Not whereStr.Equals("") Then
            whereStr = whereStr & " AND "
        End If
        ret = whereStr & dbList.createWhere(hash, False, True, True, False)
        clsLog.Debug("createPageWhere = " & ret, Nothing)

        Return ret
    End Function

    Public Overrides Function createPageOrderBy(dblist As clsDataTable) As String

        ' Sorts by the column named by AutoInsert.lMode, then AutoInsert.lNo.
        Return AutoInsert.lMode & "," & AutoInsert.lNo           'csvの項目順で',"で設定する
    End Function

    ''' <summary>
    ''' Checks each row before deletion. Key values must be half-width and must match an existing
    ''' record, no value may contain a semicolon, and sOrgaID must equal the logged-in organization,
    ''' ignoring case. The result is True only when ErrMSG stays empty.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        Dim ret As Boolean = True
        Dim iLog As clsImportLog = clsImportLog.GetInstance

        iLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始", Nothing)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try

            ' An empty list is an error on its own; Exit Try skips every check and the method
            ' returns False.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                ret = False
                Exit Try
            End If

            Dim dataMsg As String = ""
            Dim rowMsg As String = ""

            Dim listCounter As Integer = 0

            '該当列がkeyかどうかをチェックする必要がある。


            Dim dbTable As New clsDataTable(AutoInsert.tableName, DBConnection)
            Dim hash As New Dictionary(Of String, String)
            ' The loop walks copies of the rows, so dbList can lose rows and be passed to
            ' setOrgaIDFromDatabaseValue without disturbing the iteration.
            Dim dbList_RowDelete As New List(Of Dictionary(Of String, String))
            For Each row As Dictionary(Of String, String) In dbList
                dbList_RowDelete.Add(New Dictionary(Of String, String)(row))
            Next

            Dim dbList_RowError As New List(Of Dictionary(Of String, String))
            ' Holds the zero-based positions in dbList of the rows that fail, for removal
            ' afterwards.
            Dim errListNumber As New List(Of Integer)

            'dbList内でループ
            For Each row As Dictionary(Of String, String) In dbList_RowDelete
                listCounter += 1
                rowMsg = ""

                '対象テーブルの主キーで入力されたデータがない場合、unique制約によるエラーを事前に防止
                hash.Clear()
                ' Each primary-key column must be present in the row. A missing one raises
                ' KeyNotFoundException, which the Catch turns into ErrMSG and a False result.
                For Each tableKey As String In dbTable.GetTableKey()
                    ' Narrowing changes a value only when it holds full-width characters. For
                    ' example, a full-width "１２" becomes "12", so the mismatch flags that key
                    ' column with Err002.
                    Dim str As String = StrConv(row(tableKey), VbStrConv.Narrow)
                    hash(tableKey) = row(tableKey)
                    If Not str.Equals(row(tableKey)) Then
                        rowMsg = rowMsg & "%DataCheck_Msg_Err002_0%" & tableKey & "%DataCheck_Msg_Err002_1%"
                    End If
                Next


                'dbListのデータで該当テーブルにデータがあるかどうかを検索（key項目で検索）
                Dim wherestr As String = dbTable.createWhere(hash, False, True, True, False)
                Dim selectedCount As Integer = dbTable.DBSelectCount(wherestr, True)


                ' At least one record must match the key values; a row whose keys match nothing
                ' gets Err003.
                If selectedCount > 0 Then
                    '主キーのデータが取れた場合、データチェックOK
                Else
                    '主キーがない場合はエラー

                    rowMsg = rowMsg & "%DataCheck_Msg_Err003%" & vbCrLf
                End If


                '入力チェック
                For Each key As String In row.Keys
                    dataMsg = ""         '項目ごとに初期化

                    'セミコロンが入っていないかチェック
                    If clsCommon.isInStr_Semicolon(row(key).ToString()) Then
                        dataMsg = dataMsg & clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    Select Case key
                        Case AutoInsert.sOrgaID
                            ' The comparison ignores case. On a match, setOrgaIDFromDatabaseValue
                            ' receives dbList and this row's zero-based index (listCounter - 1).
                            If Not (row(key).ToLower().Equals(dc_loginADM(key).ToLower())) Then
                                dataMsg = dataMsg & clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            Else
                                'OrgaIDに値を自動で設定する必要があるため、後処理への橋渡し処理を実施
                                setOrgaIDFromDatabaseValue(dbList, listCounter - 1, key)
                            End If

                        Case Else
                            '導入時は主キー許可の何も処理を行わない
                    End Select
                    ' Messages for one column are grouped under a heading with its name, each
                    ' indented by gTab(1).
                    If Not (dataMsg.Equals("")) Then
                        'エラーメッセージ編集
                        rowMsg = rowMsg & vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & key & vbCrLf
                        rowMsg = rowMsg & dataMsg

                    End If

                Next

                '行エラーメッセージ保持
                If (rowMsg.Length > 0) Then
                    '該当行のエラーメッセージ保持
                    ErrMSG = ErrMSG & listCounter.ToString() & "%DataCheck_str_RowNum%" & rowMsg
                    '該当行のデータを保持 （後程csv出力のために値として持つ）
                    dbList_RowError.Add(New Dictionary(Of String, String)(row))
                    errListNumber.Add(listCounter - 1)

                End If
            Next
            ' ErrMSG is appended to rather than reset, so text it already held on entry also fails
            ' the check.
            If ErrMSG.Length > 0 Then
                ret = False

                '削除するrow数が何行目か取得
                errListNumber.Sort()
                ' Rows are removed from the highest index down, so each RemoveAt leaves the lower
                ' indexes on the same rows. With failures at 0 and 2, index 2 goes first, then 0.
                errListNumber.Reverse()
                For Each preRowDeleteNumber As Integer In errListNumber
                    dbList.RemoveAt(preRowDeleteNumber)
                Next


                ' The failed rows are exported, comma-separated, from the copies kept before
                ' removal.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(dbList_RowError, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)

                ' Exit Function returns the function's default value, False, which equals ret
                ' here.
                Exit Function
            End If
        Catch ex As Exception
            ' Any exception, including a column missing from a row, replaces ErrMSG with the
            ' exception text and fails the whole check.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Checks each row before registration. checkDataCommon runs for every column, then rules for
    ''' sOrgaID, lNo, lMode and the six conversion columns. Each error lists the message, the
    ''' column's physical and logical names and its HTML-encoded value. Rows that pass add a
    ''' progress entry to the import log, and dbList itself is never modified.
    ''' </summary>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim ret As Boolean = True
        Dim iLog As clsImportLog = clsImportLog.GetInstance
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim dataMsg As String = ""
            Dim rowMsg As String = ""
            Dim listCounter As Integer = 0

            Dim dbTable As New clsDataTable(AutoInsert.tableName, DBConnection)
            Dim currentOrgaID As Integer = 0
            Dim hash As New Dictionary(Of String, String)
            Dim dbList_data As New List(Of Dictionary(Of String, String))
            For Each row As Dictionary(Of String, String) In dbList
                dbList_data.Add(New Dictionary(Of String, String)(row))
            Next
            For Each row As Dictionary(Of String, String) In dbList_data
                listCounter += 1
                rowMsg = ""

                '項目ごとの入力チェック
                hash.Clear()
                For Each key As String In row.Keys
                    dataMsg = ""
                    ' The column rules below assign dataMsg instead of appending to it, so a
                    ' failing rule replaces any message from checkDataCommon.
                    dataMsg = checkDataCommon(row(key), key, dbTable)

                    Select Case key
                        Case AutoInsert.sOrgaID
                            ' Unlike the delete check, this message includes the expected
                            ' organization ID.
                            If Not (row(key).ToLower().Equals(dc_loginADM(key).ToLower())) Then
                                dataMsg = "%DataCheck_Msg_Err005%(" & dc_loginADM(key) & ")"

                            End If

                        Case AutoInsert.lNo
                            ' Empty and non-numeric values pass this case, and a numeric value
                            ' below 1 gives Err024. Numeric text is compared as a Double, so a
                            ' value such as 1.5 or one beyond the Int32 range does not throw
                            ' here.
                            If row(key).Equals("") Then
                            ElseIf Not IsNumeric(row(key)) Then

                            ElseIf CDbl(row(key)) < 1 Then
                                dataMsg = "%DataCheck_Msg_Err024%"
                            End If

                        Case AutoInsert.lMode
                            ' An empty value passes. Non-numeric text, or a number other than 1, 2
                            ' or 3, gives Err112: "4" fails and "2" passes.
                            If row(key).Equals("") Then
                            ElseIf Not IsNumeric(row(key)) Then
                                dataMsg = "%DataCheck_Msg_Err112%"
                            Else
                                ' The string value is compared with numeric cases, so VB converts
                                ' it to a number for each comparison.
                                Select Case clsCommon.DBNull2String(row(key))
                                    Case 1
                                    Case 2
                                    Case 3
                                    Case Else
                                        dataMsg = "%DataCheck_Msg_Err112%"
                                End Select
                            End If

                        Case AutoInsert.sBeforeConvert
                            ' Each before and after conversion column is checked against its
                            ' paired name column by checkpattern.
                            If checkpattern(row, AutoInsert.sDBName, AutoInsert.sBeforeConvert) = False Then
                                dataMsg = "%DataCheck_Msg_Err143%"
                            End If
                        Case AutoInsert.sBeforeConvert2
                            If checkpattern(row, AutoInsert.sDBName2, AutoInsert.sBeforeConvert2) = False Then
                                dataMsg = "%DataCheck_Msg_Err143%"
                            End If
                        Case AutoInsert.sBeforeConvert3
                            If checkpattern(row, AutoInsert.sDBName3, AutoInsert.sBeforeConvert3) = False Then
                                dataMsg = "%DataCheck_Msg_Err143%"
                            End If

                        Case AutoInsert.sAfterConvert
                            If checkpattern(row, AutoInsert.sUpdateDBName, AutoInsert.sAfterConvert) = False Then
                                dataMsg = "%DataCheck_Msg_Err143%"
                            End If
                        Case AutoInsert.sAfterConvert2
                            If checkpattern(row, AutoInsert.sUpdateDBName2, AutoInsert.sAfterConvert2) = False Then
                                dataMsg = "%DataCheck_Msg_Err143%"
                            End If
                        Case AutoInsert.sAfterConvert3
                            If checkpattern(row, AutoInsert.sUpdateDBName3, AutoInsert.sAfterConvert3) = False Then
                                dataMsg = "%DataCheck_Msg_Err143%"
                            End If
                        Case Else


                    End Select
                    If Not (dataMsg.Equals("")) Then
                        rowMsg = rowMsg & vbCrLf
                        ' The value is HTML-encoded before the comma conversion, so input text
                        ' appears in the message as literal text.
                        rowMsg = rowMsg & clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(dataMsg) & vbCrLf
                        rowMsg = rowMsg & clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                        rowMsg = rowMsg & clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(AutoInsert.tableName, key) & vbCrLf
                        rowMsg = rowMsg & clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(key))) & vbCrLf

                    End If
                Next

                If (rowMsg.Length > 0) Then
                    ' Row numbers are one-based: the third row gives "3" followed by the
                    ' row-number token.
                    ErrMSG = ErrMSG & listCounter.ToString() & "%DataCheck_str_RowNum%" & rowMsg
                    ret = False
                Else
                    iLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)

                End If
            Next

            'エラーメッセージ格納がある場合
            If ErrMSG.Count > 0 Then
                ' ErrMSG.Count counts characters, so any non-empty text fails the check, including
                ' text passed in by the caller.
                ret = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)

                Exit Function
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ret = False
        End Try

        Return ret

    End Function
    ''' <summary>
    ''' Returns False only when the name column holds exactly "lPatternID" and the paired conversion
    ''' column is empty or not numeric; any other name value passes. With sDBName "lPatternID", a
    ''' sBeforeConvert of "abc" fails and "12" passes. A row without the name column throws, and the
    ''' caller's Catch reports the exception.
    ''' </summary>
    Private Function checkpattern(ByRef row As Dictionary(Of String, String), column As String, convert As String) As Boolean
        Dim result As Boolean = True
        If row(column).Equals("lPatternID") Then
            If row(convert) = "" Then
                result = False
            ElseIf Not IsNumeric(row(convert)) Then
                result = False
            End If
        End If

        Return result
    End Function
End Class
