Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Shared steps of the master tests (J24-J31): the program's settings and database for the data check
''' classes called directly, and the edit-then-register step of the master pages.
''' </summary>
Public Module MasterCheckSupport

    ''' <summary>Loads src/Config/BCPConfig.xml (the running program's settings, database included).</summary>
    Public Sub LoadSettings()
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(dir.FullName, "src", "Config", "BCPConfig.xml"))
            dir = dir.Parent
        End While
        BizCardWEB.clsSettingXML.ini(Path.Combine(dir.FullName, "src", "Config", "BCPConfig.xml"))
    End Sub

    ''' <summary>A data check of the table, initialised with the signed-in user row sOrgaID/sSyainNo.</summary>
    Public Function Check(tableName As String, orgaID As String, Optional syainNo As String = "admin", Optional competence As String = "3") As BizCardWEB.DataCheck_base
        LoadSettings()
        Dim dc As BizCardWEB.DataCheck_base = BizCardWEB.DataCheck_base.GetInstance(tableName)
        Dim adm As New Dictionary(Of String, String) From {{"sOrgaID", orgaID}, {"sSyainNo", syainNo}, {"iCompetence", competence}}
        Dim ogm As New Dictionary(Of String, String) From {{"sOrgaID", orgaID}}
        dc.Proc_init(adm, ogm, New Dictionary(Of String, String))
        Return dc
    End Function

    ''' <summary>Opens the edit page with its fields, then posts the register page with the page's token.</summary>
    Public Function EditAndRegister(browser As WebClient, editPage As String, editFields As String(), registerPage As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post(editPage, editFields))
        Dim token As String = Regex.Match(edit, "name=""Token"" value=""([^""]*)""").Groups(1).Value
        Return WebClient.Text(browser.Post(registerPage, {"Token", token}.Concat(fields).ToArray()))
    End Function

    ''' <summary>A client signed in through the sign-in form's target, for the pages that take an uploaded file.</summary>
    Public Function SignedInClient(orgaID As String, orgaPassword As String, syainNo As String, password As String) As Net.Http.HttpClient
        Dim client As New Net.Http.HttpClient(New Net.Http.HttpClientHandler With {.CookieContainer = New Net.CookieContainer(), .AllowAutoRedirect = False})
        client.PostAsync(WebClient.BaseUrl & "autho.aspx", New Net.Http.FormUrlEncodedContent(New Dictionary(Of String, String) From {
            {"sOrgaID", orgaID}, {"sOrgaPassword", orgaPassword}, {"sSyainNo", syainNo}, {"sSyainPassword", password}})).Wait()
        Return client
    End Function

    ''' <summary>Posts the text as the file field userfile (UTF-8 with a byte order mark, as the exports write it).</summary>
    Public Function PostFile(client As Net.Http.HttpClient, page As String, csv As String) As String
        Dim content As New Net.Http.MultipartFormDataContent()
        content.Add(New Net.Http.ByteArrayContent(New Text.UTF8Encoding(True).GetPreamble().Concat(Text.Encoding.UTF8.GetBytes(csv)).ToArray()), "userfile", "upload.csv")
        Return client.PostAsync(WebClient.BaseUrl & page, content).Result.Content.ReadAsStringAsync().Result
    End Function
End Module
