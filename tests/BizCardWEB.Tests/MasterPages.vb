Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The steps the master pages share: the edit page's token, an import that is
''' followed until it ends, an export's file, and the program's own classes set up on the
''' repository's settings for the checks called directly.
''' </summary>
Public Module MasterPages

    ''' <summary>A browser signed in as the seeded administrator of demo (or another user).</summary>
    Public Function SignedIn(Optional orgaID As String = "demo", Optional orgaPassword As String = "demo",
                             Optional syainNo As String = "admin", Optional password As String = "Admin1234") As WebClient
        Dim browser As New WebClient()
        Dim answer = browser.SignIn(orgaID, orgaPassword, syainNo, password)
        Assert.Equal(Net.HttpStatusCode.Found, answer.StatusCode)
        Return browser
    End Function

    ''' <summary>The page the signed-in user's menu offers under the link to the page, reached through that link.</summary>
    Public Function FollowMenuLink(browser As WebClient, page As String) As String
        Dim link As Match = Regex.Match(WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")), "href=""(" & Regex.Escape(page) & "[^""]*)""")
        Assert.True(link.Success, "the menu offers no link to " & page)
        Return WebClient.Text(browser.GetPage(link.Groups(1).Value))
    End Function

    ''' <summary>The edit token the edit page hands to its register page.</summary>
    Public Function TokenOf(editPage As String) As String
        Dim token As Match = Regex.Match(editPage, "name=""Token"" value=""([^""]+)""", RegexOptions.IgnoreCase)
        Assert.True(token.Success, "the edit page carries no token")
        Return token.Groups(1).Value
    End Function

    ''' <summary>Uploads the CSV text to the import page and asks again, as its page does, until the import ends.</summary>
    Public Function ImportAndWait(browser As WebClient, importPage As String, fileName As String, csv As String) As String
        Dim page As String = WebClient.Text(browser.PostFile(importPage, "userfile", fileName, New UTF8Encoding(False).GetBytes(csv)))
        Dim file As String = Regex.Match(page, "name=""fileName"" value=""([^""]*)""").Groups(1).Value
        Assert.NotEqual("", file)
        For i As Integer = 1 To 100
            If Not page.Contains("if (""False"" != ""True"")") Then Return page
            Threading.Thread.Sleep(300)
            page = WebClient.Text(browser.Post(importPage, "isSecond", "true", "fileName", file))
        Next
        Return page
    End Function

    ''' <summary>The text of the file the export page links to.</summary>
    Public Function ExportedFile(exportPage As String) As String
        Dim link As Match = Regex.Match(exportPage, "<A HREF=""[^""]*?(Export\\[^""]+)""")
        Assert.True(link.Success, "the export page links to no file")
        Using client As New HttpClient()
            Dim url As New Uri(New Uri(WebClient.BaseUrl), "/" & link.Groups(1).Value.Replace("\", "/"))
            Return Encoding.UTF8.GetString(client.GetByteArrayAsync(url).Result)
        End Using
    End Function

    ''' <summary>The repository's settings (src/Config/BCPConfig.xml) loaded for the program's classes.</summary>
    Public Sub LoadSettings()
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While dir IsNot Nothing AndAlso Not System.IO.File.Exists(Path.Combine(dir.FullName, "start.sh"))
            dir = dir.Parent
        End While
        clsSettingXML.ini(Path.Combine(dir.FullName, "src", "Config", "BCPConfig.xml"))
    End Sub

    ''' <summary>The settings loaded and a connection to the running database open.</summary>
    Public Function OpenDatabase() As clsDBConnection
        LoadSettings()
        Dim connection As New clsDBConnection()
        Assert.True(connection.DBConnect())
        Return connection
    End Function

    ''' <summary>A row of the table's columns, each empty unless given.</summary>
    Public Function RowOf(table As clsDataTable, ParamArray values As String()) As Dictionary(Of String, String)
        Dim row As New Dictionary(Of String, String)
        For Each column As String In table.GetColumns()
            row.Add(column, "")
        Next
        For i As Integer = 0 To values.Length - 1 Step 2
            row(values(i)) = values(i + 1)
        Next
        Return row
    End Function

    ''' <summary>
    ''' The table's register check on one row (the base row with the given columns changed), for a user of
    ''' the organization; the message it gives, which is empty exactly when the check passes.
    ''' </summary>
    Public Function RegisterCheckMessage(tableName As String, orgaID As String, baseRow As String(), ParamArray values As String()) As String
        Dim connection As clsDBConnection = OpenDatabase()
        Dim rows As New List(Of Dictionary(Of String, String)) From {RowOf(New clsDataTable(tableName, connection), baseRow)}
        For i As Integer = 0 To values.Length - 1 Step 2
            rows(0)(values(i)) = values(i + 1)
        Next
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tableName)
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", orgaID}}, New Dictionary(Of String, String) From {{"sOrgaID", orgaID}})
        Dim message As String = ""
        Dim passed As Boolean = check.registerDataChecklist(rows, message, connection, Nothing)
        connection.DBClose()
        Assert.Equal(message = "", passed)
        Return message
    End Function
End Module
