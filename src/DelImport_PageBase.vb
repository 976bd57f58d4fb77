Imports System.IO

Public MustInherit Class DelImport_PageBase : Inherits Result_PageBase

    ''' <summary>
    ''' Holds the bare name of the uploaded work CSV. The background job's log (name &amp; ".log")
    ''' and error CSV (name &amp; "err.csv") in the work folder are named after it, and it comes
    ''' back from the page as fileName on each refresh.
    ''' </summary>
    Protected sFILENAME As String = String.Empty
    Protected TIME As String = String.Empty
    ''' <summary>
    ''' Kept as the text "True" or "False" because it is written straight into the page through
    ''' %isEnd%. Only the exact value "True" suppresses the progress percentage.
    ''' </summary>
    Protected isEnd As String = String.Empty
    Protected ErrCSVLink As String = String.Empty

    ''' <summary>
    ''' Set by ImportEndCheck from the fourth field of the last log record. Only the part before the
    ''' first "." is shown, so "42.5" becomes "42%".
    ''' </summary>
    Protected progress As String = String.Empty
    Protected errBackPage As String = "MenuOrderSystem.aspx"

    Protected Sub New()
    End Sub

    Public Sub setErrBackPage(page As String)
        errBackPage = page
    End Sub

    Public Overrides Sub mainProc()
        setMSG("%DelImport_PageBase_Msg_Info001%")
        Try

            setBackURL()
            result_initProc()

            setTableName()
            setRefreshTime()
            setImportFileName()
            HTMLFileName = "DelImport_Result.html"

            ' Any value other than "true" takes the start path below. A refresh carries StartTime
            ' and fileName back so polling can continue on the same job.
            If Me("isSecond").Equals("true") Then
                '回2以降動作中の処理継続
                TIME = Me("StartTime")
                setReplace_Value("%TIME%", TIME)
                sFILENAME = Me("fileName")
                ' Path.GetFileName drops directory parts, so a name that differs from its own
                ' file-name part (for example "..\x.csv") is rejected before it is joined onto the
                ' work folder path.
                If Not sFILENAME.Equals(Path.GetFileName(sFILENAME)) Then
                    Throw New ArgumentException("fileName")
                End If

                '制御用処理（ステータスの取得）
                'ステータスの中に終了のステータスフラグがある場合、その旨表示と動作中制御用フラグの制御を行う。
                Select Case ImportEndCheck()
                    ' ImportEndCheck also sets the message and progress from the log as a side
                    ' effect. Status 0 means still running, so the page keeps refreshing.
                    Case 0
                        '動作中
                        isEnd = "False"
                    ' Status 1 is a normal end. completeProc runs here so derived pages can add
                    ' their own finish, and an error CSV written by the job gets a download link.
                    Case 1
                        '終了
                        isEnd = "True"
                        completeProc()
                        setReplace_Value("%HelpMessage%", "%DelImport_PageBase_Msg_Info004%")
                        Dim filepath As String = System.Web.HttpContext.Current.Server.MapPath("../") & "work\"
                        Dim csvFilename As String = sFILENAME & "err.csv"
                        clsLog.Debug("エラーCSV存在チェック")

                        ' The error CSV path is the parent of the application folder plus "work\"
                        ' and sFILENAME & "err.csv". For example, "A_x_delimport.csv" gives
                        ' "A_x_delimport.csverr.csv".
                        Dim isFile As Boolean = File.Exists(filepath & csvFilename)
                        clsLog.Debug("filepath & csvFilename : " & filepath & csvFilename)
                        clsLog.Debug("isFile : " & isFile)
                        If isFile Then
                            '存在した場合
                            Dim csvData As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(csvFilename, filepath, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR))
                            clsLog.Debug("エラーcsv行数 : " & csvData.Count)
                            ' An error CSV that exists but reads as zero rows sends the user to
                            ' the error page, with errBackPage as the return target.
                            If csvData.Count < 1 Then
                                Response.Redirect(clsWebCommon.SendErrPage(filepath & csvFilename & "%DelImport_PageBase_Msg_Error001%", errBackPage))
                            End If
                            '取込エラー一覧表リンク表示
                            Dim BaseURL As String = getDownLoadBaseURL()
                            Dim hrefCSV As String = BaseURL & "work/"
                            ' Both the link and its text are HTML-encoded, because the file name
                            ' came from the request.
                            ErrCSVLink = "<A HREF=""" & System.Web.HttpUtility.HtmlEncode(hrefCSV & csvFilename) & """>" & System.Web.HttpUtility.HtmlEncode(csvFilename) & "</A>" & vbCrLf
                        End If
                    ' Status 2 is a forced end. It shows the finished state without calling
                    ' completeProc or looking for an error CSV.
                    Case 2
                        '終了
                        isEnd = "True"
                        setReplace_Value("%HelpMessage%", "%DelImport_PageBase_Msg_Info004%")
                        Exit Select
                    ' Any other status leaves isEnd empty. The page is then treated as not ended,
                    ' and a percentage is still computed.
                    Case Else
                        setReplace_Value("%HelpMessage%", "")
                        Exit Select
                End Select


            Else

                ' checkFile and the parameterless Start_Shell are supplied by the derived page.
                ' When the file is refused, isEnd becomes "True" so no polling starts.
                If checkFile() Then

                    '一括削除処理の実行
                    isEnd = "False"
                    Call Start_Shell()

                Else
                    setMSG("%DelImport_PageBase_Msg_Error004%")
                    isEnd = "True"
                End If
                setReplace_Value("%HelpMessage%", "")

            End If
        Catch ex As Exception
            ' An exception on either path ends polling and shows its message after the generic
            ' error text.
            setMSG("%DelImport_PageBase_Msg_Error003%" & vbCrLf & ex.Message)
            setReplace_Value("%HelpMessage%", "%DelImport_PageBase_Msg_Info004%")
            clsLog.Err(ex.Message)
            isEnd = "True"
        End Try

        Dim sPercent As String = String.Empty
        ' The percentage is built only while polling continues. For example, progress "37.25"
        ' splits to "37" and gives "37%", and an empty progress gives an empty string.
        If Not isEnd.Equals("True") Then
            Dim sProgs() As String = progress.Split(".")
            If sProgs.Length > 0 Then
                If Not sProgs(0).Equals("") Then
                    sPercent = sProgs(0) & "%"
                End If

            End If
        End If

        'HTML置換
        setReplace_Value("%isEnd%", isEnd)
        setReplace_Value("%sFILENAME%", System.Web.HttpUtility.HtmlEncode(sFILENAME))
        setReplace_Value("%progress%", sPercent)
        setReplace_Value("%ErrCSVLink%", ErrCSVLink)
    End Sub

    ''' <summary>
    ''' Saves the posted "userfile" into the Import folder under a generated name and starts
    ''' delimportDos.exe from the parent folder with that name as its only argument. It does not
    ''' wait for the process to finish; later requests follow it through the log.
    ''' </summary>
    Protected Sub Start_Shell(ByVal importMaster As String)
        Dim path As String = System.Web.HttpContext.Current.Server.MapPath("../")
        Const exeName As String = "delimportDos.exe"
        Dim exeFilePath = path + exeName
        Try
            Using ps As New System.Diagnostics.Process
            ps.StartInfo.ErrorDialog = True
            ps.StartInfo.FileName = exeFilePath
            ps.StartInfo.CreateNoWindow = True
            ps.StartInfo.UseShellExecute = False

            'ファイルの存在チェック & CSV生成
            Dim File As System.Web.HttpPostedFile
            File = Request.Files("userfile")

            Dim workpath As String = path + "Import\"
            Dim sFileNm As String = ""

            ' The name starts with importMaster and then appends each key value of the logged-in
            ' ADM record, separated by "_". Underscores inside sOrgaID or sSyainNo values become
            ' "%UNDERBAR%". For example, "PTM" with keys "A_1" and "9" gives "PTM_A%UNDERBAR%1_9".
            sFileNm += importMaster
            For Each PK As String In db_loginADM.GetTableKey
                If Not sFileNm.Equals("") Then
                    sFileNm += "_"
                End If
                If PK.Equals(ADM.sOrgaID) And dc_loginADM(PK).Contains("_") Then
                    sFileNm += dc_loginADM(PK).Replace("_", "%UNDERBAR%")
                Else
                    If PK.Equals(ADM.sSyainNo) And dc_loginADM(PK).Contains("_") Then
                        sFileNm += dc_loginADM(PK).Replace("_", "%UNDERBAR%")
                    Else
                        sFileNm += dc_loginADM(PK)
                    End If
                End If
            Next

            ' A new GUID makes every upload name distinct, so two imports by the same user do not
            ' share a log or error file.
            Dim fname As String = sFileNm & "_" & Guid.NewGuid.ToString & "_delimport.csv"
            File.SaveAs(workpath & fname)
            '戻すファイル
            sFILENAME = fname
            'ファイル受け渡し
            ps.StartInfo.Arguments = fname
            '実行
            Dim startProcess As Boolean = ps.Start()
            clsLog.Debug("startProcess:" + startProcess.ToString())

            '実行開始時間は分かる
            Dim startTime As DateTime = DateTime.Now
            ' The launch time as text; it reaches the page through %TIME% and comes back as
            ' StartTime on refreshes.
            TIME = startTime.ToString()
            End Using
        Catch ex As Exception
            ' On failure the message is shown and isEnd becomes "True" so the page does not poll.
            ' %TIME% is still replaced, possibly with an empty value.
            clsLog.Err(ex.Message)
            setMSG(ex.Message)
            isEnd = "True"
        End Try
        setReplace_Value("%TIME%", TIME)

    End Sub

    ''' <summary>
    ''' Reads the log named after sFILENAME and returns the status code from its last complete line:
    ''' 0 running, 1 finished, 2 forcibly ended. It also sets the message and progress from that
    ''' line.
    ''' </summary>
    Protected Function ImportEndCheck() As Integer
        '0.nextの時
        '1.endの時
        '2.強制終了された時
        ImportEndCheck = 0

        Dim path As String = System.Web.HttpContext.Current.Server.MapPath("../") + "work\"
        Dim lfilename As String = path & sFILENAME & ".log"
        ' FileShare.ReadWrite allows the log to be read while the background process may still
        ' have it open for writing.
        Dim sModeFlag As Integer = FileShare.ReadWrite

        Dim lines As String
        Dim rows As List(Of String)
        Dim records As List(Of String)
        Dim e As System.Exception = Nothing

        Try
            lines = clsCommon.OpenFile_getString(lfilename, sModeFlag, e)
        Catch ex As Exception
            clsLog.Err(ex.Message)
            ' If reading throws, the function returns 0, so the page keeps polling.
            Exit Function
        End Try

        rows = New List(Of String)
        rows.AddRange(Split(lines, vbCrLf))
        records = New List(Of String)

        ' A log ending with CRLF leaves an empty last element, so rows(Count-2) is the last
        ' written record. For example, "0,a,b,10" CRLF "1,c,d,100" CRLF reads "1,c,d,100". With
        ' fewer than two elements the status is 0.
        If rows.Count > 1 Then

            ' "%newline%" inside a record stands for a line break in the message text and is
            ' restored before the record is split on commas.
            Dim lastLine As String = Replace(rows(rows.Count - 2), "%newline%", vbCrLf)


            ' Fields in order are the status, two message parts joined for display, and progress.
            records.AddRange(lastLine.Split(","))

            clsLog.Debug("Import状況：" & records(0) & ":" & records(1) & records(2) & records(3))
            setMSG(records(1) + records(2))
            progress = records(3)
            '0.nextの時
            '1.endの時
            '2.強制終了された時
            ImportEndCheck = Integer.Parse(records(0))

        Else
            ImportEndCheck = 0
        End If

    End Function

    Protected Sub setRefreshTime()
        Dim refreshTime As Integer = 3000
        setReplace_Value("%refresh%", refreshTime)
    End Sub

    Protected Sub setImportFileName()
        setReplace_Value("%callImport%", Me.appName)
    End Sub

    'ここに終了処理を生成する
    Public Overridable Sub completeProc()
        setMSG("%DelImport_PageBase_Msg_Info003%")
    End Sub


    ''' <summary>
    ''' 戻るボタンが発生するURL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        ' The back control calls the page's OnLoadProc() script function instead of going to a
        ' URL.
        setBackFunction = "OnLoadProc()"
    End Function

    Protected MustOverride Function checkFile() As Boolean

    Protected MustOverride Sub Start_Shell()

End Class
