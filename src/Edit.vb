' Generates the edit form's dropdown markup from the PTM table, part image folders and an address
' master table, and maps posted browser values back into an MSD DataRow. Each list builder reads
' the current MSD row to decide which option is SELECTED. getPatternBunruiListStr and
' setHiddenMSDPK also push text into page placeholders through setReplace_Value, not only through
' their return value. getBrowserDataMSDValue needs dcMSDKey filled beforehand, and
' getPartsSentakuListStr needs cSelPrtPermission and dcmsdADM loaded when the part permission
' setting is on. Rubi and gaiji handling both split numbered positions across surname and given
' name by their text-element counts.
Imports System.IO
Imports System.Drawing
Imports TKMP.Utils
Imports System.Text
Imports System.Web
Imports System.Data.SqlClient
Imports BizCardWEB.Common

Partial Public Class Edit
    Inherits Master_PageBase

    ''' <summary>モード11時に使用する配列</summary>
    Protected dcmsdADM As Dictionary(Of String, String)
    ''' <summary>
    ''' Values in this dictionary take precedence over the posted browser value for the same MSD
    ''' column in getBrowserDataMSDValue.
    ''' </summary>
    Protected dcMSDKey As Dictionary(Of String, String)
    ''' <summary>SPCで利用するパーツの指定</summary>
    Protected cSelPrtPermission As clsDataTable

    ''' <summary>
    ''' パターン情報を取得する
    ''' </summary>
    Protected Function getPatternListStr(ByVal rowMSD As DataRow) As String

        Dim sb As New StringBuilder
        Dim dbPTM As New clsDataTable(tableNameList.PTM, DBConnection)
        Dim list As Generic.Dictionary(Of String, String)
        Dim where_ptn As String
        Dim order_by_ptn As String

        list = New Generic.Dictionary(Of String, String)
        list.Add(PTM.iSide, rowMSD(MSD.lPrintSide))
        list.Add(PTM.sOrgaID, rowMSD(MSD.sOrgaID))
        ' Patterns are listed by lSort, and lID breaks ties so the order is stable.
        order_by_ptn = PTM.lSort & " , " & PTM.lID
        where_ptn = dbPTM.createWhere(list)

        '互換パターンに対応するパターンマスターの検索(S)
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
            ' Only the back side (lPrintSide "1") is narrowed by compatibility; front-side lists
            ' always show every pattern of the organisation and side.
            If rowMSD(MSD.lPrintSide) = "1" Then
                Select Case _dc_loginOGM(OGM.iGaikinFlg)
                    Case "1", "2"
                        'MSDの情報を取り込んでいるので、sProcessing,sState,lAddDataIDでのチェックは行わない。
                        '修正済みかどうかの判断は、その他の情報で行う
                        Dim dbwhere_value As New Dictionary(Of String, String)
                        ' These four keys plus lPrintSide "0" locate the front-side MSD row of the
                        ' same card, whose pattern decides which back patterns are compatible.
                        dbwhere_value.Add(MSD.sOrgaID, rowMSD(MSD.sOrgaID))
                        dbwhere_value.Add(MSD.sSyainNo, rowMSD(MSD.sSyainNo))
                        dbwhere_value.Add(MSD.sMeishiNo, rowMSD(MSD.sMeishiNo))
                        dbwhere_value.Add(MSD.lKigawari, rowMSD(MSD.lKigawari))

                        dbwhere_value.Add(MSD.lPrintSide, "0")
                        Dim dbMSDomte As New clsMSDTable("", DBConnection)
                        Dim dbPtmomte As New clsDataTable(tableNameList.PTM, DBConnection)
                        dbMSDomte.DBSelect(dbMSDomte.createWhere(dbwhere_value))
                        Dim rowmsdomote As Dictionary(Of String, String) = dbMSDomte.getRow2dc
                        Dim dbwherePTMomote As New Dictionary(Of String, String)
                        dbwherePTMomote.Add(PTM.sOrgaID, rowMSD(MSD.sOrgaID))
                        ' The front row's lPatternID is used to read the front pattern's
                        ' lPatternMDRT value.
                        dbwherePTMomote.Add(PTM.lID, rowmsdomote(MSD.lPatternID))
                        dbwherePTMomote.Add(PTM.iSide, "0")
                        'lMDRT情報の取得
                        dbPtmomte.DBSelect(dbPtmomte.createWhere(dbwherePTMomote))
                        Dim rowPTMomote As Dictionary(Of String, String) = dbPtmomte.getRow2dc

                        ' With flag "1", back patterns whose lPatternMDRT matches the front or
                        ' equals 2 are allowed, e.g. front 1 gives "lPatternMDRT=1 or
                        ' lPatternMDRT= 2"; when the front itself is 2 no restriction is added.
                        ' With flag "2" only an exact match is kept.
                        If _dc_loginOGM(OGM.iGaikinFlg) = "1" Then
                            'lMDRT=2の時はすべて表示（削除フラグを参照するため）
                            If rowPTMomote(PTM.lPatternMDRT) <> "2" Then
                                where_ptn = where_ptn & " AND (" & PTM.lPatternMDRT & "=" & rowPTMomote(PTM.lPatternMDRT) & " or " & PTM.lPatternMDRT & "= 2 )"
                            End If
                        Else
                            where_ptn = where_ptn & " AND " & PTM.lPatternMDRT & "=" & rowPTMomote(PTM.lPatternMDRT)
                        End If
                    Case Else
                End Select
            End If
        End If
        '互換パターンに対応するパターンマスターの検索(E)

        dbPTM.DBSelect(where_ptn, order_by_ptn)

        ' An empty pattern list is treated as an error and sends the error page with message 006.
        If dbPTM.TableValue.Rows.Count = 0 Then
            Me.Edit_SendErrPage("%Edit_Msg_Error006%", 2)
        End If

        Dim sPatternBunrui As String = ""

        For Each row_ptn As DataRow In dbPTM.TableValue.Rows
            sb.Append(clsCommon.gTab(8) & "<OPTION ")
            ' While building the full list, the category (sPtnBunrui) of the currently selected
            ' pattern is remembered so the list can be narrowed afterwards.
            If row_ptn.Item(PTM.lID).Equals(rowMSD(MSD.lPatternID)) Then
                sb.Append("SELECTED ")
                If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
                    If _dc_loginOGM(OGM.lPtnBunrui).Equals("1") Then
                        sPatternBunrui = row_ptn.Item(PTM.sPtnBunrui)
                    End If
                End If
            End If
            sb.AppendLine("VALUE=""" & row_ptn.Item(PTM.lID) & """ >" & HttpUtility.HtmlEncode(row_ptn.Item(PTM.T)) & "</OPTION>")
        Next

        If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
            If (_dc_loginOGM(OGM.lPtnBunrui).Equals("1")) Then
                If sPatternBunrui <> "" Then
                    ' When category filtering is enabled and the selected pattern has a category,
                    ' the full list is discarded and rebuilt with only the patterns sharing that
                    ' category; otherwise the full list from the first loop is returned.
                    sb.Clear()
                    For Each row_ptn As DataRow In dbPTM.TableValue.Rows
                        If sPatternBunrui = row_ptn.Item(PTM.sPtnBunrui) Then
                            sb.Append(clsCommon.gTab(8) & "<OPTION ")
                            If row_ptn.Item(PTM.lID).Equals(rowMSD(MSD.lPatternID)) Then
                                sb.Append("SELECTED ")
                            End If
                            sb.AppendLine("VALUE=""" & row_ptn.Item(PTM.lID) & """ >" & HttpUtility.HtmlEncode(row_ptn.Item(PTM.T)) & "</OPTION>")
                        End If
                    Next
                End If
            End If
        End If

        ' The result is a run of indented OPTION tags whose display text is HTML-encoded.
        Return sb.ToString

    End Function ' getPatternListStr

    ''' <summary>
    ''' パターン情報を取得する
    ''' </summary>
    Protected Function getPatternBunruiListStr(ByVal rowMSD As DataRow) As String
        Dim dbPTM As New clsDataTable(tableNameList.PTM, DBConnection)
        Dim list As Generic.Dictionary(Of String, String)
        Dim where_ptn As String
        Dim order_by_ptn As String
        Dim al_Bunrui As New List(Of String)
        list = New Generic.Dictionary(Of String, String)
        list.Add(PTM.sOrgaID, rowMSD(MSD.sOrgaID))

        ' Uses the same organisation, side and ordering as getPatternListStr but without the
        ' compatibility filter.
        list.Add(PTM.iSide, rowMSD(MSD.lPrintSide))
        order_by_ptn = PTM.lSort & " , " & PTM.lID
        where_ptn = dbPTM.createWhere(list)
        dbPTM.DBSelect(where_ptn, order_by_ptn)
        Dim i As Integer = 0
        Dim selectbunrui As String = ""
        Dim rowBunrui As String = ""
        For Each row_ptn As DataRow In dbPTM.TableValue.Rows
            ' Each pattern becomes one JavaScript object literal {pmode, val, txt}; entries after
            ' the first are prefixed with a comma so the caller can wrap the text in an array
            ' literal.
            selectbunrui &= clsCommon.gTab(4) & IIf(i = 0, "", ",") & "{pmode:""" & HttpUtility.JavaScriptStringEncode(row_ptn.Item("sPtnBunrui").ToString) & """, val:""" & HttpUtility.JavaScriptStringEncode(row_ptn.Item("lID").ToString) & """, txt:""" & HttpUtility.JavaScriptStringEncode(row_ptn.Item("T").ToString) & """}" & vbCrLf
            i += 1

            ' Collects the distinct category names; the pattern matching rowMSD's lPatternID marks
            ' which category is preselected.
            If Not al_Bunrui.Contains(row_ptn.Item("sPtnBunrui")) Then
                al_Bunrui.Add(row_ptn.Item("sPtnBunrui"))
            End If
            If rowMSD(MSD.lPatternID) = row_ptn.Item(PTM.lID) Then
                rowBunrui = row_ptn.Item(PTM.sPtnBunrui)
            End If

        Next
        Dim selectoption As String = ""
        ' Categories are sorted alphabetically, independent of the lSort order used for the
        ' patterns.
        al_Bunrui.Sort()
        For Each str As String In al_Bunrui
            selectoption &= "<option value=""" & HttpUtility.HtmlEncode(str) & """" & IIf(str = rowBunrui, " SELECTED", "") & ">" & HttpUtility.HtmlEncode(str) & "</option>" & vbCrLf
        Next
        ' The category options go into the @PATTERNBUNRUI_LIST@ placeholder as a side effect,
        ' while the return value carries only the per-pattern script data.
        setReplace_Value("@PATTERNBUNRUI_LIST@", selectoption)
        Return selectbunrui
    End Function ' getPatternBunruiListStr

    ''' <summary>
    ''' 部品選択を取得する 
    ''' </summary>
    Protected Function getPartsSentakuListStr(ByVal rowMSD As DataRow, ByVal index As Integer) As String

        Dim sb As New StringBuilder
        ' Part images are stored per organisation, pattern and slot, e.g. index 2 for pattern 5
        ' reads base\cgi\Parts\{sOrgaID}\5\2\.
        Dim sbasePath As String = clsCommon.getBaseDirectory() & "cgi\" & "Parts\" & _dc_loginOGM(OGM.sOrgaID) & "\" & rowMSD(MSD.lPatternID) & "\" & index.ToString & "\"
        ' A missing folder means no choices for this slot and yields an empty string rather than
        ' an error.
        If Not Directory.Exists(sbasePath) Then
            Return ""
        End If
        Dim di As DirectoryInfo
        Dim fi As FileInfo
        di = New DirectoryInfo(sbasePath)

        Dim Extension As New List(Of String)
        Dim lstfile As New List(Of String)
        ' IMAGE_EXTENSION is a pipe-separated list, so "png|jpg" searches *.png and then *.jpg in
        ' the top folder only.
        Extension.AddRange(clsSettingXML._dcXMLValue(ConfigKeys.IMAGE_EXTENSION).Split("|"))
        For Each ext As String In Extension

            For Each fi In di.GetFiles("*." & ext, SearchOption.TopDirectoryOnly)


                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSelectPartsPermission).Equals("ON") Then
                    Dim Wheresstr As String = ""
                    Wheresstr = "sOrgaID='" & _dc_loginOGM(OGM.sOrgaID) & "' and sFile='" & fi.Name & "'"
                    ' A file with no permission row for this organisation is open to everyone;
                    ' once any row exists for it, a row with the user's sKyotenCode from dcmsdADM
                    ' is also required.
                    If cSelPrtPermission.TableValue.Select(Wheresstr).Count > 0 Then
                        Wheresstr &= " and sKyotenCode='" & dcmsdADM(ADM.sKyotenCode) & "'"
                        If cSelPrtPermission.TableValue.Select(Wheresstr).Count > 0 Then
                            lstfile.Add(fi.Name)
                        End If

                    Else
                        lstfile.Add(fi.Name)

                    End If
                Else
                    lstfile.Add(fi.Name)
                End If
            Next
        Next

        ' Sorting here makes the option order alphabetical by file name, regardless of extension
        ' search order.
        lstfile.Sort()

        For Each fname As String In lstfile
            sb.Append(clsCommon.gTab(8) & "<OPTION ")
            ' The stored choice for this slot lives in column sPartsSentaku plus the index, e.g.
            ' sPartsSentaku2, and must equal the file name exactly to be SELECTED.
            If rowMSD("sPartsSentaku" & index.ToString).Equals(fname) Then
                sb.Append("SELECTED ")
            End If
            sb.AppendLine("VALUE=" & """" & HttpUtility.HtmlEncode(fname) & """ >" & HttpUtility.HtmlEncode(fname) & "</OPTION>")
        Next

        Return sb.ToString

    End Function ' getPartsSentakuListStr

    ''' <summary>
    ''' 住所マスタの選択リストを取得する
    ''' </summary>
    ''' <param name="rowMSD">MSDの行</param>
    ''' <param name="index">TBLの番号</param>
    Protected Function getAddressMasterListStr(ByVal rowMSD As DataRow, ByVal index As Integer, ByVal dbAddMaster As DataTable, visibleFlg As Boolean) As String
        Dim sb As New StringBuilder

        ' 住所マスタを抽出
        Dim tmp As String = tblAddMaster.lType & " = '" & index.ToString & "' AND " & tblAddMaster.lPrintSide & "=" & rowMSD(tblAddMaster.lPrintSide)
        ' Rows are filtered to this address slot (lType equals index) and the MSD row's print
        ' side, then ordered by lSort.
        Dim rowADM As DataRow() = dbAddMaster.Select(tmp, tblAddMaster.lSort)
        ' TAB数の初期設定
        Dim TAB As Integer = 7

        ' With no matching rows nothing is emitted, so the caller receives an empty string and no
        ' form-group markup.
        If rowADM.Length > 0 Then

            ' 表示制御タグ <div class="form-group enabled">
            sb.AppendLine(clsCommon.gTab(TAB) & "<div class=""form-group" & IIf(visibleFlg, " enabled", " disabled") & """ >")
            TAB += 1

            ' ラベル <label class="col-md-3 control-label" for="radius">表示</label>
            sb.AppendLine(clsCommon.gTab(TAB) & "<label class=""col-md-3 control-label"" for=""radius"">%Edit_SelectAddress%</label>")
            sb.AppendLine(clsCommon.gTab(TAB) & "<div class=""col-md-9"">")
            TAB += 1

            ' セレクト開始 
            ' <select name="selAddMaster1" class="form-control" onChange="OnChangeAddMaster1();" >
            sb.AppendLine(clsCommon.gTab(TAB) & "<select name=""selAddMaster" & index.ToString & """ class=""form-control"" onChange=""OnChangeAddMaster" & index.ToString & "();"" >")
            TAB += 1

            ' TAB tracks indentation depth and is increased after each opening tag and decreased
            ' before each closing tag so the generated HTML nests visually.
            sb.AppendLine(clsCommon.gTab(TAB) & "")

            ' 何も選択されていない状態
            sb.Append(clsCommon.gTab(TAB) & "<OPTION VALUE="""" />")

            ' Each option's value is the sOfficeID and its text the sOfficeName, both
            ' HTML-encoded; the blank option above lets the user leave the slot unselected.
            For Each row As DataRow In rowADM
                sb.Append(clsCommon.gTab(TAB) & "<OPTION ")
                sb.AppendLine("VALUE=""" & HttpUtility.HtmlEncode(row.Item(tblAddMaster.sOfficeID)) & """ >" & HttpUtility.HtmlEncode(row.Item(tblAddMaster.sOfficeName)) & "</OPTION>")
            Next

            TAB = TAB - 1
            ' セレクト終了
            sb.AppendLine(clsCommon.gTab(TAB) & "</select>")
            ' The free-text filter box is added only when FilterEditDdl is ON and
            ' FilterEditDdlSentakuOnly is not ON.
            If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdlSentakuOnly).Equals("ON") Then
                Else
                    sb.AppendLine(clsCommon.gTab(TAB) & "<input type=""text""  class=""form-control"" style=""width:125px"" id=""txt_selAddMaster" & index.ToString & """>")
                End If
            End If
            sb.AppendLine(clsCommon.gTab(TAB) & "</div>")
            TAB = TAB - 1
            ' 表示制御タグ <div class="form-group enabled">
            sb.AppendLine(clsCommon.gTab(TAB) & "</div>")
            TAB = TAB - 1
        End If

        Return sb.ToString
    End Function ' getAddressMasterListStr

#Region "機能ロジック"

    ''' <summary>
    ''' tblAddMaster.sAddressNm ～ tblAddMaster.sTelFaxF までのカラム名かを検査し、合致すればカラムの番号を返す
    ''' </summary>
    ''' <param name="columnStr">カラム</param>
    ''' <returns>合致した場合はカラムの番号，それ以外は 0</returns>
    Protected Function checkAddressColumn(ByVal columnStr As String) As Integer
        ' Returns 0 when no listed prefix matches or the remainder is not an integer.
        Dim rtn As Int32 = 0
        Dim columnStrList As New List(Of String)
        '1件目のカラムから順に検査
        columnStrList.AddRange(New String() {"sAddressNm", "sYubin", "sAddressA", "sAddressB", "sAddressC", "sTelA", "sTelB", "sFax", "sTelFaxD", "sTelFaxE", "sTelFaxF"})

        For Each column As String In columnStrList
            ' Only a match at position 0 counts, so "sTelA3" yields 3 while "xsTelA3" yields 0;
            ' "sAddressNm" alone has no number, the parse fails and 0 is kept.
            If columnStr.IndexOf(column) = 0 Then
                Try
                    ' The loop does not stop at the first match, so a later prefix whose remainder
                    ' parses would overwrite an earlier result.
                    rtn = Integer.Parse(columnStr.Replace(column, ""))
                Catch ex As Exception

                End Try
            End If
        Next
        Return rtn
    End Function ' checkAddressColumn


    ''' <summary>
    ''' ブラウザデータからMSDにセットするデータの整形
    ''' </summary>
    Protected Sub getBrowserDataMSDValue(ByRef dbMSD As clsMSDTable, ByRef rowMSD As DataRow)

        ' Only posted keys that are real MSD columns are copied into the row; the rest are ignored
        ' except combo_ keys.
        Dim columns As Generic.List(Of String) = dbMSD.GetColumns

        Dim quotations As New List(Of String)
        ' Both the pattern ID and lPAPR_MODE must be numeric before any data is written.
        If Not IsNumeric(Me(MSD.lPatternID)) Or Not IsNumeric(Me("lPAPR_MODE")) Then
            clsLog.Debug("パターンIDが数値でない [" & Me(MSD.lPatternID) & "]")
            Edit_SendErrPage("%Common_Msg_Err011%", 1)
        End If
        ' 複数選択のチェック 
        For Each bkey As String In browserData.Keys
            If columns.Contains(bkey) Then

                If dcMSDKey.Keys.Contains(bkey) Then
                    rowMSD.Item(bkey) = dcMSDKey(bkey)
                Else
                    ' Control characters are stripped from posted values before they are stored.
                    rowMSD.Item(bkey) = clsCommon.RemoveCharControl(Me(bkey))
                End If

                ' Number adjustment runs only when EditForm_AutoAdjustNumber has a non-empty
                ' setting.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditForm_AutoAdjustNumber) <> "" Then
                    AutoAdjustNumber(bkey, rowMSD.Item(bkey))
                End If

            End If
            ' Combo inputs are recorded even if they are not MSD columns, e.g. combo_A=x and
            ' combo_B=y produce sQuotation "A:x,B:y".
            If bkey.Contains("combo_") Then
                quotations.Add(bkey & ":" & Me(bkey))
            End If
        Next
        rowMSD(MSD.sQuotation) = String.Join(",", quotations.ToArray).Replace("combo_", "")

        Dim lCountSei As Integer = 0
        Dim lCountMei As Integer = 0
        If Not IsDBNull(rowMSD.Item(MSD.sNameSei)) And Not IsDBNull(rowMSD.Item(MSD.sNameMei)) Then

            ' StringInfo counts text elements, so a surrogate pair or base character with
            ' combining mark counts as one position, matching how Rubi and gaiji inputs are
            ' numbered.
            lCountSei = New System.Globalization.StringInfo(rowMSD.Item(MSD.sNameSei)).LengthInTextElements
            lCountMei = New System.Globalization.StringInfo(rowMSD.Item(MSD.sNameMei)).LengthInTextElements
            'ルビモードの調整
            If Not (Me("Edit_Mode").Equals("0") Or Me("Edit_Mode").Equals("14")) Then

                'ルビモードの調整
                Dim rubiMode As String = _dc_loginOGM(OGM.iModeOfRubi)
                Dim rubiSeiNew As String = ""
                Dim rubiMeiNew As String = ""

                clsLog.Debug("rubiMode : " & rubiMode)

                ' Rubi handling is skipped entirely for Edit_Mode 0 and 14, leaving the values
                ' copied in the column loop above.
                Select Case rubiMode
                    Case 3, 0
                        ''全角ルビ従来処理
                        rowMSD.Item(MSD.sRubiSei) = Me(MSD.sRubiSei)
                        rowMSD.Item(MSD.sRubiMei) = Me(MSD.sRubiMei)

                    Case 1
                        ' 一文字づつの処理
                        Dim max_rubi As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RubiMax))

                        Dim rubiSeilist As New List(Of String)
                        Dim rubiMeilist As New List(Of String)
                        ' Rubi inputs are numbered across both names: with surname length 2, given
                        ' name 2 and RubiMax 10, Rubi1–2 go to the surname, Rubi3–4 to the given
                        ' name and Rubi5–10 are ignored.
                        For i As Integer = 1 To max_rubi

                            If i <= lCountSei Then
                                rubiSeilist.Add(Me("Rubi" & i))
                            Else
                                If (i - lCountSei) <= lCountMei Then
                                    rubiMeilist.Add(Me("Rubi" & i))
                                End If

                            End If

                        Next

                        Dim rubiSeimax = dbMSD.TableValue.Columns(MSD.sRubiSei).MaxLength
                        Dim rubiMeimax = dbMSD.TableValue.Columns(MSD.sRubiMei).MaxLength

                        ' Per-character readings are stored as "@\" followed by comma-joined
                        ' values, e.g. "@\a,b"; an empty list stores "".
                        Dim rubisei = IIf(rubiSeilist.Count > 0, "@\" & String.Join(",", rubiSeilist.ToArray), "")
                        Dim rubimei = IIf(rubiMeilist.Count > 0, "@\" & String.Join(",", rubiMeilist.ToArray), "")

                        ' The composed string is checked against the DataTable column's MaxLength,
                        ' and an oversize reading sends the error page.
                        If rubisei.Length > rubiSeimax Then
                            clsLog.Debug("ルビ姓の文字列長がＤＢサイズ(sRubiSei)より大きい " & "sRubiSei=" & rubisei)
                            Edit_SendErrPage("%Edit_Msg_Error009%", 1)
                        End If
                        If rubimei.Length > rubiMeimax Then
                            clsLog.Debug("ルビ名の文字列長がＤＢサイズ(sRubiMei)より大きい " & "sRubiMei=" & rubimei)
                            Edit_SendErrPage("%Edit_Msg_Error010%", 1)
                        End If
                        rowMSD.Item(MSD.sRubiSei) = rubisei
                        rowMSD.Item(MSD.sRubiMei) = rubimei

                    Case Else
                        Dim rubiSeiFmt As String = Me(MSD.sRubiSei)
                        Dim rubiMeiFmt As String = Me(MSD.sRubiMei)
                        ' Other modes reformat the posted readings through
                        ' clsCommon.formatRubiString, which receives the mode, the current row as
                        ' a dictionary and the OGM iSizeOfRubi value.
                        clsCommon.formatRubiString(rubiMode, rubiSeiFmt, rubiMeiFmt, dbMSD.getRow2dc(rowMSD), Integer.Parse(_dc_loginOGM(OGM.iSizeOfRubi)))
                        rowMSD.Item(MSD.sRubiSei) = rubiSeiFmt
                        rowMSD.Item(MSD.sRubiMei) = rubiMeiFmt
                End Select

            End If
        End If

        ''Gaijiに保存する件数の算出
        Dim lGaijiCnt As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.GaijiMax))
        ' The loop bound is the larger of the GaijiMax setting and the total name length, so every
        ' name character can carry a gaiji entry.
        If (lCountSei + lCountMei) > lGaijiCnt Then
            lGaijiCnt = lCountSei + lCountMei
        End If

        Dim i2 As Integer = 1
        Dim ls_sGaiji As New List(Of String)
        ' sGaiji holds pipe-separated entries of the form "column,position,value", e.g.
        ' "sNameSei,1,X|sNameMei,2,Y".
        ls_sGaiji.AddRange(rowMSD.Item(MSD.sGaiji).ToString.Split("|"))
        Dim ls_sGaijibase As List(Of String) = ls_sGaiji
        For i2 = 1 To lGaijiCnt
            Dim Gaijitemp As String = ""
            ' In Edit_Mode 0 and 14 an empty gaiji input leaves existing entries untouched; in
            ' other modes an empty input removes the entry for that position.
            If Not (Me("gaiji" & i2.ToString).Equals("") And (Me("Edit_Mode").Equals("0") Or Me("Edit_Mode").Equals("14"))) Then
                'gaijiの値がない場合以外
                clsLog.Debug("gaiji" & i2.ToString & "を設定する")
                Dim Gaijikey As String = String.Empty
                Dim isAddline As Boolean = True

                ' Positions past the surname length map to the given name, e.g. surname length 2
                ' makes gaiji3 the key "sNameMei,1".
                If i2 <= lCountSei Then
                    Gaijitemp = Gaijitemp & "sNameSei," & i2.ToString & "," & Me("gaiji" & i2.ToString)
                    Gaijikey = "sNameSei," & i2.ToString

                ElseIf (i2 - lCountSei) <= lCountMei Then
                    Gaijitemp = Gaijitemp & "sNameMei," & (i2 - lCountSei).ToString & "," & Me("gaiji" & i2.ToString)
                    Gaijikey = "sNameMei," & (i2 - lCountSei).ToString
                Else
                    ' Once the position is beyond both names, later positions are not processed.
                    Exit For
                End If
                Dim idx As Integer = 0

                clsLog.Debug("この文字列が含まれていれば削除：" & Gaijikey)
                ' Iterating over a copy lets the loop remove items from ls_sGaiji; idx is advanced
                ' only when an item stays, so it keeps pointing at the right element after a
                ' removal.
                For Each itemgaiji As String In New List(Of String)(ls_sGaiji)
                    clsLog.Debug("比較対象 : " & itemgaiji)
                    ' Blank entries, which appear when the stored string is empty, are treated
                    ' like a match and are filled or removed along with the entry for this key.
                    If itemgaiji.StartsWith(Gaijikey & ",") Or itemgaiji.Equals("") Then
                        If Not Me("gaiji" & i2.ToString).Equals("") Then
                            ls_sGaiji.Item(idx) = Gaijitemp
                            isAddline = False
                            idx += 1
                        Else
                            ls_sGaiji.RemoveAt(idx)
                        End If
                    Else
                        idx += 1
                    End If
                Next
                ' A new entry is appended only when nothing was replaced in place, so each
                ' position yields at most one added line per pass.
                If Not Me("gaiji" & i2.ToString).Equals("") And isAddline Then
                    ls_sGaiji.Add(Gaijitemp)
                End If
            End If

        Next
        ' The edited entries are rejoined with "|" into the same format that was split above.
        rowMSD.Item(MSD.sGaiji) = String.Join("|", ls_sGaiji.ToArray)

        ' When the OGM iJidori setting is 1 and the posted sJidori is blank, the column is
        ' explicitly set to an empty string.
        If _dc_loginOGM(OGM.iJidori) = 1 Then
            If Me(MSD.sJidori) = "" Then
                rowMSD(MSD.sJidori) = ""
            End If
        End If

        ''順序管理ステータス
        If IsDBNull(rowMSD.Item(MSD.lOrderStatus)) Then
            ' A NULL lOrderStatus is stored as an empty string.
            rowMSD.Item(MSD.lOrderStatus) = ""
        End If

    End Sub ' getBrowserDataMSDValue

    ''' <summary>
    ''' HiddenにMSDPKを設定するタグを生成
    ''' </summary>
    Protected Sub setHiddenMSDPK(ByVal dbMSD As clsMSDTable, ByVal rowMSD As DataRow)

        Dim sb As New StringBuilder
        For Each tkey As String In dbMSD.GetTableKey
            ' Each key value is encrypted by cKey.EncryptString and then URI-escaped, so the page
            ' carries the MSD primary key only in that form; the tags replace the %hidden_MSDKey%
            ' placeholder.
            sb.AppendLine("<input type=""hidden"" name=""" & tkey & """ value=""" & Uri.EscapeUriString(cKey.EncryptString(rowMSD.Item(tkey).ToString, "")) & """ >")
        Next


        ' DelrequestへのPK群を設定するタグに置き換え
        Me.setReplace_Value("%hidden_MSDKey%", sb.ToString)

    End Sub ' setHiddenMSDPK 

#End Region ' "機能ロジック"

End Class
