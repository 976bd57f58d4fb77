Imports BizCardWEB.tblSAPUser
Imports BizCardWEB.MSK
Imports BizCardWEB.ADM
Imports BizCardWEB.OGM

Partial Public MustInherit Class ListMSD_PageBase

    Inherits List_PageBase

    ''' <summary>
    ''' モード
    ''' </summary>
    Public mode As String = String.Empty

    ''' <summary>
    ''' Created on the first valueConvertTableData call with an empty table name. GetUramenData
    ''' selects the back row into it, so its TableValue changes between calls. The front row is
    ''' always read from the passed DataRow through getRow2dc(row), never from this table's
    ''' contents.
    ''' </summary>
    Protected dbMSD As clsMSDTable = Nothing
    ''' <summary>
    ''' 商品の情報を保持するDB(必要な時にインスタンスを作成)
    ''' </summary>
    ''' <remarks></remarks>
    Protected dbProduct As clsDataTable = Nothing
    ''' <summary>
    ''' 商品の情報を保持するDB(必要な時にインスタンスを作成)
    ''' </summary>
    Protected dbProductPTM As clsDataTable = Nothing
    ''' <summary>
    ''' 入力フォーム作成マスタ
    ''' </summary>
    Protected dbMakeInputForm As clsDataTable = Nothing

    ''' <summary>
    ''' 【印刷仕分】パターンマスタ
    ''' </summary>
    ''' <remarks></remarks>
    Protected dbPTM As clsDataTable = Nothing
    ''' <summary>
    ''' Created only by the action_ShoninSyain cell and re-selected for every approver lookup. The
    ''' edit cell's permission check declares a local variable with the same name, which hides this
    ''' field inside that block.
    ''' </summary>
    Protected dbADM As clsDataTable = Nothing


    ''' <summary>
    ''' 検索結果のカウント
    ''' </summary>
    Protected rowCount As Integer = 0

    ''' <summary>
    ''' Pattern-master rows keyed by the lPatternID string, filled only by
    ''' makeElementDratatiaWhite500. It lives as long as the page instance, so each pattern is
    ''' queried at most once while the list renders. Only rows that were found are stored.
    ''' </summary>
    Private dcUsePTMs As Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' 開始処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub startProc()

        ' isStartProc makes the body run once per page instance; later calls return before
        ' touching the session or browser data.
        If isStartProc Then
            Exit Sub
        End If

        'セッションが無い時に処理を継続する必要があるかの判定
        If Not SessionKeys_Contains(appName) Then
            ' A missing session entry without a "Search" browser value is only logged at debug
            ' level; processing continues the same way in both cases.
            If browserData.Keys.Contains("Search") = False Then
                clsLog.Debug("検索画面以外からの遷移で、検索条件の情報なし")
            End If
        End If

        'DBのセッション情報
        Me.getDBsessionData()

        '戻るボタンに渡すパラメータを処理
        Me.setBackURL()

        'サイドバーの表示設定
        Me.setSideBar()

        ' The flag is set before the two copy steps below, so a later call skips those copies as
        ' well.
        isStartProc = True

        'リセット時の印字向き初期化の為、古いものは削除
        Call Me.setSession2BrowserData(False)


        'セッション情報をブラウザの情報にコピー
        Me.setBrowserData2Session("")


    End Sub

    ''' <summary>
    ''' 検索条件を設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub setBackValue()

        ' Every request value is HTML-encoded before it goes into a placeholder, so quotes or
        ' angle brackets typed into the search form reach the page as text. Values are read
        ' through the page's default indexer.
        Dim sSyainNo As String = Web.HttpUtility.HtmlEncode(Me("sSyainNo"))
        Dim sMeishiNo As String = Web.HttpUtility.HtmlEncode(Me("sMeishiNo"))

        Dim selMSD1 As String = Web.HttpUtility.HtmlEncode(Me("selMSD1"))
        Dim selMSD2 As String = Web.HttpUtility.HtmlEncode(Me("selMSD2"))
        Dim selMSD3 As String = Web.HttpUtility.HtmlEncode(Me("selMSD3"))
        Dim selMSD4 As String = Web.HttpUtility.HtmlEncode(Me("selMSD4"))
        Dim selMSD5 As String = Web.HttpUtility.HtmlEncode(Me("selMSD5"))
        Dim txtMSD1 As String = Web.HttpUtility.HtmlEncode(Me("txtMSD1"))
        Dim txtMSD2 As String = Web.HttpUtility.HtmlEncode(Me("txtMSD2"))
        Dim txtMSD3 As String = Web.HttpUtility.HtmlEncode(Me("txtMSD3"))
        Dim txtMSD4 As String = Web.HttpUtility.HtmlEncode(Me("txtMSD4"))
        Dim txtMSD5 As String = Web.HttpUtility.HtmlEncode(Me("txtMSD5"))

        ' Each %NAME% token in the template is replaced by the encoded value, which keeps the
        ' previous search conditions filled in when the user goes back to the search screen.
        Me.setReplace_Value("%sSyainNo%", sSyainNo)
        Me.setReplace_Value("%sMeishiNo%", sMeishiNo)
        Me.setReplace_Value("%SELMSD1Value%", selMSD1)
        Me.setReplace_Value("%SELMSD2Value%", selMSD2)
        Me.setReplace_Value("%SELMSD3Value%", selMSD3)
        Me.setReplace_Value("%SELMSD4Value%", selMSD4)
        Me.setReplace_Value("%SELMSD5Value%", selMSD5)
        Me.setReplace_Value("%TXTMSD1Value%", txtMSD1)
        Me.setReplace_Value("%TXTMSD2Value%", txtMSD2)
        Me.setReplace_Value("%TXTMSD3Value%", txtMSD3)
        Me.setReplace_Value("%TXTMSD4Value%", txtMSD4)
        Me.setReplace_Value("%TXTMSD5Value%", txtMSD5)

        ' Order status and lvCheck are read under the names defined in clsDefineBrowserDataName
        ' rather than literal keys, and are encoded the same way as the fields above.
        Me.setReplace_Value("%lOrderStatus%", Web.HttpUtility.HtmlEncode(Me(clsDefineBrowserDataName.lOrderStatus)))
        Me.setReplace_Value("%lvCheck%", Web.HttpUtility.HtmlEncode(Me(clsDefineBrowserDataName.lvCheck)))

    End Sub

    ''' <summary>
    ''' DBから取ってきた値の処理
    ''' </summary>
    ''' <param name="ColumnName">列名</param>
    ''' <param name="row">対象データ行</param>
    ''' <returns>変換後の文字列</returns>
    ''' <remarks></remarks>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String
        ' Called once per cell. str collects the cell's HTML and is trimmed before return. Lookups
        ' that are the same for every cell are cached in fields on the first call, while
        ' row-specific lookups query the database each time.
        Dim str As String = ""
        '2000-01-01 00:00:00以下の日付は全て空白で表示する。
        Dim DefaultDay As Date
        ' Set by Case Else and by the two action_sSeikyuCode cases when their setting is off. It
        ' selects the default rendering after the Select block: the encoded column value, plus a
        ' hidden input for MSK columns.
        Dim bToDo As Boolean = False
        '承認者が申請者と同じであれば、二重丸の表示2016-01-28マルチプル対応で廃止

        Dim sShinseiSyainNo As String = ""

        Dim dcfindData As New Dictionary(Of String, String)

        ''DBオープン有りベース。
        ''但し以下ベースでそのまま使用する場合はDBに対するDELETE処理は事前に行う事。
        If IsNothing(dbMSD) Then
            ' Must exist before GetUramenData, the edit cell's getRow2dc and the default
            ' rendering's GetTableKey, all of which use it without checking for Nothing.
            dbMSD = New clsMSDTable("", DBConnection)
        End If

        ' Product tables are loaded once, only when iProductMasterFlg is "1" and iDirectOrder is
        ' "1" or "2". action_shohinNm uses the same condition, so it never reaches dbProduct while
        ' the field is Nothing. When the condition is false, this check runs again on every call
        ' and loads nothing.
        If IsNothing(dbProduct) Then
            '編集フォームの場合は商品マスターを参照
            If _dc_loginOGM(OGM.iProductMasterFlg).Equals("1") And
            (_dc_loginOGM(OGM.iDirectOrder).Equals("1") Or _dc_loginOGM(OGM.iDirectOrder).Equals("2")) Then
                dbProduct = New clsDataTable("tblProduct", DBConnection)
                dbProductPTM = New clsDataTable("tblProductPTM", DBConnection)
                Dim cr As New Dictionary(Of String, String)
                cr.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                dbProduct.DBSelect(dbProduct.createWhere(cr, False, True, True), , , , , True)
                dbProductPTM.DBSelect(dbProductPTM.createWhere(cr, False, True, True), , , , , False)
            End If
        End If

        '入力フォーム作成マスタを取得
        If IsNothing(dbMakeInputForm) Then
            ' Loaded once per page for the login organization, ordered by lPrintSide then lSort.
            dbMakeInputForm = New clsDataTable("MakeInputForm", DBConnection)
            Dim cr As New Dictionary(Of String, String)
            cr.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
            dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(cr, False, True, True), "lPrintSide,lSort", , , , False)
        End If


        '①パターンマスタ【PTM】と名刺注文アプリ【MSD】を追加する
        ''要件として部分導入で処理を追加した内容です
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
            ' The whole pattern list is selected again on every cell call when PatternMDRT is ON
            ' and iGaikinFlg is "2" or "4". action_PatternName and makeElementDratatiaWhite500
            ' narrow dbPTM to a single pattern, and action_lPatternMDRT filters the full list.
            If _dc_loginOGM(OGM.iGaikinFlg) = "2" Or
                _dc_loginOGM(OGM.iGaikinFlg) = "4" Then
                'パターンマスタを読み込む
                If IsNothing(dbPTM) Then
                    ' Both branches run the same query for the organization's iSide "0" patterns.
                    ' The first branch only creates the table object first.
                    dbPTM = New clsDataTable(PTM.tableName, DBConnection)
                    Dim PTMcr As New Dictionary(Of String, String)
                    PTMcr.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                    PTMcr.Add("iSide", "0")
                    dbPTM.DBSelect(dbPTM.createWhere(PTMcr, False, True, True), , , , , True)
                Else
                    Dim PTMcr As New Dictionary(Of String, String)
                    PTMcr.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                    PTMcr.Add("iSide", "0")
                    dbPTM.DBSelect(dbPTM.createWhere(PTMcr, False, True, True), , , , , True)
                End If
            End If
        End If

        ' Visual Basic cases never fall through, so the Exit Select lines only end a case early.
        ' Column names starting with action_ are display-only columns built from other fields of
        ' the row.
        Select Case ColumnName
            Case clsDefineDBTableName.MSK.sNameSei      '申請者名
                ' Family and given names are joined with one space. When the given name is empty,
                ' the trailing space is removed by the final Trim, so family name A alone shows as
                ' "A".
                str = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(clsDefineDBTableName.MSK.sNameSei)) & " " & clsCommon.DBNull2String(row(clsDefineDBTableName.MSK.sNameMei)))
                Exit Select

            Case clsDefineDBTableName.MSD.lOrderStatus  '状態
                ' Status text comes from set_orderStatus. Under multiple approval ("1") with
                ' status "1", the lApproval value is appended in brackets; for example, lApproval
                ' 2 gives the status text followed by "[2]".
                str = clsWebCommon.set_orderStatus(clsCommon.DBNull2String(row(ColumnName)))
                '複数承認運用の場合
                If _dc_loginOGM(OGM.lMultiApproval).Equals("1") And row(ColumnName).ToString.Equals("1") Then
                    str &= "[" & row(MSD.lApproval) & "]"
                End If
                Exit Select

            ' The result is a placeholder token, not text, and is resolved by the template
            ' replacement. With status "1" the row's own lPAPR_MODE decides: greater than 0 gives
            ' PrintSide1, otherwise PrintSide0.
            Case clsDefineDBTableName.MSD.lPrintSide    '印刷向き
                'lOrderStatus='1'　（＝印刷待ち）のとき
                '印刷向きは申請向きを表示する

                If clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lOrderStatus)).Equals("1") Then

                    'おもて面が含まれていれば「おもて」と表示
                    str = CStr(IIf(row(clsDefineDBTableName.MSD.lPAPR_MODE) > 0, "%ListMSD_PageBase_str_PrintSide1%", "%ListMSD_PageBase_str_PrintSide0%"))

                Else
                    'それ以外のときは活字原紙場合「おもて」と表示
                    Dim cr As New Dictionary(Of String, String)
                    ' For any other status, one GNK count query per row looks for a record with
                    ' the same organization, employee, card number and lKigawari and lPrintSide
                    ' "1"; any match gives PrintSide1.
                    cr.Add("sOrgaID", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sOrgaID)))
                    cr.Add("sSyainNo", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sSyainNo)))
                    cr.Add("sMeishiNo", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sMeishiNo)))
                    cr.Add("lKigawari", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lKigawari)))
                    cr.Add("lPrintSide", "1")
                    Dim tbl As New clsDataTable("GNK", DBConnection)
                    Dim i As Integer
                    i = tbl.DBSelectCount(tbl.createWhere(cr))
                    str = CStr(IIf(i > 0, "%ListMSD_PageBase_str_PrintSide1%", "%ListMSD_PageBase_str_PrintSide0%"))
                End If



                Exit Select

            Case clsDefineDBTableName.MSD.lKigawari     '利き腕 M15
                ' Only the exact text "0" shows a blank; any other value shows ○.
                str = CStr(IIf(clsCommon.DBNull2String(row(ColumnName)).Equals("0"), " ", "○"))
                Exit Select

            Case clsDefineDBTableName.MSD.dSCDAY,
                 clsDefineDBTableName.MSD.dMoskmDate,
                 clsDefineDBTableName.MSD.dShinseiDate,
                 clsDefineDBTableName.MSD.dApprovalDate
                ' The single space is a placeholder that the final Trim turns into an empty cell
                ' when no date is shown.
                str = " "

                ' The raw database text is shown only when it parses as a date strictly later than
                ' midnight of DefaultDay. A value exactly at that midnight is not greater and
                ' stays blank, while the same day at 10:00 is shown.
                If IsDate(clsCommon.DBNull2String(row(ColumnName))) Then
                    DefaultDay = New Date(2000, 1, 1)
                    If (CDate(clsCommon.DBNull2String(row(ColumnName))) > DefaultDay.Date) Then
                        str = clsCommon.DBNull2String(row(ColumnName))

                    End If
                End If

                ' The approval date is then cleared again unless the status is "1" and the
                ' approval date is not earlier than the application date.
                If ColumnName = clsDefineDBTableName.MSD.dApprovalDate Then
                    '最終承認日が1、最終申請日が0となるため
                    If clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lOrderStatus)) = "1" Then
                        '最終申請日より最終承認日が前なら

                        If IsDate(clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.dApprovalDate))) And IsDate(clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.dShinseiDate))) Then

                            ' A strictly earlier approval date is hidden, while equal timestamps
                            ' keep the date, because the comparison is < and not <=.
                            If CDate(clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.dApprovalDate))) < CDate(clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.dShinseiDate))) Then
                                str = " "
                            End If
                        End If
                    Else
                        ' Any status other than "1" always hides the approval date, even when one
                        ' is stored.
                        str = " "
                    End If

                End If

                Exit Select

            Case clsDefineDBTableName.MSD.action_shinseiNm      '申請内容
                '最終申請本人
                Dim sShinseiNinName As String = row(clsDefineDBTableName.MSD.sShinseiSyainNo)
                ' The applicant is looked up only for status "1" rows with a non-empty applicant
                ' number; otherwise the cell stays empty.
                If sShinseiNinName <> "" And row("lOrderStatus").ToString.Equals("1") Then
                    '''''既存分
                    If dcfindData.ContainsKey(sShinseiNinName) Then
                        str = dcfindData.Item(sShinseiNinName)
                    Else
                        Dim tmpcr As New Dictionary(Of String, String)
                        Dim tmpADMtbl As clsDataTable
                        Dim dcADM As Dictionary(Of String, String)
                        tmpcr.Add("sSyainNo", sShinseiNinName)
                        ' The ADM lookup is scoped to the login user's organization, so an
                        ' applicant registered under another organization is not found and the
                        ' cell stays empty.
                        tmpcr.Add("sOrgaID", Me._dc_loginADM("sOrgaID"))
                        tmpADMtbl = New clsDataTable("ADM", DBConnection)
                        tmpADMtbl.DBSelect(tmpADMtbl.createWhere(tmpcr), , , , , False)
                        dcADM = tmpADMtbl.getRow2dc()
                        ' The cell shows number:family given, encoded, for example "E1:A B".
                        If dcADM.Count > 0 Then
                            str = Web.HttpUtility.HtmlEncode(dcADM.Item("sSyainNo") & ":" & dcADM.Item("sNameSei") & " " & dcADM.Item("sNameMei"))
                        End If
                        dcfindData.Add(sShinseiNinName, str)
                        '''''既存分
                    End If
                End If
                Exit Select

            Case clsDefineDBTableName.MSD.action_change     '変更点
                '新規
                Dim new_str As String = ""
                Dim str1 As Date
                ' Both dates are parsed from the row, and dMoskmDate decides between "new" and
                ' changed.
                str1 = DateTime.Parse(row(clsDefineDBTableName.MSD.dMoskmDate))
                Dim str2 As Date
                str2 = DateTime.Parse(row(clsDefineDBTableName.MSD.dSCDAY))
                ' The yyyy/MM/dd text is compared as a string against the sentinel; this order
                ' matches date order because the fields have fixed width. A date on or before the
                ' sentinel marks the row as new and shows the OrderListNewStr setting, or "new"
                ' when that setting is empty.
                If (Not (str1.ToString("yyyy/MM/dd").CompareTo("1900/01/01") > 0)) Then
                    new_str = clsSettingXML._dcXMLValue(ConfigKeys.OrderListNewStr)
                    If new_str.Equals("") Then
                        new_str = "new"
                    End If
                Else
                    ' A dSCDAY later than dMoskmDate marks a changed row and links to
                    ' Order_CheckDef.aspx in a new window. Keys are URL-encoded and then
                    ' attribute-encoded, so characters such as & inside them do not break the
                    ' query string or the href. Equal or earlier dates leave the cell empty.
                    If (DateTime.Compare(str2, str1) > 0) Then
                        new_str = "<span class=""center label-changed""><a href=""Order_CheckDef.aspx?sSyainNo=" & Web.HttpUtility.HtmlAttributeEncode(Web.HttpUtility.UrlEncode(clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sSyainNo)))) & "&sMeishiNo=" & Web.HttpUtility.HtmlAttributeEncode(Web.HttpUtility.UrlEncode(clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sMeishiNo)))) & "&windowStatus=1"" target=""_blank"">○</a></span>"
                    End If
                End If
                str = new_str
                Exit Select

            Case clsDefineDBTableName.MSD.action_shohinNm       '商品名
                ' Same flag condition as the product-table load at the top of this method, so
                ' dbProduct and dbProductPTM are loaded whenever this branch runs.
                If _dc_loginOGM(OGM.iProductMasterFlg).Equals("1") And
                (_dc_loginOGM(OGM.iDirectOrder).Equals("1") Or _dc_loginOGM(OGM.iDirectOrder).Equals("2")) Then

                    Dim strWhere As New Dictionary(Of String, String)
                    Dim dcUramenRes As New Dictionary(Of String, String)
                    Dim lPatternIDUra As Integer = 0

                    ' An empty result means the card has no back side, and the back pattern ID
                    ' stays 0.
                    dcUramenRes = GetUramenData(row)

                    If dcUramenRes.Count > 0 Then
                        ' The string from the dictionary is converted implicitly to Integer here.
                        lPatternIDUra = dcUramenRes.Item("lPatternID")
                    End If

                    ' The product is resolved from the front pattern ID and the back pattern ID (0
                    ' when single-sided) against the cached product tables.
                    Dim dcProduct As Dictionary(Of String, String) = clsWebCommon.getProductRow(_dc_loginOGM(OGM.sOrgaID),
                                                                                           row("lPatternID"),
                                                                                           lPatternIDUra,
                                                                                           dbProduct,
                                                                                           dbProductPTM,
                                                                                           Me.DBConnection)

                    str = Web.HttpUtility.HtmlEncode(dcProduct("sName"))

                End If
                Exit Select

            Case clsDefineDBTableName.MSD.action_Preview        'プレビュー
                ' Each key is passed through cKey.EncryptString and then EscapeUriString before it
                ' is placed inside single-quoted JavaScript arguments of MeishiPreview.
                Dim key_orga As String = System.Uri.EscapeUriString(cKey.EncryptString(row(clsDefineDBTableName.MSD.sOrgaID)))
                Dim key_syain As String = System.Uri.EscapeUriString(cKey.EncryptString(row(clsDefineDBTableName.MSD.sSyainNo)))
                Dim key_meishi As String = System.Uri.EscapeUriString(cKey.EncryptString(row(clsDefineDBTableName.MSD.sMeishiNo)))
                Dim key_kigawari As String = System.Uri.EscapeUriString(cKey.EncryptString(row(clsDefineDBTableName.MSD.lKigawari)))

                ' str is still empty here, so the button is the whole cell.
                str = str & "<button type=""button"" class=""center preview btn btn-primary btn-sm"" onclick=""JavaScript:MeishiPreview('" & key_orga & "','" & key_syain & "','" & key_meishi & "','" & key_kigawari & "');"">" _
                    & "<span class=""icon-find_in_page""></span>" _
                    & "</button>" & vbCrLf

                Exit Select

            Case clsDefineDBTableName.MSD.action_Edit           '編集

                ' GetType.Name gives the runtime page class, so the button is disabled only on the
                ' page whose class is cgi_edit_listmsd_aspx and only for status "1" rows.
                Dim flgEdit = ""
                Dim strAspx = Me.GetType.Name

                If clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lOrderStatus)) = "1" And strAspx.Equals("cgi_edit_listmsd_aspx") Then
                    flgEdit = " disabled"
                End If

                ' editMSD receives rowCount before the increment below, so it is the zero-based
                ' position of this row's edit cell; the first row passes '0' and leaves rowCount
                ' at 1.
                str = str & "<button class=""center edit btn btn-primary btn-sm" & flgEdit & """ " _
                    & " type=""button"" name=""btnEdit"" onclick=""JavaScript:editMSD('" & Me.rowCount.ToString & "'," & clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lOrderStatus)) & ");"" />" _
                    & "<span class=""icon-pencil""></span>" _
                    & "</button>" & vbCrLf

                '編集制限
                If clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON") Then

                    ' With InputRestrictNoEdit ON, competence 0 is blocked when
                    ' iInputRestrictIppan is 2, and competence 1 when iInputRestrictShonin is 2.
                    ' Only the button is removed: the hidden errMSG input is still appended below.
                    If CDbl(Me._dc_loginADM(ADM.iCompetence)) = 0 And CDbl(_dc_loginOGM(OGM.iInputRestrictIppan)) = 2 Then
                        str = ""
                    End If
                    If CDbl(Me._dc_loginADM(ADM.iCompetence)) = 1 And CDbl(_dc_loginOGM(OGM.iInputRestrictShonin)) = 2 Then
                        str = ""
                    End If

                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON") Then
                    ' With EditMyDataOnly ON, competences "0", "1" and "4" keep the button only on
                    ' their own rows. Any other competence value keeps it on every row.
                    If (Me._dc_loginADM(ADM.iCompetence).Equals("0") Or Me._dc_loginADM(ADM.iCompetence).Equals("1") Or Me._dc_loginADM(ADM.iCompetence).Equals("4")) And Me._dc_loginADM(ADM.sSyainNo) <> row(MSD.sSyainNo) Then
                        str = ""
                    End If
                End If


                'エラーチェック
                Me.rowCount += 1
                ' The checker is initialised with the login user, organization and browser data
                ' before any side is checked.
                Dim dc As New DataCheck_MSD
                dc.Proc_init(Me.dc_loginADM, Me.dc_loginOGM, Me.browserData)
                ' The front side is converted from the displayed DataRow itself. The GetUramenData
                ' call below reuses dbMSD for the back row and does not change this dictionary.
                Dim dcOmote As Dictionary(Of String, String) = Me.dbMSD.getRow2dc(row)
                Dim errMsg As String = String.Empty
                ' Front and back results go into the same errMsg, front first. Each message ends
                ' with "&#13;", which becomes a line break inside the attribute value.
                CheckPatternAndFGF(dc, dcOmote, errMsg)

                ' GetUramenData returns an empty dictionary for single-sided cards, and that
                ' decides which branch below runs.
                Dim dcUramenRes As Dictionary(Of String, String)

                'うら面データの取得
                dcUramenRes = GetUramenData(row)

                ' For double-sided cards the back is checked after the front, so its messages
                ' follow the front's in errMsg.
                If dcUramenRes.Count > 0 Then
                    ''このメソッドでMSDからうら面情報を取得して渡している
                    '名刺が片でも、データを登録すれば注文できるから、[最大条件違反]発生の場合、申請・注文チェックが不可能
                    'その他の汎用エラーチェック処理（相互チェック・スキームチェック）の呼び出し
                    CheckPatternAndFGF(dc, dcUramenRes, errMsg)

                    ' The front/back category pairing is checked only when PatternMDRT is ON, and
                    ' only for cards that have a back side.
                    If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then

                        'うらめん
                        Call Dratatia_MDRT(errMsg, dcOmote, dcUramenRes)

                    End If
                Else
                    ''一般のお客様に対応する為に変更
                    '片面パターンでは申請できない。
                    If clsSettingXML._dcXMLValue(ConfigKeys.RyomenOnly).Equals("ON") Then
                        ' With RyomenOnly ON and iMenCheck "1", a single-sided card always gets a
                        ' fixed rejection message.
                        If _dc_loginOGM(OGM.iMenCheck) = "1" Then
                            'エラー
                            errMsg = errMsg & "片面名刺は申請・注文出来ません。編集画面でうら面を登録してから申請・注文して下さい。"
                            errMsg = errMsg & "&#13;"
                        End If
                    End If
                End If

                '##########################
                'MY後付け
                '##########################
                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSelectPartsPermission).Equals("ON") Then
                    ' The row owner's ADM record is read only to get their sKyotenCode for the
                    ' parts-permission check.
                    Dim crAdmSel As New Dictionary(Of String, String)
                    crAdmSel.Add("sOrgaID", Me._dc_loginADM("sOrgaID"))
                    crAdmSel.Add("sSyainNo", CStr(row(MSD.sSyainNo)))

                    Dim dbADM As New clsDataTable("ADM", Me.DBConnection)
                    dbADM.DBSelect(dbADM.createWhere(crAdmSel), , , , , False)
                    Dim dcADM As Dictionary(Of String, String) = dbADM.getRow2dc

                    '条件検索時にtblSelPrtPermissionからのデータチェックがある場合のエラーチェック
                    If CheckMYPlusSelectPartsPermission(dcOmote, dcUramenRes, dcADM.Item(ADM.sKyotenCode)) = False Then
                        'エラー
                        errMsg = errMsg & "選択不可の選択イメージが選択されているため、申請・注文出来ません。編集画面で選択イメージを変更後、再度申請・注文して下さい。"
                        errMsg = errMsg & "&#13;"
                    End If
                End If

                '選択中のパターンにのキーワードチェック
                If clsSettingXML._dcXMLValue(ConfigKeys.EditFormKeywordCheck).Length > 0 Then

                    ' With a non-empty EditFormKeywordCheck setting, rows whose lPAPR_MODE is "1"
                    ' have their lPrintSide "1" MSD record checked for keywords. The count query
                    ' runs first, so set_KeywordCheck is only called when that record exists.
                    Dim dcMSDKey As New Dictionary(Of String, String)
                    Dim m_DBTbl As clsDataTable
                    Dim dcMessage As Dictionary(Of String, String)
                    Dim dcMSDKeyRow As DataRow
                    If row(clsDefineDBTableName.MSD.lPAPR_MODE) = "1" Then
                        dcMSDKey.Add("sOrgaID", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sOrgaID)))
                        dcMSDKey.Add("sSyainNo", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sSyainNo)))
                        dcMSDKey.Add("sMeishiNo", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sMeishiNo)))
                        dcMSDKey.Add("lKigawari", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lKigawari)))
                        dcMSDKey.Add("lPrintSide", "1")
                        m_DBTbl = New clsDataTable(MSD.tableName, Me.DBConnection)
                        If m_DBTbl.DBSelectCount(m_DBTbl.createWhere(dcMSDKey), True) > 0 Then
                            m_DBTbl.DBSelect(m_DBTbl.createWhere(dcMSDKey), , , , , True)
                            dcMSDKeyRow = m_DBTbl.TableValue.Rows(0)
                            dcMessage = New Dictionary(Of String, String)
                            dcMessage.Add(OGM.sOrgaID, CStr(row(MSD.sOrgaID)))
                            ' The keyword-check result is appended as it is returned, without the
                            ' "&#13;" separator the other checks add.
                            Dim err As String = CStr(clsCommon.set_KeywordCheck(Me.dbMSD, dcMSDKeyRow, dcMessage, True))
                            If err.Length > 0 Then
                                errMsg = errMsg & err
                            End If
                        End If
                    End If
                End If

                ' One errMSG input per row holds every message for that row and is empty when all
                ' checks pass. It is emitted even when the edit button was removed.
                str = str & "<input type=""hidden"" name=""errMSG"" value=""" & errMsg & """>" & vbCrLf
                Exit Select

            ' The delivery type is shown in a read-only, borderless text input. Integer.Parse
            ' needs the stored value to be numeric.
            Case clsDefineDBTableName.MSD.lHaisoType
                str = str & "<input type=""center text"" name=""" & ColumnName & """ value=""" & clsWebCommon.setHassoTypeValue(Integer.Parse(clsCommon.DBNull2String(row(ColumnName))), dc_loginOGM) & """ readonly style=border:none;background-color:transparent;>"

            Case clsDefineDBTableName.MSD.action_HaisoType
                ' This display column takes its value from the row's MSK lHaisoType field.
                str = str & clsWebCommon.setHassoTypeValue(Integer.Parse(clsCommon.DBNull2String(row(MSK.lHaisoType))), dc_loginOGM)

            Case clsDefineDBTableName.MSD.sBikoHacchu
                Dim BikoHacchu As String

                ' The remark is shown as encoded text, and a hidden input with the same name
                ' carries the same encoded value back on submit.
                BikoHacchu = clsCommon.DBNull2String(row(ColumnName))
                str = Web.HttpUtility.HtmlEncode(BikoHacchu) & vbCrLf
                str = str & "<input type=""hidden"" name=""" & ColumnName & """ value=""" & Web.HttpUtility.HtmlEncode(BikoHacchu) & """ >"

            Case clsDefineDBTableName.MSD.sSeikyuSyainNo
                ' With SAPUserSelectMode not ON, this case produces nothing, and bToDo stays
                ' False, so the cell is empty.
                If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then

                    Dim SeikyuSyainNo As String
                    SeikyuSyainNo = clsCommon.DBNull2String(row(ColumnName))
                    Dim m_DBTbl As New clsDataTable(tblSAPUser.tableName, Nothing)
                    Dim CR As New Dictionary(Of String, String)
                    Dim TR_row As New Dictionary(Of String, String)
                    CR.Add(tblSAPUser.sOrgaID, Me.dc_loginOGM(OGM.sOrgaID))
                    CR.Add(tblSAPUser.sSyainNo, SeikyuSyainNo)
                    CR.Add(tblSAPUser.sSeikyuCode, CStr(row(MSD.sSeikyuCode)))
                    ' The SAP user is matched on organization, employee number and the row's
                    ' sSeikyuCode together.
                    m_DBTbl.DBSelect(m_DBTbl.createWhere(CR), , , , , True)
                    TR_row = m_DBTbl.getRow2dc
                    ' When a SAP user is found, its name is shown; otherwise the raw employee
                    ' number is shown.
                    If TR_row.Count > 0 Then
                        str = Web.HttpUtility.HtmlEncode(TR_row.Item(tblSAPUser.sName))
                    Else
                        str = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(MSD.sSeikyuSyainNo)))
                    End If
                    ' sSelectSeikyu holds the number and a space followed by the shown name when a
                    ' user was found, for example "N1 X", and only the shown text otherwise. str
                    ' is already encoded at this point.
                    str = str & "<input type=""hidden"" name=""sSelectSeikyu"" value=""" & IIf(TR_row.Count > 0, Web.HttpUtility.HtmlEncode(SeikyuSyainNo) & " ", "") & str & """>"
                    str = str & "<input type=""hidden"" name=""" & ColumnName & """ value=""" & Web.HttpUtility.HtmlEncode(SeikyuSyainNo) & """>"
                End If

            Case clsDefineDBTableName.MSD.sOfficeCode
                'オフィスコードを取得
                Dim admtbl As New clsDataTable(ADM.tableName, Nothing)
                Dim adraw As New Dictionary(Of String, String)
                Dim craw As New Dictionary(Of String, String)
                Dim strOfficeCode As String = ""
                Dim adrtbl As clsDataTable
                ' The row owner's office code comes from ADM. When it is missing, a warning is
                ' logged and the address lookup below still runs with an empty office code.
                craw.Add(ADM.sOrgaID, CStr(row(MSD.sOrgaID)))
                craw.Add(ADM.sSyainNo, CStr(row(MSD.sSyainNo)))
                admtbl.DBSelect(admtbl.createWhere(craw), , , , , True)
                adraw = admtbl.getRow2dc
                If adraw.Count > 0 Then
                    strOfficeCode = adraw.Item(ADM.sOfficeCode)
                Else
                    clsLog.Warn("sOrgaID=" & row(MSD.sOrgaID) & "、sSyainNo=" & row(MSD.sSyainNo) & "　ADMからオフィスコードを取得できない")
                End If
                adrtbl = New clsDataTable(tblADMlinkADR.tableName, Nothing)
                Dim adrcr As New Dictionary(Of String, String)
                Dim adrrow As New Dictionary(Of String, String)
                adrcr.Add(tblADMlinkADR.sOrgaID, CStr(row(MSD.sOrgaID)))
                adrcr.Add(tblADMlinkADR.sOfficeCode, strOfficeCode)
                ' The office code is mapped to the first address name in tblADMlinkADR. The count
                ' query decides between showing sAddressNm1 and logging a warning with an empty
                ' cell.
                Dim where As String = adrtbl.createWhere(adrcr, False, True, True, True)
                If adrtbl.DBSelectCount(where) > 0 Then
                    adrtbl.DBSelect(where, , , , , True)
                    adrrow = adrtbl.getRow2dc
                    str = Web.HttpUtility.HtmlEncode(adrrow.Item(tblADMlinkADR.sAddressNm1))
                Else
                    clsLog.Warn("[sOrgaID：" & row(MSD.sOrgaID) & " sSyainNo：" & row(MSD.sSyainNo) & "]　オフィスコードに対応するデータがtblADMlinkADRに存在しない")
                    str = ""
                End If

            Case "action_sSeikyuCodeA"
                ''利用選択承認方法分割による分割コードの
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    '見積コードのみ表示
                    Dim str_arry() As String
                    ' sSeikyuCode is split on tabs. For example, "A100" then a tab then "x" shows
                    ' "A100", and a first part of "-1" shows "その他".
                    str_arry = Split(CStr(row("sSeikyuCode")), vbTab)
                    Dim strCode As String = ""
                    Try
                        ' The Try catches any failure while reading the split parts and leaves
                        ' strCode empty.
                        If str_arry(0) = "-1" Then
                            strCode = "その他"
                        Else
                            strCode = str_arry(0)
                        End If
                    Catch ex As Exception
                    End Try
                    str = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(strCode))
                Else
                    ' If Welbetor_SelectShonin is not "1", the cell falls through to the default
                    ' rendering of the column's own value.
                    bToDo = True
                End If
                Exit Select

            Case "action_sSeikyuCodeB"
                ''利用選択承認方法分割による分割コードの
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    '2016-01-19 申請コードのみに変更
                    Dim str_arry() As String
                    ' For a first part of "-1", the second part is shown, so "-1", tab, "X9" gives
                    ' "X9". Any other first part gives an empty cell.
                    str_arry = Split(CStr(row("sSeikyuCode")), vbTab)
                    Dim strCode As String = ""
                    Try
                        If str_arry(0) = "-1" Then '「-1」の場合、その他コードを表示
                            ' A "-1" without a tab has no second element. The index error is
                            ' caught and the cell stays empty.
                            strCode = str_arry(1)
                        Else
                            strCode = ""
                        End If
                    Catch ex As Exception
                    End Try
                    str = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(strCode))
                Else
                    bToDo = True
                End If
                Exit Select

            Case clsDefineDBTableName.MSD.action_lPatternMDRT

                '製品選択、JS読み込み、DB格納処理
                'パターンマスタ参照

                If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
                    ' Runs only with PatternMDRT ON and iGaikinFlg "2". In that case the top of
                    ' this method has just re-selected dbPTM with the full iSide "0" list.
                    If _dc_loginOGM(OGM.iGaikinFlg) = "2" Then

                        str = ""
                        If IsNothing(dbPTM) = False Then
                            Dim m_ptm As System.Data.DataRow()
                            ' DataTable.Select filters the cached rows in memory by lID, without
                            ' another query.
                            m_ptm = dbPTM.TableValue.Select("lID=" & row("lPatternID"))
                            If m_ptm.Count > 0 Then
                                ' lPatternMDRT "0" shows "MDRT", "1" shows "マイスター", and anything
                                ' else, or a pattern that is not found, shows blank.
                                Select Case m_ptm(0)("lPatternMDRT")
                                    Case "0"
                                        str = "MDRT"
                                    Case "1"
                                        str = "マイスター"
                                    Case Else
                                        str = ""
                                End Select
                            End If
                        End If
                    End If
                End If

                Exit Select

            Case clsDefineDBTableName.MSD.action_DratatiaAgency

                '製品選択、JS読み込み、DB格納処理
                'アポインタ
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                    ' The sFree4 value is shown only with DratatiaAgency ON and iGaikinFlg "3".
                    If _dc_loginOGM(OGM.iGaikinFlg) = "3" Then
                        str = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(MSD.sFree4)))
                    End If
                End If
                Exit Select


            ' Runs only for iGaikinFlg "4". dbPTM is loaded if needed and then re-selected for
            ' this row's lID alone, so after this cell it holds at most one pattern.
            Case clsDefineDBTableName.MSD.action_PatternName

                ''パターン名表示（名刺データは印刷仕分の結果を見ております）
                If _dc_loginOGM(OGM.iGaikinFlg) = "4" Then
                    str = ""

                    '◆パターンマスター
                    If IsNothing(dbPTM) Then
                        dbPTM = New clsDataTable(PTM.tableName, DBConnection)
                        Dim PTMcr As New Dictionary(Of String, String)
                        PTMcr.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                        PTMcr.Add("iSide", "0")
                        dbPTM.DBSelect(dbPTM.createWhere(PTMcr, False, True, True), , , , , False)
                    End If
                    '
                    '◆パターンマスターから取得
                    If IsNothing(dbPTM) = False Then
                        Dim dcSelPTM As New Dictionary(Of String, String)
                        dcSelPTM.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                        dcSelPTM.Add("iSide", "0")
                        dcSelPTM.Add("lID", CStr(row("lPatternID")))
                        dbPTM.DBSelect(dbPTM.createWhere(dcSelPTM), , , , , False)
                        ' The pattern's PTM.T column is shown. When no pattern matches, the cell
                        ' stays empty.
                        If dbPTM.TableValue.Rows.Count > 0 Then '内容がある場合
                            str = dbPTM.TableValue.Rows(0)(PTM.T)
                        End If
                    End If
                End If

                Exit Select

            Case clsDefineDBTableName.MSD.action_OnlineMode
                Dim strModeStr As String = ""
                Dim strModeIcon As String = ""
                ' Val turns a non-numeric or empty lOnlineMode into 0 before GetOnlineModeStr
                ' fills strModeStr, which becomes the cell text.
                clsWebCommon.GetOnlineModeStr(CInt(Val(row(MSD.lOnlineMode))), strModeStr, strModeIcon)

                Dim strImgTag As String = strModeStr
                str = strImgTag

            Case clsDefineDBTableName.MSD.action_ShoninSyain

                Dim strOrderStatus As String = CStr(row(clsDefineDBTableName.MSD.lOrderStatus))
                ' Dashes are the default, shown unless the status is "1", an approver number is
                ' stored, and an ADM record is found for it.
                str = "－－－"
                If strOrderStatus = "1" Then
                    Dim strShoninSyainNo As String = CStr(row(clsDefineDBTableName.MSD.sShoninSyainNo))
                    If strShoninSyainNo = "" Then
                    Else
                        If IsNothing(dbADM) Then
                            dbADM = New clsDataTable(ADM.tableName, DBConnection)
                        End If
                        Dim crADM As New Dictionary(Of String, String)
                        crADM.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                        crADM.Add("sSyainNo", CStr(strShoninSyainNo))
                        ' The approver is looked up in the login organization's ADM records, and
                        ' the result is shown as number, family name, given name separated by
                        ' spaces.
                        dbADM.DBSelect(dbADM.createWhere(crADM), , , , , False)

                        '社員番号社員苗字半角スペース社員名
                        If dbADM.TableValue.Rows.Count > 0 Then
                            str = Web.HttpUtility.HtmlEncode(strShoninSyainNo) & " "
                            str &= Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(dbADM.TableValue.Rows(0)(ADM.sNameSei))) & " "
                            str &= Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(dbADM.TableValue.Rows(0)(ADM.sNameMei)))
                        End If
                    End If
                End If

            ' Any column without its own case uses the default rendering below.
            Case Else
                bToDo = True

        End Select

        If bToDo Then
            ' The default shows the encoded stored value.
            str = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))

            ''行削除用の制約キー
            Dim dbMSKlineDel As New clsDataTable("MSK", DBConnection)
            ' A new MSK table object is created on every default cell just to read its column
            ' list.
            Dim dcMSKcolumns As List(Of String) = dbMSKlineDel.GetColumns
            Dim dcMSDKeys As List(Of String) = dbMSD.GetTableKey
            Dim DelParam As String = String.Empty

            ' A column that exists in MSK but is not an MSD key also gets a hidden input carrying
            ' the same encoded value. Key columns are left out here because setHiddenPK emits
            ' them.
            If dcMSKcolumns.Contains(ColumnName) And (Not dcMSDKeys.Contains(ColumnName)) Then
                str = str & "<input type=""hidden"" name=""" & ColumnName & """ value=""" & str & """>"
            End If

        End If
        ' Trim turns the single-space placeholders of date and lKigawari cells into empty strings
        ' and removes padding left by the name joins.
        str = str.Trim()

        Return str

    End Function

    ''' <summary>
    ''' A file is restricted when tblSelPrtPermission has any row for the organization and file, and
    ''' it is allowed only if one of those rows also names sKyotenCode. Files with no rows at all
    ''' are unrestricted. For example, file F listed only for K1 gives False for a user in K2. Front
    ''' and back slots are checked for each index before the next index.
    ''' </summary>
    Protected Function CheckMYPlusSelectPartsPermission(ByRef dcRow As Dictionary(Of String, String), ByRef dcRowUra As Dictionary(Of String, String), ByVal sKyotenCode As String) As Boolean

        Dim wk As String = ""
        Dim dbSelPrt As New clsDataTable(tblSelPrtPermission.tablename, Me.DBConnection)
        Dim rtn As Boolean = True

        ' Only the slots sPartsSentaku1 to sPartsSentaku4 are checked, and only when present and
        ' non-empty.
        For i = 1 To 4
            Dim selParts As String = "sPartsSentaku" & CStr(i)

            If dcRow.ContainsKey(selParts) Then
                If dcRow.Item(selParts) <> "" Then
                    ' Single quotes are doubled in every value placed into the SQL text.
                    wk = tblSelPrtPermission.sOrgaID & "='" & Replace(_dc_loginOGM(OGM.sOrgaID), "'", "''") & "' and " _
                                                        & tblSelPrtPermission.sFile & "='" & Replace(dcRow.Item(selParts), "'", "''") & "'"

                    ' The first count shows whether the file is restricted at all; only then is
                    ' the narrower count with the location code run.
                    If dbSelPrt.DBSelectCount(wk) > 0 Then
                        wk = wk & " and " & tblSelPrtPermission.sKyotenCode & "='" & Replace(sKyotenCode, "'", "''") & "'"

                        ' The first disallowed file on either side ends the loop with False.
                        If dbSelPrt.DBSelectCount(wk) = 0 Then
                            rtn = False
                            Exit For
                        End If
                    End If
                End If
            End If

            ' An empty back dictionary means a single-sided card, so only front slots are checked.
            If dcRowUra.Count > 0 Then
                If dcRowUra.ContainsKey(selParts) Then
                    If dcRowUra.Item(selParts) <> "" Then
                        wk = tblSelPrtPermission.sOrgaID & "='" & Replace(_dc_loginOGM(OGM.sOrgaID), "'", "''") & "' and " _
                                                         & tblSelPrtPermission.sFile & "='" & Replace(dcRowUra.Item(selParts), "'", "''") & "'"
                        If dbSelPrt.DBSelectCount(wk) > 0 Then
                            wk = wk & " and " & tblSelPrtPermission.sKyotenCode & "='" & Replace(sKyotenCode, "'", "''") & "'"
                            If dbSelPrt.DBSelectCount(wk) = 0 Then
                                rtn = False
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return rtn
    End Function

    ''' <summary>
    ''' 面のパターンファイル存在チェックと、パターンに含まれる項目の入力フォーム設定チェック
    ''' </summary>
    ''' <param name="dc">データチェッククラス</param>
    ''' <param name="row">チェックする面のデータ</param>
    ''' <param name="errMsg">エラーメッセージ（各メッセージの後に"&#13;"を付けて追加）</param>
    Protected Sub CheckPatternAndFGF(ByVal dc As DataCheck_MSD, ByVal row As Dictionary(Of String, String), ByRef errMsg As String)
        ' The pattern directory is the base directory plus cgi\patternstd\ and the row's
        ' organization. getLOF returns the pattern file name for this side's data, without
        ' extension.
        Dim strPatternFilePath As String = clsWebCommon.getBaseDirectory() & "cgi\patternstd\" & row(MSD.sOrgaID) & "\"
        Dim strPatternFileName As String = clsCommon.getLOF(strPatternFilePath, row)
        ' Without a pattern file, only the Err130 placeholder message is added, and the item
        ' checks are skipped.
        If strPatternFileName.Length = 0 Then
            errMsg = errMsg & "%DataCheck_Msg_Err130%" & "&#13;"
            Return
        End If
        ' The .lof file lists the items the pattern uses, and only those fields of the row are
        ' checked.
        Dim listChk As List(Of String) = clsLofCommon.getLofItemList(strPatternFilePath & strPatternFileName & ".lof")

        ' A fresh MakeInputForm table is loaded for the row's organization on every call, so the
        ' front and back of each row each query it once.
        Dim dbMakeInputForm As New clsDataTable(MakeInputForm.tableName, Me.DBConnection)
        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(MakeInputForm.sOrgaID, row(MSD.sOrgaID))
        dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(dcWhere, False, True, True, False), "", "", Nothing, 0, True)

        ' Each non-empty message from dataCheckFGF is appended followed by "&#13;".
        For Each key As String In row.Keys
            If listChk.Contains(key) Then
                Dim tempMSG As String = dc.dataCheckFGF(row, key, dbMakeInputForm)
                If Not tempMSG.Equals("") Then
                    errMsg = errMsg & tempMSG & "&#13;"
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 名刺データのおもて面と裏面整合性チェック
    ''' </summary>
    ''' <param name="errMsg">エラーメッセージ</param>
    ''' <param name="dcRowOmote">おもて面のデータ</param>
    ''' <param name="dcRowUra">裏面のデータ</param>
    ''' <remarks></remarks>
    Protected Sub Dratatia_MDRT(ByRef errMsg As String, ByRef dcRowOmote As Dictionary(Of String, String), ByRef dcRowUra As Dictionary(Of String, String))

        ' Checks that the front and back patterns' lPatternMDRT categories may be combined, and
        ' appends a fixed message to errMsg when they may not. For iGaikinFlg "1", differing
        ' categories are allowed when either side is "2": "0" with "2" passes, and "0" with "1"
        ' fails. For "2", any difference fails.
        Dim TorokuFlag As Boolean = False
        Dim GaikinFlg As String = _dc_loginOGM(OGM.iGaikinFlg)

        'なにもしない（通常）
        Select Case GaikinFlg
            ' Every iGaikinFlg other than "1" or "2" returns without checking anything.
            Case "1", "2"
            Case Else
                Exit Sub
        End Select

        'マスタの取得
        Dim crPTM As New Dictionary(Of String, String)
        ' Separate table objects hold the front and back pattern rows, so the second query does
        ' not replace the first row.
        Dim dbPTMOmote As New clsDataTable(PTM.tableName, DBConnection)
        Dim dbPTMUra As New clsDataTable(PTM.tableName, DBConnection)
        Dim rowPTMOmote As Dictionary(Of String, String)
        Dim rowPTMUra As Dictionary(Of String, String)

        'おもて面
        crPTM.Clear()
        ' Patterns are looked up by organization and lID, with no iSide filter, so a back-side
        ' pattern ID is found as well.
        crPTM.Add(PTM.sOrgaID, dcRowOmote(MSD.sOrgaID))
        crPTM.Add(PTM.lID, dcRowOmote(MSD.lPatternID))
        dbPTMOmote.DBSelect(dbPTMOmote.createWhere(crPTM), , , , , True)
        rowPTMOmote = dbPTMOmote.getRow2dc

        'うらめん
        crPTM.Clear()
        crPTM.Add(PTM.sOrgaID, dcRowUra(MSD.sOrgaID))
        crPTM.Add(PTM.lID, dcRowUra(MSD.lPatternID))
        dbPTMUra.DBSelect(dbPTMUra.createWhere(crPTM), , , , , True)
        rowPTMUra = dbPTMUra.getRow2dc

        ' Equal categories always pass, whatever iGaikinFlg is.
        If rowPTMOmote.Item(PTM.lPatternMDRT) = rowPTMUra.Item(PTM.lPatternMDRT) Then
            '同じ区分同士
            Exit Sub
        Else

            If GaikinFlg = "1" Then
                If rowPTMOmote.Item(PTM.lPatternMDRT) = "2" Or rowPTMUra.Item(PTM.lPatternMDRT) = "2" Then
                    'どちらかが区分2（OK）
                Else
                    TorokuFlag = True
                End If
            Else
                '異なる区分の組み合わせ
                TorokuFlag = True

            End If

            ' Only TorokuFlag adds the message, and at most one message is added per call.
            If TorokuFlag = True Then
                '登録禁止
                errMsg = errMsg & "おもて面とうら面の組み合わせが正しくないデータの為、名刺を申請することが出来ません。名刺データ編集の後、再度ご申請ください。"
                errMsg = errMsg & "&#13;"
            End If
        End If

    End Sub

    ''
    ''' <summary>
    ''' 表示中の名簿情報がうら面登録されているかどうか確認し、該当データをmsdから取得
    ''' </summary>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetUramenData(ByRef row As DataRow) As Dictionary(Of String, String)
        'GNKからうら面データの確認
        Dim crGnk As New Dictionary(Of String, String)
        ' The GNK count uses the row's organization, employee, card number and lKigawari with
        ' lPrintSide "1". Only when a record exists is the same criteria used to select from
        ' dbMSD, whose first row is returned. An empty dictionary means the card has no back side.
        ' This call replaces dbMSD's TableValue, so dbMSD must already exist.
        crGnk.Add("sOrgaID", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sOrgaID)))
        crGnk.Add("sSyainNo", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sSyainNo)))
        crGnk.Add("sMeishiNo", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.sMeishiNo)))
        crGnk.Add("lKigawari", clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lKigawari)))
        crGnk.Add("lPrintSide", "1")
        Dim tblGnk As New clsDataTable("GNK", Me.DBConnection)
        Dim gnkWhere As String = tblGnk.createWhere(crGnk)

        Dim iCount As Integer = tblGnk.DBSelectCount(gnkWhere)
        Dim dcUramenRes As New Dictionary(Of String, String)
        If iCount > 0 Then
            dbMSD.DBSelect(dbMSD.createWhere(crGnk), , , , , False)
            dcUramenRes = dbMSD.getRow2dc()
        End If
        Return dcUramenRes
    End Function


    ''' <summary>
    ''' 検索画面へ戻るボタンの表示制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub setReSearchButton()
        ' The search-return button is removed for competence "0" and shown for every other value;
        ' the placeholder is always replaced.
        Dim str As String = "<input name=""btnReSearch"" value=""%Common_Button_ReSearch%"" onclick=""JavaScript:BackSearch();"" type=""button"" class=""btn btn-default btn-sm"">"

        If _dc_loginADM("iCompetence").Equals("0") Then
            str = ""
        End If

        '検索画面へ戻るボタンをセット
        Me.setReplace_Value("%RESEARCH_BUTTON%", str)

    End Sub

    ''' <summary>
    ''' メッセージ表示用の情報をデータベースから取得
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function checkMaster() As String
        ' Returns an empty string when the masters needed by the organization exist; otherwise it
        ' returns Error001 followed by one line per missing master. For example, with both flags
        ' "1" and both tables empty, the result is Error001, then the Haiso line, then the Seikyu
        ' line.
        Dim rtn As String = ""

        Dim str_Error As String = ""

        'マスタのチェック
        Dim m_DBTbl As clsDataTable
        Dim crMSD As New Dictionary(Of String, String)
        crMSD.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))

        ' tblHaiso must hold at least one row for the organization only when iHaiso is "1".
        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
            m_DBTbl = New clsDataTable("tblHaiso", Me.DBConnection)
            If m_DBTbl.DBSelectCount(m_DBTbl.createWhere(crMSD), False) <= 0 Then
                str_Error = str_Error & "%ListMSD_PageBase_str_HaisoMaster%" & vbCrLf
            End If
        End If

        ' tblSeikyu must hold at least one row for the organization only when iSeikyu is "1".
        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            m_DBTbl = New clsDataTable("tblSeikyu", Me.DBConnection)
            If m_DBTbl.DBSelectCount(m_DBTbl.createWhere(crMSD), False) <= 0 Then
                str_Error = str_Error & "%ListMSD_PageBase_str_SeikyuMaster%" & vbCrLf
            End If
        End If

        If str_Error.Length > 0 Then
            str_Error = "%ListMSD_PageBase_Error001%" & vbCrLf & str_Error
            rtn = str_Error
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Builds JavaScript statements that append the selected row's codes to the document.input
    ''' fields. str indexes the form arrays by chkCnt[i] and goes into %copyInputTags%; str1 reads
    ''' single form fields and goes into %copyInputTag%. With neither flag set, both placeholders
    ''' become empty.
    ''' </summary>
    Protected Sub set_copyInputTag()
        Dim str As String = ""
        Dim str1 As String = ""


        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then

            ' Billing code copying is added only when iSeikyu is "1".
            str = str & clsCommon.gTab(3) & "document.input.sSeikyuCode.value += document.frm.sSeikyuCode[chkCnt[i]].value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sSeikyuCode.value += document.frm.sSeikyuCode.value;" & vbCrLf

        End If

        ' Delivery fields are copied only when iHaiso is "1", in the same order in both scripts.
        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then

            str = str & clsCommon.gTab(3) & "document.input.sHaisoCode.value += document.frm.sHaisoCode[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoName.value += document.frm.sHaisoName[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoSendName.value += document.frm.sHaisoSendName[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoYubin.value += document.frm.sHaisoYubin[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoAdd1.value += document.frm.sHaisoAdd1[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoAdd2.value += document.frm.sHaisoAdd2[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoAdd3.value += document.frm.sHaisoAdd3[chkCnt[i]].value;" & vbCrLf
            str = str & clsCommon.gTab(3) & "document.input.sHaisoContact.value += document.frm.sHaisoContact[chkCnt[i]].value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoCode.value += document.frm.sHaisoCode.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoName.value += document.frm.sHaisoName.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoSendName.value += document.frm.sHaisoSendName.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoYubin.value += document.frm.sHaisoYubin.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoAdd1.value += document.frm.sHaisoAdd1.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoAdd2.value += document.frm.sHaisoAdd2.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoAdd3.value += document.frm.sHaisoAdd3.value;" & vbCrLf
            str1 = str1 & clsCommon.gTab(3) & "document.input.sHaisoContact.value += document.frm.sHaisoContact.value;" & vbCrLf

            ' lHaisoType is copied only when the organization's lHaisoType is "1", and only inside
            ' the iHaiso block.
            If _dc_loginOGM(OGM.lHaisoType).Equals("1") Then
                str = str & clsCommon.gTab(3) & "document.input.lHaisoType.value += document.frm.lHaisoType[chkCnt[i]].value;" & vbCrLf
                str1 = str1 & clsCommon.gTab(3) & "document.input.lHaisoType.value += document.frm.lHaisoType.value;" & vbCrLf
            End If

        End If

        ' Both placeholders are always replaced, so no unreplaced token is left in the page.
        Me.setReplace_Value("%copyInputTag%", str1)
        Me.setReplace_Value("%copyInputTags%", str)

    End Sub

    Protected Sub make_HaisoCheckScript()
        Dim str As String = ""

        ' The delivery check script is included only when iHaiso is "1"; otherwise the placeholder
        ' becomes empty.
        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
            str = clsWebCommon.make_HaisoCheckScript
        End If

        Me.setReplace_Value("%HAISOCHECKSCRIPT%", str)
    End Sub

    Protected Sub make_SeikyuCheckScript()
        Dim str As String = ""

        ' The billing check script is included only when iSeikyu is "1"; otherwise the placeholder
        ' becomes empty.
        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            str = clsWebCommon.make_SeikyuCheckScript
        End If

        setReplace_Value("%SEIKYU_CHECK%", str)
    End Sub

    ''' <summary>
    ''' 更新処理用に指定のデータの主キーをHidden項目として作成する。
    ''' </summary>
    ''' <param name="primarykeys">指定テーブルの主キー項目一覧</param>
    ''' <param name="row">主キー情報を取得する元になるデータ</param>
    ''' <returns>指定行データを識別する為の主キーのhidden項目を含むHTML文字列</returns>
    ''' <remarks></remarks>
    Protected Overrides Function setHiddenPK(ByVal primarykeys As List(Of String), ByVal row As DataRow) As String
        ' Each key column is emitted as a hidden input passed through cKey.EncryptString and then
        ' EscapeUriString. lOrderStatus follows as plain text because it is not a key but is still
        ' needed on submit.
        Dim html As String = ""

        For Each colname As String In primarykeys
            html = html & "<INPUT TYPE=""hidden"" NAME=""" & colname & """ value=""" & System.Uri.EscapeUriString(cKey.EncryptString(row(colname).ToString())) & """>" & vbCrLf
        Next colname

        '並び順等で主キー項目として存在しない検索条件抜粋
        html = html & "<input type=""hidden"" name=""lOrderStatus"" value=""" & clsCommon.DBNull2String(row(clsDefineDBTableName.MSD.lOrderStatus)) & """>" & vbCrLf


        ' With W500 ON, the W500check input is added, and employee and card numbers are added
        ' under dec_ names, only URI-escaped.
        If clsSettingXML._dcXMLValue(ConfigKeys.W500).Equals("ON") Then
            html += Me.makeElementDratatiaWhite500(row)

            html = html & "<input type=""hidden"" name=""dec_sSyainNo"" value=""" & System.Uri.EscapeUriString(row(MSD.sSyainNo).ToString) & """>" & vbCrLf
            html = html & "<input type=""hidden"" name=""dec_sMeishiNo"" value=""" & System.Uri.EscapeUriString(row(MSD.sMeishiNo).ToString) & """>" & vbCrLf

        End If

        ' The lOnlineMode input is added only when Online is "ON" and Online_OnlineMode is "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
            'リスト１－１へ追加（2021/09/02）
            '利用モードの隠し項目を作成
            Dim str As String = "<input type=""hidden"" name=""lOnlineMode"" value=""" & System.Uri.EscapeUriString(row(MSD.lOnlineMode).ToString) & """>" & vbCrLf
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                ' When OGMGaikinAdd is ON, the lOnlineMode field is left out for the iGaikinFlg
                ' value clsCommon.enmGaikin.Futo.
                If _dc_loginOGM(OGM.iGaikinFlg) = clsCommon.enmGaikin.Futo Then
                    str = ""
                End If
            End If
            html += str
        End If

        Return html
    End Function

    ''' <summary>
    ''' Returns a hidden W500check input with value "1" when the card is single-sided or the two
    ''' sides do not both qualify. It returns "0" when both qualify, when a pattern cannot be found,
    ''' or when an exception occurs before wk changes. Pattern rows are cached in dcUsePTMs, and
    ''' dbPTM is re-selected to a single pattern on a cache miss.
    ''' </summary>
    Protected Function makeElementDratatiaWhite500(ByVal row As DataRow) As String

        Dim wk As String
        ' "0" is the default, so early returns after a missing pattern and caught exceptions yield
        ' value 0.
        wk = "<input type=""hidden"" name=""W500check"" value=""0"">"

        Try

            ' パターンマスタ確認のためデータ取得
            If IsNothing(dbPTM) Then
                dbPTM = New clsDataTable(PTM.tableName, DBConnection)
            End If

            ' パターンマスタ情報保持
            If IsNothing(dcUsePTMs) Then
                dcUsePTMs = New Dictionary(Of String, Dictionary(Of String, String))
            End If

            ' おもて面のパターンマスタ情報（キャッシュ）を確認
            Dim usePtmOmote As Dictionary(Of String, String)
            Dim lPatternIDomote As String = row(MSD.lPatternID).ToString

            ' On a cache hit, no query runs for the front pattern.
            If dcUsePTMs.ContainsKey(lPatternIDomote) Then
                ' キャッシュしているのであれば、キャッシュからパターンマスタ情報を取得する
                usePtmOmote = dcUsePTMs.Item(lPatternIDomote)
            Else
                ' パターンマスタ情報を格納するための Dictionary を生成
                Dim use_PTMSearchCondition As New Dictionary(Of String, String)
                usePtmOmote = New Dictionary(Of String, String)

                ' マスタ検索に使用するキー情報を設定
                use_PTMSearchCondition.Add(PTM.sOrgaID, CStr(row(MSD.sOrgaID)))
                use_PTMSearchCondition.Add(PTM.lID, lPatternIDomote)

                ' パターンマスタ検索
                dbPTM.DBSelect(dbPTM.createWhere(use_PTMSearchCondition), , , , , True)
                ' The front pattern is looked up by the row's organization and lPatternID without
                ' an iSide filter.
                usePtmOmote = dbPTM.getRow2dc

                If usePtmOmote.Count > 0 Then
                    ' 取得できていればキャッシュに格納
                    dcUsePTMs.Add(lPatternIDomote, usePtmOmote)
                Else
                    'おもて面が存在しない場合、エラーになるため警告Logを出し処理を終了する。
                    clsLog.Warn("[sOrgaID=" & row(MSD.sOrgaID) & " , lPatternID=" & row(MSD.lPatternID) & "]" & "存在しないパターンIDが指定された")
                    ' A missing front pattern is logged and returns the default "0" without
                    ' looking for the other side.
                    Return wk
                End If
            End If

            'GNKからうら面データの確認しあればmsdからうら面パターンの情報を取得する
            Dim crGnk As New Dictionary(Of String, String)
            ' The other side is read from MSD through a clsMSDTable with the same keys as the
            ' displayed row.
            Dim tblGnk As New clsMSDTable("", Me.DBConnection)
            Dim usePtmUra As Dictionary(Of String, String)
            crGnk.Add(MSD.sOrgaID, CStr(row(MSD.sOrgaID)))
            crGnk.Add(MSD.sSyainNo, CStr(row(MSD.sSyainNo)))
            crGnk.Add(MSD.sMeishiNo, CStr(row(MSD.sMeishiNo)))
            crGnk.Add(MSD.lKigawari, CStr(row(MSD.lKigawari)))
            ' The other side is the opposite lPrintSide: a row with "0" looks for "1", and any
            ' other value looks for "0".
            crGnk.Add(MSD.lPrintSide, CStr(IIf(row(MSD.lPrintSide) = "0", "1", "0")))

            Dim gnkWhere As String = tblGnk.createWhere(crGnk)
            tblGnk.DBSelect(gnkWhere, , , , , True)

            '**名簿かうら面がある場合
            If tblGnk.TableValue.Rows.Count > 0 Then
                ' The other side's lPatternID is taken from the first matching record.
                Dim lPatternIDUra As String = CStr(tblGnk.TableValue.Rows(0)(MSD.lPatternID))

                '２面目のパターンマスタのデータが取得できていない場合には検索する
                ' うら面のパターンマスタ情報（キャッシュ）を確認
                If dcUsePTMs.ContainsKey(lPatternIDUra) Then
                    ' キャッシュしているのであれば、キャッシュからパターンマスタ情報を取得する
                    usePtmUra = dcUsePTMs.Item(lPatternIDUra)

                Else
                    ' パターンマスタ情報を格納するための Dictionary を生成
                    Dim use_PTMSearchCondition As New Dictionary(Of String, String)
                    usePtmUra = New Dictionary(Of String, String)

                    ' マスタ検索に使用するキー情報を設定
                    use_PTMSearchCondition.Add(PTM.sOrgaID, CStr(tblGnk.TableValue.Rows(0)(MSD.sOrgaID)))
                    use_PTMSearchCondition.Add(PTM.lID, lPatternIDUra)

                    ' パターンマスタ検索
                    dbPTM.DBSelect(dbPTM.createWhere(use_PTMSearchCondition), , , , , True)
                    usePtmUra = dbPTM.getRow2dc

                    ' Only patterns that were found are cached, so a missing pattern is queried
                    ' again on the next row that uses it.
                    If usePtmUra.Count > 0 Then
                        ' 取得できていればキャッシュに格納
                        dcUsePTMs.Add(lPatternIDUra, usePtmUra)
                    Else
                        'うら面が存在しない場合、エラーになるため警告Logを出し処理を終了する。
                        clsLog.Warn("[sOrgaID=" & tblGnk.TableValue.Rows(0)(MSD.sOrgaID) & " , lPatternID=" & tblGnk.TableValue.Rows(0)(MSD.lPatternID) & "]" & "存在しないパターンIDが指定された")
                        ' A missing back pattern is logged and returns the default "0".
                        Return wk
                    End If
                End If

            Else
                '片面データの場合
                Return "<input type=""hidden"" name=""W500check"" value=""1"">"

            End If

            ' The setting names the column that holds the selected image, and the same column is
            ' read from both sides.
            Dim strW500SentakuImage As String = clsSettingXML._dcXMLValue(ConfigKeys.W500SentakuImage)

            ' Value 0 needs all four conditions: lW500 "1" on both patterns and a non-blank
            ' selected image on both sides. For example, front lW500 "1" and back "0" gives "1".
            ' AndAlso stops at the first failing condition.
            If usePtmOmote(PTM.lW500) = "1" AndAlso clsCommon.DBNull2String(row(strW500SentakuImage)).Trim <> "" AndAlso usePtmUra(PTM.lW500) = "1" AndAlso clsCommon.DBNull2String(tblGnk.TableValue.Rows(0)(strW500SentakuImage)).Trim <> "" Then
                ' おもて面・うら面ともに W500 かつ 選択イメージが設定されている
            Else
                wk = "<input type=""hidden"" name=""W500check"" value=""1"">"
            End If

        Catch ex As Exception
            ' エラーが出る場合には警告レベルのログを残す（必要個所に出す）
            clsLog.Err(ex.Message)
        End Try

        ' wk is "0" unless the final check above set it to "1".
        Return wk
    End Function

End Class
