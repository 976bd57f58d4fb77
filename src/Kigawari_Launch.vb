' Starts the external Kigawari.exe for the logged-in organisation, then reports its progress on a
' result page that keeps calling back here. On the first request, mainProc checks the user's
' competence, launches the process and writes its process id into %sFILENAME%. When a request
' carries isSecond=true, it takes the id from the fileName parameter and asks CheckKigawariApp for
' the status. The status comes from an error log and a progress log one folder above this page,
' and the live process is consulted only when neither log exists. %isEnd% in each response carries
' whether the run is over.
Imports System
Imports System.Text
Imports System.IO
Imports System.Diagnostics

Public Class Kigawari_Launch
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Holds a process id as a string, even though it arrives in the fileName parameter.
    ''' </summary>
    Dim processId As String = String.Empty          ' プロセスID
#Region "mainProc"
    ''' <summary>
    ''' mainProc 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")

        Dim sView As String = String.Empty

        'HTMLファイル名を設定
        HTMLFileName = "Import_Result.html"

        'モバイルからのアクセスの場合
        If Me.isMobile = True Then
            ' モバイルエラー処理
            Me.mobileError()
            Return
        End If

        '権限を確認
        Dim bNoAccess As Boolean = False
        Try
            ' Competence values 0, 1 and 4 are refused. Values 2 and 5 are allowed only when the
            ' organisation's Kigawari flag is "1". A missing or non-numeric value makes
            ' Integer.Parse throw, and that is refused as well.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    'Admin（アクセス不可）
                    bNoAccess = True
                Case 1
                    'OEM（アクセス不可）
                    bNoAccess = True
                Case 2,
                     5
                    '部署管理者（マスターのみ）
                    '部署管理者（代理のみ）
                    If dc_loginOGM(OGM.iKigawariFlg).Equals("1") Then
                    Else
                        bNoAccess = True
                    End If
                Case 4
                    '一般（アクセス不可）
                    bNoAccess = True
            End Select
        Catch ex As Exception
            bNoAccess = True
        End Try
        If bNoAccess Then
            Me.notCompetenceError()
        End If

        'パラメータ取得
        Me.processId = Me("fileName")
        sView = Me("isSecond")
        clsLog.Debug("second:" & sView)
        clsLog.Debug("processId:" & Me.processId)

        ' Any isSecond value other than the exact string true starts a new run.
        If Not sView = "true" Then
            ' 期替わり処理を起動
            Me.processId = StartKigawariApp()
        Else
            ' 処理チェック
            CheckKigawariApp()
        End If

        ' タイトルバー用の文字列をセット
        setReplace_Value("%TITLE_TITLEBAR%", "%Kigawari_Launch_Title%")
        setReplace_Value("%MENU_TITLE%", "%Kigawari_Launch_MenuTitle%")

        ' %callImport% points the result page back at this same page, with 10000 as the refresh
        ' value.
        setReplace_Value("%refresh%", "10000")
        setReplace_Value("%sFILENAME%", System.Web.HttpUtility.HtmlEncode(Me.processId))
        setReplace_Value("%sOrgaID%", "")
        setReplace_Value("%TIME%", "")
        setReplace_Value("%callImport%", "Kigawari_Launch.aspx")
        setReplace_Value("%backPage_search%", "Kigawari_Menu.aspx")
        setReplace_Value("%back_URL_List%", "")
        setReplace_Value("%hiddenValue%", "")
        setReplace_Value("%progress%", "")

        clsLog.Debug("mainProc end")
    End Sub
#End Region

    Private Function StartKigawariApp() As String
        clsLog.Debug("StartKigawariApp start")

        ' Stays empty when the start fails or throws; otherwise it becomes the new process id.
        StartKigawariApp = String.Empty

        'DLLのパス
        Dim DLLPath As String = String.Empty

        'インポート処理実行ファイル名
        Dim app_KIGAWARI_DLL As String = String.Empty

        Dim startProcess As Boolean = False

        Try
            ' The executable and the upload folder both sit one level above this page's folder.
            ' Three quoted arguments are passed in this order: the CSV path upload\<sOrgaID>.csv,
            ' sOrgaID, and sSyainNo.
            DLLPath = HttpContext.Current.Server.MapPath("../")
            app_KIGAWARI_DLL = DLLPath & "Kigawari.exe"

            clsLog.Debug("Kigawari.exe 起動パス:" + app_KIGAWARI_DLL)
            Dim csvFile As String = DLLPath + "upload\" + _dc_loginADM("sOrgaID") + ".csv"
            ' プロセスオブジェクト生成
            Using proc As New Process

            ' プロセス起動設定
            proc.StartInfo.ErrorDialog = True                        ' エラーダイアログ表示フラグ
            proc.StartInfo.FileName = app_KIGAWARI_DLL               '起動ファイル
            proc.StartInfo.CreateNoWindow = True                     ' ウィンドウ表示フラグ
            proc.StartInfo.UseShellExecute = False                    ' シェルから起動
            proc.StartInfo.Arguments = """" & csvFile & """" & " """ & _dc_loginADM("sOrgaID") & """" & " """ & _dc_loginADM("sSyainNo") & """"
            clsLog.Debug("Kigawari.exe パラメータ:" + proc.StartInfo.Arguments)
            ' プロセス起動
            startProcess = proc.Start()

            ' プロセスID取得
            StartKigawariApp = CStr(proc.Id)
            End Using
        Catch ex As Exception
            ' The exception is only logged, so a failed start shows up solely through the messages
            ' set in Finally.
            clsLog.Debug(ex.Message, ex)
        Finally
            ' startProcess is True only when Start returned True. That case gets the init message
            ' and isEnd False; any other outcome gets the error message and isEnd True.
            clsLog.Debug("startProcess:" & CStr(startProcess))
            ' プロセス起動の成否
            If startProcess Then
                ' 成功
                setMSG("%Kigawari_Launch_Msg_Init%")
                setReplace_Value("%isEnd%", "False")
                setReplace_Value("%HelpMessage%", "")
            Else
                ' 失敗
                setMSG("%Kigawari_Launch_Msg_Error001%")
                setReplace_Value("%isEnd%", "True")
                setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
            End If
            setReplace_Value("%progress%", "")
            clsLog.Debug("StartKigawariApp end")
        End Try

    End Function

    ''' <summary>
    '''   状態ファイルのチェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckKigawariApp()
        Dim sFN As String = String.Empty
        Dim sLogStr As String = String.Empty
        Dim sUploadPATH As String = HttpContext.Current.Server.MapPath("../")

        ' ファイル名フルパス
        sFN = sUploadPATH & "KIGAWARI_ERR_" & dc_loginADM("sOrgaID") & ".log"
        ' Checks run in priority order: first the error log, then the progress log, then whether
        ' the process is still alive.
        clsLog.Debug("処理情報ファイルのサーチと取得、削除　sFN=[" & sFN & "]")

        ' 処理情報ファイルがある場合
        If IO.File.Exists(sFN) Then
            ' ファイル内容取得
            sLogStr = Me.GetFileStr(sFN)
            ' ファイル消去
            IO.File.Delete(sFN)
            ' 表示用のメッセージセット
            setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
            ' The error log is deleted after it is read, so its message is shown once and ends the
            ' run with isEnd True.
            If Trim(Left(sLogStr, 15)) = "期替わり処理完了メール送信失敗" Then
                ' メールエラーの場合
                setMSG(sLogStr)
                setReplace_Value("%isEnd%", "True")
            Else
                ' その他のエラーの場合
                setMSG(sLogStr)
                setReplace_Value("%isEnd%", "True")
            End If
            Return
        End If
        sFN = sUploadPATH & "KIGAWARI_PROG_" & dc_loginADM("sOrgaID") & ".log"
        clsLog.Debug("進捗情報ファイルのサーチと取得 sFN=[" & sFN & "]")

        ' isEnd records only the case where no progress log exists and the process is gone. A
        ' progress log beginning with 完了 also ends the run. In every other case isEnd is set to
        ' False, so the page keeps polling.
        Dim isEnd As Boolean = False
        If File.Exists(sFN) Then
            sLogStr = GetFileStr(sFN)
        Else
            Dim isProcess As Process = Nothing
            ' プロセスの取得
            Try
                ' If the id no longer names a running process, GetProcessById throws and isProcess
                ' stays Nothing. That is treated as a failed run.
                isProcess = Process.GetProcessById(Val(Me.processId))
            Catch ex As Exception

            End Try

            ' 処理中か判定
            If isProcess Is Nothing Then
                sLogStr = "%Kigawari_Launch_Msg_Error001%"
                setReplace_Value("%isEnd%", "True")
                isEnd = True
            Else
                sLogStr = "%Kigawari_Launch_Msg_Init%"
            End If
        End If
        ' 完了の場合
        If Left(sLogStr, 2) = "完了" Then
            setReplace_Value("%isEnd%", "True")
            setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
        ElseIf Not isEnd Then
            setReplace_Value("%isEnd%", "False")
            setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
        Else
            setReplace_Value("%HelpMessage%", "")
        End If
        ' 進捗状態を表すメッセージをセット
        setMSG(sLogStr)
    End Sub

#Region "GetFileStr 指定ファイルをstring型に読み込む"
    ''' <summary>
    ''' Reads the file line by line and joins the lines again, each followed by CRLF. Any read error
    ''' is logged and gives an empty string.
    ''' </summary>
    Public Function GetFileStr(ByVal fname As String) As String
        GetFileStr = ""

        Dim lines As IEnumerable(Of String)
        Try
            lines = File.ReadLines(fname)
            Dim sCSVLineBuilder As New StringBuilder
            For Each line As String In lines
                sCSVLineBuilder.Append(line + vbCrLf)
            Next

            Return sCSVLineBuilder.ToString

        Catch ex As Exception
            clsLog.Debug(ex.Message, ex)
            Return ""
        End Try

    End Function
#End Region

End Class
