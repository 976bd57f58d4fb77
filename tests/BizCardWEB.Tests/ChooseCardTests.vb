Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports BizCardWEB

''' <summary>
''' An administrator finds an employee's card and opens it in the edit page, starts a new card for
''' an employee, and edits the cards of organization gaikin one after another (seeded employees yamada01
''' of demo, g001 and g002 of gaikin with their manager mgr01).
''' </summary>
Public Class ChooseCardTests

    ''' <summary>
    ''' Name/value pairs in alternation. ListCards appends the sSyainNo pair. All five selMSD/txtMSD
    ''' criteria are empty, so only the employee number narrows the search.
    ''' </summary>
    Private Shared ReadOnly SearchFields As String() = {
        "Search", "Edit_SearchMSD.aspx", "lPrintSide", "0", "backPage", "Edit_SearchMSD.aspx", "lOrderStatus", "", "lvCheck", "",
        "sMeishiNo", "", "selMSD1", "", "txtMSD1", "", "selMSD2", "", "txtMSD2", "", "selMSD3", "", "txtMSD3", "",
        "selMSD4", "", "txtMSD4", "", "selMSD5", "", "txtMSD5", ""}

    ''' <summary>Sends the card search form of Edit_SearchMSD.aspx with the given employee number.</summary>
    Private Shared Function ListCards(browser As WebClient, syainNo As String) As String
        ' The search page is requested before the list post, as a browser would open it. Its
        ' content is not used.
        browser.GetPage("Edit_SearchMSD.aspx")
        ' Concat builds a new array, so SearchFields stays the same for every call.
        Return WebClient.Text(browser.Post("Edit_ListMSD.aspx", SearchFields.Concat({"sSyainNo", syainNo}).ToArray()))
    End Function

    ''' <summary>The hidden key values of the rows of a list page's form frm, by key name.</summary>
    Private Shared Function RowKeys(html As String, name As String) As List(Of String)
        ' Only the part from the first frm form up to its closing tag is searched, so keys in
        ' other forms are ignored. The page must contain that form.
        Dim form As String = html.Substring(html.IndexOf("<form name=""frm"""))
        form = form.Substring(0, form.IndexOf("</form>"))
        ' The match is case-insensitive, with value directly after NAME. Matches come in page
        ' order, so index i of each key is row i when every row carries each key once.
        Return Regex.Matches(form, "NAME=""" & name & """ value=""([^""]*)""", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ''' <summary>The five card keys of row i, as the list's edit button hands them to Edit.aspx.</summary>
    Private Shared Function EditFields(html As String, i As Integer, ParamArray more As String()) As String()
        Dim fields As New List(Of String)
        ' The five keys are taken in a fixed order. Their values are posted back exactly as the
        ' list holds them, still encrypted, which is why the tests pass them through Decrypt
        ' before comparing.
        For Each key As String In {"sOrgaID", "sSyainNo", "sMeishiNo", "lPrintSide", "lKigawari"}
            fields.AddRange({key, RowKeys(html, key)(i)})
        Next
        ' Extra pairs such as Edit_Mode and backPage follow the keys.
        fields.AddRange(more)
        Return fields.ToArray()
    End Function

    ''' <summary>
    ''' Each call first loads settings from ConfigPath, then readies a new cipher with ini, and only
    ''' then decrypts one value.
    ''' </summary>
    Private Shared Function Decrypt(value As String) As String
        clsSettingXML.ini(ConfigPath())
        Dim cipher As New clsCipher_Decording()
        cipher.ini()
        Return cipher.DecryptString(value)
    End Function

    <Fact>
    Public Sub AdministratorFindsAnEmployeesCardAndOpensItInTheEditPage()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        ' The partial number "yamada" finds yamada01's card but not user01's.
        Dim list As String = ListCards(browser, "yamada")

        Assert.Contains("山田 花子", list)
        Assert.DoesNotContain(">user01<", list)
        ' No %Name% placeholder text, like the message keys the application uses, may be left
        ' unreplaced in the page.
        Assert.DoesNotMatch("%[A-Za-z][A-Za-z0-9_]*%", list)
        ' The first row's five encrypted keys decrypt to demo, yamada01, 1, 0, 0.
        Assert.Equal({"demo", "yamada01", "1", "0", "0"},
                     {"sOrgaID", "sSyainNo", "sMeishiNo", "lPrintSide", "lKigawari"}.Select(Function(k) Decrypt(RowKeys(list, k)(0))).ToArray())

        Dim edit = browser.Post("Edit.aspx", EditFields(list, 0, "Edit_Mode", "0", "backPage", "Edit_ListMSD.aspx"))
        Assert.Equal(HttpStatusCode.OK, edit.StatusCode)
        Assert.Contains("山田", WebClient.Text(edit))
    End Sub

    <Fact>
    Public Sub EmployeeListsOnlyOwnCards()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "yamada01", "User1234")

        Dim own As String = ListCards(browser, "")
        Assert.Contains("山田 花子", own)
        Assert.Equal(1, RowKeys(own, "sSyainNo").Select(Function(v) Decrypt(v)).Distinct().Count())
        Assert.Contains("該当するデータがありません", ListCards(browser, "user01"))
    End Sub

    <Fact>
    Public Sub AdministratorStartsANewCardForAnEmployee()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        Assert.Contains("action=""Edit_ListADM.aspx""", WebClient.Text(browser.GetPage("Edit_SearchADM.aspx?backPage=Edit_SearchMSD.aspx")))
        Dim list As String = WebClient.Text(browser.Post("Edit_ListADM.aspx", "Search", "Edit_SearchADM.aspx", "sSyainNo", "", "sNameSei", "山田",
                                                         "sNameMei", "", "sBusho", "", "sEMail", "", "iCompetence", "", "sKanriID", "", "sHiKanriID", ""))

        Assert.Contains(">yamada01<", list)
        Assert.Equal("yamada01", Decrypt(RowKeys(list, "sSyainNo")(0)))
        ' The ADM list row carries an empty card number, and it is posted as-is to open the edit
        ' page for a new card.
        Assert.Equal("", RowKeys(list, "sMeishiNo")(0))

        Dim edit = browser.Post("Edit.aspx", EditFields(list, 0, "Edit_Mode", "0", "backPage", "Edit_SearchMSD.aspx"))
        Assert.Equal(HttpStatusCode.OK, edit.StatusCode)
        Assert.Contains("山田", WebClient.Text(edit))
    End Sub

    <Fact>
    Public Sub ContinuousEditOpensTheOneCardFoundAndChangesToAnotherEmployee()
        Dim browser As New WebClient()
        browser.SignIn("gaikin", "demo", "mgr01", "Admin1234")
        Assert.Contains("action=""Edit_ChangeSyainSelect.aspx""", WebClient.Text(browser.GetPage("Edit_ChangeSyainStart.aspx")))
        ' Search fields of the continuous-edit start page. Each post appends the sSyainNo pair.
        Dim fields As String() = {"Search", "Edit_ChangeSyainStart.aspx", "lPrintSide", "0", "sMeishiNo", "", "selMSD1", "", "txtMSD1", ""}

        ' "g00" matches both g001 and g002, so a list of both names comes back.
        Dim both As String = WebClient.Text(browser.Post("Edit_ChangeSyainSelect.aspx", fields.Concat({"sSyainNo", "g00"}).ToArray()))
        Assert.Contains("佐藤 次郎", both)
        Assert.Contains("鈴木 三郎", both)

        ' "g002" matches one card, so instead of a list the answer is a page whose jump form goes
        ' on to Edit.aspx.
        Dim jump As String = WebClient.Text(browser.Post("Edit_ChangeSyainSelect.aspx", fields.Concat({"sSyainNo", "g002"}).ToArray()))
        Assert.Contains("<form name=""jump"" action=""Edit.aspx""", jump)
        Assert.Contains("name=""Edit_ChangeSyain_Mode"" value=""1""", jump)
        ' The jump form carries backPage and lOrderStatus exactly once each, and sSyainNo
        ' encrypted.
        Assert.Single(Regex.Matches(jump, "name=""backPage"""))
        Assert.Single(Regex.Matches(jump, "name=""lOrderStatus"""))
        Assert.Equal("g002", Decrypt(Regex.Match(jump, "name=""sSyainNo"" value=""([^""]*)""").Groups(1).Value))

        ' the edit page opens that card with the employee number field; changing it to g001 opens g001's card
        Dim edit As String = WebClient.Text(browser.Post("Edit.aspx", JumpFields(jump)))
        Assert.Contains("鈴木", edit)
        Assert.Contains("<form name=""editChange"" action=""Edit_ChangeSyainSelect.aspx""", edit)
        ' Posting just sSyainNo g001 answers with a jump page for g001, which is posted on the
        ' same way.
        Dim other As String = WebClient.Text(browser.Post("Edit_ChangeSyainSelect.aspx", "sSyainNo", "g001"))
        Assert.Contains("佐藤", WebClient.Text(browser.Post("Edit.aspx", JumpFields(other))))
    End Sub

    ''' <summary>The fields of the page that jumps on to the edit page, as the browser posts them.</summary>
    Private Shared Function JumpFields(jump As String) As String()
        ' Every hidden input in the whole page is taken as name/value pairs in page order, with
        ' type, name and value in that attribute order. Unlike FormFields, values are not
        ' HTML-decoded.
        Return Regex.Matches(jump, "<input type=""hidden"" name=""([^""]*)"" value=""([^""]*)""", RegexOptions.IgnoreCase).Cast(Of Match)().
            SelectMany(Function(m) {m.Groups(1).Value, m.Groups(2).Value}).ToArray()
    End Function

    <Fact>
    Public Sub EditedCardsListShowsOnlyTheCardsOfThisRound()
        Dim browser As New WebClient()
        browser.SignIn("gaikin", "demo", "mgr01", "Admin1234")
        Assert.DoesNotContain("<h4 class=""""></h4>", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        ' The EditChange=1 list shows g001 but not g002 for mgr01, along with the apply-all call
        ' EditProcMulti('A').
        Dim html As String = WebClient.Text(browser.GetPage("Edit_ChangeSyainList.aspx?EditChange=1"))

        Assert.Contains("佐藤 次郎", html)
        Assert.DoesNotContain("鈴木 三郎", html)
        Assert.Contains("EditProcMulti('A')", html)

        ' the application of the round's card, as the list's apply button starts it (gaikin has an approver)
        Dim order As String = WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(html, "input", RowFields(html, "g001").SelectMany(Function(kv) {kv.Key, kv.Value}).ToArray())))
        ' The order page's frm is posted to the confirm page with lMoskmNum set to 2. The confirm
        ' page's frm is then posted with mode apply.
        Dim confirm As String = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", FormFields(order, "frm", "lMoskmNum", "2")))
        Assert.Contains("処理が完了しました。", WebClient.Text(browser.Post("Edit_ResultApply.aspx", FormFields(confirm, "frm", "mode", "apply"))))
        ' After applying, g001's card 1 has lOrderStatus 1 in MSK.
        Assert.Equal("1", DbValue("select lOrderStatus from MSK where sOrgaID='gaikin' and sSyainNo='g001' and sMeishiNo='1'"))
    End Sub

    <Fact>
    Public Sub EditedCardsListIsEmptyBeforeTheFirstCardOfTheRound()
        Dim browser As New WebClient()
        browser.SignIn("gaikin", "demo", "kacho01", "Admin1234")
        ' kacho01 has no cards in the round yet, so the list shows the no-data message.
        Assert.Contains("該当するデータがありません", WebClient.Text(browser.GetPage("Edit_ChangeSyainList.aspx?EditChange=1")))
    End Sub

    <Fact>
    Public Sub ContinuousEditIsRefusedToAnOrganizationWithoutIt()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        Dim response = browser.GetPage("Edit_ChangeSyainStart.aspx")

        ' For demo the start page redirects to ErrPage, whose text says the function is not
        ' enabled.
        Assert.Contains("ErrPage.aspx", response.Headers.Location.OriginalString)
        Assert.Contains("この機能は使用できない設定になっています", browser.Follow(response))
    End Sub

    <Fact>
    Public Sub ReferenceCardIsChosenFromTheEditPageOnly()
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "admin", "Admin1234")
        Assert.Contains("この機能は使用できない設定になっています", browser.Follow(browser.GetPage("Edit_SearchRefMSD.aspx")))

        Dim list As String = ListCards(browser, "user01")
        browser.Post("Edit.aspx", EditFields(list, 0, "Edit_Mode", "0", "backPage", "Edit_ListMSD.aspx"))
        Assert.Contains("action=""Edit_ListRefMSD.aspx""", WebClient.Text(browser.GetPage("Edit_SearchRefMSD.aspx?hiddenApplyFlg=0&backPage_search=Edit_ListMSD.aspx")))
        Dim refs As String = WebClient.Text(browser.Post("Edit_ListRefMSD.aspx", "Search", "Edit_SearchRefMSD.aspx", "reference", "1", "flgList", "1",
                                                         "lPrintSide", "0", "hiddenApplyFlg", "0", "backPage_search", "Edit_ListMSD.aspx", "sSyainNo", "yamada01", "sMeishiNo", ""))

        Assert.Contains("山田 花子", refs)
        ' Rows of the reference list carry Edit_Mode 14 for the post back to the edit page.
        Assert.Contains("name=""Edit_Mode"" value=""14""", refs)
        Assert.Equal("yamada01", Decrypt(RowKeys(refs, "sSyainNo")(0)))
        ' the list to go back to reaches the edit page as it came, quotes and all
        refs = WebClient.Text(browser.Post("Edit_ListRefMSD.aspx", "reference", "1", "flgList", "1", "lPrintSide", "0", "hiddenApplyFlg", "0",
                                           "backPage_search", "Edit_ListMSD.aspx?sNameSei=""山田""", "sSyainNo", "yamada01"))
        ' The double quotes of backPage_search come back HTML-escaped as &quot; in the backPage
        ' hidden value.
        Assert.Contains("name=""backPage"" value=""Edit_ListMSD.aspx?sNameSei=&quot;山田&quot;""", refs)
    End Sub

    <Fact>
    Public Sub ReferenceCardsContentsComeIntoTheCardBeingEdited()
        ' ref01 edits card 1, presses reference, picks card 2 and saves: card 1 keeps its keys and gets card 2's department
        Dim browser As New WebClient()
        browser.SignIn("demo", "demo", "ref01", "User1234")
        Dim list As String = ListCards(browser, "")
        ' The row picked is the one whose sMeishiNo decrypts to 1. The card is opened as the
        ' list's edit button would open it.
        Dim openCard1 As String() = EditFields(list, RowKeys(list, "sMeishiNo").FindIndex(Function(v) Decrypt(v) = "1"), "Edit_Mode", "0", "backPage", "Edit_ListMSD.aspx")
        Dim edit As String = WebClient.Text(browser.Post("Edit.aspx", openCard1))
        Assert.Contains("var default_sBusyoNm1 = ""企画部"";", edit)

        ' Edit_Mode 7 on the edit form answers with a redirect. Following it gives the reference
        ' search page, whose frm is posted unchanged.
        Dim search As String = browser.Follow(browser.Post("Edit.aspx", FormFields(edit, "frm", "Edit_Mode", "7", "lPAPR_MODE", "0")))
        Dim refs As String = WebClient.Text(browser.Post("Edit_ListRefMSD.aspx", FormFields(search, "frm")))
        ' Card 2's five encrypted keys replace the keys in frmRef, so Edit.aspx loads card 2's
        ' contents.
        Dim card2 As Integer = RowKeys(refs, "sMeishiNo").FindIndex(Function(v) Decrypt(v) = "2")
        Dim chosen As New List(Of String)
        For Each key As String In {"sOrgaID", "sSyainNo", "sMeishiNo", "lPrintSide", "lKigawari"}
            chosen.AddRange({key, RowKeys(refs, key)(card2)})
        Next
        Dim referenced As String = WebClient.Text(browser.Post("Edit.aspx", FormFields(refs, "frmRef", chosen.ToArray())))
        Assert.Contains("var default_sBusyoNm1 = ""海外事業部"";", referenced)
        ' The page shows card 2's department while still showing card number 1.
        Assert.Contains("名刺No.: 1<", referenced)

        ' Edit_Mode 2 saves. Reopening card 1 with the same keys shows the department it got from
        ' card 2.
        browser.Post("Edit.aspx", FormFields(referenced, "frm", "Edit_Mode", "2", "lPAPR_MODE", "0"))
        Assert.Contains("var default_sBusyoNm1 = ""海外事業部"";", WebClient.Text(browser.Post("Edit.aspx", openCard1)))
    End Sub

    ''' <summary>The hidden and text fields of a page's form, and the card values its script puts into the inputs, with changes.</summary>
    Private Shared Function FormFields(html As String, formName As String, ParamArray changes As String()) As String()
        ' The lazy match runs from the named form to its first closing tag, and Singleline lets it
        ' span lines. If no form matches, Value is empty and no input fields are taken.
        Dim form As String = Regex.Match(html, "<form name=""" & formName & """.*?</form>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Value
        Dim fields As New Dictionary(Of String, String)
        ' Only hidden and text inputs written as type, name, value are read. Values are
        ' HTML-decoded, so &quot; is posted back as a quote.
        For Each m As Match In Regex.Matches(form, "<input type=""(?:hidden|text)"" name=""([^""]*)"" value=""([^""]*)""", RegexOptions.IgnoreCase)
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' Script defaults from anywhere in the page overwrite same-named inputs. For example,
        ' default_sBusyoNm1 sets sBusyoNm1.
        For Each m As Match In Regex.Matches(html, "var default_(\w+) = ""([^""]*)"";")
            fields(m.Groups(1).Value) = m.Groups(2).Value
        Next
        ' changes must come in name/value pairs. They are applied last, so they win over form and
        ' script values.
        For i As Integer = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        ' The dictionary is flattened to name, value pairs, with each name once.
        Return fields.SelectMany(Function(f) {f.Key, f.Value}).ToArray()
    End Function
End Class
