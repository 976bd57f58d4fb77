Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' J12: the production side (organization 0, seisaku05) downloads the order data of chosen orders
''' for production, exports the searched orders (Export, Export_Kanri, ...), and imports the delivered
''' data (Delivered_Search, Delivered_Import) through the import program; Import starts that program
''' for the table it is given. The rows used are the seeded copies 9021 to 9023 of tanaka01's order.
''' </summary>
Public Class J12OrderExportImportTests

    Private Shared Function ProductionSide() As WebClient
        Return SignedIn("0", "Seisaku0", "seisaku05", "Seisaku1234")
    End Function

    <Fact>
    Public Sub ProductionSideDownloadsOrderDataAndExportsOrders()
        Dim browser As WebClient = ProductionSide()
        Dim search As String = WebClient.Text(browser.GetPage("RRK_Search.aspx"))
        Assert.Contains("<OPTION VALUE=""hanbai"">販売株式会社</OPTION>", search)
        Assert.DoesNotMatch(Unreplaced, Shown(search))
        Dim list As String = WebClient.Text(browser.Post("RRK_List.aspx", FormFields(search, "frm", "lState", "-1", "sOrgaID", "hanbai", "sSyainNo", "tanaka01")))
        Assert.Contains("hanbai_202405011000t9021_9021", list)
        Assert.Contains("<input type=""checkbox"" name=""chkSentaku""", list)

        ' the order data of the chosen order: an encrypted file for production; the order is now ordered (3)
        Dim download As String = WebClient.Text(browser.Post("RRK_OrderDownload.aspx", "Search", "RRK_List.aspx", "backPage", "RRK_List.aspx",
                                                             "hdnMode", "", "nRowNo", "9021", "sUketsukeNameSei", "制作", "sUketsukeNameMei", "五郎"))
        Assert.Contains("件数: 1", download)
        Assert.Matches("<A HREF=""[^""]*work\\order\\[^""]*\.bwd"">", download)
        Assert.Equal("3", DbValue("select lState from RRK_EX where nRowNo=9021"))
        Assert.Equal("制作", DbValue("select sUketsukeNameSei from RRK_EX where nRowNo=9021"))

        ' the searched orders as a file of all their columns, for each of the export pages
        For Each page As String In {"Export.aspx", "Export_Kanri.aspx", "Export_Calling.aspx", "Export_GaikinHattyu.aspx"}
            Dim export As String = WebClient.Text(browser.Post(page, FormFields(search, "frm", "lState", "-1", "sOrgaID", "hanbai", "sOrderNo", "t9022")))
            Assert.Contains("<h2>発注履歴出力</h2>", export)
            Assert.DoesNotMatch(Unreplaced, Shown(export))
            Assert.Contains("件数: 1", export)
            Assert.Contains("hanbai_202405011000t9022_9022", ExportedFile(export))
        Next
    End Sub

    <Fact>
    Public Sub DeliveredDataImportMarksTheOrderDelivered()
        Dim browser As WebClient = ProductionSide()
        Assert.Contains("action=""Delivered_Import.aspx""", WebClient.Text(browser.GetPage("Delivered_Search.aspx")))
        Dim csv As String = "sOrderNo,sPTorderNo,sPTorderSEQ,iPTOrderNum,dPTOrderTanka,iPTOrderPrice" & vbCrLf &
                            "hanbai_202405011000t9023_9023,PT-T12,1,100,12.5,1250" & vbCrLf
        Dim page As String = ImportAndWait(browser, "Delivered_Import.aspx", "delivered.csv", csv)
        Assert.Contains("取込処理が完了しました。", page)
        Assert.Equal("1", DbValue("select iDelivered from RRK_EX where sOrderNo='hanbai_202405011000t9023_9023' and sPTorderNo='PT-T12'"))
    End Sub

    <Fact>
    Public Sub DeliveredImportRefusesRowsWithoutAnOrderNumber()
        Dim csv As String = "sOrderNo,sPTorderNo,sPTorderSEQ,iPTOrderNum,dPTOrderTanka,iPTOrderPrice" & vbCrLf & ",PT-T12X,1,100,12.5,1250" & vbCrLf
        Dim page As String = ImportAndWait(ProductionSide(), "Delivered_Import.aspx", "delivered.csv", csv)
        Assert.DoesNotContain("取込処理が完了しました。", page)
        Assert.Equal("0", DbValue("select count(*) from RRK_EX where sPTorderNo='PT-T12X'"))
    End Sub

    <Fact>
    Public Sub ImportStartsTheImportProgramForTheTableItIsGiven()
        Dim page As String = WebClient.Text(ProductionSide().PostFile("Import.aspx", "userfile", "delivered.csv",
                                            New UTF8Encoding(False).GetBytes("sOrderNo" & vbCrLf),
                                            "tableName", RRK_EX.tableName, "backPage", "Delivered_Search.aspx"))
        Assert.Matches("name=""fileName"" value=""RRK_EX_[^""]+_import\.csv""", page)
    End Sub

    <Fact>
    Public Sub DeliveredPagesAreForTheProductionSideOnly()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "hadmin", "Admin1234")
        Dim answer = browser.GetPage("Delivered_Search.aspx")
        Assert.Contains("ErrPage.aspx?msg=%25Common_Msg_Err003%25", answer.Headers.Location.ToString())
        answer = browser.PostFile("Delivered_Import.aspx", "userfile", "delivered.csv", New UTF8Encoding(False).GetBytes("sOrderNo" & vbCrLf))
        Assert.Contains("ErrPage.aspx", answer.Headers.Location.ToString())
        Assert.DoesNotContain("_import.csv", WebClient.Text(answer))
    End Sub
End Class
