Imports System.Text.RegularExpressions

''' <summary>
''' The import program (importDos.exe, delimportDos.exe) that the Import pages start with the
''' CSV file they saved: it checks and registers (or deletes) the rows and reports through the
''' import log the pages read.
''' </summary>
Public Class ImportProgramTests

    Private Const UsersHeader As String = "sOrgaID,sSyainNo,sPassword,iCompetence,sBusho,sNameSei,sNameMei,sEMail,sKanriID,iRecvAplyMail"

    <Fact>
    Public Sub ImportPageRunsTheProgramThatRegistersTheRows()
        Dim page As String = ImportAndWait(SignedIn(), "ADM_Import.aspx", "users.csv", UsersHeader & vbCrLf &
            "demo,t39a,T39pass01,0,営業部,取込,一郎,t39a@example.com,K39,0" & vbCrLf &
            "demo,t39b,T39pass02,0,経理部,取込,二郎,t39b@example.com,K39,1" & vbCrLf)

        Assert.Contains("取込処理が完了しました。", page)
        ' the agency mode of the settings has an imported user change the password at the first sign-in
        ChangePasswordTests.SignInToTheChangePage(New WebClient(), "demo", "t39a", "T39pass01", "0")
        ChangePasswordTests.SignInToTheChangePage(New WebClient(), "demo", "t39b", "T39pass02", "0")
    End Sub

    <Fact>
    Public Sub RowsTheCheckRefusesStopTheImportWithItsMessage()
        Dim page As String = ImportAndWait(SignedIn(), "ADM_Import.aspx", "users.csv", UsersHeader & vbCrLf &
            "demo,t39c,T39pass03,0,営業部,,三郎,t39c@example.com,K39,0" & vbCrLf)

        Assert.Contains("エラー終了", page)
        Assert.Contains("必須項目が入力されていません。", page)
        Assert.Contains("sNameSei", page)
        Assert.Contains("ErrPage.aspx", New WebClient().SignIn("demo", "demo", "t39c", "T39pass03").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub DeleteImportDeletesTheRowsAndListsTheRefusedOnes()
        Dim page As String = ImportAndWait(SignedIn(), "ADM_DelImport.aspx", "delete.csv",
            "sOrgaID,sSyainNo,iCompetence" & vbCrLf & "demo,t13delimp,0" & vbCrLf & "demo,t39nosuch,0" & vbCrLf)

        Assert.Contains("一括削除が完了しました。", page)
        Assert.Contains("ErrPage.aspx", New WebClient().SignIn("demo", "demo", "t13delimp", "T13pass01").Headers.Location.OriginalString)
        Dim link As Match = Regex.Match(page, "<A HREF=""[^""]*?(work/[^""]+err\.csv)""")
        Assert.True(link.Success, "the result names no file of refused rows")
        Using client As New Net.Http.HttpClient()
            Dim refused As String = client.GetStringAsync(New Uri(New Uri(WebClient.BaseUrl), "/" & link.Groups(1).Value)).Result
            Assert.Contains("""demo"",""t39nosuch""", refused)
            Assert.DoesNotContain("t13delimp", refused)
        End Using
    End Sub
End Class
