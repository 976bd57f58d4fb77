' Builds the filter and sort order for listing the parts-permission table, and validates imported
' rows before they are deleted or registered. createPageWhere combines non-empty browser values
' with a mandatory condition on the logged-in user's organization, so it needs dc_loginADM to be
' set first. deleteDataCheck checks that every row already exists and belongs to the user's
' organization, then removes failing rows from the caller's list and returns them as CSV.
' registerDataChecklist applies per-column rules and only reports errors. Both checkers append
' percent-delimited message keys to ErrMSG, row by row.
Option Strict Off
Imports System.Data.SqlClient

Partial Public Class DataCheck_SelectPartsPermission
    Inherits DataCheck_base

    Public Sub New()
    End Sub

    ''' <summary>
    ''' ページ表示に関する機能　データを抽出するＳＱＬの生成
    ''' </summary>
    ''' <param name="dbList">データベース上の項目を集めた場合</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Dim strsqlRet As String = ""

        ' Without login data no filter can be built, so the error is logged and an empty string is
        ' returned.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            Dim browserWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' Values are read through this object's default indexer, not from browserData itself.
            ' Keys whose value is empty are skipped, so they do not narrow the result.
            If Not IsNothing(browserData) Then			'ブラウザから渡された中身があるなら条件として使う項目を抜き出す
                For Each key As String In browserData.Keys
                    If Not Me(key).Equals("") Then browserWhere.Add(key, Me(key))
                Next
            End If
            Dim initWhere As String = dbList.createWhere(browserWhere, True, True, True, False)        'Where条件の成型
            ' The dictionary is reused for the organization condition. That condition is always
            ' added, so the listing is limited to the user's organization whatever the browser
            ' sends.
            browserWhere.Clear()

            browserWhere.Add(tblSelPrtPermission.sOrgaID, dc_loginADM(ADM.sOrgaID))
            ' " AND " is added only after a non-empty browser condition. With no browser input the
            ' result is just the organization condition; with one it is "<browser condition> AND
            ' <organization condition>".
            If Not initWhere.Equals("") Then initWhere &= " AND "
            strsqlRet = initWhere & dbList.createWhere(browserWhere, False, True, True, False)
            clsLog.Debug("createPageWhere = " & strsqlRet, Nothing)
        End If

        Return strsqlRet

    End Function

    ''' <summary>
    ''' ページ表示に関する機能　データの表示順序
    ''' </summary>
    ''' <returns>項目名称の羅列</returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' The order is fixed and does not depend on dblist: organization, then kyoten code, then
        ' parts ID, then file.
        Return tblSelPrtPermission.sOrgaID & "," & tblSelPrtPermission.sKyotenCode & "," & tblSelPrtPermission.sPartsID & "," & tblSelPrtPermission.sFile
    End Function

    ''' <summary>
    ''' 引数に渡されたリストをチェックし、引数を返す
    ''' </summary>
    ''' <param name="dbList">DBへのイメージがList(of Dictionary)に詰められたもの</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="ErrCsv">エラーのあった行のみのcsv形式のデータ</param>
    ''' <param name="DBConnection">DBの接続先</param>
    ''' <returns>True:エラーなし、False:エラーあり</returns>
    ''' <remarks>取得したデータの個数が存在しないときエラーとして扱う</remarks>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)) _
                                            , ByRef ErrMSG As String _
                                            , ByRef ErrCsv As String _
                                            , ByRef DBConnection As clsDBConnection) As Boolean
        ' Stays True unless an empty list, a row error or an exception is met.
        Dim retBool As Boolean = True

        Dim clog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        '処理：DBデータ取得
        clog.importLog("%ImportLog_msg_DataCheck001%", 0, False)          'dataチェック開始
        clsLog.Debug("deleteDataChek開始", Nothing)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            ' An empty list fails at once with only the error key, and ErrCsv is left unchanged.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                retBool = False
                Return retBool
            End If

            Dim checkStr As String = ""
            Dim errLine As String = ""
            Dim rows As Integer = 0
            Dim dbDT As clsDataTable = New clsDataTable(tblSelPrtPermission.tablename, DBConnection)

            Dim sqlWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' The loop reads copies. dbList itself is changed only after the loop, by index, and
            ' copyList keeps the same order, so those indexes still match.
            Dim copyList As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            For Each item As Dictionary(Of String, String) In dbList
                copyList.Add(New Dictionary(Of String, String)(item))
            Next

            Dim err_List As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            Dim remove_rows As List(Of Integer) = New List(Of Integer)
            For Each line As Dictionary(Of String, String) In copyList      'チェックするCSV1行（Dictionary）ごとに繰り返し
                ' rows is the 1-based row number used in messages; remove_rows stores rows - 1,
                ' the 0-based index into dbList.
                rows += 1                          'エラーの行数としてカウント

                errLine = ""
                sqlWhere.Clear()
                For Each tk As String In dbDT.GetTableKey        '検証要：テーブルキーのデータに半角文字以外のものが入っている
                    ' Narrow conversion turns full-width characters into half-width ones, so a
                    ' changed value means the key held wide characters. If a row lacks a key
                    ' column, the indexer throws and the Catch below turns that into the message.
                    Dim tmpKey As String = StrConv(line(tk), VbStrConv.Narrow)
                    If Not tmpKey.Equals(line(tk)) Then errLine &= "%DataCheck_Msg_Err002_0%" & tk & "%DataCheck_Msg_Err002_1%"
                    sqlWhere(tk) = line(tk)
                Next

                Dim tmpSQL As String = dbDT.createWhere(sqlWhere, False, True, True, False)           'このDictionary(line)を使用して全てのテーブルキーを指定したWhere文を生成
                ' A delete target must already exist. A match on all table keys passes, and a
                ' count of 0 adds the not-found error.
                If dbDT.DBSelectCount(tmpSQL, True) > 0 Then     '行が見つかったら「DBと重複する行がある」エラーはしない
                Else
                    errLine &= "%DataCheck_Msg_Err003%" & vbNewLine
                End If

                ' Every column is checked for semicolons. The organization column must also match
                ' the login organization, ignoring case, so "ABC" and "abc" pass.
                For Each k As String In line.Keys      '検証要：登録するデータのテーブルキー以外の値で禁制文字が入っている
                    checkStr = ""

                    If clsCommon.isInStr_Semicolon(line(k).ToString) Then
                        checkStr &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbNewLine
                    End If

                    Select Case k
                        Case tblSelPrtPermission.sOrgaID
                            If Not line(k).ToLower.Equals(dc_loginADM(k).ToLower) Then
                                checkStr &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbNewLine
                            End If
                        Case Else
                    End Select

                    ' A column heading is written only when that column has a problem. The column
                    ' name is HTML-encoded because the message may be shown on a page.
                    If Not checkStr.Equals("") Then
                        errLine &= vbNewLine & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(k) & vbNewLine
                        errLine &= checkStr
                    End If
                Next

                ' A failing row adds its message, goes into err_List for the CSV, and has its
                ' index queued for removal.
                If errLine.Length > 0 Then
                    ErrMSG &= rows.ToString & "%DataCheck_str_RowNum%" & errLine
                    err_List.Add(New Dictionary(Of String, String)(line))
                    remove_rows.Add(rows - 1)
                End If
            Next
            ' The test is on ErrMSG, not on remove_rows, so any text the caller passed in also
            ' makes the result False.
            If ErrMSG.Length > 0 Then
                retBool = False

                '後ろからかつ、削除対象のみを消す
                remove_rows.Sort()
                ' Removing in descending order keeps the pending indexes valid. For {1, 3}, index
                ' 3 goes first; removing 1 first would shift the old row 3 to index 2.
                remove_rows.Reverse()
                For Each rowNum As Integer In remove_rows
                    dbList.RemoveAt(rowNum)
                Next

                '除外されたデータ一覧をCSV出力する
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(err_List, ",", Nothing, Nothing, Nothing, "", Nothing)

                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' ErrMSG is replaced, not appended to. If the exception comes before the removal loop,
            ' dbList is unchanged.
            ErrMSG = ex.Message
            retBool = False
        End Try

        Return retBool                      '戻り値を返す

    End Function

    ''' <summary>
    ''' 引数に渡されたリストをチェックし、引数を返す
    ''' </summary>
    ''' <param name="dbList">DBへのイメージがList(of Dictionary)に詰められたもの</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="DBConnection">DBの接続先</param>
    ''' <param name="cKey">暗号解読ツール</param>
    ''' <returns>Trueエラーなし、Falseエラーあり</returns>
    ''' <remarks></remarks>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)) _
                                            , ByRef ErrMSG As String _
                                            , ByRef DBConnection As clsDBConnection _
                                            , ByRef cKey As clsCipher_Decording) As Boolean
        Dim retBool As Boolean = True           '戻り値：エラーが１つでもあったときにFalseに変更する

        Dim clog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            Dim checkStr As String = ""
            Dim errLine As String = ""
            Dim rows As Integer = 0
            Dim dbDT As clsDataTable = New clsDataTable(tblSelPrtPermission.tablename, DBConnection)
            Dim rowNum As Integer = 0

            Dim retRecord As Dictionary(Of String, String) = New Dictionary(Of String, String)

            'コピーしてから回す。中身を書き換える処理の場合エラーになるため
            Dim copyList As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            For Each item As Dictionary(Of String, String) In dbList
                copyList.Add(New Dictionary(Of String, String)(item))
            Next
            For Each line As Dictionary(Of String, String) In copyList
                rows += 1
                errLine = ""
                retRecord.Clear()

                If errLine.Length = 0 Then
                    For Each k As String In line.Keys
                        checkStr = ""
                        ' checkDataCommon gives the base result for each column. The pipe check
                        ' below is appended to it.
                        checkStr = checkDataCommon(line(k), k, dbDT)

                        '2019/11/19　エラーは全て終わってから表示
                        '３．検証要：登録するデータのテーブルキー以外の値で禁制文字が入っている
                        If line(k).Contains("|") Then
                            checkStr &= "%Common_Msg_alert013%" & vbNewLine
                        End If

                        ' The column cases below assign checkStr with "=" rather than append, so a
                        ' column-specific error replaces any earlier common or pipe message for
                        ' that column.
                        Select Case k
                            Case tblSelPrtPermission.sOrgaID
                                If Not line(k).ToLower.Equals(dc_loginADM(k).ToLower) Then      '検証要：登録されている所属情報とログインユーザーの所属が一致しない
                                    checkStr = "%DataCheck_Msg_Err005%(" & dc_loginADM(k) & ")"
                                Else
                                    ' The original dbList and the 0-based index are passed, not
                                    ' the copy being iterated. Any change made there lands in the
                                    ' caller's row.
                                    setOrgaIDFromDatabaseValue(dbList, rows - 1, k)
                                End If

                            ' An empty parts ID is accepted. Otherwise a comma gives the
                            ' forbidden-character error, and failing the half-width test gives the
                            ' type error; only the first of these applies.
                            Case tblSelPrtPermission.sPartsID
                                'パーツチェックは必須ではない
                                If line(k).Equals("") Then
                                Else
                                    If clsCommon.isInStr_Comma(line(k)) Then
                                        checkStr = "%DataCheck_Msg_Err104%"           '禁則エラーを設定する
                                    ElseIf Not clsCommon.isString_Hankaku(line(k)) Then       '半角英数
                                        checkStr = "%DataCheck_Msg_Err016%"           '型に合わない文字列が含まれています。
                                    End If
                                End If

                            ' Unlike parts ID, an empty kyoten code is an error. Non-empty values
                            ' get the same comma and half-width checks.
                            Case tblSelPrtPermission.sKyotenCode
                                If line(k).Equals("") Then      '検証要：キーの値が空白
                                    checkStr = "%DataCheck_Msg_Err006%"
                                Else
                                    If clsCommon.isInStr_Comma(line(k)) Then
                                        checkStr = "%DataCheck_Msg_Err104%"           '禁則エラーを設定する
                                    ElseIf Not clsCommon.isString_Hankaku(line(k)) Then       '半角英数
                                        checkStr = "%DataCheck_Msg_Err016%"           '型に合わない文字列が含まれています。
                                    End If
                                End If

                            ' The file column is only checked for being empty.
                            Case tblSelPrtPermission.sFile
                                If line(k).Equals("") Then      '検証要：キーの値が空白
                                    checkStr = "%DataCheck_Msg_Err006%"
                                End If

                            Case Else

                        End Select

                        If Not checkStr.Equals("") Then
                            errLine &= vbNewLine
                            ' Each error block gives the message, the physical column name, its
                            ' logical name from clsCommon, and the value. The value is
                            ' HTML-encoded before its commas are converted.
                            errLine &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(checkStr) & vbNewLine
                            errLine &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & System.Web.HttpUtility.HtmlEncode(k) & vbNewLine
                            errLine &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(tblSelPrtPermission.tablename, k) & vbNewLine
                            errLine &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(line(k))) & vbNewLine
                        End If
                    Next
                End If

                If errLine.Length > 0 Then                  'エラーがあった場合
                    ErrMSG &= rows.ToString & "%DataCheck_str_RowNum%" & errLine
                    retBool = False
                Else
                    ' The OK entry goes to the import log once for each row without errors.
                    clog.importLog("%ImportLog_msg_DataCheck002%", 0, True)         'dataチェックOK
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)

                End If

            Next

            ' Count on a String counts its characters, so any accumulated text, including text
            ' passed in, makes the result False. Unlike the delete check, no rows are removed from
            ' dbList.
            If ErrMSG.Count > 0 Then
                retBool = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' As in the delete check, the exception message replaces whatever ErrMSG had gathered.
            ErrMSG = ex.Message
            retBool = False
        End Try

        Return retBool                      '戻り値を返す

    End Function

End Class
