' Validates rows of "QuotationTable" data before they are registered or deleted, and builds the
' search and ordering text used to page through that table. registerDataChecklist and
' deleteDataCheck walk each row's fields and gather localized message keys into a block for that
' row. Each failing row's block is appended to the caller's ErrMSG. deleteDataCheck also removes
' failing rows from the caller's list and exports them as CSV text. checkAllData merges incoming
' rows with the stored rows of the logged-in organization, derives each row's lLevel from its
' lParentID chain, and reports rows whose chain never resolves. The checks and the query text read
' login values held by the base class (dc_loginADM, dc_loginOGM).
Imports System.Web

''' <summary>
''' Overrides the hooks of DataCheck_base for this table; search values come through the base
''' class's default indexer Me(name), and organization checks compare against dc_loginADM.
''' </summary>
Public Class DataCheck_Quotation
    Inherits DataCheck_base
    '***************************************************************
    '* 機能  : データチェック処理
    '*
    '* 機能説明   : データチェックを行いエラーがある場合は、読み飛ばす
    '*
    '* 戻り値     : エラーがない場合TRUE
    '*
    '* 備考       : 
    '*
    '***************************************************************
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Returns True only when no row yields a message, ErrMSG is empty at the end, and nothing
    ''' throws. ErrMSG is appended to, not reset, and the final test counts its characters, so text
    ''' already in ErrMSG on entry also makes the result False and is written to the import log.
    ''' Failing rows are not removed; every row is checked, so one call reports all problems.
    ''' </summary>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        '戻り値
        registerDataChecklist = True

        clsLog.info("registerDataChecklist start")

        'インポートログ
        Dim importLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        ' An exception anywhere in the loops ends in the Catch below. One example is a row without
        ' an iSide key when sPatternID is checked. The Catch replaces everything gathered in
        ' ErrMSG with the exception message.
        Try

            'データチェック処理でエラーが見つかった場合等にコメントがセットされるString変数
            Dim comment As String = ""
            Dim commentALL As String = ""

            'ImportDataリスト中行カウンタ
            Dim RowCnt As Integer = 0

            'データテーブル
            Dim workDataTable As New clsDataTable("QuotationTable", DBConnection)

            Dim errCount As Integer = 0

            '***************
            '* レコード単位
            '***************
            '****************
            '* 列単位(項目単位)
            '****************

            Dim wDBList As New List(Of Dictionary(Of String, String))

            ' Rows are checked on copies, while setOrgaIDFromDatabaseValue receives the caller's
            ' dbList and a row index, so whatever it writes lands in the caller's row without
            ' touching the dictionary whose keys this loop enumerates.
            For Each tmpList As Dictionary(Of String, String) In dbList
                wDBList.Add(New Dictionary(Of String, String)(tmpList))
            Next

            ' RowCnt is 1-based for the row numbers shown in messages; RowCnt - 1 indexes dbList,
            ' which lines up because wDBList holds copies in the same order.
            For Each tImportData As Dictionary(Of String, String) In wDBList
                '行数カウント
                RowCnt = RowCnt + 1
                ' commentALL collects the error blocks of the current row only, so one row's
                ' errors are never reported under the next row's number.
                commentALL = ""

                '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                '(1)キー項目以外で必須項目のデータに文字が入っているか？
                '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

                '******************************
                '* チェック必須項目をデータチェック
                '******************************
                '**************************************
                '* データベース項目名でforeachで回す
                '* ImportDataにはデータベース項目名で列がある
                '**************************************
                For Each slogicalName As String In tImportData.Keys

                    ' checkDataCommon supplies the generic check first. The cases below that
                    ' assign comment with "=" replace both that text and the '|' message, so for
                    ' those fields a failing specific rule is the only one reported. When the
                    ' specific rule passes, the earlier text stays.
                    comment = ""

                    '共通関数コールし、データチェックを行う
                    comment = Me.checkDataCommon(tImportData(slogicalName), slogicalName, workDataTable)

                    '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                    '(2)|文字使用チェック
                    '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                    If slogicalName <> "sPatternID" Then
                        ' sPatternID is exempt because it holds several IDs joined by '|', which
                        ' the sPatternID case splits apart.
                        If tImportData(slogicalName).Contains("|") = True Then
                            comment &= "%Common_Msg_alert013%" & vbCrLf
                        End If
                    End If

                    '****************************************
                    '* 組織ID
                    '****************************************
                    Select Case slogicalName
                        Case "sOrgaID"
                            ' The organization ID must match the logged-in one ignoring case, so
                            ' "ABC" and "abc" pass; on a mismatch the expected ID is put into the
                            ' message.
                            If (tImportData(slogicalName).ToLower.Equals(dc_loginADM(slogicalName).ToLower) = False) Then
                                comment = "%DataCheck_Msg_Err005%(" & dc_loginADM(slogicalName) & ")"
                            Else
                                ' RowCnt - 1 turns the 1-based row number into the index of the
                                ' same row in the caller's dbList.
                                setOrgaIDFromDatabaseValue(dbList, RowCnt - 1, slogicalName)
                            End If
                            '****************************************
                            '* ID
                            '****************************************
                        Case "lID"
                        ' Empty is accepted; otherwise the text must be numeric with Val equal to
                        ' 0 or 1, so "1" and "1.0" pass while "2" or "x" fail.
                        Case "iSide"
                            If tImportData(slogicalName).Equals("") = True Then
                                'コメントなし
                            ElseIf IsNumeric(tImportData(slogicalName)) = False Or (Val(tImportData(slogicalName)) <> 0 And Val(tImportData(slogicalName)) <> 1) Then
                                comment = "%DataCheck_Msg_Err067%"
                            End If
                        ' Empty is accepted; a non-empty value passes only when
                        ' getGenkoMasterDBItem returns non-empty text for it.
                        Case "sType"
                            If tImportData(slogicalName).Equals("") = True Then
                                'コメントなし
                            ElseIf clsCommon.getGenkoMasterDBItem(tImportData(slogicalName)) = "" Then
                                comment = "%DataCheck_Msg_Err068%"
                            End If

                        ' These fields have no empty-allowed branch: an empty string is an error
                        ' for lSort, lParentID and, below, sDisplay.
                        Case "lSort", "lParentID"
                            If (tImportData(slogicalName).Equals("") = True) _
                            Then
                                comment = "%DataCheck_Msg_Err006%"
                            End If
                        Case "sDisplay"
                            If (tImportData(slogicalName).Equals("") = True) _
                            Then
                                comment = "%DataCheck_Msg_Err006%"
                            End If
                        ' Empty means no pattern and passes. Otherwise every ID in the
                        ' '|'-separated list must exist among the pattern master rows of the
                        ' logged-in organization for the row's side.
                        Case "sPatternID"
                            If tImportData(slogicalName).Equals("") Then

                            Else
                                Dim dt As New clsDataTable(PTM.tableName, Nothing)
                                Dim wDict As New Dictionary(Of String, String)
                                Dim tWhere As String
                                Dim tSplit() As String = Split(tImportData(slogicalName), "|")
                                Dim sErr As String = ""
                                Dim iLoopCnt As Integer
                                Dim iMax As Integer

                                ' Val gives 0 for empty or non-numeric text, so such rows are
                                ' checked against side 0. Any non-zero value, even one already
                                ' rejected above, selects side 1.
                                If Val(tImportData(QuotationTable.iSide)) = 0 Then
                                    wDict.Add(PTM.sOrgaID, dc_loginADM(OGM.sOrgaID))
                                    wDict.Add(PTM.iSide, "0")

                                    tWhere = dt.createWhere(wDict, False, True, True, False)
                                    dt.DBSelect(tWhere, "", "", Nothing, 0, True)
                                Else
                                    wDict.Add(PTM.sOrgaID, dc_loginADM(OGM.sOrgaID))
                                    wDict.Add(PTM.iSide, "1")
                                    tWhere = dt.createWhere(wDict, False, True, True, False)
                                    dt.DBSelect(tWhere, "", "", Nothing, 0, True)
                                End If

                                sErr = ""
                                ' iMax is compared with the 1-based iLoopCnt below so that a miss
                                ' is recorded only at the last row.
                                iMax = dt.TableValue.Rows.Count

                                ' The loop variable Val hides the Val function inside this loop;
                                ' here Val is each split ID string.
                                For Each Val As String In tSplit
                                    iLoopCnt = 1
                                    ' An ID is reported only when the last row has been
                                    ' reached without a match. With rows lID 3 and 5, the
                                    ' input "3|7" reports 7. When no rows exist for this side,
                                    ' every ID is reported.
                                    If iMax = 0 Then
                                        If sErr <> "" Then
                                            sErr &= ","
                                        End If
                                        ' IDs are HTML-encoded because the message is shown as
                                        ' HTML.
                                        sErr &= HttpUtility.HtmlEncode(Val.ToString)
                                    End If
                                    For Each dr As DataRow In dt.TableValue.Rows
                                        ' Matching is plain string equality with the row's lID
                                        ' text, so an input "03" does not match a stored 3.
                                        If Val = dr(PTM.lID).ToString Then
                                            Exit For
                                        Else
                                            If iLoopCnt = iMax Then
                                                If sErr <> "" Then
                                                    sErr &= ","
                                                End If
                                                sErr &= HttpUtility.HtmlEncode(Val.ToString)
                                            End If
                                        End If
                                        iLoopCnt += 1
                                    Next
                                Next

                                ' All missing IDs of the field are joined by commas into one
                                ' message, e.g. "[ID=7,9]...", which replaces any earlier text in
                                ' comment.
                                If sErr <> "" Then
                                    comment = "[ID=" & sErr & "]パターンマスタに存在しないパターンIDが入力されました"
                                End If

                            End If

                    End Select

                    '**************************
                    '* エラーcommentがセットあり
                    '* context作成
                    '**************************
                    If comment.Equals("") = False Then
                        ' Each failing field adds a block holding the message, column name,
                        ' logical column name and HTML-encoded value, each line indented with
                        ' gTab(0). Commas in the message and value pass through
                        ' convertCommaToHtmlString.
                        commentALL &= vbCrLf
                        commentALL &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(comment) & vbCrLf
                        commentALL &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & System.Web.HttpUtility.HtmlEncode(slogicalName) & vbCrLf
                        commentALL &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("QuotationTable", slogicalName) & vbCrLf
                        commentALL &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(tImportData(slogicalName))) & vbCrLf
                    End If

                Next slogicalName


                ' A failing row adds its number, the row-number label and all its blocks to ErrMSG
                ' and sets the result to False; a clean row only records progress in the import
                ' log.
                If commentALL.Length > 0 Then
                    ErrMSG = ErrMSG & RowCnt.ToString & "%DataCheck_str_RowNum%" & commentALL
                    registerDataChecklist = False
                Else
                    importLog.importLog("%ImportLog_msg_DataCheck002%", clsCommon.ImportStatus.import_Progress, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                End If

            Next

            'エラーがあればcsvファイル作成
            If ErrMSG.Count > 0 Then
                registerDataChecklist = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                'ImportDataにエラーがあった場合にインポートログにて出力を行う
                importLog.importLog(ErrMSG, 2, False)
                ' Exit Try leaves through Finally, so the end of the check is logged on this path
                ' too.
                Exit Try
            End If

        Catch ex As Exception
            ' Status 2 is passed to the import log here, the same value used for row errors above.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message

            'ImportDataにエラーがあった場合にインポートログにて出力を行う
            importLog.importLog(ErrMSG, 2, False)

            registerDataChecklist = False
        Finally
            clsLog.info("registerDataChecklist end")
        End Try


    End Function
    ''' <summary>
    ''' Builds the WHERE text for paging from the search values in Me(...) and the login
    ''' organization. Returns "" when dc_loginADM is Nothing. Side, display and keyword filters go
    ''' through createWhere with its second argument True, while organization and type go through it
    ''' with False. The two parts are joined with AND.
    ''' </summary>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String

        clsLog.info("createPageWhere start")
        Dim tCreateWhere As String = ""

        'ログイン情報は既にセット済み
        '組織IDをセットする
        If IsNothing(dc_loginADM) = True Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Return tCreateWhere
        End If
        Dim where As String = String.Empty

        Dim tOrgaID As String = dc_loginOGM("sOrgaID")
        Dim tCompType As String = Me("iSide")
        Dim tKakuninOrgaType As String = Me("sType")
        Dim sKeyword As String = Me("sText")
        Dim sDisplay As String = Me("sDisplay")

        clsLog.Debug("sOrgaID = " & dc_loginOGM("sOrgaID"), Nothing)
        clsLog.Debug("iSide = " & Me("iSide"), Nothing)
        clsLog.Debug("sType = " & Me("sType"), Nothing)
        clsLog.Debug("sText = " & Me("sText"), Nothing)
        clsLog.Debug("sDisplay = " & Me("sDisplay"), Nothing)

        Dim dict As New Dictionary(Of String, String)
        where = ""
        ' "-1" and "" both mean no side filter, so choosing all sides adds no iSide condition.
        If tCompType <> "-1" And tCompType <> "" Then
            dict.Add("iSide", tCompType)
        End If
        If sDisplay <> "" Then
            dict.Add("sDisplay", sDisplay)
        End If
        If sKeyword <> "" Then
            dict.Add("sText", sKeyword)
        End If

        where = dbList.createWhere(dict, True, True, True, False)
        ' dict is cleared and reused for the second group so the first group's keys are not
        ' repeated in it.
        dict.Clear()

        ' sOrgaID is always added, so the result is limited to the logged-in organization even
        ' when no other filter is set.
        dict.Add("sOrgaID", tOrgaID)
        If tKakuninOrgaType <> "" Then
            dict.Add("sType", tKakuninOrgaType)
        End If
        ' AND is added only when the first part produced text; when createWhere returns "" for it,
        ' the result is just the organization and type condition.
        If where.Equals("") = False Then
            where &= " AND "
        End If
        clsLog.Debug("createPageWhere " & where & dbList.createWhere(dict, False, True, True, False), Nothing)
        clsLog.info("createPageWhere end")
        Return where & dbList.createWhere(dict, False, True, True, False)
    End Function
    Public Overrides Function createPageOrderBy(ByVal dbList As clsDataTable) As String
        ' The order is fixed by side, then parent, then sort value, whatever table is passed; the
        ' text starts with a space.
        Return " iSide,lParentID,lSort"

    End Function
    ''' <summary>
    ''' Checks rows before deletion. Returns False on an empty list or on a table key value that
    ''' fails the key check, which stops the whole check with dbList untouched. Also returns False
    ''' on any field error or when ErrMSG holds text at the end. Failing rows are removed from the
    ''' caller's dbList, so only rows that passed remain, and ErrCsv receives the failing rows as
    ''' CSV text.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        'インポートログ
        clsLog.info("deleteDataCheck start")
        deleteDataCheck = True

        Dim importLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        'インポート開始ログ
        importLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        'CSVデータを1件エラー行を呼びだし、チェックをかける
        clsLog.Debug("deleteDataChek開始", Nothing)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            ' An empty list is rejected before any row is examined.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                deleteDataCheck = False
                Exit Try
            End If
            'データチェック処理でエラーが見つかった場合等にコメントがセットされるString変数
            Dim sComment As String = ""
            Dim sCommentALL As String = ""

            'ImportDataリスト中行カウンタ
            Dim iRowCnt As Integer = 0

            Dim wrkDBList As New List(Of Dictionary(Of String, String))
            For Each tmpList As Dictionary(Of String, String) In dbList
                wrkDBList.Add(New Dictionary(Of String, String)(tmpList))
            Next


            ' wImportDataList holds copies of failing rows for the CSV, and iErrRowIndexList their
            ' 0-based positions in dbList, in the same order.
            Dim wImportDataList As New List(Of Dictionary(Of String, String))
            Dim iErrRowIndexList As New List(Of Integer)

            Dim workDataTable As New clsDataTable("QuotationTable", DBConnection)


            'まず、全てのレコードに対して行う***************
            For Each tImportData As Dictionary(Of String, String) In wrkDBList
                '行数カウント
                iRowCnt = iRowCnt + 1
                sCommentALL = ""

                '*****************************
                '* 各項目をチェックする
                '*****************************
                For Each slogicalName As String In tImportData.Keys   'イメージとしてはDictionaryのkeyの一覧が入っている
                    '****************
                    '* テーブルのキー
                    '****************
                    For Each sTableKey As String In workDataTable.GetTableKey
                        'キーにセットされている項目がない場合は条件にしないためにはじく
                        If clsCommon.isString_NarrowOnly(tImportData(sTableKey)) = False Then
                            ' The key check runs again for every field of the row, and any failure
                            ' aborts the whole check: ErrMSG gets the key name and the result is
                            ' False. Rows checked so far are neither removed nor exported. A row
                            ' lacking a key column throws KeyNotFoundException from the dictionary
                            ' indexer, which the Catch turns into the message.
                            ErrMSG &= "%DataCheck_Msg_Err002_0%" & sTableKey & "%DataCheck_Msg_Err002_1%"
                            deleteDataCheck = False
                            Exit Try
                        End If

                    Next

                    '****************************************
                    '* 個別チェック
                    '****************************************
                    sComment = ""
                    ' Unlike the register check, each rule here appends, so a field can report
                    ' several messages. For example, an empty sType gets the required-field
                    ' message and then the master lookup message if getGenkoMasterDBItem returns
                    ' "" for it.
                    Select Case slogicalName
                        Case "sOrgaID"
                            If (tImportData(slogicalName).ToLower.Equals(dc_loginADM(slogicalName).ToLower) = False) Then
                                sComment &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If
                        Case "lID"
                            If (tImportData(slogicalName).Equals("")) _
                            Then
                                sComment &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If
                        ' Here iSide is required, and a given value must still be numeric with Val
                        ' 0 or 1.
                        Case "iSide"
                            If (tImportData(slogicalName).Equals("")) _
                            Then
                                sComment &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            ElseIf IsNumeric(tImportData(slogicalName)) = False Or (Val(tImportData(slogicalName)) <> 0 And Val(tImportData(slogicalName)) <> 1) Then
                                sComment &= "%DataCheck_Msg_Err067%" & vbCrLf
                            End If
                        Case "sType"
                            If (tImportData(slogicalName).Equals("")) _
                            Then
                                sComment &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If
                            If clsCommon.getGenkoMasterDBItem(tImportData(slogicalName)) = "" Then
                                sComment &= "%DataCheck_Msg_Err069%" & vbCrLf
                            End If
                    End Select
                    '**************************
                    '* エラーcommentがセットあり
                    '* context作成
                    '**************************
                    If sComment.Equals("") = False Then
                        ' The block names the column and then lists the messages collected for it.
                        sCommentALL &= vbCrLf & clsCommon.gTab(0) &
                                "%DataCheck_str_Column%：" & slogicalName & vbCrLf &
                                sComment

                    End If
                Next
                '**************************
                '* エラーcommentがセットあり
                '* context作成
                '**************************
                importLog.importLog("%ImportLog_msg_DataCheck003%", clsCommon.ImportStatus.import_Progress, True)
                clsLog.Debug("DelImportDataのチェックを行っています。", Nothing)

                ' A failing row's number and blocks go to ErrMSG, while a copy of the row and its
                ' 0-based index are kept for the removal and CSV below.
                If sCommentALL.Length > 0 Then
                    ErrMSG &= iRowCnt.ToString & "%DataCheck_str_RowNum%" & sCommentALL
                    wImportDataList.Add(New Dictionary(Of String, String)(tImportData))
                    iErrRowIndexList.Add(iRowCnt - 1)

                End If

            Next

            'エラーがあればcsvファイル作成
            If ErrMSG.Length > 0 Then
                ' ErrMSG.Length also counts text present on entry, so this branch can run with no
                ' failing rows. In that case dbList is left unchanged and ErrCsv is built from an
                ' empty list.
                deleteDataCheck = False

                'エラーが発生した行をデータベース対象行から削除する
                iErrRowIndexList.Sort()
                ' Indices are removed from highest to lowest so each removal leaves smaller
                ' indices in place. With failing indices 1 and 3, removing 3 first and then 1
                ' drops the right rows. Removing 1 first would shift the old row 3 to index 2.
                iErrRowIndexList.Reverse()
                For Each iindex As Integer In iErrRowIndexList
                    dbList.RemoveAt(iindex)
                Next

                '削除csvにエラー作成
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(wImportDataList, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), Nothing, Nothing, Nothing, "", Nothing)

                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                'ImportDataにエラーがあった場合にインポートログにて出力を行う
                importLog.importLog(ErrMSG, 0, False)
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' As in the register check, an exception replaces the messages gathered in ErrMSG.
            ErrMSG = ex.Message

            'ImportDataにエラーがあった場合にインポートログにて出力を行う
            importLog.importLog(ErrMSG, 2, False)


            deleteDataCheck = False
        Finally

            clsLog.info("deleteDataCheck end")
        End Try


    End Function

    ''' <summary>
    ''' Returns "" when every row's lLevel can be derived, otherwise a message listing the rows that
    ''' could not be. wDbList holds the caller's own dictionaries, not copies, so lLevel values
    ''' written below are visible in paramCsvList afterwards. Stored rows of the organization are
    ''' added as new dictionaries to complete the parent chains.
    ''' </summary>
    Public Overrides Function checkAllData(ByRef paramCsvList As List(Of Dictionary(Of String, String)), ByRef DBConnection As clsDBConnection) As String
        Dim sReturn As String = ""
        Dim iDataLoop As Long
        Dim iLoop As Long
        '検索クエリカラム
        Dim tQuotationTable As clsDataTable = New clsDataTable("QuotationTable", DBConnection)
        Dim twhere As String = String.Empty
        Dim iCommandCnt As Long
        Dim iInsertCnt As Long
        Dim iLineCnt As Long = 0

        Dim ErrMSG As String = String.Empty
        Dim wDbList As New List(Of Dictionary(Of String, String))


        clsLog.Debug("checkAllData() start", Nothing)

        '既存にデータを追加し、再度既存のデータでチェックする
        iInsertCnt = paramCsvList.Count - 1

        ' iInsertCnt starts as the last index of the incoming rows and later grows by the number
        ' of stored rows added, so the level loops run over the whole merged list. For example, 3
        ' incoming rows and 2 added stored rows give 2 and then 4.
        For Each dict As Dictionary(Of String, String) In paramCsvList
            wDbList.Add(dict)
        Next

        '検索クエリー
        twhere = String.Empty
        ' Doubling single quotes keeps the organization ID a single SQL string literal.
        twhere &= " sOrgaID='" & Replace(dc_loginOGM("sOrgaID"), "'", "''") & "'"

        tQuotationTable.DBSelect(twhere, "", "", Nothing, 0, True)
        iCommandCnt = tQuotationTable.TableValue.Rows.Count

        '追加
        For Each drQuater As DataRow In tQuotationTable.TableValue.Rows
            Dim saveFlg As Boolean = True
            ' Only incoming rows are compared, since iInsertCnt still holds their last index. A
            ' stored row with the same lID as any incoming row is left out, so the incoming
            ' version takes its place.
            For iLoop = 0 To iInsertCnt
                Dim dict As Dictionary(Of String, String) = wDbList(CInt(iLoop))
                If drQuater("lID") = dict("lID") Then
                    saveFlg = False
                    Exit For
                End If
            Next
            If saveFlg = True Then
                Dim dict As New Dictionary(Of String, String)
                ' Every column of a kept stored row is copied as text, so it can be looked up by
                ' the same keys as an incoming row.
                For Each clm As System.Data.DataColumn In tQuotationTable.TableValue.Columns
                    dict.Add(clm.ColumnName, CStr(drQuater(clm.ColumnName)))
                Next
                wDbList.Add(dict)
                iLineCnt += 1
            End If
        Next

        iInsertCnt += iLineCnt
        '----------------------------------------------------------------------------
        '処理内容
        '　以下(2)と(3)を繰り返す
        '------------------------------
        clsLog.Debug("ImportCheckString() レベル設定開始", Nothing)
        '(1)フラグリストに項目数分、「false」をセットする
        Dim bLevelList As List(Of Boolean)
        ' bLevelList runs parallel to wDbList and turns True once that row's lLevel is set, which
        ' stops it from being set again.
        bLevelList = New List(Of Boolean)
        For iLoop = 0 To iInsertCnt
            bLevelList.Add(False)
        Next
        Dim bLevelSetEnd As Boolean = False
        Dim bLevelSetOnce As Boolean
        ' Each pass sweeps all rows in list order and sets what it can, and passes repeat until
        ' every row has a level. Take rows lID 1 (lParentID 0), 2 (parent 1) and 3 (parent 2) with
        ' the same sType. In order 1,2,3 one pass gives levels 1,2,3. In order 3,2,1, pass one
        ' sets only row 1, pass two row 2, and pass three row 3.
        Do While bLevelSetEnd = False
            bLevelSetOnce = False

            '(2)項目数分ループをまわし、親IDが0のものの階層を「一番上」と設定する。phase==0とする
            '(3)項目数分ループをまわし、親項目で、既に設定済みのもの（phase==0）を取得し、自己のphaseに「〇+1」をセットする（〇には親のphase+1をセットする）
            For iLoop = 0 To iInsertCnt
                Dim dict1 As Dictionary(Of String, String) = wDbList(CInt(iLoop))
                ' A parent ID that is numerically 0 marks a top row with level 1; because of CDbl,
                ' "0" and "0.0" both count.
                If CDbl(dict1("lParentID")) = 0 And bLevelList(CInt(iLoop)) = False Then
                    '項目数分ループをまわし、親IDが0のものの階層を「一番上」と設定する。phase==0とする
                    dict1("lLevel") = CStr(1)
                    bLevelList(CInt(iLoop)) = True
                    bLevelSetOnce = True
                Else
                    '項目数分ループをまわし、親項目で、既に設定済みのもの（phase==0）を取得し、自己のphaseに「〇+1」をセットする（〇には親のphase+1をセットする）
                    For iDataLoop = 0 To iInsertCnt
                        Dim dict2 As Dictionary(Of String, String) = wDbList(CInt(iDataLoop))
                        ' Parents are found by text equality of lParentID with lID, across
                        ' incoming and stored rows alike.
                        If dict1("lParentID") = dict2("lID") Then
                            ' A parent of the same sType passes on its level plus one, but only
                            ' once the parent has one; a parent of another sType makes this row
                            ' level 1 at once.
                            If dict1("sType") = dict2("sType") Then
                                'phaseを設定する
                                If bLevelList(CInt(iDataLoop)) = True And bLevelList(CInt(iLoop)) = False Then
                                    dict1("lLevel") = CStr(Val(dict2("lLevel")) + 1)
                                    bLevelList(CInt(iLoop)) = True
                                    bLevelSetOnce = True
                                End If
                            Else
                                If bLevelList(CInt(iLoop)) = False Then
                                    dict1("lLevel") = "1"
                                    bLevelList(CInt(iLoop)) = True
                                    bLevelSetOnce = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            ' The pass is assumed to have finished everything until a row still without a level is
            ' found.
            bLevelSetEnd = True

            '一度しかセットしていない、つまり、すべての項目のセットを完了していなければ
            For iLoop = 0 To iInsertCnt
                If bLevelList(CInt(iLoop)) = False Then
                    bLevelSetEnd = False
                    Exit For
                End If
            Next
            clsLog.Debug("ImportCheckString() bLevelSetOnce：" & bLevelSetOnce, Nothing)
            ' A pass that set nothing while rows remain unset can never progress. Their parent
            ' chains end in a cycle, such as rows 5 and 6 of one sType naming each other, or at an
            ' lParentID matching no row. Each such row is listed with HTML-encoded fields, lines
            ' separated by <BR>.
            If bLevelSetOnce = False And bLevelSetEnd = False Then   '一度もセットしていないが、すべてがセット完了していないというのは、無限ループのデータが存在するということ
                clsLog.Debug("ImportCheckString() 無限ループしている項目あり", Nothing)
                Dim strComment As String = "%DataCheck_Msg_Err070%"
                'context作成
                ErrMSG &= strComment & "<BR>"
                For iLoop = 0 To iInsertCnt
                    Dim dict As Dictionary(Of String, String) = wDbList(CInt(iLoop))
                    If bLevelList(CInt(iLoop)) = False Then
                        Dim sLine As String = clsCommon.gTab(0) & "%DataCheck_Msg_Err071_0%:" & HttpUtility.HtmlEncode(dict("lID")) & "&nbsp;%DataCheck_Msg_Err071_1%：" & HttpUtility.HtmlEncode(dict("sType")) & "&nbsp;%DataCheck_Msg_Err071_2%：" & HttpUtility.HtmlEncode(dict("sDisplay")) & "&nbsp;%DataCheck_Msg_Err071_3%：" & HttpUtility.HtmlEncode(dict("sText")) & "&nbsp;%DataCheck_Msg_Err071_4%：" & HttpUtility.HtmlEncode(dict("lParentID"))
                        ErrMSG &= sLine & "<BR>"
                    End If
                Next
                sReturn = ErrMSG
                ' The jump skips the end log and returns the message directly.
                GoTo fncEndPoint
            End If
        Loop

        clsLog.Debug("ImportCheckString() end", Nothing)
' Reached on normal completion with sReturn still "", or by the jump above with the message.
fncEndPoint:
        Return sReturn
    End Function
End Class
