''' <summary>The visit destinations master (tblAddMaster) of the signed-in organization.</summary>
Public Class VisitDestinationTests

    ''' <summary>
    ''' The edit page gets only the first pair of fields, so callers must start with sOfficeID and
    ''' its value. The register post then sends print side 0, type 1 and sort 0 ahead of all the
    ''' caller's pairs.
    ''' </summary>
    Private Shared Function Register(browser As WebClient, mode As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post("ADD_Edit.aspx", {"Edit_Mode", mode, "backPage", "ADD_List.aspx", "sOrgaID", "demo"}.Concat(fields.Take(2)).ToArray()))
        Return WebClient.Text(browser.Post("ADD_Register.aspx", {"Token", TokenOf(edit), "Edit_Mode", mode, "sOrgaID", "demo", "lPrintSide", "0", "lType", "1", "lSort", "0"}.Concat(fields).ToArray()))
    End Function

    Private Shared Function List(browser As WebClient, Optional officeID As String = "") As String
        ' lPrintSide -1 and lType 0 add no condition on those columns, as the last test shows.
        ' Only the organization, and the office ID when given, filter the list.
        Return WebClient.Text(browser.Post("ADD_List.aspx", "Search", "ADD_Search.aspx", "sOfficeID", officeID, "lPrintSide", "-1", "lType", "0"))
    End Function

    <Fact>
    Public Sub AdministratorRegistersEditsAndDeletesVisitDestinations()
        Dim browser As WebClient = SignedIn()
        Assert.Contains("action=""ADD_List.aspx""", WebClient.Text(browser.GetPage("ADD_Search.aspx")))
        ' Insert mode I: T16A is given an address and T16B a phone number.
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sOfficeID", "T16A", "sOfficeName", "本社T16", "sAddressNm1", "東京都千代田区"))
        Assert.Contains("データを正常に登録しました。", Register(browser, "I", "sOfficeID", "T16B", "sOfficeName", "支店T16", "sTelA1", "06-1111-2222"))

        ' Update mode U loads T16B with its old name before Register replaces it.
        Dim edit As String = WebClient.Text(browser.Post("ADD_Edit.aspx", "Edit_Mode", "U", "sOrgaID", "demo", "sOfficeID", "T16B"))
        Assert.Contains("value=""支店T16""", edit)
        Assert.Contains("データを正常に登録しました。", Register(browser, "U", "sOfficeID", "T16B", "sOfficeName", "大阪支店T16"))

        Dim listed As String = List(browser)
        Assert.Contains("本社T16", listed)
        Assert.Contains("大阪支店T16", listed)
        ' The old name is part of the new one, so the check looks for it alone between tags.
        Assert.DoesNotContain(">支店T16<", listed)

        ' After T16A is deleted it is gone from the full list, while filtering by T16B still finds
        ' the renamed row.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("ADD_Delete.aspx", "sOrgaID", "demo", "sOfficeID", "T16A")))
        Assert.DoesNotContain("本社T16", List(browser))
        Assert.Contains("大阪支店T16", List(browser, "T16B"))
    End Sub

    <Fact>
    Public Sub RegisterWithoutDisplayNameOffersToEditTheInputAgain()
        Dim browser As WebClient = SignedIn()
        ' An empty display name fails the register. The page offers 再編集, whose ButtonProc(1) posts
        ' back to the edit page.
        Dim result As String = Register(browser, "I", "sOfficeID", "T16E", "sOfficeName", "")
        Assert.Contains("登録に失敗しました。", result)
        Assert.Contains("必須項目が入力されていません。", result)
        Assert.Contains("value=""再編集"" onclick=""ButtonProc(1);""", result)
        Assert.Contains("action=""ADD_Edit.aspx""", result)

        ' the re-edit button sends the organization back and the input comes again; opened afresh, the page is empty
        Dim again As String = WebClient.Text(browser.Post("ADD_Edit.aspx", FormFields(result, "frmBack", "Edit_Mode", "")))
        ' The refilled edit page shows the typed office ID, a bare post to the edit page shows
        ' none of it, and a delete with an empty office ID is refused.
        Assert.Contains("NAME=""sOfficeID"" VALUE=""T16E""", again)
        Assert.DoesNotContain("T16E", WebClient.Text(browser.Post("ADD_Edit.aspx")))
        Assert.Contains("このデータは削除できません。", WebClient.Text(browser.Post("ADD_Delete.aspx", "sOrgaID", "demo", "sOfficeID", "")))
    End Sub

    <Fact>
    Public Sub ExportWritesTheSearchedRowsToACsvFile()
        ' T16X is expected in the test data under the name checked below, so the export reports a
        ' count of 1.
        Dim page As String = WebClient.Text(SignedIn().Post("ADD_Export.aspx", "Search", "ADD_Search.aspx", "sOfficeID", "T16X", "lPrintSide", "-1", "lType", "0"))
        Assert.Contains("件数: 1", page)
        Dim csv As String = ExportedFile(page)
        ' The text begins with the byte order mark U+FEFF and a header of column names, with
        ' values quoted.
        Assert.StartsWith(ChrW(&HFEFF) & "sOrgaID,sOfficeID,sOfficeName,", csv)
        Assert.Contains("""demo"",""T16X"",""出力用T16""", csv)
    End Sub

    <Fact>
    Public Sub ImportRegistersTheRowsOfTheUploadedFile()
        Dim browser As WebClient = SignedIn()
        ' The header names the columns in file order, with lType last. Each data row below must
        ' keep that order.
        Dim header As String = "sOrgaID,sOfficeID,sOfficeName,lPrintSide,lSort,sAddressNm1,sYubin1,sAddressA1,sAddressB1,sAddressC1,sTelFaxA1,sTelFaxB1,sTelFaxC1,sTelFaxD1,sTelFaxE1,sTelFaxF1,sReserveA,sReserveB,lType"
        Dim page As String = ImportAndWait(browser, "ADD_Import.aspx", "add.csv", header & vbCrLf &
            "demo,T16I1,名古屋T16,0,1,名古屋市,460-0001,,,,052-111-1111,,,,,,,,1" & vbCrLf &
            "demo,T16I2,福岡T16,1,2,福岡市,812-0001,,,,,,,,,,,,2" & vbCrLf)
        ' Both rows are imported, and each is found by its office ID.
        Assert.Contains("取込処理が完了しました。", page)
        Assert.Contains("名古屋T16", List(browser, "T16I1"))
        Assert.Contains("福岡T16", List(browser, "T16I2"))

        ' A row with an empty sOfficeName is refused as missing a required field.
        page = ImportAndWait(browser, "ADD_Import.aspx", "add.csv", header & vbCrLf & "demo,T16I3,,0,1,,,,,,,,,,,,,,1" & vbCrLf)
        Assert.Contains("必須項目が入力されていません。", page)
    End Sub

    Private Shared Function CheckMessage(ParamArray values As String()) As String
        ' Passes RegisterCheckMessage the table, the organization and a complete demo row, with
        ' the caller's pairs as overrides.
        Return RegisterCheckMessage(tblAddMaster.tableName, "demo",
            {"sOrgaID", "demo", "sOfficeID", "C16", "sOfficeName", "名", "lPrintSide", "0", "lType", "1", "lSort", "0"}, values)
    End Function

    <Fact>
    Public Sub CheckPassesACompleteRowOfTheOwnOrganization()
        ' The base row alone must pass.
        Assert.Equal("", CheckMessage())
    End Sub

    ''' <summary>
    ''' One column is broken per case: an empty name, print side 2, type 4, another organization, a
    ''' full-width office ID and a vertical bar in the address. The message must name the column.
    ''' </summary>
    <Theory>
    <InlineData("sOfficeName", "", "%DataCheck_Msg_Err006%")>
    <InlineData("lPrintSide", "2", "%DataCheck_Msg_Err111%")>
    <InlineData("lType", "4", "%DataCheck_Msg_Err115%")>
    <InlineData("sOrgaID", "other", "%DataCheck_Msg_Err005%")>
    <InlineData("sOfficeID", "ＯＦ１", "%DataCheck_Msg_Err016%")>
    <InlineData("sAddressNm1", "a|b", "%Common_Msg_alert013%")>
    Public Sub CheckRefusesARowWithAWrongValue(column As String, value As String, expected As String)
        Dim message As String = CheckMessage(column, value)
        Assert.Contains(expected, message)
        Assert.Contains(column, message)
    End Sub

    <Fact>
    Public Sub ListShowsTheOwnOrganizationsRowsAndAllSidesAndTypesByDefault()
        Dim connection As clsDBConnection = OpenDatabase()
        Dim check As DataCheck_base = DataCheck_base.GetInstance(tblAddMaster.tableName)
        ' Here Proc_init also takes the posted search fields, the same ones List sends, with
        ' office ID X1.
        check.Proc_init(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}}, New Dictionary(Of String, String) From {{"sOrgaID", "demo"}},
                        New Dictionary(Of String, String) From {{"Search", "ADD_Search.aspx"}, {"sOfficeID", "X1"}, {"lPrintSide", "-1"}, {"lType", "0"}})
        Dim where As String = check.createPageWhere(New clsDataTable(tblAddMaster.tableName, connection))
        connection.DBClose()
        ' The office filter and the own organization appear in the condition, while -1 and 0 add
        ' nothing for print side and type.
        Assert.Contains("sOfficeID = N'X1'", where)
        Assert.Contains("sOrgaID = N'demo'", where)
        Assert.DoesNotContain("lPrintSide", where)
        Assert.DoesNotContain("lType", where)
    End Sub
End Class
