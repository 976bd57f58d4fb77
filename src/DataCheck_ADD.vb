''' <summary>
''' Supplies the add-master screen's search filter and sort order, and the checks run before
''' deleting or registering rows, building on DataCheck_base members such as Item, browserData,
''' dc_loginADM, dc_loginOGM and checkDataCommon. The filter and the row checks switch on the same
''' condition. When the MakeSideADDMente setting is "ON" and the login organisation ID is "0", rows
''' of any organisation are allowed; otherwise everything is tied to the login organisation. Both
''' check functions loop over copies of the incoming rows, collect problems into one ErrMSG text
''' grouped by 1-based row number, and return False when any row fails.
''' </summary>
Public Class DataCheck_ADD : Inherits DataCheck_base

#Region "一覧検索用のwhereを作成します"
    ''' <summary>
    ''' 一覧検索用のwhereを作成します
    ''' </summary>
    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        createPageWhere = ""

        ' dc_loginADM is read further down, so without it no filter can be built; the function
        ' logs the problem and returns the empty string set above.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Exit Function
        End If

        Dim d As New Dictionary(Of String, String)
        ' Only filled-in search fields become conditions: "-1" for print side and "0" for type
        ' mean no selection, and any other field is skipped when empty. For example, lPrintSide
        ' "-1", lType "2" and an empty sOfficeName leave only lType = "2" in d.
        If Not IsNothing(browserData) Then
            For Each key As String In browserData.Keys
                Select Case key
                    Case tblAddMaster.lPrintSide
                        If Me.Item(key).Equals("-1") Then
                            Continue For
                        End If
                        d.Add(key, Item(key))
                    Case tblAddMaster.lType
                        If Me.Item(key).Equals("0") Then
                            Continue For
                        End If

                        d.Add(key, Item(key))
                    Case Else
                        If Not Me.Item(key).Equals("") Then
                            d.Add(key, Item(key))
                        End If
                End Select
            Next
        End If

        ' In cross-organisation mode the organisation field is dropped from the ordinary filter,
        ' because the organisation condition is rebuilt separately below from SearchOrgaID. And
        ' does not short-circuit, so dc_loginADM is read even when the setting is off.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            d.Remove(tblAddMaster.sOrgaID)
        End If

        '通常の値でWhereを作る
        Dim defWhere As String = dbList.createWhere(d)

        '「共通」のデータを出力するためのWhereを作る
        d.Clear()
        ' d is reused for the organisation condition alone. In cross-organisation mode an entry is
        ' added only when SearchOrgaID was sent with a non-empty value, so a blank search field
        ' adds no organisation entry to d.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            If Not IsNothing(browserData) AndAlso browserData.ContainsKey("SearchOrgaID") AndAlso browserData("SearchOrgaID").Length > 0 Then
                d.Add(ADM.sOrgaID, browserData("SearchOrgaID"))
            End If
            ' " AND " is inserted only when both the ordinary filter and an organisation condition
            ' exist, so the join never starts or ends with AND.
            If Not defWhere.Equals("") AndAlso d.Count > 0 Then
                defWhere = defWhere & " AND "
            End If
            createPageWhere = defWhere & dbList.createWhere(d)

        Else
            ' Outside cross-organisation mode the login organisation is always added, so d is
            ' never empty here and only defWhere needs checking before joining.
            d.Add(tblAddMaster.sOrgaID, dc_loginADM(ADM.sOrgaID))
            If Not defWhere.Equals("") Then
                defWhere = defWhere & " AND "
            End If
            createPageWhere = defWhere & dbList.createWhere(d, False)
        End If

        clsLog.Debug("createPageWhere = " & createPageWhere)
    End Function
#End Region

#Region "データ一覧ページ用、並び順の条件(SQL)を作成します。"
    ''' <summary>
    ''' データ一覧ページ用、並び順の条件(SQL)を作成します。
    ''' </summary>
    Public Overrides Function createPageOrderBy(dblist As clsDataTable) As String
        '組織順、表示順、付加タイプ、ソート、事業所コード
        createPageOrderBy = tblAddMaster.sOrgaID & " , " & tblAddMaster.lPrintSide & " , " & tblAddMaster.lType & " , " & tblAddMaster.lSort & " , " & tblAddMaster.sOfficeID
        ' Rows are grouped by organisation, then ordered by print side, type, sort value and
        ' office ID.
        Return createPageOrderBy
    End Function
#End Region
#Region "一覧表の削除実行ボタン押下時チェック"
    ''' <summary>
    ''' 一覧表から削除を実行する前に行うチェック
    ''' </summary>
    ''' <param name="dbList">削除対象データリスト</param>
    ''' <param name="ErrMSG">エラーメッセージを設定标</param>
    ''' <param name="ErrCsv">エラー発生時、データをCSVにして返します</param>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        ' ret stays True unless a check fails or an exception is caught; ErrMSG is only appended
        ' to, so messages build up row by row.
        Dim ret As Boolean = True
        Dim importLogForWeb As clsImportLog = clsImportLog.GetInstance()
        importLogForWeb.importLog("%ImportLog_msg_DataCheck001%", 0, False)


        clsLog.Debug("deleteDataChek開始")
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            '件数チェック
            If dbList.Count < 1 Then
                ' An empty selection is rejected with a single message, leaving dbList and ErrCsv
                ' untouched.
                ErrMSG = "%DataCheck_Msg_Err001%"
                ret = False
                Exit Try
            End If
            Dim msg As String = ""
            Dim ErrMSG_work As String = ""
            Dim rowNo As Integer = 0
            Dim dbTable As New clsDataTable(tblAddMaster.tableName, DBConnection)
            Dim keyValues As New Dictionary(Of String, String)
            Dim listDic As New List(Of Dictionary(Of String, String))
            ' The checks run on copies, while failing rows are later removed from dbList itself by
            ' index, so the two lists must keep the same order.
            For Each r As Dictionary(Of String, String) In dbList
                listDic.Add(New Dictionary(Of String, String)(r))
            Next
            Dim errRowList As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
            Dim errRowNoList As List(Of Integer) = New List(Of Integer)
            For Each row As Dictionary(Of String, String) In listDic
                rowNo += 1
                ErrMSG_work = ""
                'キーにスペースがないかチェック
                keyValues.Clear()
                ' Each column from GetTableKey is tested: StrConv to Narrow changes any full-width
                ' character, so a value that differs after conversion contains wide characters. A
                ' key column missing from the row raises KeyNotFoundException, which ends in the
                ' Catch below.
                For Each f As String In dbTable.GetTableKey
                    keyValues(f) = row(f)
                    Dim Str As String = StrConv(row(f), VbStrConv.Narrow)
                    If Not Str.Equals(row(f)) Then
                        ErrMSG_work = ErrMSG_work & "%DataCheck_Msg_Err002_0%" & f & "%DataCheck_Msg_Err002_1%"
                    End If
                Next
                ' The key values form a WHERE clause; a row whose keys match no record in the
                ' table gets an error, since there is nothing to delete.
                Dim where As String = dbTable.createWhere(keyValues, False)
                If dbTable.DBSelectCount(where) > 0 Then

                Else
                    '指定されたキーでデータがない場合はエラー
                    ErrMSG_work &= "%DataCheck_Msg_Err003%" & vbCrLf
                End If
                '各項目について、セミコロンがないかチェック
                For Each Key As String In row.Keys
                    msg = ""
                    'セミコロンチェック
                    If clsCommon.isInStr_Semicolon(row(Key).ToString) Then
                        '含まれている=エラー
                        msg = msg & clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If
                    Select Case Key
                        Case tblAddMaster.sOrgaID
                            '組織IDが0の場合はチェック不要
                            '0以外は削除する値と一致しているかどうかを求める。
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                            Else
                                ' The comparison ignores case, so "abc" and "ABC" count as the
                                ' same organisation.
                                If Not row(Key).ToLower.Equals(dc_loginADM(Key).ToLower) Then
                                    msg = msg & clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                                End If
                            End If
                    End Select
                    If Not msg.Equals("") Then
                        ' Each column's messages are prefixed with the column name; the row number
                        ' prefix is added once per row below.
                        ErrMSG_work = ErrMSG_work & vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & Key & vbCrLf & msg
                    End If

                Next
                ' rowNo is 1-based for the message, while errRowNoList stores the 0-based list
                ' index of the same row.
                If ErrMSG_work.Length > 0 Then
                    ErrMSG = ErrMSG & rowNo.ToString & "%DataCheck_str_RowNum%" & ErrMSG_work
                    errRowList.Add(New Dictionary(Of String, String)(row))
                    errRowNoList.Add(rowNo - 1)
                End If
            Next
            If ErrMSG.Length > 0 Then
                '処理を中断するので、元のデータから不正があったデータを削除()
                ret = False
                'まずは行番号でソートした後、降順に編集
                errRowNoList.Sort()
                ' Removing from the highest index down keeps lower indexes valid. With failing
                ' rows 2 and 5, the indexes [1, 4] become [4, 1], so RemoveAt(4) runs before
                ' RemoveAt(1) and both remove the intended rows.
                errRowNoList.Reverse()
                'ソート後の番号を元に、データ行を削除
                For Each r As Integer In errRowNoList
                    dbList.RemoveAt(r)
                Next
                ' After the removals dbList holds only the rows that passed, and ErrCsv carries
                ' the failing rows as CSV.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(errRowList)
                clsLog.Err("ErrMSG = " & ErrMSG)
                Exit Try
            End If
        Catch ex As Exception
            ' Any exception, such as a missing key column, replaces the accumulated ErrMSG with
            ' its message and makes the check fail.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ret = False
        End Try
        Return ret
    End Function
#End Region
#Region "一覧表の更新ボタン押下時チェック"
    ''' <summary>
    ''' 入力された、取込データに対しデータチェックを行います。
    ''' </summary>
    ''' <param name="dbList">チェック対象データリスト</param>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim ret As Boolean = True
        Dim importLogForWeb As clsImportLog = clsImportLog.GetInstance()
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim msg As String = ""
            Dim ErrMSG_work As String = ""

            Dim rowNo As Integer = 0
            Dim dbTable As New clsDataTable("tblAddMaster", DBConnection)
            Dim deleteCnt As Integer = 0
            Dim deleteList As Dictionary(Of String, String) = New Dictionary(Of String, String)
            'データのループ
            Dim listDic As New List(Of Dictionary(Of String, String))
            ' Looping over copies lets the defaults below be added to the caller's dictionaries in
            ' dbList without changing the dictionary being enumerated.
            For Each r As Dictionary(Of String, String) In dbList
                listDic.Add(New Dictionary(Of String, String)(r))
            Next
            For Each row As Dictionary(Of String, String) In listDic
                ' A missing type defaults to 1, stored as the string "1", and a missing lSort is
                ' taken from an lSoft column when present. These values go into dbList, not into
                ' the copy checked in this pass.
                If Not row.Keys.Contains(tblAddMaster.lType) Then
                    dbList(rowNo).Add(tblAddMaster.lType, 1)
                End If
                If Not row.Keys.Contains(tblAddMaster.lSort) Then
                    If row.Keys.Contains("lSoft") Then
                        dbList(rowNo).Add(tblAddMaster.lSort, row("lSoft"))
                    End If
                End If

                ' rowNo is incremented after the defaults are written, so dbList(rowNo) above uses
                ' the 0-based index and rowNo - 1 refers to the same row from here on.
                rowNo += 1
                ErrMSG_work = ""
                deleteList.Clear()
                If ErrMSG_work.Length = 0 Then
                    For Each Key As String In row.Keys
                        msg = ""
                        ' Each column first gets the checkDataCommon result, plus an error when
                        ' the value contains "|". The Case branches below assign msg rather than
                        ' append to it, so a problem found there replaces those earlier messages.
                        msg = checkDataCommon(row(Key), Key, dbTable)
                        If row(Key).Contains("|") Then msg = msg & "%Common_Msg_alert013%" & vbCrLf
                        Select Case Key
                            Case tblAddMaster.sOrgaID
                                '組織IDが0の場合はチェック不要
                                '0以外は削除する値と一致しているかどうかを求める。
                                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                                Else
                                    '一覧で選択されている組織でなければエラー
                                    If Not row(Key).ToLower.Equals(dc_loginADM(Key).ToLower) Then
                                        ' The message shows the login organisation ID so the user
                                        ' sees which value is expected.
                                        msg = "%DataCheck_Msg_Err005%" & "(" & dc_loginADM(Key) & ")"
                                    Else
                                        ' For a matching row, setOrgaIDFromDatabaseValue receives
                                        ' the caller's list and the 0-based index of this row.
                                        setOrgaIDFromDatabaseValue(dbList, rowNo - 1, Key)
                                    End If
                                End If
                            Case tblAddMaster.sOfficeID
                                '事業所コードが空の場合はチェック不要
                                If Not row(Key).Equals("") Then
                                    ' An office code is optional, but when given it must contain
                                    ' no comma and be half-width only; the comma error takes
                                    ' priority.
                                    If clsCommon.isInStr_Comma(row(Key)) Then
                                        msg = "%DataCheck_Msg_Err104%"
                                    ElseIf Not clsCommon.isString_Hankaku(row(Key)) Then
                                        msg = "%DataCheck_Msg_Err016%"
                                    End If
                                End If
                            Case tblAddMaster.sOfficeName
                                If row(Key).Equals("") Then
                                    msg = "%DataCheck_Msg_Err006%"
                                End If
                            Case tblAddMaster.lPrintSide
                                If row(Key).Equals("") Then
                                    msg = "%DataCheck_Msg_Err006%"
                                Else
                                    ' Print side accepts only "0" or "1"; any other value, such as
                                    ' "2", fails.
                                    Select Case clsCommon.DBNull2String(row(Key))
                                        Case "0", "1"
                                        Case Else
                                            msg = "%DataCheck_Msg_Err111%"
                                    End Select
                                End If
                            Case tblAddMaster.lType
                                If row(Key).Equals("") Then
                                    msg = "%DataCheck_Msg_Err006%"
                                Else
                                    ' Types "1" to "3" are accepted. When AddMasterSelectUseType
                                    ' is "ON", a type is also rejected if the matching iUseAddType
                                    ' flag of the login organisation is "0". Any other value, such
                                    ' as "4", fails.
                                    Select Case clsCommon.DBNull2String(row(Key))
                                        Case "1"
                                            If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") Then
                                                If dc_loginOGM(OGM.iUseAddType1).Equals("0") Then
                                                    msg = "%DataCheck_Msg_Err131%"
                                                End If
                                            End If
                                        Case "2"
                                            If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") Then
                                                If dc_loginOGM(OGM.iUseAddType2).Equals("0") Then
                                                    msg = "%DataCheck_Msg_Err131%"
                                                End If
                                            End If
                                        Case "3"
                                            If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") Then
                                                If dc_loginOGM(OGM.iUseAddType3).Equals("0") Then
                                                    msg = "%DataCheck_Msg_Err131%"
                                                End If
                                            End If
                                        Case Else
                                            msg = "%DataCheck_Msg_Err115%"
                                    End Select
                                End If
                            Case tblAddMaster.lSort
                                If row(Key).Equals("") Then
                                    msg = "%DataCheck_Msg_Err006%"
                                End If
                            Case Else

                        End Select
                        ' Each failing column adds four lines: the message, the column name, its
                        ' logical name, and the value, which is HTML-encoded so the input is shown
                        ' as text.
                        If Not msg.Equals("") Then
                            'エラーがある場合
                            ErrMSG_work = ErrMSG_work & vbCrLf
                            ErrMSG_work &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(msg) & vbCrLf
                            ErrMSG_work &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & Key & vbCrLf
                            ErrMSG_work &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(tblAddMaster.tableName, Key) & vbCrLf
                            ErrMSG_work &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(Key))) & vbCrLf
                        End If
                    Next
                End If
                If ErrMSG_work.Length > 0 Then
                    '１行分メッセージを連結
                    ErrMSG = ErrMSG & rowNo.ToString & "%DataCheck_str_RowNum%" & ErrMSG_work
                    ret = False
                Else
                    ' Each row without errors adds a progress entry to the import log.
                    importLogForWeb.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。")
                End If
            Next

            ' ErrMSG.Count counts the characters of the accumulated text, so any message at all
            ' makes the result False.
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
#End Region
End Class
