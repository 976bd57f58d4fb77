Imports System.IO
Imports System.Web

''' <summary>
''' Page that takes one posted file from the form field "userfile" and stores it in the
''' upload/TempFile folder under a name built from decrypted browser values. In mode "D" it deletes
''' that stored file instead. It also holds row-validation helpers for ADM-table imports, which
''' report problems as %...% message placeholders or plain text.
''' </summary>
Public Class Edit_InputTempFileUpload
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Checker from DataCheck_base.GetInstance("ADM"). mainProc calls Proc_init on it before any
    ''' check runs. registerDataChecklist uses it for per-column checks, and importCheck uses it for
    ''' default values.
    ''' </summary>
    Dim listDataCheck As DataCheck_base = DataCheck_base.GetInstance("ADM")

    ''' <summary>
    ''' Builds the final file name first, then takes one of two paths. In delete mode it removes the
    ''' file and returns. Otherwise it rejects blocked extensions, saves to a GUID temp file, runs
    ''' the content check, replaces any earlier file with the same final name, and fills the
    ''' template values. Early exits set %msgstr% or leave it unset.
    ''' </summary>
    Public Overrides Sub mainProc()

        Dim tmpFilePath As String = String.Empty

        ' Read through the page's default indexer. Only "D" gets special handling; any other
        ' value, including an empty one, means upload.
        Dim sMode As String = Me("Mode")

        ' postFile.FileName is used on the next lines even in delete mode. A delete request must
        ' therefore also carry a "userfile" part, and that file name chooses which stored file is
        ' removed.
        Dim postFile As System.Web.HttpPostedFile = Request.Files("userfile")
        ' Example: decrypted values A, B and C with an uploaded "doc.pdf" give
        ' "Untreated_A_B_C.doc.pdf". Path.GetFileName drops any client-side directory part, so the
        ' name cannot leave the upload folder.
        Dim userFileName As String = "Untreated_" & cKey.DecryptString(browserData("Tmp_OrgaID"), "")
        userFileName = userFileName & "_" & cKey.DecryptString(browserData("Tmp_SyainNo"), "")
        userFileName = userFileName & "_" & cKey.DecryptString(browserData("Tmp_MeishiNo"), "")
        userFileName = userFileName & "." & Path.GetFileName(postFile.FileName)

        ' Same relative folder as in SaveUploadFile. The temp file and the final file share one
        ' directory, so the later File.Move is a rename in place.
        Dim baseDir As String = "../upload/TempFile"
        Dim uploadDir As String = HttpContext.Current.Server.MapPath(baseDir)
        Dim newFilePath As String = uploadDir & "\" & userFileName
        Dim tmpUploadFileName = ""
        ' Set before any early return, so every outcome renders the same template.
        HTMLFileName = "Edit_InputTempFileUpload.html"

        ' Gives the checker the login dictionaries and browser data before any validation method
        ' relies on it.
        listDataCheck.Proc_init(dc_loginADM, dc_loginOGM, browserData)

        ' 削除処理
        If sMode = "D" Then
            ' File.Delete does not throw when the file is absent, so deleting a missing upload
            ' still reports success. Only errors such as denied access reach the Catch and set the
            ' failure message.
            Try

                System.IO.File.Delete(newFilePath)

                'html作成
                MakeHtml(sMode)

            Catch ex As Exception
                setReplace_Value("%msgstr%", "アップロードされているファイルの削除に失敗しました。")
            End Try
            Return
        End If

        ' Trailing dots and spaces are trimmed before the extension is taken, because Windows
        ' drops them when saving. For example, "x.aspx. " is compared as ".aspx". The comparison
        ' is lower-case, and only the client-supplied name is examined.
        If {".aspx", ".ashx", ".asmx", ".asax", ".ascx", ".axd", ".svc", ".config", ".cshtml", ".vbhtml"}.Contains(Path.GetExtension(postFile.FileName.TrimEnd("."c, " "c)).ToLower) Then
            setReplace_Value("%msgstr%", "アップロードに失敗しました。<BR><BR>この種類のファイルはアップロードできません。")
            Return
        End If

        ' Returns the temp path and the client's file name through ByRef. False means the file had
        ' zero length; the message is already set and the temp file already removed.
        If False = SaveUploadFile(tmpFilePath, tmpUploadFileName) Then
            Return
        End If

        ' When the content check rejects the file, the temp file is deleted and the request ends
        ' without a %msgstr% value. A failed delete is only logged.
        If False = CheckUploadFile(tmpFilePath) Then
            ' アップロードファイルが不正
            Try
                clsLog.Debug("アップロードファイルの内容がおかしいため削除：" & tmpFilePath, Nothing)
                System.IO.File.Delete(tmpFilePath)
                clsLog.Debug("削除成功", Nothing)
            Catch ex As Exception
                clsLog.Debug(ex.Message, Nothing)
            End Try
            Return
        End If

        clsLog.Debug("ファイル名変更", Nothing)
        clsLog.Debug("tmpFilePath = " & tmpFilePath, Nothing)
        clsLog.Debug("newFilePath = " & newFilePath, Nothing)

        ' 再度アップロードされていた場合は削除してから名前を変える
        System.IO.File.Delete(newFilePath)
        ' File.Move throws if the destination exists, so the Delete just above clears a previous
        ' upload with the same final name first. That Delete is a no-op when nothing is there.
        System.IO.File.Move(tmpFilePath, newFilePath)

        ' %TEMPFILENAME% receives the file name exactly as the client sent it. %TEMPUPFILENAME%
        ' receives the stored name, which a later step needs to find the file in TempFile.
        setReplace_Value("%ONLOAD_CLOSE%", "true")
        setReplace_Value("%TEMPFILENAME%", tmpUploadFileName) ' 表示用
        setReplace_Value("%TEMPUPFILENAME%", Path.GetFileName(newFilePath)) ' 内部処理ファイル名

        'html作成
        MakeHtml(sMode)
    End Sub

    ''' <summary>
    ''' Sets only the success text. Mode "D" gets the deletion message and anything else gets the
    ''' upload-complete message. It is called only after a successful delete or move.
    ''' </summary>
    Protected Sub MakeHtml(mode As String)

        If mode = "D" Then
            'Upload削除
            setReplace_Value("%msgstr%", "アップロードされているファイルを削除しました。")
        Else
            ' 表示用メッセージ
            setReplace_Value("%msgstr%", "正常にアップロードが完了しました。")
        End If
    End Sub

    ''' <summary>
    ''' ファイルアップロードされたファイルを一時保存ディレクトリへ保存する
    ''' </summary>
    ''' <param name="sSavedFilePath">一時保存先のパス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveUploadFile(ByRef sSavedFilePath As String, ByRef sUpFileName As String) As Boolean
        ' Saves the posted bytes as "tmp_<guid>_upload.pdf" whatever the real file type, then
        ' rejects empty files. sUpFileName is assigned before the save, so it is set even on
        ' failure. sSavedFilePath is assigned only on success.
        Dim bResult As Boolean = False

        Dim baseDir As String = "../upload/TempFile"

        'アップロードされたファイルはHDD上に作成される

        Dim uploadDir As String = HttpContext.Current.Server.MapPath(baseDir)

        ' SaveAs needs the target directory to exist, so the folder is created before saving.
        Call clsCommon.createFolder(uploadDir)

        Dim postFile As System.Web.HttpPostedFile = Request.Files("userfile")
        sUpFileName = postFile.FileName

        ' A new GUID per request keeps concurrent uploads from overwriting each other's temp file
        ' before the rename.
        Dim tmpFileName As String = "tmp_" & System.Guid.NewGuid.ToString & "_upload.pdf"
        Dim tmpFilePath As String = uploadDir & "\" & tmpFileName
        postFile.SaveAs(tmpFilePath)

        clsLog.Debug("SaveUploadFile() sFN = " & tmpFilePath, Nothing)

        Dim fi As New System.IO.FileInfo(tmpFilePath)
        Dim lLen As Long = fi.Length()

        ' A form submitted with no file chosen yields a zero-length posted file and lands here.
        ' The temp file is deleted, the size-zero message is set, and the function returns False.
        If 0 >= lLen Then
            setReplace_Value("%msgstr%", "アップロードに失敗しました。<BR><BR>アップロードされたファイルのサイズが０です。")
            System.IO.File.Delete(tmpFilePath)
        Else

            clsLog.Debug("SaveUploadFile() lLen = " & CStr(lLen), Nothing)
            sSavedFilePath = tmpFilePath
            clsLog.Debug("SaveUploadFile() sSavedFilePath=[" & sSavedFilePath & "]", Nothing)
            bResult = True
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' アップロードされたファイルの内容をチェックする
    ''' </summary>
    ''' <param name="uploadFilePath">チェック対象のファイルパス</param>
    ''' <returns>チェックOK/NG</returns>
    ''' <remarks></remarks>
    Private Function CheckUploadFile(ByRef uploadFilePath As String) As Boolean

        ' The result starts True. mainProc deletes the temp file whenever this function returns
        ' False.
        Dim bResult As Boolean = True

        ' 処理なし

        Return bResult
    End Function

    ''' <summary>
    ''' Validates each row of dbList against the ADM table and stops at the first row with any
    ''' error. That row's HTML message block goes into ErrMSG. Any exception, such as a missing key
    ''' column, makes it return False with ErrMSG unchanged. Some fixes (salt, hidden manager ID)
    ''' are written back into dbList itself.
    ''' </summary>
    Private Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim registFlg As Boolean = True
        Dim cImportLog As clsImportLog = clsImportLog.GetInstance

        Dim appName As String = CStr(clsLog.GetAppName)
        clsLog.info("AppName:" & appName)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            Dim value As String = ""
            Dim MsgString As String = ""
            Dim lineCount As Integer = 0
            Dim table As New clsDataTable(ADM.tableName, DBConnection)
            Dim updateCheckKey As New Dictionary(Of String, String) ' Update時に検索条件に利用するキーを格納しておくための変数


            ' Each row is copied into a new dictionary. This lets the code add to or overwrite the
            ' matching dbList row without changing the dictionary whose Keys are being enumerated,
            ' which would throw InvalidOperationException.
            Dim dbl_list As New List(Of Dictionary(Of String, String))
            For Each srcRow In dbList
                dbl_list.Add(New Dictionary(Of String, String)(srcRow))
            Next
            Dim dbl_count As Long = 0
            ' データ行ループ
            For Each Row In dbl_list

                lineCount = lineCount + 1
                MsgString = ""

                ' Rebuilt for every row from the table's key columns. Row(key) throws
                ' KeyNotFoundException when a key column is absent, and the outer Catch turns that
                ' into False.
                updateCheckKey.Clear()

                For Each key In table.GetTableKey()
                    updateCheckKey.Add(key, Row(key))
                Next

                For Each key In Row.Keys
                    value = ""

                    ' テーブルカラム単位でのチェック
                    value = listDataCheck.checkDataCommon(Row(key), key, table)

                    ' 各カラム（統括毎)でのチェック

                    Select Case key
                        Case ADM.sOrgaID    ' 組織ID
                        Case ADM.sSyainNo   ' 社員No
                            Call checkSyainNo(Row(key), value)
                        Case ADM.sPassword  ' PW
                            ' Adds an empty salt column to the original row when it is missing, so
                            ' that row carries the column later.
                            If Not dbList(lineCount - 1).Keys.Contains(ADM.salt) Then
                                dbList(lineCount - 1).Add(ADM.salt, "")
                            End If
                            If Row(key).Equals("") Then
                            ElseIf Not checkPassword(Row(key), value, False) Then
                            End If
                        Case ADM.sNameSei, ADM.sNameMei ' 氏名
                            Call checkName(Row(key), value)
                        Case ADM.iCompetence    ' 権限
                            If Not checkComptence(Row(key), value) Then
                            End If
                        Case ADM.iRecvAplyMail  ' 申請メール区分
                            Call checkReceveMail(Row(key), value)
                        Case ADM.sBusho, ADM.sEMail ' 部署, 電子メール
                            ' Requirement depends on the row's competence. 0 requires the field
                            ' only when IPPAN_REQUIRED is "ON" (Err006), 1 to 5 always require it
                            ' (Err013), and an empty competence skips the check. Example:
                            ' competence "2" with an empty EMail gives Err013. A non-numeric
                            ' competence fails the string-to-number comparison and ends in the
                            ' Catch.
                            If Row(ADM.iCompetence).Equals("") Then
                            Else
                                Select Case Row(ADM.iCompetence)
                                    Case 0
                                        If clsSettingXML._dcXMLValue(ConfigKeys.IPPAN_REQUIRED).Equals("ON") Then
                                            If Row(key).Equals("") Then
                                                value = "%DataCheck_Msg_Err006%"
                                            End If
                                        End If
                                    Case 1, 2, 3, 4, 5
                                        If Row(key).Equals("") Then
                                            value = "%DataCheck_Msg_Err013%"
                                        End If
                                End Select
                            End If
                        Case ADM.sKanriID  ' 管理ID
                            ' In NOHIKANRIIDMODE the hidden manager ID in dbList is overwritten
                            ' with the manager ID, so the ADM.sHiKanriID case skips its own check.
                            ' value is replaced by check_KanriID's result even when that is empty,
                            ' which discards any common-check message.
                            If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                                dbList(lineCount - 1).Item(ADM.sHiKanriID) = Row(ADM.sKanriID)
                            End If
                            value = check_KanriID(Row(key), dbList(lineCount - 1).Item(ADM.iCompetence))
                        Case ADM.sHiKanriID  ' 非表示管理ID
                            If Not clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                                value = check_KanriID(Row(key), dbList(lineCount - 1).Item(ADM.iCompetence))
                            End If
                    End Select

                    ' Each failing column adds four lines: the message, the physical column name,
                    ' the logical name from getLogicalName, and the HTML-encoded value.
                    If Not value.Equals("") Then
                        MsgString = MsgString & vbCrLf
                        MsgString = MsgString & clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(value) & "<br/>" & vbCrLf
                        MsgString = MsgString & clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & "<br/>" & vbCrLf
                        MsgString = MsgString & clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("ADM", key) & "<br/>" & vbCrLf
                        MsgString = MsgString & clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(Row(key))) & "<br/>" & vbCrLf
                    End If
                Next
                ' Only the first failing row is reported. Later rows are not checked.
                If MsgString.Length > 0 Then
                    ErrMSG = MsgString
                    registFlg = False
                    Exit For
                End If

            Next
        Catch ex As Exception
            registFlg = False
        End Try
        Return registFlg
    End Function

    ''' <summary>
    ''' Checks the header against the table, requires every key column, then validates each row for
    ''' type, length and nulls. Defaults for missing non-null columns are added into lstDataTable.
    ''' Per-row messages are collected and returned joined in errMsg with False. An empty list
    ''' returns False at once.
    ''' </summary>
    Public Function importCheck(tableName As String, ByRef lstDataTable As List(Of Dictionary(Of String, String)), ByRef errMsg As String) As Boolean

        Dim importFlg As Boolean = True

        If lstDataTable.Count < 1 Then

            errMsg = "ヘッダーもしくはデータ行がありません。処理できません。"
            Return False
        End If

        'DataTable取得
        clsLog.Debug("DBスキーマのチェックをおこなう", Nothing)
        Dim table As New clsDataTable(tableName, DBConnection)

        clsLog.Debug("登録カラムの存在チェック", Nothing)
        '不在チェック
        Dim notExistColumns As New List(Of String)
        ' Only the first row's keys are treated as the header, so all rows are expected to share
        ' the same keys.
        For Each key In lstDataTable(0).Keys
            If Not table.GetColumns.Contains(key) Then
                notExistColumns.Add(key)
            End If
        Next
        If notExistColumns.Count > 0 Then
            Dim notExistError As String = getMessage("Kigawari_Upload_Msg_Error005", {String.Join(vbCrLf, notExistColumns)})
            errMsg = notExistError
            Return False
        End If

        Dim tmpFlg As Boolean = True
        ' tmpFlg stays True only while every table key column is in the header; once False it
        ' stays False. Example: keys {A, B} with a header holding only A gives False.
        For Each key In table.GetTableKey
            If lstDataTable(0).Keys.Contains(key) And tmpFlg = True Then
                tmpFlg = True
            Else
                tmpFlg = False
            End If
        Next

        If tmpFlg = False Then
            errMsg = "キー項目がありません。処理できません。"
            Return False
        End If

        Try
            Dim intTypeErrors As New List(Of String)
            Dim maxLegnthErrors As New List(Of String)
            Dim notAllowedNullErrors As New List(Of String)
            Dim notExistRequiredErrors As New List(Of String)
            Dim allErrorMsgs As New List(Of String)
            Dim lineCount As Integer = 0

            ' A new list over the same dictionaries. Defaults added through lstDataTable(lineCount
            ' - 1) land in the same dictionary as Row.
            For Each Row In New List(Of Dictionary(Of String, String))(lstDataTable)
                lineCount = lineCount + 1
                intTypeErrors = New List(Of String)
                maxLegnthErrors = New List(Of String)
                notAllowedNullErrors = New List(Of String)

                For Each clmmn As DataColumn In table.TableValue.Columns
                    If Row.Keys.Contains(clmmn.ColumnName) Then

                        ' 初期値はテーブル定義ファイルにて定義するべきと思われる？
                        ' デフォルト値的なの設定できる？
                        ' 空データなのにまちがったデフォルト値設定してしまうとマズそうでこわい。
                        ' 定義は入れても入れなくてもOKにして

                        ' バリデーション
                        Select Case clmmn.DataType.ToString
                            Case "System.String"
                            Case "System.Int16"
                                ' Rejects non-numeric or dotted values, then range-checks as
                                ' Int32. For example, "40000" is out of Int16 range. A value
                                ' IsNumeric accepts but Int32.Parse rejects, such as one with
                                ' separators, throws and ends the whole check in the Catch.
                                If Not IsNumeric(Row(clmmn.ColumnName)) Or (Row(clmmn.ColumnName).Contains(".")) Then
                                    intTypeErrors.Add(clmmn.ColumnName & "数値項目")
                                Else
                                    If (Int32.Parse(Row(clmmn.ColumnName)) < Int16.MinValue Or Int32.Parse(Row(clmmn.ColumnName)) > Int16.MaxValue) Then
                                        intTypeErrors.Add(clmmn.ColumnName & "プラスマイナス32000以内の数値")
                                    End If
                                End If
                            Case "System.Int32"
                                If Not IsNumeric(Row(clmmn.ColumnName)) Or Row(clmmn.ColumnName).Contains(".") Then
                                    intTypeErrors.Add(clmmn.ColumnName & "数値項目")
                                Else
                                    ' Parsed as Int64 so out-of-range values can be compared. For
                                    ' example, "2147483648" exceeds Int32.MaxValue and is
                                    ' reported.
                                    If (Int64.Parse(Row(clmmn.ColumnName)) < Int32.MinValue Or Int64.Parse(Row(clmmn.ColumnName)) > Int32.MaxValue) Then
                                        intTypeErrors.Add(clmmn.ColumnName & "プラスマイナス2147483647以内の数値")
                                    End If
                                End If
                            Case "System.DateTime"
                                If Not (IsDate(Row(clmmn.ColumnName))) Then
                                    intTypeErrors.Add(clmmn.ColumnName & "日付項目")
                                End If
                            Case "System.Decimal"
                                ' Decimal columns get only the numeric and no-dot test; no range
                                ' check.
                                If Not IsNumeric(Row(clmmn.ColumnName)) Or Row(clmmn.ColumnName).Contains(".") Then
                                    intTypeErrors.Add(clmmn.ColumnName & "数値項目")
                                End If
                            Case Else
                                '   未定義のタイプがある場合はログにクエリや内容を入れておく
                                clsLog.Debug("DataType：Else", Nothing)
                                clsLog.Debug("columnName : " & clmmn.ColumnName, Nothing)
                                clsLog.Debug("DataType : " & clmmn.DataType.ToString, Nothing)
                                clsLog.Debug("MaxLength : " & CStr(clmmn.MaxLength), Nothing)
                        End Select

                        '文字数チェック
                        If clmmn.MaxLength > 0 Then
                            If Row(clmmn.ColumnName).Length > clmmn.MaxLength Then
                                maxLegnthErrors.Add(clmmn.ColumnName & clmmn.MaxLength & "文字以下")
                            End If
                        End If

                        ' An empty value in a non-null column is reported per row, unless that
                        ' column was already recorded as missing from an earlier row.
                        If Row(clmmn.ColumnName).Equals("") Then
                            If Not clmmn.AllowDBNull Then
                                If Not notExistRequiredErrors.Contains(clmmn.ColumnName) Then
                                    notAllowedNullErrors.Add(clmmn.ColumnName)
                                End If
                            End If
                        End If
                    Else
                        ' 不在のカラムは入れてはいけない
                        ' setしたいデフォルト値があればDataTableへセットし、なければNoneとしてイレギュラーなデータパターンとして扱う
                        If Not clmmn.AllowDBNull Then
                            ' DBNull非許容の場合
                            Dim defaultVal = listDataCheck.setDefaultValue(clmmn.ColumnName)
                            If Not defaultVal.Equals("") Then
                                ' デフォルト値がない場合は「NULL不許可」エラーとする
                                lstDataTable(lineCount - 1).Add(clmmn.ColumnName, defaultVal)
                            Else
                                ' Accumulates across rows and is not reset, so it is reported once
                                ' after all rows rather than per line.
                                notExistRequiredErrors.Add(clmmn.ColumnName)
                            End If
                        End If
                    End If
                Next

                ' lineCount is the 1-based data row index used in the message. Per-row lists are
                ' reset at the top of each row.
                If intTypeErrors.Count + maxLegnthErrors.Count + notAllowedNullErrors.Count > 0 Then
                    Dim errMessage = ""
                    errMessage = errMessage & lineCount.ToString & "行目に正しくない値があります。" & vbCrLf
                    errMessage = errMessage & ""
                    If intTypeErrors.Count > 0 Then
                        errMessage = errMessage & "型が異なっている項目" & vbCrLf
                        For Each etr In intTypeErrors
                            errMessage = errMessage & clsCommon.gTab(0) & etr & vbCrLf
                        Next
                    End If
                    If maxLegnthErrors.Count > 0 Then
                        errMessage = errMessage & "文字数オーバーの項目" & vbCrLf
                        For Each etr In maxLegnthErrors
                            errMessage = errMessage & clsCommon.gTab(0) & etr & vbCrLf
                        Next
                    End If
                    If notAllowedNullErrors.Count > 0 Then
                        errMessage = errMessage & "空文字が許されない項目" & vbCrLf
                        For Each etr In notAllowedNullErrors
                            errMessage = errMessage & clsCommon.gTab(0) & etr & vbCrLf
                        Next
                    End If
                    allErrorMsgs.Add(errMessage)
                Else

                End If

            Next

            '登録カラム不在チェック
            If notExistRequiredErrors.Count > 0 Then
                ' The missing-required summary is appended after all per-row messages.
                allErrorMsgs.Add("必須とされている項目行が存在しません。" & vbCrLf)
                For Each etr In notExistRequiredErrors
                    allErrorMsgs.Add(clsCommon.gTab(0) & etr & vbCrLf)
                Next
            End If

            ' Any collected message means failure, with the messages joined by CRLF. The Catch
            ' below instead returns a generic message with False.
            If allErrorMsgs.Count > 0 Then
                errMsg = String.Join(vbCrLf, allErrorMsgs)
                Return False
            End If

        Catch ex As Exception
            clsLog.Debug(ex.Message, ex)
            errMsg = "予期せぬエラーが発生しました。"
            importFlg = False
        End Try
        Return importFlg
    End Function

    ''' <summary>
    ''' Supplies the base page with the script call text "ButtonProc()".
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return "ButtonProc()"
    End Function

    ''' <summary>
    ''' OGM内の社員番号チェック
    ''' 文字数制限　設定ファイルに項目有の場合チェック
    ''' 文字列基本チェック
    ''' スペースチェック
    ''' 空白チェック
    ''' カンマチェック
    ''' 半角チェック
    ''' ファイル名として利用できない文字列が入っていないか
    ''' </summary>
    ''' <param name="checkStr">チェック対象文字列</param>
    ''' <param name="errmsg">エラーメッセージ</param>
    ''' <returns></returns>
    Private Function checkSyainNo(checkStr As String, ByRef errmsg As String) As Boolean
        ' result is True on every path; the outcome travels only through errmsg. A length message
        ' (for example SYAINNO_LENGTH "8" on a 10-character value gives "8%DataCheck_Msg_Err107%")
        ' can be replaced by a later character-rule message, because that chain also assigns
        ' errmsg.
        Dim result As Boolean = True
        If Not clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH).Equals("") Then
            If checkStr.Length > clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) Then
                errmsg = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) & "%DataCheck_Msg_Err107%"
            End If
        End If

        If checkStr.Equals("") Then
            '必須ではないのでチェック終了
        ElseIf clsCommon.isInStr_Tab(checkStr) Then
            errmsg = "%DataCheck_Msg_Err133%"
        ElseIf clsCommon.isInStr_Space(checkStr) Then
            'スペースNG
            errmsg = "%DataCheck_Msg_Err015%"
        ElseIf clsCommon.isInStr_Comma(checkStr) Then
            'カンマNG
            errmsg = "%DataCheck_Msg_Err104%"
        ElseIf Not clsCommon.isString_Hankaku(checkStr) Then
            '文字列基本チェック(半角英数のみ)
            errmsg = "%DataCheck_Msg_Err016%"
        ElseIf Not checkStr.IndexOfAny(Path.GetInvalidFileNameChars) = -1 Then
            'ファイル名に利用できるか
            errmsg = "%DataCheck_Msg_Err105%"
        Else
            ' OK
        End If

        Return result
    End Function

    ''' <summary>
    ''' パスワードのチェック
    ''' ただしくない文字列が含まれていないか
    ''' スペースが入っていないか
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="errmsg">エラーメッセージ</param>
    ''' <returns></returns>
    Private Function checkPassword(checkStr As String, ByRef errmsg As String, ByVal bLoginADMEditMyself As Boolean) As Boolean
        ' An empty password is accepted. Otherwise spaces and non-single-byte characters are
        ' rejected, and the rest goes to isPasswordStrength, which writes errmsg itself.
        Dim result As Boolean = True

        If checkStr.Equals("") Then
            Return result
        ElseIf clsCommon.isInStr_Space(checkStr) Then
            errmsg = "%DataCheck_Msg_Err015%"
        ElseIf Not clsCommon.isString_Hankaku(checkStr) Then
            errmsg = "%DataCheck_Msg_Err016%"
        Else
            clsCommon.isPasswordStrength(checkStr, dc_loginOGM, dc_loginADM, errmsg, bLoginADMEditMyself, Nothing)
        End If

        Return result
    End Function

    ''' <summary>
    ''' 氏名チェック
    ''' 必須
    ''' 文字長チェック
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="errmsg">エラーメッセージ</param>
    ''' <returns></returns>
    Private Function checkName(checkStr As String, ByRef errmsg As String) As Boolean
        ' The name is required. When NAMEMAXLEN is set, longer values get
        ' "<limit>%DataCheck_Msg_Err107%".
        Dim result As Boolean = True
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        ElseIf Not clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN).Equals("") Then
            If checkStr.Length > clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) Then
                errmsg = clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) & "%DataCheck_Msg_Err107%"
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' 権限コードチェック
    ''' 必須
    ''' 数値かどうか
    ''' 操作者権限より上の権限になっていないか
    ''' </summary>
    ''' <param name="checkInt">チェック対象の文字列</param>
    ''' <param name="errmsg">エラーメッセージ</param>
    ''' <returns></returns>
    Private Function checkComptence(checkInt As String, ByRef errmsg As String) As Boolean
        ' The allowed codes come from the operator's own iCompetence. An empty value gives Err006.
        ' A non-numeric or disallowed code gives Err018 followed by the allowed list as
        ' "[code:name]" pairs, for example "[1:...][3:...]".
        Dim result As Boolean = True
        Dim Competences As List(Of Integer) = clsCommon.getOperatableCompList(CInt(dc_loginADM.Item("iCompetence")))

        Dim hisanaiflg As Boolean = False
        If checkInt.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
            result = False
        Else
            If Not IsNumeric(checkInt) Then
                hisanaiflg = True
            Else
                If Not Competences.Contains(Int32.Parse(checkInt)) Then
                    hisanaiflg = True
                End If
            End If

            If hisanaiflg = True Then
                errmsg = "%DataCheck_Msg_Err018%"
                For Each comp In Competences
                    errmsg = errmsg & "[" & comp & ":" & clsCommon.getCompName(comp) & "]"
                Next
                result = False
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' 申請メール区分チェック
    ''' 必須
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="errmsg">エラーメッセージ</param>
    ''' <returns></returns>
    Private Function checkReceveMail(checkStr As String, ByRef errmsg As String) As Boolean
        ' Only "0" or "1" pass. Empty gives Err006 and anything else gives Err020.
        Dim result As Boolean = True
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            Select Case checkStr
                Case "0"
                Case "1"
                Case Else
                    errmsg = "%DataCheck_Msg_Err020%"
                    result = False
            End Select
        End If

        Return result
    End Function

    ''' <summary>
    ''' 操作者の権限で対象の権限を操作できるかチェックする
    ''' </summary>
    ''' <param name="iComp">対象の権限</param>
    ''' <param name="sSyainNo">対象の社員No</param>
    ''' <returns></returns>
    Private Function check_icomp(iComp As Integer, sSyainNo As String) As Boolean

        ' Editing one's own record (case-insensitive employee number match) always passes.
        ' Otherwise the operator's competence decides, and a parse failure returns False.
        Dim result As Boolean = False

        '自分のデータを触ろうとしている場合にはOKを返す
        If dc_loginADM.Item(ADM.sSyainNo).ToUpper().Equals(sSyainNo.ToUpper()) Then
            Return True
        End If

        Try
            ' 自分以外の権限を触ろうとしている場合にはチェック
            Select Case Int32.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case 0 '0:システム管理者
                    clsLog.Err("%DataCheck_Msg_Err012%", Nothing)
                    Return False
                Case 1, 4 '1:操作者, 4:閲覧操作者
                    ' Because Not binds looser than =, this reads (iComp <> 0) And (iComp <> 1 Or
                    ' iComp = 4). Only 0 and 1 pass; for example, iComp 4 is rejected.
                    If Not iComp = 0 And (Not iComp = 1 Or iComp = 4) Then
                        clsLog.Err("%DataCheck_Msg_Err012%", Nothing)
                        Return False
                    End If
                Case 2, 5 '2:管理者, 5:閲覧管理者
                    If iComp = 3 Then
                        clsLog.Err("%DataCheck_Msg_Err012%", Nothing)
                        Return False
                    End If
                Case 3 '3:一般
                Case Else
                    'nop
            End Select
        Catch ex As Exception
            clsLog.Err("%DataCheck_Msg_Err012%", Nothing)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 管理IDのチェック
    ''' 必須
    ''' 英数記号半角
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="Competence">権限</param>
    ''' <returns></returns>
    Private Function check_KanriID(checkStr As String, Competence As String) As String

        ' Returns an empty string when the value passes, otherwise a message key. Empty gives
        ' Err006 and a non-narrow value gives Err016. With IppanDisableMultiKanriID "ON",
        ' competence "0" may not contain "|" (Err119).
        Dim checkResult As String = ""
        If checkStr.Equals("") Then
            checkResult = "%DataCheck_Msg_Err006%"
        ElseIf Not clsCommon.isString_NarrowOnly(checkStr) Then
            '文字列基本チェック
            checkResult = "%DataCheck_Msg_Err016%"
        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID).Equals("ON") Then
            If Competence = "0" Then
                If checkStr.Contains("|") Then
                    checkResult = "%DataCheck_Msg_Err119%"
                End If
            End If
        End If
        Return checkResult
    End Function

End Class
