' Generates the HTML edit forms, one file per agency, print side and access level, from the
' MakeInputForm rows. Each file is a page template with generated HTML and JavaScript input checks
' filled into its placeholders. The constructor loads the form rows, the choice rows and, when
' enabled, the KyotenMaster rows once into memory. makeInputFormMain then loops over every agency
' and print side found in those rows. For each agency it loads one OGM row into dcOGM and calls
' makeInputForm for each variant. makeInputForm builds one page from the template by running
' makeINITProc and then makeEditHtmlLINE and makeEditJSLINE for each row in lSort order. Helpers
' read dcOGM and the group and address-link fields, so dcOGM must be loaded before any form is
' built.
Imports System.Web

Public Class clsMakeEditInputForm

    ''' <summary>
    ''' Kinds of input item. makeEditHtmlLINE and makeEditJSLINE compare them with the ItemType and
    ''' genkoType columns as numbers or as their numeric strings (CStr of domain gives "7"). A row
    ''' whose ItemType is text (0) is drawn by its genkoType column instead.
    ''' </summary>
    Enum ItemType
        text = 0
        selecter = 1
        rubi = 2
        gaiji = 3
        extends = 4
        pattern = 5
        pattern_and_selecter = 6
        domain = 7
        Kyoten = 8
        TextSelect = 10
        SelectText = 11
    End Enum

    '変数
    Protected dbMakeInputForm As clsDataTable
    ''' <summary>
    ''' Choice rows for every column, loaded once in the constructor. makeQuotationHTML filters them
    ''' in memory for each column, so no query runs per item.
    ''' </summary>
    Protected dbQuotation As clsDataTable
    ''' <summary>
    ''' Created only when KyotenMasterMode is "ON" and Nothing otherwise, so Kyoten items can be
    ''' drawn only in that mode.
    ''' </summary>
    Protected dbKyotenMaster As clsDataTable
    ''' <summary>
    ''' Agency filter given to the constructor; it may be a comma-separated list, and an empty
    ''' string means no agency condition.
    ''' </summary>
    Protected sOrgaID As String
    ''' <summary>
    ''' Print-side filter; like sOrgaID it may be a comma-separated list or empty.
    ''' </summary>
    Protected lPrintSide As String
    ''' <summary>
    ''' Reused for each agency in makeInputFormMain; each DBSelect replaces its rows with that
    ''' agency's OGM row.
    ''' </summary>
    Protected dbOGM As clsDataTable
    ''' <summary>
    ''' Settings of the agency being built, read by key (iGaikinFlg, iInputRestrictIppan,
    ''' iInputRestrictShonin, iModeOfRubi, iJidori, lPtnBunrui). It stays Nothing until
    ''' makeInputFormMain loads it, and the helpers that use it fail before then.
    ''' </summary>
    Protected dcOGM As Dictionary(Of String, String)

    ''' <summary>
    ''' Group name of the group now open. makeEditHtmlLINE draws a new group heading only when a
    ''' row's sGroupName differs from it.
    ''' </summary>
    Protected groupName As String
    ''' <summary>
    ''' True while rows belong to a named group. The first ungrouped row after a group closes it
    ''' with an hr and moves the indentation back by one.
    ''' </summary>
    Protected groupFlg As Boolean
    ''' <summary>
    ''' One flag per address block 1 to 3. makeAddMasterHTML clears a flag when it emits that
    ''' block's link placeholder, so each block gets one link per form.
    ''' </summary>
    Protected viewAddFlg() As Boolean = {True, True, True}

    '#######################################################################
    '   機能   :コンストラクタ
    '   返り値 :
    '   引数   :sOrgaID         - (IN)対象代理店
    '   　　　 :lPrintSide      - (IN)印字面知_lcode
    '   機能説明:
    '   備考   :
    Public Sub New(ByVal orgaid As String, ByVal printside As String, ByRef DBConnection As clsDBConnection)
        ' Stores the filters, opens the tables and loads every row needed later. Each filter goes
        ' in as a plain condition when it has one distinct value and as a parenthesised OR group
        ' when it has several.
        sOrgaID = orgaid
        lPrintSide = printside

        ' The table objects share the caller's connection and keep their loaded rows for the
        ' lifetime of this instance.
        dbMakeInputForm = New clsDataTable("MakeInputForm", DBConnection)
        dbQuotation = New clsDataTable("QuotationTable", DBConnection)
        ' The same setting is checked again before the select below, because dbKyotenMaster exists
        ' only when it is "ON".
        If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
            dbKyotenMaster = New clsDataTable("KyotenMaster", DBConnection)
        End If

        'Where作成 DB SELECT ※連結項目対応
        Dim dcWhere As New Dictionary(Of String, String)
        Dim strWhere As String = ""
        ' Duplicates are removed first. "A,A" therefore counts as one value and goes into dcWhere,
        ' while "A,B" becomes (sOrgaID='A' Or sOrgaID='B'). Single quotes are doubled inside the
        ' OR group.
        If Not sOrgaID.Equals("") Then
            '連結対象項目がある場合
            Dim uniqueArray As New HashSet(Of String)(sOrgaID.Split(","))
            ' A single distinct value is passed to createWhere through dcWhere instead of being
            ' written by hand.
            If uniqueArray.Count <= 1 Then
                dcWhere.Add("sOrgaID", uniqueArray(0))
            Else
                Dim sCon As String = ""
                For Each s As String In uniqueArray
                    If Not sCon.Equals("") Then sCon &= " Or "
                    sCon &= "sOrgaID='" & s.Replace("'", "''") & "'"
                Next
                ' The parentheses keep the OR group together once AND conditions are appended
                ' after it.
                strWhere &= "(" & sCon & ")"
            End If
        End If
        ' The print side goes through the same single-or-list handling as the agency.
        If Not lPrintSide.Equals("") Then
            '連結対象項目がある場合
            Dim uniqueArray As New HashSet(Of String)(lPrintSide.Split(","))
            If uniqueArray.Count <= 1 Then
                dcWhere.Add("lPrintSide", uniqueArray(0))
            Else
                Dim sCon As String = ""
                For Each s As String In uniqueArray
                    If Not sCon.Equals("") Then sCon &= " Or "
                    sCon &= "lPrintSide='" & s.Replace("'", "''") & "'"
                Next
                strWhere &= "(" & sCon & ")"
            End If
        End If
        ' isHidden "0" is always added, so dcWhere is never empty and hidden rows are never
        ' loaded.
        dcWhere.Add("isHidden", "0")
        ' Joins the hand-built OR groups with the conditions that createWhere produces from
        ' dcWhere.
        If Not strWhere.Equals("") Then strWhere &= " AND "
        strWhere &= dbMakeInputForm.createWhere(dcWhere, False, True, True, False)

        ' The form rows are loaded next, sorted by sOrgaID, lPrintSide and lSort. That order is
        ' what later gives each page its item order.
        clsLog.Debug("編集画面生成を行うsWhere区 : " & strWhere, Nothing)

        'Select
        Call dbMakeInputForm.DBSelect(strWhere, "sOrgaID,lPrintSide,lSort", "", Nothing, 0, True)
        ' Only the dcWhere conditions apply to the choice and Kyoten tables, not the OR groups in
        ' strWhere. makeQuotationHTML and makeKyotenMasterHTML narrow the rows further by agency,
        ' column and side.
        Call dbQuotation.DBSelect(dbQuotation.createWhere(dcWhere, False, True, True, False), "lSort", "", Nothing, 0, True)
        If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
            Call dbKyotenMaster.DBSelect(dbKyotenMaster.createWhere(dcWhere, False, True, True, False), "lSort", "", Nothing, 0, True)
        End If

    End Sub

    '#######################################################################
    '   機能   :入力画面作成
    '   返り値 :True:成功 False:失敗
    '   引数   :なし
    '   機能説明:
    '   備考   :
    Public Function makeInputFormMain(ByRef DBConnection As clsDBConnection) As Boolean
        ' Builds every form for the loaded rows and returns False at the first variant that fails.
        ' Exceptions are logged and thrown again.
        Dim bRtn As Boolean = True
        ' A DataView over the rows already loaded; no new query is made here.
        Dim dvMIF As DataView = New DataView(dbMakeInputForm.TableValue)
        ' Distinct agencies in the loaded rows, in the order they first appear.
        Dim dtMIF_orgaid As DataTable = dvMIF.ToTable(True, "sOrgaID")
        ' Distinct print sides over all agencies. Each agency is paired with every side in this
        ' list, even a side that only another agency uses. Such a pair yields a page with no
        ' items.
        Dim dtMIF_printside As DataTable = dvMIF.ToTable(True, "lPrintSide")
        ' One OGM table object is shared by all agencies, and its rows are replaced for each one.
        dbOGM = New clsDataTable("OGM", DBConnection)

        Try
            '----------------------------------------
            '代理店でループ
            '----------------------------------------
            For Each dtMIF_orgaid_row As DataRow In dtMIF_orgaid.Rows
                ' CStr assumes sOrgaID is never DBNull in the loaded rows.
                Dim orgaid As String = CStr(dtMIF_orgaid_row("sOrgaID"))
                ' Rows with agency "0" never get pages of their own, and no OGM row is loaded for
                ' them.
                If orgaid.Equals("0") Then
                    '共通情報は除く
                Else
                    ' Query conditions for this agency's OGM row.
                    Dim dcSelect As New Dictionary(Of String, String)
                    dcSelect.Add("sOrgaID", orgaid)

                    'Select
                    Call dbOGM.DBSelect(dbOGM.createWhere(dcSelect, False, True, True, False), "", "", Nothing, 0, True)
                    ' Replaces dcOGM for the whole inner loop. Every makeInputForm call below
                    ' reads this agency's settings from it.
                    dcOGM = dbOGM.getRow2dc(Nothing)

                    '----------------------------------------
                    '印字面でループ
                    '----------------------------------------
                    For Each dtMIF_printside_row As DataRow In dtMIF_printside.Rows
                        ' Same CStr assumption as for sOrgaID.
                        Dim printside As String = CStr(dtMIF_printside_row("lPrintSide"))
                        clsLog.Debug("下記企業の編集画面生成を行います。", Nothing)
                        clsLog.Debug("sOrgaID : " & orgaid, Nothing)
                        clsLog.Debug("lPrintSide : " & printside, Nothing)
                        ' And, not AndAlso, so all three pages (plain, "I" and "S") are written
                        ' even if an earlier one fails. The result is True only if all three
                        ' succeed.
                        bRtn = makeInputForm(orgaid, printside, DBConnection, "") _
                                And makeInputForm(orgaid, printside, DBConnection, "I") _
                                And makeInputForm(orgaid, printside, DBConnection, "S")

                        'ダブルライン設定
                        If bRtn And clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
                            ' The DoubleLine page exists only for side "0" and only when the
                            ' agency's iGaikinFlg is "1" or "2". Its result replaces bRtn.
                            If printside = "0" Then
                                Dim iGaikinFlg As String = dcOGM(OGM.iGaikinFlg)
                                Select Case iGaikinFlg
                                    Case "1", "2"
                                        bRtn = makeInputForm(orgaid, printside, DBConnection, "DoubleLine")
                                End Select
                            End If
                        End If

                        ' One failed page stops every remaining side and agency. Exit Try leaves
                        ' the loops, and False is returned.
                        If bRtn = False Then
                            'ここに来るのは異常な場合
                            clsLog.Err("makeInputFormに失敗しました。", Nothing)
                            bRtn = False
                            Exit Try
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' The exception is rethrown after logging, so callers see it rather than a False
            ' result.
            clsLog.Err("makeInputFormに失敗しました。", Nothing)
            bRtn = False
            Throw (ex)
        End Try

        ' True only when every page for every agency and side was written.
        Return bRtn
    End Function

    '#######################################################################
    '   機能   :入力画面作成
    '   返り値 :True:成功 False:失敗
    '   引数   :sOrgaID         - (IN)対象代理店
    '   　　　 :lPrintSide      - (IN)印字面知_lcode
    '   　　　 :competence      - (IN)権限（""/I/S/DoubleLine）
    '   機能説明:
    '   備考   :
    Protected Function makeInputForm(ByVal orgaid As String, _
                                     ByVal printside As String, _
                                     ByRef DBConnection As clsDBConnection, _
                             Optional ByVal competence As String = "") As Boolean

        ' Builds one page for one agency, side and variant, then writes it. Returns False only
        ' when the file write fails; other errors propagate as exceptions.
        Dim bRtn As Boolean = False

        ' Templates are read from cgi\FGENTPL under the base directory, one per print side. Side
        ' "1", for example, uses Edit_Form_1.html.
        Dim templatePath As String = clsCommon.getBaseDirectory() & "cgi\FGENTPL\"
        Dim templateName As String = "Edit_Form_" & printside & ".html"
        '入力画面のテンプレートの読み込み
        Dim HtmlString As String = clsCommon.OpenFile_getString(templatePath & templateName, IO.FileShare.ReadWrite, Nothing, True)
        ' Stays empty unless a Rubi row is met, so @INPUTCHECK_RUBI@ is then replaced with
        ' nothing.
        Dim rubiJS As String = String.Empty     '入力チェック用ルビJS
        ' Only this agency and side, so rows from the other values of a multi-value filter are
        ' excluded.
        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add("sOrgaID", orgaid)
        dcWhere.Add("lPrintSide", printside)
        '対象のMakeInputFormを取得
        Dim dtMakeEdit() As DataRow = dbMakeInputForm.TableValue.Select(dbMakeInputForm.createWhere(dcWhere, False, True, False, False), "lSort")
        'addressMasterBlock追加判定用フラグを初期化
        viewAddFlg(0) = True
        ' All three address flags are reset for each page, so every page can show each address
        ' link once.
        viewAddFlg(1) = True
        viewAddFlg(2) = True
        ' Runs on the raw template before any item HTML is inserted. It fills the @StartUpProc@,
        ' @DFLTCHK_PROC@ and @ChangeCheck@ placeholders.
        Call makeINITProc(dtMakeEdit, HtmlString)

        ' Locking applies only to the "I" and "S" variants, and only when the agency's restriction
        ' flag is "1".
        Dim readOnlyFlg_I As Boolean = False
        Dim readOnlyFlg_S As Boolean = False
        ' Example: competence "I" with iInputRestrictIppan "1" sets readOnlyFlg_I, and the plain
        ' and "S" pages of the same agency stay editable.
        If competence.Equals("I") And dcOGM("iInputRestrictIppan").Equals("1") Then readOnlyFlg_I = True
        If competence.Equals("S") And dcOGM("iInputRestrictShonin").Equals("1") Then readOnlyFlg_S = True

        ' Collects the item HTML that replaces @@ITEM_IS_HERE@@.
        Dim htmlBuilder As New System.Text.StringBuilder            'UIに対応するhtmlの文字列
        ' Starting indentation for the generated HTML. It is passed ByRef to makeEditHtmlLINE,
        ' which may change it from one row to the next.
        Dim tabCount As Integer = 8
        ' Collects the submit-time checks that replace @INPUTCHECK_PROC@. Each row adds its part
        ' through makeEditJSLINE.
        Dim vbsBuilder As New System.Text.StringBuilder
        vbsBuilder.AppendLine("入力チェック可変置換")
        ' Collects the preview-time checks that replace @Preview_InputCheck@. makeEditJSLINE adds
        ' the combined-value variables and pipe checks to it.
        Dim vbsPreviewInputCheck As New System.Text.StringBuilder
        vbsPreviewInputCheck.AppendLine("プレビュー時入力チェック")
        ' sPypeMsg collects the names of items that contain a pipe. The closing code added after
        ' the loop alerts and returns false when it is not empty.
        vbsPreviewInputCheck.AppendLine("var sPypeMsg = """";")

        ' Group state must not carry over from the previous page, because a group left open there
        ' would close on the wrong page.
        groupName = "" '名称を保持する
        groupFlg = False 'グループ配置フラグ

        ' When ADMNewAddLink is "ON", the %OFFICE_CODE% placeholder comes before every item on the
        ' page.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            htmlBuilder.Append("%OFFICE_CODE%")
        End If

        '資格入力用判別変数
        Dim lstShikaku As New List(Of String)
        ' Set only when the four columns below form the grouped double-line block.
        Dim bShikakuDoubleLine As Boolean = False

        ' Only the DoubleLine variant looks for the grouped block; other variants draw these
        ' columns as separate items.
        If competence = "DoubleLine" Then
            '------------------------------------------------------------
            '2018/03/29 資格情報追加ダブルライン対応
            '------------------------------------------------------------
            Dim indexJ As Integer = 0
            ' True while the run of grouped columns is still unbroken.
            Dim bFlgJ As Boolean = False
            ' Counts the unbroken run of rows among sSikakuNm1, sSikakuNm2, sFree5 and sFree6. The
            ' run starts at the first of them whose genkoType is pattern_and_selecter. Any other
            ' column, or one of them with another genkoType, ends the run, and it never restarts
            ' because indexJ is no longer 0. lstShikaku receives the pattern_and_selecter columns in
            ' lSort order, so lstShikaku(0) is where the grouped block is drawn.
            For Each drJ As DataRow In dtMakeEdit
                Select Case (drJ("sColumn"))
                    Case "sSikakuNm1", "sSikakuNm2", "sFree5", "sFree6"
                        If Integer.Parse(CStr(drJ("genkoType"))) = ItemType.pattern_and_selecter Then
                            '資格入力フラグを立てる
                            lstShikaku.Add(CStr(drJ("sColumn")))
                            '1つ目の場合
                            If indexJ = 0 Then bFlgJ = True
                        Else
                            bFlgJ = False
                        End If
                    Case Else
                        bFlgJ = False
                End Select
                If bFlgJ Then indexJ += 1
            Next

            ' The block is used only when all four columns are consecutive in lSort order and all
            ' are pattern_and_selecter. If sFree5 had another type, the count would stop at 2, and
            ' the four would be drawn separately.
            If indexJ = 4 Then bShikakuDoubleLine = True
        End If

        ' Rows come in lSort order, which sets both the order of items on the page and the order
        ' of their checks.
        For Each rowMakeInput As DataRow In dtMakeEdit
            ' Brackets are needed because readonly is a keyword.
            Dim [readonly] As Boolean = False
            ' And binds tighter than Or. readOnlyType 1 or 3 and above locks on the "I" page, 2
            ' and above locks on the "S" page, and 0 never locks. Example: type 2 is locked only
            ' on "S".
            If (Integer.Parse(CStr(rowMakeInput("readOnlyType"))) = 1 _
                Or Integer.Parse(CStr(rowMakeInput("readOnlyType"))) >= 3) _
                And readOnlyFlg_I Or Integer.Parse(CStr(rowMakeInput("readOnlyType"))) >= 2 _
                And readOnlyFlg_S Then
                [readonly] = True
            End If

            ' lstShikaku has at least four entries here because indexJ reached 4.
            If bShikakuDoubleLine Then
                '------------------------------------------------------------
                '2018/03/29 資格情報追加ダブルライン対応
                '------------------------------------------------------------
                Select Case (rowMakeInput("sColumn"))
                    ' The first column of the block draws the whole grouped HTML. Continue For
                    ' skips the normal row HTML so the four columns are not drawn twice.
                    Case lstShikaku(0)
                        '------------------------------------------
                        '資格入力の開始位置なら資格入力html作成
                        '------------------------------------------
                        Call makeInputForm_ShikakuDoubleLine(htmlBuilder, rowMakeInput, lstShikaku, orgaid, printside, tabCount, DBConnection)
                        ' JS is still made per column, so each of the four keeps its own checks.
                        vbsBuilder.Append(makeEditJSLINE(rowMakeInput, vbsPreviewInputCheck))
                        Continue For
                    ' The other three columns add only their checks, because their inputs are
                    ' already inside the block.
                    Case lstShikaku(1), lstShikaku(2), lstShikaku(3)
                        '------------------------------------------
                        '資格入力で必要なJSのみを生成する。
                        '------------------------------------------
                        vbsBuilder.Append(makeEditJSLINE(rowMakeInput, vbsPreviewInputCheck))
                        Continue For
                End Select
            End If

            ' Besides returning row HTML, makeEditHtmlLINE may rewrite HtmlString itself. It does
            ' so for pattern rows and for the gaiji placeholders.
            htmlBuilder.Append(makeEditHtmlLINE(orgaid, printside, HtmlString, rowMakeInput, tabCount, [readonly], DBConnection))
            vbsBuilder.Append(makeEditJSLINE(rowMakeInput, vbsPreviewInputCheck))

            ' The comma check for rubi is made only when a Rubi row exists on the page.
            If rowMakeInput("sColumn") = "Rubi" Then
                rubiJS = makeRubiJs()
            End If
        Next

        ' The @INPUTCHECKCODE_PROC@ marker goes at the end of the checks and is left in the page
        ' for later replacement.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_checkCode).Equals("1") Then vbsBuilder.Append("@INPUTCHECKCODE_PROC@")

        ' Item HTML is inserted only after the row loop, so placeholder replacements made inside
        ' the loop acted on the template text alone.
        HtmlString = HtmlString.Replace("@@ITEM_IS_HERE@@", htmlBuilder.ToString)
        HtmlString = HtmlString.Replace("@INPUTCHECK_PROC@", vbsBuilder.ToString)
        HtmlString = HtmlString.Replace("@INPUTCHECK_RUBI@", rubiJS)

        '外字ボタン表示
        HtmlString = HtmlString.Replace("@@GAIJI_HIDDEN@@", "<input type=""hidden"" name=""sGaiji"" value=""%GAIJI%"" />")
        ' If a gaiji row has already replaced these two placeholders, these calls find nothing.
        ' Otherwise the page gets a hidden sGaiji input and a disabled gaiji button.
        HtmlString = HtmlString.Replace("@@GAIJI_DISABLE@@", "disabled")

        ' Runs on every page, so %CharCount% and %CharCountAddEvent% are always replaced, with
        ' empty text when no columns are configured.
        Call makeInputForm_WordCount(HtmlString, printside)

        ' Completes the preview script started with the sPypeMsg declaration.
        vbsPreviewInputCheck.AppendLine("if( sPypeMsg != """"){")
        vbsPreviewInputCheck.AppendLine("    alert(""%Common_Msg_alert013%\n"" + sPypeMsg + ""\n"");")
        vbsPreviewInputCheck.AppendLine("    return false;")
        vbsPreviewInputCheck.AppendLine("}")
        HtmlString = HtmlString.Replace("@Preview_InputCheck@", vbsPreviewInputCheck.ToString)

        ' Output goes to cgi\html\<agency>\ under the base directory, and the folder is created
        ' when missing.
        Dim writeFolser As String = clsCommon.getBaseDirectory() & "cgi\html\" & orgaid & "\"
        ' Example: side "1" gives Edit_Form_1.html for competence "" and Edit_Form_1_S.html for
        ' "S".
        Dim writeFile As String = "Edit_Form_" & printside & IIf(competence.Equals(""), "", "_" & competence) & ".html"

        Try
            clsLog.Debug("書き込み先 : " & writeFolser & writeFile, Nothing)
            If Not IO.Directory.Exists(writeFolser) Then
                IO.Directory.CreateDirectory(writeFolser)
            End If
            ' A write failure is logged and leaves bRtn False instead of throwing, which makes
            ' makeInputFormMain stop.
            clsCommon.OpenFile_writeString(writeFolser & writeFile, HtmlString, "utf-8")
            bRtn = True
        Catch ex As Exception
            clsLog.Err("ファイルの書き込みに失敗しました。", Nothing)
        End Try

        Return bRtn
    End Function

    '#############################################################
    '   機能   :資格表示部分作成
    '   備考   :
    Protected Sub makeInputForm_ShikakuDoubleLine(ByRef sbInputFormHTML As System.Text.StringBuilder, _
                                       ByRef rowMakeInput As DataRow, _
                                       ByRef lstShikaku As List(Of String), _
                                       ByVal orgaid As String, ByVal printside As String, _
                                       ByVal tabCount As Integer, ByRef DBConnection As clsDBConnection)

        ' Draws the four grouped columns as one form-group. It has a row of choice lists, a row of
        ' buttons and a row of four text inputs named after the columns. The disable placeholder
        ' uses the first column's name. tabCount is ByVal, so the caller's indentation is not
        ' changed.
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""form-group %" & lstShikaku(0) & "_disable%"">")
        tabCount += 1
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label"" for=""radius"">資格名</label>")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-9"">")
        tabCount += 1
        ' bDoubleLine True stops makeQuotationHTML from adding its own input per column. The text
        ' inputs further down are then the only fields that carry these columns. The first
        ' column's row is passed for all four, so its filterEditDdlFlg governs every list.
        sbInputFormHTML.AppendLine(makeQuotationHTML(orgaid, lstShikaku(0), printside, tabCount, DBConnection, rowMakeInput, True, True))
        sbInputFormHTML.AppendLine(makeQuotationHTML(orgaid, lstShikaku(1), printside, tabCount, DBConnection, rowMakeInput, True, True))
        sbInputFormHTML.AppendLine(makeQuotationHTML(orgaid, lstShikaku(2), printside, tabCount, DBConnection, rowMakeInput, True, True))
        sbInputFormHTML.AppendLine(makeQuotationHTML(orgaid, lstShikaku(3), printside, tabCount, DBConnection, rowMakeInput, True, True))
        tabCount -= 1
        ' Closes the col-md-9 that holds the four choice lists.
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")

        '資格名2行目が破綻するため、疑似項目を挿入
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label""></label>")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-9"">")
        tabCount += 1
        ' ShikakuSetProc and ShikakuClearProc are page script functions expected in the template;
        ' they are not generated here.
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""button"" class=""btn btn-sub"" value=""設定"" onClick=""javascript:ShikakuSetProc();"">")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""button"" class=""btn btn-sub"" value=""クリア"" onClick=""javascript:ShikakuClearProc();"">")
        tabCount -= 1
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")

        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label""></label>")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-9"">")
        tabCount += 1
        ' These four inputs carry the submitted values, with ids ID_<column> as the checks and
        ' startup script expect.
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""" & lstShikaku(0) & """ id=""ID_" & lstShikaku(0) & """ value="""">")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""" & lstShikaku(1) & """ id=""ID_" & lstShikaku(1) & """ value="""">")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""" & lstShikaku(2) & """ id=""ID_" & lstShikaku(2) & """ value="""">")
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""" & lstShikaku(3) & """ id=""ID_" & lstShikaku(3) & """ value="""">")
        tabCount -= 1
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")

        ' Closes the outer form-group opened at the start.
        tabCount -= 1
        sbInputFormHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")

    End Sub
    '#######################################################################
    '   機能   :文字カウント作成
    '   備考   :
    Protected Sub makeInputForm_WordCount(ByRef HtmlString As String, ByVal iPrintSide As String)
        ' Builds the page-wide script for counting characters. Side "0" reads WordCountColumnOmote
        ' and any other side reads WordCountColumnUra. For each listed column it adds a
        ' count_character call wrapped in try and an addEventListener_countcharacter call. Both
        ' target #ID_<col> and #<col>_length, the div that makeEditHtmlLINE_WordCount emits.
        Dim CharCount As String = ""
        Dim CharCountAddEvent As String = ""
        Dim ConfCountColumns As String = ""

        ' Only "0" counts as the front side, so any other side value uses the back-side setting.
        If iPrintSide = "0" Then
            ConfCountColumns = clsSettingXML._dcXMLValue(ConfigKeys.WordCountColumnOmote)
        Else
            ConfCountColumns = clsSettingXML._dcXMLValue(ConfigKeys.WordCountColumnUra)
        End If

        '間違った設定や未設定の場合処理から外す
        If Not ConfCountColumns = "" Then

            '項目リスト
            Dim columns() As String = ConfCountColumns.Split(",")

            ' Entries are used as written. A space after a comma becomes part of the selector and
            ' matches no element.
            For icolumns As Integer = 0 To columns.Count() - 1

                ' The try wrapper keeps the page script running when a listed column has no
                ' element on this page.
                CharCount = CharCount &
                            "try { count_character(document.querySelector('#ID_" & columns(icolumns) & "'),document.querySelector('#" & columns(icolumns) & "_length')); }catch(e){}" & vbCrLf

                CharCountAddEvent = CharCountAddEvent &
                                    "addEventListener_countcharacter(document.querySelector('#ID_" & columns(icolumns) & "'),document.querySelector('#" & columns(icolumns) & "_length'));" & vbCrLf

            Next

        End If

        ' Replaced even when empty, so the raw placeholder never reaches the page.
        HtmlString = HtmlString.Replace("%CharCount%", CharCount)
        HtmlString = HtmlString.Replace("%CharCountAddEvent%", CharCountAddEvent)

    End Sub

    '#######################################################################
    '   機能   :1行分のHTML
    '   返り値 :html
    '   引数   :rowMakeInput     - (IN)MakeInputFormの1レコード
    '   　　　 :tabCount         - (IN/OUT) タブ数
    '   機能説明:
    '   備考   :
    Protected Function makeEditHtmlLINE(ByVal orgaid As String, _
                                        ByVal printside As String, _
                                        ByRef HtmlString As String, _
                                        ByVal rowMakeInput As DataRow, _
                                        ByRef tabCount As Integer, _
                                        ByVal bReadOnly As Boolean, _
                                        ByRef DBConnection As clsDBConnection) _
                                        As String
        ' Returns the HTML for one row, or an empty string for name parts and pattern rows. It
        ' also changes the caller's tabCount and HtmlString.
        Dim sReturn As String = ""
        Dim sb As New System.Text.StringBuilder

        ' Only the ItemType column decides whether this is a pattern row. The genkoType fallback
        ' is applied only further down, for non-pattern rows.
        Dim genkoType As Integer = Integer.Parse(CStr(rowMakeInput("ItemType")))  '項目タイプ
        Dim sColumn As String = rowMakeInput("sColumn")             '項目名
        ' Used as the maxlength attribute as given in the row.
        Dim dispSize As String = rowMakeInput("dispSize")           '表示サイズ

        Dim wordcount As String

        'クリック時アラート（条件）
        Dim stralertFocus As String = ""
        ' The alert text has backslashes and single quotes escaped for the JS string and is then
        ' attribute-encoded. It is attached only to the plain text input and to the text part of
        ' domain, TextSelect and SelectText items.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_AlertOnFocus).Equals("ON") Then
            stralertFocus = rowMakeInput("AlertOnFocus")
            If stralertFocus <> "" Then
                stralertFocus = " OnClick=""javascript:alert('" + HttpUtility.HtmlAttributeEncode(stralertFocus.Replace("\", "\\").Replace("'", "\'")) + "');"" "
            End If
        End If

        '姓名・ルビ姓名の個別項目は対象外
        If sColumn <> "sNameSei" _
                AndAlso sColumn <> "sNameMei" _
                AndAlso sColumn <> "sRubiStsSei" _
                AndAlso sColumn <> "sRubiStsMei" Then
            '何もしない
        Else
            ' sNameSei, sNameMei, sRubiStsSei and sRubiStsMei get no row of their own; the Name
            ' and Rubi rows draw their inputs.
            GoTo End_Of_Sub
        End If

        ' Group state runs across rows. A named row opens a group, and the first unnamed row
        ' afterwards adds a closing hr and lowers tabCount for every following row.
        If Not rowMakeInput("sGroupName").Equals("") Then
            'sGroupNameが入っている場合
            groupFlg = True
        Else
            'sGroupNameが空になった場合
            If groupFlg Then
                ' This hr is drawn at the current indentation before it is lowered.
                sb.AppendLine((clsCommon.gTab(tabCount) & "<hr class=""form-category"">"))
                tabCount -= 1
            End If
            groupFlg = False
            groupName = ""
        End If
        ' Example: rows in groups "A", "A", then none. The first row gets the "A" heading, the
        ' second gets nothing, and the third closes the group.
        If groupFlg Then
            If Not rowMakeInput("sGroupName").Equals(groupName) Then
                'sGroupNameが入力されていて前と違う場合
                groupName = rowMakeInput("sGroupName")
                ' The heading is drawn one level out and tabCount is then put back, so this step
                ' leaves it unchanged.
                tabCount -= 1
                sb.AppendLine((clsCommon.gTab(tabCount) & "<hr class=""form-category"">"))
                sb.AppendLine((clsCommon.gTab(tabCount) & "<span >" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(groupName)) & "</span>"))
                tabCount += 1
            End If
        End If

        If genkoType.Equals(ItemType.pattern) Then
            'パターン入力の場合
            Call makePatternHTML(bReadOnly, HtmlString, sb.ToString, tabCount, rowMakeInput)
            ' Pattern rows put their HTML in the template at @@PATTERN_IS_HERE@@ and return
            ' nothing for the item list. The group heading in sb goes with them.
            HtmlString = clsWebCommon.tagRestore(HtmlString)
        Else
            ' strIsppsize stays empty in every case and only adds spaces to the class list.
            Dim strHidden As String = "" '独立指定判定用非表示クラス
            Dim strIsppsize As String = "" '独立指定判定用大きい文字サイズ

            ' extends rows get no disable class. sBusho never gets the %<col>_disable%
            ' placeholder. A nonzero iIndependentFlg gives the class "enabled".
            If genkoType <> ItemType.extends Then
                '各項目に対してのdisable設定
                If rowMakeInput("iIndependentFlg") = 0 Then
                    If Not rowMakeInput("sColumn").Equals("sBusho") Then
                        strHidden = "%" & rowMakeInput("sColumn") & "_disable%"
                    End If
                Else
                    strHidden = "enabled"
                End If
            End If

            ' A text ItemType is replaced by the row's genkoType, so the HTML switch below uses
            ' genkoType for those rows.
            If genkoType.Equals(ItemType.text) Then
                genkoType = CInt(rowMakeInput("genkoType"))
            End If

            Dim strRadius As String = ""
            ' Choice-type items give their label a for="radius" attribute.
            If genkoType.Equals(ItemType.selecter) Or genkoType.Equals(ItemType.pattern_and_selecter) Then
                strRadius = " for=""radius"""
            End If

            '住所マスター検索リンク
            sb.AppendLine(makeAddMasterHTML(rowMakeInput("sColumn")))

            '水平フォーム　ラベル固定配置
            sb.AppendLine((clsCommon.gTab(tabCount) & "<div class=""form-group " & strHidden & " " & strIsppsize & " "">"))
            ' Two increments here are matched by the two decrements at the end of this branch.
            tabCount += 1

            ' 水平フォーム　ラベル固定配置のラベル部
            sb.AppendLine((clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label""" & strRadius & ">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(CStr(rowMakeInput("sViewName")))) & "</label>"))

            ' 水平フォーム　ラベル固定配置の入力フィールド部
            sb.AppendLine((clsCommon.gTab(tabCount) & "<div class=""col-md-9"">"))
            ' Inputs sit two levels inside the form-group.
            tabCount += 1

            ' Locked rows are chosen by column name, not by type. Choice, domain and Kyoten items
            ' all become one read-only text box named after the column.
            If bReadOnly Then
                'ReadOnlyの場合
                Select Case sColumn
                    Case "Name"
                        ' makeNameInputHTML lowers tabCount by one on return, and the closing
                        ' steps of this method work from there.
                        sb.AppendLine(makeNameInputHTML(tabCount, bReadOnly, printside))
                    Case "Rubi"
                        '手入れ時にルビ取得されず不具合となるため追記
                        sb.AppendLine(makeRubiHtml(tabCount, bReadOnly))
                    Case "sGaiji"
                        '作成後は外字項目を非表示とする。
                        sb.AppendLine(makeGaijiHTML(tabCount, bReadOnly))
                        ' A locked gaiji row removes the hidden-field placeholder and keeps the
                        ' button disabled. The replacements after the loop then find nothing.
                        HtmlString = HtmlString.Replace("@@GAIJI_HIDDEN@@", "")
                        HtmlString = HtmlString.Replace("@@GAIJI_DISABLE@@", "disabled")

                    Case Else
                        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                            ' When DratatiaAgency is ON, the share-code column on side "0" with
                            ' iGaikinFlg "3" or "4" keeps the OnChangeShareCode handler. This
                            ' holds in both locked and editable form.
                            If (dcOGM(OGM.iGaikinFlg) = "3" Or dcOGM(OGM.iGaikinFlg) = "4") _
                                 And sColumn = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_ShareCode) _
                                 And printside = "0" Then
                                ' Same locked box, plus the OnKeyUp handler.
                                sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""text"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""" readonly tabindex=""-1"" OnKeyUp=""OnChangeShareCode();"" style=border:none;background-color:transparent; >"))
                            Else
                                sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""text"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""" readonly tabindex=""-1"" style=border:none;background-color:transparent;>"))
                            End If
                        Else
                            ' Without the agency setting, locked boxes never get a handler.
                            sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""text"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""" readonly tabindex=""-1"" style=border:none;background-color:transparent;>"))
                        End If

                End Select
            Else

                '編集の場合
                Select Case genkoType
                    ' text and extends rows share one layout; Name is the only column handled
                    ' apart.
                    Case ItemType.text, ItemType.extends
                        If sColumn.Equals("Name") Then
                            'Name項目の場合は改行するため、専用Method呼び出し
                            sb.AppendLine(makeNameInputHTML(tabCount, bReadOnly, printside))
                        Else
                            '入力種類により入力タイプ決定
                            Dim InputTag As String = "text"
                            ' InputTag is always "text". InputType "0" and "1" set the ime_off
                            ' attribute, and all other values keep ime_on.
                            Dim imetxt As String = "ime_on"

                            Select Case rowMakeInput("InputType")
                                Case "0"
                                    imetxt = "ime_off"
                                Case "1"
                                    imetxt = "ime_off"
                                Case "2"
                                Case "3"
                            End Select

                            ' The share-code input on side "0" gets OnKeyUp but no focus alert
                            ' when iGaikinFlg is "3" or "4".
                            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                                If (dcOGM(OGM.iGaikinFlg) = "3" Or dcOGM(OGM.iGaikinFlg) = "4") _
                                    And sColumn = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_ShareCode) _
                                    And printside = "0" Then
                                    sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""" & InputTag & """ class=""form-control"" id=""ID_" & sColumn _
                                   & """ name=""" & sColumn _
                                   & """ maxlength=""" & dispSize _
                                   & """ OnKeyUp=""OnChangeShareCode();"" " & imetxt & " >"))
                                Else
                                    sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""" & InputTag & """ class=""form-control"" id=""ID_" & sColumn _
                                   & """ name=""" & sColumn _
                                   & """ maxlength=""" & dispSize _
                                   & """ " & imetxt & " >"))
                                End If
                            Else
                                sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""" & InputTag & """ class=""form-control"" id=""ID_" & sColumn _
                                   & """ name=""" & sColumn _
                                   & """ maxlength=""" & dispSize _
                                   & """ " & imetxt & stralertFocus & " >"))

                            End If

                            ' Adds the <col>_length div when this column is listed for counting on
                            ' this side.
                            wordcount = makeEditHtmlLINE_WordCount(sColumn, printside)

                            If wordcount <> "" Then
                                sb.AppendLine(wordcount)
                            End If

                        End If

                    ' A column whose name contains "sentaku" in any case gets a %<col>_DDL%
                    ' placeholder, one level deeper, instead of a list built from the choice rows.
                    Case ItemType.selecter
                        '項目名に「sentaku」入ってた場合は選択肢とかタイトル入力用
                        If sColumn.ToLower.Contains("sentaku") Then
                            tabCount += 1
                            sb.AppendLine((clsCommon.gTab(tabCount) & "%" & sColumn & "_DDL%"))
                            tabCount -= 1
                        Else
                            ' The list is followed by a hidden input named after the column.
                            sb.AppendLine(makeQuotationHTML(orgaid, sColumn, printside, tabCount, DBConnection, rowMakeInput, False, False))
                        End If

                    ' The Rubi row is never locked in this branch; bReadOnly is False here.
                    Case ItemType.rubi
                        sb.AppendLine(makeRubiHtml(tabCount, False))

                    ' An editable gaiji row clears both placeholders. The button then stays
                    ' enabled and the hidden sGaiji input comes only from makeGaijiHTML.
                    Case ItemType.gaiji
                        sb.AppendLine(makeGaijiHTML(tabCount, False))
                        HtmlString = HtmlString.Replace("@@GAIJI_HIDDEN@@", "")
                        HtmlString = HtmlString.Replace("@@GAIJI_DISABLE@@", "")
                    ' istext True puts a visible text box named after the column after the lists,
                    ' so the value can be chosen or typed.
                    Case ItemType.pattern_and_selecter
                        'パターン入力の場合(選択肢追加された場合)
                        sb.AppendLine(makeQuotationHTML(orgaid, sColumn, printside, tabCount, DBConnection, rowMakeInput, True, False))
                    ' The text part is named <col>_d and the list's hidden input is named <col>.
                    ' makeEditJSLINE and makeINITProc join them in the order _d then the column.
                    Case ItemType.domain
                        'テキスト入力と選択リストの組み合わせ
                        sb.AppendLine("<div class=""input-pair-group"">")
                        ' These wrapper divs are written without gTab indentation.
                        sb.AppendLine("<div class=""col-md-6"">")
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" name=""" & sColumn _
                             & "_d"" class=""form-control"" id=""ID_" & sColumn _
                             & " "" value="""" maxlength=""" & dispSize & """ " & stralertFocus & ">")
                        sb.AppendLine("</div>")
                        sb.AppendLine("<div class=""col-md-6"">")
                        'ドメイン項目はフィルタ条件は追加しない
                        sb.AppendLine(makeQuotationHTML(orgaid, sColumn, printside, tabCount, DBConnection, rowMakeInput, False, False))
                        sb.AppendLine("</div>")
                        sb.AppendLine("</div>")

                    ' Kyoten items need KyotenMasterMode "ON", because only then are the Kyoten
                    ' rows loaded.
                    Case ItemType.Kyoten
                        '拠点マスター
                        sb.AppendLine(makeKyotenMasterHTML(orgaid, sColumn, printside, tabCount, DBConnection, rowMakeInput, False))

                    ' Same layout and names as domain; the checks also read the text part first.
                    Case ItemType.TextSelect
                        sb.AppendLine("<div class=""input-pair-group"">")
                        sb.AppendLine("<div class=""col-md-6"">")
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" name=""" & sColumn _
                     & "_d"" class=""form-control"" id=""ID_" & sColumn _
                     & " "" value="""" maxlength=""" & dispSize & """ " & stralertFocus & ">")
                        sb.AppendLine("</div>")

                        sb.AppendLine("<div class=""col-md-6"">")
                        sb.AppendLine(makeQuotationHTML(orgaid, sColumn, printside, tabCount, DBConnection, rowMakeInput, False, False))
                        sb.AppendLine("</div>")
                        sb.AppendLine("</div>")

                    ' The list comes first here, and makeEditJSLINE joins <col> then <col>_d to
                    ' match.
                    Case ItemType.SelectText
                        '選択リストとテキスト入力の組み合わせ
                        sb.AppendLine("<div class=""input-pair-group"">")
                        sb.AppendLine("<div class=""col-md-6"">")

                        sb.AppendLine(makeQuotationHTML(orgaid, sColumn, printside, tabCount, DBConnection, rowMakeInput, False, False))

                        sb.AppendLine("</div>")
                        sb.AppendLine("<div class=""col-md-6"">")
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" name=""" & sColumn _
                        & "_d"" class=""form-control"" id=""ID_" & sColumn _
                        & " "" value="""" maxlength=""" & dispSize & """ " & stralertFocus & ">")
                        sb.AppendLine("</div>")
                        sb.AppendLine("</div>")
                End Select
            End If

            ' The example text is passed through tagReplace and HtmlEncode before it is shown
            ' under the input.
            If Not rowMakeInput("exampleSentence").Equals("") Then
                '説明文
                sb.AppendLine((clsCommon.gTab(tabCount) & "<div class=""underdiv"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(Trim(CStr(rowMakeInput("exampleSentence"))))) & "</div>"))
            End If
            ' Closes the col-md-9 div. The HTML comments name the column to help trace the markup.
            sb.AppendLine(clsCommon.gTab(tabCount) & "<!-- div in " & rowMakeInput("sColumn") & " -->" & _
                           "</div><!-- Input " & rowMakeInput("sColumn") & " -->")

            ' The two decrements here undo the two increments made when the form-group opened.
            tabCount -= 1
            sb.AppendLine((clsCommon.gTab(tabCount) & "</div>"))
            tabCount -= 1

            ' tagRestore runs on the whole finished row, after its label, group and example texts
            ' went through tagReplace and HtmlEncode.
            sReturn = clsWebCommon.tagRestore(sb.ToString)

        End If

' Name parts reach this label with sReturn still empty.
End_Of_Sub:
        Return sReturn

    End Function

    ''' <summary>
    ''' Returns a div holding an empty &lt;col&gt;_length div when the column is listed for counting
    ''' on this side, and an empty string otherwise. Example: with the Omote setting
    ''' "sNameA1,sAddressA1", column sAddressA1 on side "0" gets the div, and on side "1" it does
    ''' not.
    ''' </summary>
    Protected Function makeEditHtmlLINE_WordCount(ByVal sColumn As String, ByVal PrintSide As String) As String
        '制限(maxlength)と別に文字数の制限を行う場合
        '設定ファイルに文字数を制御する場合の設定を行う処理とする
        '外字は処理の対象にはしない

        Dim sResalWordCount As String = ""

        'conf ConfCount : 文字数制御項目をカンマ区切りで複数設定（Omote,Ura)
        'conf表面/裏面の判断
        '<WordCountColumnOmote>%sNameA1,sAddressA1,sAddressB1,sAddressC1%</WordCountColumnOmote>
        '<WordCountColumnUra>sKinmuNm1A,sKinmuNm1B,sKinmuNo1P,sKinmuNo1S%</WordCountColumnUra>

        Dim ConfCountColumns As String = ""
        ' Set on an exact, case-sensitive match with one of the listed columns.
        Dim ConfCountColumnFlg As Boolean = False


        ' The side test matches makeInputForm_WordCount, so the div and the script always come
        ' from the same list.
        If PrintSide = "0" Then
            ConfCountColumns = clsSettingXML._dcXMLValue(ConfigKeys.WordCountColumnOmote)
        Else
            ConfCountColumns = clsSettingXML._dcXMLValue(ConfigKeys.WordCountColumnUra)
        End If

        '間違った設定や未設定の場合処理から外す
        If Not ConfCountColumns = "" Then

            '項目リスト
            Dim columns() As String = ConfCountColumns.Split(",")

            ' The loop stops at the first match; duplicates in the list do not matter.
            For icolumns As Integer = 0 To columns.Count() - 1
                If columns(icolumns) = sColumn Then
                    ConfCountColumnFlg = True
                    Exit For
                End If
            Next

        End If

        If ConfCountColumnFlg Then
            ' Indentation is fixed at levels 10 and 11 whatever the caller's tabCount is.
            sResalWordCount = sResalWordCount & clsCommon.gTab(10) & "<div>" & vbCrLf

            '数値表示
            sResalWordCount = sResalWordCount & clsCommon.gTab(11) & "<div id=""" & sColumn & "_length""></div>" & vbCrLf

            sResalWordCount = sResalWordCount & clsCommon.gTab(10) & "</div>" & vbCrLf
        End If

        Return sResalWordCount

    End Function

    '#######################################################################
    '   機能   :1行分のJS
    '   返り値 :JS
    '   引数   :rowMakeInput       - (IN)MakeInputFormの1レコード
    '   　　　 :sbPreviewInputCheck - (IN/OUT)プレビュー入力チェックBuilder
    '   機能説明:
    '   備考   :
    Protected Function makeEditJSLINE(ByVal rowMakeInput As DataRow, ByRef sbPreviewInputCheck As System.Text.StringBuilder) As String
        ' Returns the submit-time checks for one row. Each check appends the item's display name
        ' to a page message variable (sNeedMsg, sInputSizeMsg, sInputHanMsg, sInputHankakuCheck,
        ' sInputZenMsg, sPypeMsg). The combined-value variables and pipe checks are also added to
        ' sbPreviewInputCheck.
        Dim sReturn As String = ""

        ' Base indentation of the generated script, raised by one inside the optional-size block.
        Dim iCount As Integer = 3
        Dim sb As New System.Text.StringBuilder
        Dim sColumn As String = CStr(rowMakeInput("sColumn"))
        ' The display name is escaped for use inside the generated JS strings.
        Dim sViewName As String = clsWebCommon.escapeJavascriptString(CStr(rowMakeInput("sViewName")))
        ' Equals(1) compares the field as an object with Integer 1, so it is True only when the
        ' column holds an Integer equal to 1.
        Dim iNeed As Boolean = rowMakeInput("iNeed").Equals(1)
        Dim inputHan As Boolean = rowMakeInput("inputHan").Equals(1)
        Dim inputZen As Boolean = rowMakeInput("inputZen").Equals(1)
        ' minStrCount and dispSize are placed into the script as written.
        Dim minStrCount As String = rowMakeInput("minStrCount")
        Dim dispSize As String = rowMakeInput("dispSize")
        Dim sItemType As String = rowMakeInput("ItemType")
        Dim strHankakuCheck As String = ""
        ' With the setting off, strHankakuCheck stays empty and the Name and Rubi paths add no
        ' alphanumeric-symbol check.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") Then
            strHankakuCheck = CStr(rowMakeInput("HankakuCheck"))
        End If

        '姓名・ルビ姓名の個別項目は対象外
        If sColumn <> "sNameSei" _
               AndAlso sColumn <> "sNameMei" _
               AndAlso sColumn <> "sRubiStsSei" _
               AndAlso sColumn <> "sRubiStsMei" Then
            '何もしない
        Else
            ' Name parts get no checks of their own; the Name and Rubi rows check the joined
            ' values.
            GoTo End_Of_Sub
        End If

        ' Same fallback as the HTML: a text ItemType is replaced by genkoType.
        If sItemType.Equals("0") Then
            sItemType = rowMakeInput("genkoType").ToString()
        End If

        ' strCheckName refers to the form field and strValueCheckName to the joined-value variable
        ' used by the paired types.
        Dim strCheckName As String = "document.frm." & sColumn
        Dim strValueCheckName As String = "check" & sColumn
        Dim Flg_7 As Boolean = False
        Dim Flg_10 As Boolean = False
        Dim Flg_11 As Boolean = False
        Dim InputKinds As String
        ' Example: domain column sMail gives var checksMail = document.frm.sMail_d.value +
        ' document.frm.sMail.value; in both builders.
        If sItemType.Equals(CStr(ItemType.domain).ToString) Then
            sb.AppendLine(clsCommon.gTab(iCount) & "var " & strValueCheckName & " = " & strCheckName & "_d.value + " & strCheckName & ".value;")
            sbPreviewInputCheck.AppendLine(clsCommon.gTab(iCount) & "var " & strValueCheckName & " = " & strCheckName & "_d.value + " & strCheckName & ".value;")
            Flg_7 = True
        End If

        If sItemType.Equals(CStr(ItemType.TextSelect).ToString) Then
            sb.AppendLine(clsCommon.gTab(iCount) & "var " & strValueCheckName & " = " & strCheckName & "_d.value + " & strCheckName & ".value;")
            sbPreviewInputCheck.AppendLine(clsCommon.gTab(iCount) & "var " & strValueCheckName & " = " & strCheckName & "_d.value + " & strCheckName & ".value;")
            Flg_10 = True
        End If

        ' SelectText joins the list value first, matching its layout.
        If sItemType.Equals(CStr(ItemType.SelectText).ToString) Then
            sb.AppendLine(clsCommon.gTab(iCount) & "var " & strValueCheckName & " = " & strCheckName & ".value + " & strCheckName & "_d.value;")
            sbPreviewInputCheck.AppendLine(clsCommon.gTab(iCount) & "var " & strValueCheckName & " = " & strCheckName & ".value + " & strCheckName & "_d.value;")
            Flg_11 = True
        End If

        ' The InputType value goes into the call as written, as the format code for
        ' InputTypeLengthCheck.
        InputKinds = rowMakeInput("InputType").ToString

        ' The format check is left out for type "5", type "1", Name, Rubi and the three paired
        ' types. Its failure returns false at once instead of adding to a message.
        If Not (sItemType.Equals("5") Or sItemType.Equals("1") Or sColumn.Equals("Name") Or sColumn.Equals("Rubi")) Then
            If Flg_7 Or Flg_10 Or Flg_11 Then
            Else
                '形式チェック
                sb.AppendLine(clsCommon.gTab(iCount) & "if( InputTypeLengthCheck(""" & sViewName & """, document.frm." & sColumn & ", " & InputKinds & ", 0)" & "==false ) return false;")
            End If
        End If

        ' The Rubi result comes only from makeEditJS_Rubi, and nothing for Rubi is added to the
        ' preview check.
        If sColumn.Equals("Rubi") Then
            'ルビ処理
            sReturn = makeEditJS_Rubi(sColumn, sViewName, iNeed, inputHan, strHankakuCheck, inputZen, iCount).ToString
        ElseIf sColumn.Equals("Name") Then
            '2018/02/28 姓名追加
            If iNeed Then
                ' The Name checks run on sNameSei and sNameMei joined, and sb grows from one check
                ' to the next. sReturn stays empty when neither check applies.
                Dim sNameSei As String = "document.frm.sNameSei"
                Dim sNameMei As String = "document.frm.sNameMei"
                '必須入力チェック
                sb.AppendLine(clsCommon.gTab(iCount) & " var checkNamestr = " & sNameSei & ".value + " & sNameMei & ".value;" & vbCrLf)
                sb.Append(clsCommon.gTab(iCount) & "if(LocalCheckVal(checkNamestr)==false)")
                sb.AppendLine(clsCommon.gTab(iCount + 1) & "sNeedMsg += ""[" & sViewName & "]"";" & vbCrLf)
                sReturn = sb.ToString
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") Then
                '2018/02/28 姓名追加
                If strHankakuCheck = "1" Then
                    '半角英数記号の場合
                    sb.AppendLine(clsCommon.gTab(iCount) & " var checkHankakuNamestr = " & "document.frm.sNameSei.value + document.frm.sNameMei.value;" & vbCrLf)

                    sb.Append(clsCommon.gTab(iCount) & "if(checkHankakuAlphabetNumberSymbol(checkHankakuNamestr)==false)")
                    sb.AppendLine(clsCommon.gTab(iCount + 1) & "sInputHankakuCheck += ""[" & sViewName & "]"";" & vbCrLf)
                    ' sb already holds the required check, so this assignment returns both checks.
                    sReturn = sb.ToString
                End If
            End If
        Else

            '一般処理

            If iNeed Then
                '必須入力チェック
                If Flg_7 Or Flg_10 Or Flg_11 Then
                    ' Paired types count as empty when the joined value has only whitespace.
                    sb.Append(clsCommon.gTab(iCount) & "if(" & strValueCheckName & ".replace(/\s/g,""" & """)" & " == """")")
                Else
                    sb.Append(clsCommon.gTab(iCount) & "if(LocalCheck(" & strCheckName & ")==false)")
                End If

                sb.AppendLine(clsCommon.gTab(iCount) & "sNeedMsg += """ & "[" & sViewName & "]"";" & vbCrLf)

                ' A length check is added only when dispSize is above 0. Example: dispSize "20"
                ' and minStrCount "2" give valueLengthCheck(..., 20, 2). A non-numeric dispSize
                ' makes Integer.Parse throw.
                If Integer.Parse(dispSize) > 0 And Not (sColumn.Equals("Name") Or sColumn.Equals("Rubi")) Then
                    If Flg_7 Or Flg_10 Or Flg_11 Then
                        sb.AppendLine(clsCommon.gTab(iCount) & "if(valueLengthCheck(" & strValueCheckName & "," & dispSize & "," & minStrCount & ")==false) " &
                                      "sInputSizeMsg += ""[" & sViewName & "] : " & minStrCount & "%MakeInputForm_Msg_SizeTo%" & dispSize & "%MakeInputForm_Msg_SizeFrom%\n"";" & vbCrLf)
                    Else
                        sb.AppendLine(clsCommon.gTab(iCount) & "if(valueLengthCheck(" & strCheckName & ".value," & dispSize & "," & minStrCount & ")==false) " &
                                      "sInputSizeMsg += ""[" & sViewName & "] : " & minStrCount & "%MakeInputForm_Msg_SizeTo%" & dispSize & "%MakeInputForm_Msg_SizeFrom%\n"";" & vbCrLf)
                    End If
                End If
            Else

                ' For optional items the length check runs only when the value is not empty, so a
                ' blank optional field passes.
                If Integer.Parse(dispSize) > 0 And Not (sColumn.Equals("Name") _
                                               Or sColumn.Equals("Rubi")) Then
                    '入力値がブランクの場合、サイズのチェックは行わない
                    If Flg_7 Or Flg_10 Or Flg_11 Then
                        sb.AppendLine(clsCommon.gTab(iCount) & "if(" & strValueCheckName & " != """"){")
                    Else
                        sb.AppendLine(clsCommon.gTab(iCount) & "if(" & strCheckName & ".value != """"){")
                    End If
                    iCount += 1
                    If Flg_7 Or Flg_10 Or Flg_11 Then
                        sb.AppendLine(clsCommon.gTab(iCount) & "if(valueLengthCheck(" & strValueCheckName & "," & dispSize & "," & minStrCount & ")==false) " &
                        "sInputSizeMsg += ""[" & sViewName & "] : " & minStrCount & "%MakeInputForm_Msg_SizeTo%" & dispSize & "%MakeInputForm_Msg_SizeFrom%\n"";" & vbCrLf)
                    Else
                        sb.AppendLine(clsCommon.gTab(iCount) & "if(valueLengthCheck(" & strCheckName & ".value," & dispSize & "," & minStrCount & ")==false) " &
                        "sInputSizeMsg += ""[" & sViewName & "] : " & minStrCount & "%MakeInputForm_Msg_SizeTo%" & dispSize & "%MakeInputForm_Msg_SizeFrom%\n"";" & vbCrLf)
                    End If

                    iCount -= 1
                    sb.AppendLine(clsCommon.gTab(iCount) & "}")
                End If
            End If

            ' Half-width-only check, on the joined value for paired types.
            If inputHan Then
                If Flg_7 Or Flg_10 Or Flg_11 Then
                    sb.Append(clsCommon.gTab(iCount) & "if(checkIsHankaku(" & strValueCheckName & ")==false)")
                Else
                    sb.Append(clsCommon.gTab(iCount) & "if(checkIsHankaku(" & strCheckName & ".value)==false)")
                End If
                sb.AppendLine(" sInputHanMsg += ""[" & sViewName & "]"";" & vbCrLf)
            End If

            ' Only "1" in HankakuCheck turns on this check here.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") Then
                '2018/02/28 姓名追加
                If rowMakeInput("HankakuCheck") = "1" Then
                    '半角英数記号の場合
                    If Flg_7 Or Flg_10 Or Flg_11 Then
                        sb.Append(clsCommon.gTab(iCount) & "if(checkHankakuAlphabetNumberSymbol(" & strValueCheckName & ")==false)")
                    Else
                        sb.Append(clsCommon.gTab(iCount) & "if(checkHankakuAlphabetNumberSymbol(" & strCheckName & ".value)==false)")
                    End If
                    sb.AppendLine(" sInputHankakuCheck += ""[" & sViewName & "]"";" & vbCrLf)
                End If
            End If

            ' Full-width-only check, built the same way.
            If inputZen Then
                If Flg_7 Or Flg_10 Or Flg_11 Then
                    sb.Append(clsCommon.gTab(iCount) & "if(checkIsZenkaku(" & strValueCheckName & ")==false)")
                Else
                    sb.Append(clsCommon.gTab(iCount) & "if(checkIsZenkaku(" & strCheckName & ".value)==false)")
                End If
                sb.AppendLine("sInputZenMsg += ""[" & sViewName & "]"";" & vbCrLf)
            End If

            ' The test runs on "document.frm.<col>" in lower case, so any column whose name
            ' contains "gaiji" skips the pipe check.
            If Not strCheckName.ToLower.Contains("gaiji") Then
                '外字フィールドの場合には禁則文字チェックは行わない。

                'パイプチェック
                If Flg_7 Or Flg_10 Or Flg_11 Then
                    ' The pipe check is written to both builders, so it runs at submit and at
                    ' preview.
                    sb.Append(clsCommon.gTab(iCount) & "if(IsInStrPipe(" & strValueCheckName & "))")
                    sbPreviewInputCheck.Append(clsCommon.gTab(iCount) & "if(IsInStrPipe(" & strValueCheckName & "))")
                Else
                    sb.Append(clsCommon.gTab(iCount) & "if(IsInStrPipe(" & strCheckName & ".value))")
                    sbPreviewInputCheck.Append(clsCommon.gTab(iCount) & "if(IsInStrPipe(" & strCheckName & ".value))")
                End If
                sb.AppendLine("sPypeMsg += ""[" & sViewName & "]"";" & vbCrLf)
                sbPreviewInputCheck.AppendLine("sPypeMsg += ""[" & sViewName & "]"";" & vbCrLf)

            End If

            ' sb holds every general check added above.
            sReturn = sb.ToString
        End If

End_Of_Sub:

        Return sReturn
    End Function

    '#######################################################################
    '   機能   :ルビ入力チェック作成
    '   返り値 :入力チェック文字列
    '   引数   :jsTabCount    - (IN/OUT)タブ数
    '   機能説明:
    '   備考   : (入力チェック用設定を含める)
    '        ・(INSERT)：2013/12/19 半角全角入力チェック追加
    '        ・(INSERT)：2014/05/21 同じルビを複数文字対応
    Protected Function makeEditJS_Rubi( _
                            ByVal sColumn As String, _
                            ByVal sViewName As String, _
                            ByVal iNeed As Boolean, _
                            ByVal inputHan As Boolean, _
                            ByVal HankakuCheck As String, _
                            ByVal inputZen As Boolean, _
                            ByRef jsTabCount As Integer _
                        ) As System.Text.StringBuilder
        ' Builds the rubi checks on one variable, checkRubistr. With iModeOfRubi 1 it joins Rubi1
        ' to RubiN, where N is the RubiMax setting; otherwise it joins sRubiSei and sRubiMei.
        ' These names match the inputs from makeRubiHtml. Example: RubiMax 3 gives
        ' document.frm.Rubi1.value + document.frm.Rubi2.value + document.frm.Rubi3.value.
        Dim sb As New System.Text.StringBuilder
        ' Integer.Parse throws when iModeOfRubi is empty or not a number.
        Dim iRubiMode As Integer = Integer.Parse(dcOGM("iModeOfRubi"))
        Dim sbJudge As New System.Text.StringBuilder

        Select Case iRubiMode
            Case 1

                Dim iRubiMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RubiMax))

                'ルビ1のみチェック
                sb.Append(clsCommon.gTab(jsTabCount) & " var checkRubistr = ")
                ' Raised and lowered again, so the caller's jsTabCount is unchanged on return.
                jsTabCount += 1
                For iCount As Integer = 1 To iRubiMax
                    If Not iCount = 1 Then sb.Append(" + ")
                    sb.Append("document.frm.Rubi" & iCount.ToString & ".value")
                Next
                sb.Append(";" & vbCrLf)
                jsTabCount -= 1
            Case Else
                '2017 姓名追加
                Dim sRubiSei As String = "document.frm.sRubiSei"
                Dim sRubiMei As String = "document.frm.sRubiMei"
                sb.AppendLine(clsCommon.gTab(jsTabCount) & " var checkRubistr = " & sRubiSei & ".value + " & sRubiMei & ".value;" & vbCrLf)
        End Select


        ' The same optional checks as the general path follow, all on the joined rubi value.
        If iNeed Then
            '必須入力チェック
            sb.Append(clsCommon.gTab(jsTabCount) & "if(LocalCheckVal(checkRubistr)==false)")
            sb.AppendLine(clsCommon.gTab(jsTabCount + 1) & "sNeedMsg += ""[" & sViewName & "]"";" & vbCrLf)
        End If

        If inputHan Then
            sb.Append(clsCommon.gTab(jsTabCount) & "if(checkIsHankaku( checkRubistr )==false)")
            sb.AppendLine(" sInputHanMsg += ""[" & sViewName & "]"";" & vbCrLf)
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") Then
            '2018/02/28 姓名追加
            If HankakuCheck <> "0" Then
                '半角英数記号の場合
                sb.Append(clsCommon.gTab(jsTabCount) & "if(checkHankakuAlphabetNumberSymbol(checkRubistr)==false)")
                sb.AppendLine(" sInputHankakuCheck += ""[" & sViewName & "]"";" & vbCrLf)
            End If
        End If

        If inputZen Then
            sb.Append(clsCommon.gTab(jsTabCount) & "if(checkIsZenkaku( checkRubistr )==false)")
            sb.AppendLine("sInputZenMsg += ""[" & sViewName & "]"";" & vbCrLf)
        End If

        'パイプチェック
        sb.Append(clsCommon.gTab(jsTabCount) & "if(IsInStrPipe(checkRubistr))")
        ' The pipe check is always added for rubi but goes only into the submit-time script.
        sb.AppendLine("sPypeMsg += ""[" & sViewName & "]"";" & vbCrLf)

        Return sb
    End Function
    ''' <summary>
    ''' Draws sNameSei and sNameMei side by side, each with maxlength NAMEMAXLEN and its own
    ''' word-count div. When iJidori is "1" it adds the jidori checkbox and its tooltip. On return
    ''' tabCount is one less than on entry.
    ''' </summary>
    Protected Function makeNameInputHTML(ByRef tabCount As Integer, ByVal bReadOnly As Boolean, ByVal printside As String) As String
        ' Locked inputs get readonly, leave the tab order and are drawn without border or
        ' background.
        Dim strReadOnly As String = IIf(bReadOnly, " readonly tabindex=""-1"" style=border:none;background-color:transparent;", "")

        Dim wordcount As String = ""

        Dim sb As New System.Text.StringBuilder

        ' The input-pair-group wraps two col-md-6 halves, one per name part.
        sb.AppendLine(clsCommon.gTab(tabCount) & "<div class=""input-pair-group"">")
        tabCount += 1
        sb.AppendLine((clsCommon.gTab(tabCount) & "<div class=""col-md-6"">"))
        tabCount += 1
        sb.AppendLine((clsCommon.gTab(tabCount) _
                        & "<input type=""text"" class=""form-control"" id=""ID_sNameSei"" name=""sNameSei"" id="""" placeholder=""姓"" maxlength=""" & clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) & """ " & strReadOnly & ">"))

        ' The name parts use their own column names for counting, not "Name".
        wordcount = makeEditHtmlLINE_WordCount("sNameSei", printside)

        If wordcount <> "" Then
            sb.AppendLine(wordcount)
        End If

        tabCount -= 1
        sb.AppendLine(clsCommon.gTab(tabCount) & "</div>")
        sb.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-6"">")
        tabCount += 1
        sb.AppendLine((clsCommon.gTab(tabCount) _
                        & "<input type=""text"" class=""form-control"" id=""ID_sNameMei"" name=""sNameMei"" id="""" placeholder=""名"" maxlength=""" & clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) & """ " & strReadOnly & ">"))

        wordcount = makeEditHtmlLINE_WordCount("sNameMei", printside)

        If wordcount <> "" Then
            sb.AppendLine(wordcount)
        End If

        tabCount -= 1
        sb.AppendLine(clsCommon.gTab(tabCount) & "</div>")
        tabCount -= 1
        sb.AppendLine(clsCommon.gTab(tabCount) & "</div>")

        '-------------------------
        '地取り項目
        '-------------------------
        If dcOGM("iJidori").Equals("1") Then
            '地取りの場合
            sb.AppendLine(clsCommon.gTab(tabCount) & "<div class=""jidori"">")
            ' The checkbox's checked state comes from the %sJidori% placeholder filled in later.
            tabCount += 1
            sb.AppendLine(clsCommon.gTab(tabCount) & "<label><input id=""checkbox"" type=""checkbox"" name=""sJidori"" value=""1"" %sJidori%>%MakeInputForm_Msg_label001%</label>")

            sb.AppendLine(clsCommon.gTab(tabCount) & "<p id=""tooltipTest""><a href=""javascript:void(0)"" class=""tooltip"">%MakeInputForm_Msg_label002%")
            sb.AppendLine(clsCommon.gTab(tabCount) & "<img class=""text_icon"" src=""../images/btn_hatena.gif"" width=""60"" height=""21"" border=""0"" alt=""解説表示"">")
            sb.AppendLine(clsCommon.gTab(tabCount) & "<span class=""tooltipBody"">")
            sb.AppendLine(clsCommon.gTab(tabCount) & "字取りとは…字数の異なるものを決まった文字数分のスペースに組む方法のことです。<br>(例:5文字分のスペースに4文字の氏名を均等に割り付ける)")
            sb.AppendLine(clsCommon.gTab(tabCount) & "<span class=""tooltipAngle"">")
            sb.AppendLine(clsCommon.gTab(tabCount) & "</span>")
            sb.AppendLine(clsCommon.gTab(tabCount) & "</span>")
            sb.AppendLine(clsCommon.gTab(tabCount) & "</a><br></p>")
            tabCount -= 1
            sb.AppendLine(clsCommon.gTab(tabCount) & "</div>")
        End If

        ' This last decrement is what leaves tabCount one below its entry value.
        tabCount -= 1

        Return sb.ToString
    End Function

    '#############################################################
    '   機能   :JavaScript初期起動処理作成
    '   返り値 :
    '   引数   :
    '   機能説明 :初期起動処理を作成する
    '   備考   :  (DELETE)：2014/01/17 sValueの適用条件にDOMAIN判定していていたため削除
    Protected Sub makeINITProc(ByVal dtMakeEdit() As DataRow, ByRef htmlString As String)

        '定義
        Dim iMode As Integer = Integer.Parse(dcOGM("iModeOfRubi"))

        ' makeEditColumns returns the page's field names for the rubi mode, with multi-part items
        ' given as single names. Each name gets a default assignment, a check against its default
        ' and a check against its DB value.
        Dim wkLst As List(Of String) = clsWebCommon.makeEditColumns(dtMakeEdit, iMode)  '複数項目を単一に
        ' Sets each field to its default_<col> value, decoded with htmlspecialchars_decode.
        Dim sbDefault As New System.Text.StringBuilder
        sbDefault.AppendLine("//代入された初期値を格納する。")
        Dim sbDFLTCHK_PROC As New System.Text.StringBuilder
        sbDFLTCHK_PROC.AppendLine("//データが遷移時から変更されているかどうかのチェック")
        Dim sbChangeCheck As New System.Text.StringBuilder
        sbChangeCheck.AppendLine("//データがDBの値から変更されているかどうかのチェック")

        ' Columns whose text part comes first in the joined value.
        Dim lstHakasei As New List(Of String)
        ' Columns whose list part comes first in the joined value.
        Dim lstHakarei As New List(Of String)
        For Each rowMakeEdit As DataRow In dtMakeEdit
            ' Only genkoType decides here; the ItemType column is not read.
            Select Case rowMakeEdit(BizCardWEB.MakeInputForm.genkoType)
                Case ItemType.domain, ItemType.TextSelect
                    ' The text part of domain and TextSelect items gets its own default from
                    ' default_<col>_d.
                    sbDefault.AppendLine("document.frm." & rowMakeEdit(BizCardWEB.MakeInputForm.sColumn).ToString & "_d.value = htmlspecialchars_decode(default_" & rowMakeEdit(BizCardWEB.MakeInputForm.sColumn).ToString & "_d);")
                    lstHakasei.Add(rowMakeEdit(BizCardWEB.MakeInputForm.sColumn).ToString)
                Case ItemType.SelectText
                    sbDefault.AppendLine("document.frm." & rowMakeEdit(BizCardWEB.MakeInputForm.sColumn).ToString & "_d.value = htmlspecialchars_decode(default_" & rowMakeEdit(BizCardWEB.MakeInputForm.sColumn).ToString & "_d);")
                    lstHakarei.Add(rowMakeEdit(BizCardWEB.MakeInputForm.sColumn).ToString)
            End Select
        Next

        ' Every check compares the field with page variables named default_<col> and check_<col>,
        ' which the template or a later step must define.
        For Each col As String In wkLst
            sbDefault.AppendLine("document.frm." & col.ToString & ".value = htmlspecialchars_decode(default_" & col.ToString & ");")
            sbDFLTCHK_PROC.AppendLine("if (document.frm." & col.ToString & ".value != default_" & col.ToString & ") return false;")
            ' Example: for domain sMail the change check compares document.frm.sMail_d.value +
            ' document.frm.sMail.value with check_sMail. This is the same order the input checks
            ' use.
            If lstHakasei.Contains(col) Then
                sbChangeCheck.AppendLine("if (document.frm." & col.ToString & "_d.value + document.frm." & col.ToString & ".value != check_" & col.ToString & ") return false;")
            ElseIf lstHakarei.Contains(col) Then
                sbChangeCheck.AppendLine("if (document.frm." & col.ToString & ".value + document.frm." & col.ToString & "_d.value != check_" & col.ToString & ") return false;")
            Else
                sbChangeCheck.AppendLine("if (document.frm." & col.ToString & ".value != check_" & col.ToString & ") return false;")

            End If
        Next

        ' These placeholders exist only in the template, so this runs before the item HTML is
        ' inserted.
        htmlString = htmlString.Replace("@StartUpProc@", sbDefault.ToString)
        htmlString = htmlString.Replace("@DFLTCHK_PROC@", sbDFLTCHK_PROC.ToString)
        htmlString = htmlString.Replace("@ChangeCheck@", sbChangeCheck.ToString)

    End Sub

    '#######################################################################
    '   機能   :パターン入力のhtml作成
    '   返り値 :
    '   引数   :
    '   　　　 :htmlString       - (IN/OUT) 作成していくhtml文字列
    '   　　　 :tabCount         - (IN/OUT) タブ数
    '   　　　 :rowMakeInput     - (IN)MakeInputFormの1レコード
    '   機能説明:
    '   備考   :
    Protected Sub makePatternHTML(ByVal bReadOnly As Boolean, ByRef htmlString As String, _
    ByVal groupString As String, ByRef tabCount As Integer, _
    ByVal rowMakeInput As DataRow)
        ' Builds the pattern row: the group heading, a form-group with a label and the pattern
        ' list or a locked view, then the example text. The result replaces @@PATTERN_IS_HERE@@.
        ' Each opening tag and tabCount step is undone at the end, so tabCount is unchanged on
        ' return.
        Dim SbPatternHTML As New System.Text.StringBuilder
        Dim sColumn As String = rowMakeInput("sColumn")

        ' groupString is the group heading makeEditHtmlLINE built for this row, so a heading is
        ' not lost when the row leaves the item list.
        SbPatternHTML.AppendLine(groupString)
        ' The form-group gets no disable class, unlike other items.
        SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""form-group"" >")
        tabCount += 1

        ' With DratatiaFuto and OGMGaikinAdd both ON and iGaikinFlg "4", the row gets a fixed
        ' label and an extra input-pair-group div around a text box and the list. The same
        ' condition near the end closes that extra div, so the two checks must stay identical or
        ' the divs no longer balance.
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            'パターン入力の場合
            If dcOGM(OGM.iGaikinFlg) = "4" Then
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label"">フォームNo.</label>")
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-9"">")
                tabCount += 1
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""input-pair-group"">")
                tabCount += 1
            Else
                ' The usual layout shows the row's encoded display name as the label.
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(CStr(rowMakeInput("sViewName")))) & "</label>")
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-9"">")
                tabCount += 1
            End If
        Else
            SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<label class=""col-md-3 control-label"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(CStr(rowMakeInput("sViewName")))) & "</label>")
            SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-9"">")
            tabCount += 1
        End If

        If bReadOnly Then
            ' Locked pages keep the chosen pattern in a hidden input and show only its name. The
            ' Dratatia and category layouts are not used here.
            SbPatternHTML.AppendLine((clsCommon.gTab(tabCount) & "<input type=""hidden"" name=""" & sColumn & """ id=""ID_" & sColumn & " "" value="""" readonly style=border:none;background-color:transparent;>"))
            ' %sPatternName% is filled in later with the chosen pattern's name.
            SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" name=""sPatternName"" id=""ID_sPatternName"" value=""%sPatternName%"" readonly style=border:none;background-color:transparent;>")
        Else
            ' The test matches the layout check above, so the text box and list appear only inside
            ' the extra wrapper.
            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                If dcOGM(OGM.iGaikinFlg) = "4" Then
                    ' The text box txtPatternID sits beside the list, which has the id ID_<col>
                    ' and no onchange.
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-6"">")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""txtPatternName"" id=""txtPatternID"">")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<div class=""col-md-6"">")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<select class=""form-control pattern-list"" name=""" & sColumn & """ id=""ID_" & sColumn & """ >")
                    SbPatternHTML.AppendLine("@PATTERN_LIST@")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</select>")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")
                Else
                    ' The @PATTERN_LIST@ placeholder is filled with the options later; a change
                    ' refreshes the preview.
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<select class=""form-control pattern-list"" name=""" & sColumn & """ onchange=""UpdatePreview();"">")
                    SbPatternHTML.AppendLine("@PATTERN_LIST@")
                    SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</select>")
                End If
            Else
                ' The category list comes before the pattern list only when PatternBunrui is "ON"
                ' and the agency's lPtnBunrui is "1".
                If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
                    If dcOGM(OGM.lPtnBunrui).Equals("1") Then
                        SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<select class=""form-control pattern-list"" name=""lPtnBunrui"" onchange=""PatternBunruiChange();"">")
                        SbPatternHTML.AppendLine("@PATTERNBUNRUI_LIST@")
                        SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</select>")
                    End If
                End If
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "<select class=""form-control pattern-list"" name=""" & sColumn & """ onchange=""UpdatePreview();"">")
                SbPatternHTML.AppendLine("@PATTERN_LIST@")
                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</select>")
            End If

        End If

        ' The %PATTERNLISTIMAGE% placeholder is added only when editable; a locked row gets just
        ' indentation.
        SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & IIf(Not bReadOnly, "%PATTERNLISTIMAGE%", ""))

        If Not rowMakeInput("exampleSentence").Equals("") Then
            '説明文
            SbPatternHTML.AppendLine((clsCommon.gTab(tabCount) & "<div class=""underdiv"">" & HttpUtility.HtmlEncode(Trim(clsWebCommon.tagReplace(CStr(rowMakeInput("exampleSentence"))))) & "</div>"))
        End If
        ' The %JTFPATTERN% placeholder is added in both modes.
        SbPatternHTML.AppendLine((clsCommon.gTab(tabCount) & "<div class = ""underdiv""><FONT SIZE=""2"">%JTFPATTERN%</FONT></div>"))

        ' Closes the extra wrapper opened under the same condition.
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then

            If dcOGM(OGM.iGaikinFlg) = "4" Then

                SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")
                tabCount -= 1

            End If
        End If

        ' Closes col-md-9.
        SbPatternHTML.AppendLine(clsCommon.gTab(tabCount) & "</div>")
        tabCount -= 1

        ' Closes the form-group.
        SbPatternHTML.AppendLine((clsCommon.gTab(tabCount) & "</div>"))
        tabCount -= 1

        ' The placeholder is gone once replaced, so a second pattern row on the same page adds
        ' nothing.
        htmlString = htmlString.Replace("@@PATTERN_IS_HERE@@", SbPatternHTML.ToString)

    End Sub

    '#######################################################################
    '   機能   :選択肢項目のhtml作成
    '   返り値 :html
    '   引数   :
    '   　　　 :sOrgaID         - (IN)対象代理店
    '   　　　 :sColumn         - (IN)項目名
    '   　　　 :tabCount         - (IN/OUT) タブ数
    '   　　　 :rowMakeInput     - (IN)MakeInputFormの1レコード
    '   　　　 :istext           - (IN)テキスト入力かどうか
    '   　　　 :bDoubleLine      - (IN)
    '   機能説明:
    '   備考   :  (INSERT)：2015/01/27 istext追加
    Protected Function makeQuotationHTML(ByVal sOrgaID As String, ByVal sColumn As String, ByVal iSide As String, _
                                         ByVal tabCount As Integer, ByRef DBConnection As clsDBConnection, _
                                         ByVal rowMakeInput As DataRow, _
                                         Optional ByVal istext As Boolean = False, _
                                         Optional ByVal bDoubleLine As Boolean = False) As String
        ' Draws the choice lists for one column from the loaded choice rows of this agency and
        ' side. With no rows it draws one empty list named <col>_00. Otherwise it draws one list
        ' combo_<col>_<level> per level, and only level 1 gets options (rows with lParentID 0).
        ' tabCount is ByVal.
        Dim sReturn As String = ""
        Dim sb As New System.Text.StringBuilder

        ' The filter matches sType to the column name and iSide to the print side.
        Dim dcQuotation As New Dictionary(Of String, String)
        dcQuotation.Add("sOrgaID", sOrgaID)
        dcQuotation.Add("sType", sColumn)
        dcQuotation.Add("iSide", iSide)
        ' Rows are read in lSort then lLevel order.
        Dim rowQuotation() As DataRow = dbQuotation.TableValue.Select(dbQuotation.createWhere(dcQuotation, False, True, False, False), "lSort,lLevel")

        'データが無い場合
        If rowQuotation.Count <= 0 Then
            '選択リスト
            sb.AppendLine(clsCommon.gTab(tabCount) & "%S_FilterEditDdl%")
            ' The filter box appears only when FilterEditDdl is "ON" and the row's
            ' filterEditDdlFlg is 1. The placeholders around it are always written.
            If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
                If rowMakeInput("filterEditDdlFlg").Equals(1) Then
                    sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text""  class=""form-control"" id=""txt_" & sColumn & "_00"" placeholder=""絞込検索"">")
                End If
            End If
            sb.AppendLine(clsCommon.gTab(tabCount) & "%E_FilterEditDdl%")

            ' The fallback list has only the not-selected option, so nothing can be chosen.
            sb.AppendLine(clsCommon.gTab(tabCount) & "<select name=""" & sColumn _
                               & "_00"" id=""" & sColumn _
                               & "_00"" class=""form-control"" >")
            tabCount += 1
            sb.AppendLine(clsCommon.gTab(tabCount) & "<option value="""" selected>%MakeInputForm_str_notSelect01%</option>")
            tabCount -= 1
            sb.AppendLine(clsCommon.gTab(tabCount) & "</select>")

        Else
            'データがある場合
            'テーブル作成
            Dim dtQuotation_editor As DataTable = New clsDataTable("QuotationTable", DBConnection).TableValue
            For Each rowQ As DataRow In rowQuotation
                Dim rowNew As DataRow = dtQuotation_editor.NewRow
                clsCommon.CopyDataRow(rowQ, rowNew)
                dtQuotation_editor.Rows.Add(rowNew)
            Next

            Dim dvQuotation_editor As DataView = New DataView(dtQuotation_editor)

            'レベル
            Dim dtLevel As DataTable = dvQuotation_editor.ToTable(True, "lLevel")
            Dim iLevelCount As Integer = 0
            For Each rowLevel As DataRow In dtLevel.Rows
                '選択リスト
                iLevelCount += 1
                Dim iLevel As String = rowLevel("lLevel")
                sb.AppendLine(clsCommon.gTab(tabCount) & "%S_FilterEditDdl%")
                If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
                    If rowMakeInput("filterEditDdlFlg").Equals(1) Then
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text""  class=""form-control"" id=""txt_combo_" & sColumn & "_" & iLevel & """ placeholder=""絞込検索"">")
                        ' Only the last list adds the maxLevel hidden input. Its value is the
                        ' number of distinct levels, for example "3".
                        If iLevelCount = dtLevel.Rows.Count Then
                            sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""hidden"" id=""combo_" & sColumn & "_maxLevel"" value=""" & iLevelCount.ToString & """>")
                        End If
                    End If
                End If
                sb.AppendLine(clsCommon.gTab(tabCount) & "%E_FilterEditDdl%")

                ' Double-line lists have no onChange handler, while other lists call OnChangeGenko
                ' with the column and level.
                If bDoubleLine Then
                    sb.AppendLine(clsCommon.gTab(tabCount) & "<select name=""combo_" & sColumn _
                               & "_" & iLevel & """ id=""combo_" & sColumn _
                               & "_" & iLevel & """ class=""form-control"">")
                Else
                    sb.AppendLine(clsCommon.gTab(tabCount) & "<select name=""combo_" & sColumn _
                               & "_" & iLevel & """ id=""combo_" & sColumn _
                               & "_" & iLevel & """ class=""form-control"" onChange=""OnChangeGenko('" & sColumn & "'," & iLevel & ");"">")
                End If
                tabCount += 1
                If bDoubleLine Then
                    '選択リストの要素
                    If iLevel.Equals("1") Then
                        ' Double-line option values are pipe-joined. Fixed entries come first,
                        ' "0|0||" for not selected and "1|1||" for the remark entry.
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""0|0||"" selected >%MakeInputForm_str_notSelect02%</option>")
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""1|1||"">(備考指定欄)</option>")
                        For Each rowQuotation_current As DataRow In dtQuotation_editor.Select("lParentID = 0 And lLevel = " & iLevel)
                            Dim sValue As String = "1|" 'セレクト部
                            ' The second field is "2" when sTextA is present and "1" otherwise.
                            ' Example: sText "A", sTextA "" gives 1|1|A|, and sText "A", sTextA
                            ' "B" gives 1|2|A|B.
                            If rowQuotation_current(QuotationTable.sTextA) <> "" Then
                                sValue &= "2|" & HttpUtility.HtmlEncode(rowQuotation_current(QuotationTable.sText)) & "|" & HttpUtility.HtmlEncode(rowQuotation_current(QuotationTable.sTextA))
                            Else
                                sValue &= "1|" & HttpUtility.HtmlEncode(rowQuotation_current(QuotationTable.sText)) & "|"
                            End If
                            sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""" & sValue & """>" & HttpUtility.HtmlEncode(rowQuotation_current("sDisplay")) & "</option>")
                        Next
                    Else
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""""></option>")
                    End If
                    tabCount -= 1
                Else
                    '選択リストの要素
                    If iLevel.Equals("1") Then
                        ' Normal lists use the encoded lID as the option value.
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<option value="""" selected >%MakeInputForm_str_notSelect02%</option>")
                        For Each rowQuotation_current As DataRow In dtQuotation_editor.Select("lParentID = 0 And lLevel = " & iLevel)
                            sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""" & HttpUtility.HtmlEncode(rowQuotation_current(QuotationTable.lID)) & """>" & HttpUtility.HtmlEncode(rowQuotation_current("sDisplay")) & "</option>")
                        Next
                    Else
                        ' Lower levels start with one empty option and are filled at run time by
                        ' the page script.
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""""></option>")
                    End If
                    tabCount -= 1
                End If

                sb.AppendLine(clsCommon.gTab(tabCount) & "</select>")
                tabCount -= 1
            Next
        End If

        ' Double-line callers draw their own inputs. Otherwise istext chooses a visible text box
        ' or a hidden input named after the column.
        If Not bDoubleLine Then
            If istext Then
                sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""">"))
            Else
                sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""hidden"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""">"))
            End If
        End If
        sReturn = sb.ToString

        Return sReturn
    End Function

    '#######################################################################
    '   機能   :拠点マスター項目のhtml作成
    '   返り値 :html
    '   引数   :
    '   　　　 :sOrgaID         - (IN)対象代理店
    '   　　　 :sColumn         - (IN)項目名
    '   　　　 :tabCount         - (IN/OUT) タブ数
    '   　　　 :rowMakeInput     - (IN)MakeInputFormの1レコード
    '   　　　 :istext           - (IN)テキスト入力かどうか
    '   機能説明:
    '   備考   :
    Protected Function makeKyotenMasterHTML(ByVal sOrgaID As String, ByVal sColumn As String, ByVal iSide As String, _
                                         ByVal tabCount As Integer, ByRef DBConnection As clsDBConnection, _
                                         ByVal rowMakeInput As DataRow, _
                                         Optional ByVal istext As Boolean = False) As String

        ' Works like makeQuotationHTML but reads the Kyoten rows. The filter box comes after each
        ' list, top-level rows are those with an empty sParentID, option values are sID, and
        ' changes call OnChangeKyoten. It needs KyotenMasterMode "ON", because dbKyotenMaster is
        ' Nothing otherwise.
        Dim sReturn As String = ""
        Dim sb As New System.Text.StringBuilder

        Dim dcQuotation As New Dictionary(Of String, String)
        dcQuotation.Add("sOrgaID", sOrgaID)
        dcQuotation.Add("sType", sColumn)
        dcQuotation.Add("iSide", iSide)
        ' Same agency, column and side filter as for the choice rows.
        Dim rowQuotation() As DataRow = dbKyotenMaster.TableValue.Select(dbKyotenMaster.createWhere(dcQuotation, False, True, False, False), "lSort,lLevel")

        'データが無い場合
        If rowQuotation.Count <= 0 Then
            '選択リスト
            sb.AppendLine(clsCommon.gTab(tabCount) & "<select name=""" & sColumn _
                               & "_00"" id=""" & sColumn _
                               & "_00"" class=""form-control"" >")
            tabCount += 1
            sb.AppendLine(clsCommon.gTab(tabCount) & "<option value="""" selected>%MakeInputForm_str_notSelect01%</option>")
            tabCount -= 1
            sb.AppendLine(clsCommon.gTab(tabCount) & "</select>")

            sb.AppendLine(clsCommon.gTab(tabCount) & "%S_FilterEditDdl%")
            If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
                If rowMakeInput("filterEditDdlFlg").Equals(1) Then
                    sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text""  class=""form-control"" style=""width:125px"" id=""txt_" & sColumn & "_00"">")
                End If
            End If
            sb.AppendLine(clsCommon.gTab(tabCount) & "%E_FilterEditDdl%")

        Else

            'テーブル作成
            Dim dtKyotenMaster_editor As DataTable = New clsDataTable("KyotenMaster", DBConnection).TableValue
            For Each rowQ As DataRow In rowQuotation
                Dim rowNew As DataRow = dtKyotenMaster_editor.NewRow
                clsCommon.CopyDataRow(rowQ, rowNew)
                dtKyotenMaster_editor.Rows.Add(rowNew)
            Next

            Dim dvQuotation_editor As DataView = New DataView(dtKyotenMaster_editor)

            'レベル
            Dim dtLevel As DataTable = dvQuotation_editor.ToTable(True, "lLevel")
            Dim iLevelCount As Integer = 0
            For Each rowLevel As DataRow In dtLevel.Rows
                '選択リスト
                iLevelCount += 1
                Dim iLevel As String = rowLevel("lLevel")
                ' One list per distinct level, named combo_<col>_<level>.
                sb.AppendLine(clsCommon.gTab(tabCount) & "<select name=""combo_" & sColumn _
                               & "_" & iLevel & """ id=""combo_" & sColumn _
                               & "_" & iLevel & """ class=""form-control"" onChange=""OnChangeKyoten('" & sColumn & "'," & iLevel & ");"">")
                tabCount += 1

                '選択リストの要素
                If iLevel.Equals("1") Then
                    sb.AppendLine(clsCommon.gTab(tabCount) & "<option value="""" selected >%MakeInputForm_str_notSelect02%</option>")
                    ' Level 1 lists the top-level rows, those whose sParentID is empty.
                    For Each rowQuotation_current As DataRow In dtKyotenMaster_editor.Select("sParentID = '' And lLevel = " & iLevel)
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""" & HttpUtility.HtmlEncode(rowQuotation_current(KyotenMasterTable.sID)) & """>" & HttpUtility.HtmlEncode(rowQuotation_current("sDisplay")) & "</option>")
                    Next
                Else
                    sb.AppendLine(clsCommon.gTab(tabCount) & "<option value=""""></option>")
                End If
                tabCount -= 1

                sb.AppendLine(clsCommon.gTab(tabCount) & "</select>")

                sb.AppendLine(clsCommon.gTab(tabCount) & "%S_FilterEditDdl%")
                If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
                    If rowMakeInput("filterEditDdlFlg").Equals(1) Then
                        ' data-ddltype tags the filter box with "kyoten" plus the level, for
                        ' example kyoten2.
                        sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""text""  class=""form-control"" style=""width:125px"" id=""txt_combo_" & sColumn & "_" & iLevel & """  data-ddltype=""kyoten" & iLevel & """>")
                        If iLevelCount = dtLevel.Rows.Count Then
                            sb.AppendLine(clsCommon.gTab(tabCount) & "<input type=""hidden"" id=""combo_" & sColumn & "_maxLevel"" value=""" & iLevelCount.ToString & """>")
                        End If
                    End If
                End If
                sb.AppendLine(clsCommon.gTab(tabCount) & "%E_FilterEditDdl%")

                tabCount -= 1
            Next
        End If

        ' The istext choice applies here too; the only caller passes False, so the input is
        ' hidden.
        If istext Then
            sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""text"" class=""form-control"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""">"))
        Else
            sb.AppendLine((clsCommon.gTab(tabCount) & "<input type=""hidden"" name=""" & sColumn & """ id=""ID_" & sColumn & """ value="""">"))
        End If
        sReturn = sb.ToString

        Return sReturn
    End Function

    '#######################################################################
    '   機能   :ルビ入力項目のhtml作成
    '   返り値 :html
    '   引数   :
    '   　　　 :tabCount         - (IN/OUT) タブ数
    '   機能説明:
    '   備考   : 2017 ルビに姓名を含めない
    Protected Function makeRubiHtml(ByRef tabCount As Integer, Optional ByVal bReadOnly As Boolean = False) As String
        ' Draws the rubi inputs. With iModeOfRubi 1 it draws Rubi1 to RubiN, where N is the
        ' RubiMax setting; otherwise it draws sRubiSei and sRubiMei with maxlength 20. These names
        ' are the fields that makeEditJS_Rubi and makeRubiJs check.
        Dim iRubiMode As Integer = Integer.Parse(dcOGM("iModeOfRubi"))


        Dim sbRubi As New System.Text.StringBuilder
        ' Locked rubi inputs get the same readonly styling as other locked items.
        Dim strReadOnly As String = IIf(bReadOnly, " readonly tabindex=""-1"" style=border:none;background-color:transparent;", "")

        'ルビ文字数制御
        Dim strMonoRubiMaxLength As String = "6" 'これまでの処理を踏襲
        ' An empty MonoRubiMaxLength setting keeps the length at "6".
        If clsSettingXML._dcXMLValue(ConfigKeys.MonoRubiMaxLength) <> "" Then strMonoRubiMaxLength = clsSettingXML._dcXMLValue(ConfigKeys.MonoRubiMaxLength)

        Select Case iRubiMode
            Case 1

                Dim iRubiMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RubiMax))

                sbRubi.AppendLine((clsCommon.gTab(tabCount) & "<div id=""rubi-bar"">"))
                tabCount += 1
                ' Example: RubiMax "4" gives Rubi1 to Rubi4, each with the same maxlength.
                For iCount As Integer = 1 To iRubiMax
                    sbRubi.AppendLine((clsCommon.gTab(tabCount) _
                                & "<input class=""form-control rubi-input"" type=""text"" maxlength=""" & strMonoRubiMaxLength & """ name=""Rubi" & iCount.ToString & """ size=""3"" " & strReadOnly & "/>"))

                Next
                tabCount -= 1
                sbRubi.AppendLine(clsCommon.gTab(tabCount) & "</div>")

                sbRubi.AppendLine(clsCommon.gTab(tabCount) & "<span class=""form_caption"">%MakeInputForm_Msg_label003%</span>")

            Case Else

                '拡張の場合
                sbRubi.AppendLine((clsCommon.gTab(tabCount) & "<div id=""rubi-bar"">"))

                tabCount += 1
                ' The two inputs share one line, separated by a full-width space.
                sbRubi.AppendLine((clsCommon.gTab(tabCount) & "<input class=""form-control notmono-rubi-input"" type=""text"" name=""sRubiSei"" SIZE=""25"" MAXLENGTH=""20"" " & strReadOnly & ">　" _
                                & "<input class=""form-control notmono-rubi-input"" type=""text"" name=""sRubiMei"" SIZE=""25"" MAXLENGTH=""20"" " & strReadOnly & ">"))
                tabCount -= 1
                sbRubi.AppendLine((clsCommon.gTab(tabCount) & "</div>"))

                sbRubi.AppendLine((clsCommon.gTab(tabCount) & "<span class=""form_caption"">%MakeInputForm_Msg_label003%</span>"))

        End Select

        Return sbRubi.ToString
    End Function

    '#######################################################################
    '   機能   :ルビの入力チェック作成
    '   機能説明:
    '   備考   : 2017 ルビに姓名を含めない
    Protected Function makeRubiJs() As String
        ' Builds submit-time script that alerts and returns false when any rubi field contains a
        ' comma. Example: "a,b" splits into 2 parts, which is not 1, so it fails; "ab" passes. The
        ' fields follow the same mode rule as makeRubiHtml.
        Dim iRubiMode As Integer = Integer.Parse(dcOGM("iModeOfRubi"))
        Dim sbRubiJS As New System.Text.StringBuilder

        Select Case iRubiMode
            Case 1

                Dim iRubiMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RubiMax))

                For iCount As Integer = 1 To iRubiMax
                    ' One block is written per rubi input, so each field is checked on its own.
                    sbRubiJS.AppendLine("if(document.frm.Rubi" & iCount.ToString & ".value.split("","").length != 1){")
                    sbRubiJS.AppendLine("alert(""%MakeInputForm_Msg_RubiNoComma%"");")
                    sbRubiJS.AppendLine("return false;")
                    sbRubiJS.AppendLine("}")
                Next

            Case Else
                '拡張の場合
                sbRubiJS.AppendLine("if(document.frm.sRubiSei.value.split("","").length != 1){")
                sbRubiJS.AppendLine("alert(""%MakeInputForm_Msg_RubiNoComma%"");")
                sbRubiJS.AppendLine("return false;")
                sbRubiJS.AppendLine("}")

                sbRubiJS.AppendLine("if(document.frm.sRubiMei.value.split("","").length != 1){")
                sbRubiJS.AppendLine("alert(""%MakeInputForm_Msg_RubiNoComma%"");")
                sbRubiJS.AppendLine("return false;")
                sbRubiJS.AppendLine("}")
        End Select

        Return sbRubiJS.ToString
    End Function

    '#######################################################################
    '   機能   :外字項目のhtml作成
    '   返り値 :html
    '   引数   :
    '   　　　 :tabCount         - (IN) タブ数
    '   機能説明:
    '   備考   :
    Protected Function makeGaijiHTML(ByVal tabCount As Integer, Optional ByVal bReadOnly As Boolean = False) As String

        ' Draws the gaiji block: hidden fields, GaijiMax image slots and a hidden box with an
        ' iframe. Editable blocks wrap each image in a GaijiSelect link and add a search button;
        ' locked blocks have neither. tabCount is ByVal.
        Dim sbGaiji As New System.Text.StringBuilder
        ' These hidden fields exist in both modes, so the page script can always read them.
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<INPUT type=""hidden"" name=""G_FieldNo"">")
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<INPUT type=""hidden"" name=""G_GaijiNo"">")
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<INPUT type=""hidden"" name=""G_Sei"">")
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<INPUT type=""hidden"" name=""G_Mei"">")
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<INPUT type=""hidden"" name=""sGaiji"">")
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<INPUT type=""hidden"" name=""sGaijiNo"">")

        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<div class=""btn-gaiji"">")
        sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<ul>")
        tabCount += 1
        ' Integer.Parse throws when GaijiMax is empty or not a number.
        Dim iGaijiMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.GaijiMax))
        For iCount As Integer = 1 To iGaijiMax

            ' Slot n shows the image from the %IMAGE_GAIJI<n>% placeholder and keeps its value in
            ' the hidden field gaiji<n>.
            sbGaiji.AppendLine(clsCommon.gTab(tabCount) _
                                & "<li>" _
                                & IIf(bReadOnly, "", "<a href=""JavaScript:GaijiSelect('" & iCount.ToString & "');""> ") _
                                & "<img name=""imgGaiji" & iCount.ToString & """ id=""imgGaiji" & iCount.ToString & """ src=""%IMAGE_GAIJI" & iCount.ToString & "%"" >" _
                                & IIf(bReadOnly, "", "</a>") _
                                & "<input type=""hidden"" name=""gaiji" & iCount.ToString & """ >" _
                                & "</li>")
        Next

        tabCount -= 1
        sbGaiji.AppendLine((clsCommon.gTab(tabCount) & "</ul>"))

        If Not bReadOnly Then
            tabCount += 1
            sbGaiji.AppendLine(clsCommon.gTab(tabCount) & "<input class=""btn btn-sm btn-sub"" type=""button"" name=""btnAllSel"" value=""%MakeInputForm_str_GaijiSearch%"" onclick=""GaijiSearch(0);"">")
            tabCount -= 1
        End If

        sbGaiji.AppendLine((clsCommon.gTab(tabCount) & "</div>"))
        ' The count display and help text are written without indentation.
        sbGaiji.AppendLine("<div>%GAIJI_COUNT_DISPLAY%</div>")
        sbGaiji.AppendLine("<span class=""help-block"">%MakeInputForm_Msg_label004%</span>")
        ' The gaiji_box stays hidden until the page script shows it; the iframe named "view" is
        ' where the picker loads.
        sbGaiji.AppendLine("<div id=""gaiji_box"" style=""display: none;"">")
        sbGaiji.AppendLine(vbTab & "<iframe frameborder=""1"" scrolling=""yes"" name=""view"" src="""" ></></iframe>")
        sbGaiji.AppendLine(vbTab & "<!-- <ifram frameborder=""1"" scrolling=""yes"" name=""view"" src=""blank.htm""></iframe> -->")
        sbGaiji.AppendLine(vbTab & "<div class=""zero"">")
        sbGaiji.AppendLine(vbTab & vbTab & "<input type=""text"" maxlength=""0"" size=""1"" name=""txMoveTo"" style=""border: 0pt none ; font-size: 1pt;"" gtbfieldid=""181""/>")
        sbGaiji.AppendLine(vbTab & "</div>")
        sbGaiji.AppendLine("</div><!--/id=""gaiji_box""-->")
        ' The close link calls gaiji_close and is hidden at first.
        sbGaiji.AppendLine("<div id=""btn-close"" style=""display:none"">")
        sbGaiji.AppendLine(vbTab & "<a href=""JavaScript:gaiji_close();"">" & "X CLOSE" & "</a>")
        sbGaiji.AppendLine("</div>" & vbTab)

        Return sbGaiji.ToString
    End Function
    '#######################################################################
    '   機能   :住所マスター検索リンク作成
    '   返り値 :住所マスター検索リンクの置換文字列（該当なしは空文字）
    '   引数   :column - (IN)項目名
    '        　注意点：アドレス相当の項目は統一させること！！！
    '        　　　　：viewAddFlg()が作っている部分を参照
    '   機能説明:
    '   備考   :
    Protected Function makeAddMasterHTML(ByVal column As String) As String
        ' Maps an address-related column to block 1, 2 or 3 and returns that block's
        ' %ADDRESSMASTER<n>% placeholder the first time the block appears on a page. Other columns
        ' get an empty string. Example: sYubin1 then sAddressA1 gives %ADDRESSMASTER1% and then
        ' "".
        Dim addMasterHTML As String = ""
        Dim addressID As Integer = 0
        ' Only the exact names listed belong to a block; for example, sTelA4 gets no link.
        Select Case column
            Case "sAddressNm1", "sYubin1", "sAddressA1", "sAddressB1", "sAddressC1", "sTelA1", "sTelB1", "sFax1", "sTelFaxD1", "sTelFaxE1", "sTelFaxF1"
                addressID = 1
            Case "sAddressNm2", "sYubin2", "sAddressA2", "sAddressB2", "sAddressC2", "sTelA2", "sTelB2", "sFax2", "sTelFaxD2", "sTelFaxE2", "sTelFaxF2"
                addressID = 2
            Case "sAddressNm3", "sYubin3", "sAddressA3", "sAddressB3", "sAddressC3", "sTelA3", "sTelB3", "sFax3", "sTelFaxD3", "sTelFaxE3", "sTelFaxF3"
                addressID = 3
            Case Else
        End Select

        If addressID > 0 Then
            ' viewAddFlg is indexed from zero, so block n uses index n - 1. The flag is reset for
            ' each page in makeInputForm.
            If viewAddFlg(addressID - 1) Then
                '重複の場合はパス
                viewAddFlg(addressID - 1) = False
                addMasterHTML = "%ADDRESSMASTER" + addressID.ToString + "%"
            End If
        End If
        Return addMasterHTML
    End Function
End Class
