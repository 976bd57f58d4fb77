' Validates rows of the KyotenMaster table before import or deletion, builds the WHERE and ORDER
' BY clauses for its list view, and assigns each row a hierarchy level from its parent. Rows
' arrive as dictionaries keyed by column name. The two check methods copy each row, test it column
' by column, and add one numbered block per failing row to ErrMSG. They also report progress and
' errors through the instance returned by clsImportLog.GetInstance. Several methods compare
' against dc_loginADM or dc_loginOGM, and createPageWhere reads search values through the default
' indexer Me(...), so these must be populated before those methods are called.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Web
Imports log4net
Imports TKMP
Imports ClosedXML.Excel
Imports ClosedXML

''' <summary>
''' Column-specific validation, query building and level assignment for KyotenMaster, layered on the
''' shared behaviour of DataCheck_base.
''' </summary>
Public Class DataCheck_KyotenMaster

    Inherits DataCheck_base

    ''' <summary>
    ''' The constructor is Protected, so outside code cannot create instances with New; instances
    ''' can only be created from inside this class hierarchy.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' データチェック関数
    ''' </summary>
    ''' <param name="dbList">チェックする項目のリスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="DBConnection">DB接続</param>
    ''' <returns></returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        ' The result starts as True and becomes False once any row fails or an exception is
        ' caught.
        registerDataChecklist = True
        clsLog.info("registerDataChecklist start")
        Dim ImportLog As clsImportLog = clsImportLog.GetInstance 'devではImport時出ないと、クライアント側(ブラウザ)にログが出力できない
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim ErrSTR As String = "" '１個のデータのチェックの結果のインポート中の「ログ」に記載するエラー文字列
            Dim ErrDetailStr As String = "" '１個のデータのチェックの結果のインポート中の「エラー詳細」に記載するエラー文字列
            Dim line As Integer = 0

            ' Table metadata for KyotenMaster, which checkDataCommon uses to validate each column
            ' generically.
            Dim dbItemList As New clsDataTable("KyotenMaster", DBConnection)

            Dim cnt As Integer = 0
            ' ************************************
            ' * 各行のチェック
            ' ************************************
            Dim newList As New List(Of Dictionary(Of String, String))
            ' Each row is copied into a new dictionary, so the checks run on copies rather than on
            ' the caller's dictionaries.
            For Each Data As Dictionary(Of String, String) In dbList
                newList.Add(New Dictionary(Of String, String)(Data))
            Next


            For Each UserData As Dictionary(Of String, String) In newList
                ' cnt is the 1-based row number that is shown at the start of each row's error
                ' block.
                cnt += 1
                ErrDetailStr = ""
                ' ************************************
                ' * 項目のチェック
                ' ************************************
                For Each Key As String In UserData.Keys

                    '共通チェック
                    ErrSTR = ""
                    ' The generic check runs first. A specific error found by the Select Case
                    ' below replaces the generic one; if no specific error is found, the generic
                    ' result stands.
                    ErrSTR = checkDataCommon(UserData(Key), Key, dbItemList)

                    Select Case Key
                        Case "sOrgaID"
                            'ログインIDチェック
                            If Not UserData(Key).ToLower.Equals(dc_loginADM(Key).ToLower) Then
                                ' The comparison ignores case, so a row value "abc" matches a
                                ' login value "ABC". The expected ID is appended in parentheses.
                                ErrSTR = "%DataCheck_Msg_Err005%" & "(" & dc_loginADM(Key) & ")"
                            End If

                        ' An empty sID or sParentID is not rejected here. Otherwise the tests run
                        ' in order (space, comma, half-width, invalid file-name characters) and
                        ' only the first failure is reported.
                        Case "sID", "sParentID" '各データチェック(空白チェック以外
                            Dim sid As String = UserData(Key)

                            If sid.Equals("") Then
                            ElseIf clsCommon.isInStr_Space(sid) = True Then
                                ErrSTR = "%DataCheck_Msg_Err015%"
                            ElseIf clsCommon.isInStr_Comma(sid) Then
                                ErrSTR = "%DataCheck_Msg_Err104%"
                            ElseIf clsCommon.isString_Hankaku(sid) = False Then
                                ErrSTR = "%DataCheck_Msg_Err016%"
                            Else
                                ' Path.GetInvalidFileNameChars returns the characters the platform
                                ' forbids in file names, such as '/'. An ID containing any of them
                                ' is rejected.
                                Dim c As Char() = IO.Path.GetInvalidFileNameChars
                                If sid.IndexOfAny(c) > -1 Then
                                    ErrSTR = "%DataCheck_Msg_Err105%"
                                End If
                            End If

                        Case "iSide"
                            '入力があればエラーのときもあり
                            If UserData(Key).Equals("") Then
                            Else
                                ' The value passes only if it is numeric and equals 0 or 1. For
                                ' example, "1" passes, while "2", "0.5" and "abc" all fail.
                                If Not IsNumeric(UserData(Key)) Or (Not Val(UserData(Key)) = 0 And Not Val(UserData(Key)) = 1) Then
                                    ErrSTR = "%DataCheck_Msg_Err067%"
                                End If
                            End If
                        Case "sType"
                            '入力があればエラーのときもあり
                            If UserData(Key).Equals("") Then
                            Else
                                ' A non-empty sType is accepted only when
                                ' clsCommon.getKyotenMasterDBItem returns a non-empty string for
                                ' it.
                                If Not clsCommon.getKyotenMasterDBItem(UserData(Key)) <> "" Then
                                    ErrSTR = "%DataCheck_Msg_Err068%"
                                End If
                            End If
                            '""ならば必須チェック
                        Case "lSort"
                            ' lSort, sDisplay and sText are required. An empty value replaces any
                            ' generic error with the required-field token.
                            If UserData(Key).Equals("") Then
                                ErrSTR = "%DataCheck_Msg_Err006%"
                            End If
                            '""ならば必須チェック
                        Case "sDisplay"
                            If UserData(Key).Equals("") Then
                                ErrSTR = "%DataCheck_Msg_Err006%"
                            End If
                            '""ならば必須チェック
                        Case "sText"
                            If UserData(Key).Equals("") Then
                                ErrSTR = "%DataCheck_Msg_Err006%"
                            End If
                    End Select

                    '###以下共通処理###
                    If Not ErrSTR.Equals("") Then
                        ' Each failing column adds a block of four tab-indented lines: the error,
                        ' the physical column name, its logical name, and the value. The value is
                        ' HTML-encoded so that user text is not rendered as markup.
                        ErrDetailStr &= vbCrLf '先頭で改行しておく
                        ErrDetailStr &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(ErrSTR) & vbCrLf
                        ErrDetailStr &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & Key & vbCrLf
                        ErrDetailStr &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("KyotenMaster", Key) & vbCrLf
                        ErrDetailStr &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(UserData(Key))) & vbCrLf
                    End If
                Next

                ' *************************
                ' * ログのとりこみ
                ' *************************
                'データエラーがある場合
                If ErrDetailStr.Length > 0 Then
                    '結果の確定
                    ErrMSG &= cnt.ToString & "%DataCheck_str_RowNum%" & ErrDetailStr

                    ' A failing row does not stop the loop, so ErrMSG ends up listing every
                    ' failing row. ErrMSG is appended to and never reset, so any text the caller
                    ' passed in is kept.
                    registerDataChecklist = False
                Else
                    'ログにとりこみ
                    ImportLog.importLog("%ImportLog_msg_DataCheck002%", clsCommon.ImportStatus.import_Progress, True)
                End If
            Next

            '***************************
            '* インポート時は必ず確定エラーなし
            '***************************
            If ErrMSG.Count > 0 Then
                ' This test is true whenever ErrMSG holds any text, including text passed in by
                ' the caller. The whole message is then written to the import log with error
                ' status.
                registerDataChecklist = False
                'エラーログ
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                'importLogを出力してインポートを停止
                ImportLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error, False)
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' On an exception, ErrMSG is overwritten with the exception message instead of being
            ' appended to.
            ErrMSG = ex.Message
            'importLogを出力してインポートを停止
            ImportLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error, False)
            registerDataChecklist = False
        Finally
            clsLog.info("registerDataChecklist end")
        End Try
    End Function

    ''' <summary>
    ''' 一覧表示用のSQLのwhere部分を求める
    ''' </summary>
    ''' <returns>SQLのwhere部分</returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        clsLog.info("createPageWhere start")
        createPageWhere = ""

        ' If the web initialisation has not set dc_loginADM, the error is logged and an empty
        ' clause is returned.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Exit Function
        End If

        '検索項目、検索値を抽出する
        Dim Where As String = String.Empty
        Const OgmKey As String = "sOrgaID"
        '企業ID(クエリ)
        Dim param1 As String = dc_loginOGM(OgmKey)
        ' The default indexer supplies the current search values for each listed column.
        Dim param2_1 As String = Me("sID")
        Dim param2_2 As String = Me("iSide")
        Dim param2_3 As String = Me("sType")
        Dim param3 As String = Me("sText")
        Dim param4 As String = Me("sDisplay")
        Dim args As New Dictionary(Of String, String)

        Where = ""

        ' strWhereを 検索条件より作成
        If param2_1 <> "" Then
            args.Add("sID", param2_1)

        End If
        ' iSide
        If param2_2 <> "-1" And param2_2 <> "" Then
            args.Add("iSide", param2_2)
        End If
        '表示名
        If param4 <> "" Then
            args.Add("sDisplay", param4)
        End If
        ' sText
        If param3 <> "" Then
            args.Add("sText", param3)
        End If

        'その他の項目
        Where = dbList.createWhere(args, True, True, True, False)

        ' The dictionary is cleared and reused, so the second clause contains only sOrgaID and, if
        ' given, sType.
        args.Clear()
        'アカウント業者ID
        args.Add("sOrgaID", param1)
        '項目種類選択時の検索項目追加
        If param2_3 <> "" Then
            args.Add("sType", param2_3)
        End If

        ' " AND " is added only when the first clause is non-empty. With no search input, the
        ' result is just the sOrgaID (and sType) clause; with sID "A1", it is the sID clause, "
        ' AND ", then the second clause.
        If Not Where.Equals("") Then
            Where &= " AND "
        End If


        clsLog.Debug("createPageWhere " & Where & dbList.createWhere(args, False, True, True, False), Nothing)
        clsLog.info("createPageWhere end")
        ' The second clause is built again here with the same arguments as in the debug log line
        ' above.
        createPageWhere = Where & dbList.createWhere(args, False, True, True, False)
    End Function

    ''' <summary>
    ''' 一覧表示用ソート文の取得
    ''' </summary>
    ''' <returns>ソート文字列</returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageOrderBy(ByVal dbList As clsDataTable) As String
        ' Rows are always listed by side, then parent, then sort order, whatever the search.
        Return " iSide,sParentID,lSort"
    End Function

    ''' <summary>
    ''' 削除時データチェック関数
    ''' </summary>
    ''' <param name="dbList">チェックする項目のリスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="DBConnection">DB接続</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        clsLog.info("deleteDataCheck start")

        deleteDataCheck = True

        Dim ImportLog As clsImportLog = clsImportLog.GetInstance 'devではImport時出ないと、クライアント側(ブラウザ)にログが出力できない
        ' A progress entry is written before any check runs.
        ImportLog.importLog("%ImportLog_msg_DataCheck001%", clsCommon.ImportStatus.import_Progress, False)

        clsLog.Debug("deleteDataChek開始", Nothing)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            'チェック対象データがなければエラー終了
            If dbList.Count < 1 Then
                ' An empty list fails at once. Exit Function inside Try still runs the Finally
                ' block.
                ErrMSG = "%DataCheck_Msg_Err001%"
                deleteDataCheck = False
                Exit Function
            End If


            Dim ErrSTR As String = "" '１個のデータのチェックの結果のインポート中の「ログ」に記載するエラー文字列
            Dim ErrDetailStr As String = "" '１個のデータのチェックの結果のインポート中の「エラー詳細」に記載するエラー文字列

            Dim cnt As Integer = 0
            Dim newList As New List(Of Dictionary(Of String, String))
            For Each Data As Dictionary(Of String, String) In dbList
                newList.Add(New Dictionary(Of String, String)(Data))
            Next


            Dim ErrDbList As New List(Of Dictionary(Of String, String))
            Dim ErrCnt As New List(Of Integer)
            Dim dbItemList As New clsDataTable("KyotenMaster", DBConnection)

            '主キーの取得
            Dim tableKey As List(Of String) = dbItemList.GetTableKey

            For Each UserData As Dictionary(Of String, String) In newList
                cnt += 1
                ErrDetailStr = ""
                ' ************************************
                ' * テーブルキーのチェック
                ' ************************************
                For Each TKey As String In tableKey
                    '必須チェック
                    If Not clsCommon.isString_NarrowOnly(UserData(TKey)) Then
                        ' The first key value that fails isString_NarrowOnly ends the whole check
                        ' immediately. ErrMSG then names only that key and holds no per-row
                        ' details.
                        ErrMSG = ErrMSG & "%DataCheck_Msg_Err002_0%" & TKey & "%DataCheck_Msg_Err002_1%"
                        deleteDataCheck = False
                        Exit Function
                    End If
                Next

                ' ************************************
                ' * 項目のチェック
                ' ************************************
                For Each Key As String In UserData.Keys

                    ' Unlike registration, no generic check runs here, so only the columns listed
                    ' below are tested.
                    ErrSTR = "" 'エラー文字列の初期化

                    Select Case Key
                        Case "sOrgaID"
                            'ログインIDチェック
                            If Not UserData(Key).ToLower.Equals(dc_loginADM(Key).ToLower) Then
                                ErrSTR = ErrSTR & clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If
                        Case "sID"

                            If UserData(Key).Equals("") Then
                                ErrSTR = ErrSTR & clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If
                        Case "iSide"
                            If UserData(Key).Equals("") Then
                                ErrSTR = ErrSTR & clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If

                            ' An empty iSide yields two messages, because the empty string also
                            ' fails the IsNumeric test.
                            If Not IsNumeric(UserData(Key)) Or (Not Val(UserData(Key)) = 0 And Not Val(UserData(Key)) = 1) Then
                                ErrSTR = ErrSTR & "%DataCheck_Msg_Err067%" & vbCrLf
                            End If
                        Case "sType"
                            If UserData(Key).Equals("") Then
                                ErrSTR = ErrSTR & clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                            End If

                            ' sType must be found by clsCommon.getKyotenMasterDBItem; otherwise a
                            ' separate token is added.
                            If clsCommon.getKyotenMasterDBItem(UserData(Key)) = "" Then
                                ErrSTR = ErrSTR & "%DataCheck_Msg_Err069%" & vbCrLf
                            End If
                    End Select

                    '###以下共通処理###
                    If Not ErrSTR.Equals("") Then
                        ' A column header line is written before that column's messages, and all
                        ' of it is appended to the row's detail block.
                        ErrDetailStr = ErrDetailStr & vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & Key & vbCrLf & ErrSTR
                    End If
                Next

                ' *************************
                ' * ログのとりこみ
                ' *************************
                ImportLog.importLog("%ImportLog_msg_DataCheck003%", clsCommon.ImportStatus.import_Progress, True)
                'データエラーがある場合
                If ErrDetailStr.Length > 0 Then
                    '結果の確定(行単位＆項目単位)
                    ErrMSG = ErrMSG & cnt.ToString & "%DataCheck_str_RowNum%" & ErrDetailStr

                    ' The failing row is copied for the error CSV. Its 0-based position (cnt - 1)
                    ' is recorded so it can be removed from dbList.
                    ErrDbList.Add(New Dictionary(Of String, String)(UserData))
                    ErrCnt.Add(cnt - 1)
                End If
            Next

            '***************************
            '* インポート時は必ず確定エラーなし
            '***************************
            If ErrMSG.Length > 0 Then
                deleteDataCheck = False

                'エラー行をリストより削除しておく
                ErrCnt.Sort()
                ' Indexes are removed from highest to lowest, so earlier positions stay valid. For
                ' example, with failures at 1 and 3, index 3 is removed before index 1. Because
                ' dbList is ByRef, the caller is left with only the passing rows.
                ErrCnt.Reverse()
                For Each I As Integer In ErrCnt
                    dbList.RemoveAt(I)
                Next


                ' The failing rows are written as CSV text, using the separator from the settings,
                ' and returned through ErrCsv.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(ErrDbList, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), Nothing, Nothing, Nothing, "", Nothing)

                'エラーログ
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                'importLogを出力してインポートを停止
                ImportLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Progress, False)
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            'importLogを出力してインポートを停止
            ImportLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error, False)
            deleteDataCheck = False
        Finally
            clsLog.info("deleteDataCheck end")
        End Try
    End Function

    ''' <summary>
    ''' 全データチェック
    ''' </summary>
    ''' <param name="paramCsvList">インポートされたデータ</param>
    ''' <returns>エラー文字列</returns>
    ''' <remarks></remarks>
    Public Overrides Function checkAllData(ByRef paramCsvList As List(Of Dictionary(Of String, String)), ByRef DBConnection As clsDBConnection) As String
        ' Returns an empty string once every row has a level, or an HTML listing of the rows whose
        ' level could not be set.
        checkAllData = ""

        Dim Count As Long
        Dim i As Long
        Dim dbItemList As New clsDataTable("KyotenMaster", DBConnection)
        Dim strWHERE As String = String.Empty
        Dim dbcheckMax As Long
        Dim CheckMax As Long
        Dim AddCount As Long = 0
        Dim ImportCheckErr As String = String.Empty
        Dim ImportDic As New List(Of Dictionary(Of String, String))

        clsLog.Debug("checkAllData() start", Nothing)

        'インポートデータのマックス数
        CheckMax = paramCsvList.Count - 1

        'DBリスト
        For Each row As Dictionary(Of String, String) In paramCsvList
            ' ImportDic holds references to the caller's dictionaries, so the lLevel values
            ' written below also change paramCsvList.
            ImportDic.Add(row)
        Next

        strWHERE = String.Empty
        ' Only rows of the logged-in organisation are read. Single quotes in the ID are doubled so
        ' they remain inside the SQL literal.
        strWHERE &= " sOrgaID='" & Replace(dc_loginOGM("sOrgaID"), "'", "''") & "'"

        dbItemList.DBSelect(strWHERE, "", "", Nothing, 0, True)


        'DBのマックス数
        dbcheckMax = dbItemList.TableValue.Rows.Count

        Dim AddDic As Dictionary(Of String, String)

        Dim ExistFlag As Boolean

        For Each row As System.Data.DataRow In dbItemList.TableValue.Rows

            ExistFlag = True

            For i = 0 To CheckMax
                AddDic = ImportDic(i)
                ' A stored row counts as present when any import row has the same sID.
                If row("sID") = AddDic("sID") Then
                    '存在している
                    ExistFlag = False
                    Exit For
                End If
            Next
            '存在していない
            If ExistFlag Then
                ' Stored rows that are missing from the import are appended with all their
                ' columns. This lets an imported row whose parent exists only in the database
                ' still find that parent.
                Dim NewData As New Dictionary(Of String, String)
                For Each row2 As System.Data.DataColumn In dbItemList.TableValue.Columns
                    NewData.Add(row2.ColumnName, row(row2.ColumnName))
                Next

                ImportDic.Add(NewData)
                AddCount += 1
            End If
        Next

        'インポートデータのマックス数
        CheckMax += AddCount


        '++++++++++++++
        'レベル付与
        '++++++++++++++
        clsLog.Debug("ImportCheckString() レベル設定開始", Nothing)
        ' CheckMax now covers both the imported rows and the appended stored rows. bLevelSet
        ' records which of them already has a level.
        Dim bLevelSet As New List(Of Boolean)
        For i = 0 To CheckMax
            bLevelSet.Add(False)
        Next

        Dim bChange As Boolean = False
        Dim bLevelSetOnce As Boolean
        Dim bLevelSetEND As Boolean
        Dim temp As Dictionary(Of String, String)

        ' Passes repeat until every row has a level or a pass makes no progress.
        Do Until bChange
            bLevelSetOnce = False
            For i = 0 To CheckMax
                temp = ImportDic(i)
                '親IDが""の項目は第一階層
                If temp("sParentID") = "" And bLevelSet(i) = False Then
                    ' A row with no parent is at level 1.
                    temp("lLevel") = 1
                    bLevelSet(i) = True
                    bLevelSetOnce = True
                Else '一位になった項目を使って自分の階層を確定
                    For Count = 0 To CheckMax
                        If temp("sParentID") = ImportDic(Count)("sID") Then
                            If temp("sType") = ImportDic(Count)("sType") Then
                                If bLevelSet(Count) = True And bLevelSet(i) = False Then
                                    ' A parent of the same sType with a known level gives parent
                                    ' level + 1. For example, A is 1, its child B is 2, and B's
                                    ' child C is 3. If C comes before B in the list, C is resolved
                                    ' on a later pass.
                                    temp("lLevel") = Val(ImportDic(Count)("lLevel")) + 1
                                    bLevelSet(i) = True
                                    bLevelSetOnce = True
                                End If
                            Else
                                If bLevelSet(i) = False Then
                                    ' A parent of a different sType starts the row again at level
                                    ' 1.
                                    temp("lLevel") = "1"
                                    bLevelSet(i) = True
                                    bLevelSetOnce = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            '無限ループ判定
            bLevelSetEND = True
            For i = 0 To CheckMax
                If bLevelSet(i) = False Then
                    bLevelSetEND = False
                    Exit For
                End If
            Next
            clsLog.Debug("ImportCheckString() bLevelSetOnce：" & bLevelSetOnce, Nothing)

            'レベル設定した項目がない＆全レベル設定終了してない、つまり無限ループしている可能性がある
            If bLevelSetOnce = False And bLevelSetEND = False Then
                clsLog.Debug("ImportCheckString() 無限ループしている項目あり", Nothing)

                Dim tmp As String = "%DataCheck_Msg_Err070%"

                ImportCheckErr &= tmp & "<BR>"

                For i = 0 To CheckMax
                    Dim tmpDic As Dictionary(Of String, String)

                    tmpDic = ImportDic(i)

                    If bLevelSet(i) = False Then
                        ' Each unresolved row is listed by ID, type, display, text and parent. The
                        ' free-text fields are HTML-encoded.
                        tmp = clsCommon.gTab(0) & "%DataCheck_Msg_Err071_0%:" & tmpDic("sID") & "&nbsp;%DataCheck_Msg_Err071_1%：" & tmpDic("sType") & "&nbsp;%DataCheck_Msg_Err071_2%：" & System.Web.HttpUtility.HtmlEncode(tmpDic("sDisplay")) & "&nbsp;%DataCheck_Msg_Err071_3%：" & System.Web.HttpUtility.HtmlEncode(tmpDic("sText")) & "&nbsp;%DataCheck_Msg_Err071_4%：" & tmpDic("sParentID")
                        ImportCheckErr &= tmp & "<BR>"
                    End If
                Next
                checkAllData = ImportCheckErr
                Exit Function
            End If
            ' The loop ends only after this recheck finds every row levelled.
            bChange = True
            For i = 0 To CheckMax
                If bLevelSet(i) = False Then
                    bChange = False
                    Exit For
                End If
            Next
        Loop
        clsLog.Debug("ImportCheckString() end", Nothing)
    End Function

End Class
