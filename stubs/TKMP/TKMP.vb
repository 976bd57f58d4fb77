' Stand-in for the TKMP mail library, which no package registry serves.
' It holds only the members that clsMailer calls and sends the message over real SMTP
' through System.Net.Mail.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net.Sockets

Namespace TKMP.Net

    Public Interface ISmtpLogon
        ReadOnly Property UserName As String
        ReadOnly Property Password As String
    End Interface

    Public Enum AuthenticationProtocols
        None
        SSL
    End Enum

    Public Class MessageArgs
        Inherits EventArgs
        Public ReadOnly Property Message As String
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    ''' <summary>SMTP AUTH with the given user (none when the user is empty).</summary>
    Public Class AuthAuto
        Implements ISmtpLogon
        Private ReadOnly _user As String
        Private ReadOnly _password As String
        Public Sub New(user As String, password As String)
            _user = user
            _password = password
        End Sub
        Public ReadOnly Property UserName As String Implements ISmtpLogon.UserName
            Get
                Return _user
            End Get
        End Property
        Public ReadOnly Property Password As String Implements ISmtpLogon.Password
            Get
                Return _password
            End Get
        End Property
    End Class

    Public Class BasicPopLogon
        Public ReadOnly UserName As String
        Public ReadOnly Password As String
        Public Sub New(user As String, password As String)
            UserName = user
            Password = password
        End Sub
    End Class

    ''' <summary>A POP3 session: USER/PASS, then QUIT.</summary>
    Public Class PopClient
        Private ReadOnly _logon As BasicPopLogon
        Private ReadOnly _server As String
        Private ReadOnly _port As Integer
        Public Sub New(logon As BasicPopLogon, server As String, port As Integer)
            _logon = logon
            _server = server
            _port = port
        End Sub
        Public Sub Logon()
            Using client As New TcpClient(_server, _port), reader As New StreamReader(client.GetStream()), writer As New StreamWriter(client.GetStream())
                writer.AutoFlush = True
                Expect(reader)
                writer.Write("USER " & _logon.UserName & vbCrLf)
                Expect(reader)
                writer.Write("PASS " & _logon.Password & vbCrLf)
                Expect(reader)
                writer.Write("QUIT" & vbCrLf)
            End Using
        End Sub
        Private Shared Sub Expect(reader As StreamReader)
            Dim line As String = reader.ReadLine()
            If line Is Nothing OrElse Not line.StartsWith("+OK") Then Throw New IOException("POP3: " & line)
        End Sub
    End Class

    ''' <summary>Signs in to POP3 before each SMTP connection.</summary>
    Public Class PopBeforeSMTP
        Implements ISmtpLogon
        Private ReadOnly _pop As PopClient
        Public Sub New(pop As PopClient)
            _pop = pop
        End Sub
        Public Sub Logon()
            _pop.Logon()
        End Sub
        Public ReadOnly Property UserName As String Implements ISmtpLogon.UserName
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property Password As String Implements ISmtpLogon.Password
            Get
                Return ""
            End Get
        End Property
    End Class

    Public Class SmtpClient
        Private ReadOnly _server As String
        Private ReadOnly _port As Integer
        Private ReadOnly _logon As ISmtpLogon
        Private _tcp As TcpClient
        Public Property AuthenticationProtocol As AuthenticationProtocols = AuthenticationProtocols.None
        Public Event MessageSend(sender As Object, e As MessageArgs)
        Public Event MessageReceive(sender As Object, e As MessageArgs)

        Public Sub New(server As String, port As Integer, Optional logon As ISmtpLogon = Nothing)
            _server = server
            _port = port
            _logon = logon
        End Sub

        Public ReadOnly Property Connected As Boolean
            Get
                Return _tcp IsNot Nothing AndAlso _tcp.Connected
            End Get
        End Property

        ''' <summary>Opens the connection and reads the server's greeting.</summary>
        Public Function Connect() As Boolean
            Close()
            If TypeOf _logon Is PopBeforeSMTP Then DirectCast(_logon, PopBeforeSMTP).Logon()
            _tcp = New TcpClient(_server, _port)
            Dim greeting As String = New StreamReader(_tcp.GetStream()).ReadLine()
            RaiseEvent MessageReceive(Me, New MessageArgs(greeting))
            Return greeting IsNot Nothing AndAlso greeting.StartsWith("220")
        End Function

        Public Sub Close()
            If _tcp IsNot Nothing Then _tcp.Close()
            _tcp = Nothing
        End Sub

        Public Sub SendMail(mail As TKMP.Writer.MailWriter)
            Close()
            Dim message As System.Net.Mail.MailMessage = mail.ToMailMessage()
            Using client As New System.Net.Mail.SmtpClient(_server, _port)
                client.EnableSsl = (AuthenticationProtocol = AuthenticationProtocols.SSL)
                If _logon IsNot Nothing AndAlso _logon.UserName <> "" Then
                    client.Credentials = New System.Net.NetworkCredential(_logon.UserName, _logon.Password)
                End If
                client.Send(message)
            End Using
            RaiseEvent MessageSend(Me, New MessageArgs(message.Subject))
        End Sub
    End Class
End Namespace

Namespace TKMP.Writer

    Public Enum Charsets
        utf8
        iso2022jp
        shiftjis
    End Enum

    Public Interface IPart
        Sub AddTo(message As System.Net.Mail.MailMessage)
    End Interface

    Public Class TextPart
        Implements IPart
        Public Property Text As String
        Public Property Charset As Charsets = Charsets.utf8
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Sub AddTo(message As System.Net.Mail.MailMessage) Implements IPart.AddTo
            message.Body = Text
            message.BodyEncoding = If(Charset = Charsets.utf8, New System.Text.UTF8Encoding(False), System.Text.Encoding.GetEncoding(If(Charset = Charsets.shiftjis, "shift_jis", "iso-2022-jp")))
        End Sub
    End Class

    Public Class FilePart
        Implements IPart
        Public ReadOnly Property FilePath As String
        Public Sub New(filePath As String)
            Me.FilePath = filePath
        End Sub
        Public Sub AddTo(message As System.Net.Mail.MailMessage) Implements IPart.AddTo
            message.Attachments.Add(New System.Net.Mail.Attachment(FilePath))
        End Sub
    End Class

    Public Class MultiPart
        Implements IPart
        Private ReadOnly _parts As IPart()
        Public Sub New(parts As IPart())
            _parts = parts
        End Sub
        Public Sub AddTo(message As System.Net.Mail.MailMessage) Implements IPart.AddTo
            For Each part As IPart In _parts
                part.AddTo(message)
            Next
        End Sub
    End Class

    Public Class HeaderList
        Friend ReadOnly Items As New List(Of KeyValuePair(Of String, String))
        Friend ReadOnly Charsets As New Dictionary(Of String, String)
        Public Sub Add(name As String, value As String, Optional charset As String = Nothing)
            Items.Add(New KeyValuePair(Of String, String)(name, value))
            If charset IsNot Nothing Then Charsets(name) = charset
        End Sub
    End Class

    Public Class MailWriter
        Public Property FromAddress As String
        Public ReadOnly Property ToAddressList As New List(Of String)
        Public ReadOnly Property Headers As New HeaderList
        Public Property MainPart As IPart

        Friend Function ToMailMessage() As System.Net.Mail.MailMessage
            Dim message As New System.Net.Mail.MailMessage With {.From = New System.Net.Mail.MailAddress(FromAddress)}
            For Each address As String In ToAddressList
                message.To.Add(address)
            Next
            For Each header As KeyValuePair(Of String, String) In Headers.Items
                Select Case header.Key.ToLowerInvariant()
                    Case "subject"
                        message.Subject = header.Value
                        If Headers.Charsets.ContainsKey(header.Key) Then message.SubjectEncoding = System.Text.Encoding.GetEncoding(Headers.Charsets(header.Key))
                    Case "from"
                        message.From = New System.Net.Mail.MailAddress(header.Value)
                    Case "to"
                    Case Else
                        message.Headers.Add(header.Key, header.Value)
                End Select
            Next
            If MainPart IsNot Nothing Then MainPart.AddTo(message)
            Return message
        End Function
    End Class
End Namespace
