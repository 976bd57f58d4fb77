Imports System.Web
Imports log4net
Imports log4net.Appender
Imports System.DirectoryServices
Imports System.Web.Security
Imports System.IO
Imports System.Linq
Imports System.Text
Imports ClosedXML.Excel

Public Class clsMSD1RowTable
    Inherits clsDataTable

    ''' <summary>
    ''' Name of the import file. DBMSDUpsert splits it on "_" and uses the segment at index 2 in the
    ''' export file names, so it needs at least three underscore-separated parts whenever an export
    ''' is written.
    ''' </summary>
    Private FileName As String
    ''' <summary>
    ''' Column values of the logged-in ADM user, keyed by column name. setAutoInsertADMrow copies
    ''' its sKanriID into both management ID columns of each new ADM row, and MakeExclusionList
    ''' reads its iCompetence.
    ''' </summary>
    Public dc_loginADM As Dictionary(Of String, String)
    ''' <summary>
    ''' Column values of the logged-in organisation. When set, MakeExclusionList reads its
    ''' lMultiApproval to decide whether the approval column is exported.
    ''' </summary>
    Public dc_loginOGM As Dictionary(Of String, String)

    ''' <summary>
    ''' Both arguments are optional. An empty file name is enough for instances that never reach the
    ''' export step of DBMSDUpsert, such as the temporary tables built in DBInsert and DBUpdate.
    ''' </summary>
    Sub New(Optional ByVal ImportFileName As String = "", Optional ByVal bydbcon As clsDBConnection = Nothing)
        MyBase.New("MSD1Row", bydbcon)

        FileName = ImportFileName

    End Sub

    ''' <summary>
    ''' These key columns, in this order, drive the default ORDER BY in DBSelect, the MSD existence
    ''' query in DBMSDUpsert and the key values logged by setMSD2DataTable on failure.
    ''' </summary>
    Public Overrides Function GetTableKey() As List(Of String)
        'Key定義
        Dim dckey As New List(Of String)
        dckey.Add("sOrgaID")
        dckey.Add("sSyainNo")
        dckey.Add("sMeishiNo")
        dckey.Add("lKigawari")

        Return dckey
    End Function
    ''' <summary>
    ''' select文（ADM存在ユーザのみ）
    ''' </summary>
    ''' <param name="sWhere">Where条件（"AND"等は付加しない "AND lhead <> 1 "等</param>
    ''' <param name="sOrderby">Order By句 " , "で始まる （" , sOrgaID , sSyainNo"等）</param>
    Public Overrides Function DBSelect(Optional ByVal sWhere As String = "", Optional ByVal sOrderby As String = "", Optional ByVal sOFFSET As String = "", Optional ByRef arView As List(Of String) = Nothing, Optional ByVal lTop As Integer = 0, Optional ByVal bLogOut As Boolean = True) As DataTable

        ' Returns MSD1Row rows that are loaded through a join with ADM, after decrypting the
        ' configured columns in place.
        Dim sqlstr As String = ""
        Dim key As String = ""

        ' The FROM clause pairs MSD1Row with ADM, but the condition that matches them on sOrgaID
        ' and sSyainNo comes from the text that createWhere appends. Callers must therefore pass
        ' that text as sWhere to keep only rows with an ADM user.
        sqlstr &= "SELECT MSD1Row.* from MSD1Row, ADM "

        If sWhere <> "" Then
            sqlstr &= " where " & sWhere
        End If

        ' A caller's sort text is used as is. Without one, the order falls back to the table key,
        ' each column prefixed with "MSD1Row." because ADM also has sOrgaID and sSyainNo, giving
        ' "order by MSD1Row.sOrgaID , MSD1Row.sSyainNo , MSD1Row.sMeishiNo , MSD1Row.lKigawari".
        If sOrderby <> "" Then
            sqlstr &= " order by " & sOrderby
        Else
            Dim sOrder As String = ""

            Dim ORDER_LIST As New List(Of String)({"sOrgaID", "sSyainNo", "sMeishiNo"})

            For Each key In GetTableKey()

                If Not sOrder.Equals("") Then
                    sOrder &= " , "
                End If

                sOrder &= "MSD1Row." & key
            Next

            If sOrder <> "" Then
                sqlstr &= " order by " & sOrder
            End If
        End If

        'Offset Next
        If sOFFSET <> "" Then
            ' sOFFSET is appended after the ORDER BY text, so it must hold the complete
            ' offset/fetch clause.
            sqlstr &= " " & sOFFSET
        End If

        'テーブルクリア
        Me.TableValue.Rows.Clear()

        'データセット
        dbconnect.QueryExecuteReader(sqlstr, Me.TableValue, arView, Me.bDBClose, bLogOut)


        ' The setting lists encrypted column names separated by commas. An empty value skips
        ' decryption entirely.
        Dim encryptColumn As String = clsSettingXML._dcXMLValue(ConfigKeys.EncryptDBColumn)

        If encryptColumn <> "" Then
            Dim arEncryptColumn As String() = encryptColumn.Split(",")

            Dim arColumns As New List(Of String)

            ' Only names that exist as columns of the loaded table are kept, so the setting may
            ' list columns that belong to other tables.
            For Each encryptTag As String In arEncryptColumn
                If TableValue.Columns.Contains(encryptTag) Then
                    arColumns.Add(encryptTag)
                End If

            Next


            ' 必要なMSD2に対して復号
            Dim MSDcrypt As New clsCipher_Decording
            ' The decryptor is initialised once and reused for every row and column.
            MSDcrypt.ini()
            For Each MSDrw As DataRow In Me.TableValue.Rows
                For Each encryptStr As String In arColumns
                    Try
                        ' Each cell is replaced by its decrypted text. If decryption throws, the
                        ' exception is swallowed and the cell keeps the value it was read with.
                        MSDrw.Item(encryptStr) = MSDcrypt.DecryptString(MSDrw.Item(encryptStr).ToString, "")
                    Catch ex As Exception
                        'nop
                    End Try
                Next
            Next
        End If

        ' The member table itself is returned, so the caller and TableValue share the same rows.
        Return TableValue

    End Function

    Public Overrides Function createWhere(dcWhere As Dictionary(Of String, String), Optional ByVal isLIKE As Boolean = False, Optional ByVal separateAND As Boolean = True, Optional ByVal isNPrefix As Boolean = True, Optional ByVal isNull As Boolean = False) As String

        ' Builds WHERE text from column/value pairs. Entries with an empty value, or with a name
        ' absent from GetColumns, are skipped. The rest are joined by AND, or by OR when
        ' separateAND is False, and the ADM join condition is always added last.
        Dim strWhere As String = ""
        ' This uses the overridden GetColumns, so the three extra names added there are also
        ' accepted as filter keys.
        Dim dcColumns As List(Of String) = GetColumns()

        For Each strKey In dcWhere.Keys
            If Not dcWhere.Item(strKey).Equals("") Then
                If dcColumns.Contains(strKey) Then
                    'OR検索の場合（基本的に使用しないこと）
                    If Not strWhere.Equals("") Then
                        If separateAND Then
                            strWhere &= " AND "
                        Else
                            strWhere &= " OR "
                        End If
                    End If

                    'テーブル名に_が入っている場合は_を\_でエスケープ
                    If dcWhere.Item(strKey).Contains("_") Then
                        Dim strTemp As String = dcWhere.Item(strKey)
                        strTemp = strTemp.Replace("_", "\_")
                        strWhere &= "MSD1Row." & strKey & " LIKE " & GetColumnSQL(strKey, strTemp, isLIKE, isNPrefix) & " ESCAPE '\'"
                    Else
                        strWhere &= "MSD1Row." & strKey & " LIKE " & GetColumnSQL(strKey, dcWhere.Item(strKey), isLIKE, isNPrefix)
                    End If
                End If
            End If
        Next

        ' With no usable filters the result is only the join condition, so the returned text is
        ' never empty.
        If Not strWhere.Equals("") Then
            strWhere &= " AND "
        End If

        strWhere &= "( MSD1Row.sOrgaID = ADM.sOrgaID AND MSD1Row.sSyainNo = ADM.sSyainNo ) "

        Return strWhere

    End Function

    ''' <summary>
    ''' 件数取得
    ''' </summary>
    ''' <param name="sWhere">WHERE条件（AND等は先頭に不要 MSD1Row.col1 = 1 等）</param>
    Public Overloads Function DBSelectCountMSD(Optional ByVal sWhere As String = "", Optional ByVal bLogOut As Boolean = True) As Integer

        ' Counts rows of the MSD table itself, with no ADM join. DBMSDUpsert uses it to see how
        ' many MSD rows already exist for one key, and that count chooses insert or update in
        ' CopyDataRowFrom1MSDTo2MSD.
        Dim ret As Integer = 0
        Dim strSqlstr As String = ""

        strSqlstr = "select count(*) as count"
        strSqlstr &= " from MSD"

        If sWhere <> "" Then
            strSqlstr &= " where " & sWhere
        End If

        Dim dtDataTable As New DataTable
        ' The count column is declared in advance so the reader fills a known column name.
        dtDataTable.Columns.Add("count")

        Me.dbconnect.QueryExecuteReader(strSqlstr, dtDataTable, Nothing, Me.bDBClose, bLogOut)

        ' One result row is expected. If none comes back, the count stays 0.
        For Each rowData As DataRow In dtDataTable.Rows
            ret = Integer.Parse(rowData("count").ToString)
        Next

        Return ret
    End Function

    ''' <summary>
    ''' 件数取得
    ''' </summary>
    ''' <param name="sWhere">WHERE条件（AND等は先頭に不要 MSD1Row.col1 = 1 等）</param>
    Public Overrides Function DBSelectCount(Optional ByVal sWhere As String = "", Optional ByVal bLogOut As Boolean = True) As Integer


        ' Same counting as DBSelectCountMSD but over MSD1Row and ADM, so sWhere should contain the
        ' join condition produced by createWhere.
        Dim ret As Integer = 0
        Dim strSqlstr As String = ""

        strSqlstr = "select count(*) as count"
        strSqlstr &= " from MSD1Row , ADM"

        If sWhere <> "" Then
            strSqlstr &= " where " & sWhere
        End If

        Dim dtDataTable As New DataTable
        dtDataTable.Columns.Add("count")

        Me.dbconnect.QueryExecuteReader(strSqlstr, dtDataTable, Nothing, Me.bDBClose, bLogOut)

        For Each rowData As DataRow In dtDataTable.Rows
            ret = Integer.Parse(rowData("count").ToString)
        Next

        Return ret

    End Function

    ' ''' <summary>
    ' ''' Import_MSDでデータ登録を行う際、ADMにデータがなければ、初期データとしてADMにも登録する
    ' ''' </summary>
    ' ''' <returns></returns>
    Public Function DBMSDUpsert(ByRef cKey As clsCipher_Decording, isEmpryWrite As Boolean, Optional ByVal isNotUpdate As Boolean = False, Optional ByRef dtInsert As DataTable = Nothing) As Boolean

        ' For each row in TableValue, this counts the MSD rows that already exist for the key and
        ' splits the row into MSD insert or update rows. It also queues a new ADM user when none
        ' exists. It then writes the inserts, the updates and the ADM rows, and when new users
        ' were added and all writes succeeded it may export them. It returns True only when every
        ' write succeeds; any exception is logged and gives False.
        Dim ret As Boolean = False
        Dim bRet2 As Boolean

        ' The loop works on a copy, so the rows held in TableValue are not changed.
        Dim dtUpdate As DataTable = TableValue.Copy

        Dim dbConMSD As New clsMSDTable("", Nothing)
        ' dtInsert is always replaced with an empty clone of the MSD schema, so the caller gets
        ' back exactly the rows queued for insert in this call.
        dtInsert = dbConMSD.TableValue.Clone
        Dim dtUpdatePwRow As DataTable = dbConMSD.TableValue.Clone

        Dim dbcon As New clsDataTable("ADM", dbconnect)
        Dim dckey As New Dictionary(Of String, String)
        ' One random 8-character password is generated per call and shared by every ADM row
        ' created in this run.
        Dim defaultPass As String = clsCommon.getRandomPassword(8)

        Dim dbOGM As New clsDataTable("OGM", dbconnect)
        Dim dcKeyOGM As New Dictionary(Of String, String)
        ' isOGM limits the OGM lookup to the first imported row, so every new ADM user in the
        ' batch uses that row's organisation settings.
        Dim isOGM As Boolean = True
        Dim ogmRow As DataRow = Nothing

        Try
            For Each rwdata As DataRow In dtUpdate.Rows
                Dim admCntQuery As String = ""
                For Each tmpKey As String In GetTableKey()

                    If Not admCntQuery.Equals("") Then
                        admCntQuery &= " AND "
                    End If

                    ' Builds text such as "sOrgaID = 'x' AND sSyainNo = 'y' AND sMeishiNo = 'z'
                    ' AND lKigawari = '0'", with each value passed through sqlStrFilter.
                    admCntQuery &= tmpKey & " = '" & clsCommon.sqlStrFilter(rwdata(tmpKey).ToString(), False) & "'"
                Next

                Dim cntMSDRow As Integer = DBSelectCountMSD(admCntQuery, False)

                ' The count is passed on as is: 0 means no existing rows, 1 means one side exists,
                ' and 2 means both sides exist.
                CopyDataRowFrom1MSDTo2MSD(rwdata, dtInsert, dtUpdatePwRow, cntMSDRow)

                dckey.Clear()
                dckey.Add("sOrgaID", CStr(rwdata("sOrgaID")))
                dckey.Add("sSyainNo", CStr(rwdata("sSyainNo")))
                Dim admWhere As String = dbcon.createWhere(dckey, False, True, False)
                Dim admRow As New List(Of DataRow)
                ' Rows already queued in dbcon.TableValue are checked as well as the database, so
                ' two import rows for the same employee create only one ADM user.
                admRow.AddRange(dbcon.TableValue.Select(admWhere))

                If isOGM Then
                    dcKeyOGM.Add("sOrgaID", CStr(rwdata("sOrgaID")))
                    Dim ogmWhere As String = dbOGM.createWhere(dcKeyOGM, False, True, False)
                    ' ElementAtOrDefault(0) yields Nothing when the organisation has no OGM row.
                    ogmRow = dbOGM.DBSelect(ogmWhere).AsEnumerable().ElementAtOrDefault(0)
                    isOGM = False
                End If

                'ADMにデータがない場合
                If dbcon.DBSelectCount(admWhere, False) < 1 And admRow.Count < 1 Then
                    Dim dr As DataRow
                    dr = dbcon.TableValue.NewRow

                    setAutoInsertADMrow(ogmRow, rwdata, dr, CStr(defaultPass), cKey)

                    dbcon.TableValue.Rows.Add(dr)
                End If

                importlog.importLog("ImportDataの登録準備を行っています。", 0, True)
            Next

            Dim bRetInsert As Boolean = True
            Dim bRetUpdate As Boolean = True
            Dim bRetADM As Boolean = True
            ' Each write is skipped when it has nothing to do, and its flag then stays True.
            If dtInsert.Rows.Count > 0 Then
                bRetInsert = DBInsert(dtInsert)
            End If

            If dtUpdatePwRow.Rows.Count > 0 Then
                ' Update rows go through the overridden DBUpdate, which splits them into GNK, PRT,
                ' MSK and ADR and applies the empty WHERE and isEmpryWrite to each.
                bRetUpdate = DBUpdate("", isEmpryWrite, dtUpdatePwRow, True, False)
            End If

            If dbcon.TableValue.Rows.Count > 0 Then
                bRetADM = dbcon.DBInsert()
            End If

            bRet2 = bRetUpdate And bRetInsert And bRetADM

            Dim isGenerateDefaultPass As Boolean = True

            ' When the password prefix setting is present and the organisation's flag is "1", new
            ' users get the prefix plus their employee number (see setAutoInsertADMrow), so the
            ' generated password is not exported.
            If Not clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) = "" Then
                If ogmRow(OGM.iMSDImportNewADMPasswordPrefix) = "1" Then
                    isGenerateDefaultPass = False
                End If
            End If

            ' The export happens only when ADM rows were queued and all three writes succeeded.
            If bRet2 And dbcon.TableValue.Rows.Count > 0 Then

                If isGenerateDefaultPass Then
                    Dim strCsvCont As String = Nothing
                    Dim exportDir As String = ""

                    Dim ExclusionList As List(Of String) = Nothing

                    MakeExclusionList(ExclusionList)

                    Dim SEPARATE_STR As String = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)
                    Dim arrFileName As New List(Of String)
                    ' For example, "imp_MSD_batch.csv" splits so that index 2 is "batch.csv", and
                    ' the xlsx export becomes "ExportADM_batch.csv.xlsx".
                    arrFileName.AddRange(FileName.Split("_"))
                    exportDir = clsCommon.getBaseDirectory() & "\export\"
                    System.IO.Directory.CreateDirectory(exportDir)

                    Dim exportFileName As String
                    Dim exportFilenamePassword As String

                    Dim fileExt As String = SEPARATE_STR.ToLower

                    ' For "xlsx", the users are written as a workbook and the plain password goes
                    ' to a separate .txt file. For any other value, a CSV is written whose first
                    ' line is the encrypted password.
                    Select Case fileExt

                        Case "xlsx"

                            exportFileName = "ExportADM_" & arrFileName(2) & ".xlsx"

                            clsLog.Debug("exportFileName : " & exportFileName, Nothing)

                            clsAboutCSV.DataTable2xlsx(dbcon.TableValue, exportDir & exportFileName, ExclusionList, Nothing)

                            exportFilenamePassword = "ExportADM_" & arrFileName(2) & ".txt"

                            ' AppendAllText adds to an existing file of the same name rather than
                            ' replacing it.
                            IO.File.AppendAllText(exportDir & exportFilenamePassword, defaultPass, Encoding.GetEncoding("utf-8"))

                        Case Else

                            strCsvCont = clsAboutCSV.DataTable2ExportCSV(dbcon.TableValue, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), ExclusionList, , True)

                            exportFileName = "ExportADM_" & arrFileName(2) & ".csv"

                            clsLog.Debug("exportFileName : " & exportFileName, Nothing)

                            strCsvCont = cKey.EncryptString(defaultPass, "") & vbCrLf & strCsvCont

                            clsLog.Debug("setRandomPassword", Nothing)

                            ' The CSV is appended as well, so a repeated import with the same file
                            ' name adds another password line and block of users to the existing
                            ' file.
                            IO.File.AppendAllText(exportDir & exportFileName, strCsvCont, Encoding.GetEncoding("utf-8"))
                    End Select

                End If

                importlog.importLog("登録完了", 1, False)
            End If

            clsLog.Debug("result = " & bRet2.ToString, Nothing)

        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            importlog.importLog("登録に失敗", 2, False)
            bRet2 = False
        End Try

        ret = bRet2
        Return ret

    End Function

    ''' <summary>
    ''' Copy from 1MSD to 2MSD
    ''' </summary>
    ''' <param name="srcRow">Copy from</param>
    ''' <param name="iUpdatePrintSide">processed record count</param>
    Protected Sub CopyDataRowFrom1MSDTo2MSD(ByRef srcRow As DataRow, ByRef dtInsert As DataTable, ByRef dtUpdate As DataTable, ByVal iUpdatePrintSide As Integer)
        ' Builds one front-side target row, plus a back-side row when lPrintSide is "1". Source
        ' columns prefixed "omote_" feed the front row and "ura_" the back row, with the prefix
        ' stripped to match MSD names. With iUpdatePrintSide 0 every row is inserted; with 1 the
        ' front row is updated and the back row inserted; with 2 every row is updated.
        Dim intCntLoop As Integer = 0
        Dim iOffPrintSide As Integer = 0

        If srcRow("lPrintSide") = "1" Then
            iOffPrintSide = 1
        End If

        ' This runs once for a one-sided record and twice (front, then back) for a two-sided one.
        For intCntLoop = 0 To iOffPrintSide
            Dim dstRow As DataRow
            Dim bolUpdate As Boolean = False
            Dim strColumnName As String

            '-- UPDATEかINSERTかの判断 --
            Select Case iUpdatePrintSide
                Case 0 '両面レコードなし（初期値）
                    dstRow = dtInsert.NewRow

                Case 1 '両面レコードあり
                    '両面レコードが更新する必要がある
                    If intCntLoop = 0 Then
                        dstRow = dtUpdate.NewRow
                        bolUpdate = True

                    Else '両面レコードが更新する必要がない
                        dstRow = dtInsert.NewRow
                    End If

                Case 2 '状態不明・エラー
                    dstRow = dtUpdate.NewRow
                    bolUpdate = True
            End Select

            '-- データセット --
            For Each srcCol As DataColumn In srcRow.Table.Columns
                strColumnName = srcCol.ColumnName
                If intCntLoop = 0 Then
                    ' Unprefixed source columns, such as the keys, match in both passes and go to
                    ' both rows. "ura_" columns keep their prefix in the front pass and are copied
                    ' only if the target has such a column.
                    strColumnName = strColumnName.Replace("omote_", "")
                Else
                    strColumnName = strColumnName.Replace("ura_", "")
                End If

                If dstRow.Table.Columns.Contains(strColumnName) Then

                    'lPrintSideは片方ずらす
                    If strColumnName = "lPrintSide" Then
                        ' lPrintSide is set to the pass number, so the front row gets "0" and the
                        ' back row gets "1".
                        dstRow(strColumnName) = CStr(intCntLoop)
                    Else
                        dstRow(strColumnName) = srcRow(srcCol)
                    End If

                End If
            Next
            ' Both rows record the record type, 1 for two-sided and 0 for one-sided.
            dstRow("lPAPR_MODE") = iOffPrintSide

            If bolUpdate Then
                dtUpdate.Rows.Add(dstRow)
            Else
                dtInsert.Rows.Add(dstRow)
            End If
        Next
    End Sub

    Private Sub MakeExclusionList(ByRef ExclusionList As List(Of String))

        ' The password-change, lock-time, mistake-count and change-date columns are always left
        ' out of the export. lApproval is dropped unless the organisation's lMultiApproval is "1".
        Dim ExcludeColumns As String() = {ADM.changePass, ADM.accountLock_Time, ADM.password_mistake, ADM.changePassDate}

        ' The ByRef argument is replaced with a new list, so any list passed in is discarded.
        ExclusionList = New List(Of String)(ExcludeColumns)

        If Not dc_loginOGM Is Nothing Then
            If Not dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                ExclusionList.Add(ADM.lApproval)
            End If
        End If

        ' sHiKanriID is dropped when the NOHIKANRIIDMODE setting is "ON". sKanriID is dropped when
        ' the logged-in user's iCompetence is "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
            ExclusionList.Add(ADM.sHiKanriID)
        End If

        If Not dc_loginADM Is Nothing Then
            If dc_loginADM(ADM.iCompetence).Equals("1") Then
                ExclusionList.Add(ADM.sKanriID)
            End If
        End If
    End Sub

    Public Overrides Function DBInsert(Optional ByVal dtDataTable As DataTable = Nothing) As Boolean

        ' With no table given, a copy of TableValue is written.
        If IsNothing(dtDataTable) Then
            dtDataTable = Me.TableValue.Copy
        End If
        Dim tmpTable As New clsMSD1RowTable("", dbconnect)
        tmpTable.TableValue = dtDataTable

        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)

        Dim bRet As Boolean = False

        Try
            ' The rows are split into GNK, MSK, PRT and ADR tables. GNK, PRT and ADR are inserted
            ' in bulk, while MSK rows are inserted or updated one at a time by key.
            setMSD2DataTable(dtDataTable, dbGNK, dbMSK, dbPRT, dbADR)

            ' "And" is not short-circuit, so all three inserts run even if an earlier one fails.
            ' The MSK step runs only when all three return True.
            If dbGNK.DBInsert() And dbPRT.DBInsert() And dbADR.DBInsert() Then
                bRet = True
                '-- テーブル差分 --
                '同一キーがあればUpdate, なければInsert
                For lpcnt As Integer = 0 To dbMSK.TableValue.Rows.Count - 1
                    Dim dckey As New Dictionary(Of String, String)
                    dckey.Add("sOrgaID", dbMSK.TableValue.Rows(lpcnt).Item("sOrgaID"))
                    dckey.Add("sSyainNo", dbMSK.TableValue.Rows(lpcnt).Item("sSyainNo"))
                    dckey.Add("sMeishiNo", dbMSK.TableValue.Rows(lpcnt).Item("sMeishiNo"))
                    dckey.Add("lKigawari", dbMSK.TableValue.Rows(lpcnt).Item("lKigawari"))

                    Dim dbMSKwk As New clsDataTable("MSK", dbconnect)
                    dbMSKwk.TableValue.Clear()
                    ' Each MSK row goes into its own one-row table, so the insert or update
                    ' touches just that key.
                    dbMSKwk.TableValue.ImportRow(dbMSK.TableValue.Rows(lpcnt))
                    If dbMSK.DBSelectCount(dbMSK.createWhere(dckey)) = 0 Then
                        If Not dbMSKwk.DBInsert() Then
                            bRet = False
                        End If
                    Else
                        If Not dbMSKwk.DBUpdate(dbMSK.createWhere(dckey), False, Nothing, True, True) Then
                            bRet = False
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            ' On an exception the transaction is rolled back with bDBClose and the result stays
            ' False.
            dbconnect.DBRollBack(bDBClose)
        End Try

        If Not bRet Then
            clsLog.Debug("Insertに失敗", Nothing)
            importlog.importLog("Insertに失敗", 2, False)
        End If

        clsLog.Debug("result = " & bRet.ToString, Nothing)

        Return bRet

    End Function

    Public Overrides Function DBUpdate(Optional ByVal sWhere As String = "", Optional ByVal isEmpryWrite As Boolean = False, Optional ByVal dtDataTable As DataTable = Nothing, Optional ByVal bImportLog As Boolean = True, Optional ByVal bDebugOut As Boolean = True) As Boolean

        ' Splits the rows into the four tables and updates each one with the caller's WHERE text.
        ' It returns True only when all four updates succeed, and on an exception it rolls back
        ' without logging the message.
        Dim ret As Boolean = False
        If IsNothing(dtDataTable) Then
            dtDataTable = Me.TableValue.Copy
        End If
        Dim tmpTable As New clsMSD1RowTable("", dbconnect)
        tmpTable.TableValue = dtDataTable

        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)
        Dim bRet As Boolean = False

        Try
            setMSD2DataTable(dtDataTable, dbGNK, dbMSK, dbPRT, dbADR)

            ' All four updates run even if one fails, because "And" evaluates every operand.
            If dbGNK.DBUpdate(sWhere, isEmpryWrite, Nothing, True, bDebugOut) And dbPRT.DBUpdate(sWhere, isEmpryWrite, Nothing, True, bDebugOut) And dbMSK.DBUpdate(sWhere, isEmpryWrite, Nothing, True, bDebugOut) And dbADR.DBUpdate(sWhere, isEmpryWrite, Nothing, True, bDebugOut) Then
                bRet = True
            End If

        Catch ex As Exception
            dbconnect.DBRollBack(bDBClose)
        End Try

        If Not bRet Then
            clsLog.Debug("Updateに失敗", Nothing)
        End If

        clsLog.Debug("result = " & bRet.ToString, Nothing)

        ret = bRet
        Return ret

    End Function

    Private Sub setMSD2DataTable(dtMSD As DataTable, ByRef dbGNK As clsDataTable, ByRef dbMSK As clsDataTable, ByRef dbPRT As clsDataTable, ByRef dbADR As clsDataTable)

        ' Every source row yields one new row each in GNK, PRT and ADR, each filled by
        ' CopyDataRow. An MSK row is added only when no row with the same MSK key is already
        ' queued, so duplicates within one batch keep the first.
        Dim Erow As DataRow
        Dim Krow As DataRow
        Dim Prow As DataRow
        Dim Arow As DataRow

        'dtMSDをスキャンし、4テーブルに分割
        '項目名は「テーブル名_項目名」形式（GNK_lGnCode）
        For Each drow As DataRow In dtMSD.Rows
            Try
                Erow = dbGNK.TableValue.NewRow
                Krow = dbMSK.TableValue.NewRow
                Prow = dbPRT.TableValue.NewRow
                Arow = dbADR.TableValue.NewRow

                '現データセット項目名を各テーブルデータセットに反映
                CopyDataRow(drow, Erow)
                CopyDataRow(drow, Krow)
                CopyDataRow(drow, Prow)
                CopyDataRow(drow, Arow)

                dbGNK.TableValue.Rows.Add(Erow)
                dbPRT.TableValue.Rows.Add(Prow)
                dbADR.TableValue.Rows.Add(Arow)

                Dim dckey As New Dictionary(Of String, String)
                For Each todoKey As String In dbMSK.GetTableKey()
                    dckey.Add(todoKey, CStr(drow(todoKey)))
                Next

                ' This Select runs against the rows queued in memory, not against the database.
                If dbMSK.TableValue.Select(dbMSK.createWhere(dckey, False, True, False)).Count <= 0 Then
                    dbMSK.TableValue.Rows.Add(Krow)
                End If

            Catch ex As Exception
                clsLog.Err(ex.Message, Nothing)
                ' The MSD1Row key values of the failing row are logged, and the exception is then
                ' rethrown so that DBInsert or DBUpdate roll back.
                For Each todoKey As String In GetTableKey()
                    clsLog.Err(CStr(drow(todoKey)), Nothing)
                Next
                Throw ex
            End Try
        Next
    End Sub

    Private Sub setAutoInsertADMrow(ByRef ogmRow As DataRow, msdRow As DataRow, ByRef admRow As DataRow, sPassword As String, ByRef cKey As clsCipher_Decording)

        ' Fills a new ADM user from the import row. The names come from the front-side columns,
        ' the flags are fixed values, and both management IDs come from the logged-in user.
        admRow(ADM.sOrgaID) = msdRow(ADM.sOrgaID)
        admRow(ADM.sSyainNo) = msdRow(ADM.sSyainNo)
        admRow(ADM.sNameSei) = msdRow("omote_sNameSei")
        admRow(ADM.sNameMei) = msdRow("omote_sNameMei")
        admRow(ADM.sBusho) = ""
        admRow(ADM.iRecvAplyMail) = "1"
        admRow(ADM.iCompetence) = "0"

        ' dc_loginADM must be set before new ADM users are created; if it is Nothing, this line
        ' throws and DBMSDUpsert returns False.
        admRow(ADM.sKanriID) = dc_loginADM(ADM.sKanriID)

        admRow(ADM.sHiKanriID) = dc_loginADM(ADM.sKanriID)

        admRow(ADM.changePass) = "1"

        ' An empty password falls back to the employee number. When the prefix setting and the
        ' organisation's flag are both on, the password becomes the prefix plus the employee
        ' number and changePass is set to "0".
        If sPassword.Equals("") Then
            sPassword = msdRow(ADM.sSyainNo)
        End If

        If Not clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) = "" Then
            If ogmRow(OGM.iMSDImportNewADMPasswordPrefix) = "1" Then
                admRow(ADM.changePass) = "0"
                sPassword = clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) & msdRow(ADM.sSyainNo)
            End If
        End If

        Dim strSalt As String = String.Empty
        Do
            ' An 8-character salt is drawn again until it contains no ";".
            strSalt = System.Web.Security.Membership.GeneratePassword(8, 0)
        Loop Until Not strSalt.Contains(";")

        admRow(ADM.salt) = strSalt
        ' The hash is computed from the password and the salt stored in the same row.
        admRow(ADM.sPassword) = cKey.HashPassword(sPassword, admRow(ADM.salt))
    End Sub

    Public Overrides Function GetColumns() As List(Of String)
        ' Adds three names to the base column list, so createWhere accepts them as filter keys.
        Dim Key As List(Of String) = MyBase.GetColumns()
        Key.Add("lSeisakuPatternID")
        Key.Add(MSD.sGenkaCode)
        Key.Add(MSD.sSeikyuSyainNo)
        Return Key
    End Function

End Class
