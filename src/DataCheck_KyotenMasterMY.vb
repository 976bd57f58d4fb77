''' <summary>
''' Validates KyotenMasterMY rows before they are registered or deleted, and builds the filter and
''' sort order for its list page. Both checks walk copies of the caller's rows and compare sOrgaID
''' with dc_loginADM, ignoring case. They add numbered row messages to ErrMSG and also write
''' failures to the import log. The delete check removes failed rows from dbList and returns them as
''' CSV, but a key value that is not narrow-only stops it at once. The page filter takes the
''' organization from dc_loginOGM and adds code and name conditions only when they are given.
''' </summary>
Public Class DataCheck_KyotenMasterMY
    Inherits BizCardWEB.DataCheck_base

    ''' <summary>
    ''' Because the constructor is Protected, only this class or a derived class can call it.
    ''' </summary>
    Protected Sub New()
        MyBase.New

    End Sub

    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim ret As Boolean = True
        clsLog.info("registerDataChecklist start")
        Dim iLog As clsImportLog = clsImportLog.GetInstance

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try


            Dim dataMsg As String = ""
            Dim rowMsg As String = ""
            Dim listCounter As Integer = 0

            Dim dbTable As New clsDataTable(KyotenMasterMYTable.tableName, DBConnection)
            Dim currentOrgaID As Integer = 0
            Dim dbList_data As New List(Of Dictionary(Of String, String))
            For Each row As Dictionary(Of String, String) In dbList
                dbList_data.Add(New Dictionary(Of String, String)(row))
            Next
            For Each row As Dictionary(Of String, String) In dbList_data
                listCounter += 1
                rowMsg = ""

                '項目ごとの入力チェック
                For Each key As String In row.Keys

                    dataMsg = ""
                    ' A failing column rule below replaces the checkDataCommon message rather than
                    ' adding to it.
                    dataMsg = checkDataCommon(row(key), key, dbTable)
                    Select Case key
                        Case "sOrgaID"
                            If Not (row(key).ToLower().Equals(dc_loginADM(key).ToLower())) Then
                                dataMsg = "%DataCheck_Msg_Err005%(" & dc_loginADM(key) & ")"
                            End If

                        Case "sKyotenCode"
                            ' An empty value passes. Otherwise the first failing test wins, in
                            ' this order: space (Err015), comma (Err104), then characters that are
                            ' not half-width (Err016). So "A 1," reports only Err015.
                            If row(key).Equals("") Then
                            ElseIf clsCommon.isInStr_Space(row(key)) Then
                                dataMsg = "%DataCheck_Msg_Err015%"

                            ElseIf clsCommon.isInStr_Comma(row(key)) Then
                                dataMsg = "%DataCheck_Msg_Err104%"
                            ElseIf Not clsCommon.isString_Hankaku(row(key)) Then
                                dataMsg = "%DataCheck_Msg_Err016%"
                            Else
                            End If
                        ' sKyotenName has no rule beyond checkDataCommon.
                        Case "sKyotenName"

                    End Select

                    If Not (dataMsg.Equals("")) Then
                        rowMsg = rowMsg & vbCrLf
                        rowMsg = rowMsg & clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(dataMsg) & vbCrLf
                        rowMsg = rowMsg & clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                        ' The logical name is looked up under "KyotenMaster", not under
                        ' KyotenMasterMYTable.tableName.
                        rowMsg = rowMsg & clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("KyotenMaster", key) & vbCrLf
                        rowMsg = rowMsg & clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(key))) & vbCrLf
                    End If
                Next

                If (rowMsg.Length > 0) Then
                    ErrMSG = ErrMSG & listCounter.ToString() & "%DataCheck_str_RowNum%" & rowMsg
                    ret = False
                Else
                    iLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                End If

            Next

            'エラーメッセージ格納がある場合
            If ErrMSG.Count > 0 Then
                ' Any text in ErrMSG fails the check. The messages go to the error log and to the
                ' import log at level 2, and Exit Function returns False.
                ret = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                iLog.importLog(ErrMSG, 2, False)
                Exit Function
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            iLog.importLog(ErrMSG, 2, False)
            ret = False
        Finally
            clsLog.info("registerDataChecklist end")
        End Try

        Return ret

    End Function

    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        clsLog.info("createPageWhere start")

        Dim ret As String = ""

        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Return ret
        End If


        Dim strWhere As String = String.Empty

        ' The organization comes from dc_loginOGM, while the null check above only covers
        ' dc_loginADM.
        Dim strOrgaID As String = dc_loginOGM("sOrgaID")   '組織IDリスト(KJ連結用)
        ' Code and name are read through this object's default indexer, and an empty value adds no
        ' condition. Code "A1" with an empty name filters on sOrgaID and sKyotenCode only.
        Dim strKyotenCode As String = Me("sKyotenCode")
        Dim strKyotenName As String = Me("sKyotenName")
        Dim hash As New Dictionary(Of String, String)


        strWhere = ""

        hash.Clear()
        hash.Add("sOrgaID", strOrgaID)
        If Not strKyotenCode = "" Then
            hash.Add("sKyotenCode", strKyotenCode)
        End If
        If Not strKyotenName = "" Then
            hash.Add("sKyotenName", strKyotenName)
        End If
        strWhere = dbList.createWhere(hash, True, True, True, False)


        clsLog.info("createPageWhere end")

        ret = strWhere
        Return ret
    End Function

    Public Overrides Function createPageOrderBy(dbList As clsDataTable) As String

        ' Sorts by organization, then code; the string is returned as-is, including its leading
        ' space.
        Return " sOrgaID,sKyotenCode"
    End Function


    ''' <summary>
    ''' Checks rows before deletion. Key columns must be narrow-only, sOrgaID must match the
    ''' logged-in organization ignoring case, and sKyotenCode must not be empty. Record existence is
    ''' not queried here. Failed rows are removed from dbList and returned in ErrCsv using the
    ''' configured separator.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        clsLog.info("deleteDataCheck start")
        Dim ret As Boolean = True
        Dim iLog As clsImportLog = clsImportLog.GetInstance

        iLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始", Nothing)

        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try

            ' An empty list gives Err001 and returns False; the Finally block still logs the end.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                ret = False
                Exit Try
            End If

            Dim dataMsg As String = ""
            Dim rowMsg As String = ""

            Dim listCounter As Integer = 0

            '該当列がkeyかどうかをチェックする必要がある。

            Dim dbList_RowDelete As New List(Of Dictionary(Of String, String))
            For Each row As Dictionary(Of String, String) In dbList
                dbList_RowDelete.Add(New Dictionary(Of String, String)(row))
            Next

            Dim dbList_RowError As New List(Of Dictionary(Of String, String))
            Dim errListNumber As New List(Of Integer)

            Dim dbTable As New clsDataTable(KyotenMasterMYTable.tableName, DBConnection)

            'dbList内でループ
            For Each row As Dictionary(Of String, String) In dbList_RowDelete
                listCounter += 1
                rowMsg = ""

                '入力チェック
                For Each key As String In row.Keys

                    '対象テーブルの主キーで入力されたデータがない場合、unique制約によるエラーを事前に防止
                    For Each tableKey As String In dbTable.GetTableKey()
                        ' The key check sits inside the column loop, so it repeats once per
                        ' column. The first key value that is not narrow-only appends Err002, and
                        ' Exit Try ends the whole check with no rows removed and ErrCsv unchanged.
                        If Not clsCommon.isString_NarrowOnly(row(tableKey)) Then
                            ErrMSG = ErrMSG & "%DataCheck_Msg_Err002_0%" & tableKey & "%DataCheck_Msg_Err002_1%"
                            ret = False
                            Exit Try

                        End If
                    Next

                    dataMsg = ""         '項目ごとに初期化

                    Select Case key
                        Case "sOrgaID"
                            If Not (row(key).ToLower().Equals(dc_loginADM(key).ToLower())) Then

                                dataMsg = dataMsg & clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If
                        Case "sKyotenCode"
                            ' Only emptiness is checked here; the space, comma and width rules
                            ' apply only at registration.
                            If row(key).Equals("") Then
                                dataMsg = dataMsg & clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbCrLf

                            End If

                    End Select

                    If Not (dataMsg.Equals("")) Then
                        rowMsg = rowMsg & vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & key & vbCrLf
                        rowMsg = rowMsg & dataMsg

                    End If

                Next
                ' This progress entry is written for every row, whether or not the row failed.
                iLog.importLog("%ImportLog_msg_DataCheck003%", 0, True)
                '行ごとのエラーを出力
                If (rowMsg.Length > 0) Then
                    '該当行のエラーメッセージ保持
                    ErrMSG = ErrMSG & listCounter.ToString() & "%DataCheck_str_RowNum%" & rowMsg
                    '該当行のデータを保持
                    dbList_RowError.Add(New Dictionary(Of String, String)(row))
                    errListNumber.Add(listCounter - 1)
                End If
            Next
            If ErrMSG.Length > 0 Then
                ret = False

                '削除するrow数が何行目か取得
                errListNumber.Sort()
                ' Rows are removed from the highest index down, so earlier removals do not shift
                ' rows still to be removed. Failures on rows 1 and 3 remove index 2, then index 0.
                errListNumber.Reverse()
                For Each preRowDeleteNumber As Integer In errListNumber
                    dbList.RemoveAt(preRowDeleteNumber)
                Next
                ' The separator comes from the SEPARATE_STR setting rather than a fixed comma.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(dbList_RowError, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                ' Row errors go to the import log at level 0, while exceptions go at level 2.
                iLog.importLog(ErrMSG, 0, False)
                Exit Function
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ' An exception replaces ErrMSG with its message, logs it at level 2 and fails the
            ' whole check.
            iLog.importLog(ErrMSG, 2, False)
            ret = False
        Finally
            clsLog.info("deleteDataCheck end")
        End Try
        Return ret
    End Function


End Class
