' Validates spreadsheet rows for the tblSeikyu table before they are deleted or registered, and
' builds the WHERE and ORDER BY clauses used to list that table on screen. createPageWhere turns
' the browser's non-empty filter values into a WHERE clause. createPageOrderBy fixes the listing
' order. deleteDataCheck and registerDataChecklist each copy the incoming rows, check them one by
' one, and append numbered error blocks to the ByRef ErrMSG; only deleteDataCheck also removes
' failing rows from dbList and returns them as CSV in ErrCsv.
Imports ClosedXML.Excel
Imports System.Web

Partial Public Class DataCheck_Seikyu
    Inherits DataCheck_base

    ''' <summary>
    '''ページ表示時、データ一覧のWHERE句を作成する
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        createPageWhere = ""

        ' The filter values come from the logged-in web session, so without that initialization no
        ' clause can be built and an empty string is returned.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Return ""
        End If

        ''   テーブル上のカラム名のDictionaryを作成する
        Dim whereList As New Dictionary(Of String, String)
        Dim whereListCorp As New Dictionary(Of String, String)

        If Not IsNothing(browserData) Then

            ' Me(key) reads the value for each browser key through the class's default indexer.
            For Each key In browserData.Keys
                '値が入っていない場合は無視する
                If key = "sOrgaID" Then
                    ' sOrgaID is added even when its value is empty, because it goes into its own
                    ' condition built with different createWhere flags.
                    whereListCorp.Add(key, Me(key))
                Else
                    If Not Me(key).Equals("") Then
                        whereList.Add(key, Me(key))
                    End If
                End If

            Next

        End If

        Dim Where = dbList.createWhere(whereList, True, True, True)
        If whereListCorp.Count > 0 Then
            ' AND is only inserted when the general conditions produced text, so an empty first
            ' part never leaves a leading AND.
            If Not Where.Equals("") Then Where &= " AND "
            Where &= dbList.createWhere(whereListCorp, False, True, True)
        End If
        createPageWhere = Where

        clsLog.Debug("createPageWhere = " & createPageWhere)
        Return createPageWhere
    End Function

    ''' <summary>
    ''' ソートのOrder文の作成
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' Rows are ordered by lSort first, and sSeikyuCode breaks ties between equal lSort values.
        Dim orderByStr = tblSeikyu.lSort & "," & tblSeikyu.sSeikyuCode
        Return orderByStr
    End Function

    ''' <summary>
    ''' データの削除を行うときに使用
    ''' 1行のデーターがクラス化されたものがListに格納されている
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <returns></returns>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        Dim ret As Boolean = True

        Dim logger As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        '削除処理を開始します
        logger.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始")
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        ' Any exception jumps to the Catch, which replaces ErrMSG with the exception message and
        ' returns False.
        Try
            '       データチェック
            If dbList.Count < 1 Then
                '       データ無し
                ErrMSG = "%DataCheck_Msg_Err001%"
                ret = False
                Exit Try
            End If

            Dim ErrColumn As String = ""
            Dim ErrRowMsg As String = ""

            Dim RowNum As Integer = 0 'エクセル上の行数(削除チェック時は権限衝突行等を省くための目印として使用)

            Dim table = New clsDataTable("tblSeikyu", DBConnection)

            Dim whereList As New Dictionary(Of String, String)
            '格納場所の作成
            Dim chkList As New List(Of Dictionary(Of String, String))
            ' Rows are checked on copies so that dbList.RemoveAt after the loop cannot disturb the
            ' iteration.
            For Each item As Dictionary(Of String, String) In dbList
                chkList.Add(New Dictionary(Of String, String)(item))
            Next

            '   削除の場合にエラーとみなされるデータを格納したリスト
            Dim arySakujoErrList As New List(Of Dictionary(Of String, String))

            '   削除の場合にエラーとみなされるデータのRowNumを格納したリスト
            Dim arySakujoErrListNum As New List(Of Integer)

            For Each row As Dictionary(Of String, String) In chkList

                ' RowNum counts from 1 for the message; RowNum - 1 is the row's index in dbList.
                RowNum += 1
                ErrRowMsg = "" '初期化

                '   入力されたキー項目が半角文字かどうか確認
                '   （URLは末尾?以降を小文字に変換するので、大文字小文字に
                '   　関するキーの処理は注意が必要）
                For Each keyColumn In table.GetTableKey
                    whereList(keyColumn) = row(keyColumn)
                    ' StrConv to Narrow changes full-width characters, so any difference from the
                    ' original means the key holds full-width text.
                    Dim value_narrow As String = StrConv(row(keyColumn), VbStrConv.Narrow)
                    If Not (value_narrow.Equals(row(keyColumn))) Then
                        ErrRowMsg &= "%DataCheck_Msg_Err002_0%" & keyColumn & "%DataCheck_Msg_Err002_1%"
                    End If
                Next

                'キー項目のみでデータが存在するか確認
                Dim where_select As String = table.createWhere(whereList, False, True, True)
                ' The row can only be deleted if a record already exists with these key values; a
                ' count of zero adds an error.
                Dim cnt As Integer = table.DBSelectCount(where_select, True)
                If (cnt > 0) Then
                    'レコードが1件存在していればOKとする
                    '代理店とグループが一致すること、一覧Adminは管理者しか利用しないので後続のテーブルのWHERE句結合で絞り込む
                Else
                    'ないのでエラー設定
                    ErrRowMsg &= "%DataCheck_Msg_Err003%" & vbNewLine
                End If

                For Each key In row.Keys
                    ErrColumn = ""
                    '②半角記号禁則チェック
                    If clsCommon.isInStr_Semicolon(row(key).ToString) Then
                        ErrColumn = ErrColumn & clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbNewLine
                    End If

                    '必須項目チェック
                    Select Case key
                        Case "sOrgaID"
                            '代理店コード(sOrgaID)：必須
                            If row(key).Equals("") Then
                                ErrColumn = ErrColumn & clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbNewLine
                            End If
                        Case "sSeikyuCode"
                            '請求コード(sSeikyuCode)：必須
                            If row(key).Equals("") Then
                                ErrColumn = ErrColumn & clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbNewLine
                            End If
                        Case Else
                            '上記以外は処理無し
                    End Select

                    If Not (ErrColumn.Equals("")) Then
                        ErrRowMsg &= vbNewLine &
                                     clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(key) & vbNewLine &
                                     ErrColumn
                    End If
                Next

                If ErrRowMsg.Length > 0 Then
                    ' The row number is appended before the row's error text, so each error block
                    ' in ErrMSG is tagged with its spreadsheet row.
                    ErrMSG &= RowNum.ToString & "%DataCheck_str_RowNum%" & ErrRowMsg '行位置の追加
                    '   エラーの場合
                    arySakujoErrList.Add(New Dictionary(Of String, String)(row))
                    ' The zero-based index is stored so the failing row can be removed from dbList
                    ' later.
                    arySakujoErrListNum.Add(RowNum - 1)
                End If
            Next

            If ErrMSG.Length > 0 Then
                ret = False
                '   削除の場合はエラーとなったデータを元のdbListから削除する
                '   エラーリストの内容とdbListの内容は同じはず(タイミングがあっていれば)

                '   番号を大きい順に並べ変えれば消すべき行の番号が取得できる
                arySakujoErrListNum.Sort()
                ' Removing from the highest index first keeps the lower indices valid. For
                ' example, with failing indices 1 and 3, removing 3 first leaves index 1
                ' unchanged; removing 1 first would shift the old 3 to 2.
                arySakujoErrListNum.Reverse()

                For Each Num In arySakujoErrListNum
                    '   dbListを削除する
                    dbList.RemoveAt(Num)
                Next

                '   エラー情報の内容をcsv化する
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(arySakujoErrList)
                clsLog.Err("ErrMSG = " & ErrMSG)
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' データチェックの主処理
    ''' 1行のデーターがクラス化されたものがListに格納されている
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <returns></returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim ret As Boolean = True

        Dim logger As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try

            Dim ErrColumn As String = ""
            Dim ErrRowMsg As String = ""

            ' RowNum is still the zero-based index when it is used for dbList just below, and
            ' becomes the one-based row number after the increment.
            Dim RowNum As Integer = 0 'エクセル上の行数(削除チェック時は権限衝突行等を省くための目印として使用)

            Dim table = New clsDataTable("tblSeikyu", DBConnection)

            Dim cnt As Integer = 0 'レコード検索の件数格納

            Dim whereList As New Dictionary(Of String, String)
            '格納場所の作成
            Dim chkList As New List(Of Dictionary(Of String, String))
            For Each item As Dictionary(Of String, String) In dbList
                chkList.Add(New Dictionary(Of String, String)(item))
            Next

            ' The loop walks copies so that adding lSort to dbList does not change the collection
            ' being iterated.
            For Each row As Dictionary(Of String, String) In chkList

                ' A missing lSort defaults to "0" in dbList only. The copied row still lacks it,
                ' so the required check for lSort runs only when the column was supplied.
                If Not row.Keys.Contains(tblSeikyu.lSort) Then
                    dbList(RowNum).Add(tblSeikyu.lSort, CStr(0))
                End If

                RowNum += 1
                ErrRowMsg = "" '初期化

                whereList.Clear()

                For Each key In row.Keys
                    ErrColumn = ""
                    ' The shared column check runs first, but a later assignment in the Select
                    ' Case replaces its message rather than adding to it.
                    ErrColumn = checkDataCommon(row(key), key, table)

                    '必須項目チェック
                    Select Case key
                        ' sOrgaID gets no extra checks here, only the shared checks from
                        ' checkDataCommon.
                        Case "sOrgaID"
                        Case "sSeikyuCode"
                            '請求コード(sSeikyuCode)
                            If row(key).Equals("") Then
                            Else
                                If clsCommon.isInStr_Space(row(key)) Then
                                    ErrColumn = "%DataCheck_Msg_Err015%"
                                ElseIf clsCommon.isInStr_Comma(row(key)) Then
                                    ErrColumn = "%DataCheck_Msg_Err104%"
                                ElseIf Not clsCommon.isString_Hankaku(row(key)) Then
                                    ErrColumn = "%DataCheck_Msg_Err016%" 'ID（半角英数-_のみ）
                                End If
                            End If
                        Case "sSeikyuName"
                            If row(key).Equals("") Then
                                ErrColumn = "%DataCheck_Msg_Err006%" ' 必須チェック
                            End If
                        Case "lSort"
                            If row(key).Equals("") Then
                                ErrColumn = "%DataCheck_Msg_Err006%" ' 必須チェック
                            End If
                        Case Else
                            '上記以外は処理無し
                    End Select

                    If Not (ErrColumn.Equals("")) Then
                        ErrRowMsg &= vbNewLine
                        ' Each error block lists the message, the physical column name, the
                        ' logical name from tblSeikyu, and the HTML-encoded value, with commas
                        ' converted for HTML display.
                        ErrRowMsg &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(ErrColumn) & vbNewLine
                        ErrRowMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbNewLine
                        ErrRowMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("tblSeikyu", key) & vbNewLine
                        ErrRowMsg &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(row(key))) & vbNewLine
                    End If
                Next
                If ErrRowMsg.Length > 0 Then
                    ErrMSG &= RowNum.ToString & "%DataCheck_str_RowNum%" & ErrRowMsg '行位置の追加
                    ret = False
                Else
                    ' A success entry is logged for each row that passes every check.
                    logger.importLog("%ImportLog_msg_DataCheck002%", 0, True) '成功をログに記録
                    clsLog.Debug("ImportDataのチェックを行っています。")
                End If
            Next

            ' ErrMSG.Count counts the characters of the string, so any text at all in ErrMSG marks
            ' the whole check as failed.
            If ErrMSG.Count > 0 Then
                ret = False
                clsLog.Err("ErrMSG = " & ErrMSG)
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ret = False
        End Try

        Return ret
    End Function

End Class
