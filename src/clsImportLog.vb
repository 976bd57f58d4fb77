Imports System.IO
Imports System.Threading
Public Class clsImportLog
    Inherits AbstractSingletonClass(Of clsImportLog)

    Private logFileName As String
    Private logCount As Integer
    Private logCountAll As Integer
    Private is_init As Boolean = False

    ''' <summary>
    ''' Protected so that instances are obtained through the AbstractSingletonClass base rather than
    ''' constructed directly.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' The first call fixes the log file name, resets the counter and loads the resources. Later
    ''' calls only replace the expected total, so the file name cannot be changed once set.
    ''' </summary>
    Public Sub init(filename As String, count As Integer)
        If Not is_init Then
            logFileName = filename
            logCountAll = count
            logCount = 0
            is_init = True
            resourceInit()

            clsLog.Debug("logFileName = " & logFileName)
            clsLog.Debug("logCountAll = " & logCountAll)
            clsLog.Debug("is_init = " & is_init)

        Else '初期化済みの場合　合計件数の変更が有り得る
            logCountAll = count

            clsLog.Debug("logCountAll = " & logCountAll)

        End If
    End Sub

    Private Function progress() As Double
        ' Gives the percentage done; for example, 1 of 3 gives 33.333…. A zero total yields a
        ' non-finite Double rather than an exception.
        progress = CDbl(logCount) / CDbl(logCountAll) * 100
    End Function


    ''' <summary>
    ''' Writes nothing until init has run. upcount advances the counter before the line is built, so
    ''' the entry reports progress including itself.
    ''' </summary>
    Public Sub importLog(msg As String, state As Integer, Optional upcount As Boolean = False)
        Dim nowtime As String

        If is_init Then
            If upcount Then
                logCount += 1
            End If
            nowtime = ""
            Select Case state
                Case 0 '開始時間
                    nowtime += "%ImportLog_msg013%"
                Case 1 '終了時間
                    nowtime += "%ImportLog_msg012%"
                    ' An end state forces the counter to the total, so the end line always reports
                    ' 100.
                    logCount = logCountAll
                Case 2 'エラー終了
                    nowtime += "%ImportLog_msg014%"
            End Select

            ' For state 0, message abc and 1 of 3, this builds
            ' 0,[%ImportLog_msg013%],abc,33,33.333%. getImportTag reads the first comma-separated
            ' field back as the state.
            Dim Log As String = state & ",[" + nowtime + "]," + msg & "," & String.Format("{0:#},{0:##.###}", progress()) & "%"

            ' Line breaks inside the message are encoded so each entry stays on one line, which
            ' getImportTag relies on when it splits by line.
            Log = Replace(Log, vbCrLf, "%newline%")

            Dim pathLog As String = clsCommon.getBaseDirectory & "work\"
            Try
                File.AppendAllText(pathLog & logFileName & ".log", Log & vbNewLine, System.Text.Encoding.GetEncoding("utf-8"))

            Catch ex As Exception
                clsLog.Err("ImportLogの書き込みに失敗")
                ' Start entries are not retried; other states get one more attempt after 250 ms,
                ' and a second failure is only logged.
                If state <> 0 Then
                    System.Threading.Thread.Sleep(250)
                    Try
                        File.AppendAllText(pathLog & logFileName & ".log", Log & vbNewLine, System.Text.Encoding.GetEncoding("utf-8"))
                    Catch ex2 As Exception
                        clsLog.Err("ImportLogの書き込みに失敗")
                    End Try
                End If

            End Try

        End If
    End Sub


    Public Function getImportTag() As String
        Dim ret As String = ""
        Dim logDir As String
        Dim logfile As String
        Dim content As String = ""
        Dim logs As List(Of String)
        Dim logValues As List(Of String)

        logDir = clsCommon.getBaseDirectory & "work\"
        logfile = logFileName & ".log"

        Try
            clsLog.Debug(logDir & logfile)
            content = clsCommon.OpenFile_getString(logDir & logfile, FileShare.ReadWrite, Nothing, True)
        Catch ex As Exception
            clsLog.Err(ex.Message)
        End Try
        logs = New List(Of String)
        logs.AddRange(Split(content, vbCrLf))


        logValues = New List(Of String)
        ' Each entry ends with a newline, so splitting leaves a trailing empty element and Count-2
        ' is the last written line. An empty or unreadable file yields one element, and the Else
        ' branch returns the text False.
        If logs.Count > 1 Then
            clsLog.Debug("行あり")
            Dim lastarray As String = logs(logs.Count - 2)
            lastarray = Replace(lastarray, "%newline%", vbCrLf + "<br>")
            clsLog.Debug("取得行：" & lastarray)
            logValues.AddRange(lastarray.Split(",")) 'import状況,日時,メッセージ

            ret = logValues(0)
        Else
            clsLog.Debug("行なし")
            ret = False
        End If
        Return ret
    End Function

    Public stringResources As System.Resources.ResXResourceSet

    ''' <summary>
    ''' リソース初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub resourceInit()

        ' A configured language code is inserted before the extension, for example
        ' LocalizedText.en.resx; an empty setting loads LocalizedText.resx. A load failure is only
        ' logged and leaves stringResources unset.
        Dim prosenc As String = ""
        Try
            If Not clsSettingXML._dcXMLValue(ConfigKeys.Resouce_Language).Equals("") Then
                prosenc &= "." & clsSettingXML._dcXMLValue(ConfigKeys.Resouce_Language)
            End If
            Dim resName As String = clsCommon.getBaseDirectory & "resource\LocalizedText" & prosenc & ".resx"
            clsLog.Debug("読み込みリソース名：" + resName)
            stringResources = New System.Resources.ResXResourceSet(resName)

        Catch ex As System.Exception
            clsLog.Debug(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' メッセージ設定
    ''' </summary>
    ''' <param name="messageId"></param>
    ''' <param name="args">置換文字（配列）</param>
    ''' <returns>リソースメッセージ</returns>
    ''' <remarks></remarks>
    Function getResorceMessage(messageId As String, ParamArray args() As String) As String
        Dim msg As String
        Try
            'パラメータ(args)内の %1 などのIndex付きのパラメータに置換される
            msg = String.Format(stringResources.GetString(messageId), args)
        Catch ex As Exception
            msg = String.Empty
        End Try

        Return msg
    End Function


    'ユーザ表示用メッセージ（プロジェクトリソース）を置換する処理
    Function setMessage(ByVal msg As String) As String
        Dim ret_str As String = msg

        clsLog.Debug("プロジェクトリソースからの置換処理")
        Dim ret As String
        ' setMessage has no Catch, so it requires resourceInit to have loaded the set. Tokens are
        ' searched for in the original msg, so a token that appears only inside another entry's
        ' value is left as is.
        For Each dd As System.Collections.DictionaryEntry In stringResources
            If (msg.Contains("%" + dd.Key + "%")) Then
                ret = ret_str.Replace("%" + dd.Key + "%", dd.Value)
                ret_str = ret
            End If
        Next

        Return ret_str

    End Function
End Class
