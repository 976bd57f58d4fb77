' Writes application log lines through log4net, prefixing each with the app name and the calling
' type and method. The first logging call configures log4net from DLLs\log4net\log4net.xml under
' the base directory and puts an ID built from a new GUID and the host's last IPv4 octet into the
' log4net MDC as sHashID. Debug output depends on the LOG_OUT setting; startTime, lapTime and
' finishTime time code on the calling thread.
Imports System.IO
Imports System.Net
Imports log4net
Imports log4net.Config

''' <summary>
''' Wraps log4net with shared state, so every request in the AppDomain shares the app name and session
''' ID; the stopwatch is kept per thread.
''' </summary>
Public Class clsLog

    Private Shared ReadOnly BCPLog As ILog =
            LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Shared vGUID As Guid
    Private Shared sHashID As String
    Private Shared isInit As Boolean = False
    Private Shared AppName As String
    Private Shared SSaddress As Integer = 0
    Private Shared Saddress As String
    <System.ThreadStatic>
    Private Shared TW As Stopwatch

    <System.ThreadStatic>
    Private Shared lap As Integer
    Private Shared ReadOnly initLock As New Object
    Public Shared clsLogException As Exception = Nothing


    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Double-checked lock so init runs once; if the app never called init itself, it runs here
    ''' with AppName still Nothing, and messages then start with " : ".
    ''' </summary>
    Private Shared Sub ensureInit()
        If isInit Then Return
        SyncLock initLock
            If Not isInit Then init(AppName)
        End SyncLock
    End Sub

    Shared Sub init(app As String)


        Try
            Dim host As String = Dns.GetHostName()
            Dim ip As IPAddress() = Dns.GetHostAddresses(host)

            For Each ip_ In ip
                If ip_.ToString.Contains(".") Then
                    Saddress = ip_.ToString
                    SSaddress = CInt(Mid(Saddress, Saddress.LastIndexOf(".") + 2))
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' With no resolvable IPv4 address the suffix stays 0 and is written as "000".
            SSaddress = 0

        Finally
            If SSaddress = 0 Then
                SSaddress = 0
            End If
        End Try
        Try

            Dim currentPath As String

            currentPath = clsCommon.getBaseDirectory()
            XmlConfigurator.Configure(New FileInfo(currentPath & "DLLs\log4net\log4net.xml"))


            AppName = app
            vGUID = Guid.NewGuid()
            sHashID = vGUID.ToString("N").Substring(0, 8) & "_" & SSaddress.ToString("D3")
            log4net.MDC.Set("sHashID", sHashID)
            isInit = True
        Catch ex As FileNotFoundException

        Catch ex As Exception

            ' Other failures propagate out of the logging call that triggered init; a
            ' FileNotFoundException is swallowed and leaves isInit False, so the next call runs
            ' init again.
            Throw
        End Try
    End Sub

    Public Shared Sub Debug(messeage As String, Optional ex As Exception = Nothing)
        ensureInit()
        ' Only the exact value "ON" enables debug lines; Err, Warn, info and Fatal ignore LOG_OUT.
        If clsSettingXML._dcXMLValue(ConfigKeys.LOG_OUT).Equals("ON") Then
            BCPLog.Debug(set_messeage(messeage), ex)
        End If

    End Sub
    ''' <summary>
    ''' Writes a debug line that names the calling method, under the same LOG_OUT rule as Debug.
    ''' </summary>
    Public Shared Sub Debug_Trace()
        ensureInit()
        If clsSettingXML._dcXMLValue(ConfigKeys.LOG_OUT).Equals("ON") Then
            BCPLog.Debug(set_messeage("Trace"))
        End If
    End Sub
    Public Shared Sub Err(messeage As String, Optional ex As Exception = Nothing)
        ensureInit()
        BCPLog.Error(set_messeage(messeage), ex)
    End Sub
    Public Shared Sub Warn(messeage As String, Optional ex As Exception = Nothing)
        ensureInit()
        BCPLog.Warn(set_messeage(messeage), ex)
    End Sub
    Public Shared Sub info(messeage As String)
        ensureInit()
        BCPLog.Info(set_messeage(messeage))

    End Sub
    Public Shared Sub Fatal(messeage As String)
        ensureInit()
        BCPLog.Fatal(set_messeage(messeage))
    End Sub
    Public Shared Function set_messeage(messeage As String) As String
        Try
            ' Frame 0 is this method and frame 1 the clsLog method that called it, so frame 2 is
            ' the application code that logged.
            Dim sf As New StackFrame(2)
            Return AppName & " : " & sf.GetMethod.DeclaringType.Name.ToString & "." & sf.GetMethod.Name.ToString & " : " & messeage
        Catch ex As Exception
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Must run on the same thread before lapTime or finishTime, since TW is per-thread and is
    ''' otherwise Nothing; the timing methods skip ensureInit and LOG_OUT.
    ''' </summary>
    Public Shared Sub startTime()
        lap = 0
        TW = New Stopwatch
        BCPLog.Debug(set_messeage("時間計測開始"))
        TW.Start()

    End Sub
    Public Shared Sub lapTime()

        ' Stopping around the log write keeps its cost out of the timing; the value is cumulative
        ' since startTime, e.g. laps at 100 and 250 ms print 100 and 250.
        TW.Stop()

        lap += 1
        BCPLog.Debug(set_messeage("lapTime " & lap.ToString & " : " & TW.ElapsedMilliseconds.ToString))
        TW.Start()
    End Sub

    Public Shared Sub finishTime()

        TW.Stop()
        BCPLog.Debug(set_messeage("finishTime : " & TW.ElapsedMilliseconds.ToString & "ミリ秒"))

        ' Reset zeroes the time but not lap, so a later lapTime continues the lap count from zero
        ' elapsed.
        TW.Reset()
    End Sub


    Public Shared ReadOnly Property GetAppName
        Get
            Return AppName
        End Get
    End Property
End Class
