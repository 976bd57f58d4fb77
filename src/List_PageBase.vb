''' <summary>
''' Base page for paged list screens, which builds the pager, the header row and the body rows and
''' writes them into the template placeholders %SELECTPAGE%, %LIST_VIEW% and %LIST_ROWS%.
''' Make_ListHTML drives the flow: a per-table DataCheck_base supplies the WHERE and ORDER BY, and
''' checkSelectCount counts matching rows and stops when the count is over the configured limit.
''' After that, PageList_Select and Make_View run, DBSelect fetches the page, and Make_LINE renders
''' each row. Subclasses supply valueConvertTableData, which Make_LINE calls for each cell, and
''' setBackValue. SplitReadFlg is read by both Make_ListHTML and PageList_Select, while SELECTPAGE,
''' LIST_ROWS and ROWS_COUNT keep the latest output.
''' </summary>
Public MustInherit Class List_PageBase
    Inherits Master_PageBase

    '選択したページ
    Protected SELECTPAGE As String = String.Empty

    'お客さま情報定型書簡などといった一覧を複数ページに分割するかのフラグ
    Protected SplitReadFlg As Boolean = True    ' '2016/12/16 クリックポストに関する設定の追加

    '検索結果の行数
    Protected LIST_ROWS As String = String.Empty    ' '2016/12/16 クリックポストに関する設定の追加

    ''' <summary>
    '''検索結果数
    '''</summary>
    '''<returns>検索結果数</returns>
    '20230111
    Protected ROWS_COUNT As Integer = 0
    ''' <summary>
    ''' 一覧画面に戻ってきた際に使用するQueryString情報を設定
    ''' </summary>
    Protected MustOverride Sub setBackValue()

    ''' <summary>
    ''' お客様一覧の特殊項目の設定を行う
    ''' </summary>
    ''' <param name="ColumnName">項目名</param>
    ''' <param name="row">レコード</param>
    ''' <returns></returns>
    Protected MustOverride Function valueConvertTableData(ColumnName As String, row As DataRow) As String

    ''' <summary>
    ''' 画面レンダリング前の初期処理
    ''' </summary>
    ''' <remarks>通常のセッション情報を作らない場合上書き</remarks>
    Protected Overrides Sub startProc()

        ' Base start-up runs first. Then, when the session has no entry for appName and the
        ' request did not come from a search screen (no "Search" key), there are no search
        ' conditions, so the user is redirected to the error page with the menu as the return
        ' target.
        MyBase.startProc()

        '2019/11/05 TEMFおよびEXCELボタンからの戻りの際に例外が発生する不具合の修正
        If SessionKeys_Contains(appName) = False Then
            If browserData.Keys.Contains("Search") = False Then
                clsLog.Debug("検索画面以外からの遷移で、検索条件の情報なし", Nothing)
                Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
            End If
        End If


        ' Session and browser data are synchronised in this order: session values are merged into
        ' browserData first, and the result is written back to the session.
        setSession2BrowserData(False, "")
        setBrowserData2Session("")

    End Sub

    ''' <summary>
    ''' ページリストの生成
    ''' </summary>
    ''' <param name="pageNum">現在表示ページ</param>
    ''' <param name="MaxRowCnt">総ROW数</param>
    ''' <param name="lPageMax"></param>
    ''' <remarks></remarks>
    Sub PageList_Select(pageNum As Integer, MaxRowCnt As Integer, Optional lPageMax As Integer = 0)

        'ページ分割なしの場合
        If MaxRowCnt < lPageMax Or SplitReadFlg = False Then    ' '2016/12/16 クリックポストに関する設定の追加
            ' There is no pager when splitting is off or all rows fit on one page. With the
            ' default lPageMax of 0 the row test can never be true, so in that case the configured
            ' page size is applied below. A row count exactly equal to the page size still gets a
            ' pager.
            Me.setReplace_Value("%SELECTPAGE%", "")
            Exit Sub
        End If

        'ページボタン表示数（仮：現在のページが最後の場合５ページ前からの表示となる）
        Const disp_PageCount = 5

        'ページボタンのHTML作成
        Dim w_html As New System.Text.StringBuilder

        clsLog.Debug("lPageMax = " & lPageMax, Nothing)
        'リストの数が１ページの数を超えた時
        If lPageMax <= 0 Then lPageMax = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        clsLog.Debug("MaxRowCnt = " & MaxRowCnt, Nothing)

        'リストの総ページを求める
        Dim lListMax As Integer = MaxRowCnt \ lPageMax

        ' Ceiling division for the page count: 45 rows at 20 per page gives 45\20 = 2, and the
        ' remainder 5 adds one, so there are 3 pages.
        lListMax = lListMax + IIf(MaxRowCnt Mod lPageMax > 0, 1, 0)

        clsLog.Debug("lListMax = " & lListMax, Nothing)
        clsLog.Debug("現在のページ = " & pageNum, Nothing)

        'テキスト描画に使用する、ネストの深さレベル
        Dim indentLevel = 8
        ' Page 0 is treated as page 1, so the window and the first/previous buttons behave as they
        ' do for the first page.
        If pageNum = 0 Then
            pageNum = 1
        End If
        w_html.Append(gTab(indentLevel) & "<div class=""pagination"">" & vbCrLf)
        w_html.Append(gTab(indentLevel) & "<ul>" & vbCrLf)

        Dim wDisp As String = ""
        Dim wLink As String = ""
        Dim wColor As String = ""

        '最初へ
        If pageNum <= 1 Then
            ' On the first page both left buttons get the disabled class and no href. Otherwise
            ' wLink holds the previous-page link and wColor holds the jump-to-first link.
            wDisp = " disabled"
            wLink = ""
            wColor = ""
        Else
            wDisp = ""
            wLink = " href=""JavaScript:ChangePage(" & (pageNum - 1) & ");"""
            wColor = " href=""JavaScript:ChangePage(1);"""
        End If
        ' The double-arrow button jumps to page 1 through wColor. The single-arrow button at the
        ' next li goes back one page through wLink.
        w_html.Append(gTab(indentLevel) & "<li>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "<a class=""btn-nav icon item" & wDisp & """ " & wColor & ">" & vbCrLf)
        w_html.Append(gTab(indentLevel + 2) & "<span class=""icon-arrow-w-left""></span>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "</a>" & vbCrLf)
        w_html.Append(gTab(indentLevel) & "</li>" & vbCrLf)

        w_html.Append(gTab(indentLevel) & "<li>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "<a class=""btn-nav icon item" & wDisp & """ " & wLink & ">" & vbCrLf)
        w_html.Append(gTab(indentLevel + 2) & "<span class=""icon-arrow-left""></span>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "</a>" & vbCrLf)
        w_html.Append(gTab(indentLevel) & "</li>" & vbCrLf)

        '1ページ目  5ページづつ
        Dim from As Integer   '最初
        Dim to_k As Integer   '最後

        ' disp_PageCount / 2 is the Double 2.5, and CInt uses banker's rounding, so the right edge
        ' alternates. Page 1 gives 3.5 → 4, page 2 gives 4.5 → 4, and page 3 gives 5.5 → 6. The
        ' edge is then clamped to the last page.
        to_k = CInt(pageNum + disp_PageCount / 2)
        If to_k > lListMax Then to_k = lListMax 'しない

        ' The window start is five buttons back from the edge. If it falls below 1, the window is
        ' shifted right by the shortfall and clamped again. With 10 pages and page 1: to_k 4, from
        ' 0, so buttons 1–5. With 10 pages and page 10: 12 is clamped to 10, so buttons 6–10. With
        ' 3 pages and page 1: buttons 1–3.
        from = to_k - disp_PageCount + 1
        If from < 1 Then
            to_k = to_k + (0 - from)
            from = 1
        End If
        If to_k > lListMax Then to_k = lListMax 'しない
        ' If the requested page is past the last page, the window is stretched to reach it so the
        ' current page still appears.
        If to_k < pageNum Then to_k = pageNum

        Dim dStyle As String = " active large"
        For w_list = from To to_k
            w_html.Append(gTab(indentLevel) & "<li>" & vbCrLf)
            ' The current page is rendered as an active item with no link. Every other number
            ' calls ChangePage. Trim is needed because Str puts a leading space before positive
            ' numbers.
            If w_list = pageNum Then
                w_html.Append(gTab(indentLevel + 2) & "<a class=""item active large"">" & pageNum & "</a>" & vbCrLf)
            Else
                w_html.Append(gTab(indentLevel + 2) & "<A class=""item"" href=""JavaScript:ChangePage(" & w_list & ");"">" & Trim(Str(w_list)) & "</a>" & vbCrLf)
            End If
            w_html.Append(gTab(indentLevel) & "</li>" & vbCrLf)

        Next

        '最後へ

        wDisp = ""
        wLink = ""
        wColor = ""
        ' The right-hand buttons are disabled on or past the last page. Otherwise wLink is the
        ' next page and wColor is the last page, lListMax.
        If pageNum >= lListMax Then
            wDisp = " disabled"
            wLink = ""
            wColor = ""
        Else
            wDisp = ""
            wLink = " href=""JavaScript:ChangePage(" & (pageNum + 1) & ");"""
            wColor = " href=""JavaScript:ChangePage(" & lListMax.ToString & ");"""

        End If

        ' The single arrow uses wLink (next page). The double arrow at the next li uses wColor
        ' (last page).
        w_html.Append(gTab(indentLevel) & "<li>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "<a class=""btn-nav icon item" & wDisp & """ " & wLink & ">" & vbCrLf)
        w_html.Append(gTab(indentLevel + 2) & "<span class=""icon-arrow-right""></span>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "</a>" & vbCrLf)
        w_html.Append(gTab(indentLevel) & "</li>" & vbCrLf)

        w_html.Append(gTab(indentLevel) & "<li>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "<a class=""btn-nav icon item" & wDisp & """ " & wColor & ">" & vbCrLf)
        w_html.Append(gTab(indentLevel + 2) & "<span class=""icon-arrow-w-right""></span>" & vbCrLf)
        w_html.Append(gTab(indentLevel + 1) & "</a>" & vbCrLf)
        w_html.Append(gTab(indentLevel) & "</li>" & vbCrLf)

        w_html.Append(gTab(indentLevel) & "</ul>" & vbCrLf)
        w_html.Append(gTab(indentLevel) & "</div>" & vbCrLf)

        ' The markup is kept in SELECTPAGE and also substituted into the template.
        Me.SELECTPAGE = w_html.ToString
        Me.setReplace_Value("%SELECTPAGE%", Me.SELECTPAGE)
    End Sub

    ''' <summary>
    ''' リストビューの作成
    ''' </summary>
    ''' <param name="TableName">テーブル名</param>
    ''' <param name="ViewColumnList">
    ''' <p>#0 表示カラム名</p>
    ''' <p>#1 表示テキスト</p>
    ''' <p>#2 表示フラグ(ListFlg)</p>
    ''' <p>#3 列の幅</p>
    ''' <p>#4 列に適用するスタイル(append \" style=\"" & #4 &"\" ")</p>
    ''' </param>
    ''' <param name="ViewInnerColumnDictionary">ViewColumnListに記録された以外で表示するカラム</param>
    Protected Sub Make_ListHTML(TableName As String, ViewColumnList As List(Of List(Of String)), Optional ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional boxState As Integer = 1, Optional pageMax As Integer = 0)

        ' LIST_ROWS is cleared first, so an early exit (over the limit or no rows) leaves it
        ' empty.
        LIST_ROWS = ""

        Dim dbList As clsDataTable
        ' "MSD" uses its own table class, created with an empty name. All other tables use the
        ' generic class.
        If TableName.Equals("MSD") Then
            dbList = New clsMSDTable("", Me.DBConnection)
        Else
            dbList = New clsDataTable(TableName, Me.DBConnection)
        End If

        '共通条件の作成
        Dim DC As DataCheck_base = DataCheck_base.GetInstance(TableName)     '2016/10/03 本来とり直しは必要ないはず！指摘漏れ？
        ' The checker must be initialised with the logged-in user records and browserData before
        ' it builds the common conditions shared by every list of this table.
        DC.Proc_init(dc_loginADM, dc_loginOGM, Me.browserData)
        Dim sWhere As String = DC.createPageWhere(dbList)

        'リストの変更モード無効 2015.10.16
        If TableName.Equals("MSD") Then

            ' Edit-change mode (config ON and either request flag "1") replaces the common WHERE
            ' completely, so the reference filtering below is skipped.
            If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") And (Me("Edit_ChangeSyain_Mode") = "1" Or Me("EditChange") = "1") Then
                sWhere = DC.createPageWhere_Edit_ChangeSyain(dbList)
            Else
                ' isString set to True keeps the reference record (sSyainNo 'reference') in the
                ' result. When it stays False, that record is excluded at the end of this branch.
                Dim isString As Boolean = False
                If Me.browserData.ContainsKey("Search") Then
                    '参照のみユーザーは、参照の場合一覧を表示しない
                    If Me.browserData("Search") = "Edit_SearchMSD.aspx" And dc_loginADM(ADM.iCompetence).Equals("3") Then isString = True
                    If Me.browserData("Search") = "MSD_Search.aspx" And dc_loginADM(ADM.iCompetence).Equals("3") Then isString = True
                    ' Level-1 "my data only" search applies when the config is ON, competence is
                    ' "1" or "4", and lApproval is "1". The list is then limited to the user's own
                    ' sSyainNo, with single quotes doubled before it goes into the SQL literal.
                    If Me.browserData("Search") = "MSD_Search.aspx" _
                        And clsSettingXML._dcXMLValue(ConfigKeys.LVL1SearchMyDataOnly).Equals("ON") _
                        And (dc_loginADM(ADM.iCompetence).Equals("1") Or dc_loginADM(ADM.iCompetence).Equals("4")) _
                        And dc_loginADM(ADM.lApproval).Equals("1") Then

                        'LVL1検索の場合は参照のみユーザー（もしくは出力のみ）の場合で、設定ファイルで自分のデータのみ編集可に設定されていれば検索条件にユーザーID追加
                        sWhere = sWhere & " AND MSD.sSyainNo = '" & Replace(dc_loginADM(ADM.sSyainNo), "'", "''") & "'"
                    End If
                End If

                ' The quote-specific-employee list (WhereMode selectRefarence) also keeps the
                ' reference record.
                If Me.browserData.ContainsKey("WhereMode") Then
                    'Welfare Order Systemの追加分　見積特定社員用一覧の場合はリファレンスを表示する
                    If Me.browserData("WhereMode") = "selectRefarence" Then isString = True
                End If

                If isString = False Then
                    ' The AND is appended without checking sWhere, so this step relies on
                    ' createPageWhere having returned conditions.
                    sWhere = sWhere & " AND MSD.sSyainNo <> 'reference' "
                End If
            End If
        End If

        ' For ADM with EditMyDataOnly ON, competence "0", "1" or "4" users coming from
        ' Edit_SearchADM.aspx see only their own record.
        If TableName.Equals("ADM") Then
            '20180306>>> 一覧表示される件数
            '自分のデータのみ編集可であり、一覧に自分のデータのみが表示されていないとうまくないため、下記が必要
            '20180309 変更 >>>検索系のみ

            'LVL2の出力のみユーザーは、Common_Searchの場合も自分のデータのみ表示する。
            If clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON") And Me.browserData.ContainsKey("Search") = True Then
                If (_dc_loginADM(ADM.iCompetence).Equals("0") Or _dc_loginADM(ADM.iCompetence).Equals("1") Or _dc_loginADM(ADM.iCompetence).Equals("4")) _
                    And Me.browserData("Search") = "Edit_SearchADM.aspx" Then
                    '20180309<<<
                    If sWhere <> "" Then
                        ' AND is added only when conditions already exist, so an empty WHERE
                        ' becomes the bare sSyainNo condition.
                        sWhere = sWhere & " AND "
                    End If
                    sWhere = sWhere & "sSyainNo='" & Replace(_dc_loginADM(ADM.sSyainNo), "'", "''") & "'"
                End If
            End If
            '20180306<<<

        End If

        Dim sOrderBy As String = ""

        Dim st = New StackTrace()

        '呼び出し元のメソッドへのスタックフレームを取得します。（0が自身のスタックフレーム）

        Dim sf = New StackFrame(1)


        'お客様一覧の場合、並び方が特別なため、間にswitchを挟む
        If TableName.Equals("MSD") _
            And (clsSettingXML._dcXMLValue(ConfigKeys.OrderListOrderBy).Length > 0) Then

            Dim setNotOrder As Boolean = False
            ' Frame 1 is the method that called Make_ListHTML. When that method's reflected type
            ' is named Order_ListMSD, the MSD ordering is built with setNotOrder True.
            If sf.GetMethod().ReflectedType.Name = "Order_ListMSD" Then
                setNotOrder = True
            End If
            ' The special MSD ordering is used only when OrderListOrderBy is configured. All other
            ' cases use the checker's normal ORDER BY.
            sOrderBy = DC.createPageOrderByMSD(dbList, setNotOrder)

            'select所在ページ数の取得は、create_PageWhere以降に行う必要あり.
            '※create_PageOrderByは発行SQLにDBオープンしており、カーソル内数字が取得時に上書きされてしまうため、件数取得→order順序と動いて行かない。
        Else
            sOrderBy = DC.createPageOrderBy(dbList)
        End If

        clsLog.Debug("list sWhere = " & sWhere, Nothing)
        clsLog.Debug("一覧を複数ページに分割するか：" & SplitReadFlg, Nothing)
        '検索件数

        Dim SelectCount As Integer = 0

        Dim select_offset As String = String.Empty
        ' In split mode the page size falls back to MASTER_PAGEMAX, the page number comes from the
        ' request, and the OFFSET clause is built before counting.
        If SplitReadFlg = True Then

            '1ページ内リスト表示件数
            If pageMax.Equals(0) Then pageMax = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))

            '現在のページ
            Dim listPage As Integer = 1
            ' A non-numeric PageNum keeps page 1. It is logged as an error only when it is
            ' non-empty.
            If IsNumeric(Me("PageNum")) Then
                listPage = Integer.Parse(Me("PageNum"))
            Else
                If Not Me("PageNum").Equals("") Then clsLog.Err("PageNumに数値以外が渡されています。 : " & Me("PageNum"), Nothing)
            End If

            ''''''''''''''''''''''''''''''''''
            ' 一覧OFFSETの取得
            ''''''''''''''''''''''''''''''''''
            select_offset = dbList.createOFFSET(listPage, pageMax)

            ' checkSelectCount returns the total through SelectCount. When it returns False, it
            ' has already blanked both placeholders and shown the message, so there is nothing
            ' more to do here.
            If checkSelectCount(dbList, sWhere, SelectCount) = False Then
                Exit Sub
            End If

            ' The total count and the resolved page size are passed on, so the pager never falls
            ' back to its own default.
            PageList_Select(listPage, SelectCount, pageMax)

        Else

            ' In non-split mode the limit check still applies, but the pager placeholder is
            ' blanked and the OFFSET stays empty, so every matching row is fetched.
            If checkSelectCount(dbList, sWhere, SelectCount) = False Then
                Exit Sub
            End If

            Me.setReplace_Value("%SELECTPAGE%", "")
        End If

        ' view作成前処理
        Dim innerView As Boolean = True
        ' A null or empty dictionary means there is no inner view. Make_LINE applies the same
        ' rule, so the header's separator column and the row accordion cells agree.
        If IsNothing(ViewInnerColumnDictionary) Then
            innerView = False
        Else
            If ViewInnerColumnDictionary.Count = 0 Then innerView = False
        End If

        ' The header is built before the fetch, so it is present even when the result is empty.
        Me.Make_View(ViewColumnList, innerView, boxState)

        'クリックポストに関する設定の追加
        dbList.DBSelect(sWhere, sOrderBy, select_offset, Nothing, 0, True)
        ' The fetch uses the same WHERE as the count, plus the ORDER BY and the page OFFSET.
        clsLog.Debug("取得件数：" & dbList.TableValue.Rows.Count, Nothing)

        ' ROWS_COUNT is the number of rows on this page, not the total. With 45 matches, 20 per
        ' page and page 3, it is 5.
        ROWS_COUNT = dbList.TableValue.Rows.Count

        ' An empty result shows the zero-count message, blanks the rows and stops before
        ' Make_LINE.
        If dbList.TableValue.Rows.Count <= 0 Then
            setMSG("<BR><DIV ALIGN=""center""><FONT COLOR=""#a20000"">%List_PageBase_ResultZeroCount%</FONT></DIV>")
            Me.setReplace_Value("%LIST_ROWS%", "")
            Exit Sub
        End If

        ' The rendered rows are kept in LIST_ROWS and substituted into %LIST_VIEW%'s companion
        ' placeholder %LIST_ROWS%.
        LIST_ROWS = Make_LINE(dbList, ViewColumnList, ViewInnerColumnDictionary, boxState)
        Me.setReplace_Value("%LIST_ROWS%", LIST_ROWS)
    End Sub

    ''' <summary>
    ''' リスト作成処理(<TD>単位の挿入)
    ''' </summary>
    ''' <param name="ViewColumnList">
    ''' <p>#0 表示カラム名</p>
    ''' <p>#1 表示テキスト</p>
    ''' <p>#2 表示フラグ(ListFlg)</p>
    ''' <p>#3 列の幅</p>
    ''' <p>#4 計に適用するスタイル(append \" style=\"" & #4 &"\" ")</p>
    ''' </param>
    Public Overridable Sub Make_View(ViewColumnList As List(Of List(Of String)), isInner As Boolean, Optional boxState As Integer = 1)
        Dim resultHead As New System.Text.StringBuilder


        ' boxState 2 drops the select header cell. This matches Make_LINE, which emits only a
        ' hidden input for that state.
        If boxState = 2 Then
            '非表示の場合何もしない
        Else
            resultHead.Append(gTab(7) & "<th>%List_PageBase_str_Select%</th>" & vbCrLf)
        End If

        '使用するキーのリスト
        For Each row As List(Of String) In ViewColumnList
            resultHead.Append(gTab(7) & "<th")
            ' Columns flagged spHidden or hidden_noAction get hidden-sp on their header, just as
            ' their cells do in Make_LINE.
            If row(2).Equals(clsCommon.ListFlg.spHidden) _
                Or row(2).Equals(clsCommon.ListFlg.hidden_noAction) Then

                resultHead.Append(" class=""hidden-sp""")

            End If
            resultHead.Append(">" & row(1) & "</th>" & vbCrLf)
        Next

        'セパレータ
        resultHead.Append(gTab(7) & "<th")
        ' The trailing separator header is visible only on smartphones when there is no inner
        ' view, matching the accordion cell's shown-sp class.
        If isInner = False Then
            resultHead.Append(" class=""shown-sp""")
        End If
        resultHead.Append("><br></th>")

        Me.setReplace_Value("%LIST_VIEW%", resultHead.ToString)

    End Sub
    ''' <summary>
    ''' 一覧表示のHTML作成
    ''' </summary>
    ''' <param name="dbList">データテーブルの中身</param>
    ''' <param name="ViewColumnList">
    ''' <p>#0 表示カラム名</p>
    ''' <p>#1 表示テキスト</p>
    ''' <p>#2 表示フラグ(ListFlg)</p>
    ''' <p>#3 列の幅</p>
    ''' <p>#4 列に適用するスタイル(append \" style=\"" & #4 &"\" ")</p>
    ''' </param>
    ''' <param name="ViewInnerColumnDictionary">ViewColumnListに記録された以外で表示するカラム</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Make_LINE(dbList As clsDataTable, ViewColumnList As List(Of List(Of String)), Optional ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional boxState As Integer = 1) As String

        Dim resultBuf As New System.Text.StringBuilder

        'テーブルキー項目(複数含む場合もある)のリスト
        Dim pk As List(Of String) = dbList.GetTableKey

        Dim aleternateLine As Integer = 1   '偶奇フラグ(1：奇数行  0：偶数行)→OK

        ' n counts the rows rendered so far. It is used only to pre-check the radio button on the
        ' first row.
        Dim n As Integer = 0

        For Each row As DataRow In dbList.TableValue.Rows

            resultBuf.Append(gTab(6) & "<tr>" & vbCrLf)

            ' boxState 0 renders a radio button, 1 a checkbox, and 2 a hidden input outside any
            ' td. Any other value renders no select control.
            Select Case boxState
                Case 0
                    ' The first row's radio starts checked when either Welbetor_SelectShonin or
                    ' Option_ListSelRadioFirstLineCheck is "1".
                    If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") _
                        Or clsSettingXML._dcXMLValue(ConfigKeys.Option_ListSelRadioFirstLineCheck).Equals("1") Then
                        Dim checked As String = ""
                        If n = 0 Then
                            checked = " checked"
                        End If
                        resultBuf.Append(gTab(7) & "<td class=""noaction chkcell""><label><input type=""radio"" name=""chkSentaku"" value=""0""" & checked & "></label></td>" & vbCrLf)
                    Else
                        resultBuf.Append(gTab(7) & "<td class=""noaction chkcell""><label><input type=""radio"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
                    End If
                Case 1
                    resultBuf.Append(gTab(7) & "<td class=""noaction chkcell""><label><input type=""checkbox"" name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)
                Case 2

                    resultBuf.Append(gTab(7) & "<input type=""hidden"" name=""chkSentaku"" value=""0"">" & vbCrLf)
            End Select

            For Each selectedColumn As List(Of String) In ViewColumnList
                ' Empty column specs are skipped. Non-empty ones must have elements #0 to #3, or
                ' the indexer throws.
                If selectedColumn.Count > 0 Then
                    '#0 表示カラム名
                    Dim sColName As String = selectedColumn(0)
                    '#1 表示テキスト
                    Dim sDispName As String = selectedColumn(1)
                    'ATDB Dataより#2 表示フラグ(ListFlg)
                    Dim bSpHid As Boolean = selectedColumn(2).Equals(clsCommon.ListFlg.spHidden)
                    Dim bNoAct As Boolean = selectedColumn(2).Equals(clsCommon.ListFlg.noAction)
                    '#3 列の幅
                    Dim sCellWidth As String = selectedColumn(3)
                    '#4 列に適用するスタイル(OrPTest_ListMsdの特殊対応)
                    Dim sCellStyle As String = String.Empty
                    ' hidden_noAction combines both behaviours: hidden on smartphones and no
                    ' action.
                    If selectedColumn(2).Equals(clsCommon.ListFlg.hidden_noAction) Then
                        bSpHid = True
                        bNoAct = True
                    End If
                    ' Element #4 is optional. When it is missing, the indexer throws, the
                    ' exception is ignored, and the cell gets no style.
                    Try
                        sCellStyle = selectedColumn(4)
                    Catch ex As Exception
                        '#4 が無い場合は無視する
                    End Try

                    '出力するカラムが存在する項目 
                    If dbList.GetColumns.Contains(sColName) _
                        Or sColName.Contains("action") Then

                        ' Cells are rendered only for real table columns or for names containing
                        ' "action". The text comes from the subclass's valueConvertTableData.
                        Dim val As String = Me.valueConvertTableData(sColName, row)

                        ' Flag "4" writes the converted value as-is, with no td around it, so the
                        ' subclass must return the complete cell markup itself.
                        If selectedColumn(2).Equals("4") Then
                            resultBuf.Append(val & vbCrLf)
                        Else
                            resultBuf.Append(gTab(7) & "<td")
                            resultBuf.Append(" class=""" & sCellWidth)
                            If bSpHid = True Then
                                resultBuf.Append(" hidden-sp")
                            End If
                            If bNoAct = True Then
                                resultBuf.Append(" noaction")
                            End If
                            resultBuf.Append("""")

                            If Not sCellStyle.Equals("") Then
                                resultBuf.Append(" style=""" & sCellStyle & """ ")
                            End If

                            ' data-label carries the header text for each cell.
                            resultBuf.Append(" data-label=""" & sDispName & """>" & val & "</td>" & vbCrLf)
                        End If
                    Else

                        ' システム定義以上の続パラメータが存在する。
                        clsLog.Debug(sColName & "はDB" & dbList.TableName & "に存在しないカラムです。", Nothing)
                        Continue For

                    End If

                End If
            Next

            'テーブルキー項目をカスタマイズして、表示しない項目も含めて一覧で参照可能にする為
            resultBuf.AppendLine(Me.setHiddenPK(pk, row))

            ' The colspan counts the spec columns plus the separator cell, plus one more with an
            ' inner view. Five specs give 6, or 7 with an inner view. The select cell is not
            ' counted.
            Dim countIndex As Integer = ViewColumnList.Count + 1

            Dim innerView As Boolean = True
            If IsNothing(ViewInnerColumnDictionary) Then
                innerView = False
            Else
                If ViewInnerColumnDictionary.Count = 0 Then innerView = False
            End If

            resultBuf.Append(gTab(7) & "<td")
            If innerView = False Then
                'innerView がない場合、sp時表示しない
                resultBuf.Append(" class=""center shown-sp""")
            Else
                resultBuf.Append(" class=""center""")
                countIndex = countIndex + 1
            End If
            ' This is the accordion toggle cell, which ends the main row.
            resultBuf.Append("><span class=""center accordion icon-plus""></span></td>" & vbCrLf)
            resultBuf.Append(gTab(6) & "</tr>" & vbCrLf)

            ' With an inner view, each dictionary entry becomes a dl: the key is the column passed
            ' to valueConvertTableData and the value is its label.
            If innerView = True Then

                Dim specifiedColumnRow As String = ""
                Dim specifiedColumn As String = ""
                Dim hangUpFlg As Boolean = False
                resultBuf.Append(gTab(6) & "<tr>" & vbCrLf)
                resultBuf.Append(gTab(7) & "<td COLSPAN=""" & countIndex & """>" & vbCrLf)
                resultBuf.Append(gTab(8) & "<div class=""inner-data inner-browse"">" & vbCrLf)
                For Each cusCol As String In ViewInnerColumnDictionary.Keys

                    resultBuf.Append(gTab(9) & "<dl>" & vbCrLf)
                    resultBuf.Append(gTab(10) & "<dt>" & ViewInnerColumnDictionary(cusCol) & "</dt><dd>" & Me.valueConvertTableData(cusCol, row) & "</dd>" & vbCrLf)
                    resultBuf.Append(gTab(9) & "</dl>" & vbCrLf)
                Next

                resultBuf.Append(gTab(8) & "</div>" & vbCrLf)
                resultBuf.Append(gTab(8) & "</td>" & vbCrLf)
                resultBuf.Append(gTab(7) & "</tr>" & vbCrLf)
            Else

                ' Without an inner view an empty detail row is still emitted, so every record
                ' always produces two tr elements.
                resultBuf.Append(gTab(6) & "<tr>" & vbCrLf)
                resultBuf.Append(gTab(7) & "<td COLSPAN=""" & countIndex & """>" & vbCrLf)
                resultBuf.Append(gTab(8) & "<div class=""inner-data inner-browse"">" & vbCrLf)

                resultBuf.Append(gTab(8) & "</div>" & vbCrLf)
                resultBuf.Append(gTab(8) & "</td>" & vbCrLf)
                resultBuf.Append(gTab(7) & "</tr>" & vbCrLf)
            End If

            n = n + 1
        Next
        Return resultBuf.ToString

    End Function

    ''' <summary>
    ''' hidden項目にPKの値を設定
    ''' </summary>
    ''' <param name="primarykeys">PK項目のリスト(普通は要素数１)</param>
    ''' <param name="row">該当データのレコード</param>
    ''' <returns></returns>
    Protected Overridable Function setHiddenPK(primarykeys As List(Of String), row As DataRow) As String
        Dim result As String = ""
        For Each key In primarykeys
            ' One hidden input is written per key column, with the value HTML-encoded. The row
            ' must contain each key column, otherwise the DataRow indexer throws.
            result = result & "<INPUT TYPE=""hidden"" NAME=""" & key & """ value=""" & System.Net.WebUtility.HtmlEncode(row(key).ToString) & """>" & vbCrLf
        Next
        Return result
    End Function

    ''' <summary>
    ''' csv出力開始可能か判定
    ''' </summary>
    ''' <param name="sWhere">条件</param>
    ''' <param name="SelectCount">結果件数格納場所</param>
    ''' <returns>True：結果表示可、False：結果が多すぎて表示不可</returns>
    Private Function checkSelectCount(ByRef dbList As clsDataTable, sWhere As String, ByRef SelectCount As Integer) As Boolean

        ' 21/03/06 件数取得については先に行い、取得後にSelect処理を行う
        checkSelectCount = True

        'データ件数の取得
        SelectCount = dbList.DBSelectCount(sWhere, True)

        'データが多すぎる場合処理を終了
        '出力件数が設定値を超える場合、警告表示して処理を終了する 2016/02/22
        Dim mxCount As Integer = 0
        ''ＣＳＶ出力の限界値 
        If dbList.TableName.Equals("QuotationTable") Then
            ' QuotationTable is limited by QuotationListMax, and every other table by
            ' ExportMaxCount. Int then CInt turn the configured numeric text into an Integer.
            mxCount = CInt(Int(clsSettingXML._dcXMLValue(ConfigKeys.QuotationListMax)))
        Else
            mxCount = CInt(Int(clsSettingXML._dcXMLValue(ConfigKeys.ExportMaxCount)))
        End If

        ' Only a count strictly above the limit is rejected, so a count equal to the limit is
        ' displayed. The result stays True because it was set at the start of the function.
        If SelectCount > mxCount Then
            setMSG("<BR><DIV ALIGN=""center""><FONT COLOR=""#a20000"">" & getMessage("Export_PageBase_Msg_Error002", {CStr(mxCount)}) & "</FONT></DIV>")
            Me.setReplace_Value("%LIST_ROWS%", "")
            Me.setReplace_Value("%SELECTPAGE%", "")

            checkSelectCount = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' 戻るボタン使用時のjavascript用の関数を生成
    ''' </summary>
    ''' <returns>戻るボタン使用時のjavascriptを返す</returns>
    Protected Overrides Function setBackFunction() As String

        ' The back target is the previous page. From page 3 it is ChangePage(2). From page 2 the
        ' result is 1, which is not above 1, so BackSearch() is used, as it is for a missing or
        ' non-numeric PageNum.
        Dim nextPage As Integer = 1
        If IsNumeric(Me("PageNum")) Then
            nextPage = Integer.Parse(Me("PageNum")) - 1
        End If

        'jsへ渡す関数作成
        If nextPage > 1 Then
            Return "ChangePage(" & nextPage.ToString & ")"
        End If

        Return "BackSearch()"
    End Function

End Class
