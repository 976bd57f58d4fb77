' Validates price-table CSV rows before an import or a delete-import. The import check copies the
' rows and runs the base class's common column check on each column. It then compares the
' organisation with the logged-in one, tests product-code format and price range, and looks up the
' product and box count in other tables. The delete check tests key columns, format and ranges,
' then removes failing rows from the caller's list and returns them as CSV. Both checks append %…%
' message keys per row to ErrMSG, report through the shared clsImportLog singleton, and return
' False when any message exists.
Option Explicit On
Option Strict Off
Imports System.Web

''' <summary>
''' 価格テーブルに対するデータチェックを行うクラス
''' </summary>
Public Class DataCheck_PriceTable

    Inherits DataCheck_base

    ' clsImportLog.importLog の state
    Private Const TYPE_INFORMATION As Integer = clsCommon.ImportStatus.import_Progress
    ''' <summary>
    ''' These two importLog states are the only ones this class passes to importLog.
    ''' </summary>
    Private Const TYPE_ERR_DETAIL As Integer = clsCommon.ImportStatus.import_Error

    ' シングルトンにするために、コンストラクタをprotectedに示す
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' [CSV取込] ImportData に対する CSVデータの妥当性をチェックする
    ''' </summary>
    ''' <param name="dbList">ImportData</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <returns>チェックにOKならtrue</returns>
    Public Overrides Function registerDataChecklist(
                    ByRef dbList As List(Of Dictionary(Of String, String)),
                    ByRef ErrMSG As String,
                    ByRef DBConnection As clsDBConnection,
                    ByRef cKey As clsCipher_Decording
                   ) As Boolean

        clsLog.info("registerDataChecklist start")
        Dim rtn As Boolean = True

        ' One shared import log receives a progress entry for each passing row and the collected
        ' errors at the end.
        Dim importLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim Err_str As String = ""
            Dim StrOneRowErrLog As String = ""
            Dim iRowNum As Integer = 0
            Dim RowNum As Integer = 0
            Dim dtADM As New clsDataTable(OGM.tableName, DBConnection)
            ' The price-table handle is passed to checkDataCommon for every column.
            Dim dtBNK As New clsDataTable(tblPriceTable.tableName, DBConnection)

            Dim cnt As Integer = 0

            ' The loop reads a copy of each row because setOrgaIDFromDatabaseValue writes into
            ' dbList's rows while the keys are being enumerated.
            Dim dbList_temp As New List(Of Dictionary(Of String, String))

            For Each row As Dictionary(Of String, String) In dbList
                dbList_temp.Add(New Dictionary(Of String, String)(row))
            Next

            ' 入力チェック
            Dim sWhere As String = "sOrgaID='" & Replace(dc_loginADM(ADM.sOrgaID), "'", "''") & "'"

            dtADM.DBSelect(sWhere)

            For Each row As Dictionary(Of String, String) In dbList_temp
                ' iRowNum is 1-based for messages, and iRowNum - 1 is the row's index in dbList.
                iRowNum += 1

                StrOneRowErrLog = ""
                For Each key As String In row.Keys
                    Err_str = ""

                    ' The common result stands unless a column case below assigns a new message,
                    ' so each column reports at most one error.
                    Err_str = checkDataCommon(row(key), key, dtBNK)

                    Select Case key
                        Case tblPriceTable.sOrgaID
                            ' 組織ID
                            If Not row(key).ToLower.Equals(dc_loginADM(key).ToLower) Then
                                Err_str = "%DataCheck_Msg_Err005%(" & dc_loginADM(key) & ")"
                            Else
                                ' DB上にある値をセットする。
                                setOrgaIDFromDatabaseValue(dbList, iRowNum - 1, key)
                            End If

                        Case tblPriceTable.sProductCode
                            ' 商品コード
                            If row(key).Equals("") Then

                            ElseIf Not clsCommon.isString_Hankaku(row(key)) Then
                                Err_str = "%DataCheck_Msg_Err016%"
                            ElseIf clsCommon.isInStr_Semicolon(row(key)) Then
                                Err_str = "%DataCheck_Msg_Err004%"
                            ElseIf clsCommon.isInStr_Space(row(key)) Then
                                Err_str = "%DataCheck_Msg_Err015%"
                            ElseIf clsCommon.isInStr_Comma(row(key)) Then
                                Err_str = "%DataCheck_Msg_Err104%"
                            End If


                            Dim dtPrd As New clsDataTable(tblProduct.tableName, DBConnection)
                            Dim dic As New Dictionary(Of String, String)

                            ' The lookup reads the organisation and code from the row under the
                            ' product table's column names, and a missing key throws into the
                            ' Catch below.
                            dic.Add(tblProduct.sOrgaID, row(tblProduct.sOrgaID))
                            dic.Add(tblProduct.sProductCode, row(tblProduct.sProductCode))
                            Dim cntPrd As Integer = dtPrd.DBSelectCount(dtPrd.createWhere(dic))

                            ' A product that is not found replaces any format message set above.
                            If cntPrd = 0 Then
                                Err_str = "%DataCheck_Msg_Err124%"
                            End If


                        Case tblPriceTable.lHakoNum
                            ' 箱数
                            Dim dtHakoNum As New clsDataTable(KGM.tableName, DBConnection)
                            Dim dic As New Dictionary(Of String, String)

                            dic.Add(KGM.sOrgaID, row(KGM.sOrgaID))
                            dic.Add(KGM.lHakoNum, row(KGM.lHakoNum))
                            ' The box count is accepted only if a row with the same organisation
                            ' and box count exists in the KGM table.
                            Dim cntHakoNum As Integer = dtHakoNum.DBSelectCount(dtHakoNum.createWhere(dic))

                            If cntHakoNum = 0 Then
                                Err_str = "%DataCheck_Msg_Err125%"
                            End If

                        Case tblPriceTable.lPrice
                            ' 販売価格
                            If row(key).Equals("") Then
                                ' An empty price is reported here, and only non-empty text is
                                ' parsed.
                                Err_str = "%DataCheck_Msg_Err006%"
                            Else
                                ' Text that does not parse as Long is reported as a row
                                ' error. Leading zeros are dropped before the length test, so
                                ' "0000000001" passes. "1000000000" (10 digits) fails, and so
                                ' does "-123456789", because the sign makes it 10 characters.
                                Dim iPrice As Long = 0
                                If Not Long.TryParse(row(tblPriceTable.lPrice), iPrice) Then
                                    Err_str = "%DataCheck_Msg_Err009%"
                                Else
                                    Dim sPrice As String = iPrice.ToString()
                                    If sPrice.Length > 9 Then
                                        Err_str = "%DataCheck_Msg_Err126%"
                                    End If
                                End If
                            End If

                    End Select

                    ' Each failing column adds a block of the message, the physical column name,
                    ' the logical name and the HTML-encoded value, with commas converted for HTML
                    ' display.
                    If Not Err_str.Equals("") Then
                        StrOneRowErrLog &= vbCrLf
                        StrOneRowErrLog &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(Err_str) & vbCrLf
                        StrOneRowErrLog &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                        StrOneRowErrLog &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("tblPriceTable", key) & vbCrLf
                        StrOneRowErrLog &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(row(key))) & vbCrLf
                    End If
                Next

                If StrOneRowErrLog.Length > 0 Then
                    ' The block is prefixed with the row number, for example
                    ' "3%DataCheck_str_RowNum%" for the third row.
                    ErrMSG &= iRowNum.ToString() & "%DataCheck_str_RowNum%" & StrOneRowErrLog

                    rtn = False
                Else
                    importLog.importLog("%ImportLog_msg_DataCheck002%", TYPE_INFORMATION)
                    clsLog.Debug("ImportDataのチェックを行っています。")
                End If
            Next

            ' Count is the character count of ErrMSG, so text the caller passed in also makes the
            ' result False.
            If ErrMSG.Count > 0 Then
                rtn = False
                clsLog.Err("ErrMSG = " & ErrMSG)
                ' The whole collected message is written to the log once, after all rows.
                importLog.importLog(ErrMSG, TYPE_ERR_DETAIL, False)
                Exit Try
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' Any exception, such as a missing column key or a database failure, replaces the
            ' collected row messages with the exception text.
            ErrMSG = ex.Message
            importLog.importLog(ErrMSG, TYPE_ERR_DETAIL, False)
            rtn = False
        Finally
            clsLog.info("registerDataChecklist end")
        End Try
        Return rtn
    End Function


    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        ' No WHERE text is produced for paging.
        Return ""
    End Function

    ''' <summary>
    ''' [CSV削除取込] DelImportData に対する CSVデータの妥当性をチェックする
    ''' </summary>
    ''' <param name="dbList">ImportData</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <returns>チェックにOKならtrue</returns>
    Public Overrides Function deleteDataCheck(
                         ByRef dbList As List(Of Dictionary(Of String, String)),
                         ByRef ErrMSG As String,
                         ByRef ErrCsv As String,
                         ByRef DBConnection As clsDBConnection
                        ) As Boolean

        clsLog.info("deleteDataCheck start")
        Dim rtn As Boolean = True

        Dim importLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        ' The start of the delete check is logged before any row is read.
        importLog.importLog("%ImportLog_msg_DataCheck001%", TYPE_INFORMATION, False)
        clsLog.Debug("deleteDataChek開始")

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            ' For an empty list, Exit Try skips the final ErrMSG test, so the result is set
            ' to False here with the message set.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                rtn = False
                Exit Try
            End If

            Dim Err_str As String = ""
            Dim StrOneRowErrLog As String = ""
            Dim iRowNum As Integer = 0

            ' Rows are checked from a copy so that failing rows can later be removed from dbList
            ' by index.
            Dim dbList_tmp = New List(Of Dictionary(Of String, String))
            For Each row As Dictionary(Of String, String) In dbList
                dbList_tmp.Add(New Dictionary(Of String, String)(row))
            Next

            Dim dbList_Err As New List(Of Dictionary(Of String, String))
            Dim dbList_ErrIndex As New List(Of Integer)

            Dim dt As New clsDataTable(tblPriceTable.tableName, DBConnection)

            For Each row As Dictionary(Of String, String) In dbList_tmp
                ' Every key column must pass isString_NarrowOnly. The first failure ends the whole
                ' check before any row is removed or ErrCsv is set.
                For Each key As String In dt.GetTableKey()
                    If Not clsCommon.isString_NarrowOnly(row(key)) Then
                        ErrMSG &= "%DataCheck_Msg_Err002_0%" & key & "%DataCheck_Msg_Err002_1%"
                        rtn = False
                        Exit Try
                    End If
                Next

                ' The count is taken after the key test, so iRowNum - 1 matches the row's position
                ' in dbList.
                iRowNum += 1

                StrOneRowErrLog = ""
                For Each key As String In row.Keys
                    Err_str = ""

                    '区切り文字が含まれる場合
                    If clsCommon.isInStr_Semicolon(row(key).ToString) Then
                        Err_str &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    ' Messages for a column accumulate here, so a product code "A B;" collects
                    ' both the semicolon and the space errors.
                    Select Case key
                        Case tblPriceTable.sOrgaID
                            ' The organisation must match the login one, with case ignored, as in
                            ' the import check.
                            If Not row(key).ToLower.Equals(dc_loginADM(key).ToLower) Then
                                Err_str &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If
                        Case tblPriceTable.sProductCode
                            If row(key).Equals("") Then
                                Err_str &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If

                            If Not clsCommon.isString_Hankaku(row(key)) Then
                                Err_str &= "%DataCheck_Msg_Err016%" & vbCrLf
                            End If

                            ' These three checks write into the row log, so the row is added
                            ' to the error list and removed from dbList. For example, a
                            ' 17-character code is removed.
                            If clsCommon.isInStr_Semicolon(row(key)) Then
                                Err_str &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                            End If
                            If clsCommon.isInStr_Space(row(key)) Then
                                Err_str &= clsCommon.gTab(1) & "%DataCheck_Msg_Err015%" & vbCrLf
                                rtn = False
                            End If

                            If row(key).Length > 16 Then
                                Err_str &= clsCommon.gTab(1) & "%DataCheck_Msg_Err017%" & vbCrLf
                            End If

                        Case tblPriceTable.lHakoNum
                            ' Under Option Strict Off, Int converts the trimmed text to a number
                            ' and drops the fraction, so "3000000000" is above Integer.MaxValue
                            ' and is reported.
                            If Not clsCommon.isString_Numeric(row(key)) Then
                                Err_str &= "%DataCheck_Msg_Err009%" & vbCrLf
                            ElseIf Int(Trim(row(key))) < Integer.MinValue _
                               Or Int(Trim(row(key))) > Integer.MaxValue Then
                                Err_str &= "%DataCheck_Msg_Err058%" & vbCrLf
                            End If
                        Case Else
                    End Select

                    ' The block starts with the HTML-encoded column name, and the column's
                    ' indented messages follow it.
                    If Not Err_str.Equals("") Then
                        StrOneRowErrLog &= vbCrLf
                        StrOneRowErrLog &= clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(key) & vbCrLf
                        StrOneRowErrLog &= Err_str
                    End If
                Next

                ' A progress entry is logged for every row checked, whether it passes or fails.
                importLog.importLog("%ImportLog_msg_DataCheck003%", TYPE_INFORMATION)
                clsLog.Debug("DelImportDataのチェックを行っています。")
                If StrOneRowErrLog.Length > 0 Then
                    ErrMSG &= iRowNum.ToString() & "%DataCheck_str_RowNum%" & StrOneRowErrLog

                    ' A copy of the failing row and its 0-based index are kept, so the row can be
                    ' exported and removed.
                    dbList_Err.Add(New Dictionary(Of String, String)(row))
                    dbList_ErrIndex.Add(iRowNum - 1)
                End If

            Next

            ' The test also counts text the caller passed in.
            If ErrMSG.Length > 0 Then
                rtn = False

                ' Indices are removed from the highest down, so earlier removals do not shift
                ' later ones: failures at 1 and 3 remove index 3, then index 1.
                dbList_ErrIndex.Sort()
                dbList_ErrIndex.Reverse()
                ' エラー行を対象データから削除
                For Each iErrIndex In dbList_ErrIndex
                    dbList.RemoveAt(iErrIndex)
                Next

                ' The failing rows are written as CSV with the configured separator and returned
                ' in ErrCsv.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(dbList_Err, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR))

                clsLog.Err("ErrMSG = " & ErrMSG)
                ' Row errors in the delete check are logged with the information state.
                importLog.importLog(ErrMSG, TYPE_INFORMATION, False)
                Exit Try
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' An exception replaces the collected messages, and any rows already removed from
            ' dbList stay removed.
            ErrMSG = ex.Message
            importLog.importLog(ErrMSG, TYPE_ERR_DETAIL, False)
            rtn = False
        Finally
            clsLog.info("deleteDataCheck end")
        End Try
        Return rtn
    End Function
End Class
