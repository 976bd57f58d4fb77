' Reads rows keyed on sOrgaID, sSyainNo, sMeishiNo, lPrintSide and lKigawari by selecting from MSD
' together with ADM, and writes every change across four tables: GNK, MSK, PRT and ADR. Loaded or
' imported rows live in the inherited TableValue. Before each insert, update or delete runs on the
' four tables, setMSD2DataTable copies every row into a fresh table object for each of them.
' DBSelect decrypts the configured columns after it reads. DBMSDUpsert sorts imported rows into
' inserts and updates, creates ADM rows for staff who have none, and can export those ADM rows
' with their password. Set dc_loginADM before any upsert that may create ADM rows, because
' setAutoInsertADMrow reads it without a Nothing check.
Imports System.Text
Imports System.Web.Security

''' <summary>
''' MSDデータ取扱いクラス
''' </summary>
Public Class clsMSDTable
    Inherits clsDataTable

#Region "変数宣言"
    ''' <summary>
    ''' Import file name. DBMSDUpsert splits it on "_" and puts the third part into the export file
    ''' name, so it needs at least three parts when an export runs. For example, "imp_org_list"
    ''' gives "ExportADM_list.csv".
    ''' </summary>
    Private FileName As String
    ''' <summary>
    ''' Column-name-keyed values of the logged-in ADM row. Its sKanriID is copied into every
    ''' auto-created ADM row, and an iCompetence of "1" drops sKanriID from the export.
    ''' </summary>
    Public dc_loginADM As Dictionary(Of String, String)
    ''' <summary>
    ''' Column-name-keyed OGM values for the login. When lMultiApproval is not "1", lApproval is
    ''' left out of the ADM export.
    ''' </summary>
    Public dc_loginOGM As Dictionary(Of String, String)
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(Optional ByVal ImportFileName As String = "", Optional ByVal bydbcon As clsDBConnection = Nothing)
        ' The base class is given "MSD" as its table name.
        MyBase.New("MSD", bydbcon)
        FileName = ImportFileName
    End Sub

    ''' <summary>
    ''' Five key columns, in this order. DBSelect uses them as the default sort, and the upsert
    ''' methods use them to build one equality condition per column to test whether a row already
    ''' exists.
    ''' </summary>
    Public Overrides Function GetTableKey() As List(Of String)
        GetTableKey = New List(Of String)
        GetTableKey.Add("sOrgaID")
        GetTableKey.Add("sSyainNo")
        GetTableKey.Add("sMeishiNo")
        GetTableKey.Add("lPrintSide")
        GetTableKey.Add("lKigawari")
    End Function

    ''' <summary>
    ''' The FROM clause lists MSD and ADM with no join, so the pairing comes only from sWhere.
    ''' Without the condition that createWhere appends, each MSD row repeats once for every ADM row.
    ''' </summary>
    Public Overrides Function DBSelect(Optional ByVal sWhere As String = "", Optional ByVal sOrderby As String = "", Optional sOFFSET As String = "", Optional ByRef arView As List(Of String) = Nothing, Optional ByVal lTop As Integer = 0, Optional ByVal bLogOut As Boolean = True) As DataTable
        Dim buff As String = ""
        Dim sqlKey As String = ""

        buff += "SELECT MSD.* from MSD, ADM "

        If sWhere <> "" Then buff += " where " & sWhere

        If sOrderby <> "" Then
            buff += " order by " & sOrderby
        Else
            Dim sOrder As String = ""
            Dim arDefOrderCol As New List(Of String)
            arDefOrderCol.AddRange(New String() {"sOrgaID", "sSyainNo", "sMeishiNo"})
            ' The default sort uses the five key columns, e.g. "MSD.sOrgaID , MSD.sSyainNo ,
            ' MSD.sMeishiNo , MSD.lPrintSide , MSD.lKigawari". The MSD. prefix matters because ADM
            ' also has sOrgaID and sSyainNo.
            For Each KeyValue In GetTableKey()
                If Not sOrder.Equals("") Then
                    sOrder += " , "
                End If
                sOrder += "MSD." & KeyValue
            Next
            If sOrder <> "" Then
                buff += " order by " & sOrder
            End If
        End If

        ' sOFFSET is appended as given after ORDER BY, so the caller passes the whole clause.
        If sOFFSET <> "" Then
            buff += " " & sOFFSET
        End If

        ' The returned table is TableValue itself. Clearing it first means each call replaces the
        ' rows seen by anyone holding the earlier result.
        TableValue.Rows.Clear()
        dbconnect.QueryExecuteReader(buff, TableValue, arView, bDBClose, bLogOut)

        '復号対象のカラムがある場合
        Dim sEncryptDBColumn As String = clsSettingXML._dcXMLValue(ConfigKeys.EncryptDBColumn)
        ' The setting is a comma-separated list of column names. An empty setting skips decryption
        ' entirely.
        If sEncryptDBColumn <> "" Then
            Dim arEncryptDBColumn() As String = sEncryptDBColumn.Split(",")
            Dim arDecordingColumn As New List(Of String)

            ' Listed names that the result does not contain are ignored.
            For Each Colum In arEncryptDBColumn
                If TableValue.Columns.Contains(Colum) Then
                    arDecordingColumn.Add(Colum)
                End If
            Next

            ' One decryptor serves every cell, and ini runs before first use.
            Dim c_Decord As New clsCipher_Decording
            c_Decord.ini()

            For Each dr As DataRow In TableValue.Rows
                For Each Colum In arDecordingColumn
                    Try
                        ' A cell that fails to decrypt keeps the value as read. For example, a
                        ' DBNull makes CStr throw, and the swallowed exception leaves the cell
                        ' unchanged.
                        dr(Colum) = c_Decord.DecryptString(CStr(dr(Colum)), "")
                    Catch ex As Exception
                    End Try
                Next
            Next

        End If

        Return TableValue

    End Function

    ''' <summary>
    ''' Builds MSD.column LIKE terms for each key that has a non-empty value and appears in
    ''' GetColumns; other keys are dropped silently. The ADM join is always appended, so the result
    ''' is never empty. For example, {"sSyainNo":"A_1"} yields a term on "A\_1" with ESCAPE '\'
    ''' followed by the join.
    ''' </summary>
    Public Overrides Function createWhere(ByVal dcWhere As Dictionary(Of String, String), Optional isLIKE As Boolean = False, Optional ByVal separateAND As Boolean = True, Optional ByVal isNPrefix As Boolean = True, Optional ByVal isNull As Boolean = False) As String
        Dim buff As String = ""
        Dim arColums As List(Of String) = GetColumns()

        For Each Key In dcWhere.Keys
            ' An empty value means no filter on that column.
            If Not dcWhere(Key).Equals("") Then
                If arColums.Contains(Key) Then
                    If Not buff.Equals("") Then
                        If separateAND Then
                            buff += " AND "
                        Else
                            buff += " OR "
                        End If

                    End If
                    ' In LIKE, "_" matches any single character. Backslash-escaping it together
                    ' with ESCAPE '\' makes it match only a literal underscore. Other wildcard
                    ' characters are left as they are here.
                    If dcWhere(Key).Contains("_") Then
                        Dim strWhere As String = dcWhere(Key)

                        strWhere = strWhere.Replace("_", "\_")
                        buff += "MSD." & Key & " LIKE " & GetColumnSQL(Key, strWhere, isLIKE, isNPrefix) & " ESCAPE '\'"
                    Else
                        buff += "MSD." & Key & " LIKE " & GetColumnSQL(Key, dcWhere(Key), isLIKE, isNPrefix)
                    End If
                End If
            End If

        Next

        ' The join terms are attached with AND after the filter terms, whichever separator the
        ' filters used.
        If Not buff.Equals("") Then
            buff += " AND "
        End If

        buff += "( MSD.sOrgaID = ADM.sOrgaID AND MSD.sSyainNo = ADM.sSyainNo ) "

        Return buff

    End Function

#Region "TableValueのテーブルはMSDのみだけど4テーブルからデータを引っ張ってこなきゃいけないの・・・"
    ''' <summary>
    ''' Deletes from GNK, MSK, PRT and ADR. With no sWhere, the rows in TableValue are first copied
    ''' into the four tables and each table's own parameterless DBDelete is called. With sWhere, the
    ''' same clause goes to all four, so it may name only columns that every one of them has.
    ''' </summary>
    Public Overrides Function DBDelete(Optional ByVal sWhere As String = "") As Boolean
        '指定された職員番号を持つレコード'を削除する返り値はメソッドの結果を返す
        DBDelete = False
        Dim bDBDelete As Boolean = True
        Try
            'メソッド内で使われるデータベースコネクションはローカル変数として用意する
            Dim dbGNK As New clsDataTable("GNK", dbconnect)
            Dim dbMSK As New clsDataTable("MSK", dbconnect)
            Dim dbPRT As New clsDataTable("PRT", dbconnect)
            Dim dbADR As New clsDataTable("ADR", dbconnect)

            ''# MSD から他のテーブルに持つべき情報を取り込んでから
            ''# GNK,MSK,PRT,ADR へ振り分ける        
            If sWhere.Equals("") Then
                setMSD2DataTable(TableValue, dbGNK, dbMSK, dbPRT, dbADR)

                ' VB's And does not short-circuit, so all four deletes run even if an earlier one
                ' fails. The result is True only when all four succeed.
                If dbGNK.DBDelete() And dbMSK.DBDelete() And dbPRT.DBDelete() And dbADR.DBDelete() Then
                    bDBDelete = True
                Else
                    bDBDelete = False
                End If
            Else
                If dbGNK.DBDelete(sWhere) And dbMSK.DBDelete(sWhere) And dbPRT.DBDelete(sWhere) And dbADR.DBDelete(sWhere) Then
                    bDBDelete = True
                Else
                    bDBDelete = False
                End If
            End If

            If Not bDBDelete Then
                clsLog.Debug("Deleteに失敗", Nothing)
            End If
        Catch ex As Exception
            ' Any exception is logged and the method returns False.
            clsLog.Err(ex.Message, Nothing)
            bDBDelete = False
        End Try
        DBDelete = bDBDelete
    End Function

    ''' <summary>
    ''' Works like DBDelete but deletes only from GNK, PRT and ADR. MSK rows are left in place.
    ''' </summary>
    Public Function DBDeleteUra(Optional ByVal sWhere As String = "") As Boolean
        '指定された職員番号を持つレコード'を削除する返り値はメソッドの結果を返す
        DBDeleteUra = False
        Dim bDBDelete As Boolean = True
        Try
            'メソッド内で使われるデータベースコネクションはローカル変数として用意する
            Dim dbGNK As New clsDataTable("GNK", dbconnect)
            Dim dbMSK As New clsDataTable("MSK", dbconnect)
            Dim dbPRT As New clsDataTable("PRT", dbconnect)
            Dim dbADR As New clsDataTable("ADR", dbconnect)

            ''# MSD から他のテーブルに持つべき情報を取り込んでから
            ''# GNK,MSK,PRT,ADR へ振り分ける        
            If sWhere.Equals("") Then
                setMSD2DataTable(TableValue, dbGNK, dbMSK, dbPRT, dbADR)

                ' All three deletes run whatever their results, and all three must succeed for
                ' True.
                If dbGNK.DBDelete() And dbPRT.DBDelete() And dbADR.DBDelete() Then
                    bDBDelete = True
                Else
                    bDBDelete = False
                End If
            Else
                If dbGNK.DBDelete(sWhere) And dbPRT.DBDelete(sWhere) And dbADR.DBDelete(sWhere) Then
                    bDBDelete = True
                Else
                    bDBDelete = False
                End If
            End If

            If Not bDBDelete Then
                clsLog.Debug("Deleteに失敗", Nothing)
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            bDBDelete = False
        End Try
        DBDeleteUra = bDBDelete
    End Function

    ''' <summary>
    ''' Counts rows from MSD and ADM combined, so sWhere needs the join from createWhere to count
    ''' MSD records. Returns 0 when the reader yields no row.
    ''' </summary>
    Public Overrides Function DBSelectCount(Optional ByVal sWhere As String = "", Optional ByVal bLogOut As Boolean = True) As Integer
        DBSelectCount = 0
        Dim buff As String = "select count(*) as count"

        buff += " from MSD , ADM"

        If sWhere <> "" Then
            buff += " where " & sWhere
        End If

        Dim dt As New DataTable
        ' The column is created beforehand so the reader can fill "count", which is then parsed as
        ' an integer.
        dt.Columns.Add("count")
        dbconnect.QueryExecuteReader(buff, dt, Nothing, bDBClose, bLogOut)
        For Each row As DataRow In dt.Rows
            DBSelectCount = Integer.Parse(row("count").ToString)
        Next

    End Function

    ''' <summary>
    ''' MSDとADMをupsertするメソッド(insertに成功した行をdtInsertに格納してADMもinsert)
    ''' </summary>
    Public Function DBMSDUpsert(ByRef cKey As clsCipher_Decording, ByVal isEmpryWrite As Boolean, Optional ByVal isNotUpdate As Boolean = False, Optional ByRef dtInsert As DataTable = Nothing) As Boolean
        Dim result As Boolean = False
        'クラス内のTableValue(読み込まれた全データ)をコピー
        Dim dtImportMSD As DataTable = Me.TableValue.Copy
        'Insert差分データを作成
        dtInsert = dtImportMSD.Clone
        'Update差分データを作成
        Dim dtUpdate As DataTable = dtImportMSD.Clone

        Dim dbADM As clsDataTable = New clsDataTable("ADM", dbconnect)
        Dim dc_ADMWhere As New Dictionary(Of String, String)
        ' This one value is the password for every ADM row created in this call, and the export
        ' carries it.
        Dim strPassword As String = clsCommon.getRandomPassword(8)

        Dim dbOGM As clsDataTable = New clsDataTable("OGM", dbconnect)
        Dim dc_OGMWhere As New Dictionary(Of String, String)
        Dim drOGM As DataRow

        ' The OGM row is read once, for the first imported row's sOrgaID. Its settings then apply
        ' to every row in the import.
        Dim blnFirstFlag As Boolean = True

        Try

            'メソッド内で使われるデータベースコネクションはローカル変数として用意する
            For Each dtRow As DataRow In dtImportMSD.Rows
                Dim isDBupsateFlag As Boolean = True
                Dim strkeyWhere As String = ""

                ' Builds, for example, "sOrgaID = 'O1' AND sSyainNo = 'S9' AND sMeishiNo = '1' AND
                ' lPrintSide = '0' AND lKigawari = '0'". MyBase.DBSelectCount runs the base count
                ' on MSD alone, not the ADM-combined override above.
                For Each col In Me.GetTableKey()
                    If Not strkeyWhere.Equals("") Then strkeyWhere += " AND "
                    strkeyWhere += col & " = '" & clsCommon.sqlStrFilter(dtRow(col).ToString, False) & "'"
                Next
                ' A count above zero sends the row to the update set; zero sends it to the insert
                ' set.
                isDBupsateFlag = MyBase.DBSelectCount(strkeyWhere, False) > 0

                If isDBupsateFlag Then
                    Dim row As DataRow = dtUpdate.NewRow
                    CopyDataRow(dtRow, row)
                    dtUpdate.Rows.Add(row)
                Else
                    Dim row As DataRow = dtInsert.NewRow
                    CopyDataRow(dtRow, row)
                    dtInsert.Rows.Add(row)
                End If

                ''#MSDは登録済でADMに未登録の職員でMSDのlPrintSideが0(表示)の場合自動でADMに登録
                dc_ADMWhere.Clear()
                dc_ADMWhere.Add("sOrgaID", dtRow("sOrgaID"))
                dc_ADMWhere.Add("sSyainNo", dtRow("sSyainNo"))

                Dim ADMWhere As String = dbADM.createWhere(dc_ADMWhere, False, True, False, False)
                Dim dtKeyADM As New List(Of DataRow)
                ' Also looks among the ADM rows already queued by this loop. Several MSD rows for
                ' one staff member, such as different sMeishiNo values, therefore queue only one
                ' ADM row.
                dtKeyADM.AddRange(dbADM.TableValue.Select(ADMWhere))

                If blnFirstFlag Then
                    dc_OGMWhere.Add("sOrgaID", dtRow("sOrgaID"))
                    Dim strOGMWhere As String = dbOGM.createWhere(dc_OGMWhere, False, True, False, False)
                    ' Taking item 0 throws when no OGM row matches. The outer Catch then logs the
                    ' error and returns False.
                    drOGM = dbOGM.DBSelect(strOGMWhere)(0)
                    blnFirstFlag = False
                End If

                ' A new ADM row is queued only when none exists in the database, none is already
                ' queued, and lPrintSide is "0". Because And is not short-circuited, the database
                ' count runs for every row.
                If dbADM.DBSelectCount(ADMWhere, False) < 1 _
                    And dtKeyADM.Count < 1 _
                    And dtRow("lPrintSide").ToString.Equals("0") Then

                    Dim drADMInsert As DataRow = dbADM.TableValue.NewRow()
                    setAutoInsertADMrow(drOGM, dtRow, drADMInsert, strPassword, cKey)
                    dbADM.TableValue.Rows.Add(drADMInsert)
                End If

                importlog.importLog("ImportDataの登録準備を行っています。", 0, True)
            Next

            Dim resultADMInsert As Boolean = True
            Dim resultMSDUpdate As Boolean = True
            Dim resultADMAutoInsert As Boolean = True

            If dtInsert.Rows.Count > 0 Then
                ' Inserts go through this class's DBInsert override, which spreads them over the
                ' four tables. Despite its name, this flag holds the MSD insert result.
                resultADMInsert = DBInsert(dtInsert)
            End If

            If dtUpdate.Rows.Count > 0 Then
                ''# DBUpsate呼び出し
                resultMSDUpdate = DBUpdate(isEmpryWrite:=isEmpryWrite, dtDataTable:=dtUpdate, bDebugOut:=False)
            End If

            If dbADM.TableValue.Rows.Count > 0 Then
                ' All queued ADM rows are inserted in one call, after the MSD writes.
                resultADMAutoInsert = dbADM.DBInsert()
            End If

            ' The export below runs only when the MSD inserts, the MSD updates and the ADM insert
            ' all succeeded, and at least one ADM row was created.
            result = resultMSDUpdate And resultADMInsert And resultADMAutoInsert

            Dim isADMRandomPassword As Boolean = True

            ' When the prefix setting is non-empty and the OGM flag is "1", passwords are the
            ' prefix plus the staff number (see setAutoInsertADMrow), and no export file is
            ' written.
            If Not clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) = "" Then
                If drOGM(OGM.iMSDImportNewADMPasswordPrefix) = "1" Then
                    isADMRandomPassword = False
                End If
            End If

            If result And dbADM.TableValue.Rows.Count > 0 Then
                If isADMRandomPassword Then
                    Dim exclusionCols As List(Of String) = Nothing
                    MakeExclusionList(exclusionCols)

                    Dim exportExtension As String = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)

                    '出力ファイル名を部分分け
                    Dim arrFiles As New List(Of String)
                    arrFiles.AddRange(FileName.Split("_"c))
                    Dim ExportFolder As String = clsCommon.getBaseDirectory & "\export\"
                    ' CreateDirectory does nothing when the folder already exists.
                    System.IO.Directory.CreateDirectory(ExportFolder)

                    Select Case exportExtension.ToLower()
                        Case "xlsx"
                            Dim exportFileName As String = "ExportADM_" & arrFiles(2) & ".xlsx"

                            clsLog.Debug("exportFileName : " & exportFileName, Nothing)

                            clsAboutCSV.DataTable2xlsx(dbADM.TableValue, ExportFolder & exportFileName, exclusionCols, Nothing)

                            'xlsx用の暗号化関連ファイルの書込
                            Dim exportEncordFileName As String = "ExportADM_" & arrFiles(2) & ".txt"
                            ' For xlsx, the shared password goes into a separate .txt file as
                            ' plain text. AppendAllText adds to an existing file of the same name
                            ' rather than replacing it.
                            System.IO.File.AppendAllText(ExportFolder & exportEncordFileName, strPassword, System.Text.Encoding.GetEncoding("utf-8"))

                        Case Else
                            Dim strExportData As String = clsAboutCSV.DataTable2ExportCSV(dbADM.TableValue, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), exclusionCols, Nothing, True)
                            Dim exportFileName As String = "ExportADM_" & arrFiles(2) & ".csv"

                            clsLog.Debug("exportFileName : " & exportFileName, Nothing)

                            ' For CSV, the first line holds the shared password encrypted with
                            ' cKey, and the exported rows follow it.
                            strExportData = cKey.EncryptString(strPassword, "") & vbCrLf & strExportData

                            System.IO.File.AppendAllText(ExportFolder & exportFileName, strExportData, System.Text.Encoding.GetEncoding("utf-8"))
                    End Select
                End If

                importlog.importLog("登録完了", 1, False)
            End If

            clsLog.Debug("result = " & result.ToString, Nothing)
        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            importlog.importLog("登録に失敗", 2, False)
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Always excludes the four password-state columns. It adds lApproval when the login's
    ''' lMultiApproval is not "1", sHiKanriID when NOHIKANRIIDMODE is "ON", and sKanriID when the
    ''' login's iCompetence is "1". A dictionary that is Nothing skips its check. The ByRef argument
    ''' receives a new list.
    ''' </summary>
    Private Sub MakeExclusionList(ByRef ExclusionList As List(Of String))
        ExclusionList = New List(Of String)(New String() {ADM.changePass, ADM.accountLock_Time, ADM.password_mistake, ADM.changePassDate})

        If Not dc_loginOGM Is Nothing Then
            If Not dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                ExclusionList.Add(ADM.lApproval)
            End If
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
            ExclusionList.Add(ADM.sHiKanriID)
        End If

        If Not dc_loginADM Is Nothing Then
            If dc_loginADM(ADM.iCompetence).Equals("1") Then
                ExclusionList.Add(ADM.sKanriID)
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' いつMSDを通常authのテーブルまで分割して登録するのか不明なんだけど
    ''' </summary>
    ''' <returns>全体のinsert処理が成功したかどうか</returns>
    Public Overrides Function DBInsert(Optional ByVal dtDataTable As DataTable = Nothing) As Boolean
        ' With no table passed, a copy of TableValue is used, so TableValue itself stays
        ' unchanged.
        If IsNothing(dtDataTable) Then
            dtDataTable = TableValue.Copy
        End If

        Dim dbMSD = New clsMSDTable("", dbconnect)
        dbMSD.TableValue = dtDataTable

        'メソッド内で使われるデータベースコネクションはローカル変数として用意する
        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)
        Dim blnCheckMSK As Boolean = False
        Try
            ''# 各メンバー変数に各々調整して
            ''# 分割されたデータテーブルを生成する
            setMSD2DataTable(dtDataTable, dbGNK, dbMSK, dbPRT, dbADR)

            ' GNK, PRT and ADR are inserted in bulk, and all three calls run. If any of them
            ' fails, the MSK loop is skipped and the method returns False.
            If dbGNK.DBInsert() And dbPRT.DBInsert() And dbADR.DBInsert() Then


                ' MSK rows are written one at a time. A row is inserted when nothing matches
                ' sOrgaID, sSyainNo, sMeishiNo and lKigawari; otherwise the matching record is
                ' updated. lPrintSide is not part of this match.
                For i = 0 To dbMSK.TableValue.Rows.Count - 1

                    Dim dcMSKWhere As New Dictionary(Of String, String)
                    dcMSKWhere.Add("sOrgaID", (dbMSK.TableValue.Rows(i)("sOrgaID")))
                    dcMSKWhere.Add("sSyainNo", (dbMSK.TableValue.Rows(i)("sSyainNo")))
                    dcMSKWhere.Add("sMeishiNo", (dbMSK.TableValue.Rows(i)("sMeishiNo")))
                    dcMSKWhere.Add("lKigawari", (dbMSK.TableValue.Rows(i)("lKigawari")))

                    Dim InsertMSK As New clsDataTable("MSK", dbconnect)
                    InsertMSK.TableValue.Clear()

                    ' Each write works on a fresh single-row table, so a single insert or update
                    ' carries only that row.
                    InsertMSK.TableValue.ImportRow(dbMSK.TableValue.Rows(i))

                    ' This uses the base createWhere for MSK, so no ADM join is added.
                    If dbMSK.DBSelectCount(dbMSK.createWhere(dcMSKWhere, False, True)) = 0 Then
                        ''# DBInsert呼び出し
                        If InsertMSK.DBInsert() Then
                            ' The flag is set on any single MSK success and never cleared. The
                            ' method therefore returns True when at least one MSK write succeeded,
                            ' and False when there are no MSK rows.
                            blnCheckMSK = True
                        End If

                    Else

                        If InsertMSK.DBUpdate(dbMSK.createWhere(dcMSKWhere, False, True), False) Then
                            blnCheckMSK = True
                        End If

                    End If

                Next


            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            ' An exception rolls the connection back and leaves the result at whatever the flag
            ' held.
            dbconnect.DBRollBack(bDBClose)
        End Try

        If Not blnCheckMSK Then
            clsLog.Debug("Insertに失敗", Nothing)
            importlog.importLog("Insertに失敗", 2, False)
        End If
        clsLog.Debug("result = " & blnCheckMSK.ToString, Nothing)

        Return blnCheckMSK
    End Function
    ''' <summary>
    ''' MSDTableに格納されたデータでデータベース"MSD"の情報を更新する
    ''' </summary>
    ''' <returns>Boolean:全体の処理が成功したかを返す</returns>
    Public Overrides Function DBUpdate(Optional ByVal sWhere As String = "", Optional ByVal isEmpryWrite As Boolean = False, Optional ByVal dtDataTable As DataTable = Nothing, Optional ByVal bImportLog As Boolean = True, Optional ByVal bDebugOut As Boolean = True) As Boolean
        ' Spreads the rows over the four tables and updates each one with the same sWhere and
        ' isEmpryWrite.
        Dim result As Boolean = False
        If IsNothing(dtDataTable) Then
            dtDataTable = TableValue.Copy
        End If
        Dim dbMSD = New clsMSDTable("", dbconnect)
        dbMSD.TableValue = dtDataTable

        'メソッド内で使われるデータベースコネクションはローカル変数として用意する
        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)

        Dim blnCheckMSK As Boolean = False
        Try
            ''# 各メンバー変数に各々調整して
            ''# 分割されたデータテーブルを生成する
            setMSD2DataTable(dtDataTable, dbGNK, dbMSK, dbPRT, dbADR)

            ' All four updates run even after a failure, and all four must succeed for True. An
            ' exception causes a rollback and returns False.
            If dbGNK.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) And _
                dbPRT.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) And _
                dbMSK.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) And _
                dbADR.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) Then
                blnCheckMSK = True
            End If
        Catch ex As Exception
            dbconnect.DBRollBack(bDBClose)
        End Try

        If Not blnCheckMSK Then
            clsLog.Debug("Updateに失敗", Nothing)
        End If
        clsLog.Debug("result = " & blnCheckMSK.ToString, Nothing)
        result = blnCheckMSK
        Return result
    End Function

    ''' <summary>
    ''' Applies one raw SET clause and one where clause to all four tables, so both may name only
    ''' columns that every table has. Each update runs even if an earlier one fails, and an
    ''' exception causes a rollback.
    ''' </summary>
    Public Overloads Function DBUpdate(ByVal sSet As String, Optional ByVal sWhere As String = "") As Boolean
        DBUpdate = False
        'メソッド内で使われるデータベースコネクションはローカル変数として用意する
        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)

        Dim blnCheckMSK As Boolean = False
        Try
            If dbGNK.DBUpdate(sSet, sWhere) And _
                dbPRT.DBUpdate(sSet, sWhere) And _
                dbMSK.DBUpdate(sSet, sWhere) And _
                dbADR.DBUpdate(sSet, sWhere) Then
                blnCheckMSK = True
            End If
        Catch ex As Exception
            clsLog.Debug(ex.Message, ex)
            dbconnect.DBRollBack(bDBClose)
        End Try
        If Not blnCheckMSK Then
            clsLog.Debug("Updateに失敗", Nothing)
        End If
        clsLog.Debug("result = " & blnCheckMSK.ToString, Nothing)

        Return blnCheckMSK
    End Function

    ''' <summary>
    ''' Like the overload above, but each table gets its own SET clause while sharing sWhere. The
    ''' tables run in the order MSK, GNK, ADR, PRT.
    ''' </summary>
    Public Overloads Function DBUpdate(ByVal sMSKSet As String, ByVal sGNKSet As String, ByVal sADRSet As String, ByVal sPRtSet As String, Optional ByVal sWhere As String = "") As Boolean
        DBUpdate = False
        'メソッド内で使われるデータベースコネクションはローカル変数として用意する
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)

        Dim blnCheckMSK As Boolean = False
        Try
            If dbMSK.DBUpdate(sMSKSet, sWhere) And _
                dbGNK.DBUpdate(sGNKSet, sWhere) And _
                dbADR.DBUpdate(sADRSet, sWhere) And _
                dbPRT.DBUpdate(sPRtSet, sWhere) Then
                blnCheckMSK = True
            End If
        Catch ex As Exception
            clsLog.Debug(ex.Message, ex)
            dbconnect.DBRollBack(bDBClose)
        End Try
        If Not blnCheckMSK Then
            clsLog.Debug("Updateに失敗", Nothing)
        End If
        clsLog.Debug("result = " & blnCheckMSK.ToString, Nothing)

        Return blnCheckMSK
    End Function

    ''' <summary>
    ''' For each MSD row, makes one new row each for GNK, PRT and ADR. An MSK row is added only when
    ''' no row with the same MSK key is already in dbMSK.TableValue, so MSD rows that differ only
    ''' outside that key collapse into the first one.
    ''' </summary>
    Private Sub setMSD2DataTable(ByVal dtMSD As DataTable, ByRef dbGNK As clsDataTable, ByRef dbMSK As clsDataTable, ByRef dbPRT As clsDataTable, ByRef dbADR As clsDataTable)
        Dim dataGNK As DataRow
        Dim dataMSK As DataRow
        Dim dataPRT As DataRow
        Dim dataADR As DataRow
        For Each row As DataRow In dtMSD.Rows
            Try
                dataGNK = dbGNK.TableValue.NewRow()
                dataMSK = dbMSK.TableValue.NewRow()
                dataPRT = dbPRT.TableValue.NewRow()
                dataADR = dbADR.TableValue.NewRow()

                ''# 職員名簿（MSD - GNK , MSD - MSK)
                CopyDataRow(row, dataGNK)
                CopyDataRow(row, dataMSK)

                ''# MasterWeb用印刷データ（MSD - PRT)
                CopyDataRow(row, dataPRT)

                ''# MasterWeb用住所データ（MSD - ADR)
                CopyDataRow(row, dataADR)

                dbGNK.TableValue.Rows.Add(dataGNK)
                dbPRT.TableValue.Rows.Add(dataPRT)
                dbADR.TableValue.Rows.Add(dataADR)

                'MSKは配列で持てるようにする
                Dim MSKwhere As New Dictionary(Of String, String)

                ' The key columns come from MSK's GetTableKey, but their values are read from the
                ' MSD row, so each of those columns must exist in the MSD table.
                For Each col As String In dbMSK.GetTableKey
                    MSKwhere.Add(col, row(col))
                Next

                If Not dbMSK.TableValue.Select(dbMSK.createWhere(MSKwhere, False, True, False, False)).Count() > 0 Then
                    dbMSK.TableValue.Rows.Add(dataMSK)
                End If
            Catch ex As Exception
                ' On any error, the MSD key values of the failing row are logged and the exception
                ' is rethrown. The remaining rows are not processed.
                clsLog.Err(ex.Message, Nothing)
                For Each col As String In Me.GetTableKey
                    clsLog.Err(CStr(row(col)), Nothing)
                Next
                Throw ex
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Fills a new ADM row from the MSD row and the login. sKanriID and sHiKanriID both take the
    ''' login's sKanriID, and changePass starts at "1". The password is sPassword, or the staff
    ''' number when sPassword is empty. When the prefix applies, it becomes the prefix plus the
    ''' staff number with changePass "0"; for example, prefix "P" and staff "1234" give "P1234".
    ''' </summary>
    Private Sub setAutoInsertADMrow(ByRef ogmRow As DataRow, ByVal msdRow As DataRow, ByRef admRow As DataRow, ByVal sPassword As String, ByRef cKey As clsCipher_Decording)

        admRow(ADM.sOrgaID) = msdRow(ADM.sOrgaID)
        admRow(ADM.sSyainNo) = msdRow(ADM.sSyainNo)
        admRow(ADM.sNameSei) = msdRow(ADM.sNameSei)
        admRow(ADM.sNameMei) = msdRow(ADM.sNameMei)
        admRow(ADM.sBusho) = ""
        admRow(ADM.iRecvAplyMail) = "1"
        admRow(ADM.iCompetence) = "0"
        admRow(ADM.sKanriID) = dc_loginADM.Item(ADM.sKanriID)
        admRow(ADM.sHiKanriID) = dc_loginADM.Item(ADM.sKanriID)
        admRow(ADM.changePass) = "1"

        If sPassword.Equals("") Then
            sPassword = msdRow(ADM.sSyainNo)
        End If

        If Not clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) = "" Then
            If ogmRow(OGM.iMSDImportNewADMPasswordPrefix) = "1" Then
                admRow(ADM.changePass) = "0"
                sPassword = clsSettingXML._dcXMLValue(ConfigKeys.MSDImportNewADMPasswordPrefix) & msdRow(ADM.sSyainNo)
            End If
        End If

        Dim newsalt As String = String.Empty

        Do
            ' Produces 8 characters with zero required non-alphanumeric characters. The loop
            ' regenerates until the value contains no semicolon, so the stored salt never has one.
            newsalt = Membership.GeneratePassword(8, 0)
        Loop While newsalt.Contains(";")

        admRow(ADM.salt) = newsalt
        ' Only the salted hash from cKey.HashPassword is stored; the plain password is not kept in
        ' the row.
        admRow(ADM.sPassword) = cKey.HashPassword(sPassword, admRow(ADM.salt))
    End Sub

    ''' <summary>
    ''' Adding lSeisakuPatternID lets createWhere accept it as a filter key even though the base
    ''' list does not contain it.
    ''' </summary>
    Public Overrides Function GetColumns() As System.Collections.Generic.List(Of String)
        GetColumns = MyBase.GetColumns()
        GetColumns.Add("lSeisakuPatternID")
    End Function

    ''' <summary>
    ''' Updates records after a staff number change. Each imported row must already have an ADM row
    ''' for its new sOrgaID and sSyainNo; otherwise errMSG is set and the method returns False
    ''' before writing anything. dtInsert comes back as an empty table with the same columns.
    ''' </summary>
    Public Function DBMSDUpsert_EditChangeSyain(ByVal beforeMSDsyainNo As String, ByRef errMSG As String, Optional ByVal isEmpryWrite As Boolean = False, _
                                                Optional ByRef dtInsert As DataTable = Nothing) As Boolean
        Dim result As Boolean = False
        'クラス内のTableValue(読み込まれた全データ)をコピー
        Dim dtImportMSD As DataTable = Me.TableValue.Copy
        'Insert差分データを作成
        dtInsert = dtImportMSD.Clone
        'Update差分データを作成
        Dim dtUpdate As DataTable = dtImportMSD.Clone

        Dim dbADM As clsDataTable = New clsDataTable("ADM", dbconnect)
        Dim dcADMWhere As New Dictionary(Of String, String)

        'MSDRowが変更される前のデータベースを取得(MSD差し替え)
        Dim strMSDWhere As String = ""
        Dim strMSKWhere As String = ""
        Dim arMSDWhere As New List(Of String)
        Dim arMSKWhere As New List(Of String)

        Try

            'メソッド内で使われるデータベースコネクションはローカル変数として用意する
            For Each dtRow As DataRow In dtImportMSD.Rows
                ''#MSDの差し替え前のレコードで存在確認
                dcADMWhere.Clear()
                dcADMWhere.Add("sOrgaID", dtRow("sOrgaID"))
                dcADMWhere.Add("sSyainNo", dtRow("sSyainNo"))

                Dim ADMWhere As String = dbADM.createWhere(dcADMWhere, False, True, False, False)

                If dbADM.DBSelectCount(ADMWhere, False) < 1 Then
                    errMSG = "名刺申込データの取得に失敗しました。"
                    Return False
                End If

                Dim isDBupsateFlag As Boolean = True
                strMSDWhere = ""
                strMSKWhere = ""
                For Each col In Me.GetTableKey()

                    If Not strMSDWhere.Equals("") Then strMSDWhere += " AND "

                    ' For example, with beforeMSDsyainNo "S1" and other keys O1, 1, 0, 0, the MSD
                    ' condition is "sOrgaID = 'O1' AND sSyainNo = 'S1' AND sMeishiNo = '1' AND
                    ' lPrintSide = '0' AND lKigawari = '0'". The MSK condition is the same without
                    ' lPrintSide.
                    If col = MSD.sSyainNo Then
                        '職員表示Mの社員番号を差し替え前の社員番号で存在パターンを確認
                        If Not strMSKWhere.Equals("") Then strMSKWhere += " AND "
                        strMSDWhere += col & " = '" & clsCommon.sqlStrFilter(beforeMSDsyainNo, False) & "'"
                        strMSKWhere += col & " = '" & clsCommon.sqlStrFilter(beforeMSDsyainNo, False) & "'"
                    Else
                        strMSDWhere += col & " = '" & clsCommon.sqlStrFilter(dtRow(col).ToString, False) & "'"
                        If Not col = MSD.lPrintSide Then
                            If Not strMSKWhere.Equals("") Then strMSKWhere += " AND "
                            strMSKWhere += col & " = '" & clsCommon.sqlStrFilter(dtRow(col).ToString, False) & "'"
                        End If
                    End If

                Next

                ' A row is kept only when its old key matches exactly one MSD record. Rows
                ' matching none, or more than one, are skipped without an error.
                Dim blnMSDSekae As Boolean = MyBase.DBSelectCount(strMSDWhere, False) = 1

                If blnMSDSekae Then
                    ' The two condition lists and dtUpdate grow together, so index i in each
                    ' refers to the same imported row.
                    arMSDWhere.Add(strMSDWhere)
                    arMSKWhere.Add(strMSKWhere)
                    Dim row As DataRow = dtUpdate.NewRow
                    CopyDataRow(dtRow, row)
                    dtUpdate.Rows.Add(row)
                End If

            Next


            Dim resultMSDUpdate As Boolean = True

            If dtUpdate.Rows.Count > 0 Then
                ''# DBUpsate呼び出し
                For i As Integer = 0 To dtUpdate.Rows.Count - 1
                    Dim dtOneRow As DataTable = dtUpdate.Clone
                    dtOneRow.ImportRow(dtUpdate.Rows(i))
                    ' Each row is updated on its own with its own conditions. Placing the call
                    ' before And resultMSDUpdate means every row is attempted even after a
                    ' failure.
                    resultMSDUpdate = DBUpdate_EditChangeSyain(arMSDWhere(i), arMSKWhere(i), isEmpryWrite:=isEmpryWrite, dtDataTable:=dtOneRow, bDebugOut:=False) And resultMSDUpdate
                Next
            End If

            result = resultMSDUpdate

            clsLog.Debug("result = " & result.ToString, Nothing)
        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
            result = False
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Works like the DBUpdate override, except MSK gets sWhereMSK while GNK, PRT and ADR share
    ''' sWhere. The conditions locate the records by the old staff number, and the data rows supply
    ''' the values written.
    ''' </summary>
    Public Function DBUpdate_EditChangeSyain(ByVal sWhere As String, ByVal sWhereMSK As String, Optional ByVal isEmpryWrite As Boolean = False, Optional ByVal dtDataTable As DataTable = Nothing, _
                                 Optional ByVal bImportLog As Boolean = True, Optional ByVal bDebugOut As Boolean = True) As Boolean
        Dim result As Boolean = False
        If IsNothing(dtDataTable) Then
            dtDataTable = TableValue.Copy
        End If
        Dim dbMSD = New clsMSDTable("", dbconnect)
        dbMSD.TableValue = dtDataTable

        'メソッド内で使われるデータベースコネクションはローカル変数として用意する
        Dim dbGNK As New clsDataTable("GNK", dbconnect)
        Dim dbMSK As New clsDataTable("MSK", dbconnect)
        Dim dbPRT As New clsDataTable("PRT", dbconnect)
        Dim dbADR As New clsDataTable("ADR", dbconnect)

        Dim blnCheckMSK As Boolean = False
        Try
            ''# 各メンバー変数に各々調整して
            ''# 分割されたデータテーブルを生成する
            setMSD2DataTable(dtDataTable, dbGNK, dbMSK, dbPRT, dbADR)

            ' All four updates run whatever their results, and all four must succeed for True. An
            ' exception causes a rollback and returns False.
            If dbGNK.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) And _
                dbPRT.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) And _
                dbMSK.DBUpdate(sWhereMSK, isEmpryWrite, , , bDebugOut) And _
                dbADR.DBUpdate(sWhere, isEmpryWrite, , , bDebugOut) Then
                blnCheckMSK = True
            End If
        Catch ex As Exception
            dbconnect.DBRollBack(bDBClose)
        End Try

        If Not blnCheckMSK Then
            clsLog.Debug("Updateに失敗", Nothing)
        End If
        clsLog.Debug("result = " & blnCheckMSK.ToString, Nothing)
        result = blnCheckMSK
        Return result
    End Function
End Class
