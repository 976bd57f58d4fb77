' Builds the search filter and sort order for the department master screen, and checks department
' rows before they are deleted or bulk-registered. createPageWhere turns each filled browser
' search field into an AND clause after the organisation condition, and MakeSearchKey_Data spreads
' each data field value across all ten data columns. deleteDataCheck and registerDataChecklist
' both loop over copies of the caller's rows, collect messages per 1-based row number into ErrMSG,
' and write back into the caller's dbList. deleteDataCheck removes the rows that failed, and
' registerDataChecklist fills in default columns. Both methods, and createPageWhere, need
' dc_loginADM to be set up first.
Imports System.Web

Public Class DataCheck_Busho
    Inherits BizCardWEB.DataCheck_base
    ' WEB画面表示用のSQL文のWHERE部を作成する。未指定の場合は「""」とする
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Dim ret As String = ""
        ' If the login dictionary was never set up, the error is logged and an empty string is
        ' returned, so the caller gets no filter instead of an exception.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            Dim searchSQL As String = ""

            ' The organisation condition always comes first, so each later clause can start with "
            ' and ". For example, org "A1" with sID "12" gives " sOrgaID='A1' and sID like
            ' '%12%'".
            searchSQL = " sOrgaID='" & EscapeSqlValue(dc_loginOGM(OGM.sOrgaID)) & "'"
            If browserData(tblBushoMaster.sID).Length > 0 Then
                searchSQL &= " and sID like '%" & EscapeSqlValue(browserData(tblBushoMaster.sID)) & "%'"
            End If
            If browserData(tblBushoMaster.sOmoteData1).Length > 0 Then
                ' A filled data field is matched against all ten data columns, not just its own
                ' column. Two filled fields give two ANDed OR-groups, so a row must contain both
                ' values somewhere in its data columns.
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sOmoteData1))
            End If
            If browserData(tblBushoMaster.sOmoteData2).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sOmoteData2))
            End If
            If browserData(tblBushoMaster.sOmoteData3).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sOmoteData3))
            End If
            If browserData(tblBushoMaster.sOmoteData4).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sOmoteData4))
            End If
            ' The fifth front field is read inside a Try with an empty Catch. If reading it
            ' throws, that condition is dropped and the filter built so far is kept.
            Try
                If browserData(tblBushoMaster.sOmoteData5).Length > 0 Then
                    searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sOmoteData5))
                End If
            Catch ex As Exception
            End Try

            If browserData(tblBushoMaster.sUraData1).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sUraData1))
            End If
            If browserData(tblBushoMaster.sUraData2).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sUraData2))
            End If
            If browserData(tblBushoMaster.sUraData3).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sUraData3))
            End If
            If browserData(tblBushoMaster.sUraData4).Length > 0 Then
                searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sUraData4))
            End If
            ' The fifth back field is guarded in the same way, so an exception here leaves the
            ' earlier clauses in place.
            Try
                If browserData(tblBushoMaster.sUraData5).Length > 0 Then
                    searchSQL &= " and " & MakeSearchKey_Data(browserData(tblBushoMaster.sUraData5))
                End If
            Catch ex2 As Exception
            End Try
            ret = searchSQL

            clsLog.Debug("createPageWhere = " & ret, Nothing)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Returns one parenthesised OR-group covering sOmoteData1-5 and sUraData1-5. The raw browser
    ''' value is escaped once here, so callers pass it unescaped.
    ''' </summary>
    Private Function MakeSearchKey_Data(ByVal sValue As String) As String
        sValue = EscapeSqlValue(sValue)
        Dim strBuff = ""
        strBuff &= "( sOmoteData1 like '%" & sValue & "%'"
        strBuff &= "or sOmoteData2 like '%" & sValue & "%'"
        strBuff &= "or sOmoteData3 like '%" & sValue & "%'"
        strBuff &= "or sOmoteData4 like '%" & sValue & "%'"
        strBuff &= "or sOmoteData5 like '%" & sValue & "%'"
        strBuff &= "or sUraData1 like '%" & sValue & "%'"
        strBuff &= "or sUraData2 like '%" & sValue & "%'"
        strBuff &= "or sUraData3 like '%" & sValue & "%'"
        strBuff &= "or sUraData4 like '%" & sValue & "%'"
        strBuff &= "or sUraData5 like '%" & sValue & "%')"
        MakeSearchKey_Data = strBuff
    End Function
    ' SQL文字列リテラル用に「'」をエスケープする
    Private Function EscapeSqlValue(ByVal sValue As String) As String
        ' Nothing becomes an empty string. That gives a LIKE '%%' pattern, which does not narrow
        ' the match.
        If sValue Is Nothing Then Return ""
        Return sValue.Replace("'", "''")
    End Function
    ' WEB画面表示用のSQL文のORDER BY部を作成する。未指定の場合は「""」とする
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' Results are sorted by organisation ID and then by department ID. The table passed in
        ' does not affect the order.
        Return tblBushoMaster.sOrgaID & "," & tblBushoMaster.sID
    End Function
    ' 削除の場合のデータチェックを行う
    '[Input]    dbList   :データリスト
    ' [Output]  ErrMSG   :エラーメッセージ
    ' [Output] Return   :True/正常,False/異常
    ' [Note]   削除時は渡されたデータリストをチェックするようにする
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

            Dim strErrMSGTmp As String = ""     '１レコードづつのエラーメッセージ
            Dim strErrMSG1Row As String = ""    '１行分の更新エラー
            Dim i As Integer = 0                '処理行（１オリジン）
            Dim BusyoTbl As New clsDataTable(tblBushoMaster.tablename, DBConnection)

            Dim DeleteKey As New Dictionary(Of String, String)
            ' dbList の変数名をBuff
            Dim Buff As New List(Of Dictionary(Of String, String))
            ' The loop runs over shallow copies, so rows can be removed from dbList at the end
            ' without disturbing the loop. The copies are also what goes into the error CSV.
            For Each dic As Dictionary(Of String, String) In dbList
                Buff.Add(New Dictionary(Of String, String)(dic))
            Next

            '削除出来ないデータの格納用
            Dim deletDataBuff As New List(Of Dictionary(Of String, String))
            Dim deletListBuff As New List(Of Integer) '削除するIndexを格納

            Dim MSDTable As New clsDataTable(MSD.tableName, DBConnection)

            For Each deleteData As Dictionary(Of String, String) In Buff

                i = i + 1   '処理行数　

                strErrMSG1Row = ""
                Dim sWhere As String = ""
                ' Each key value is compared with its narrow-width conversion, and any difference
                ' means full-width characters. For example, "１２" narrows to "12", so the row is
                ' flagged. If a key column is missing from the row, Item throws and the outer
                ' Catch ends the whole check.
                Dim tableKey As List(Of String) = BusyoTbl.GetTableKey
                For Each keyName As String In tableKey
                    Dim val As String = StrConv(deleteData.Item(keyName), VbStrConv.Narrow)
                    DeleteKey(keyName) = deleteData.Item(keyName)
                    If val.Equals(deleteData.Item(keyName)) = False Then
                        strErrMSG1Row &= "%DataCheck_Msg_Err002_0%" & keyName & "%DataCheck_Msg_Err002_1%" 'Log.Err与える用
                    End If
                Next

                '存在チェック
                sWhere = BusyoTbl.createWhere(DeleteKey, False, True, True, False)
                ' The key values are used to count matching rows in the department table. A count
                ' of zero adds the "not found" message for this row.
                If BusyoTbl.DBSelectCount(sWhere, True) > 0 Then

                Else
                    strErrMSG1Row &= "%DataCheck_Msg_Err003%" + vbCrLf
                End If

                'すべてのキーに対してエラーチェック実施
                For Each sKey As String In deleteData.Keys
                    strErrMSGTmp = ""

                    ' CSVからのDataに「セミコロン」が含まれていた場合エラー　※CSVのFromatにセミコロンは使えない為。
                    If clsCommon.isInStr_Semicolon(deleteData.Item(sKey).ToString) Then
                        strErrMSGTmp &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    Select Case sKey
                        Case tblBushoMaster.sOrgaID '組織ID が異なっていた場合エラー
                            ' The organisation check is skipped only when the setting is "ON" and
                            ' the logged-in admin's organisation ID is "0". Otherwise the row's
                            ' organisation must match the login's, ignoring case. And does not
                            ' short-circuit, so both sides are always evaluated.
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                            Else
                                If deleteData.Item(sKey).ToLower.Equals(dc_loginADM(sKey).ToLower) = False Then
                                    strErrMSGTmp &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                                End If
                            End If
                        Case Else
                            '特に何もしない
                    End Select

                    ' A column's messages are added under a header line that names the column, and
                    ' only if that column produced at least one message.
                    If strErrMSGTmp.Equals("") = False Then
                        strErrMSG1Row &= vbCrLf
                        strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_Column%：" & sKey & vbCrLf
                        strErrMSG1Row &= strErrMSGTmp
                    End If
                Next

                ' エラーメッセージがある場合、エラーリストに追加しKeyのリストに追加
                If strErrMSG1Row.Length > 0 Then
                    ' ErrMSG is appended to, not reset. The row number shown is 1-based, while the
                    ' index stored below is the 0-based position in dbList.
                    ErrMSG &= i.ToString & "%DataCheck_str_RowNum%" & strErrMSG1Row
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
                ' The rows that cannot be deleted are returned to the caller in ErrCsv as
                ' comma-separated CSV.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(deletDataBuff, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Return ret
            End If

        Catch ex As Exception
            ' An exception replaces ErrMSG with its message and makes the result False.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message & ""
            ret = False
        End Try
        Return ret
    End Function

    '[Override] dbListに一度で登録可能化チェックを行う。既存データとのチェックはここではしない
    '[Input]    dbList   :データリスト
    '[Input]    cKey    :登録に使用する暗号化キー
    ' [Output] ErrMSG   :エラーメッセージ
    ' [Output] Return   :True/正常,False/異常
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim ret As Boolean = True
        Dim ip As clsImportLog = clsImportLog.GetInstance
        ' The timestamp is taken once, so every row that needs a default dUpdate gets the same
        ' value.
        Dim nowtime As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            Dim strErrMSGTmp As String = ""     'エラーメッセージ
            Dim strErrMSG1Row As String = ""    '１行分の更新エラー
            Dim i As Integer = 0             '処理行
            Dim tblBushoMTable As New clsDataTable(tblBushoMaster.tablename, DBConnection)
            Dim NewUpdate As Integer = 0 '0:新規1:更新
            Dim dicWork As New Dictionary(Of String, String)
            ' dbList の変数名をBuff
            Dim Buff As New List(Of Dictionary(Of String, String))
            For Each dic As Dictionary(Of String, String) In dbList
                Buff.Add(New Dictionary(Of String, String)(dic))
            Next
            ' The loop runs over copies, so keys added to dbList(i - 1) further down do not change
            ' the Keys collection being enumerated.
            For Each csvData As Dictionary(Of String, String) In Buff

                'Indexをインクリメント
                i = i + 1
                strErrMSG1Row = ""
                dicWork.Clear()

                For Each sKey As String In csvData.Keys
                    strErrMSGTmp = ""
                    ' The common check gives the starting message. The cases below replace it with
                    ' = rather than append, so a specific error hides the common one for that
                    ' column.
                    strErrMSGTmp = checkDataCommon(csvData(sKey), sKey, tblBushoMTable)

                    Select Case sKey
                        Case tblBushoMaster.sOrgaID
                            ' The organisation rule is the same as in deletion, but the message
                            ' also shows the login's organisation ID.
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                            Else
                                If csvData(sKey).ToLower.Equals(dc_loginADM(sKey).ToLower) = False Then
                                    strErrMSGTmp = "%DataCheck_Msg_Err005%" & "(" & dc_loginADM(sKey) & ")"
                                End If
                            End If
                        ' An empty ID is allowed, and non-numeric text is not flagged here.
                        ' Numeric values of zero or less are rejected: "0" or "-3" give Err024,
                        ' and "5" passes. Text such as "1.5" or "99999999999" passes IsNumeric but
                        ' makes Integer.Parse throw, which ends the whole check through the outer
                        ' Catch.
                        Case tblBushoMaster.sID
                            If csvData(sKey).Equals("") Then
                            Else
                                If IsNumeric(csvData(sKey)) = False Then
                                Else
                                    Dim Order As Integer = Integer.Parse(csvData(sKey))
                                    If 0 >= Order Then
                                        strErrMSGTmp = "%DataCheck_Msg_Err024%"
                                    End If
                                End If
                            End If

                        Case Else
                            '特に何もしない
                    End Select

                    ' Each failing column adds its message, the column name, its logical name and
                    ' the HTML-encoded value. Commas are converted for HTML display.
                    If strErrMSGTmp.Equals("") = False Then
                        strErrMSG1Row &= "" & vbCrLf
                        strErrMSG1Row &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(strErrMSGTmp) & vbCrLf
                        strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & sKey & vbCrLf
                        strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(tblBushoMaster.tablename, sKey) & vbCrLf
                        strErrMSG1Row &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(csvData(sKey))) & vbCrLf
                    End If
                Next

                ' A failed row sets the result to False but the loop continues, so errors for
                ' every row are reported in one pass.
                If strErrMSG1Row.Length > 0 Then
                    ErrMSG &= i.ToString & "%DataCheck_str_RowNum%" & strErrMSG1Row
                    ret = False
                Else
                    ' Each row that passes writes an import log entry.
                    ip.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)

                    '帳票ロゴ画像格納用フォルダパス変数に格納
                    Dim sPath As String = clsCommon.getBaseDirectory & "cgi\Parts\" & dc_loginOGM("sOrgaID") & "\"

                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    Else
                    End If
                End If

                ' Defaults are filled whether or not the row failed. A missing sOmoteData5 or
                ' sUraData5 becomes empty, dUpdate becomes nowtime, and sUpSyainNo becomes the
                ' login's employee number. The copy has the same keys as dbList(i - 1), so Add
                ' runs only when that row lacks the key.
                If csvData.Keys.Contains(tblBushoMaster.sOmoteData5) = False Then dbList(i - 1).Add(tblBushoMaster.sOmoteData5, "")
                If csvData.Keys.Contains(tblBushoMaster.sUraData5) = False Then dbList(i - 1).Add(tblBushoMaster.sUraData5, "")

                If csvData.Keys.Contains(tblBushoMaster.dUpdate) = False Then dbList(i - 1).Add(tblBushoMaster.dUpdate, nowtime)
                If csvData.Keys.Contains(tblBushoMaster.sUpSyainNo) = False Then dbList(i - 1).Add(tblBushoMaster.sUpSyainNo, dc_loginADM(ADM.sSyainNo))
            Next

            '問題が有った場合に処理を中止
            If ErrMSG.Count > 0 Then
                ret = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Return False
            End If

        Catch ex As Exception
            ' An exception replaces ErrMSG, discarding the row messages gathered so far.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message & ""
            ret = False
        End Try
        Return ret
    End Function

End Class
