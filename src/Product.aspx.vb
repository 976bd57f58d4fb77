Imports System.IO
Imports System.Web

''' <summary>
''' Export page for the product master. It always exports the product rows matched by the search.
''' When the FennevanProduct setting is anything other than "ON", it also exports the matching
''' tblProductPTM and tblPriceTable rows, each as its own link paragraph.
''' </summary>
Public Class Product_Export
    Inherits Export_PageBase

    ''' <summary>
    ''' Permission gate shared in the same form by all three pages. Competence 0, 1 or 4 is refused,
    ''' and 2 or 5 passes only with product master flag "1". The flag check after the Select applies
    ''' to every competence, so in effect the flag must be "1" and the competence must not be 0, 1
    ''' or 4.
    ''' </summary>
    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim isNotCompetence As Boolean = False
        Try
            ' Integer.Parse throws on a missing or non-numeric competence, and the Catch below
            ' turns that into a refusal. For example, "3" with flag "1" passes, while "2" with
            ' flag "0" is refused.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    isNotCompetence = True
                Case 1
                    isNotCompetence = True
                Case 2
                    If dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'OK
                    Else
                        'NG
                        isNotCompetence = True
                    End If
                Case 5
                    If dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'OK
                    Else
                        'NG
                        isNotCompetence = True
                    End If
                Case 4
                    isNotCompetence = True
            End Select

            '商品管理からのアクセスのみ
            If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                ' Checked after the Select for every competence, so a value with no Case of its
                ' own, such as 3, still needs the flag.
                isNotCompetence = True
            End If

        Catch ex As Exception
            ' Any failure, including a missing dictionary key, counts as no permission.
            isNotCompetence = True

        End Try

        If isNotCompetence Then notCompetenceError()

        set_PageDataProc("Product_Search.aspx", "", "%Product_Master_Title%", "")

        setTitle("%Product_Export_Title%")

    End Sub

    Public Overrides Sub setTableName()
        tableName = "tblProduct"
    End Sub

    ''' <summary>
    ''' Runs the initialisation first, then sets the table name. Only after both does it build the
    ''' data table and the search condition from that name.
    ''' </summary>
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")

        HTMLFileName = "Export_Result.html"

        ' Must run before setTableName and the queries so that the permission check and page data
        ' are set first.
        result_initProc()

        setTableName()

        Dim CheckObj As clsDataTable = New clsDataTable(tableName, DBConnection)

        ' The checker is chosen by table name and must receive the login data and browser data
        ' through Proc_init before createPageWhere builds the WHERE clause.
        Dim dcp = DataCheck_base.GetInstance(tableName)
        dcp.Proc_init(dc_loginADM, dc_loginOGM, browserData)
        ' This one condition is reused for the count, the product select and the subquery that
        ' limits the related tables.
        Dim dcp_where As String = dcp.createPageWhere(CheckObj)
        Dim dataCount As String = ""
        dataCount = CheckObj.DBSelectCount(dcp_where)
        ' The row count is also exposed to the result template as %DATACNT%.
        setReplace_Value("%DATACNT%", dataCount)
        If dataCount <= 0 Then
            '取得データがなければエクスポート結果にメッセージを表示する。
            setMSG("%Common_Msg_notExportFile%")
            clsLog.Debug("mainProc end")
            'ファイルがないので以下は実行しないでメソッドを終了
            Exit Sub
        End If

        clsLog.Debug("tblProductの取得 start")
        CheckObj.DBSelect(dcp_where)
        ' ExportLink_set turns the selected rows into the reply text shown inside each exportData
        ' paragraph.
        Dim exportReply As String = ExportLink_set(CheckObj)
        Dim msg As String = "<p id=""exportData"" class=""text17"">" & exportReply & "</p>"
        ' Despite its name, ProductCode is a WHERE clause for the related tables. It keeps the
        ' login organisation and only product codes the product search matched. With a search
        ' condition X it reads "sOrgaID = '<value from EncryptSQLValue>' AND sProductCode in
        ' (select sProductCode from tblProduct where X)".
        Dim ProductCode As String = "sOrgaID = '" & clsCommon.EncryptSQLValue(dc_loginOGM("sOrgaID"), "sOrgaID") & "' AND sProductCode in (select sProductCode from " & "tblProduct" & " where " & dcp_where & ")"
        clsLog.Debug("tblProductの取得 end")

        ' Only the exact value "ON" skips the two related tables. Any other value, including a
        ' blank one, exports them.
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
        Else
            clsLog.Debug("tblProductPTMの取得 start")
            Dim tblProductPTM As clsDataTable = New clsDataTable("tblProductPTM", DBConnection)
            ' tableName is switched to each related table before its ExportLink_set call. It is
            ' left as tblPriceTable when the method ends.
            tableName = BizCardWEB.tblProductPTM.tableName
            tblProductPTM.DBSelect(ProductCode)
            exportReply = ExportLink_set(tblProductPTM)
            msg = msg & "<p id=""exportData"" class=""text17"">" & exportReply & "</p>"
            clsLog.Debug("tblProductPTMの取得 end")

            clsLog.Debug("tblPriceTableの取得 start")
            Dim tblPriceTable As clsDataTable = New clsDataTable("tblPriceTable", DBConnection)
            tableName = BizCardWEB.tblPriceTable.tableName
            tblPriceTable.DBSelect(ProductCode)
            exportReply = ExportLink_set(tblPriceTable)
            msg = msg & "<p id=""exportData"" class=""text17"">" & exportReply & "</p>"
            clsLog.Debug("tblPriceTableの取得 end")

        End If

        setMSG(msg)
        clsLog.Debug("mainProc end")

    End Sub

End Class

''' <summary>
''' Delete page for product master rows. It checks the same permissions as the export page and
''' carries the search keys forward as hidden fields.
''' </summary>
Public Class Product_Delete
    Inherits Delete_PageBase

    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim isNotCompetence As Boolean = False
        Try
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    isNotCompetence = True
                Case 1
                    isNotCompetence = True
                Case 2
                    If dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'OK
                    Else
                        'NG
                        isNotCompetence = True
                    End If
                Case 5
                    If dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'OK
                    Else
                        'NG
                        isNotCompetence = True
                    End If
                Case 4
                    isNotCompetence = True
            End Select

            '商品管理からのアクセスのみ
            If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                isNotCompetence = True
            End If

        Catch ex As Exception
            isNotCompetence = True

        End Try

        If isNotCompetence Then notCompetenceError()

        set_PageDataProc("Product_Search.aspx ", "Product_List.aspx", "%Product_Master_Title%", makeHiddenString)
    End Sub

    ''' <summary>
    ''' Reads the seven key* values through the page's default indexer. Each becomes a hidden input
    ''' named after the matching column, so keyProductCode becomes sProductCode. Every value is
    ''' HtmlEncoded and each input ends with CRLF.
    ''' </summary>
    Protected Function makeHiddenString() As String
        clsLog.Debug("makeHiddenString start")
        clsLog.Debug("keyProductCode = " & Me("keyProductCode"))
        clsLog.Debug("keyName = " & Me("keyName"))
        clsLog.Debug("keyPrintSide = " & Me("keyPrintSide"))
        clsLog.Debug("keyOColor = " & Me("keyOColor"))
        clsLog.Debug("keyUColor = " & Me("keyUColor"))
        clsLog.Debug("keyOLanguage = " & Me("keyOLanguage"))
        clsLog.Debug("keyULanguage = " & Me("keyULanguage"))

        makeHiddenString = String.Empty
        makeHiddenString = "<input type=""hidden"" name=""sProductCode"" value=""" & HttpUtility.HtmlEncode(Me("keyProductCode")) & """ />" & vbCrLf
        makeHiddenString = makeHiddenString & "<input type=""hidden"" name=""sName"" value=""" & HttpUtility.HtmlEncode(Me("keyName")) & """ />" & vbCrLf
        makeHiddenString = makeHiddenString & "<input type=""hidden"" name=""lPrintSide"" value=""" & HttpUtility.HtmlEncode(Me("keyPrintSide")) & """ />" & vbCrLf
        makeHiddenString = makeHiddenString & "<input type=""hidden"" name=""lOColor"" value=""" & HttpUtility.HtmlEncode(Me("keyOColor")) & """ />" & vbCrLf
        makeHiddenString = makeHiddenString & "<input type=""hidden"" name=""lUColor"" value=""" & HttpUtility.HtmlEncode(Me("keyUColor")) & """ />" & vbCrLf
        makeHiddenString = makeHiddenString & "<input type=""hidden"" name=""lOLanguage"" value=""" & HttpUtility.HtmlEncode(Me("keyOLanguage")) & """ />" & vbCrLf
        makeHiddenString = makeHiddenString & "<input type=""hidden"" name=""lULanguage"" value=""" & HttpUtility.HtmlEncode(Me("keyULanguage")) & """ />" & vbCrLf
        clsLog.Debug("makeHiddenString end")
    End Function

    Public Overrides Sub setTableName()
        tableName = tblProduct.tableName
    End Sub

    ''' <summary>
    ''' Returns True only if both sOrgaID and sProductCode are present, every comma-separated item
    ''' in each is non-blank, and Delete_NumCheck accepts the counts. Each Exit Function returns the
    ''' default False.
    ''' </summary>
    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START")

        Dim value As Boolean = False

        Dim lOrgaID As String = Me(tblProduct.sOrgaID)
        Dim lProductCode As String = Me(tblProduct.sProductCode)

        clsLog.Debug(tblProduct.sOrgaID & "=" & lOrgaID)
        clsLog.Debug(tblProduct.sProductCode & "=" & lProductCode)

        ' Trim makes an all-space value count as empty.
        If Trim(lOrgaID) = "" Then
            clsLog.Debug("Input Value Error " & tblProduct.sOrgaID)
            Exit Function
        End If

        If Trim(lProductCode) = "" Then
            clsLog.Debug("Input Value Error " & tblProduct.sProductCode)
            Exit Function
        End If

        ' Splitting keeps empty items, so "A,,B" or a trailing "A," yields a blank entry and is
        ' refused by the loops below.
        Dim lOrgaIDA As String() = Split(lOrgaID, ",")
        Dim lProductCodeA As String() = Split(lProductCode, ",")

        Dim i As Long = 0
        For i = 0 To lOrgaIDA.Length - 1
            If Trim(lOrgaIDA(i)) = "" Then
                clsLog.Debug("Input Value Error " & lOrgaIDA(i))
                Exit Function
            End If
        Next
        For i = 0 To lProductCodeA.Length - 1
            If Trim(lProductCodeA(i)) = "" Then
                clsLog.Debug("Input Value Error " & lProductCodeA(i))
                Exit Function
            End If
        Next


        ' Integer.Parse throws here if MASTER_PAGEMAX is not numeric; nothing in this method
        ' catches it.
        Dim maxPage As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        ' The longer of the two lists gives the number of targets. For example, one organisation
        ' and three product codes give targetCnt 3.
        Dim targetCnt As Integer = lOrgaIDA.Length
        If lProductCodeA.Length > targetCnt Then targetCnt = lProductCodeA.Length
        dbValue = New clsDataTable(tblProduct.tableName, DBConnection)
        ' sWhere is kept on the page. The number of rows it matches is passed to Delete_NumCheck
        ' together with maxPage and targetCnt.
        sWhere = dbPK2whereA(dbValue)
        Dim dbCnt As Integer = dbValue.DBSelectCount(sWhere)
        dbValue = Nothing
        If Not clsCommon.Delete_NumCheck(maxPage, targetCnt, dbCnt) Then Exit Function

        value = True
        clsLog.Debug("E N D")
        Return value

    End Function

End Class

''' <summary>
''' Import page for product data. The uploaded CSV header decides which of three tables is loaded
''' into tableName.
''' </summary>
Public Class Product_Import
    Inherits Import_PageBase

    ''' <summary>
    ''' Saves the upload, reads it back and looks at its header line. It returns False when the
    ''' header matches none of the three column sets. The Finally block still logs whichever
    ''' tableName is current.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        clsLog.Debug("checkFile start")
        Dim title_proc As Boolean = True
        Try
            '取り込んだCSVファイルを調べ、対象テーブル名を設定する（tableNameを変更する）
#Region "一時保存されている取り込みCSVファイルを読み込み"
            Dim uploadedFile As HttpPostedFile = Request.Files("userfile")

            Dim rootPath As String = HttpContext.Current.Server.MapPath("../")

            Dim importFolder As String = rootPath & "Import\"
            ' A new Guid in the temporary name keeps simultaneous uploads from overwriting each
            ' other's file in the Import folder.
            Dim FennevanImportFile As String = "tmp_" & Guid.NewGuid().ToString & "_import.csv"
            Dim ImportFiles As String = importFolder & FennevanImportFile
            uploadedFile.SaveAs(ImportFiles)

            Dim sep As String = clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR)

            ' Split on CRLF only, so a file using bare LF stays one line, and its header test
            ' covers the whole file.
            Dim importCSV As String = clsCommon.OpenFile_getString(ImportFiles, FileShare.ReadWrite, Nothing)
            Dim lines As New List(Of String)
            lines.AddRange(Split(importCSV, vbCrLf))

            Dim offset As Integer = 0

            Dim product As Boolean = False '制作から出力されたCSVファイルか
            ' A first line of exactly "WebData" marks a CSV output from production. Its header is
            ' then on the second line, so offset becomes 1.
            If lines(0) = "WebData" Then
                clsLog.Debug("制作から出力されたCSVファイルです。")
                product = True
            End If
            If product Then
                offset = 1
            Else
                offset = 0
            End If

            '区切り文字（タブ or ,）を確定
            If lines(offset).Contains(vbTab) Then
                ' A header line containing any tab is read as tab-separated, otherwise as
                ' comma-separated. The SEPARATE_STR value read above is replaced in both cases.
                sep = vbTab
            Else
                sep = ","
            End If

            Dim a As New List(Of String)
            a.AddRange(Split(lines(offset), sep))

            Dim lHakoNumf As Boolean = False
            Dim sOrgaIDf As Boolean = False
            Dim sProductCodef As Boolean = False
            Dim sNamef As Boolean = False
            Dim lPrintSidef As Boolean = False
            Dim lIDf As Boolean = False
            Dim lPricef As Boolean = False
            Dim rowsu As Integer = 0
            For rowsu = 0 To a.Count - 1

                ' Column names must match exactly. A quoted or space-padded name sets no flag.
                Select Case a(rowsu)
                    Case "sOrgaID" : sOrgaIDf = True
                    Case "sProductCode" : sProductCodef = True
                    Case "sName" : sNamef = True
                    Case "lPrintSide" : lPrintSidef = True
                    Case "lID" : lIDf = True
                    Case "lHakoNum" : lHakoNumf = True
                    Case "lPrice" : lPricef = True
                End Select

            Next

            Dim tbl As String = ""
            ' Checked in this order, so a later match overrides an earlier one. A header with
            ' sOrgaID, sProductCode, sName, lPrintSide and lID yields tblProductPTM. Adding
            ' lHakoNum and lPrice as well yields tblPriceTable.
            If sOrgaIDf And sProductCodef And sNamef And lPrintSidef Then tbl = "tblProduct"
            If sOrgaIDf And sProductCodef And lPrintSidef And lIDf Then tbl = "tblProductPTM"
            If sOrgaIDf And sProductCodef And lHakoNumf And lPricef Then tbl = "tblPriceTable"

            ' No recognised column set leaves tableName unchanged and returns False.
            If tbl = "" Then
                title_proc = False
                Exit Function
            End If

            tableName = tbl

#End Region

        Finally
            clsLog.Debug(tableName & "のインポートファイルです。")
            clsLog.Debug("checkFile end")
        End Try
        Return title_proc
    End Function

    ''' <summary>
    ''' Same permission rules as the export and delete pages.
    ''' </summary>
    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim isNotCompetence As Boolean = False
        Try
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    isNotCompetence = True
                Case 1
                    isNotCompetence = True
                Case 2
                    If dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'OK
                    Else
                        'NG
                        isNotCompetence = True
                    End If
                Case 5
                    If dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'OK
                    Else
                        'NG
                        isNotCompetence = True
                    End If
                Case 4
                    isNotCompetence = True
            End Select

            '商品管理からのアクセスのみ
            If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                isNotCompetence = True
            End If

        Catch ex As Exception
            isNotCompetence = True

        End Try

        If isNotCompetence Then notCompetenceError()

        set_PageDataProc("Product_Search.aspx", "Product_List.aspx", "%Product_Master_Title%", "")

        setTitle("%Product_Import_Title%")

    End Sub

    ''' <summary>
    ''' Default table before the upload is examined. checkFile replaces it with the table detected
    ''' from the CSV header.
    ''' </summary>
    Public Overrides Sub setTableName()
        tableName = tblProduct.tableName
    End Sub
End Class
