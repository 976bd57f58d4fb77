''' <summary>
''' Validates imported rows, each a dictionary from column name to string value, before they are
''' registered into or deleted from the tblProductPTM table. Failing rows add their error text to
''' ErrMSG and make the method return False. registerDataChecklist checks each column against the
''' logged-in organisation in dc_loginADM, against row counts in tblProduct, and against the PTM
''' rows loaded once before the loop; it may also rewrite the organisation value in the caller's
''' dbList. deleteDataCheck first requires every table key column to pass isString_NarrowOnly, then
''' removes failing rows from dbList and returns them as separated text in ErrCsv. Both methods
''' report through the shared clsImportLog instance, and both turn any exception into a single
''' ErrMSG and a False result.
''' </summary>
Public Class DataCheck_ProductPTM : Inherits DataCheck_base

    ''' <summary>
    ''' Protected, so instances come only from this class or a class derived from it.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Starts as True and becomes False when any row produces error text or an exception is caught.
    ''' ErrMSG is appended to, not reset, so text already in it when the method is called also leads
    ''' to a False result at the end.
    ''' </summary>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), _
                       ByRef ErrMSG As String, _
                       ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean

        clsLog.info("registerDataChecklist start")

        registerDataChecklist = True

        Dim importLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim colmnErrMsg As String = ""
            Dim rowErrMsg As String = ""

            Dim rowCount = 0 '検証行数=0行目
            Dim masterTableCount As Integer = 0  'マスタの行数=0行目

            Dim ptmTable As New clsDataTable(PTM.tableName, DBConnection) '印刷種別マスタテーブル
            Dim productPTMTable As New clsDataTable(tblProductPTM.tableName, DBConnection)

            Dim dataClearCount = 0 'データクリアリング用カウント

            'チェック用にリストを複製
            Dim checkList As New List(Of Dictionary(Of String, String))
            ' The loops below run over these copies, while setOrgaIDFromDatabaseValue receives
            ' dbList itself with a row index. This keeps the dictionaries being enumerated
            ' separate from the ones that may be changed.
            For Each srcRow As Dictionary(Of String, String) In dbList
                checkList.Add(New Dictionary(Of String, String)(srcRow))
            Next

            '検索条件を指定
            Dim strWhere As String = tblProductPTM.sOrgaID & " ='" & Replace(dc_loginADM(ADM.sOrgaID), "'", "''") & "'"

            ' Loads this organisation's PTM rows once; the lID checks further down scan this
            ' in-memory table instead of querying the database per row.
            ptmTable.DBSelect(strWhere)
            masterTableCount = ptmTable.TableValue.Rows.Count

            '入力値チェック開始
            For Each row As Dictionary(Of String, String) In checkList
                rowCount += 1
                rowErrMsg = ""

                ' colmnErrMsg is first set from checkDataCommon, and a Select Case branch below
                ' can overwrite it, so only the last error found for a column is reported.
                For Each Key In row.Keys

                    colmnErrMsg = ""

                    'カラム名の英数字制限チェック
                    colmnErrMsg = checkDataCommon(row(Key), Key, productPTMTable)

                    Select Case Key
                        Case tblProductPTM.sOrgaID
                            ' Compares case-insensitively, so "abc" matches a login value of
                            ' "ABC". On a match, rowCount - 1 is the zero-based position of this
                            ' row in dbList, because rowCount was already incremented for this
                            ' row.
                            If Not (row(Key).ToLower.Equals(dc_loginADM(Key).ToLower)) Then '大文字と小文字を同一視してチェック
                                colmnErrMsg = "%DataCheck_Msg_Err005%(" & dc_loginADM(Key) & ")"
                            Else
                                setOrgaIDFromDatabaseValue(dbList, rowCount - 1, Key)
                            End If
                            Exit Select

                        Case tblProductPTM.sProductCode
                            '空欄であればエラーとしない
                            If row(Key).Equals("") Then
                            Else
                                'String全体チェック
                                If Not (clsCommon.isString_Hankaku(row(Key))) Then
                                    ' The ElseIf chain stops at the first failing rule, so a code
                                    ' with both a space and a comma reports only Err015.
                                    colmnErrMsg = "%DataCheck_Msg_Err016%"
                                    '連続記号チェック
                                ElseIf (clsCommon.isInStr_Semicolon(row(Key))) Then

                                    colmnErrMsg = "%DataCheck_Msg_Err004%"

                                ElseIf (clsCommon.isInStr_Space(row(Key))) Then

                                    colmnErrMsg = "%DataCheck_Msg_Err015%"

                                ElseIf (clsCommon.isInStr_Comma(row(Key))) Then

                                    colmnErrMsg = "%DataCheck_Msg_Err104%"


                                End If
                            End If

                            ' The tblProduct lookup runs even when the code is blank or failed a
                            ' format rule. If no row matches the organisation and code pair,
                            ' Err124 replaces any earlier message. row(tblProduct.sOrgaID) throws
                            ' KeyNotFoundException if the row has no such key, which ends the
                            ' whole check in the Catch block.
                            Dim productTable As New clsDataTable(tblProduct.tableName, DBConnection)

                            Dim strCondWhere As New Dictionary(Of String, String)
                            strCondWhere.Add(tblProduct.sOrgaID, row(tblProduct.sOrgaID))
                            strCondWhere.Add(tblProduct.sProductCode, row(tblProduct.sProductCode))

                            Dim iCount As Integer = productTable.DBSelectCount(productTable.createWhere _
                                                                                              (strCondWhere))
                            If iCount = 0 Then
                                colmnErrMsg = "%DataCheck_Msg_Err124%"
                            End If

                        Case tblProductPTM.lPrintSide
                            '空欄であればエラーとしない
                            If row(Key).Equals("") Then
                            Else
                                '数値チェック
                                If Not IsNumeric(row(Key)) Or (Not Val(row(Key)) = 0) And (Not Val(row(Key)) = 1) Then
                                    colmnErrMsg = "%DataCheck_Msg_Err067%"
                                End If
                            End If


                        Case tblProductPTM.lID
                            '新規登録の際は空欄の場合もあるので、空欄はエラーとしない
                            If row(Key).Equals("") Then
                                ' A blank or non-numeric ID skips the PTM lookup and goes straight
                                ' to reporting whatever checkDataCommon returned.
                                GoTo NEXT_COLUMN
                            Else
                                If Not IsNumeric(row(Key)) Then
                                    GoTo NEXT_COLUMN
                                Else
                                    '一覧にnIDがあるか確認する。
                                    Dim fIsPtm As Boolean = False
                                    Dim fIsPrintValid As Boolean = False
                                    For Each ptmrow As DataRow In ptmTable.TableValue.Rows
                                        ' Integer.Parse throws for values that IsNumeric accepts
                                        ' but that are not integers, such as "1.5". The Catch
                                        ' block then replaces ErrMSG with the exception message.
                                        If ptmrow(PTM.lID).Equals(Integer.Parse(row(Key))) Then
                                            fIsPtm = True

                                            clsLog.Debug("patternID : " & ptmrow(PTM.lID).ToString & " : 刷面 : " & ptmrow(PTM.iSide).ToString)
                                            clsLog.Debug("商品印刷種別 : " & IIf(row(tblProductPTM.lPrintSide).Equals("0"), "片面", "両面"))
                                            clsLog.Debug("ptmrow(PTM.iSide).Equals(1) And row(tblProductPTM.lPrintSide).Equals(""1"") : " & (ptmrow(PTM.iSide).Equals(1) And row(tblProductPTM.lPrintSide).Equals("1")).ToString)
                                            clsLog.Debug("ptmrow(PTM.iSide).Equals(0) : " & (ptmrow(PTM.iSide).Equals(0)).ToString)
                                            ' A PTM row with iSide "0" accepts any lPrintSide,
                                            ' while iSide "1" accepts only lPrintSide "1". For
                                            ' example, iSide 1 with lPrintSide "0" leaves
                                            ' fIsPrintValid False and yields Err063.
                                            If ((ptmrow(PTM.iSide).ToString.Equals("1")) And (row(tblProductPTM.lPrintSide).Equals("1"))) _
                                                    Or ptmrow(PTM.iSide).ToString.Equals("0") Then
                                                fIsPrintValid = True
                                            End If

                                            Exit For
                                        End If
                                    Next
                                    ' Err062 means no PTM row for this organisation has the ID;
                                    ' Err063 means the ID exists but the print side does not fit.
                                    If Not fIsPtm Then
                                        colmnErrMsg = "%DataCheck_Msg_Err062%"
                                    ElseIf fIsPtm And Not fIsPrintValid Then
                                        colmnErrMsg = "%DataCheck_Msg_Err063%"
                                    End If
                                End If
                            End If

                    End Select
NEXT_COLUMN:
                    ' Each failing column adds a block of four lines: the message, the column
                    ' name, its logical name and the value. The key and the value are
                    ' HTML-encoded, and commas in the message and the value go through
                    ' convertCommaToHtmlString.
                    If Not (colmnErrMsg.Equals("")) Then
                        rowErrMsg &= vbCrLf
                        rowErrMsg &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(colmnErrMsg) & vbCrLf
                        rowErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & System.Web.HttpUtility.HtmlEncode(Key) & vbCrLf
                        rowErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(tblProductPTM.tableName, Key) & vbCrLf
                        rowErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(Key))) & vbCrLf

                    End If
                Next

                ' Error blocks are prefixed with the one-based row number, for example
                ' "3%DataCheck_str_RowNum%" for the third row. A row without errors logs a
                ' progress entry instead.
                If rowErrMsg.Length > 0 Then
                    ErrMSG &= rowCount.ToString & "%DataCheck_str_RowNum%" & rowErrMsg
                    registerDataChecklist = False
                Else
                    importLog.importLog("%ImportLog_msg_DataCheck002%", clsCommon.ImportStatus.import_Progress, True)
                    clsLog.Debug("ImportDataのチェックを行っています。")
                End If


            Next

            '入力値チェック終了

            If ErrMSG.Count > 0 Then
                registerDataChecklist = False
                clsLog.Err("ErrMSG = " & ErrMSG)
                importLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error)
                Exit Try
            End If

        Catch ex As Exception
            ' ErrMSG is replaced with the exception message, discarding the row errors collected
            ' before the exception.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            importLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error)
            registerDataChecklist = False
        Finally
            clsLog.info("registerDataChecklist end")
        End Try

    End Function

    ''' <summary>
    ''' No page condition is produced for this table.
    ''' </summary>
    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns True only if dbList is non-empty and no row produces error text. Failing rows are
    ''' removed from dbList and returned as separated text in ErrCsv.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), _
                ByRef ErrMSG As String, ByRef ErrCsv As String, _
                ByRef DBConnection As clsDBConnection) As Boolean

        clsLog.info("deleteDataCheck start")

        deleteDataCheck = True

        Dim importLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        importLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始")

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            ' An empty list fails with Err001 before any row is checked, and this error is not
            ' written to the import log.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                deleteDataCheck = False
                Exit Try
            End If

            Dim colmnErrMsg As String = ""
            Dim rowErrMsg As String = ""

            '検証行数
            Dim rowCount = 0
            Dim checkList As New List(Of Dictionary(Of String, String))
            For Each srcRow As Dictionary(Of String, String) In dbList
                checkList.Add(New Dictionary(Of String, String)(srcRow))
            Next
            ' productPTMList collects copies of the failing rows for ErrCsv, and listError stores
            ' their zero-based indexes for removal from dbList.
            Dim productPTMList As New List(Of Dictionary(Of String, String))
            Dim listError As New List(Of Integer)
            Dim productPTMTable As New clsDataTable(tblProductPTM.tableName, DBConnection)

            For Each row As Dictionary(Of String, String) In checkList
                rowCount += 1
                rowErrMsg = ""

                ' The key-column check runs again for every column of the row. The first key value
                ' that fails isString_NarrowOnly aborts the whole method, leaving dbList unchanged
                ' and ErrCsv unset.
                For Each Key In row.Keys

                    '必須項目チェック

                    For Each KeyWord In productPTMTable.GetTableKey

                        If Not clsCommon.isString_NarrowOnly(row(KeyWord)) Then
                            ErrMSG &= "%DataCheck_Msg_Err002_0%" & KeyWord & "%DataCheck_Msg_Err002_1%"
                            deleteDataCheck = False
                            Exit Try
                        End If
                    Next

                    colmnErrMsg = ""

                    ' This semicolon check covers every column, so a semicolon in sProductCode is
                    ' reported twice: once here with a tab and once in its branch below.
                    If clsCommon.isInStr_Semicolon(row(Key).ToString) Then
                        colmnErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    Select Case Key
                        Case tblProductPTM.sOrgaID
                            If Not (row(Key).ToLower.Equals(dc_loginADM(Key).ToLower)) Then '大文字と小文字を同一視してチェック
                                colmnErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If
                            Exit Select

                        ' Unlike the register path, every failing rule adds its message. A
                        ' 17-character code gets Err017, and a blank code gets Err006 in addition
                        ' to any other messages.
                        Case tblProductPTM.sProductCode
                            If row(Key).Equals("") Then
                                colmnErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If

                            'String全体チェック
                            If Not (clsCommon.isString_Hankaku(row(Key))) Then
                                colmnErrMsg &= "%DataCheck_Msg_Err016%" & vbCrLf
                            End If
                            If clsCommon.isInStr_Semicolon(row(Key)) Then
                                colmnErrMsg &= "%DataCheck_Msg_Err004%" & vbCrLf
                            End If
                            If clsCommon.isInStr_Space(row(Key)) Then
                                colmnErrMsg &= "%DataCheck_Msg_Err015%" & vbCrLf

                                deleteDataCheck = False
                            End If

                            If row(Key).Length > 16 Then
                                colmnErrMsg &= "%DataCheck_Msg_Err017%" & vbCrLf
                            End If

                        Case tblProductPTM.lPrintSide
                            If row(Key).Equals("") Then
                                colmnErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If
                        Case tblProductPTM.lID
                            If row(Key).Equals("") Then
                                colmnErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If

                    End Select

                    If Not (colmnErrMsg.Equals("")) Then
                        rowErrMsg &= vbCrLf
                        rowErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(Key) & vbCrLf
                        rowErrMsg &= colmnErrMsg
                    End If

                Next
                ' Progress is logged for every row, whether or not it failed.
                importLog.importLog("%ImportLog_msg_DataCheck003%", clsCommon.ImportStatus.import_Progress, True)
                clsLog.Debug("DelImportDataのチェックを行っています。")
                If rowErrMsg.Length > 0 Then
                    ErrMSG &= rowCount.ToString & "%DataCheck_str_RowNum%" & rowErrMsg
                    productPTMList.Add(New Dictionary(Of String, String)(row))
                    ' rowCount - 1 converts the one-based counter to the row's position in dbList.
                    listError.Add(rowCount - 1)
                End If
            Next

            If ErrMSG.Length > 0 Then
                deleteDataCheck = False

                'エラーの行を削除
                listError.Sort()
                listError.Reverse()

                For Each index As Integer In listError
                    dbList.RemoveAt(index)
                Next

                'エラー行を出力
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(productPTMList, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR))
                clsLog.Err("ErrMSG = " & ErrMSG)
                importLog.importLog(ErrMSG, 0, False)

                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' Replaces ErrMSG with the exception message, discarding earlier row errors, while
            ' ErrCsv and dbList keep whatever state they had reached.
            ErrMSG = ex.Message
            importLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error)
            deleteDataCheck = False
        Finally
            clsLog.info("deleteDataCheck end")
        End Try

    End Function

End Class
