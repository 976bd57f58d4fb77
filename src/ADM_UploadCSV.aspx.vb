' Handles an administrator's CSV upload of personnel data. The posted file is saved under a
' temporary unique name and parsed into one dictionary per row. It is checked against the database
' table schema and then field by field, and only after every check passes is it moved over the
' organisation's fixed file in the import folder. Mode "D" deletes that fixed file instead.
' mainProc drives SaveUploadFile, CheckUploadFile (importCheck then registerDataChecklist) and
' MakeHtml; each step writes the page's %msgstr% text, and a later write replaces an earlier one.
' Row dictionaries are shared by reference, so defaults added by importCheck and values rewritten
' in CheckUploadFile are seen by the later checks.
Imports BizCardWEB.lib.clsCommon
Imports zUpload
Imports System.IO
Imports ClosedXML.Excel
Imports System.Security.Cryptography

 
Public Class ADM_UploadCSV
    Inherits MasterSearch_pageBase
    ''' <summary>
    ''' Shared check helper for the "ADM" table, used by importCheck for default values and by
    ''' registerDataChecklist for the common per-field check; it is set up by Proc_init in mainProc.
    ''' </summary>
    Dim listDataCheck As DataCheck_base = DataCheck_base.GetInstance("ADM")
    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        Dim tmpFilePath As String = String.Empty

        Dim sMode As String = Me("Mode")

        ' The stored name is the logged-in administrator's organisation ID plus ".csv", so each
        ' organisation keeps one file that every successful upload replaces; for organisation
        ' "A01" it is "A01.csv".
        Dim siZippedFilename As String = _dc_loginADM("sOrgaID") & ".csv"

        Dim siPATH As String = clsSettingXML._dcXMLValue(ConfigKeys.ADM_AutoImportPath)

        ' An empty setting falls back to ../upload/PersonnelData; otherwise the setting is taken
        ' relative to the parent folder. SaveUploadFile resolves the same path, so the temporary
        ' file and the target sit in the same folder.
        If siPATH = "" Then
            siPATH = "../upload/PersonnelData"
        Else
            siPATH = "../" & siPATH
        End If

        Dim sPath As String = System.Web.HttpContext.Current.Server.MapPath(siPATH)
        Dim newFilePath As String = sPath & "\" & siZippedFilename

        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        Me.HTMLFileName = "ADM_UploadCSV.html"

        ' Must run before the upload checks below, because importCheck and registerDataChecklist
        ' call listDataCheck.
        listDataCheck.Proc_init(dc_loginADM, dc_loginOGM, browserData)

        ' File.Delete does not throw when the file is absent, so the deletion message also appears
        ' when nothing was stored; only I/O or permission errors reach the Catch.
        If sMode = "D" Then
            Try
                System.IO.File.Delete(newFilePath)
                MakeHtml(sMode)
            Catch ex As Exception
                ' 削除失敗
                setReplace_Value("%msgstr%", "アップロードされているファイルの削除に失敗しました。")
            End Try
        Else
            ' SaveUploadFile fills tmpFilePath only on success; on failure it has already set the
            ' message and removed an empty file, so nothing more is done here.
            If SaveUploadFile(tmpFilePath) Then
                ' CheckUploadFile always writes the failure text into %msgstr%; on success
                ' MakeHtml overwrites it, so MakeHtml has to stay after the check.
                If CheckUploadFile(tmpFilePath) Then
                    clsLog.Debug("ファイル名変更")
                    clsLog.Debug("tmpFilePath = " & tmpFilePath)
                    clsLog.Debug("newFilePath = " & newFilePath)
                    ' File.Move fails when the destination exists, so the previous file is deleted
                    ' first; on a first upload the delete does nothing.
                    System.IO.File.Delete(newFilePath)
                    System.IO.File.Move(tmpFilePath, newFilePath)
                    MakeHtml(sMode)
                Else
                    ' The invalid temporary file is removed; a delete failure is only logged, so
                    ' the validation message set by CheckUploadFile is still what the page shows.
                    Try
                        clsLog.Debug("アップロードファイルの内容がおかしいため削除：" & tmpFilePath)
                        System.IO.File.Delete(tmpFilePath)
                        clsLog.Debug("削除成功")
                    Catch ex As Exception
                        clsLog.Debug(ex.Message)
                    End Try
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Any mode other than "D" is treated as an upload and gets the completion text.
    ''' </summary>
    Protected Sub MakeHtml(ByVal mode As String)

        If mode = "D" Then
            setReplace_Value("%msgstr%", "アップロードされているファイルを削除しました。")
        Else
            setReplace_Value("%msgstr%", "正常にアップロードが完了しました。")
        End If
    End Sub

    ''' <summary>
    ''' Saves the posted "userfile" as "tmp_&lt;guid&gt;_upload.csv", so the organisation's stored
    ''' file is not touched before validation. Returns True and sets sSavedFilePath only when the
    ''' saved file has a length above zero.
    ''' </summary>
    Private Function SaveUploadFile(ByRef sSavedFilePath As String) As Boolean
        Dim iRet As Boolean = False
        Dim lLen As Long

        Dim tmpsiPath As String = clsSettingXML._dcXMLValue(ConfigKeys.ADM_AutoImportPath)

        If tmpsiPath = "" Then
            tmpsiPath = "../upload/PersonnelData"
        Else
            tmpsiPath = "../" & tmpsiPath
        End If
        '---------------------------------------------------
        '　サーバ上のパスを取得
        '---------------------------------------------------
        Dim sServerPhysicalPath As String
        sServerPhysicalPath = System.Web.HttpContext.Current.Server.MapPath(tmpsiPath)

        '---------------------------------------------------
        '　保存フォルダが無ければ作成する
        '---------------------------------------------------
        Call createFolder(sServerPhysicalPath)

        '-----------------------------------------------------------------
        '   ファイル保存処理
        '-----------------------------------------------------------------
        Dim hpf As System.Web.HttpPostedFile = Request.Files("userfile")

        '------------------------------------------------------------------
        '　保存していないファイル名でアップロード
        '------------------------------------------------------------------
        Dim sFN As String = "tmp_" & Guid.NewGuid.ToString & "_upload.csv"
        Dim sSavePath As String = sServerPhysicalPath + "\" + sFN
        Call hpf.SaveAs(sSavePath)	' 保存ファイル名はフルパス
        clsLog.Debug("SaveUploadFile() sFN = " + sSavePath)

        '----------------------------------------------------------------------------
        '　ファイルサイズチェック
        '----------------------------------------------------------------------------
        Dim fI As New FileInfo(sSavePath)
        lLen = fI.Length
        ' A zero-length upload is deleted at once and sSavedFilePath is left unchanged, so
        ' mainProc stops after this call with the size message shown.
        If lLen <= 0 Then
            ' サイズ０
            System.IO.File.Delete(sSavePath)
            setReplace_Value("%msgstr%", "アップロードに失敗しました。<BR><BR>アップロードされたファイルのサイズが０です。")
        Else
            clsLog.Debug("SaveUploadFile() lLen = " & lLen)

            sSavedFilePath = sSavePath
            clsLog.Debug("SaveUploadFile() sSavedFilePath=[" & sSavedFilePath & "]")
            iRet = True
        End If

        Return iRet
    End Function

    ''' <summary>
    ''' アップロードされたファイルのフォーマットチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Private Function CheckUploadFile(ByRef uploadFilePath As String) As Boolean
        ' Returns True when the rows pass importCheck and then registerDataChecklist, or
        ' unconditionally when Import_ADMUploadNotCheckUploadFile is "ON"; the CSV is parsed in
        ' both cases.
        Dim bRet As Boolean = False

        Dim fileName As String = System.IO.Path.GetFileName(uploadFilePath)
        Dim dataDirPath As String = System.IO.Path.GetDirectoryName(uploadFilePath)

        Dim siAddHeader As String = ""

        ' The header setting is passed to the CSV parser only when configured; otherwise an empty
        ' string is passed.
        If clsSettingXML._dcXMLValue(ConfigKeys.Import_ADMUploadAddHeader) <> "" Then
            siAddHeader = clsSettingXML._dcXMLValue(ConfigKeys.Import_ADMUploadAddHeader)
        End If

        Dim listADM_check As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(fileName, dataDirPath + "\", "", siAddHeader)
        Dim sErrMsg As String = String.Empty

        If clsSettingXML._dcXMLValue(ConfigKeys.Import_ADMUploadNotCheckUploadFile).Equals("ON") Then
            bRet = True
        Else
            If importCheck("ADM", listADM_check, sErrMsg) Then

                For Each t As Dictionary(Of String, String) In listADM_check
                    ' A row with iCompetence "1" and an empty sEMail gets "Dummy", so the
                    ' required-field rule for competence 1 to 5 in registerDataChecklist does not
                    ' reject its email; {iCompetence:"1", sEMail:""} passes that column, while the
                    ' same row with "2" still fails with Err013.
                    If t.ContainsKey(ADM.iCompetence) AndAlso t.ContainsKey(ADM.sEMail) AndAlso t(ADM.iCompetence) = "1" AndAlso t(ADM.sEMail) = "" Then
                        t(ADM.sEMail) = "Dummy"
                    End If
                Next
                If registerDataChecklist(listADM_check, sErrMsg, DBConnection, cKey) Then
                    bRet = True
                End If
            End If

        End If

        ' Detail text is separated from the headline by two HTML breaks; when importCheck found no
        ' matching header column, errMsg stays empty and only the headline shows.
        If sErrMsg <> "" Then sErrMsg = "<BR><BR>" & sErrMsg

        setReplace_Value("%msgstr%", "アップロードに失敗しました。" & sErrMsg)

        Return bRet

    End Function


    ''' <summary>
    ''' Checks rows in file order and stops at the first row with any failing column, putting "N行目"
    ''' plus an HTML block per failing column into ErrMSG. Any exception, such as a row without an
    ''' iCompetence key reaching the sBusho case, ends in False with ErrMSG unchanged.
    ''' </summary>
    Private Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim bRet As Boolean = True

        Dim cImportLog As clsImportLog = clsImportLog.GetInstance
        Dim AppName As String = clsLog.GetAppName
        clsLog.Info("AppName:" & AppName)
        clsLog.Info("渡されたリスト内のデータのチェックを行います。")

        Try

            Dim sProcMsg As String = ""
            Dim sDataCheckLog As String = ""
            Dim cnt As Integer = 0
            Dim dataTable As New clsDataTable(ADM.tableName, DBConnection)

            Dim tmpData As New Dictionary(Of String, String)
            Dim i As Long = 0

            For Each t As Dictionary(Of String, String) In dbList
                ' cnt is the 1-based row number; it is used for the message and, as cnt - 1, to
                ' reach in dbList the same dictionary as t.
                cnt = cnt + 1
                sDataCheckLog = ""

                tmpData.Clear()

                For Each key As String In dataTable.GetTableKey()
                    If t.ContainsKey(key) Then
                        tmpData.Add(key, t(key))
                    End If
                Next
                ' The keys are copied because the salt insert and the sHiKanriID assignment change
                ' t (the same object as dbList(cnt - 1)) during the loop; enumerating t.Keys
                ' directly would throw after such a change.
                For Each k As String In New List(Of String)(t.Keys)
                    sProcMsg = ""

                    '-------------------------
                    sProcMsg = listDataCheck.checkDataCommon(t(k), k, dataTable)

                    '-------------------------
                    Select Case k
                        Case ADM.sOrgaID
                            ' 組織ID
                            ' 項目のチェックは無し
                        Case ADM.sSyainNo
                            ' 社員番号
                            checkSyainNo(t(k), sProcMsg)
                        ' A password column brings an empty salt entry when the row has none; an
                        ' empty password gets no further check.
                        Case ADM.sPassword
                            If Not dbList(cnt - 1).Keys.Contains(ADM.salt) Then
                                dbList(cnt - 1).Add(ADM.salt, "")
                            End If
                            '   パスワード
                            If t(k).Equals("") Then
                            Else
                                If checkPassword(t(k), sProcMsg, False) Then
                                End If
                            End If
                        Case ADM.sNameSei, ADM.sNameMei
                            checkName(t(k), sProcMsg)
                        Case ADM.iCompetence
                            If checkComptence(t(k), sProcMsg) Then
                            End If
                        Case ADM.iRecvAplyMail
                            checkReceveMail(t(k), sProcMsg)
                        ' sBusho and sEMail depend on the same row's competence. For 0 they must
                        ' be filled only when IPPAN_REQUIRED is "ON" (Err006); for 1 to 5 they
                        ' must always be filled (Err013); other values and an empty competence
                        ' skip the rule. The string is converted for comparison with the numeric
                        ' cases, so a non-numeric competence throws and ends the whole check
                        ' through the Catch.
                        Case ADM.sBusho, ADM.sEMail
                            '項目有りの場合 IF チェック
                            '　※　項目が空の時はチェックしない
                            If (t(ADM.iCompetence).Equals("")) Then
                            Else
                                Select Case t(ADM.iCompetence)
                                    Case 0
                                        If clsSettingXML._dcXMLValue(ConfigKeys.IPPAN_REQUIRED).Equals("ON") Then
                                            '一般ユーザーの時のチェック 空チェック
                                            If t(k).Equals("") Then
                                                sProcMsg = "%DataCheck_Msg_Err006%"
                                            End If
                                        End If
                                    Case 1, 2, 3, 4, 5
                                        If t(k).Equals("") Then
                                            sProcMsg = "%DataCheck_Msg_Err013%"
                                        End If
                                    Case Else
                                End Select
                            End If
                        Case ADM.sKanriID
                            ' With NOHIKANRIIDMODE "ON", sHiKanriID is set from sKanriID (added if
                            ' absent), and its own check at the sHiKanriID case is skipped;
                            ' sKanriID "A|B" is copied as "A|B".
                            If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                                dbList(cnt - 1)(ADM.sHiKanriID) = t(ADM.sKanriID)
                            End If
                            sProcMsg = check_KanriID(t(k), dbList(cnt - 1)(ADM.iCompetence))
                        Case ADM.sHiKanriID
                            If Not clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                                sProcMsg = check_KanriID(t(k), dbList(cnt - 1)(ADM.iCompetence))
                            End If
                    End Select

                    ' Each failing column adds a block to the row log: message with commas
                    ' converted for HTML, physical column name, logical name and HTML-encoded
                    ' value; the %...% title placeholders are left in the text as they are.
                    If Not sProcMsg.Equals("") Then
                        sDataCheckLog = sDataCheckLog & vbCrLf
                        sDataCheckLog = sDataCheckLog & gTab(0) & convertCommaToHtmlString(sProcMsg) & "<br/>" & vbCrLf
                        sDataCheckLog = sDataCheckLog & gTab(0) & "%DataCheck_str_ColumnTitle%" & k & "<br/>" & vbCrLf
                        sDataCheckLog = sDataCheckLog & gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & getLogicalName("ADM", k) & "<br/>" & vbCrLf
                        sDataCheckLog = sDataCheckLog & gTab(0) & "%DataCheck_str_ValueTitle%" & convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(t(k))) & "<br/>" & vbCrLf
                    End If
                Next

                ' Only the first failing row is reported: when rows 2 and 5 are bad, ErrMSG starts
                ' with "2行目" and row 5 is never examined.
                If sDataCheckLog.Length > 0 Then
                    ErrMSG = cnt.ToString & "行目" & sDataCheckLog
                    bRet = False
                    Exit For
                End If

            Next

        Catch ex As Exception
            bRet = False
        End Try

        Return bRet
    End Function
    ''' <summary>
    ''' Schema-level check. The list must be non-empty and the header must match at least one table
    ''' column. Each value present in a row is then checked against its column's type and MaxLength,
    ''' and missing non-nullable columns get defaults added in place. On row errors it returns False
    ''' with all failing rows joined into errMsg; when no header column matches, it returns False
    ''' with errMsg unchanged.
    ''' </summary>
    Public Function importCheck(tableName As String, ByRef lstDataTable As List(Of Dictionary(Of String, String)), ByRef errMsg As String) As Boolean
        Dim blnReturn As Boolean = True
        If lstDataTable.Count < 1 Then '後続の処理に影響する為、中断
            errMsg = "ヘッダーもしくはデータ行がありません。処理できません。"
            blnReturn = False
            Return blnReturn
        End If

        clsLog.Debug("DBスキーマのチェックをおこなう")
        Dim dataTable As clsDataTable = New clsDataTable(tableName, DBConnection)
        '最初にカラムの存在チェック
        clsLog.Debug("登録カラムの存在チェック")
        Dim blnContain As Boolean = False
        For Each columnString As String In dataTable.GetTableKey
            ' Only the first row's keys are examined, and one matching column is enough; a CSV
            ' whose only known column is sEMail passes this step.
            If lstDataTable(0).Keys.Contains(columnString) Then 'データテーブルのキーがデータの先頭行にひとつでも有ればOK 
                blnContain = True
                Exit For
            End If
        Next
        If Not blnContain Then
            blnReturn = False
            Return blnReturn
        End If

        Try
            Dim lstint16 As List(Of String) = New List(Of String)
            Dim lstlongstr As List(Of String) = New List(Of String)
            Dim lstNOTNULLstr As List(Of String) = New List(Of String)
            Dim lstcsvkey_NOTNULL As List(Of String) = New List(Of String)
            Dim errRows As List(Of String) = New List(Of String)

            Dim cntRow As Integer = 0
            'lstDataTableがそのままDataTableの役割
            For Each columnDic As Dictionary(Of String, String) In New List(Of Dictionary(Of String, String))(lstDataTable)
                cntRow = cntRow + 1
                lstint16 = New List(Of String)
                lstlongstr = New List(Of String)
                lstNOTNULLstr = New List(Of String)

                '   DBスキーマの情報
                '   全てなめる（DBのカラムとCSVの項目が同じか、それぞれのカラムから探す）
                For Each column As DataColumn In dataTable.TableValue.Columns
                    '   CSVの項目は、DBのカラムにあるか、、その逆も
                    If columnDic.Keys.Contains(column.ColumnName) Then
                        '   DBスキーマの型
                        '   　キャストできない型　ならエラー
                        Select Case column.DataType.ToString
                            Case "System.String"
                            Case "System.Int16"
                                ' Values that are not numeric or contain "." are rejected; the
                                ' others are range-checked as Double. "40000" gets the ±32000
                                ' message, "12.5" the numeric-item message, and "-5" passes.
                                ' IsNumeric("") is False, so an empty value in such a column is
                                ' also reported as non-numeric.
                                If Not IsNumeric(columnDic(column.ColumnName)) Or columnDic(column.ColumnName).Contains(".") Then
                                    lstint16.Add(column.ColumnName & "数値項目")
                                Else
                                    'Int16の上限値＝32767
                                    If CDbl(columnDic(column.ColumnName)) < -32768 Or CDbl(columnDic(column.ColumnName)) > 32767 Then
                                        lstint16.Add(column.ColumnName & "プラスマイナス32000以内の数値")
                                    End If
                                End If
                            Case "System.Int32"
                                ' Same rule for Int32 columns; "3000000000" is numeric without a
                                ' dot but exceeds Int32.MaxValue, so it gets the range message.
                                If Not IsNumeric(columnDic(column.ColumnName)) Or columnDic(column.ColumnName).Contains(".") Then
                                    lstint16.Add(column.ColumnName & "数値項目")
                                Else
                                    'Int32の上限値＝2147483647
                                    If CDbl(columnDic(column.ColumnName)) < -2147483648 Or CDbl(columnDic(column.ColumnName)) > Int32.MaxValue Then
                                        lstint16.Add(column.ColumnName & "プラスマイナス2147483647以内の数値")
                                    End If
                                End If
                            Case "System.DateTime"
                                ' Any text that IsDate accepts under the current culture passes;
                                ' everything else, including an empty value, gets the date-item
                                ' message.
                                If Not IsDate(columnDic(column.ColumnName)) Then
                                    lstint16.Add(column.ColumnName & "日付項目")
                                End If
                            Case "System.Decimal"
                                If Not IsNumeric(columnDic(column.ColumnName)) Or columnDic(column.ColumnName).Contains(".") Then
                                    lstint16.Add(column.ColumnName & "数値項目")
                                End If
                            Case Else
                                clsLog.Debug("DataType：Else")
                                clsLog.Debug("columnName : " & column.ColumnName)
                                clsLog.Debug("DataType : " & column.DataType.ToString)
                                clsLog.Debug("MaxLength : " & column.MaxLength)
                        End Select

                        '   DBスキーマの文字数
                        If column.MaxLength > 0 Then
                            '   超える文字はエラー
                            If columnDic(column.ColumnName).Length > column.MaxLength Then
                                lstlongstr.Add(column.ColumnName & column.MaxLength & "文字以下")
                            End If
                        End If

                        If columnDic(column.ColumnName).Equals("") Then '空欄であれば
                            If Not column.AllowDBNull Then
                                '項目漏れはエラーにはしない仕組みに変更
                                If Not lstcsvkey_NOTNULL.Contains(column.ColumnName) Then
                                    If (clsSettingXML._dcXMLValue(ConfigKeys.Import_ADMUploadNotCheckDBNull).Equals("ON")) Then 'DBNULLロジック一時無効時はデフォルト値を設定しない
                                    Else
                                    End If
                                End If
                            End If
                        End If
                    Else
                        '   DBにない項目が含まれている　＝　問題なし
                        If Not column.AllowDBNull Then
                            '空文字許容かつてもデフォルト値設定のある項目についてはデフォルト値
                            Dim defstr As String = listDataCheck.setDefaultValue(column.ColumnName)
                            If (Not defstr.Equals("")) Then
                                lstDataTable(cntRow - 1).Add(column.ColumnName, defstr)
                            ElseIf (clsSettingXML._dcXMLValue(ConfigKeys.Import_ADMUploadNotCheckDBNull).Equals("ON")) Then 'DBNULLロジック一時無効時はデフォルト値を設定しない
                                '項目漏れをchekしない場合は何もしない
                            End If
                        End If
                    End If
                Next

                '   リストのエラー理由がある数だけエラーがある
                If lstint16.Count + lstlongstr.Count + lstNOTNULLstr.Count > 0 Then
                    Dim errMes As String = ""
                    errMes = errMes & cntRow.ToString & "行目に正しくない値があります。" & vbCrLf
                    errMes = If(errMes, "")
                    If lstint16.Count > 0 Then
                        errMes = errMes & "型が異なっている項目" & vbCrLf
                        For Each str As String In lstint16
                            errMes = errMes & gTab(0) & str & vbCrLf
                        Next
                    End If
                    If lstlongstr.Count > 0 Then
                        errMes = errMes & "文字数オーバーの項目" & vbCrLf
                        For Each str As String In lstlongstr
                            errMes = errMes & gTab(0) & str & vbCrLf
                        Next
                    End If
                    If lstNOTNULLstr.Count > 0 Then
                        errMes = errMes & "空文字が許されない項目" & vbCrLf
                        For Each str As String In lstNOTNULLstr
                            errMes = errMes & gTab(0) & str & vbCrLf
                        Next
                    End If
                    errMes = errMes & "<BR>"
                    errRows.Add(errMes)
                End If
            Next

            If lstcsvkey_NOTNULL.Count > 0 Then
                errRows.Add("必須とされている項目行が存在しません。" & vbCrLf)
                For Each str As String In lstcsvkey_NOTNULL
                    errRows.Add(gTab(0) & str & vbCrLf)
                Next
            End If
            If errRows.Count > 0 Then
                ' The row messages are joined with line breaks into one text returned through
                ' errMsg.
                errMsg = String.Join(vbCrLf, errRows)
                blnReturn = False
            End If

        Catch ex As Exception
            ' Any exception during the row checks is logged with its detail and reported to the
            ' page only as a generic message.
            clsLog.Debug(ex.Message, ex)
            errMsg = "予期せぬエラーが発生しました。"
            blnReturn = False
        End Try
        Return blnReturn
    End Function

    Protected Overrides Function setBackFunction() As String
        Return "ButtonProc()"
    End Function
    ''' <summary>
    ''ユーザーID チェック
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    Private Function checkSyainNo(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        ' The length limit applies only when SYAINNO_LENGTH is set, comparing against the setting
        ' through implicit conversion. The character checks then run in order (tab, space, comma,
        ' half-width, file-name characters), and the first hit overwrites any length message; "AB
        ' CD" gives Err015. An empty value gets no message. The function always returns True, and
        ' the caller uses only errmsg.
        checkSyainNo = True

        '-------------------------------------
        ' '*** ユーザーＩＤの文字数が設定ファイルの設定数を超えていないかをチェック ***/

        If Not clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH).Equals("") Then
            If checkStr.Length > clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) Then
                errmsg = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) & "%DataCheck_Msg_Err107%"
            End If
        End If

        ' ユーザーＩＤ
        If checkStr.Equals("") Then
        Else
            If (isInStr_Tab(checkStr)) Then
                errmsg = "%DataCheck_Msg_Err133%"
            ElseIf (isInStr_Space(checkStr)) Then
                errmsg = "%DataCheck_Msg_Err015%"
            ElseIf (isInStr_Comma(checkStr) = True) Then
                errmsg = "%DataCheck_Msg_Err104%"
            ElseIf Not isString_Hankaku(checkStr) Then
                errmsg = "%DataCheck_Msg_Err016%"
            Else

                ' A value containing any character that Path.GetInvalidFileNameChars returns, such
                ' as "\" or ":" on Windows, gets Err105.
                Dim strIncludeInvalidChars() As Char = System.IO.Path.GetInvalidFileNameChars()
                If checkStr.IndexOfAny(strIncludeInvalidChars) > -1 Then
                    errmsg = "%DataCheck_Msg_Err105%"
                End If

            End If
        End If

    End Function

    ''' <summary>
    ''パスワードチェック
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    Private Function checkPassword(ByVal checkStr As String, ByRef errmsg As String, bLoginADMEditMyself As Boolean) As Boolean
        ' Empty passwords pass. Spaces give Err015 and non-half-width text gives Err016; otherwise
        ' the strength rule runs with the login organisation and administrator data, and
        ' bLoginADMEditMyself is False from registerDataChecklist. It always returns True.
        checkPassword = True

        If checkStr.Equals("") Then
        Else
            If (isInStr_Space(checkStr)) Then
                errmsg = "%DataCheck_Msg_Err015%"
            ElseIf Not isString_Hankaku(checkStr) Then
                errmsg = "%DataCheck_Msg_Err016%"
            Else
                isPasswordStrength(checkStr, dc_loginOGM, dc_loginADM, errmsg, bLoginADMEditMyself)
            End If
        End If

    End Function

    ''' <summary>
    ''氏名　Check
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    Private Function checkName(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        ' A name is required (Err006). Its length is limited only when NAMEMAXLEN is set; with
        ' "20", a 21-character name gets "20%DataCheck_Msg_Err107%".
        checkName = True

        '氏名　チェック
        ' （ｎ）（ｎ）
        ' （必須）
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            If Not clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN).Equals("") Then
                If checkStr.Length > clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) Then
                    errmsg = clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) & "%DataCheck_Msg_Err107%"
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''権限チェック
    ''' </summary>
    ''' <param name="checkInt"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    Private Function checkComptence(ByVal checkInt As String, ByRef errmsg As String) As Boolean
        ' The allowed values come from the logged-in administrator's competence via
        ' getOperatableCompList. Empty gives Err006. A non-numeric value or one not in the list
        ' gives Err018 followed by "[n:name]" for each allowed value, such as "[2:…][3:…]" for the
        ' list {2,3}. A numeric value with decimals passes IsNumeric but makes Integer.Parse
        ' throw, which ends registerDataChecklist with False.
        checkComptence = True

        '権限チェック
        '　（ｎ）
        '　（必須）
        '　　ログインした際の権限によって登録可能な権限が異なります。
        '　SuperAdmin：SuperAdmin,ContractAdmin,OperationAdmin,GroupAdmin
        '　ContractAdmin：ContractAdmin,OperationAdmin,GroupAdmin
        '　OperationAdmin：ContractAdmin,OperationAdmin,GroupAdmin
        '　GroupAdmin：GroupAdmin

        Dim operatbleCompList As List(Of Integer) = clsCommon.getOperatableCompList(CInt(dc_loginADM("iCompetence")))
        Dim bError As Boolean = False
        ' 権限　必須 半角数字
        If (checkInt.Equals("")) Then
            errmsg = "%DataCheck_Msg_Err006%"
            checkComptence = False
        Else
            If Not IsNumeric(checkInt) Then
                bError = True
            Else
                If Not operatbleCompList.Contains(Integer.Parse(checkInt)) Then bError = True

            End If
            If bError Then
                errmsg = "%DataCheck_Msg_Err018%"
                For Each iComp As Integer In operatbleCompList
                    errmsg = errmsg & "[" & iComp & ":" & clsCommon.getCompName(iComp) & "]"
                Next
                checkComptence = False
            End If
        End If

    End Function

    ''' <summary>
    ''イベント受信メールチェック
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="errmsg"></param>
    ''' <returns></returns>
    Private Function checkReceveMail(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        ' Only "0" and "1" pass; empty gives Err006 and other numbers give Err020. The string is
        ' converted for comparison with the numeric cases, so a non-numeric value throws into
        ' registerDataChecklist's Catch.
        checkReceveMail = True

        'アプリ連携の受信メール　null 0
        If (checkStr.Equals("")) Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            Select Case checkStr
                Case 0
                Case 1
                Case Else
                    errmsg = "%DataCheck_Msg_Err020%"
                    checkReceveMail = False
            End Select
        End If
    End Function

    ''' <summary>
    ''iCompetenceに値がある場合にはかならず部署コード・社員コードが含まれるかをチェック
    ''' </summary>
    ''' <param name="iComp"></param>
    ''' <param name="sSyainNo"></param>
    ''' <returns></returns>

    Private Function check_icomp(ByVal iComp As Integer, ByVal sSyainNo As String) As Boolean


        '今ログインしている管理者の情報
        '*** 利用できる管理者権限かどうかをチェック ***/
        Dim bOK As Boolean = False
        If dc_loginADM.Item(ADM.sSyainNo).ToUpper.Equals(sSyainNo.ToUpper) Then
            bOK = True
            Return bOK
        End If

        Try
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case 0
                    clsLog.Err("%DataCheck_Msg_Err012%")
                    Return bOK
                Case 1, 4
                    If iComp <> 0 And (iComp <> 1 Or iComp = 4) Then
                        clsLog.Err("%DataCheck_Msg_Err012%")
                        Return bOK
                    End If
                Case 2, 5
                    If iComp = 3 Then
                        clsLog.Err("%DataCheck_Msg_Err012%")
                        Return bOK
                    End If
                Case 3
            End Select
        Catch ex As Exception
            clsLog.Err("%DataCheck_Msg_Err012%")
            Return bOK
        End Try

        bOK = True
        Return bOK

        '-------------------------------
    End Function

    ''' <summary>
    ''管理者ID　チェック　（ｎ）
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="Competence"></param>
    ''' <returns></returns>
    Private Function check_KanriID(ByVal checkStr As String, ByVal Competence As String) As String
        ' Returns the message text, or "" when the value is acceptable. Empty gives Err006 and
        ' non-narrow characters give Err016. "|" is rejected only when IppanDisableMultiKanriID is
        ' "ON" and Competence is "0": "A|B" gets Err119 for competence "0" but passes for "1".
        check_KanriID = ""

        If checkStr.Equals("") Then
            check_KanriID = "%DataCheck_Msg_Err006%"
            '（必須）
        Else
            ' ―半角英数記号字（ｎ）（ｎ）
            If isString_NarrowOnly(checkStr) Then
                If clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID).Equals("ON") Then
                    If Competence = "0" Then '一般ユーザー
                        If checkStr.Contains("|") Then
                            check_KanriID = "%DataCheck_Msg_Err119%"
                        End If
                    Else

                    End If
                Else

                End If
            Else
                check_KanriID = "%DataCheck_Msg_Err016%"
            End If
        End If

        Return check_KanriID

    End Function

End Class
