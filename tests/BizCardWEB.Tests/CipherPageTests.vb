''' <summary>stringCipher_Decording, a page that hashes a fixed value with clsCipher_Decording.HashPassword,
''' writes the result to the debug log and names no template, so it ends on the error page.</summary>
Public Class CipherPageTests

    <Fact>
    Public Sub PageRunsAndEndsOnTheErrorPageForWantOfATemplate()
        Dim browser As New WebClient()
        Dim response = browser.GetPage("stringCipher_Decording.aspx")
        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("Master_Page_Message001", response.Headers.Location.ToString())
        Assert.Contains("表示する画面が指定されていません。", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub HashOfThePagesValueIsTheIteratedSha256()
        OpenDatabase().DBClose()
        Dim cipher As New clsCipher_Decording()
        cipher.ini()
        ' SHA-256 of (previous + "2" + "2__a"), 1000 times from "2__a", as lower-case hex.
        Assert.Equal("75810748ff0ac467c8c3d5ed277571b6c2138320514615cd937d135724bdc4a3", cipher.HashPassword("2__a", "2"))
    End Sub
End Class
