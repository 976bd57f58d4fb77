Imports System.Text.RegularExpressions

''' <summary>The external characters master (tblGaiji), kept by the production side (organization "0").</summary>
Public Class GaijiMasterTests

    ''' <summary>
    ''' Organization "0" is the production side, the only one shown opening the external characters
    ''' master.
    ''' </summary>
    Private Shared Function ProductionSide() As WebClient
        Return SignedIn("0", "Seisaku0", "seisaku", "Seisaku1234")
    End Function

    ''' <summary>
    ''' An insert passes an empty lID. The register post then uses whatever number the edit page
    ''' renders.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, lID As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("Gaiji_Edit.aspx", "Edit_Mode", mode, "backPage", "Gaiji_List.aspx", "lID", lID))
        ' Only digits are taken. If the edit page shows no number, lID is sent empty.
        lID = Regex.Match(edit, "NAME=""lID"" VALUE=""(\d+)""").Groups(1).Value
        Return WebClient.Text(browser.Post("Gaiji_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "backPage", "Gaiji_List.aspx", "lID", lID}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, ParamArray fields As String()) As String
        Return WebClient.Text(browser.Post("Gaiji_List.aspx", {"Search", "Gaiji_Search.aspx"}.Concat(fields).ToArray()))
    End Function

    <Fact>
    Public Sub ProductionSideRegistersEditsAndDeletesExternalCharacters()
        Dim browser As WebClient = ProductionSide()
        ' The page name is written in lower case here, and the test relies on that URL still
        ' reaching the search form.
        Assert.Contains("action=""Gaiji_List.aspx""", WebClient.Text(browser.GetPage("gaiji_Search.aspx")))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sYomi", "たかT", "sOyamoji", "高", "lKakuNum", "10", "lGaijiType", "1", "sConvFontCode", "E101"))
        ' The conversion code is given in lower case, and the list shows it as "E102".
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "", "sYomi", "さきT", "sOyamoji", "崎", "lKakuNum", "11", "lGaijiType", "1", "sConvFontCode", "e102"))

        Dim listed As String = List(browser, "sYomi", "T")
        ' Both readings end in "T", so this search must find exactly the two characters registered
        ' above. The list order makes ids(1) the 崎 entry, which the next step checks.
        Dim ids = Regex.Matches(listed, "NAME=""lID"" value=""(\d+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(2, ids.Count)
        Assert.Contains(">E102<", listed)

        Assert.Contains("value=""さきT""", WebClient.Text(browser.Post("Gaiji_Edit.aspx", "Edit_Mode", "U", "lID", ids(1))))
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", ids(1), "sYomi", "みさきT", "sOyamoji", "崎", "lKakuNum", "11", "lGaijiType", "2", "sConvFontCode", "E102"))
        ' Deletes the first entry (高), and the search below must no longer find it.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("Gaiji_Delete.aspx", "lID", ids(0))))

        listed = List(browser, "sYomi", "T")
        Assert.DoesNotContain("たかT", listed)
        Assert.Contains("みさきT", listed)
        ' A stroke range of 11 to 11 combined with the reading still finds the updated entry.
        Assert.Contains("みさきT", List(browser, "txtKakuFrom", "11", "txtKakuTo", "11", "sYomi", "T"))
    End Sub

    <Fact>
    Public Sub CustomerOrganizationCannotOpenTheMaster()
        ' The default sign-in belongs to a customer organization. The master answers it with a
        ' redirect to the error page.
        Dim refused = SignedIn().GetPage("gaiji_Search.aspx")
        Assert.Contains("ErrPage.aspx", refused.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub WrongInputIsRefusedWithEachReason()
        ' Three fields are wrong at once: the reading has five characters, the stroke count is 120
        ' and the code "XYZ" is not hexadecimal. Each brings its own message under one failure
        ' notice.
        Dim result As String = Register(ProductionSide(), "I", "", "sYomi", "よみがなが", "sOyamoji", "辺", "lKakuNum", "120", "lGaijiType", "1", "sConvFontCode", "XYZ")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("4文字以内で入力してください。", result)
        Assert.Contains("0～99の範囲の数値で入力してください。", result)
        Assert.Contains("16進数（0～9、A～F）で入力してください。", result)
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedCharactersToACsvFile()
        ' The searched reading is not created here, so the row with lID 900 must already be in the
        ' database.
        Dim page As String = WebClient.Text(ProductionSide().Post("Gaiji_Export.aspx", "Search", "Gaiji_Search.aspx", "sYomi", "しゅつ"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        Assert.Contains("lID,sFontCode,sYomi,sOyamoji,lKakuNum,lGaijiType,sConvFontCode", csv)
        ' The font code is exported empty, and every value is quoted.
        Assert.Contains("""900"","""",""しゅつ"",""出"",""5"",""1"",""E900""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersCharactersUnderNewNumbers()
        Dim browser As WebClient = ProductionSide()
        ' lID and sFontCode are left empty in both rows, so the import must give them new numbers
        ' itself.
        Dim page As String = ImportAndWait(browser, "Gaiji_Import.aspx", "gaiji.csv",
            "lID,sFontCode,sYomi,sOyamoji,lKakuNum,lGaijiType,sConvFontCode" & vbCrLf & ",,わたI,渡,12,1,E110" & vbCrLf & ",,さいI,斎,11,2,E111" & vbCrLf)
        Assert.Contains("取込処理が完了しました。", page)
        Dim listed As String = List(browser, "sYomi", "I")
        Assert.Contains("わたI", listed)
        Assert.Contains(">E111<", listed)
    End Sub

    <Fact>
    Public Sub ListSearchesPartsOfTheReadingAndARangeOfStrokes()
        LoadSettings()
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblGaiji.tableName)
        ' An empty lGaijiType and the "Search" marker add no condition to the WHERE clause.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "0"}}, New Dictionary(Of String, String) From {{"sOrgaID", "0"}},
                        New Dictionary(Of String, String) From {{"Search", "Gaiji_Search.aspx"}, {"sYomi", "たか"}, {"txtKakuFrom", "3"}, {"txtKakuTo", "10"}, {"lGaijiType", ""}})
        Dim where As String = check.createPageWhere(New clsDataTable(tblGaiji.tableName, connection))
        connection.DBClose()
        ' The reading becomes an N'' LIKE literal with wildcards at both ends, and the two stroke
        ' bounds are combined into one bracketed range.
        Assert.Equal("sYomi LIKE N'%たか%' AND ( lKakuNum >= 3 AND lKakuNum <= 10 )", where)
    End Sub
End Class
