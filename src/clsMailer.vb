' Sends e-mail over SMTP through the TKMP library, with the server, port and credential settings
' read from clsSettingXML. The constructor loads those settings and picks a POP-before-SMTP or
' AuthAuto logon. It then builds the one SmtpClient the class keeps and makes a connect-and-close
' probe, storing the result in isConnect. SendMail reuses that client for each message: it builds
' a MailWriter, connects, sends and closes. In demo mode the constructor stops before building the
' client, and SendMail returns True without sending, so it never touches SMTPConnect.
Imports System.DirectoryServices
Imports TKMP.Net
Imports System.Net.Sockets
Imports TKMP.Writer
Imports System.Text
Imports System.Net
Imports System.IO
''' <summary>
''' メール機能使用クラス
''' </summary>
''' <remarks></remarks>
Public Class clsMailer

    '接続先情報
    Private SMTPSERVER As String = String.Empty                             '接続サーバー名
    ''' <summary>
    ''' Held as text and converted with CInt only when the client is built; an empty or non-numeric
    ''' value throws there, and the constructor's Try logs it.
    ''' </summary>
    Private PORT As String = String.Empty                                   'ポート番号
    Private FROMMAIL_USER As String = String.Empty                          'メール送信者
    Private FROMMAIL_PASSWORD As String = String.Empty                      'メール送信者
    Private FROMMAIL_ADDRESS As String = String.Empty                       '送信者アドレス
    Private POP3SERVER As String = String.Empty
    Private POP3PORT As String = String.Empty                               'ポート番号
    Private POP3_USER As String = String.Empty                              'POP3ユーザー
    Private POP3_PASSWORD As String = String.Empty                          'POP3ユーザーパスワード


    'メールで使用する変数群
    Private IP_ADDRESS As System.Net.IPAddress '送信者のIPアドレス
    Private logon As ISmtpLogon 'logon
    Private SMTPConnect As SmtpClient

    '設定変数群
    Public isConnect As Boolean = False '接続状態

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'デモの場合は処理無し
        If clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
            ' Every connection field keeps its empty default and SMTPConnect stays Nothing.
            Exit Sub
        End If

        SMTPSERVER = clsSettingXML._dcXMLValue(ConfigKeys.SMTP)
        PORT = clsSettingXML._dcXMLValue(ConfigKeys.MAIL_PORT)
        FROMMAIL_USER = clsSettingXML._dcXMLValue(ConfigKeys.FROM_MAIL_USER)
        FROMMAIL_PASSWORD = clsSettingXML._dcXMLValue(ConfigKeys.FROM_MAIL_PASSWORD)
        FROMMAIL_ADDRESS = clsSettingXML._dcXMLValue(ConfigKeys.FROM_MAIL_ADDRESS)
        clsLog.Debug("SMTPSERVER       =" & SMTPSERVER, Nothing)
        clsLog.Debug("PORT             =" & PORT, Nothing)
        clsLog.Debug("FROMMAIL_USER    =" & FROMMAIL_USER, Nothing)
        ' Passwords are masked in the log; the other values are logged as read.
        clsLog.Debug("FROMMAIL_PASSWORD=" & "********", Nothing)
        clsLog.Debug("FROMMAIL_ADDRESS =" & FROMMAIL_ADDRESS, Nothing)

        POP3SERVER = clsSettingXML._dcXMLValue(ConfigKeys.POP3MAIL_BRFORESMTP)
        POP3PORT = clsSettingXML._dcXMLValue(ConfigKeys.POP3MAIL_PORT)
        POP3_USER = clsSettingXML._dcXMLValue(ConfigKeys.POP3MAIL_USER)
        POP3_PASSWORD = clsSettingXML._dcXMLValue(ConfigKeys.POP3MAIL_Password)

        clsLog.Debug("POP3SERVER       =" & POP3SERVER, Nothing)
        clsLog.Debug("POP3PORT         =" & POP3PORT, Nothing)
        clsLog.Debug("POP3_USER        =" & POP3_USER, Nothing)
        clsLog.Debug("POP3_PASSWORD    =" & "********", Nothing)

        ' Any exception in this block is logged and leaves isConnect False.
        Try
            '3.3.3(2)メールサーバー情報更新　メールサーバーへの接続確認　START　2017/12/04　ADD
            If (Not POP3SERVER.Equals("")) Then

                Dim logonSupplyUserPass As New BasicPopLogon(POP3_USER, POP3_PASSWORD)
                ' A non-empty POP3 server selects POP-before-SMTP, so the POP3 account logs on
                ' before each SMTP session.
                Dim popConnection As New PopClient(logonSupplyUserPass, POP3SERVER, CInt(POP3PORT))
                logon = New PopBeforeSMTP(popConnection)

            Else
                '通常はAuthAutoで接続

                logon = New AuthAuto(FROMMAIL_USER, FROMMAIL_PASSWORD)

            End If

            '3.3.3(2)メールサーバー情報更新　メールサーバーへの接続確認　END　2017/12/04　ADD


            If Not (FROMMAIL_USER.Equals("") And POP3_USER.Equals("")) Then
                ' The logon is passed only when the sender user or the POP3 user is non-empty; if
                ' both are empty, the client connects without authentication.
                SMTPConnect = New SmtpClient(SMTPSERVER, CInt(PORT), logon)
            Else
                SMTPConnect = New SmtpClient(SMTPSERVER, CInt(PORT))
            End If


            'start SSL対応 20109/04/15 Add
            If (clsSettingXML._dcXMLValue(ConfigKeys.MAIL_SLL).Equals("ON")) Then
                ' SSL is used only when the setting is exactly "ON".
                SMTPConnect.AuthenticationProtocol = AuthenticationProtocols.SSL
            End If
            'end SSL対応 20109/04/15 Add

            AddHandler SMTPConnect.MessageSend, AddressOf SMTPConnect_MessageSend
            AddHandler SMTPConnect.MessageReceive, AddressOf SMTPConnect_MessageRecive


            ' This connection is only a probe; it is closed straight away, so SendMail must
            ' connect again on each call.
            SMTPConnect.Connect()
            Me.isConnect = SMTPConnect.Connected
            SMTPConnect.Close()

            If Me.isConnect = True Then
                clsLog.Debug("メールサーバーへの接続成功", Nothing)

            Else
                clsLog.Err("メールサーバーへの接続失敗", Nothing)
            End If


        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' メールの送信
    ''' </summary>
    ''' <param name="listMailAddress"></param>
    ''' <param name="subject"></param>
    ''' <param name="message"></param>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SendMail(ByVal listMailAddress As List(Of String), ByVal subject As String, ByVal message As String, Optional ByVal filePath As String = "") As Boolean

        Dim ret As Boolean = False
        If clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
            ret = True
            Return ret
        End If

        'mailword送信準備
        Dim mail As New TKMP.Writer.MailWriter

        'To
        Dim builder As New StringBuilder

        Dim tmpFromMailAddress As String = Me.FROMMAIL_ADDRESS
        Dim frPos As Integer = tmpFromMailAddress.IndexOf("<")
        Dim toPos As Integer = tmpFromMailAddress.IndexOf(">")

        If Not (frPos = -1) And Not (toPos = -1) Then
            tmpFromMailAddress = tmpFromMailAddress.Substring(frPos + 1, toPos - frPos - 1).Trim()

        End If

        mail.FromAddress = tmpFromMailAddress
        'From
        mail.Headers.Add("From", Me.FROMMAIL_ADDRESS)

        'To
        For Each removeEmail As String In listMailAddress
            ' Each address goes to the envelope and is comma-joined for the To header, so
            ' ["a@x","b@y"] gives "a@x,b@y". Duplicates are kept.
            mail.ToAddressList.Add(removeEmail)

            If Not builder.ToString = "" Then
                builder.Append(",")
            End If
            builder.Append(removeEmail)
        Next
        mail.Headers.Add("To", builder.ToString)

        ' The subject is encoded as UTF-8 so that non-ASCII text survives in the header.
        mail.Headers.Add("Subject", subject, "utf-8")

        ' Guidで生成.
        Dim mailGuid As System.Guid = System.Guid.NewGuid()
        ' A new GUID plus the local host name gives each message its own Message-ID.
        Dim messageId As String = mailGuid.ToString() & "@" & Dns.GetHostName()
        mail.Headers.Add("Message-ID", messageId)

        ' Text
        Dim textMessage As New TextPart(message)
        textMessage.Charset = Charsets.utf8

        ' The file is attached only when a path is given and the file exists; a missing file sends
        ' the text alone, with no error.
        If filePath.Equals("") Then
            mail.MainPart = textMessage
        Else

            If File.Exists(filePath) Then
                ' ファイル
                Dim fileMessage As New FilePart(filePath)

                ' テキストとファイルを一緒にする 
                Dim multiMessage As New MultiPart(New IPart() {textMessage, fileMessage})
                ' メイン
                mail.MainPart = multiMessage
            Else
                mail.MainPart = textMessage

            End If

        End If
        clsLog.Debug("Mail To     :" + builder.ToString, Nothing)
        clsLog.Debug("Mail From   :" + FROMMAIL_ADDRESS, Nothing)
        clsLog.Debug("Mail Subject:" + subject, Nothing)
        clsLog.Debug("Mail message:" + message, Nothing)
        Try

            ' A failed Connect is only logged; SendMail still runs, and any exception it throws
            ' makes the function return False.
            If Not (SMTPConnect.Connect()) Then
                clsLog.Debug("接続失敗", Nothing)

            End If

            SMTPConnect.SendMail(mail)
            SMTPConnect.Close()

        Catch ex As Exception
            ret = False
            clsLog.Err(ex.Message, Nothing)
            ' The client is closed on failure so that the next call starts from a closed
            ' connection.
            If SMTPConnect IsNot Nothing Then
                SMTPConnect.Close()
            End If
            Return ret
        End Try

        ret = True
        Return ret
    End Function


    Private Sub SMTPConnect_MessageSend(ByVal sender As Object, ByVal e As MessageArgs)

        Dim mg As String = e.Message
        ' InStr is 1-based, so a NUL at position p keeps the p-1 characters before it; for
        ' example, "250 OK" followed by a NUL gives p=7 and keeps "250 OK".
        If InStr(mg, Chr(0)) > 0 Then
            mg = mg.Substring(0, InStr(mg, Chr(0)) - 1)
        End If

    End Sub
    ''' <summary>
    ''' Trims the received protocol text at its first NUL character, the same way the send handler
    ''' does.
    ''' </summary>
    Private Sub SMTPConnect_MessageRecive(ByVal sender As Object, ByVal e As MessageArgs)

        Dim mg As String = e.Message
        If InStr(mg, Chr(0)) > 0 Then
            mg = mg.Substring(0, InStr(mg, Chr(0)) - 1)
        End If
    End Sub

End Class
