' Renders the product list for the login organisation and echoes the search conditions back into
' the form. mainProc rejects mobile browsers and checks the user's competence. It then builds the
' column definitions, whose set depends on the FennevanProduct and ProductMaster_HaisoType
' settings, and calls Make_ListHTML. When FennevanProduct is not "ON", mainProc first loads the
' organisation's front and back PTM templates into OPTMTable and UPTMTable. valueConvertTableData
' reads those tables and queries price and product-template links per row. In "ON" mode it formats
' colour, language and price from the product row itself.
Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsSettingXML

Public Class Product_List
    Inherits List_PageBase

    ''' <summary>
    ''' Side "0" templates of the login organisation. This is filled only when FennevanProduct is
    ''' not "ON", which is also the only case in which valueConvertTableData reads it, so mainProc
    ''' must fill it before Make_ListHTML.
    ''' </summary>
    Private OPTMTable As clsDataTable
    ''' <summary>
    ''' Holds the side "1" templates. It is filled under the same condition as OPTMTable and read
    ''' only by the actionUColor branch for double-sided products.
    ''' </summary>
    Private UPTMTable As clsDataTable

    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        'HTMLファイル名の設定
        HTMLFileName = "Product_List.html"

        'スマフォの際はエラー
        If isMobile() Then
            Call mobileError()
        End If

        'アクセス権限チェック処理
        Dim AcceptFlg As Boolean = False
        Try
            ' ippan, shonin and dairiShinsei set AcceptFlg True. kanri sets it only when
            ' iProductMasterFlg is not "1", and seisaku leaves it unchanged.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    AcceptFlg = True
                Case clsCommon.iCompetence.shonin
                    AcceptFlg = True
                Case clsCommon.iCompetence.kanri
                    If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then '資料セット受注マスター利用不可日機能権限
                        AcceptFlg = True
                    End If
                Case clsCommon.iCompetence.dairiShinsei
                    AcceptFlg = True
                Case clsCommon.iCompetence.seisaku
            End Select

            ' Whatever the competence, an organisation whose iProductMasterFlg is not "1" also
            ' gets AcceptFlg True.
            If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                AcceptFlg = True
            End If

        Catch ex As Exception
            ' A competence value that fails Integer.Parse also sets AcceptFlg True.
            AcceptFlg = True
        End Try

        ' notCompetenceError is called exactly when AcceptFlg ended up True.
        If AcceptFlg = True Then
            Call notCompetenceError()
        End If

        'request値より置換文字の設定
        reURL()

        'requestから取得したデータを「searchtable」内に設定
        setBackValue()

        'リストタグ用配列
        Dim SelectList As New List(Of String)
        Dim DataList As New List(Of List(Of String))

        'リスト用置換文字を生成
        SelectList.Clear()
        ' Columns whose names begin with "action" are not product fields; the names select
        ' computed branches in valueConvertTableData.
        SelectList.AddRange({tblProduct.sProductCode, "%Product_str_ProductCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        SelectList.AddRange({tblProduct.sName, "%Product_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        DataList.Add(New List(Of String)(SelectList))

        '専用製品設定有の場合は表示しない
        If _dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
        Else
            SelectList.Clear()
            ' The order-count column exists only outside FennevanProduct mode, where price rows
            ' are read from the price table.
            SelectList.AddRange({"actionOrderCount", "%Product_str_OrderCount%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            DataList.Add(New List(Of String)(SelectList))
        End If

        SelectList.Clear()
        SelectList.AddRange({"actionPrice", "%Product_str_Tanka%" & vbTab, clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        ' valueConvertTableData maps the stored 0 or 1 to the single-side or double-side
        ' placeholder.
        SelectList.AddRange({tblProduct.lPrintSide, "%Product_str_PaperMode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        DataList.Add(New List(Of String)(SelectList))

        ' The delivery-type texts come from the tab-separated ProductMaster_HaisoTypeStr setting,
        ' split in valueConvertTableData.
        If _dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
            SelectList.Clear()
            SelectList.AddRange({"actionHaisoType", "%Product_str_HaisoType%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            DataList.Add(New List(Of String)(SelectList))
        End If

        'デザインタブ用リスト用置換文字を生成
        SelectList.Clear()
        ' The front and back columns list either colour and language text or template titles,
        ' depending on FennevanProduct.
        SelectList.AddRange({"actionOColor", "%Product_str_PrintSide0%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        SelectList.AddRange({"actionUColor", "%Product_str_PrintSide1%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        DataList.Add(New List(Of String)(SelectList))

        'SQL文
        Dim SQL As String = String.Empty

        'SQL文WHERE
        Dim Where As New Dictionary(Of String, String)

        'デフォルト除外時
        If _dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
            '特に処理なし
        Else
            '------------------------------------------------------------------------------------------------------
            '表面
            OPTMTable = New clsDataTable(PTM.tableName, DBConnection)

            '専用製品設定なし
            Where.Add(PTM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
            ' The Where dictionary is reused for the back-side query, so it is cleared before that
            ' query.
            Where.Add(PTM.iSide, "0")
            SQL = OPTMTable.createWhere(Where)
            OPTMTable.DBSelect(SQL)

            clsLog.Debug("表PTMテーブル読み込み件数 = [" & OPTMTable.TableValue.Rows.Count & "]")

            '------------------------------------------------------------------------------------------------------
            '裏面
            UPTMTable = New clsDataTable("PTM", DBConnection)

            '専用製品設定なし
            Where.Clear()
            ' Re-adding sOrgaID works only because Where was cleared, since Dictionary.Add throws
            ' on a duplicate key.
            Where.Add(PTM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
            Where.Add(PTM.iSide, "1")
            SQL = UPTMTable.createWhere(Where)
            UPTMTable.DBSelect(SQL)

            clsLog.Debug("裏PTMテーブル読み込み件数 = [" & UPTMTable.TableValue.Rows.Count & "]")
        End If

        'リスト生成
        Make_ListHTML(tblProduct.tableName, DataList)

        clsLog.Debug("mainProc end")
    End Sub

    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        Dim Result As String

        Dim HaisoTypeStr() As String = Nothing
        ' The setting is split on every call, i.e. once per cell. When it is empty, HaisoTypeStr
        ' stays Nothing and actionHaisoType cells are empty.
        If _dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr).Length > 0 Then
            HaisoTypeStr = Split(_dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr), vbTab)
        End If

        Result = ""

        Dim Value As String = ""
        Dim Flg As Boolean = False
        Dim PageNo As Integer = 0

        Select Case ColumnName
            ' The price table is queried once per product row. In FennevanProduct mode only
            ' actionPrice is listed, and it shows the fixed lTanka.
            Case "actionOrderCount", "actionPrice"
                ' In FennevanProduct mode both columns read the product's own lTanka, though only
                ' actionPrice is listed then.
                If _dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then

                    '専用製品設定の場合単価は固定
                    Value = row(tblProduct.lTanka)

                Else
                    ' Rows are selected by organisation and product code, and each adds its
                    ' lHakoNum or lPrice plus "<BR>". For example, counts 100 and 200 give
                    ' "100<BR>200<BR>", and no rows give "" after the trim.
                    Dim PriceTable As New clsDataTable(tblPriceTable.tableName, DBConnection)
                    Dim PriceSQL As String = String.Empty
                    Dim PriceWhere As New Dictionary(Of String, String)
                    Dim PriceCount As Integer = 0

                    '-----------------------------------------------------------------------------
                    clsLog.Debug("tblPriceTableテーブル読み込み start")

                    PriceWhere.Add(tblPriceTable.sOrgaID, dc_loginOGM(OGM.sOrgaID))
                    PriceWhere.Add(tblPriceTable.sProductCode, row(tblProduct.sProductCode))

                    PriceSQL = PriceTable.createWhere(PriceWhere)
                    PriceTable.DBSelect(PriceSQL)
                    PriceCount = PriceTable.TableValue.Rows.Count

                    clsLog.Debug("tblPriceTableテーブル読み込み件数 = [" & PriceCount & "]")

                    clsLog.Debug("tblPriceTableテーブル読み込み end")

                    For i As Integer = 0 To PriceCount - 1

                        If ColumnName = "actionOrderCount" Then
                            Value &= PriceTable.TableValue.Rows(i).Item(tblPriceTable.lHakoNum) & "<BR>"
                        Else
                            Value &= PriceTable.TableValue.Rows(i).Item(tblPriceTable.lPrice) & "<BR>"
                        End If
                    Next
                End If

            Case tblProduct.lPrintSide '両面単面
                Dim PrintSide As String() = {"%Product_str_SingleSide%",
                                             "%Product_str_DoubleSide%"}

                ' lPrintSide indexes the array, so 0 gives the single-side placeholder and 1 the
                ' double-side one.
                Value = PrintSide(row(ColumnName))
            Case "actionOColor"
                ' A colour value of 4 selects Color04 and any other Color01, and language 0
                ' selects Language00 and any other Language01. The two texts are joined by a
                ' full-width space.
                If _dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then

                    '表面カラー
                    Value = IIf(row(tblProduct.lOColor) = 4, "%Product_str_Color04%", "%Product_str_Color01%")

                    '表面ページ数
                    Value &= "　" & IIf(row(tblProduct.lOLanguage) = 0, "%Product_str_Language00%", "%Product_str_Language01%")
                Else
                    ' Reads the product's front-side template links for the login organisation.
                    Dim ProductPTMTable As New clsDataTable(tblProductPTM.tableName, DBConnection)
                    Dim ProductPTMSQL As String = String.Empty
                    Dim ProductPTMWhere As New Dictionary(Of String, String)
                    Dim ProductPTMCount As Integer = 0

                    ' OPTMTable exists here because this branch runs only when FennevanProduct is
                    ' not "ON", the same condition under which mainProc filled it.
                    Dim PTMTableCount As Integer = OPTMTable.TableValue.Rows.Count

                    '-----------------------------------------------------------------------------
                    clsLog.Debug("tblProductPTMテーブル（表面）読み込み start")

                    ProductPTMWhere.Add(tblProductPTM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
                    ProductPTMWhere.Add(tblProductPTM.sProductCode, row(tblProduct.sProductCode))
                    ProductPTMWhere.Add(tblProductPTM.lPrintSide, "0")

                    ProductPTMSQL = ProductPTMTable.createWhere(ProductPTMWhere)
                    ProductPTMCount = ProductPTMTable.DBSelect(ProductPTMSQL).Rows.Count

                    clsLog.Debug("tblProductPTMテーブル（表面）読み込み件数 = [" & ProductPTMCount & "]")

                    clsLog.Debug("tblProductPTMテーブル（表面）読み込み end")

                    ' A product with no front links shows the OmoteAll placeholder instead of
                    ' titles.
                    If Not ProductPTMCount > 0 Then
                        'データが無ければ全表示
                        Value = "%Product_str_OmoteAll%"
                    Else
                        'データが有ればタイトルのみを表示
                        Dim Temp As String = ""
                        ' For each link, the preloaded front template with the same lID supplies
                        ' its HTML-encoded title T, and the inner loop stops at the first match.
                        ' "<BR>" is appended after each link once Temp holds text. For example,
                        ' two matched links titled A and B give "A<BR>B<BR>".
                        For i As Integer = 0 To ProductPTMCount - 1

                            For i2 As Integer = 0 To PTMTableCount - 1
                                If ProductPTMTable.TableValue.Rows(i).Item(tblProductPTM.lID) = OPTMTable.TableValue.Rows(i2).Item(tblProductPTM.lID) Then
                                    Temp &= System.Net.WebUtility.HtmlEncode(OPTMTable.TableValue.Rows(i2).Item(PTM.T))
                                    Exit For
                                End If
                            Next

                            If Not Temp = "" Then
                                Temp &= "<BR>"
                            End If
                        Next

                        Value = Temp
                    End If
                End If

            Case "actionUColor"
                ' Single-sided products show a full-width space and skip any back-side lookup.
                If row(tblProduct.lPrintSide) = 0 Then
                    Value = "　"
                Else
                    ' Same mapping as the front, using lUColor and lULanguage.
                    If _dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then

                        '裏面カラー
                        Value = IIf(row(tblProduct.lUColor) = 4, "%Product_str_Color04%", "%Product_str_Color01%")

                        '裏面ページ数
                        Value &= "　" & IIf(row(tblProduct.lULanguage) = 0, "%Product_str_Language00%", "%Product_str_Language01%")
                    Else
                        ' Mirrors the front-side lookup with print side "1", matching links
                        ' against UPTMTable.
                        Dim ProductPTMTable As New clsDataTable(tblProductPTM.tableName, DBConnection)
                        Dim ProductPTMSQL As String = String.Empty
                        Dim ProductPTMWhere As New Dictionary(Of String, String)
                        Dim ProductPTMCount As Integer = 0

                        Dim PTMTableCount As Integer = UPTMTable.TableValue.Rows.Count

                        '-----------------------------------------------------------------------------
                        clsLog.Debug("tblProductPTMテーブル（裏面）読み込み start")

                        ProductPTMWhere.Add(tblProductPTM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
                        ProductPTMWhere.Add(tblProductPTM.sProductCode, row(tblProduct.sProductCode))
                        ProductPTMWhere.Add(tblProductPTM.lPrintSide, "1")

                        ProductPTMSQL = ProductPTMTable.createWhere(ProductPTMWhere)
                        ProductPTMCount = ProductPTMTable.DBSelect(ProductPTMSQL).Rows.Count

                        clsLog.Debug("tblProductPTMテーブル（裏面）読み込み件数 = [" & ProductPTMCount & "]")

                        clsLog.Debug("tblProductPTMテーブル（裏面）読み込み end")

                        ' A product with no back links shows the UraAll placeholder.
                        If Not ProductPTMCount > 0 Then
                            'データが無ければ全表示
                            Value = "%Product_str_UraAll%"
                        Else
                            'データが有ればタイトルのみを表示
                            Dim Temp As String = ""
                            For i As Integer = 0 To ProductPTMCount - 1

                                For i2 As Integer = 0 To PTMTableCount - 1
                                    If ProductPTMTable.TableValue.Rows(i).Item(PTM.lID) = UPTMTable.TableValue.Rows(i2).Item(PTM.lID) Then
                                        Temp &= System.Net.WebUtility.HtmlEncode(UPTMTable.TableValue.Rows(i2).Item(PTM.T))
                                        Exit For
                                    End If
                                Next

                                If Not Temp = "" Then
                                    Temp &= "<BR>"
                                End If
                            Next

                            Value = Temp
                        End If
                    End If
                End If
            Case "actionHaisoType"
                If Not IsNothing(HaisoTypeStr) Then
                    ' lHaisoType 1 and 2 pick the second and third texts, and any other value the
                    ' first. For example, a setting of "A", "B" and "C" joined by tabs gives B for
                    ' type 1 and A for type 0.
                    Select Case row(tblProduct.lHaisoType)
                        Case 1
                            Value = HaisoTypeStr(1)
                        Case 2
                            Value = HaisoTypeStr(2)
                        Case Else
                            Value = HaisoTypeStr(0)
                    End Select
                End If
            Case Else
                ' Product code, name and any unlisted column fall through to plain encoded text.
                Flg = True
        End Select

        If Flg Then
            ' DBNull2String is applied before encoding the value.
            Value = System.Net.WebUtility.HtmlEncode(DBNull2String(row(ColumnName)))
        End If

        'HTML内容より不要文字列除去
        Value = Value.Trim()

        ' The trim also removes the lone full-width space given to single-sided back cells, if
        ' Trim treats it as white space.
        Result = Value

        Return Result
    End Function

    Protected Overrides Sub setBackValue()
        clsLog.Debug("setBackValue start")

        ' The raw request values are logged before encoding. The placeholders below receive the
        ' encoded forms, so echoed input cannot close the form's attributes.
        clsLog.Debug("sProductCode = " & Me.Item(tblProduct.sProductCode))
        clsLog.Debug("sName = " & Me.Item(tblProduct.sName))
        clsLog.Debug("lPrintSide = " & Me.Item(tblProduct.lPrintSide))

        setReplace_Value("%HINMEICODEVALUE%", System.Net.WebUtility.HtmlEncode(Me.Item(tblProduct.sProductCode)))
        setReplace_Value("%NAMEVALUE%", System.Net.WebUtility.HtmlEncode(Me.Item(tblProduct.sName)))
        setReplace_Value("%PRINTSIDEVALUE%", System.Net.WebUtility.HtmlEncode(Me.Item(tblProduct.lPrintSide)))

        clsLog.Debug("setBackValue end")
    End Sub


End Class
