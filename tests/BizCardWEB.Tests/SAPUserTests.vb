Imports System.Text.RegularExpressions

''' <summary>The SAP users (tblSAPUser) that the production side keeps for an organization, and the
''' choice of each card's SAP user under its billing code on the apply page and its approval (organization office).</summary>
Public Class SAPUserTests

    Private Shared Function Seisaku() As WebClient
        Return SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
    End Function

    ''' <summary>Registers through the edit page, which names the mode field Edit&amp;#95;Mode (the page puts the mode in place of the text Edit_Mode).</summary>
    Private Shared Function Register(browser As WebClient, mode As String, nRowNo As String, ParamArray fields As String()) As String
        ' Register must post the same mode, organization and row number to the edit page first,
        ' because the register post carries the Token read from that page's form.
        Dim edit As String = WebClient.Text(browser.Post("SAPUser_Edit.aspx", "Edit_Mode", mode, "backPage", "SAPUser_List.aspx", "sOrgaID", "demo", "nRowNo", nRowNo))
        ' The edit page writes the field name with its underscore as the entity &#95;, so the mode
        ' is checked against that escaped name.
        Assert.Contains("name=""Edit&#95;Mode"" value=""" & mode & """", edit)
        ' The caller's fields are name/value pairs that follow the fixed pairs, so a field the
        ' caller repeats comes after the page's own.
        Return WebClient.Text(browser.Post("SAPUser_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "SAPUser_List.aspx", "sOrgaID", "demo", "nRowNo", nRowNo}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, syainNo As String) As String
        ' Search names the search page, and sSyainNo is matched in part, so "T33P" finds both
        ' T33P1 and T33P2.
        Return WebClient.Text(browser.Post("SAPUser_List.aspx", "Search", "SAPUser_Search.aspx", "sOrgaID", "demo", "sSyainNo", syainNo))
    End Function

    Private Shared Function RowNumbers(listed As String) As List(Of String)
        ' The list writes the attribute in capitals as NAME, and the pattern is case-sensitive, so
        ' it has to match that spelling exactly. Row numbers come back in page order.
        Return Regex.Matches(listed, "NAME=""nRowNo"" value=""(\d+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    <Fact>
    Public Sub ProductionSideRegistersEditsAndDeletesSAPUsers()
        Dim browser As WebClient = Seisaku()
        ' The path is menu, then organization choice with md=8, then the SAP user search for demo,
        ' as a production-side user reaches it.
        Assert.Contains("href=""SelectOrga.aspx?md=8""", WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")))
        Assert.Contains("action=""SAPUser_search.aspx""", WebClient.Text(browser.GetPage("SelectOrga.aspx?md=8")))
        Assert.Contains("name=""sOrgaID"" value=""demo""", WebClient.Text(browser.Post("SAPUser_search.aspx", "sOrgaID", "demo")))

        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sCorporateCode", "T33法人A", "sSyainNo", "T33P1", "sName", "山田T33"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sCorporateCode", "T33法人B", "sSyainNo", "T33P2", "sName", "鈴木T33"))
        ' Both registrations differ in corporate code and employee number, so the search for
        ' "T33P" is expected to list exactly two rows.
        Dim numbers As List(Of String) = RowNumbers(List(browser, "T33P"))
        Assert.Equal(2, numbers.Count)

        ' The list is ordered by corporate code: T33法人A (山田) first, T33法人B (鈴木) second.
        Dim edit As String = WebClient.Text(browser.Post("SAPUser_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "nRowNo", numbers(1)))
        Assert.Contains("value=""鈴木T33""", edit)
        ' Updating row numbers(1) renames 鈴木's row. The update keeps the same corporate code and
        ' employee number, so the twin check on insert is not involved.
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", numbers(1), "sCorporateCode", "T33法人B", "sSyainNo", "T33P2", "sName", "鈴木花子T33"))
        ' Deleting numbers(0) removes 山田's row, so the list that follows shows only the renamed
        ' row.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("SAPUser_Delete.aspx", "sOrgaID", "demo", "nRowNo", numbers(0), "backPage", "SAPUser_List.aspx")))

        Dim listed As String = List(browser, "T33P")
        Assert.Contains("鈴木花子T33", listed)
        Assert.DoesNotContain("山田T33", listed)
    End Sub

    <Fact>
    Public Sub RegisterTakesTheBillingCodeTheCorporateCodeNamesAndRefusesATwin()
        Dim browser As WebClient = Seisaku()
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sCorporateCode", "T33法人A", "sSyainNo", "T33D", "sName", "佐藤T33"))
        ' The same corporate code and employee number a second time makes a twin. The page refuses
        ' it and offers the edit form again.
        Dim result As String = Register(browser, "I", "", "sCorporateCode", "T33法人A", "sSyainNo", "T33D", "sName", "二重T33")
        Assert.Contains("該当のデータは既に登録されています。", result)
        Assert.Contains("action=""SAPUser_Edit.aspx""", result)

        Dim connection As clsDBConnection = OpenDatabase()
        Dim table As New clsDataTable(tblSAPUser.tableName, connection)
        ' The row is read straight from tblSAPUser by organization and employee number, so a
        ' second row slipped in by the twin would show up in the count.
        table.DBSelect(table.createWhere(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sSyainNo", "T33D"}}))
        ' The connection is closed before the asserts, because DBSelect has already filled
        ' TableValue.
        connection.DBClose()
        Assert.Equal(1, table.TableValue.Rows.Count)
        ' The billing code is stored from the corporate code. For T33法人A it comes out as S33,
        ' although no billing code was posted.
        Assert.Equal("S33", table.TableValue.Rows(0)("sSeikyuCode"))
        ' The first registration's name survives, so the refused twin changed nothing.
        Assert.Equal("佐藤T33", table.TableValue.Rows(0)("sName"))
    End Sub

    <Fact>
    Public Sub ExportLeavesOutRowNumberAndBillingCode()
        ' The export takes the same search fields as the list. U33X is expected to match exactly
        ' one row, as the count line shows.
        Dim page As String = WebClient.Text(Seisaku().Post("SAPUser_Export.aspx", "Search", "SAPUser_Search.aspx", "sOrgaID", "demo", "sSyainNo", "U33X", "backPage", "SAPUser_List.aspx"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The file starts with a UTF-8 byte order mark and a header that lacks nRowNo and
        ' sSeikyuCode, though the table holds both.
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,sCorporateCode,sSyainNo,sName" & vbCrLf, csv)
        ' Each value is quoted in the exported rows.
        Assert.Contains("""demo"",""T33出力"",""U33X"",""出力T33""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersTheFileAndRefusesRowsOfAnotherOrganization()
        Dim browser As WebClient = Seisaku()
        Dim header As String = "sOrgaID,sCorporateCode,sSyainNo,sName" & vbCrLf
        ' ImportAndWait posts the file and waits for the import to finish. Both rows are accepted,
        ' including T33法人C.
        Dim page As String = ImportAndWait(browser, "SAPUser_Import.aspx?sOrgaID=demo", "sap.csv", header &
            "demo,T33法人A,T33I1,取込一T33" & vbCrLf & "demo,T33法人C,T33I2,取込二T33" & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        Dim listed As String = List(browser, "T33I")
        Assert.Contains("取込一T33", listed)
        Assert.Contains("取込二T33", listed)

        ' This file is posted straight with PostFile, without waiting, and is encoded as UTF-8
        ' without a byte order mark. Its only row names the organization ldap while the form names
        ' demo.
        page = WebClient.Text(browser.PostFile("SAPUser_Import.aspx", "userfile", "sap.csv",
            New Text.UTF8Encoding(False).GetBytes(header & "ldap,T33法人A,T33I3,他社T33" & vbCrLf), "sOrgaID", "demo"))
        ' The whole file is refused on the organization check, so no row of it is written.
        Assert.Contains("ログイン中の企業と異なる企業IDのデータは取り込めません。", page)
        Assert.DoesNotContain("他社T33", List(browser, "T33I3"))
    End Sub

    ''' <summary>The order form's fields with the named field of each row (card) set in turn; the last value serves the rows after.</summary>
    Private Shared Function EachRow(fields As String(), name As String, ParamArray values As String()) As String()
        ' row counts the matches of name, so the n-th field with that name takes values(n) while
        ' values last.
        Dim row As Integer = 0
        For i As Integer = 0 To fields.Length - 1 Step 2
            ' Math.Min keeps the index on the last value. For three sGenkaCode fields and values
            ' "12345", "67890", they get 12345, 67890, 67890. values must hold at least one entry.
            ' The array is changed in place and returned, so chained calls on the same array
            ' overwrite each other.
            If fields(i) = name Then fields(i + 1) = values(Math.Min(row, values.Length - 1)) : row += 1
        Next
        Return fields
    End Function

    <Fact>
    Public Sub ApplicationTakesTheSAPUserChosenInTheBillingUserSearchOfEachCard()
        ' office's administrator applies for the cards of ofc01 and ofc02 from the card list the menu offers
        Dim browser As WebClient = SignedIn("office", "demo", "ofcadmin", "Admin1234")
        ' The search page's address is taken from the menu link, with whatever query the menu puts
        ' on it.
        Dim link As String = Regex.Match(WebClient.Text(browser.GetPage("MenuOrderSystem.aspx")), "href=""(Edit_SearchMSD[^""]*)""").Groups(1).Value
        ' The search form frm is posted as shown, so the list holds the office's cards with the
        ' default criteria.
        Dim list As String = WebClient.Text(browser.Post("Edit_ListMSD.aspx", FormFields(WebClient.Text(browser.GetPage(link)), "frm")))
        Dim rows As String = Regex.Match(list, "<form name=""frm"".*?</form>", RegexOptions.Singleline).Value
        ' the list's rows hold no billing code, so its apply script copies none from them
        Assert.DoesNotContain("name=""sSeikyuCode""", rows)
        ' The apply script copies billing and delivery codes only when the form has them. This
        ' shows the apply takes the path without them.
        Assert.Contains("if (document.frm.sSeikyuCode == undefined && document.frm.sHaisoCode == undefined) {", list)
        Dim keys As New List(Of String) From {"mode", "apply"}
        ' Each key carries the values of all listed cards joined by commas, as the list's script
        ' joins the checked rows. For example, sSyainNo gives "ofc01,ofc02".
        keys.AddRange(Joined(list, "sOrgaID", "sSyainNo", "sMeishiNo", "lPrintSide", "lKigawari", "lOrderStatus"))
        ' a card of the list opens in office's own card edit page
        Dim edit As String = WebClient.Text(browser.Post("Edit.aspx", FormFields(list, "frmEdit", keys.Skip(2).Take(10).Select(Function(v, i) If(i Mod 2 = 0, v, v.Split(","c)(0))).ToArray())))
        Assert.Contains("name=""sKaisyaNm""", edit)
        ' Posting the input form with the joined keys opens the apply page for every listed card
        ' at once.
        Dim order As String = WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(list, "input", keys.ToArray())))
        Assert.Contains("onclick=""JavaScript:clickSelectSeikyu(1);""", order)
        ' The billing change script is taken from the page's own script tag, so the assert reads
        ' the file the page actually loads.
        Dim script As String = Regex.Match(order, "<script src=""\.\./js/(lorsara_seikyu\.js)").Groups(1).Value
        Assert.Contains("function SeikyuChange(", WebClient.Text(browser.GetPage("../js/" & script)))

        ' the second card's search button opens the billing user search of its billing code, whose list hands the user back
        Dim open As Match = Regex.Match(order, "window\.open\('\./([^']*)' \+ val \+ '([^']*)' \+ \$\([^)]*\)\.val\(\) \+ '([^']*)'\+document\.frm\.Token\.value")
        ' The address is rebuilt as part 1 + "1" (second card, row index 1) + part 2 + "S33O" +
        ' part 3 + the apply page's Token.
        Dim search As String = WebClient.Text(browser.GetPage(open.Groups(1).Value & "1" & open.Groups(2).Value & "S33O" & open.Groups(3).Value & TokenOf(order)))
        Assert.Contains("name=""sSeikyuName"" value=""本社経理""", search)
        ' Posting the search form frm lists the SAP users under billing code S33O.
        Dim listed As String = WebClient.Text(browser.Post("SAPUserADM_List.aspx", FormFields(search, "frm")))
        ' The row index i travels on, so the list's script writes the choice back into
        ' sSelectSeikyu1 of the second card.
        Assert.Contains("<input type=""hidden"" name=""i"" value=""1"">", listed)
        Assert.Contains("d.getElementById(""sSelectSeikyu"" + row).value = syain[n].value + "" "" + name[n].value;", listed)
        ' RowFields reads the list row shown for each name. The employee number is later put into
        ' sSeikyuSyainNo, and the number with the name into sSelectSeikyu.
        Dim chosen As Dictionary(Of String, String) = RowFields(listed, "青山一郎")
        Dim outsider As Dictionary(Of String, String) = RowFields(listed, "外部九郎")

        ' a SAP user who is no employee of the organization is refused; the employee ofc01 is taken for both cards
        Dim fields As String() = EachRow(EachRow(EachRow(FormFields(order, "frm", "mode", "apply"), "sSeikyuCode", "S33O"), "sGenkaCode", "12345"), "lMoskmNum", "1")
        ' The first card takes the employee and the second the outsider. The confirmation
        ' redirects to its Err003 message instead of showing the page.
        Dim refused = browser.Post("Order_InfomationConfirm.aspx", EachRow(EachRow(fields, "sSeikyuSyainNo", chosen("sSyainNo"), outsider("sSyainNo")),
                                                                           "sSelectSeikyu", chosen("sSyainNo") & " " & chosen("Name"), outsider("sSyainNo") & " " & outsider("Name")))
        Assert.Contains("Order_InfomationConfirm_Msg_Err003", refused.Headers.Location.ToString())
        ' EachRow overwrites the same array with one value for every card, so the outsider set
        ' just above is replaced on both cards.
        Dim confirm As String = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", EachRow(EachRow(fields, "sSeikyuSyainNo", chosen("sSyainNo")),
                                                                                                    "sSelectSeikyu", chosen("sSyainNo") & " " & chosen("Name"))))
        ' Both cards show the same SAP user, so the count of read-only blocks is 2.
        Assert.Equal(2, Regex.Matches(confirm, "read-only"">\s*ofc01 青山一郎\s*</div>").Count)
        Assert.Contains("処理が完了しました。", WebClient.Text(browser.Post("Edit_ResultApply.aspx", FormFields(confirm, "frm", "mode", "apply"))))
        ' Status 1 is what the apply leaves, and the count ties both cards to ofc01 and cost code
        ' 12345.
        Assert.Equal("2", DbValue("select count(*) from MSK where sOrgaID = 'office' and lOrderStatus = 1 and sSeikyuSyainNo = 'ofc01' and sGenkaCode = '12345'"))
    End Sub

    ''' <summary>The named fields of the rows of the list's form frm, each with the rows' values joined by commas as the list's script joins the checked rows'.</summary>
    Private Shared Function Joined(list As String, ParamArray names As String()) As String()
        ' FormFields gives a flat name, value, name, value array, so pair i sits at 2*i and 2*i+1.
        Dim fields As String() = FormFields(list, "frm")
        ' Each name yields one pair whose value joins every match in page order. A name with no
        ' field gets an empty value.
        Return names.SelectMany(Function(n) {n, String.Join(",", Enumerable.Range(0, fields.Length \ 2).Where(Function(i) fields(2 * i) = n).Select(Function(i) fields(2 * i + 1)))}).ToArray()
    End Function

    <Fact>
    Public Sub ApproverApprovesTwoCardsKeepingEachCardsCostCodeAndSAPUser()
        ' office's administrator applies for the cards of ofc01 and ofc02, each with a cost code of its own and the SAP user ofc01
        Dim browser As WebClient = SignedIn("office", "demo", "ofcadmin", "Admin1234")
        Dim list As String = WebClient.Text(browser.Post("Edit_ListMSD.aspx", FormFields(WebClient.Text(browser.GetPage("Edit_SearchMSD.aspx")), "frm")))
        Dim order As String = WebClient.Text(browser.Post("Edit_InputApply.aspx", FormFields(list, "input", Joined(list, "sOrgaID", "sSyainNo", "sMeishiNo", "lPrintSide", "lKigawari", "lOrderStatus"))))
        ' The cost codes differ per card: ofc01's card gets 12345 and ofc02's 67890.
        Dim fields As String() = EachRow(EachRow(FormFields(order, "frm", "mode", "apply"), "sSeikyuCode", "S33O"), "sGenkaCode", "12345", "67890")
        fields = EachRow(EachRow(EachRow(fields, "lMoskmNum", "1"), "sSeikyuSyainNo", "ofc01"), "sSelectSeikyu", "ofc01 青山一郎")
        Dim confirm As String = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", fields))
        Assert.Contains("処理が完了しました。", WebClient.Text(browser.Post("Edit_ResultApply.aspx", FormFields(confirm, "frm", "mode", "apply"))))

        ' the approval list sends the fields its script names of both cards: the confirmation shows each card's cost code and SAP user
        list = WebClient.Text(browser.Post("Order_ListMSD.aspx", FormFields(WebClient.Text(browser.GetPage("Order_SearchMSD.aspx")), "frm", "lvCheck", "")))
        ' The span from "var keys =" up to the loop holds the key names. Line comments are
        ' stripped so that names in them are not taken as keys.
        Dim script As String = Regex.Replace(Regex.Match(list, "var keys = .*?for \(var k", RegexOptions.Singleline).Value, "//.*", "")
        ' Every double-quoted word in that span is taken as a field name, in script order.
        Dim keys As String() = Regex.Matches(script, """(\w+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
        ' The joined values of both cards go to the confirmation in approval mode, with status 1,
        ' the status the apply left.
        confirm = WebClient.Text(browser.Post("Order_InfomationConfirm.aspx", {"mode", "approval", "Search_OrderStatus", "1"}.Concat(Joined(list, keys)).ToArray()))
        ' Shown gives the page's visible text. The pattern needs 12345 with ofc01 before 67890
        ' with ofc01, so each card keeps its own cost code beside the same SAP user.
        Assert.Matches("原価コード\s+12345\s+SAPユーザー氏名コード\s+ofc01 青山一郎[\s\S]*原価コード\s+67890\s+SAPユーザー氏名コード\s+ofc01 青山一郎", Shown(confirm))
        Assert.Contains("承認しました。", WebClient.Text(browser.Post("Order_ApprovalMSD.aspx", FormFields(confirm, "frm", "mode", "approval"))))
        ' After approval the status is 0. The CASE ties each card's cost code to its employee.
        Assert.Equal("2", DbValue("select count(*) from MSK where sOrgaID = 'office' and lOrderStatus = 0 and sSeikyuSyainNo = 'ofc01' and sGenkaCode = case sSyainNo when 'ofc01' then '12345' else '67890' end"))
    End Sub

    <Fact>
    Public Sub BillingUserSearchWithoutTheEditTokenGoesToTheErrorPage()
        ' The Token value none cannot be an issued token, so the search redirects rather than
        ' showing the billing users.
        Dim response = SignedIn().GetPage("SAPUserADM_Search.aspx?Token=none&sSeikyuCode=S33&i=1")
        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        Assert.Contains("Common_Msg_Err003", response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub ListSearchesByPartAndTheOrganizationExactly()
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblSAPUser.tableName)
        ' The third dictionary holds the search form's fields. sName is empty so that its dropping
        ' from the condition can be checked.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "0"}}, New Dictionary(Of String, String) From {{"sOrgaID", "0"}},
                        New Dictionary(Of String, String) From {{"Search", "SAPUser_Search.aspx"}, {"sOrgaID", "demo"}, {"sSyainNo", "U3"}, {"sName", ""}})
        ' createPageWhere only needs the table to build the condition, so the connection closes
        ' right after.
        Dim where As String = check.createPageWhere(New clsDataTable(tblSAPUser.tableName, connection))
        connection.DBClose()
        ' sSyainNo becomes a LIKE with wildcards on both sides, while sOrgaID is compared exactly.
        Assert.Contains("sSyainNo LIKE N'%U3%'", where)
        Assert.Contains("sOrgaID = N'demo'", where)
        Assert.DoesNotContain("sName", where)
    End Sub
End Class
