Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The production side (organization 0, seisaku05) downloads the order data of chosen orders
''' for production, exports the searched orders through the search page's buttons (Export, Export_Kanri,
''' ...), and imports the delivered data (Delivered_Search, Delivered_Import) through the import program;
''' the order list's import (Import on the order table) and the result page's form for the corrected rows
''' of a refused import (Import_ErrorData) start it too. The rows used are the seeded copies 9021 to 9023
''' and 9031 of tanaka01's order.
''' </summary>
Public Class OrderExportImportTests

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

        ' the searched orders as a file of all their columns, for each export button of the search page, which
        ' posts the search form to its page; the page leads back to the search
        Dim exports As String() = Regex.Matches(search, "SearchProc\('(Export[^']*)'\)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal({"Export.aspx", "Export_Kanri.aspx", "Export_Calling.aspx", "Export_GaikinHattyu.aspx"}, exports)
        For Each page As String In exports
            Dim export As String = WebClient.Text(browser.Post(page, FormFields(search, "frm", "lState", "-1", "sOrgaID", "hanbai", "sOrderNo", "t9022")))
            Assert.Contains("<h2>発注履歴出力</h2>", export)
            Assert.Contains("<form name=""frmBack"" action=""RRK_Search.aspx""", export)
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
        ' the order itself is marked delivered, not a new history row added under its number
        Assert.Equal("1", DbValue("select count(*) from RRK_EX where sOrderNo='hanbai_202405011000t9023_9023'"))
        Assert.Equal("1", DbValue("select iDelivered from RRK_EX where nRowNo=9023 and sPTorderNo='PT-T12'"))
        Assert.Equal("hanbai", DbValue("select sOrgaID from RRK_EX where nRowNo=9023"))
    End Sub

    <Fact>
    Public Sub DeliveredImportRefusesRowsWithoutAnOrderNumber()
        Dim csv As String = "sOrderNo,sPTorderNo,sPTorderSEQ,iPTOrderNum,dPTOrderTanka,iPTOrderPrice" & vbCrLf & ",PT-T12X,1,100,12.5,1250" & vbCrLf
        Dim page As String = ImportAndWait(ProductionSide(), "Delivered_Import.aspx", "delivered.csv", csv)
        Assert.DoesNotContain("取込処理が完了しました。", page)
        Assert.Equal("0", DbValue("select count(*) from RRK_EX where sPTorderNo='PT-T12X'"))
    End Sub

    <Fact>
    Public Sub OrderListImportsOrderResultsAndTheCorrectedRowsOfARefusedImport()
        Dim browser As WebClient = ProductionSide()
        Dim list As String = WebClient.Text(browser.Post("RRK_List.aspx", FormFields(WebClient.Text(browser.GetPage("RRK_Search.aspx")), "frm", "lState", "-1", "sOrgaID", "hanbai", "sOrderNo", "t9031")))
        Const header As String = "sOrderNo,sPTorderNo,sPTorderSEQ,iPTOrderNum,dPTOrderTanka,iPTOrderPrice"
        ' the order list's import starts the import program on the order table; a row without an order number refuses the file
        Dim page As String = Upload(browser, list, "frmImport",
                                    header & vbCrLf & ",PT-T12E,1,100,12.5,1250" & vbCrLf & "hanbai_202405011000t9031_9031,PT-T12E,1,100,12.5,1250" & vbCrLf)
        Assert.Matches("name=""fileName"" value=""RRK_EX_[^""]+_import\.csv""", page)
        Assert.Contains("エラー終了", page)
        Assert.Equal("0", DbValue("select iDelivered from RRK_EX where nRowNo=9031"))
        ' the refused rows are kept for the error data import, but are no download
        Using client As New Net.Http.HttpClient()
            Assert.Equal(Net.HttpStatusCode.Forbidden, client.GetAsync(New Uri(New Uri(WebClient.BaseUrl), "/work/filedata_error_b.csv")).Result.StatusCode)
        End Using

        ' the result page's error data form takes the corrected rows, and leads back to the search
        Dim corrected As String = Upload(browser, page, "frmErrorData", header & vbCrLf & "hanbai_202405011000t9031_9031,PT-T12E,1,100,12.5,1250" & vbCrLf)
        Assert.Contains("取込処理が完了しました。", corrected)
        Assert.Contains("<form name=""frmBack"" action=""RRK_Search.aspx""", corrected)
        Assert.Equal("1", DbValue("select iDelivered from RRK_EX where nRowNo=9031 and sPTorderNo='PT-T12E'"))
    End Sub

    <Fact>
    Public Sub OrderResultImportsAreForTheProductionSideOnly()
        Dim browser As WebClient = SignedIn("hanbai", "demo", "hadmin", "Admin1234")
        ' an organization's administrator exports its orders as the production side does, but its order list offers no import
        Dim search As String = WebClient.Text(browser.GetPage("RRK_Search.aspx"))
        Assert.Contains("SearchProc('Export_Kanri.aspx')", search)
        Dim list As String = WebClient.Text(browser.Post("RRK_List.aspx", FormFields(search, "frm", "lState", "-1", "sOrderNo", "t9031")))
        Assert.Contains("hanbai_202405011000t9031_9031", list)
        Assert.DoesNotContain("action=""Import.aspx""", Regex.Replace(list, "<!--.*?-->", "", RegexOptions.Singleline))
        Dim answer = browser.GetPage("Delivered_Search.aspx")
        Assert.Contains("ErrPage.aspx?msg=%25Common_Msg_Err003%25", answer.Headers.Location.ToString())
        answer = browser.PostFile("Delivered_Import.aspx", "userfile", "delivered.csv", New UTF8Encoding(False).GetBytes("sOrderNo" & vbCrLf))
        Assert.Contains("ErrPage.aspx", answer.Headers.Location.ToString())
        Assert.DoesNotContain("_import.csv", WebClient.Text(answer))
    End Sub

    ''' <summary>
    ''' Uploads the CSV text with the page's form (its action and fields) and posts the result page's refresh
    ''' form, as its script does, until the import ends.
    ''' </summary>
    Private Shared Function Upload(browser As WebClient, page As String, formName As String, csv As String) As String
        Dim result As String = WebClient.Text(browser.PostFile(ActionOf(page, formName), "userfile", "results.csv", New UTF8Encoding(False).GetBytes(csv), FormFields(page, formName)))
        For i As Integer = 1 To 100
            If Not result.Contains("if (""False"" != ""True"")") Then Return result
            Threading.Thread.Sleep(300)
            result = WebClient.Text(browser.Post(ActionOf(result, "frmRefresh"), FormFields(result, "frmRefresh")))
        Next
        Return result
    End Function

    Private Shared Function ActionOf(page As String, formName As String) As String
        Return Regex.Match(page, "<form name=""" & formName & """ action=""([^""]*)""").Groups(1).Value
    End Function
End Class
