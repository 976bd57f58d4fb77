Imports System.IO

''' <summary>
''' importDos.exe FILE, started by the Import pages from the site root: registers the rows of
''' Import\FILE, the CSV file the page saved as TABLE_SessionID_GUID_import.csv, in TABLE, once the
''' table's DataCheck class has passed them for the user signed in under that session.
''' Started as delimportDos.exe with TABLE_sOrgaID_sSyainNo_GUID_delimport.csv it deletes the rows
''' instead, and writes the rows the check refused to work\FILEerr.csv; the rows of a refused
''' register to work\F_error_b.csv (F the resource filedata), where Import_ErrorData looks for them.
''' Progress and the result go through clsImportLog to work\FILE.log, where the pages read the last
''' line: state 0 running, 1 done, 2 stopped with an error.
''' </summary>
Module importDos

    Sub Main(args As String())
        'The web application's culture (web.config globalization): dates become SQL text in it
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        clsSettingXML.ini()
        clsLog.init("importDos")
        Dim fileName As String = Path.GetFileName(args(0))
        Dim importLog As clsImportLog = clsImportLog.GetInstance()
        importLog.init(fileName, 1)
        importLog.importLog("%ImportLog_msg010%", clsCommon.ImportStatus.import_Progress)
        Try
            Dim isDelete As Boolean = fileName.EndsWith("_delimport.csv")
            Dim parts As List(Of String) = fileName.Split("_"c).ToList()
            Dim tableName As String = String.Join("_", parts.Take(parts.Count - If(isDelete, 4, 3)))
            Dim conn As New clsDBConnection()
            Dim cKey As New clsCipher_Decording()
            cKey.ini()

            'The user who started it: named in the file name, or signed in under its session
            Dim login As New Dictionary(Of String, String)
            If isDelete Then
                login(ADM.sOrgaID) = parts(parts.Count - 4).Replace("%UNDERBAR%", "_")
                login(ADM.sSyainNo) = parts(parts.Count - 3).Replace("%UNDERBAR%", "_")
            Else
                Dim dbSession As New clsDataTable(tblSession.tableName, conn)
                dbSession.DBSelect(dbSession.createWhere(New Dictionary(Of String, String) From {{tblSession.sSessionID, parts(parts.Count - 3)}}))
                For Each dr As DataRow In dbSession.TableValue.Rows
                    login(dr(tblSession.sKey).ToString) = dr(tblSession.sValue).ToString
                Next
            End If
            Dim dbADM As New clsDataTable(ADM.tableName, conn)
            dbADM.DBSelect(dbADM.createWhere(New Dictionary(Of String, String) From {{ADM.sOrgaID, login(ADM.sOrgaID)}, {ADM.sSyainNo, login(ADM.sSyainNo)}}))
            Dim dbOGM As New clsDataTable(OGM.tableName, conn)
            dbOGM.DBSelect(dbOGM.createWhere(New Dictionary(Of String, String) From {{OGM.sOrgaID, login(ADM.sOrgaID)}}))

            Dim importDir As String = clsCommon.getBaseDirectory() & "Import\"
            Dim rows As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(fileName, importDir)
            importLog.init(fileName, rows.Count * 3)
            Dim check As DataCheck_base = DataCheck_base.GetInstance(tableName)
            check.Proc_init(dbADM.getRow2dc(), dbOGM.getRow2dc())
            Dim table As clsDataTable
            Select Case tableName
                Case MSD.tableName
                    table = New clsMSDTable(fileName, conn) With {.dc_loginADM = dbADM.getRow2dc(), .dc_loginOGM = dbOGM.getRow2dc()}
                Case "MSD1Row"
                    table = New clsMSD1RowTable(fileName, conn) With {.dc_loginADM = dbADM.getRow2dc(), .dc_loginOGM = dbOGM.getRow2dc()}
                Case Else
                    table = New clsDataTable(tableName, conn)
            End Select
            'The delivered data (DataCheck_RRK) names the order by sOrderNo: it updates that order
            If tableName = RRK_EX.tableName Then table.TableValue.PrimaryKey = {table.TableValue.Columns(RRK_EX.sOrderNo)}

            Dim errMSG As String = ""
            Dim done As Boolean
            If isDelete Then
                Dim errCsv As String = ""
                done = check.deleteDataCheck(rows, errMSG, errCsv, conn)
                If errCsv <> "" Then
                    File.WriteAllText(clsCommon.getBaseDirectory() & "work\" & fileName & "err.csv", errCsv, New System.Text.UTF8Encoding(False))
                End If
                '一部の行だけ拒否された場合は、残りの行を削除する
                If done Or errCsv <> "" Then
                    done = clsAboutCSV.importCSV2clsDataTable(tableName, rows, table).DBDelete()
                End If
            Else
                done = check.headerCheck(clsAboutCSV.getListCsvHeader(fileName, importDir))
                If Not done Then errMSG = "%ImportLog_msg_Error011%"
                If done Then
                    errMSG = check.checkAllData(rows, conn)
                    done = errMSG.Equals("")
                End If
                If done Then done = check.registerDataChecklist(rows, errMSG, conn, cKey)
                If done Then
                    table = clsAboutCSV.importCSV2clsDataTable(tableName, rows, table)
                    If TypeOf table Is clsMSDTable Or TypeOf table Is clsMSD1RowTable Then
                        done = CObj(table).DBMSDUpsert(cKey, False)
                    Else
                        done = table.DBUpsert()
                    End If
                End If
                'The refused rows, for Import_ErrorData
                If Not done Then File.Copy(importDir & fileName, clsCommon.getBaseDirectory() & "work\" & importLog.getResorceMessage("filedata") & "_error_b.csv", True)
            End If

            If done Then
                importLog.importLog("%ImportLog_msg011%", clsCommon.ImportStatus.import_Completed)
            Else
                importLog.importLog(IIf(errMSG.Equals(""), "%ImportLog_msg_Error001%", errMSG), clsCommon.ImportStatus.import_Error)
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            importLog.importLog("%ImportLog_msg_Error001%" & clsCommon.convertCommaToHtmlString(ex.Message), clsCommon.ImportStatus.import_Error)
        End Try
    End Sub

End Module
