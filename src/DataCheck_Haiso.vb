' Validates rows for the tblHaiso table and builds the list-page search and sort order.
' createPageWhere keeps organisation-ID conditions separate from the other search fields and joins
' the two with AND; createPageOrderBy fixes the sort. deleteDataCheck requires half-width key
' values that match a stored record plus a non-empty organisation ID and code, then strips failing
' rows from the caller's list and returns them as CSV. registerDataChecklist applies the base
' column check, code-format rules and per-column length limits from set_HaisoMax, which reads them
' from the settings XML. Both check methods iterate copies of the rows and report through the
' ByRef ErrMSG under 1-based row numbers.
Imports log4net

''' <summary>
''' tblHaisoデータチェック用クラス
''' </summary>
Public Class DataCheck_Haiso
    Inherits DataCheck_base

    ''' <summary>
    ''' Returns an empty string, after logging an error, when dc_loginADM is not set.
    ''' </summary>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        createPageWhere = ""

        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            Dim htWhere As New Dictionary(Of String, String)
            Dim htUser As New Dictionary(Of String, String)
            If Not IsNothing(browserData) Then
                For Each key In browserData.Keys
                    Select Case key
                        '所属に関しての検索の場合
                        Case tblHaiso.sOrgaID
                            ' sOrgaID values go to htUser even when empty. The other fields are
                            ' added only when non-empty, so blank search boxes add no condition.
                            htUser.Add(key, Me(key))
                        Case Else
                            If Not Me.Item(key).Equals("") Then htWhere.Add(key, Me(key))
                    End Select
                Next
            End If

            'hsWhereに格納したものをもとにWhere文生成（ユーザ、グループともに、複数列に対応、Like指定あり）
            Dim Where As String = dbList.createWhere(htWhere, True, True, True, False)

            ' The organisation conditions are built with False as the first createWhere flag,
            ' unlike the other fields, and are appended with AND.
            If htUser.Count > 0 Then
                If Not Where.Equals("") Then Where &= " AND "
                Where &= dbList.createWhere(htUser, False, True, True, False)
            End If
            createPageWhere = Where

            clsLog.Debug("createPageWhere = " & createPageWhere, Nothing)
        End If
    End Function

    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' Orders by lSort first, with sHaisoCode breaking ties.
        createPageOrderBy = tblHaiso.lSort & "," & tblHaiso.sHaisoCode
    End Function

    ''' <summary>
    ''' Follows the same flow as the delete check for tblHaiso. It also reports an empty
    ''' organisation ID or code as a required-field error.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        deleteDataCheck = True
        Dim IL As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        IL.importLog("%ImportLog_msg_DataCheck001%", 0, False)    '機能メッセージ番号

        clsLog.Debug("deleteDataChek開始", Nothing)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            ' An empty list is reported as an error and stops the checks.
            If dbList.Count < 1 Then ErrMSG = "%DataCheck_Msg_Err001%" : deleteDataCheck = False : Exit Try

            Dim msgRow As String = ""   'ErrMSGに追加する行ごとのメッセージ
            Dim msg As String = ""      'msgRowに追加するメッセージ

            'データの整合性チェック
            Dim RowNumber As Integer = 0     'csvの行番号

            Dim dt As New clsDataTable(tblHaiso.tableName, DBConnection)
            Dim ht As New Dictionary(Of String, String)
            Dim ErrdbList As New List(Of Dictionary(Of String, String))
            For Each row In dbList
                ErrdbList.Add(New Dictionary(Of String, String)(row))
            Next

            Dim delErrDBList As New List(Of Dictionary(Of String, String))
            Dim delErrRowdbList As New List(Of Integer)       '削除対象（順番を入れて調査）

            For Each row In ErrdbList
                RowNumber += 1
                'Trimに一部不安な情報域があるため、スペースを見つけたらエラーにする
                msg = ""
                ' ht is cleared for each row, so only this row's key values reach the existence
                ' query.
                ht.Clear()
                For Each key In dt.GetTableKey
                    ht(key) = row(key)
                    Dim tmp As String = StrConv(row(key), VbStrConv.Narrow)
                    ' StrConv Narrow changes any full-width character, so a mismatch means the key
                    ' value is not fully half-width.
                    If Not tmp.Equals(row(key)) Then
                        msg &= "%DataCheck_Msg_Err002_0%" & key & "%DataCheck_Msg_Err002_1%"
                    End If
                Next

                'キーチェック
                Dim Where As String = dt.createWhere(ht, False, True, True, False)
                ' A count of zero or less means no stored record matches the key, and the row is
                ' flagged.
                Dim Count As Integer = dt.DBSelectCount(Where, True)
                If Count <= 0 Then
                    msg &= "%DataCheck_Msg_Err003%" & vbCrLf
                End If
                Dim msgColumn As String = ""    'msgRowに追加するメッセージ

                For Each key In row.Keys
                    msgColumn = ""
                    'セミコロン混入チェック
                    If isInStr_Semicolon(row(key).ToString) Then
                        msgColumn &= gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If
                    'キーごとのチェック
                    Select Case key
                        Case tblHaiso.sOrgaID
                            ' An empty organisation ID or code is reported for that column,
                            ' alongside any semicolon error.
                            If row(key).Equals("") Then msgColumn &= gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                        Case tblHaiso.sHaisoCode
                            If row(key).Equals("") Then msgColumn &= gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf
                        Case Else

                    End Select

                    If Not msgColumn.Equals("") Then
                        msg &= vbCrLf & gTab(0) & "%DataCheck_str_Column%" & "：" & key & vbCrLf
                        msg &= msgColumn
                    End If
                Next

                ' A flagged row adds its messages to ErrMSG, a copy of itself to the CSV list, and
                ' its 0-based index for removal.
                If msg.Length > 0 Then
                    ErrMSG &= RowNumber.ToString & "%DataCheck_str_RowNum%" & msg
                    delErrDBList.Add(New Dictionary(Of String, String)(row))

                    delErrRowdbList.Add(RowNumber - 1)
                End If

            Next

            If ErrMSG.Length > 0 Then
                'エラーになったデータをリストから削除
                deleteDataCheck = False
                ' Indices are sorted and reversed so removal runs from the highest index. For
                ' failures at indices 0 and 2, index 2 is removed before 0, which keeps both
                ' indices valid.
                delErrRowdbList.Sort()
                delErrRowdbList.Reverse()
                For Each delRow In delErrRowdbList
                    dbList.RemoveAt(delRow)
                Next

                ' The failing rows are returned comma-separated through ErrCsv.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(delErrDBList, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' Any exception replaces ErrMSG with its message and returns False.
            ErrMSG = ex.Message
            deleteDataCheck = False
        End Try

    End Function

    ''' <summary>
    ''' Validates rows for registration without removing any. Every failing row sets the result to
    ''' False and adds a message block to ErrMSG.
    ''' </summary>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        registerDataChecklist = True

        Dim IL As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            Dim msgRow As String = ""   'ErrMSGに追加する行ごとのメッセージ
            Dim msg As String = ""      'msgRowに追加するメッセージ

            'データの整合性チェック
            Dim RowNumber As Integer = 0     'csvの行番号

            ' The literal table name matches the one passed to getLogicalName below.
            Dim dt As New clsDataTable("tblHaiso", DBConnection)

            '外字番号のチェックをするカウンタ
            Dim countMAX As Integer = 0

            Dim htTmp As New Dictionary(Of String, String)
            Dim ErrdbList As New List(Of Dictionary(Of String, String))
            For Each row In dbList
                ErrdbList.Add(New Dictionary(Of String, String)(row))
            Next

            ' The limits are read once before the loop. If set_HaisoMax throws, the exception
            ' lands in the Catch below and becomes ErrMSG.
            Dim htStrMax As Dictionary(Of String, Integer) = set_HaisoMax()

            For Each row In ErrdbList
                RowNumber += 1

                msgRow = ""
                htTmp.Clear()
                For Each key In row.Keys
                    msg = ""

                    ' Cases that assign msg with "=" replace the common message, while those that
                    ' use "&=" add to it.
                    msg = checkDataCommon(row(key), key, dt)

                    Select Case key
                        Case tblHaiso.sOrgaID

                        Case tblHaiso.sHaisoCode
                            ' An empty code is allowed. Space, comma and non-half-width are
                            ' checked in that order, and only the first hit is reported.
                            If row(key).Equals("") Then
                                '空文字は許可する
                            ElseIf isInStr_Space(row(key)) Then
                                msg = "%DataCheck_Msg_Err015%"
                            ElseIf isInStr_Comma(row(key)) Then
                                msg = "%DataCheck_Msg_Err104%"
                            ElseIf Not isString_Hankaku(row(key)) Then
                                msg = "%DataCheck_Msg_Err016%"
                            End If
                            'ここだけ別処理
                            If row(key).Length > 20 Then
                                msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                            End If

                        Case tblHaiso.sHaisoName
                            ' The limit comes from set_HaisoMax, which defaults to 50 when the
                            ' setting is not numeric.
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                        Case tblHaiso.lSort
                            ' Sort order is required, and an empty value replaces any common
                            ' message.
                            If row(key).Equals("") Then
                                msg = "%DataCheck_Msg_Err006%"
                            End If
                        Case tblHaiso.lHaisoType

                        Case tblHaiso.sSendName
                            If row(key).Equals("") Then
                                '空文字は許可する
                            End If

                            ' An empty send name is accepted, but the length limit still applies
                            ' to any value.
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf

                        Case tblHaiso.sAdd1
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                        Case tblHaiso.sAdd2
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                        Case tblHaiso.sAdd3
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                        Case tblHaiso.sYubin
                            ' The postal code limit defaults to 8 rather than 50.
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                        Case tblHaiso.sTel
                            If row(key).Length > htStrMax(key) Then msg &= "%DataCheck_Msg_Err017%" & vbCrLf
                        Case Else

                    End Select

                    If Not msg.Equals("") Then
                        msgRow &= vbCrLf
                        msgRow &= gTab(0) & convertCommaToHtmlString(msg) & vbCrLf
                        msgRow &= gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                        msgRow &= gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & getLogicalName("tblHaiso", key) & vbCrLf
                        ' The value is HTML-encoded before commas are converted, so the message
                        ' can be shown as HTML.
                        msgRow &= gTab(0) & "%DataCheck_str_ValueTitle%" & convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(key))) & vbCrLf
                    End If
                Next

                ' A row with errors stays in dbList. A clean row writes one progress entry to the
                ' import log.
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

    ''' <summary>
    ''' Splits the HaisoInputMax setting on "|" and reads seven entries by position: name, send
    ''' name, postal code, address 1, 2 and 3, and phone. For example, "60|40|10|50|50|50|20" gives
    ''' a name limit of 60 and a postal limit of 10.
    ''' </summary>
    Protected Function set_HaisoMax() As Dictionary(Of String, Integer)
        Dim HaisoMax As New Dictionary(Of String, Integer)
        Dim HaisoInputMax As New List(Of String)
        HaisoInputMax.AddRange(Microsoft.VisualBasic.Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoInputMax), "|"))
        Dim count As Integer = 0
        ' A non-numeric entry falls back to the default, which is 50 for the name.
        Dim cutCount As Integer = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 50))
        HaisoMax.Add(tblHaiso.sHaisoName, cutCount)
        count += 1

        cutCount = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 50))
        HaisoMax.Add(tblHaiso.sSendName, cutCount)
        count += 1

        ' The third entry is the postal code limit, with a default of 8.
        cutCount = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 8))
        HaisoMax.Add(tblHaiso.sYubin, cutCount)
        count += 1

        cutCount = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 50))
        HaisoMax.Add(tblHaiso.sAdd1, cutCount)
        count += 1

        cutCount = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 50))
        HaisoMax.Add(tblHaiso.sAdd2, cutCount)
        count += 1

        cutCount = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 50))
        HaisoMax.Add(tblHaiso.sAdd3, cutCount)
        count += 1

        ' The seventh entry is the phone limit. If the setting has fewer than seven entries, the
        ' list indexer throws at the first missing position.
        cutCount = Integer.Parse(If(IsNumeric(HaisoInputMax(count)), Integer.Parse(HaisoInputMax(count)), 50))
        HaisoMax.Add(tblHaiso.sTel, cutCount)

        Set_HaisoMax = HaisoMax

    End Function
End Class
