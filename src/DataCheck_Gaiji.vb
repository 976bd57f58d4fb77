' Validates rows for the Gaiji master table (tblGaiji) and builds the search condition for its
' list page. createPageWhere turns the browser's search fields into a WHERE clause and adds a
' numeric range on the kaku number column. deleteDataCheck requires each row's key values to be
' half-width and to match a stored record, then removes failing rows from the caller's list and
' returns them as CSV. registerDataChecklist runs the base per-column check plus column-specific
' rules, and it may rewrite the font code in the caller's list in place. Both check methods read
' copies of the rows, add messages to the ByRef ErrMSG under 1-based row numbers, and return False
' on any error or exception.
Imports log4net

''' <summary>
''' 外字マスタのデータチェッククラス
''' </summary>
Public Class DataCheck_Gaiji
    Inherits DataCheck_base
    ''' <summary>
    ''' Builds the list-page WHERE text from browserData. When dc_loginADM is not set, it only logs
    ''' an error and returns an empty string.
    ''' </summary>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Createpagewhere = ""

        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            Dim htWhere As New Dictionary(Of String, String)
            Dim fromTo As String = ""
            If Not IsNothing(browserData) Then
                For Each key In browserData.Keys
                    Select Case key
                        '案件番号に関しての項目を処理する（From To）
                        Case "txtKakuFrom"
                            ' The range clause is added only when the From field is non-empty and
                            ' both From and To parse as decimals. NumberStyles.Number accepts
                            ' thousands separators, so "1,000" becomes 1000. A blank or unparsable
                            ' To value drops the whole range.
                            If Not Me.Item("txtKakuFrom").Equals("") Then
                                Dim kakuFrom As Decimal
                                Dim kakuTo As Decimal
                                If Decimal.TryParse(Me.Item("txtKakuFrom"), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, kakuFrom) AndAlso
                                   Decimal.TryParse(Me.Item("txtKakuTo"), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, kakuTo) Then
                                    ' Values are written back out with the invariant culture, so
                                    ' the SQL text uses "." as the decimal point whatever the
                                    ' server culture. From "1" and To "5" give "( col >= 1 AND col
                                    ' <= 5 )", where col is the column named by tblGaiji.lKakuNum.
                                    fromTo &= "( " & tblGaiji.lKakuNum & " >= " & kakuFrom.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND " & tblGaiji.lKakuNum & " <= " & kakuTo.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )"
                                End If
                            End If
                            '通常のモジュール
                        Case Else
                            ' Every other browser field goes to createWhere, even when it is
                            ' empty. Per the comment below, createWhere handles multiple columns
                            ' and LIKE matching.
                            htWhere.Add(key, Me(key))
                    End Select

                Next
            End If

            'hsWhereに格納したものをもとにWhere文生成（ユーザ、グループともに、複数列に対応、Like指定あり）
            Dim Where As String = dbList.createWhere(htWhere, True, True, True, False)

            htWhere.Clear()

            htWhere.Clear()

            ' The range clause is joined with AND after the generic conditions, or it stands alone
            ' when there are none.
            If Not fromTo.Equals("") Then
                If Not Where.Equals("") Then Where &= " AND "
                Where &= fromTo
            End If

            Createpagewhere = Where

            clsLog.Debug("createPageWhere = " & Createpagewhere, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Checks the rows chosen for deletion, removes every failing row from dbList, and hands the
    ''' failing rows back through ErrCsv. A True result means no messages were produced.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        deleteDataCheck = True
        Dim IL As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        IL.importLog("%ImportLog_msg_DataCheck001%", 0, False)    '機能メッセージ番号

        clsLog.Debug("deleteDataCheck開始", Nothing)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            ' An empty list is reported as an error and stops the checks.
            If dbList.Count < 1 Then ErrMSG = "%DataCheck_Msg_Err001%" : deleteDataCheck = False : Exit Try

            Dim msgRow As String = ""   'ErrMSGに追加する行ごとのメッセージ
            Dim msg As String = ""      'msgRowに追加するメッセージ

            'データの整合性チェック
            Dim RowNumber As Integer = 0     'csvの行番号

            Dim dt As New clsDataTable(tblGaiji.tableName, DBConnection)
            Dim ht As New Dictionary(Of String, String)
            Dim ErrdbList As New List(Of Dictionary(Of String, String))
            ' The rows are copied so the checks read a snapshot. dbList itself changes only after
            ' the loop, when failing rows are removed by index.
            For Each row In dbList
                ErrdbList.Add(New Dictionary(Of String, String)(row))
            Next

            Dim delErrDBList As New List(Of Dictionary(Of String, String))
            Dim delErrRowdbList As New List(Of Integer)       '削除対象（順番を入れて調査）

            For Each row In ErrdbList
                RowNumber += 1
                'Trimに一部不安な情報域があるため、スペースを見つけたらエラーにする
                msg = ""
                ' Each primary key value is stored in ht for the existence query. It is also
                ' compared with its StrConv Narrow form: any full-width character makes the two
                ' differ and adds an error naming the column.
                For Each key In dt.GetTableKey
                    ht(key) = row(key)
                    Dim tmp As String = StrConv(row(key), VbStrConv.Narrow)
                    If Not tmp.Equals(row(key)) Then
                        msg &= "%DataCheck_Msg_Err002_0%" & key & "%DataCheck_Msg_Err002_1%"
                    End If
                Next

                'キーチェック
                Dim Where As String = dt.createWhere(ht, False, True, True, False)
                ' createWhere gets False as its first flag here, unlike the page search. A count
                ' of zero or less means no stored record matches the key, and the row is flagged.
                Dim Count As Integer = dt.DBSelectCount(Where, True)
                If Count <= 0 Then
                    msg &= "%DataCheck_Msg_Err003%" & vbCrLf
                End If
                Dim msgColumn As String = ""    'msgRowに追加するメッセージ

                ' Every column is scanned for semicolons. A column heading is added to msg only
                ' when that column produced a message.
                For Each key In row.Keys
                    msgColumn = ""
                    'セミコロン混入チェック
                    If isInStr_Semicolon(row(key).ToString) Then
                        msgColumn &= gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If
                    'キーごとのチェック
                    Select Case key
                        Case tblGaiji.lID
                            '別処理

                        Case Else

                    End Select

                    If Not msgColumn.Equals("") Then
                        msg &= vbCrLf & gTab(0) & "%DataCheck_str_Column%" & "：" & key & vbCrLf
                        msg &= msgColumn
                    End If
                Next

                ' A flagged row adds its 1-based number and messages to ErrMSG, a copy of itself
                ' to delErrDBList for the CSV, and its 0-based index for removal.
                If msg.Length > 0 Then
                    ErrMSG &= RowNumber.ToString & "%DataCheck_str_RowNum%" & msg
                    delErrDBList.Add(New Dictionary(Of String, String)(row))

                    delErrRowdbList.Add(RowNumber - 1)
                End If

            Next

            If ErrMSG.Length > 0 Then
                'エラーになったデータをリストから削除
                deleteDataCheck = False
                ' Indices are removed in descending order so each RemoveAt leaves the lower
                ' indices valid. With failures at indices 1 and 3 of five rows, 3 goes first, then
                ' 1, leaving three rows.
                delErrRowdbList.Sort()
                delErrRowdbList.Reverse()
                For Each delRow In delErrRowdbList
                    dbList.RemoveAt(delRow)
                Next

                ' The failing rows are serialised with a comma separator and returned through
                ' ErrCsv.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(delErrDBList, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            ' Any exception replaces ErrMSG with its message and makes the result False.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            deleteDataCheck = False
        End Try

    End Function

    ''' <summary>
    ''' Validates rows for registration. Failing rows are reported but not removed, and the only
    ''' change to dbList is the uppercased font code.
    ''' </summary>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        registerDataChecklist = True

        Dim IL As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        Dim htWhere As New Dictionary(Of String, String)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            Dim msgRow As String = ""   'ErrMSGに追加する行ごとのメッセージ
            Dim msg As String = ""      'msgRowに追加するメッセージ

            'データの整合性チェック
            Dim RowNumber As Integer = 0     'csvの行番号

            Dim GDt As New clsDataTable(tblGaiji.tableName, DBConnection)

            '外字番号のチェックをするカウンタ
            Dim countMAX As Integer = 0
            Dim dt As New clsDataTable(tblGaiji.tableName, DBConnection)

            Dim htTmp As New Dictionary(Of String, String)
            Dim ErrdbList As New List(Of Dictionary(Of String, String))
            For Each row In dbList
                ErrdbList.Add(New Dictionary(Of String, String)(row))
            Next

            For Each row In ErrdbList
                RowNumber += 1

                msgRow = ""
                htTmp.Clear()
                For Each key In row.Keys

                    Dim allCheck As Boolean = False

                    msg = ""

                    ' checkDataCommon's message is the default. The column cases below assign msg
                    ' outright, so a column-specific error replaces the common one instead of
                    ' adding to it.
                    msg = checkDataCommon(row(key), key, dt)

                    Select Case key
                        Case tblGaiji.lID
                            '別処理
                        Case tblGaiji.sConvFontCode
                            '「大文字の16進数以外を指定 → エラー」
                            Dim tmp As String = row(key).ToUpper
                            Dim flgNG As Boolean = False
                            If Not allCheck Then
                                If Not System.Text.RegularExpressions.Regex.IsMatch(tmp, "^[0-9A-F]+$") Then
                                    msg = "%DataCheck_Msg_Err103%"
                                    flgNG = True
                                End If
                            End If

                            ' A valid code is written back in uppercase, e.g. "1A2B". The write
                            ' goes to the caller's dbList at the row's 0-based index, not to the
                            ' copy being iterated.
                            If Not flgNG Then dbList(RowNumber - 1)(key) = tmp

                        Case tblGaiji.sYomi
                            '「4文字より長い場合 → エラー」
                            If row(key).Length > 4 Then
                                ' The leading digit is the length limit shown with the shared
                                ' too-long message. For example, "abcde" (5 characters) fails.
                                msg = "4%DataCheck_Msg_Err107%"
                            End If

                            '「1文字じゃない場合 → エラー」
                        Case tblGaiji.sOyamoji
                            Dim si As New Globalization.StringInfo(row(key))
                            ' Text elements are counted rather than Length, so a surrogate pair,
                            ' or a letter with a combining mark, counts as one character.
                            If si.LengthInTextElements > 1 Then
                                msg = "1%DataCheck_Msg_Err107%"
                            End If

                            '外字番号
                        Case tblGaiji.lKakuNum

                            ' 「条件：数字 → 02:レンジエラー」
                            If row(key).Equals("") Then
                                msg = "%DataCheck_Msg_Err006%"
                            ElseIf Not IsNumeric(row(key)) Then
                                msg = "0～99%DataCheck_Msg_Err106%"
                            Else
                                Dim kaku As Integer
                                ' IsNumeric accepts values that Integer.TryParse rejects, such as
                                ' "5.5", so these also get the 0–99 range message. "100" and "-1"
                                ' fail the range.
                                If Not Integer.TryParse(row(key), kaku) OrElse kaku < 0 Or kaku > 99 Then msg = "0～99%DataCheck_Msg_Err106%"
                            End If

                            '外字の種類
                        Case tblGaiji.lGaijiType
                            ' 「条件：数字 → 02:レンジエラー」
                            If row(key).Equals("") Then
                                msg = "%DataCheck_Msg_Err006%"
                            ElseIf Not IsNumeric(row(key)) Then
                                msg = "0～99%DataCheck_Msg_Err106%"
                            Else
                                Dim kaku As Integer
                                ' This uses the same rule as the kaku number: empty is a
                                ' required-field error, and anything other than a whole number
                                ' from 0 to 99 is a range error.
                                If Not Integer.TryParse(row(key), kaku) OrElse kaku < 0 Or kaku > 99 Then msg = "0～99%DataCheck_Msg_Err106%"
                            End If

                        Case Else

                    End Select

                    ' Each error block lists the message, the physical column name, the logical
                    ' name from getLogicalName, and the HTML-encoded value, with commas converted
                    ' by convertCommaToHtmlString.
                    If Not msg.Equals("") Then
                        msgRow &= vbCrLf
                        msgRow &= gTab(0) & convertCommaToHtmlString(msg) & vbCrLf
                        msgRow &= gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                        msgRow &= gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & getLogicalName("tblGaiji", key) & vbCrLf
                        msgRow &= gTab(0) & "%DataCheck_str_ValueTitle%" & convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(key))) & vbCrLf
                    End If
                Next

                ' A row with errors sets the result to False but stays in dbList. A clean row
                ' writes one progress entry to the import log.
                If msgRow.Length > 0 Then
                    ErrMSG &= RowNumber.ToString & "%DataCheck_str_RowNum%" & msgRow
                    registerDataChecklist = False
                Else
                    IL.importLog("%ImportLog_msg_DataCheck002%", 0, True)    '機能メッセージ番号 True設定時に改行
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                End If
            Next

            ' String.Count counts characters, so this is true whenever ErrMSG holds any text.
            If ErrMSG.Count > 0 Then
                registerDataChecklist = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If


        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            registerDataChecklist = False
        End Try

    End Function
End Class
