''' <summary>The period change (upload of the employee file, its check, the period change program, deleting the file).</summary>
Public Class KigawariTests

    ''' <summary>
    ''' The column names that the upload expects in the file's first line, in this order.
    ''' </summary>
    Private Const Header As String = "sOrgaID,sSyainNo,sBusho,sNameSei,sNameMei,sEMail,iCompetence,sKanriID,sHiKanriID"

    Private Shared Function Upload(browser As WebClient, csv As String) As String
        ' Sends the CSV as a UTF-8 file upload in the form field userfile.
        Return WebClient.Text(browser.PostFile("Kigawari_Upload.aspx", "userfile", "kigawari.csv", Text.Encoding.UTF8.GetBytes(csv)))
    End Function

    <Fact>
    Public Sub AdministratorUploadsRunsTheChangeAndDeletesTheFile()
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstadmin", "Mstadmin1")
        Assert.Contains("アップロードが完了しました", Upload(browser, Header & vbCrLf & """mst"",""mst02"",""T25部"",""石井"",""二郎"",""mst02@localhost"",""0"",""0"",""0""" & vbCrLf))
        ' The menu shows the uploaded file stored under upload/, named after the organization.
        Assert.Contains("upload/mst.csv", WebClient.Text(browser.GetPage("Kigawari_Menu.aspx")))

        Dim launch = WebClient.Text(browser.Post("Kigawari_Launch.aspx"))
        Assert.Contains("期替わり処理を起動しました", launch)
        ' The launch answer carries a numeric value in fileName, which every progress request
        ' sends back together with isSecond=true.
        Dim processId = Text.RegularExpressions.Regex.Match(launch, "name=""fileName"" value=""([0-9]+)""").Groups(1).Value
        Dim progress As String = ""
        ' Polls every half second, up to 30 times (about 15 seconds), and stops as soon as the
        ' page reports completion.
        For i As Integer = 1 To 30
            Threading.Thread.Sleep(500)
            progress = WebClient.Text(browser.Post("Kigawari_Launch.aspx", "isSecond", "true", "fileName", processId))
            If progress.Contains("完了") Then Exit For
        Next
        ' One row was processed and none failed.
        Assert.Contains("完了 処理件数：1件 エラー件数：0件", progress)

        ' The department from the file now shows for mst02 in the user list.
        Assert.Contains("T25部", WebClient.Text(browser.Post("ADM_List.aspx", "Search", "ADM_Search.aspx", "iRecvAplyMail", "", "sSyainNo", "mst02")))

        Assert.Contains("期替わりデータを削除しました", WebClient.Text(browser.Post("Kigawari_Delete.aspx")))
        ' After the delete, the menu offers the upload again.
        Assert.Contains("#uploadfile", WebClient.Text(browser.GetPage("Kigawari_Menu.aspx")))
    End Sub

    <Fact>
    Public Sub AFileWithAnEmptyRequiredColumnIsNotAccepted()
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstkanri", "Mstkanri1")
        ' The sKanriID column is empty, and the error names that column.
        Dim answer = Upload(browser, Header & vbCrLf & """mst"",""mst01"",""x"",""青木"",""一郎"",""mst01@localhost"",""0"","""",""0""" & vbCrLf)
        Assert.Contains("アップロードしたファイルに誤りがあります", answer)
        Assert.Contains("列名sKanriID", answer)
    End Sub

    <Fact>
    Public Sub AnEmployeeIsSentAwayFromThePeriodChange()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "user01", "User1234")
        Assert.Contains("Common_Msg_Err002", browser.GetPage("Kigawari_Menu.aspx").Headers.Location.OriginalString)
    End Sub
End Class
