''' <summary>The product master with its patterns and prices (search, list, register, edit, delete, export)
''' and the data checks of its three import tables.</summary>
Public Class ProductTests

    ''' <summary>
    ''' Signs in as mstkanri of organization mst.
    ''' </summary>
    Private Function SignedInManager() As WebClient
        Dim browser As New WebClient()
        browser.SignIn("mst", "Mst12345", "mstkanri", "Mstkanri1")
        Return browser
    End Function

    <Fact>
    Public Sub ManagerRegistersAProductWithPatternsAndPricesEditsExportsAndDeletesIt()
        Dim browser = SignedInManager()
        ' A first-time insert page must offer the price field txtPrice200 and pattern 201 as an
        ' option. The markup's upper-case NAME and OPTION are matched exactly.
        Dim edit = WebClient.Text(browser.Post("Product_Edit.aspx", "Edit_Mode", "I", "IsFirstTime", "1"))
        Assert.Contains("NAME=""txtPrice200""", edit)
        Assert.Contains("<OPTION value=""201"">", edit)

        ' Front patterns 101 and 102 are sent in one pipe-separated hidden field, and back pattern
        ' 201 in another. txtPrice100 and txtPrice200 carry the two prices.
        Dim registered = EditAndRegister(browser, "Product_Edit.aspx", {"Edit_Mode", "I", "IsFirstTime", "1"}, "Product_Register.aspx",
                                         "Edit_Mode", "I", "backPage", "Product_Search.aspx", "sOrgaID", "mst", "sProductCode", "T30A", "sName", "T30name",
                                         "lPrintSide", "1", "lTanka", "0", "hdnSelectOmotePTM", "101|102", "hdnSelectUraPTM", "201",
                                         "txtPrice100", "700", "txtPrice200", "1300")
        Assert.Contains("データを正常に登録しました", registered)
        Dim list = WebClient.Text(browser.Post("Product_List.aspx", "Search", "Product_Search.aspx", "sProductCode", "T30A", "lPrintSide", "-1"))
        ' The list shows both prices in one cell, each followed by <BR>: 700 first, then 1300.
        Assert.Contains(">700<BR>1300<BR></td>", list)
        Assert.Contains("value=""T30A""", list)

        ' The update sends chkOAll and chkUAll instead of explicit pattern lists. The list then
        ' shows the all-front label, along with the new prices 750 and 1350.
        Dim changed = EditAndRegister(browser, "Product_Edit.aspx", {"Edit_Mode", "U", "sOrgaID", "mst", "sProductCode", "T30A"}, "Product_Register.aspx",
                                      "Edit_Mode", "U", "backPage", "Product_List.aspx", "sOrgaID", "mst", "sProductCode", "T30A", "sName", "T30name",
                                      "lPrintSide", "0", "lTanka", "0", "chkOAll", "on", "chkUAll", "on", "txtPrice100", "750", "txtPrice200", "1350")
        Assert.Contains("データを正常に登録しました", changed)
        list = WebClient.Text(browser.Post("Product_List.aspx", "Search", "Product_Search.aspx", "sProductCode", "T30A", "lPrintSide", "-1"))
        Assert.Contains(">750<BR>1350<BR></td>", list)
        Assert.Contains("表面すべて", list)

        ' One export names both a tblProduct_ and a tblPriceTable_ file.
        Dim export = WebClient.Text(browser.Post("Product_Export.aspx", "Search", "Product_Search.aspx", "sProductCode", "T30A", "lPrintSide", "-1"))
        Assert.Contains("tblProduct_", export)
        Assert.Contains("tblPriceTable_", export)

        Assert.Contains("正常に削除されました", WebClient.Text(browser.Post("Product_Delete.aspx", "sOrgaID", "mst", "sProductCode", "T30A")))
        ' After the delete, the same search reports that no data was found.
        Assert.Contains("該当するデータがありません", WebClient.Text(browser.Post("Product_List.aspx", "Search", "Product_Search.aspx", "sProductCode", "T30A", "lPrintSide", "-1")))
    End Sub

    <Fact>
    Public Sub AnExistingProductCodeIsNotRegisteredAgain()
        ' Product code MP01 is already stored, so insert mode refuses it.
        Dim page = EditAndRegister(SignedInManager(), "Product_Edit.aspx", {"Edit_Mode", "I"}, "Product_Register.aspx",
                                   "Edit_Mode", "I", "sOrgaID", "mst", "sProductCode", "MP01", "sName", "x", "lPrintSide", "0", "lTanka", "0",
                                   "chkOAll", "on", "chkUAll", "on", "txtPrice100", "1", "txtPrice200", "1")
        Assert.Contains("該当のデータは既に登録されています", page)
    End Sub

    <Fact>
    Public Sub AnImportFileOfNoProductTableIsRefused()
        ' The file is posted straight to the import page. Its foo,bar header matches no product
        ' table, so it is refused as the wrong format.
        Dim page = WebClient.Text(SignedInManager().PostFile("Product_Import.aspx", "userfile", "bad.csv", Text.Encoding.UTF8.GetBytes("foo,bar" & vbCrLf & "1,2" & vbCrLf)))
        Assert.Contains("取り込み形式が異なる", page)
    End Sub

    <Fact>
    Public Sub CheckOfProductRowsNeedsANameAndAValidPrintSide()
        ' An empty sName gives the required-field message Err006; the lPrintSide value 2 accounts
        ' for Err059.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "C1"}, {"sName", ""}, {"lPrintSide", "2"}}}
        Dim errMSG As String = ""

        Assert.False(Check("tblProduct", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("%DataCheck_Msg_Err006%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err059%", errMSG)
    End Sub

    <Fact>
    Public Sub CheckOfPatternRowsRefusesUnknownPatternsBackPatternsOnOneSideAndUnknownProducts()
        ' Three rows: an unknown pattern 999, pattern 201 on an lPrintSide 0 row, and an unknown
        ' product NOSUCH.
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "MP01"}, {"lPrintSide", "0"}, {"lID", "999"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "MP01"}, {"lPrintSide", "0"}, {"lID", "201"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "NOSUCH"}, {"lPrintSide", "1"}, {"lID", "201"}}}
        Dim errMSG As String = ""

        Assert.False(Check("tblProductPTM", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("%DataCheck_Msg_Err062%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err063%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err124%", errMSG)

        ' The same pattern 201 on MP01 passes when lPrintSide is 1.
        Dim good As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "MP01"}, {"lPrintSide", "1"}, {"lID", "201"}}}
        ' errMSG is reset so the second check reports only its own errors.
        errMSG = ""
        Assert.True(Check("tblProductPTM", "mst").registerDataChecklist(good, errMSG, Nothing, Nothing), errMSG)
    End Sub

    <Fact>
    Public Sub CheckOfPriceRowsRefusesUnknownBoxCountsAndTenDigitPrices()
        ' Box count 300 is refused (Err125, row 1). A ten-digit price on box count 100 is refused
        ' (Err126, row 2).
        Dim rows As New List(Of Dictionary(Of String, String)) From {
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "MP01"}, {"lHakoNum", "300"}, {"lPrice", "1"}},
            New Dictionary(Of String, String) From {{"sOrgaID", "mst"}, {"sProductCode", "MP01"}, {"lHakoNum", "100"}, {"lPrice", "1000000000"}}}
        Dim errMSG As String = ""

        Assert.False(Check("tblPriceTable", "mst").registerDataChecklist(rows, errMSG, Nothing, Nothing))
        Assert.Contains("1%DataCheck_str_RowNum%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err125%", errMSG)
        Assert.Contains("2%DataCheck_str_RowNum%", errMSG)
        Assert.Contains("%DataCheck_Msg_Err126%", errMSG)
    End Sub
End Class
