' Accepts a CSV posted in the userfile field and stores it as the organization's upload file once
' it passes checks. mainProc applies the same competence rules as the menu and initializes the ADM
' data checker. It then calls SaveUploadFile to write a GUID-named temporary copy and
' CheckUploadFile to parse it and validate it. Validation runs importCheck against the ADM schema
' and then the checker's row validation. On success the temporary file replaces any existing
' organization file; each failing step leaves its message in the %msgstr% placeholder.
Imports System.Web

Public Class Kigawari_Upload
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Created in the constructor and initialized in mainProc with the login data before
    ''' CheckUploadFile and importCheck use it. CheckUploadFile uses it for row validation and
    ''' importCheck for default values.
    ''' </summary>
    Dim listDataCheck As DataCheck_base

    Sub New()
        listDataCheck = DataCheck_base.GetInstance("ADM")
    End Sub

    Public Overrides Sub mainProc()
        Dim uploadFilePath As String = String.Empty
        clsLog.Debug("mainProc start")

        HTMLFileName = "Kigawari_Upload.html"

        If isMobile() Then
            mobileError()
        Else
            Dim notCompetence As Boolean = False
            Try
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case Consts.CompetenceCode.バックアップ_リストア
                        notCompetence = True
                    Case Consts.CompetenceCode.PICアップロード
                        notCompetence = True
                    Case Consts.CompetenceCode.PIC編集_デバイス設定, Consts.CompetenceCode.売上情報ダウンロード
                        If Not dc_loginOGM(OGM.iKigawariFlg).Equals("1") Then
                            notCompetence = True
                        End If
                    Case Consts.CompetenceCode.全体設定
                        notCompetence = True
                End Select
            Catch ex As Exception
                notCompetence = True
            End Try

            If notCompetence Then
                notCompetenceError()
            End If

            'DataCheck初期化
            listDataCheck.Proc_init(dc_loginADM, dc_loginOGM, browserData)

            ' SaveUploadFile returns the temporary path through its ByRef argument. When it
            ' returns False, it has already deleted the file and set %msgstr%, so nothing more
            ' happens here.
            If SaveUploadFile(uploadFilePath) Then
                If CheckUploadFile(uploadFilePath) Then
                    Dim fileName As String = _dc_loginADM("sOrgaID") & ".csv"

                    Dim dirPath As String = HttpContext.Current.Server.MapPath("../upload")
                    Dim filePath As String = dirPath & "\" & fileName

                    clsLog.Debug("mainProc() ファイル名変更")
                    clsLog.Debug("mainProc() tmpFilePath = " & uploadFilePath)
                    clsLog.Debug("mainProc() newFilePath = " & filePath)

                    ' File.Delete does nothing when the target is missing, so a first upload works
                    ' too. File.Move would throw if a file with the target name were still
                    ' present.
                    IO.File.Delete(filePath)
                    IO.File.Move(uploadFilePath, filePath)

                    MakeHtml()
                Else
                    ' The rejected temporary file is removed. Any error text has already been
                    ' placed in %msgstr% by CheckUploadFile.
                    IO.File.Delete(uploadFilePath)
                End If
            End If

            clsLog.Debug("mainProc end")
        End If
    End Sub

    Protected Sub MakeHtml()
        clsLog.Debug("MakeHtml start")

        ' Reached only after the move, so the success token appears only when the file has been
        ' stored.
        setReplace_Value("%msgstr%", "%Kigawari_Upload_Msg_Success%")

        clsLog.Debug("MakeHtml end")
    End Sub


    ''' <summary>
    ''' アップロードされたファイルを保存する。
    ''' </summary>
    ''' <param name="sSavedFilePath">保存したファイルパス</param>
    Private Function SaveUploadFile(ByRef sSavedFilePath As String) As Boolean
        Dim bRet As Boolean = False

        'ファイルを一旦保存する（フォルダが無かったら作る）
        Dim strDirPath As String = ""
        Dim lLen As Long
        Dim lMax As Long
        strDirPath = HttpContext.Current.Server.MapPath("../upload")
        clsCommon.createFolder(strDirPath)

        Dim objFile As HttpPostedFile
        Dim strFN As String
        Dim filePath As String
        objFile = Request.Files("userfile")
        ' A new GUID per request gives each upload its own temporary name. The file is renamed to
        ' the organization's name only after all checks pass.
        strFN = "tmp_" & Guid.NewGuid.ToString & "_upload.csv"

        filePath = strDirPath & "\" & strFN
        ' The file is on disk before any size check, so each rejection branch below must delete it
        ' before returning.
        objFile.SaveAs(filePath)
        clsLog.Debug("SaveUploadFile() sFN = " & filePath)

        'サイズチェック
        Dim fileInfo As New IO.FileInfo(filePath)
        lLen = fileInfo.Length

        ' An empty upload (length 0) is refused with the Error001 token.
        If lLen <= 0 Then
            setReplace_Value("%msgstr%", "%Kigawari_Upload_Msg_Error001%")
            IO.File.Delete(filePath)
            Return False
        End If

        clsLog.Debug("SaveUploadFile() lLen = " & lLen)
        '今回は１０ＭＢに制限
        lMax = 1024 * 1024 * 10
        clsLog.Debug("SaveUploadFile() lMax = " & lMax)
        If lLen > lMax Then
            setReplace_Value("%msgstr%", "%Kigawari_Upload_Msg_Error002%")
            IO.File.Delete(filePath)
            Return False
        End If

        ' The ByRef path is set only on success, so the caller's variable stays empty whenever
        ' False is returned.
        sSavedFilePath = filePath
        clsLog.Debug("SaveUploadFile() sSavedFilePath=[" & sSavedFilePath & "]")

        bRet = True

        Return bRet
    End Function


    ''' <summary>
    ''' アップロードされたファイルの内容をチェックする。
    ''' </summary>
    ''' <param name="uploadFilePath">チェック対象のファイルパス</param>
    Private Function CheckUploadFile(ByRef uploadFilePath As String) As Boolean

        Dim bRet As Boolean = False

        'チェック対象のCSVデータを抽出する。
        Dim filename As String = IO.Path.GetFileName(uploadFilePath)
        Dim filedir As String = IO.Path.GetDirectoryName(uploadFilePath)

        ' The path is split into name and directory, with a trailing backslash added, for the CSV
        ' reader. Each row comes back as a dictionary whose keys importCheck treats as column
        ' names.
        Dim lstDataTable As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(filename, filedir & "\", "", "")

        ' The row dictionaries are the same objects that importCheck fills with default values.
        ' registerDataChecklist therefore sees those defaults, and it runs only after importCheck
        ' returns True.
        Dim errMsg As String = String.Empty

        '項目チェック （ヘッダとシステムが使用する項目が一致するかチェック）
        If importCheck("ADM", lstDataTable, errMsg) Then
            'データチェック
            If listDataCheck.registerDataChecklist(lstDataTable, errMsg, DBConnection, cKey) Then
                '登録の場合
                bRet = True
            End If
        End If

        ' Error text from either check is appended after the generic Error003 token. A failure
        ' that leaves errMsg empty does not touch %msgstr%.
        If errMsg <> "" Then
            setReplace_Value("%msgstr%", "%Kigawari_Upload_Msg_Error003%" & vbCrLf & vbCrLf & errMsg)
        End If

        Return bRet
    End Function


    ''' <summary>
    ''' CSVの項目チェック
    ''' </summary>
    ''' <param name="tableName">対象テーブル</param>
    ''' <param name="lstDataTable">チェック対象リスト</param>
    ''' <param name="errMsg">エラーメッセージ等格納用</param>
    Function importCheck(tableName As String, ByRef lstDataTable As List(Of Dictionary(Of String, String)), ByRef errMsg As String) As Boolean
        ' Checks run in this order: empty list, unknown headers, key headers, then per-row type,
        ' length and required checks. The first three return at once. The row checks gather every
        ' problem before failing.
        Dim bRetFLG As Boolean = True

        If lstDataTable.Count < 1 Then
            errMsg = "%Kigawari_Upload_Msg_Error004%"
            Return False
        End If

        clsLog.Debug("DBスキーマのチェックをおこなう")
        'DBテーブル情報取得
        Dim dtTable As New clsDataTable(tableName, DBConnection)


        'CSVの項目の内、登録対象でないカラムがあればエラーとする。
        clsLog.Debug("登録カラムの存在チェック")
        Dim lstNotContainsColumns As New List(Of String)
        ' Only the first row's keys are used as the header set. Every header absent from the ADM
        ' columns is listed, one per line, in the Error005 message.
        For Each val As String In lstDataTable(0).Keys
            If Not dtTable.GetColumns.Contains(val) Then
                lstNotContainsColumns.Add(val)
            End If
        Next

        If lstNotContainsColumns.Count > 0 Then
            Dim msg As String = getMessage("Kigawari_Upload_Msg_Error005", String.Join(vbCrLf, lstNotContainsColumns))
            errMsg = msg
            Return False
        End If


        '主キーの項目がすべて項目に存在するかのチェック
        Dim bTableKey As Boolean = True
        ' bTableKey ends True only if every key column is among the headers. Once one is missing,
        ' the And keeps it False for the rest of the loop.
        For Each strTmp As String In dtTable.GetTableKey
            If lstDataTable(0).Keys.Contains(strTmp) And bTableKey Then
                bTableKey = True
            Else
                bTableKey = False
            End If
        Next

        If Not bTableKey Then
            Return False
        End If

        '入力必須チェック
        'データのチェック（型チェック系）
        Try
            Dim lstDataChk As New List(Of String)
            Dim lstDataIns As New List(Of String)
            Dim lstDataNoRequired As New List(Of String)
            Dim lstNotExistData As New List(Of String)
            Dim Cols As New List(Of String)

            'エラーメッセージ用に行数
            Dim lineNum As Integer = 0

            ' lineNum is 1-based for messages. It also indexes lstDataTable, so
            ' lstDataTable(lineNum - 1) is the same dictionary as line.
            For Each line As Dictionary(Of String, String) In New List(Of Dictionary(Of String, String))(lstDataTable)
                lineNum = lineNum + 1
                clsLog.Debug(lineNum & "行目")
                ' The three per-row lists are reset for each row. lstNotExistData spans all rows
                ' and is reported once after the loop.
                lstDataChk = New List(Of String)
                lstDataIns = New List(Of String)
                lstDataNoRequired = New List(Of String)

                '取得したテーブル構造(DBスキーマ)にそってループ
                For Each col As DataColumn In dtTable.tableValue.Columns
                    If (line.Keys.Contains(col.ColumnName)) Then
                        clsLog.Debug("型チェック")

                        'CSVから取得したデータとテーブル構造の型が異なるデータはエラーとする。
                        clsLog.Debug("項目：" & col.ColumnName)
                        clsLog.Debug("値 : " & line.Item(col.ColumnName))
                        clsLog.Debug("DataType : " & col.DataType.ToString)
                        ' The switch is on the .NET type name of each schema column. String
                        ' columns get no type check, and types not listed are only logged.
                        Select Case col.DataType.ToString
                            Case "System.String"
                            Case "System.Int16"
                                ' Numeric text containing a period is rejected. For example, "1.0"
                                ' gets Error006, while "40000" passes IsNumeric but is above 32767
                                ' and gets Error008.
                                If Not IsNumeric(line.Item(col.ColumnName)) Or line.Item(col.ColumnName).Contains(".") Then
                                    lstDataChk.Add(col.ColumnName & "%Kigawari_Upload_Msg_Error006%")
                                Else
                                    If Double.Parse(line.Item(col.ColumnName)) < -32768 Or Double.Parse(line.Item(col.ColumnName)) > 32767 Then
                                        lstDataChk.Add(col.ColumnName & "%Kigawari_Upload_Msg_Error008%")
                                    End If
                                End If
                            Case "System.Int32"
                                If Not IsNumeric(line.Item(col.ColumnName)) Or line.Item(col.ColumnName).Contains(".") Then
                                    lstDataChk.Add(col.ColumnName & "%Kigawari_Upload_Msg_Error006%")
                                Else
                                    If Double.Parse(line.Item(col.ColumnName)) < -2147483648 Or Double.Parse(line.Item(col.ColumnName)) > 2147483647 Then
                                        lstDataChk.Add(col.ColumnName & "%Kigawari_Upload_Msg_Error009%")
                                    End If
                                End If

                            Case "System.DateTime"
                                If Not IsDate(line.Item(col.ColumnName)) Then
                                    lstDataChk.Add(col.ColumnName & "%Kigawari_Upload_Msg_Error007%")
                                End If
                            Case "System.Decimal"
                                If Not IsNumeric(line.Item(col.ColumnName)) Or line.Item(col.ColumnName).Contains(".") Then
                                    lstDataChk.Add(col.ColumnName & "%Kigawari_Upload_Msg_Error006%")
                                End If
                            Case Else
                                clsLog.Debug("DataType：Else")
                                clsLog.Debug("columnName : " & col.ColumnName)
                                clsLog.Debug("DataType : " & col.DataType.ToString)
                                clsLog.Debug("MaxLength : " & col.MaxLength)
                        End Select

                        'CSVのデータ文字数チェック
                        'テーブル構造から取得した最大文字数よりCSVの文字列が長い場合エラーとする
                        If col.MaxLength > 0 Then
                            ' DataColumn.MaxLength is -1 when there is no limit, which the > 0
                            ' test skips. An overlong value is reported as column name, limit and
                            ' the Error010 token.
                            If line.Item(col.ColumnName).Length > col.MaxLength Then
                                lstDataIns.Add(col.ColumnName & col.MaxLength & "%Kigawari_Upload_Msg_Error010%")
                            End If
                        End If


                        '入力必須チェック
                        If line.Item(col.ColumnName).Equals("") Then
                            '項目がからの場合は必須項目かをチェックする。
                            If Not col.AllowDBNull Then
                                '必須項目（Not AllowDBNull = True）
                                If Not lstNotExistData.Contains(col.ColumnName) Then
                                    ' An empty value in a non-nullable column is a per-row error,
                                    ' unless that column name was already recorded as absent.
                                    lstDataNoRequired.Add(col.ColumnName)
                                End If
                            End If
                        End If
                    Else
                        '該当項目が無い場合
                        If Not col.AllowDBNull Then
                            ' When a non-nullable column is missing from a row, a non-empty
                            ' default from the ADM checker is added to that row. Otherwise the
                            ' column name is kept for the summary after the loop.
                            Dim defVal As String = listDataCheck.setDefaultValue(col.ColumnName)
                            If Not defVal.Equals("") Then
                                lstDataTable(lineNum - 1).Add(col.ColumnName, defVal)
                            Else
                                '必須項目（Not AllowDBNull = True）
                                '項目が空の場合エラーとする。
                                lstNotExistData.Add(col.ColumnName)
                            End If
                        End If
                    End If
                Next

                ' Each row with problems adds one block: the line number with Error011, then each
                ' non-empty group under its heading token. Items within a group are indented with
                ' clsCommon.gTab(0).
                If (lstDataChk.Count + lstDataIns.Count + lstDataNoRequired.Count) > 0 Then
                    Dim strTmp As String = ""
                    strTmp &= lineNum.ToString & "%Kigawari_Upload_Msg_Error011%" & vbCrLf
                    strTmp &= ""

                    If lstDataChk.Count > 0 Then
                        strTmp &= "%Kigawari_Upload_Msg_Error012%" & vbCrLf
                        For Each val As String In lstDataChk
                            strTmp &= clsCommon.gTab(0) & val & vbCrLf
                        Next
                    End If

                    If lstDataIns.Count > 0 Then
                        strTmp &= "%Kigawari_Upload_Msg_Error013%" & vbCrLf
                        For Each val As String In lstDataIns
                            strTmp &= clsCommon.gTab(0) & val & vbCrLf
                        Next
                    End If

                    If lstDataNoRequired.Count > 0 Then
                        strTmp &= "%Kigawari_Upload_Msg_Error014%" & vbCrLf
                        For Each val As String In lstDataNoRequired
                            strTmp &= clsCommon.gTab(0) & val & vbCrLf
                        Next
                    End If

                    Cols.Add(strTmp)
                End If
            Next

            If lstNotExistData.Count > 0 Then
                Cols.Add("%Kigawari_Upload_Msg_Error015%" & vbCrLf)
                For Each val As String In lstNotExistData
                    Cols.Add(clsCommon.gTab(0) & val & vbCrLf)
                Next
            End If


            ' Blocks are joined with line breaks. errMsg is set only when Cols has entries, so a
            ' clean pass leaves the caller's errMsg as it was.
            If Cols.Count > 0 Then
                errMsg = String.Join(vbCrLf, Cols.ToArray)
                bRetFLG = False
            End If

        Catch ex As Exception
            ' Any exception in the row checks discards the collected details. The single Error016
            ' token is reported instead.
            clsLog.Debug(ex.Message, ex)
            errMsg = "%Kigawari_Upload_Msg_Error016%"
            bRetFLG = False
        End Try

        Return bRetFLG

    End Function

    Protected Overrides Function setBackFunction() As String
        Return "ButtonProc()"
    End Function

End Class
