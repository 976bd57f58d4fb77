''' <summary>
''' Checks rows of the OGM table before they are deleted or registered, and builds the WHERE clause
''' for the list page from the search fields. Both check methods read a per-row copy of the caller's
''' list and record errors in the ByRef ErrMSG, with a running row number in front of each row's
''' messages. Delete checking collects every failing row, removes those rows from the caller's list
''' and returns them as CSV. Register checking rewrites the caller's rows in place: it hashes
''' passwords with a salt and converts flag values. It stops at the first key-format error. Both
''' methods log any exception, put its message in ErrMSG and return False.
''' </summary>
Public Class DataCheck_OGM
    Inherits DataCheck_base

#Region "コンストラクタ　シングルトン"
    ''' <summary>
    ''' Protected, so outside code cannot create instances with New.
    ''' </summary>
    Protected Sub New()
    End Sub
#End Region

#Region "Public関数"
    ''' <summary>
    ''' 一ページの一覧に表示する情報をSELECTする条件を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        'dataCheck用処理
        Dim strWhere As String = ""

        ' Without the login object the function logs an error and returns Nothing rather than a
        ' WHERE string.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Exit Function
        End If

        Dim dicFindInfo As New Dictionary(Of String, String)

        ' Only search fields that are not blank become conditions, so an empty search form gives
        ' an empty condition set.
        If Not Me("SearchOrgaID") = "" Then dicFindInfo.Add(OGM.sOrgaID, Me("SearchOrgaID"))
        If Not Me("SearchName") = "" Then dicFindInfo.Add(OGM.sName, Me("SearchName"))

        Dim strBaseWhere = dbList.createWhere(dicFindInfo, True, True, True)
        If Not strBaseWhere.Equals("") Then
            strBaseWhere &= " AND "
        End If
        ' The row with ID '0' is always excluded. With no search input the result is just
        ' "<sOrgaID> <> '0'"; with input it becomes "<conditions> AND <sOrgaID> <> '0'".
        strWhere = strBaseWhere & OGM.sOrgaID & " <> '0'"

        clsLog.Debug("createPageWhere = " & strWhere)

        Return strWhere

    End Function

    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)),
                                   ByRef ErrMSG As String,
                                   ByRef ErrCsv As String,
                                   ByRef DBConnection As clsDBConnection) As Boolean
        Dim b_ret As Boolean = True

        Dim ImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance
        ImportLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始", Nothing)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")


        '---------------------------------
        'エラー対象データを退避するListを作成

        Try
            '受け取ったリストのサイズをチェック
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                b_ret = False
                Exit Try
            End If

            Dim strColErrMSG As String = ""
            Dim strErrMSG As String = ""
            Dim iRowNum As Integer = 0

            Dim dbOGM As New clsDataTable(OGM.tableName, DBConnection)
            Dim dicFindInfo As Dictionary(Of String, String) = New Dictionary(Of String, String)

            ' The loop reads this copy because rows are later removed from dbList by position;
            ' iterating dbList itself while removing from it would fail.
            Dim dbListCopy As New List(Of Dictionary(Of String, String))
            For Each dicOGM In dbList
                dbListCopy.Add(New Dictionary(Of String, String)(dicOGM))
            Next

            'エラー対称データを退避する
            Dim dbList_eld As New List(Of Dictionary(Of String, String))
            ' Holds the zero-based positions in dbList of the rows that failed any check.
            Dim idxddi As New List(Of Integer)


            '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
            '====【データチェック】=============================================
            '--------------------------------------------------------------

            For Each PGM In dbListCopy
                ' One-based row number used in messages; iRowNum - 1 gives the row's position in
                ' dbList, since the copy keeps the same order.
                iRowNum += 1
                strErrMSG = ""
                'キーの項目チェック
                For Each keyName As String In dbOGM.GetTableKey
                    '全角半角の正規化
                    Dim newStr As String = StrConv(PGM(keyName), VbStrConv.Narrow)
                    'キーの項目が正規化後に変更されていればエラー
                    If Not newStr.Equals(PGM(keyName)) Then
                        strErrMSG &= "%DataCheck_Msg_Err002_0%" & keyName & "%DataCheck_Msg_Err002_1%"
                    End If
                Next

                Dim strWhere As String
                For Each keyName As String In dbOGM.GetTableKey
                    ' The same dictionary is reused for each row, but every key is overwritten
                    ' each time, so no condition from the previous row remains.
                    dicFindInfo(keyName) = PGM(keyName)
                Next
                strWhere = dbOGM.createWhere(dicFindInfo, False, True, True, False)

                '同じ企業IDのデータがあるかをチェック
                If Not dbOGM.DBSelectCount(strWhere, True) > 0 Then
                    'エラー項目に追加
                    strErrMSG &= "%DataCheck_Msg_Err003%" & vbCrLf
                End If

                '空白チェック·フォーマットチェック
                For Each KeyName As String In PGM.Keys
                    ' Column messages are reset for each column so they can be attached under that
                    ' column's own heading.
                    strColErrMSG = ""
                    '----------------------------------------------------------
                    '[空白のチェック]
                    '----------------------------------

                    '■セミコロンのチェック
                    If clsCommon.isInStr_Semicolon(PGM(KeyName).ToString) Then
                        'エラーメッセージ作成
                        strColErrMSG &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    '****************************************************************
                    '[フォーマットチェック]
                    '-----------------------------------

                    Select Case KeyName

                        ' Both branches are empty, so no column adds a format error here; only the
                        ' semicolon check reports column errors.
                        Case OGM.sOrgaID
                        Case Else

                    End Select

                    If Not strColErrMSG.Equals("") Then
                        ' The column name is HTML-encoded before it goes into the message text.
                        strErrMSG &= vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(KeyName) & vbCrLf & strColErrMSG
                    End If
                Next

                ' A row with any error is both copied out for the CSV and marked for removal.
                If strErrMSG.Length > 0 Then
                    'エラーメッセージの設定
                    ErrMSG &= iRowNum.ToString() & "%DataCheck_str_RowNum%" & strErrMSG
                    '対象データの退避
                    dbList_eld.Add(New Dictionary(Of String, String)(PGM))
                    idxddi.Add(iRowNum - 1)
                End If

            Next

            'チェックエラーがあった場合の処理
            If Not ErrMSG.Length = 0 Then
                b_ret = False
                'エラーデータを削除
                idxddi.Sort()
                ' Positions are removed from highest to lowest. For marks [0, 2], removing 2 and
                ' then 0 hits the right rows. Removing 0 first would shift the second failing row
                ' down to position 1.
                idxddi.Reverse()
                For Each idx In idxddi
                    dbList.RemoveAt(idx)
                Next

                ' The failing rows, taken before removal, are written as comma-separated text into
                ' ErrCsv for the caller.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(dbList_eld, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' The exception message replaces any messages gathered so far.
            ErrMSG = ex.Message
            b_ret = False

        End Try
        Return b_ret
    End Function

    ''' <summary>
    ''' データ登録前のデータチェックを行う
    ''' </summary>
    ''' <param name="dbList">登録データ</param>
    ''' <returns>TRUE―チェック成功、FALSE―チェック失敗</returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)),
                                                    ByRef ErrMSG As String,
                                                    ByRef DBConnection As clsDBConnection,
                                                    ByRef cKey As clsCipher_Decording) As Boolean
        Dim b_ret As Boolean = True

        Dim ImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            Dim strColErrMSG As String = ""
            Dim strErrMSG As String = ""
            Dim iRowNum As Integer = 0

            Dim dbOGM As New clsDataTable(OGM.tableName, DBConnection)
            Dim pocount As Integer = 0
            Dim dicFindInfo As Dictionary(Of String, String) = New Dictionary(Of String, String)

            Dim dbListCopy As New List(Of Dictionary(Of String, String))
            For Each dicOGM In dbList
                dbListCopy.Add(New Dictionary(Of String, String)(dicOGM))
            Next

            ' The record whose ID comes from the browser is looked up once, before the loop. Every
            ' row with a blank password then uses this same record.
            dicFindInfo.Add(OGM.sOrgaID, browserData(OGM.sOrgaID))  'ブラウザから渡された企業ID

            Dim findChek = dbOGM.createWhere(dicFindInfo, True, True, True, False)
            Dim dictCus As New Dictionary(Of String, String)

            If dbOGM.DBSelectCount(findChek, True) > 0 Then
                dbOGM.DBSelect(findChek, "", "", Nothing, 0, True)
                ' dictCus stays empty when no record matches, and the blank-password branch checks
                ' this.
                dictCus = dbOGM.getRow2dc(Nothing)
            End If


            '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
            '====【データチェック】=============================================
            '--------------------------------------------------------------

            For Each PGM In dbListCopy
                iRowNum += 1
                strErrMSG = ""
                dicFindInfo.Clear()

                '------------------------------------
                'キーの項目チェック
                For Each keyName As String In dbOGM.GetTableKey
                    '全角半角の正規化
                    Dim newStr As String = StrConv(PGM(keyName), VbStrConv.Narrow)
                    'キーの項目が正規化後に変更されていれば処理終了
                    If Not newStr.Equals(PGM(keyName)) Then
                        ErrMSG &= "%DataCheck_Msg_Err002_0%" & keyName & "%DataCheck_Msg_Err002_1%"
                        b_ret = False
                        ' Unlike the delete check, a key-format error ends checking of all rows at
                        ' once. Rows after it are neither checked nor converted.
                        Exit Try
                    End If
                Next

                '【空白チェック】
                '------------------------------------
                For Each KeyName As String In PGM.Keys
                    strColErrMSG = ""
                    '----------------------------------
                    '[空白のチェック]
                    '----------------------------------

                    '■セミコロンのチェック
                    If clsCommon.isInStr_Semicolon(PGM(KeyName).ToString) Then
                        ' The sOshirase column may contain semicolons; every other column gets an
                        ' error for them.
                        If Not KeyName = "sOshirase" Then
                            'エラーメッセージ作成
                            strColErrMSG &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                        End If
                    End If

                    '****************************************************************
                    '[フォーマットチェック]
                    '************************************************
                    Select Case KeyName
                        Case OGM.sOrgaID
                        Case OGM.sPassword

                            ' Makes sure each row that has a password also carries a salt column.
                            ' Add is guarded because it fails on an existing key.
                            If Not dbList(iRowNum - 1).Keys.Contains(OGM.salt) Then
                                dbList(iRowNum - 1).Add(OGM.salt, "")
                            End If

                            '入力されていない場合
                            If PGM(KeyName).Equals("") Then
                                ' A blank password keeps the stored hash and salt of the existing
                                ' record, so saving the form without a password does not overwrite
                                ' it. With no existing record, the method only logs.
                                If dictCus.Count > 0 Then
                                    dbList(iRowNum - 1)(KeyName) = dictCus(KeyName)
                                    dbList(iRowNum - 1)(OGM.salt) = dictCus(OGM.salt)
                                Else
                                    clsLog.Debug("新規登録企業にパスワードなし", Nothing)
                                    clsLog.Err("%DataCheck_Msg_Err010%", Nothing)
                                End If
                            Else
                                Dim strSalt As String = ""
                                ' A new salt is made when the row has no salt or a blank one;
                                ' otherwise the supplied salt is reused, so the same input gives
                                ' the same hash.
                                If Not PGM.ContainsKey(OGM.salt) OrElse clsCommon.DBNull2String(PGM(OGM.salt)).Equals("") Then
                                    Do
                                        ' GeneratePassword(8, 0) gives 8 characters with no
                                        ' required non-alphanumeric minimum. Salts containing ";"
                                        ' are redrawn, matching the semicolon rule applied to the
                                        ' other columns.
                                        strSalt = System.Web.Security.Membership.GeneratePassword(8, 0)
                                    Loop While strSalt.Contains(";")
                                    dbList(iRowNum - 1)(OGM.salt) = strSalt
                                Else
                                    strSalt = PGM(OGM.salt)
                                End If

                                ' The plaintext in dbList is replaced by its salted hash; the copy
                                ' still holds the plaintext.
                                dbList(iRowNum - 1)(KeyName) = cKey.HashPassword(PGM(KeyName).ToString, strSalt)
                            End If

                        ' Deletion-timestamp columns pass through unchanged.
                        Case OGM.DelAtMark, "DelAt"

                        Case OGM.iInputRestrictIppan,
                             OGM.iInputRestrictShonin
                            ' Checkbox values are stored as numbers: "on" becomes 1, and anything
                            ' else, including blank, becomes 0. Both are stored in the string
                            ' dictionary as "1" or "0".
                            dbList(iRowNum - 1)(KeyName) = IIf(PGM(KeyName).ToString.Equals("on"), 1, 0)

                        Case OGM.ShoninCheck_MSD,
                            OGM.ShoninCheck_ADM
                            ' Any value containing "2" becomes 2. For example "1,2" gives "2";
                            ' other values are kept as they are.
                            dbList(iRowNum - 1)(KeyName) = IIf(PGM(KeyName).ToString.Contains("2"), 2, PGM(KeyName))

                        Case OGM.iGaikinFlg
                            Select Case PGM(KeyName).ToString
                                ' Only 1 to 4 are kept; blank, "5" or any other value is replaced
                                ' by 0.
                                Case "1", "2", "3", "4"

                                Case Else
                                    dbList(iRowNum - 1)(OGM.iGaikinFlg) = 0

                            End Select

                        Case Else

                    End Select


                    If Not strColErrMSG.Equals("") Then
                        strErrMSG &= vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(KeyName) & vbCrLf & strColErrMSG
                    End If
                Next

                If strErrMSG.Length > 0 Then
                    'エラーメッセージの設定
                    ErrMSG &= iRowNum.ToString() & "%DataCheck_str_RowNum%" & strErrMSG
                    ' Column errors mark the row but, unlike key errors, checking continues with
                    ' the following rows.
                    b_ret = False
                End If

            Next

            ' Counting characters is the same as a non-zero length. Text already in ErrMSG when
            ' the method is called also makes the result False.
            If ErrMSG.Count > 0 Then
                b_ret = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            b_ret = False

        End Try
        Return b_ret
    End Function

#End Region

End Class
