''' <summary>J25: the period change (upload of the employee file, its check, the period change program, deleting the file).</summary>
Public Class J25KigawariTests

    Private Const Header As String = "sOrgaID,sSyainNo,sBusho,sNameSei,sNameMei,sEMail,iCompetence,sKanriID,sHiKanriID"

    <Fact>
    Public Sub AdministratorUploadsRunsTheChangeAndDeletesTheFile()
        Dim client = SignedInClient("mst", "Mst12345", "mstadmin", "Mstadmin1")
        Dim upload = PostFile(client, "Kigawari_Upload.aspx", Header & vbCrLf & """mst"",""mst02"",""T25部"",""石井"",""二郎"",""mst02@localhost"",""0"",""0"",""0""" & vbCrLf)
        Assert.Contains("アップロードが完了しました", upload)
        Assert.Contains("upload/mst.csv", client.GetStringAsync(WebClient.BaseUrl & "Kigawari_Menu.aspx").Result)

        Dim launch = client.PostAsync(WebClient.BaseUrl & "Kigawari_Launch.aspx", New Net.Http.StringContent("")).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("期替わり処理を起動しました", launch)
        Dim processId = Text.RegularExpressions.Regex.Match(launch, "name=""fileName"" value=""([0-9]+)""").Groups(1).Value
        Dim progress As String = ""
        For i As Integer = 1 To 30
            Threading.Thread.Sleep(500)
            progress = client.PostAsync(WebClient.BaseUrl & "Kigawari_Launch.aspx", New Net.Http.FormUrlEncodedContent(New Dictionary(Of String, String) From {
                {"isSecond", "true"}, {"fileName", processId}})).Result.Content.ReadAsStringAsync().Result
            If progress.Contains("完了") Then Exit For
        Next
        Assert.Contains("完了 処理件数：1件 エラー件数：0件", progress)

        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstadmin", "Mstadmin1")
        Assert.Contains("T25部", WebClient.Text(browser.Post("ADM_List.aspx", "Search", "ADM_Search.aspx", "iRecvAplyMail", "", "sSyainNo", "mst02")))

        Assert.Contains("期替わりデータを削除しました", client.PostAsync(WebClient.BaseUrl & "Kigawari_Delete.aspx", New Net.Http.StringContent("")).Result.Content.ReadAsStringAsync().Result)
        Assert.Contains("#uploadfile", client.GetStringAsync(WebClient.BaseUrl & "Kigawari_Menu.aspx").Result)
    End Sub

    <Fact>
    Public Sub AFileWithAnEmptyRequiredColumnIsNotAccepted()
        Dim client = SignedInClient("mst", "Mst12345", "mstkanri", "Mstkanri1")
        Dim upload = PostFile(client, "Kigawari_Upload.aspx", Header & vbCrLf & """mst"",""mst01"",""x"",""青木"",""一郎"",""mst01@localhost"",""0"","""",""0""" & vbCrLf)
        Assert.Contains("アップロードしたファイルに誤りがあります", upload)
        Assert.Contains("列名sKanriID", upload)
    End Sub

    <Fact>
    Public Sub AnEmployeeIsSentAwayFromThePeriodChange()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        Assert.Contains("Common_Msg_Err002", browser.GetPage("Kigawari_Menu.aspx").Headers.Location.OriginalString)
    End Sub
End Class
