Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The forgotten password sent by mail through clsMailer, read back from the SMTP sink
''' that start.sh runs (every message it receives goes to .run/smtp.log).
''' </summary>
Public Class MailTests

    ''' <summary>The sink's log: BIZCARD_SMTP_LOG, or .run/smtp.log in the repository (the folder holding start.sh).</summary>
    Private Shared Function SmtpLogPath() As String
        ' The environment variable takes precedence over the repository search.
        Dim path As String = Environment.GetEnvironmentVariable("BIZCARD_SMTP_LOG")
        If Not String.IsNullOrEmpty(path) Then Return path
        ' Walks up from the test binary's folder until it reaches a folder that holds start.sh.
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(IO.Path.Combine(dir.FullName, "start.sh"))
            dir = dir.Parent
        End While
        Return IO.Path.Combine(dir.FullName, ".run", "smtp.log")
    End Function

    ''' <summary>The last message the sink received for the address (waits a little for it).</summary>
    Friend Shared Function LastMessageTo(address As String) As String
        ' Rereads the whole log up to 50 times, 100 ms apart (about 5 seconds), because the sink
        ' may write the message after the page has answered.
        For i As Integer = 1 To 50
            Dim log As String
            ' FileShare.ReadWrite lets the log be read while the sink keeps it open for writing.
            Using reader As New StreamReader(New FileStream(SmtpLogPath(), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                log = reader.ReadToEnd()
            End Using
            ' Splits the log at each message marker and takes the last part that has a complete To
            ' line equal to the address and a closing marker. The whole To line must match, so a
            ' longer address containing this one is not taken.
            Dim found = log.Split({"---------- MESSAGE FOLLOWS ----------"}, StringSplitOptions.None).
                LastOrDefault(Function(m) m.Contains(vbLf & "To: " & address & vbLf) AndAlso m.Contains("------------ END MESSAGE"))
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(100)
        Next
        ' Returns an empty string if no message arrived in time, which makes the caller's asserts
        ' fail.
        Return ""
    End Function

    ''' <summary>The text of a single-part message (base64 in the sink's log).</summary>
    Friend Shared Function Body(message As String) As String
        ' The body starts after the first blank line, where the headers end, and runs to the end
        ' marker. It is decoded from base64 and read as UTF-8, which works only when the whole
        ' body is one base64 part.
        Return Encoding.UTF8.GetString(Convert.FromBase64String(message.Split({vbLf & vbLf}, 2, StringSplitOptions.None)(1).Split({"------------ END MESSAGE"}, StringSplitOptions.None)(0)))
    End Function

    Private Shared Function Header(message As String, name As String) As String
        ' With Multiline, ^ and $ match at each line. A header that is missing gives an empty
        ' string.
        Return Regex.Match(message, "^" & name & ": (.*)$", RegexOptions.Multiline).Groups(1).Value
    End Function

    <Fact>
    Public Sub ForgottenPasswordIsMailedSignsInAndMustBeChanged()
        Dim browser As New WebClient()
        Dim form As String = WebClient.Text(browser.GetPage("forget_Password.aspx?sOrgaID=demo"))
        Assert.Contains("action=""SendPass.aspx""", form)

        ' sOrgaPass is sent together with the organization, employee number and address.
        Dim answer As String = WebClient.Text(browser.Post("SendPass.aspx", "sOrgaID", "demo", "sOrgaPass", "demo", "sSyainNo", "pwmail01", "sEMail", "pwmail01@localhost"))
        Assert.Contains("新しいパスワードを登録されているEメールアドレスに送信しました。", answer)

        Dim message As String = LastMessageTo("pwmail01@localhost")
        Assert.Equal("bizcard@localhost", Header(message, "From"))
        ' A Message-ID starts with a GUID of 36 characters, then @.
        Assert.Matches("^[0-9a-f-]{36}@", Header(message, "Message-ID"))
        ' The subject must be a single encoded word: UTF-8 in Q encoding.
        Dim subject As Match = Regex.Match(Header(message, "Subject"), "^=\?utf-8\?Q\?(.*)\?=$")
        Assert.True(subject.Success)
        Assert.Contains("パスワード再発行", Encoding.UTF8.GetString(Enumerable.ToArray(QDecode(subject.Groups(1).Value))))
        ' The new password is taken from the body line that follows its label.
        Dim password As String = Regex.Match(Body(message), "新しいパスワード: (\S+)").Groups(1).Value
        Assert.NotEqual("", password)

        Dim change As String = ChangePasswordTests.SignInToTheChangePage(browser, "demo", "pwmail01", password, "0")
        ' The mailed password is provisional, and the change page asks for a new one.
        Assert.Contains("仮登録中です。パスワードを変更してください。", change)
        Assert.Contains("データを正常に登録しました", WebClient.Text(browser.Post("ChangePassword_Register.aspx", "Token", TokenOf(change),
            "Edit_Mode", "0", "pswOld", password, "pswNew1", "Mailed123", "pswNew2", "Mailed123")))
        Dim signIn = New WebClient().SignIn("demo", "demo", "pwmail01", "Mailed123")
        ' After the change, signing in leads straight to the menu.
        Assert.Equal("/cgi/MenuOrderSystem.aspx", signIn.Headers.Location.OriginalString)
    End Sub

    ''' <summary>
    ''' Decodes Q encoding: "=" followed by two hex digits is one byte, "_" is a space, and any
    ''' other character is its own code. For example, "=E3_a" yields 0xE3, 0x20, 0x61.
    ''' </summary>
    Private Shared Iterator Function QDecode(text As String) As IEnumerable(Of Byte)
        Dim i As Integer = 0
        While i < text.Length
            If text(i) = "="c Then
                Yield Convert.ToByte(text.Substring(i + 1, 2), 16)
                i += 3
            Else
                Yield CByte(If(text(i) = "_"c, 32, AscW(text(i))))
                i += 1
            End If
        End While
    End Function

    ''' <summary>
    ''' The cases are an unknown employee, an address that does not match, and an unknown
    ''' organization. All three get the same organization ID message, so the answer does not show
    ''' which part was wrong.
    ''' </summary>
    <Theory>
    <InlineData("demo", "nosuch", "pwmail01@localhost")>
    <InlineData("demo", "pwmail01", "other@localhost")>
    <InlineData("nosuch", "pwmail01", "pwmail01@localhost")>
    Public Sub UnknownUserOrWrongAddressGetsTheCodesMessage(orgaID As String, syainNo As String, eMail As String)
        ' Each case uses a new browser that has not signed in.
        Dim answer As String = WebClient.Text(New WebClient().Post("SendPass.aspx", "sOrgaID", orgaID, "sOrgaPass", "demo", "sSyainNo", syainNo, "sEMail", eMail))
        Assert.Contains("企業IDが正しくありません。", answer)
    End Sub

    <Fact>
    Public Sub MailerSendsTextAndAttachment()
        ' Two folders up from .run/smtp.log is the repository root, which holds the site
        ' configuration.
        Dim root As String = Path.GetDirectoryName(Path.GetDirectoryName(SmtpLogPath()))
        clsSettingXML.ini(Path.Combine(root, "src", "Config", "BCPConfig.xml"))
        ' A GUID in the file name keeps concurrent runs from sharing a file.
        Dim file As String = Path.Combine(Path.GetTempPath(), "order-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(file, "attached order data")
        Try
            Dim mailer As New clsMailer()
            Assert.True(mailer.isConnect)
            Assert.True(mailer.SendMail(New List(Of String) From {"attach@localhost", "attach2@localhost"}, "注文データ", "本文です", file))
        Finally
            ' The file is deleted in Finally, whether or not sending succeeded.
            IO.File.Delete(file)
        End Try

        ' Both recipients end up in one To header joined by ", ", so the lookup passes that whole
        ' value.
        Dim message As String = LastMessageTo("attach@localhost, attach2@localhost")
        Assert.Contains("multipart/mixed", message)
        Assert.Contains(Path.GetFileName(file), message)
        ' The text part is the base64 of the UTF-8 body, on a line of its own.
        Assert.Contains(vbLf & Convert.ToBase64String(Encoding.UTF8.GetBytes("本文です")) & vbLf, message)
        Assert.Contains(Convert.ToBase64String(Encoding.UTF8.GetBytes("attached order data")), message)
    End Sub
End Class
