Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports BizCardWEB

''' <summary>
''' An external character is found and put into a card field while editing (seeded card of demo /
''' yamazaki01, 山崎 一郎, and the external characters F040 to F044 of font type 0).
''' </summary>
Public Class GaijiTests

    ''' <summary>The query that opens the external character input page for yamazaki01's front side, as the edit page sends it.</summary>
    Private Shared Function CardQuery() As String
        ' Loads the test configuration and then sets up a cipher, so that the card keys can be
        ' encrypted the way the edit page sends them.
        clsSettingXML.ini(ConfigPath())
        Dim cipher As New clsCipher_Decording()
        cipher.ini()
        Dim keys As New List(Of String)
        ' Each key and value pair is encrypted and then percent-escaped, so that any character the
        ' cipher produces keeps its meaning inside a query string.
        For Each kv In {({"sSyainNo", "yamazaki01"}), ({"sMeishiNo", "1"}), ({"lPrintSide", "0"}), ({"lKigawari", "0"})}
            keys.Add(kv(0) & "=" & Uri.EscapeDataString(cipher.EncryptString(kv(1))))
        Next
        ' The result has the form
        ' "sSyainNo=<enc>&sMeishiNo=<enc>&lPrintSide=<enc>&lKigawari=<enc>&backPage_search=Edit_ListMSD.aspx".
        ' Only the back page is sent unencrypted.
        Return String.Join("&", keys) & "&backPage_search=Edit_ListMSD.aspx"
    End Function

    <Fact>
    Public Sub ExternalCharacterGoesIntoTheCardsName()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        Dim input As String = WebClient.Text(browser.GetPage("Edit_InputGaiji.aspx?" & CardQuery()))
        ' The input page embeds the card's current name values in the page. It also offers
        ' sNameSei as a field that can take a character.
        Assert.Contains("""sNameSei"":""山崎""", input)
        Assert.Contains("<option value = ""sNameSei"" >", input)
        Dim form As New List(Of String)
        ' Only the hidden inputs before the frmBack form are gathered, so the back form's fields
        ' are not posted to the register page. Each match adds a name and then its value, which
        ' gives the flat name/value list that Post takes.
        For Each m As Match In Regex.Matches(input.Substring(0, input.IndexOf("name=""frmBack""")), "<input type=""hidden"" name=""([^""]*)"" value=""([^""]*)"">")
            form.AddRange({m.Groups(1).Value, m.Groups(2).Value})
        Next

        ' The window asks for the candidates of the 2nd character of the name (崎).
        Dim launch As String = "?sGaijiNo=1&Index=2&sNameSei=" & Uri.EscapeDataString("山崎") & "&sNameMei=&windowmode=1"
        ' The launch page only hands on to the check page. The test then requests the check page
        ' directly with the same query, where Index=2 picks the 2nd character of sNameSei.
        Assert.Contains("Edit_CheckOyamojiExist.aspx", WebClient.Text(browser.GetPage("Edit_LaunchGaiji.aspx" & launch)))
        Dim check = browser.GetPage("Edit_CheckOyamojiExist.aspx" & launch)
        ' The character at that position has candidates, so the check redirects to the candidate
        ' list searched by parent character.
        Assert.StartsWith("/cgi/Edit_ListGaiji.aspx?way=oyamoji", check.Headers.Location.OriginalString)
        ' Following the redirect gives the candidate list page.
        Dim candidates As String = browser.Follow(check)
        ' Each candidate calls SetGaijiProc with the slot number (1, from sGaijiNo), the code, and
        ' an image path of the form GaijiImg/0/<first two characters of the code>/<code>.jpg.
        Assert.Contains("SetGaijiProc('1','F041','../GaijiImg/0/F0/F041.jpg')", candidates)
        ' The candidate's image is served as JPEG.
        Assert.Equal("image/jpeg", browser.GetPage("../GaijiImg/0/F0/F041.jpg").Content.Headers.ContentType.MediaType)

        ' a code with a quote is refused, and the error page leads back to the card search
        Dim refused = browser.Post("Edit_GaijiRegister.aspx", form.Concat({"selGaiji1", "sNameSei", "txtIndex1", "2", "hdnGaijiCode1", "F04'"}).ToArray())
        ' The refused post is a redirect, and following it gives the error page.
        Assert.Contains("action=""Edit_SearchMSD.aspx""", browser.Follow(refused))
        ' The same hidden fields are sent again, plus slot 1: field sNameSei, character position
        ' 2, code F041.
        form.AddRange({"selGaiji1", "sNameSei", "txtIndex1", "2", "hdnGaijiCode1", "F041"})
        Dim register = browser.Post("Edit_GaijiRegister.aspx", form.ToArray())
        ' A successful register redirects back to Edit.aspx in Edit_Mode 4.
        Assert.StartsWith("/cgi/Edit.aspx?Edit_Mode=4", register.Headers.Location.OriginalString)

        ' Reopening the input page with the same query shows what was stored: the character's
        ' image and position 2 in slot 1.
        Dim again As String = WebClient.Text(browser.GetPage("Edit_InputGaiji.aspx?" & CardQuery()))
        Assert.Contains("src=""../GaijiImg/0/F0/F041.jpg""", again)
        Assert.Contains("name=""txtIndex1"" value=""2""", again)
    End Sub

    ''' <summary>
    ''' Each case searches slot 3 in one way and expects exactly these codes, in page order, joined
    ''' by commas.
    ''' </summary>
    <Theory>
    <InlineData("way=yomi&yomi=%E3%81%AA%E3%81%B9", "F043,F044")>
    <InlineData("way=kaku&kakufrom=15&kakuto=15", "F042")>
    <InlineData("way=oyamoji&oyamoji=%E9%AB%98", "F040")>
    Public Sub CandidatesAreFoundByReadingStrokesOrParentCharacter(query As String, codes As String)
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        ' GaijiNo=3 is the slot number, which the page echoes back as the first argument of
        ' SetGaijiProc.
        Dim html As String = WebClient.Text(browser.GetPage("Edit_ListGaiji.aspx?" & query & "&GaijiNo=3&windowmode=1"))

        ' Keeps only the code argument of each candidate, in the order the candidates appear on
        ' the page.
        Dim found = Regex.Matches(html, "SetGaijiProc\('3','([^']*)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value)
        Assert.Equal(codes, String.Join(",", found))
    End Sub

    <Fact>
    Public Sub CharacterPositionBeyondTheNameIsRefused()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        ' Index=5 points past the end of a two-character surname.
        Dim response = browser.GetPage("Edit_CheckOyamojiExist.aspx?sGaijiNo=1&Index=5&sNameSei=" & Uri.EscapeDataString("山崎") & "&sNameMei=&windowmode=1")

        ' The error page names the surname and refuses positions from the 3rd character on.
        Assert.Contains("山崎さまのお名前には3文字以上登録できません", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub StrokeSearchWithoutANumberAndInputWithoutACardAreRefused()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")

        ' A stroke count that is not a number sends the user to ErrPage instead of running a
        ' search.
        Assert.Contains("ErrPage.aspx", browser.GetPage("Edit_ListGaiji.aspx?way=kaku&kakufrom=abc&kakuto=3&GaijiNo=1").Headers.Location.OriginalString)
        ' Without a card query, the input page cannot read the external character information and
        ' leads to an error message.
        Assert.Contains("外字情報が取得できませんでした", browser.Follow(browser.GetPage("Edit_InputGaiji.aspx")))
    End Sub

    <Fact>
    Public Sub MasterSearchIsForTheProductionSideOnly()
        Dim production As New WebClient()
        ' Organization "0" is the production side, the only one expected to reach the master
        ' search.
        production.SignIn("0", "Seisaku0", "seisaku", "Seisaku1234")
        Dim html As String = WebClient.Text(production.GetPage("gaiji_Search.aspx"))
        Assert.Contains("action=""Gaiji_List.aspx""", html)
        ' Checks that no %Name% placeholder is left unreplaced anywhere in the page.
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", html)

        Dim customer As New WebClient()
        customer.SignIn("demo", "demo", "admin", "Admin1234")
        ' The customer administrator is redirected to a page saying there is no access right.
        Assert.Contains("アクセス権がありません", customer.Follow(customer.GetPage("gaiji_Search.aspx")))
    End Sub

    <Fact>
    Public Sub ParentCharacterConditionMatchesEachCharacterAndKeepsSurrogatePairsWhole()
        ' Each character becomes its own equality test, and the tests are joined with OR.
        Assert.Equal("sOyamoji = '山' OR sOyamoji = '崎'", clsWebCommon.makeOyamojiWhere("山崎"))
        ' A surrogate pair is kept as one character and written as an N'' Unicode literal with a
        ' binary Japanese collation.
        Assert.Equal("sOyamoji = N'𠮷' COLLATE Japanese_90_BIN2", clsWebCommon.makeOyamojiWhere("𠮷"))
        ' A quote is doubled inside its literal, so the input "A'" yields the condition "sOyamoji
        ' = ''''" for the quote.
        Assert.Equal("sOyamoji = 'A' OR sOyamoji = ''''", clsWebCommon.makeOyamojiWhere("A'"))
        ' An empty input gives an empty condition rather than a dangling comparison.
        Assert.Equal("", clsWebCommon.makeOyamojiWhere(""))
    End Sub
End Class
