' Builds the search filter and sort order for the payment master screen, and checks payment rows
' before deletion or bulk registration. createPageWhere passes the non-empty search conditions to
' the table's createWhere and then ANDs on a condition for the login's organisation.
' deleteDataCheck follows the same copy, check, remove-failures and error-CSV flow as the other
' master checks. registerDataChecklist checks every column of each row, keeps adding to ErrMSG,
' and writes back into dbList only through setOrgaIDFromDatabaseValue when the organisation
' matches. Both check methods need dc_loginADM to be set up first.
Imports System.Web

Public Class DataCheck_PaymentMaster
    Inherits BizCardWEB.DataCheck_base

    ''' <summary>
    ''' WEB画面表示用のSQL文のWHERE部を作成する
    ''' </summary>
    ''' <param name="dbList">データベースの名称</param>
    ''' <returns>WEB画面表示用のSQL文のWHERE部を作成する。未指定の場合は「""」</returns>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Dim ret As String = ""
        ' Without login data, an empty filter is returned after logging the error.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            Dim wd As New Dictionary(Of String, String)

            '条件をバックアップ
            If Not IsNothing(browserData) Then
                ' Only keys with a non-empty value, read through the class's default indexer,
                ' become conditions. An empty browserData leaves wd empty.
                For Each key As String In browserData.Keys
                    If Me(key).Equals("") = False Then
                        wd.Add(key, Me(key))
                    End If
                Next
            End If

            ' The two createWhere calls differ only in their second argument. If there are no
            ' search conditions the result is just the organisation condition; otherwise it is
            ' "<conditions> AND <organisation condition>".
            Dim search As String = dbList.createWhere(wd, True, True, True, False)
            wd.Clear()
            wd.Add(tblPaymentMaster.sOrgaID, dc_loginADM(ADM.sOrgaID))
            If search.Equals("") = False Then
                search &= " AND "
            End If
            ret = search & dbList.createWhere(wd, False, True, True, False)

            clsLog.Debug("createPageWhere = " & ret, Nothing)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' WEB画面表示用のSQL文のORDER BY部を作成する。未指定の場合は「""」とする
    ''' </summary>
    ''' <param name="dblist">データベースデータ</param>
    ''' <returns>文字列</returns>
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' Results are sorted by organisation ID and then by payment number.
        Return tblPaymentMaster.sOrgaID & "," & tblPaymentMaster.sPaymentNumber
    End Function
    ''' <summary>
    ''' 削除の場合のデータチェックを行う
    ''' </summary>
    ''' <param name="dbList">削除時は渡されたデータリストをチェックするようにする</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <returns>True/正常,False/異常</returns>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        Dim ret As Boolean = True
        Dim ip As clsImportLog = clsImportLog.GetInstance
        ip.importLog("%ImportLog_msg_DataCheck001%", 0, False)

        clsLog.Debug("deleteDataChek開始", Nothing)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            ' An empty list is rejected with a message key before any database access.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                Return False
            End If

            Dim strErrMSGTmp As String = ""     'エラーメッセージ
            Dim strErrMSG1Row As String = ""    '１行分の更新エラー
            Dim i As Integer = 0             '処理行（１オリジン）
            Dim paymentTbl As New clsDataTable(tblPaymentMaster.tablename, DBConnection)

            Dim DeleteKey As New Dictionary(Of String, String)
            ' The loop runs over copies so dbList can be trimmed afterwards, and the copies are
            ' exported in ErrCsv.
            Dim csvBuff As New List(Of Dictionary(Of String, String))
            For Each dic As Dictionary(Of String, String) In dbList
                csvBuff.Add(New Dictionary(Of String, String)(dic))
            Next

            '削除出来ないデータの格納用
            Dim deletDataBuff As New List(Of Dictionary(Of String, String))
            Dim deletListBuff As New List(Of Integer) '削除するIndexを格納

            For Each deleteData As Dictionary(Of String, String) In csvBuff

                i = i + 1   '処理行数　

                strErrMSG1Row = ""
                Dim sWhere As String = ""
                ' DeleteKey is cleared for each row, so key values from the previous row never
                ' reach this row's existence query.
                DeleteKey.Clear()
                Dim tableKey As List(Of String) = paymentTbl.GetTableKey
                ' Full-width characters in a key value are found by comparing it with its narrow
                ' form. A missing key column throws, and the outer Catch handles it.
                For Each keyName As String In tableKey
                    Dim val As String = StrConv(deleteData.Item(keyName), VbStrConv.Narrow)
                    DeleteKey(keyName) = deleteData.Item(keyName)
                    If val.Equals(deleteData.Item(keyName)) = False Then
                        strErrMSG1Row &= "%DataCheck_Msg_Err002_0%" & keyName & "%DataCheck_Msg_Err002_1%" 'Log.Err与える用
                    End If
                Next


                ' If no stored row matches the key values, the row gets the "not found" message.
                sWhere = paymentTbl.createWhere(DeleteKey, False, True, True, False)
                If paymentTbl.DBSelectCount(sWhere, True) > 0 Then

                Else
                    strErrMSG1Row &= "%DataCheck_Msg_Err003%" + vbCrLf
                End If

                For Each sKey As String In deleteData.Keys
                    strErrMSGTmp = ""

                    ' CSVからのDataに「セミコロン」が含まれていた場合エラー　※CSVのFromatにセミコロンは使えない為。
                    If clsCommon.isInStr_Semicolon(deleteData.Item(sKey).ToString) Then
                        strErrMSGTmp &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    Select Case sKey
                        Case tblPaymentMaster.sOrgaID
                            ' Unlike the department check, the organisation must always match the
                            ' login's, ignoring case, with no setting that exempts it.
                            If deleteData.Item(sKey).ToLower.Equals(dc_loginADM(sKey).ToLower) = False Then
                                strErrMSGTmp &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If

                        Case Else
                            '特に何もしない
                    End Select

                    If strErrMSGTmp.Equals("") = False Then
                        strErrMSG1Row &= "" & vbCrLf
                        ' The column name is HTML-encoded before it goes into the message.
                        strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(sKey) & vbCrLf
                        strErrMSG1Row &= strErrMSGTmp
                    End If
                Next

                ' エラーメッセージがある場合、エラーリストに追加しKeyのリストに追加
                If strErrMSG1Row.Length > 0 Then
                    ' Row numbers in messages are 1-based, and i - 1 is the matching index in
                    ' dbList.
                    ErrMSG = ErrMSG & i.ToString & "%DataCheck_str_RowNum%" & strErrMSG1Row
                    '削除出来ないデータをエラーリスト格納用に格納
                    deletDataBuff.Add(New Dictionary(Of String, String)(deleteData))
                    deletListBuff.Add(i - 1)
                End If

            Next

            '問題が有った場合に処理を中止
            If ErrMSG.Length > 0 Then
                ret = False
                ' IndexDesc
                deletListBuff.Sort()
                deletListBuff.Reverse()
                For Each Num As Integer In deletListBuff
                    dbList.RemoveAt(Num)
                Next
                ' The rows that cannot be deleted are returned to the caller in ErrCsv as CSV.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(deletDataBuff, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Return ret
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' An exception replaces ErrMSG with its message and makes the result False.
            ErrMSG = ex.Message & ""
            ret = False
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' dbListに一度で登録可能化チェックを行う。既存データとのチェックはここではしない
    ''' </summary>
    ''' <param name="dbList">データリスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="cKey">登録に使用する暗号化キー</param>
    ''' <returns>True/正常,False/異常</returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim ret As Boolean = True
        Dim ip As clsImportLog = clsImportLog.GetInstance
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim strErrMSGTmp As String = ""     'エラーメッセージ
            Dim strErrMSG1Row As String = ""    '１行分の更新エラー
            Dim i As Integer = 0             '処理行
            Dim paymentTable As New clsDataTable(tblPaymentMaster.tablename, DBConnection)
            Dim NewUpdate As Integer = 0 '0:新規1:更新
            Dim dicWork As New Dictionary(Of String, String)
            ' dbList の変数名をBuff
            Dim Buff As New List(Of Dictionary(Of String, String))
            For Each dic As Dictionary(Of String, String) In dbList
                Buff.Add(New Dictionary(Of String, String)(dic))
            Next

            For Each csvData As Dictionary(Of String, String) In Buff

                'Indexをインクリメント
                i = i + 1
                strErrMSG1Row = ""
                dicWork.Clear()

                If strErrMSG1Row.Length = 0 Then

                    For Each sKey As String In csvData.Keys
                        '整数である物の内、最大値を超えていないか“以上”である物に許容される最小値以下でないかのチェックを行う
                        strErrMSGTmp = ""

                        ' The common check is run first, and a "|" in any value appends a further
                        ' message. The cases below assign with =, so for the organisation, sID and
                        ' payment number columns a specific error replaces both of those.
                        strErrMSGTmp = checkDataCommon(csvData(sKey), sKey, paymentTable)
                        If csvData(sKey).Contains("|") Then
                            strErrMSGTmp &= "%Common_Msg_alert013%" & vbCrLf
                        End If

                        Select Case sKey
                            Case tblPaymentMaster.sOrgaID
                                ' On a match, setOrgaIDFromDatabaseValue gets the caller's dbList,
                                ' the row's 0-based index and the column name. It does not get the
                                ' copy being enumerated.
                                If csvData(sKey).ToLower.Equals(dc_loginADM(sKey).ToLower) = False Then
                                    strErrMSGTmp = "%DataCheck_Msg_Err005%" & "(" & dc_loginADM(sKey) & ")"
                                Else
                                    '処理中行の配列に該当するデータを入れる
                                    setOrgaIDFromDatabaseValue(dbList, i - 1, sKey)
                                End If
                            Case tblPaymentMaster.sID
                                ' An empty ID is allowed. A comma gives Err104 and stops further
                                ' checks for this column; otherwise a value that is not half-width
                                ' gives Err016. For example, "AB,1" gets the comma error and "ＡＢ"
                                ' gets the width error.
                                If csvData(sKey).Equals("") Then
                                Else
                                    If clsCommon.isInStr_Comma(csvData(sKey)) Then
                                        strErrMSGTmp = "%DataCheck_Msg_Err104%" '選択した文字列に「,」が含まれていた場合は、「%DataCheck_Msg_Err104%」のエラーとする。
                                    Else
                                        If clsCommon.isString_Hankaku(csvData(sKey)) = False Then
                                            strErrMSGTmp = "%DataCheck_Msg_Err016%" '半角入力でない場合にエラーとする
                                        End If
                                    End If
                                End If
                            Case tblPaymentMaster.sPaymentNumber
                                ' The payment number follows the same rules: empty is allowed, a
                                ' comma gives Err104, and a value that is not half-width gives
                                ' Err016.
                                If csvData(sKey).Equals("") Then
                                Else
                                    If clsCommon.isInStr_Comma(csvData(sKey)) Then
                                        strErrMSGTmp = "%DataCheck_Msg_Err104%" '選択した文字列に「,」が含まれていた場合は、「%DataCheck_Msg_Err104%」のエラーとする。
                                    Else
                                        If clsCommon.isString_Hankaku(csvData(sKey)) = False Then
                                            strErrMSGTmp = "%DataCheck_Msg_Err016%" '半角入力でない場合にエラーとする
                                        End If
                                    End If
                                End If
                            Case Else
                                '特に何もしない
                        End Select

                        ' A failing column adds its message, the HTML-encoded column name, its
                        ' logical name and the encoded value.
                        If strErrMSGTmp.Equals("") = False Then
                            strErrMSG1Row &= vbCrLf
                            strErrMSG1Row &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(strErrMSGTmp) & vbCrLf
                            strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & System.Web.HttpUtility.HtmlEncode(sKey) & vbCrLf
                            strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(tblPaymentMaster.tablename, sKey) & vbCrLf
                            strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(csvData(sKey))) & vbCrLf
                        End If
                    Next
                End If

                ' A failed row sets the result to False, and checking carries on so every bad row
                ' is listed.
                If strErrMSG1Row.Length > 0 Then
                    ErrMSG = ErrMSG & i.ToString & "%DataCheck_str_RowNum%" & strErrMSG1Row
                    ret = False
                Else
                    ip.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                End If

            Next


            '問題が有った場合に処理を中止
            If ErrMSG.Count > 0 Then
                ret = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Return False
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' An exception replaces ErrMSG, discarding the row messages gathered so far.
            ErrMSG = ex.Message
            ret = False
        End Try
        Return ret
    End Function

End Class
