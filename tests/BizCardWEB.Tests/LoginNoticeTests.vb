Imports System.Net.Http

''' <summary>The notice of the sign-in page, which the production side edits (LoginInfo_Edit) and Login
''' shows from cgi/html/Login_Info.htm.</summary>
Public Class LoginNoticeTests

    <Fact>
    Public Sub ProductionSideEditsTheNoticeThatTheSignInPageShows()
        Dim browser As WebClient = SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        ' The production menu links to the notice editor.
        Assert.Contains("href=""LoginInfo_Edit.aspx""", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        Dim edit As String = WebClient.Text(browser.GetPage("LoginInfo_Edit.aspx"))
        ' The notice is stored as the record with lID 1.
        Assert.Contains("name=""lID"" value=""1""", edit)

        Dim notice As String = "<b>T36</b> 12月29日から1月3日まで休業します。"
        ' The notice holds HTML tags, and the save must keep them as written.
        Dim saved As String = WebClient.Text(browser.Post("LoginInfo_Edit.aspx", "Token", TokenOf(edit), "mode", "edit", "lID", "1", "lMode", "0", "sInfo", notice))
        Assert.Contains("お知らせを更新しました。", saved)
        ' The saved page shows the notice unchanged inside the textarea.
        Assert.Contains(">" & notice & "</textarea>", saved)

        ' A new browser that has not signed in still sees the sign-in page.
        Dim login As String = WebClient.Text(New WebClient().GetPage("Login.aspx"))
        ' The sign-in page embeds the notice file, with a query appended after its name.
        Assert.Contains("<object type=""text/html"" data=""./html/Login_Info.htm?", login)
        Using client As New HttpClient()
            ' The notice file is fetched with a plain HttpClient that has not signed in.
            Dim page As String = client.GetStringAsync(New Uri(New Uri(WebClient.BaseUrl), "html/Login_Info.htm")).Result
            Assert.Contains(notice, page)
        End Using
    End Sub

    <Fact>
    Public Sub EmployeesOfAnOrganizationAreSentAway()
        Dim response = SignedIn().GetPage("LoginInfo_Edit.aspx")
        ' Found is the 302 redirect that sends the employee away.
        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("Common_Msg_Err004", response.Headers.Location.ToString())
    End Sub
End Class
