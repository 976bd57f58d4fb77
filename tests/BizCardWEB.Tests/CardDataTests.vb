''' <summary>The card data master (MSD) of the signed-in organization, with an organization of its own (w6msd).</summary>
Public Class CardDataTests

    ''' <summary>
    ''' Header order for every import row CardsCsv builds. A column here gets a value only from the
    ''' defaults below or from the card string; otherwise its field is left empty.
    ''' </summary>
    Private Shared ReadOnly Columns As String() = ("sOrgaID,sSyainNo,sMeishiNo,lPrintSide,lKigawari,lPatternID,sBusyoNm1,sBusyoNm2,sBusyoNm3,sSikakuNm1,sSikakuNm2,sRubiSei,sRubiMei,sNameSei,sNameMei," &
        "sKeitai,sPasoID,sEmail,sURL,sFree1,sFree2,sFree3,sFree4,sKeitai2,sKeitai3,sEmail2,sEmail3,sFree5,sFree6,sFree7,sFree8,sFree9,sFree10,sGaiji,sJidori,sYakuNm1,sYakuNm2,sVmail," &
        "sKaisyaNm,sSosikiNm,sQuotation,lSeiOut,lMeiOut,lMoskmID,dMoskmDate,sMoskmKaisyaNm,sMoskmKaisyaBusyo,sMoskmNameSei,sMoskmNameMei,sBiko,dLastPrintDate,lMoskmNum,lTantoID," &
        "lOrderStatus,sBikoSeisaku,sHaisoCode,sBusho,dSCDAY,sBikoHacchu,dHasoDate,lApproval,sShinseiSyainNo,sShoninSyainNo,sHaisoName,sHaisoAdd1,sHaisoAdd2,sHaisoAdd3,sHaisoContact," &
        "sSeikyuCode,sHaisoSendName,sHaisoYubin,dShinseiDate,sApprovalSyainNo,lPAPR_MODE,lHaisoType,sSeikyuName,sGenkaCode,sSeikyuSyainNo,dApprovalDate,lHiyoFutan").Split(","c)

    ''' <summary>The import file: a header of the card columns and one row per card, each "column=value;...".</summary>
    Private Shared Function CardsCsv(ParamArray cards As String()) As String
        ' The first line is the header: the column names joined with commas, unquoted.
        Dim lines As New List(Of String) From {String.Join(",", Columns)}
        For Each card As String In cards
            ' Every card starts from these defaults: organization w6msd, card number 1, pattern 1,
            ' and zero for the listed l-columns. Any pair in the card string overrides them.
            Dim values As New Dictionary(Of String, String) From {
                {"sOrgaID", "w6msd"}, {"sMeishiNo", "1"}, {"lPrintSide", "0"}, {"lKigawari", "0"}, {"lPatternID", "1"}, {"lSeiOut", "1"}, {"lMeiOut", "1"},
                {"lOrderStatus", "0"}, {"lPAPR_MODE", "0"}, {"lApproval", "0"}, {"lHaisoType", "0"}, {"lHiyoFutan", "0"}, {"lMoskmID", "0"}, {"lMoskmNum", "0"}, {"lTantoID", "0"}}
            ' Each column whose name starts with "d" (dMoskmDate, dLastPrintDate, dSCDAY,
            ' dHasoDate, dShinseiDate, dApprovalDate) gets the same date-time text unless the card
            ' string sets it.
            For Each column As String In Columns.Where(Function(c) c.StartsWith("d"))
                values(column) = "2024/01/01 0:00:00"
            Next
            ' "sSyainNo=t15a;sNameSei=名刺" splits at ";" and then at "=". Every piece must contain
            ' "=", and a value ends at its next "=" or ";". A later pair for the same column
            ' replaces an earlier one.
            For Each pair As String In card.Split(";"c)
                values(pair.Split("="c)(0)) = pair.Split("="c)(1)
            Next
            ' Fields are written in Columns order with no quoting, so card values must not contain
            ' commas or the following columns would shift.
            lines.Add(String.Join(",", Columns.Select(Function(c) If(values.ContainsKey(c), values(c), ""))))
        Next
        ' Rows are joined with CRLF, and the text ends with a CRLF after the last row.
        Return String.Join(vbCrLf, lines) & vbCrLf
    End Function

    ''' <summary>
    ''' Searches by one employee number with an empty card number and returns the list page's text,
    ''' in which the tests look for the shown names.
    ''' </summary>
    Private Shared Function List(browser As WebClient, syainNo As String) As String
        Return WebClient.Text(browser.Post("MSD_List.aspx", "Search", "MSD_Search.aspx", "sSyainNo", syainNo, "sMeishiNo", ""))
    End Function

    <Fact>
    Public Sub CardDataIsImportedListedExportedAndDeleted()
        ' Before importing, the search page must offer the import form to this organization's
        ' administrator.
        Dim browser As WebClient = SignedIn("w6msd", "W6msd123", "w6admin", "W6Admin12")
        Assert.Contains("action=""MSD_Import.aspx""", WebClient.Text(browser.GetPage("MSD_Search.aspx")))

        ' Both cards are card number 1 of w6msd and differ only in employee number, name and
        ' department.
        Dim page As String = ImportAndWait(browser, "MSD_Import.aspx", "cards.csv",
            CardsCsv("sSyainNo=t15a;sNameSei=名刺;sNameMei=一郎;sBusyoNm1=営業部", "sSyainNo=t15b;sNameSei=名刺;sNameMei=二郎;sBusyoNm1=経理部"))
        Assert.Contains("名刺データの取込が完了しました。", page)
        Assert.Contains("ExportADM_", page)
        Assert.Contains(">名刺 一郎<", List(browser, "t15a"))
        Assert.Contains(">名刺 二郎<", List(browser, "t15b"))

        ' The export posts the same search fields as List, so only t15a's card is written: a count
        ' of 1.
        Dim export As String = WebClient.Text(browser.Post("MSD_Export.aspx", "Search", "MSD_Search.aspx", "sSyainNo", "t15a", "sMeishiNo", ""))
        Assert.Contains("件数: 1", export)
        ' The exported row begins with the three quoted keys in Columns order: sOrgaID, sSyainNo,
        ' sMeishiNo.
        Assert.Contains("""w6msd"",""t15a"",""1""", ExportedFile(export))

        ' A delete is keyed by all five card keys. Afterwards t15a lists nothing while t15b's card
        ' is still listed, so only the keyed card went.
        Assert.Contains("このデータは正常に削除されました。", WebClient.Text(browser.Post("MSD_Delete.aspx",
            "sOrgaID", "w6msd", "sSyainNo", "t15a", "sMeishiNo", "1", "lPrintSide", "0", "lKigawari", "0", "backPage", "MSD_List.aspx")))
        Assert.Contains("該当するデータがありません。", List(browser, "t15a"))
        Assert.Contains(">名刺 二郎<", List(browser, "t15b"))
    End Sub

    <Fact>
    Public Sub ImportRefusesACardWhosePatternIsMissing()
        ' lPatternID=99 overrides the default pattern 1. The import then ends in error, and the
        ' message names the missing pattern's ID.
        Dim page As String = ImportAndWait(SignedIn("w6msd", "W6msd123", "w6admin", "W6Admin12"), "MSD_Import.aspx", "cards.csv",
            CardsCsv("sSyainNo=t15c;sNameSei=名刺;sNameMei=三郎;lPatternID=99"))
        Assert.Contains("エラー終了", page)
        Assert.Contains("パターンファイルが見つかりません。", page)
        Assert.Contains("パターンID:99", page)
    End Sub

    <Fact>
    Public Sub DeletingACardThatDoesNotExistIsRefused()
        ' These are the same five keys as a successful delete, but for an employee number no
        ' import created, so the page refuses.
        Dim result As String = WebClient.Text(SignedIn("w6msd", "W6msd123", "w6admin", "W6Admin12").Post("MSD_Delete.aspx",
            "sOrgaID", "w6msd", "sSyainNo", "t15none", "sMeishiNo", "1", "lPrintSide", "0", "lKigawari", "0"))
        Assert.Contains("このデータは削除できません。", result)
    End Sub
End Class
