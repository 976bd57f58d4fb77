' Builds the first-display HTML of the card edit form for one card record, filling the page's
' replacement placeholders through setReplace_Value. It syncs the record into the page's shared
' state and renders the preview. It picks a template file from the login permissions and settings.
' It then walks the editable columns from the MakeInputForm table to emit JavaScript default and
' check values and enable or disable markers for each placeholder. Later steps fill the pattern,
' parts, address-master, side-switch and optional-feature placeholders. Several later steps depend
' on values built earlier, such as saToView, aAddrLine, dbMuke and dcMSDKey.
Imports BizCardWEB.clsEnum
Imports System.Text
Imports System.Web
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic

Partial Public Class Edit
    Inherits Master_PageBase

    ''' <summary>
    ''' Besides its arguments, this reads page fields that must already be filled before the call:
    ''' dcMSDKey (the record key), dbPTM and dcPTM (pattern data), dcmsdADM and the login
    ''' dictionaries _dc_loginADM and _dc_loginOGM.
    ''' </summary>
    Protected Sub makeHTML(dbMSD As clsMSDTable, rowMSD As DataRow)
        '===================================================================================================
        '機能：初期表示時の名刺HTML生成
        '引数：dbMSD＝MSDテーブルを保持（操作）するclsMSDTableクラスオブジェクト
        '    ：rowMSD＝編集対象のMSDレコード（DBにある行）
        '戻値：なし
        '機能説明：管理者と一般利用者で編集出来る項目が違うのでそこでの差異を吸収してHTMLを作る
        '===================================================================================================

        '画面引継ぎ等でMSDとOrder_Dataの内容が違っていた場合にcl.HTMLプロパティーを更新する。
        setRowMSD2dcMSD(rowMSD, dbMSD.getRow2dc(Nothing), dbMSD)

        '----------------------------------------------------------------------------------------------------
        '<2018/02/23 桃太郎印字対応>
        '----------------------------------------------------------------------------------------------------
        'エンドユーザー名登録
        Dim dcCodeMaster As New Dictionary(Of String, String)
        Dim strOfficeName As String = String.Empty
        ' setOfficeCode returns the office name for the %OFFICE_CODE% placeholder and also fills
        ' dcCodeMaster, which the office-code preview below receives.
        strOfficeName = setOfficeCode(dbMSD, rowMSD, dcCodeMaster)

        '置換変数「%OFFICE_CODE%」に事業所名称をセット
        setReplace_Value("%OFFICE_CODE%", strOfficeName)
        '----------------------------------------------------------------------------------------------------
        '</2018/02/23>
        '----------------------------------------------------------------------------------------------------
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.ADMNewAddLink).Equals("ON") Then
            ' The office-code-master preview is used only when both the ADMNewAddLink setting is
            ' "ON" and the login organisation's flag is "1"; every other combination uses the
            ' plain preview.
            If _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
                '-----(170704_デザイン登録対応)-----Start
                setPreview_HTML_UseOfficeCodeMaster(dbMSD, rowMSD, dcCodeMaster)
                '-----(170704_デザイン登録対応)-----End
            Else
                setPreview_HTML(dbMSD)
            End If
        Else
            setPreview_HTML(dbMSD)
        End If
        Dim lstLof As New List(Of List(Of String)) '<sp31に追加情報があった場合追加の項目も表示する>
        ' isPatternFileValid also fills lstLof with extra item lists. An empty result ends the
        ' method here, so the template name and every later placeholder are left unset.
        Dim strPatternFileName As String = isPatternFileValid(dbMSD, rowMSD, lstLof)
        If strPatternFileName.Equals("") Then Exit Sub '行き詰まりで戻る


        ' The suffix selects a template variant, because ordinary users and approvers see
        ' different input restrictions. It stays empty for any other competence value or when the
        ' organisation flag is off.
        Dim strIPPANCode As String = "" '<管理者と一般利用者で参照するテンプレートが違うのでファイル名を変える>

        ' Competence "0" maps to "_I" and "1" or "4" map to "_S", each only when the matching OGM
        ' restriction flag is "1". For example, front side "0" with competence "0" and the flag on
        ' gives "Edit_Form_0_I.html".
        Select Case _dc_loginADM(ADM.iCompetence)
            Case "0"
                If _dc_loginOGM(OGM.iInputRestrictIppan).Equals("1") Then
                    strIPPANCode = "_I" '上書き内容が違う様に見える表示をしているが異なる項目に対して同じ値を入力項目とて公開しているため上書き出力のファイルを分離する
                End If
            Case "1", "4"
                If _dc_loginOGM(OGM.iInputRestrictShonin).Equals("1") Then
                    strIPPANCode = "_S" '上書き内容が違う様に見える表示をしているが異なる項目に対して同じ値を入力項目とて公開しているため上書き出力のファイルを分離する

                End If
        End Select
        ' The print side value of the record is part of the file name, so front and back use
        ' separate templates.
        HTMLFileName = "Edit_Form_" & rowMSD(MSD.lPrintSide) & strIPPANCode & ".html"

        ' Holds the double-line or shading script for %Shikaku_DoubleLine_Proc%. It stays empty
        ' unless every condition below holds.
        Dim _doubleLine = ""
        ' 2重枠・網掛け罫線処理
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.DoubleLine).Equals("ON") Then
            ' The double-line template applies only to the front side ("0") and to OGM gaikin flag
            ' values "1" or "2".
            If rowMSD(MSD.lPrintSide) = "0" Then
                Select Case _dc_loginOGM(OGM.iGaikinFlg)
                    Case "1", "2"
                        _doubleLine = clsDratatia.CheckDoubleLinePTMColumn(rowMSD(MSD.sOrgaID), rowMSD(MSD.lPatternID))

                        If _doubleLine <> "" Then
                            ' This replaces the whole name, so any "_I" or "_S" suffix chosen
                            ' above is dropped. Side "0" always gives
                            ' "Edit_Form_0_DoubleLine.html".
                            HTMLFileName = "Edit_Form_" & rowMSD(MSD.lPrintSide) & "_DoubleLine.html"
                        End If

                End Select
            End If
        End If
        setReplace_Value("%Shikaku_DoubleLine_Proc%", _doubleLine)

        ' saToView lists the items the pattern layout (.lof) shows. The extra items from lstLof
        ' are appended, skipping duplicates. This list decides below which inputs are enabled.
        Dim saToView As List(Of String) = clsLofCommon.getLofItemList(PTMFilePath & strPatternFileName & ".lof")
        If lstLof.Count > 0 Then
            For Each sa As List(Of String) In lstLof
                For Each s As String In sa
                    If Not saToView.Contains(s) Then saToView.Add(s)
                Next
            Next
        End If
        '※管理者が編集出来る項目も一般利用者に任せる場合
        'なので管理者でも一般利用者でも編集出来る項目を
        Dim dbMuke As clsDataTable = New clsDataTable(tableNameList.MakeInputForm, DBConnection)
        ' Filter for the organisation's visible (isHidden = "0") form definitions on this print
        ' side; createWhere builds the WHERE clause from these pairs.
        Dim dcWhereMuke As Dictionary(Of String, String) = New Dictionary(Of String, String)
        dcWhereMuke.Add(MakeInputForm.sOrgaID, _dc_loginADM(ADM.sOrgaID))
        dcWhereMuke.Add(MakeInputForm.lPrintSide, rowMSD(MSD.lPrintSide))
        dcWhereMuke.Add(MakeInputForm.isHidden, "0")
        dbMuke.DBSelect(dbMuke.createWhere(dcWhereMuke, False, True, False, False), "", "", Nothing, 0, True)

        ' Integer.Parse throws if the rubi mode stored for the organisation is not numeric.
        Dim iRubiMode = Integer.Parse(_dc_loginOGM(OGM.iModeOfRubi))
        ' saColumns fixes the order in which the loop below visits columns and emits their script
        ' lines.
        Dim saColumns As List(Of String) = clsWebCommon.makeEditColumns(dbMuke.TableValue.Select(), iRubiMode)
        Dim strDFLT As New StringBuilder
        strDFLT.AppendLine("//遷移時初期値代入")
        Dim strCHECK As New StringBuilder
        strCHECK.AppendLine("//DBに現在登録されている値代入")

        ' Reads the record as it is stored now, by key, separately from dbMSD. This lets the page
        ' compare user edits (default_) with the saved values (check_).
        Dim dbMSDCheck As New clsMSDTable("", DBConnection) '<DBに現在登録されている値を取得する>
        dbMSDCheck.DBSelect(dbMSDCheck.createWhere(dcMSDKey, False, True, True, False), "", "", Nothing, 0, True)
        Dim dcMSDCheck As Dictionary(Of String, String) = dbMSDCheck.getRow2dc(Nothing)
        ' When nothing is stored yet, for example for a new record, the in-memory row is used. The
        ' check_ values then equal the defaults.
        If dcMSDCheck.Count <= 0 Then dcMSDCheck = dbMSD.getRow2dc(Nothing)

        Dim saMSD As List(Of String) = dbMSD.GetColumns() '<MSDのみのカラムにしか対応していない？>
        Dim isRubiAdd As Boolean = False '<完全に暫定処理の追加>
        Dim isGaijiAdd As Boolean = False '<完全に暫定処理の追加>

        ' isNameLine makes the name placeholders get set once, by the first column whose name
        ' contains "name".
        Dim isNameLine As Boolean = False '<完全に暫定処理の追加>
        '↓に含まれる項目は生成する住所マスター選択項目から除外する
        Dim aAddrLine(3) As Boolean  '0:なし 1:ADDRLINE1 2:ADDRLINE2 3:ADDRLINE3
        For Each r As DataRow In dbMuke.TableValue.Rows
            ' Rows whose column is an address line and whose independent flag is "1" mark that
            ' line even if the layout does not show it.
            Dim icheckValue As Integer = checkAddressColumn(r("sColumn"))
            If Not icheckValue = 0 Then
                If r(MakeInputForm.iIndependentFlg).Equals("1") Then
                    aAddrLine(icheckValue) = True
                End If
            End If
        Next

        Dim strDatasubmitBeforeset As New StringBuilder
        'メニュー選択の起きた項目をloadedCheckの前に戻す
        For Each s As String In saColumns
            ' Every column whose name contains "rubi" is handled in one pass by setRubiValue.
            ' isRubiAdd keeps the later rubi columns from adding their script again.
            If s.ToLower.Contains("rubi") Then '4カラム以上になった場合第5カラム以降もルビ置換項目が必要になり破綻する（<ルビを分解>要処理)
                If Not isRubiAdd Then
                    Call setRubiValue(dbMSD, rowMSD, dcMSDCheck, strDFLT, strCHECK)
                    ' Rubi input is enabled when either the family-name or given-name rubi item
                    ' appears in the layout.
                    Dim isRubi = (saToView.Contains(MSD.sRubiSei) Or saToView.Contains(MSD.sRubiMei))
                    Dim strDisabled As String = ""
                    If isRubi Then
                        strDisabled = "enabled"
                    Else
                        strDisabled = "disabled"
                        ' With EditForm_ItemDisableNeedCheck set to "1", the rubi check stays even
                        ' when the inputs are disabled. Otherwise the check line in the template
                        ' is turned into a "//" comment so a hidden rubi field cannot block
                        ' submission.
                        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.EditForm_ItemDisableNeedCheck).Equals("1") Then
                            '2017_11_14 「EditForm_ItemDisableNeedCheck」をONにすると
                            'ルビ項目が表示されていないと記載されていても「少なくとも、何ふりがな1、2、3のどれか1つは入力してください」のチェックがかかります。
                        Else
                            '-----(171011_無効で登録出来ない問題)-----Start
                            setReplace_Value("if(LocalCheckVal(checkRubistr)==false)", "//")
                            '-----(171011_無効で登録出来ない問題)-----End
                        End If
                    End If
                    setReplace_Value("%Rubi_disable%", strDisabled)
                End If

                isRubiAdd = True
            Else
                ' Only columns that exist in the MSD table get default_, check_ and disable
                ' handling. Other columns are looked at only for gaiji.
                If saMSD.Contains(s) Then
                    Dim sP As String = ""
                    ' sP stays empty when the stored record has no such column.
                    If dcMSDCheck.Keys.Contains(s) Then sP = dcMSDCheck(s)
                    Dim _isMailCol = False
                    Dim _isCompany = False
                    Dim _isMailRenkeiCol = False
                    ' Looks up this column's form definition; when none exists, all three flags
                    ' stay False and the plain default path is used.
                    If dbMuke.TableValue.Select(MakeInputForm.sColumn & " = '" & s & "'").Count > 0 Then
                        Dim dcMuke As Dictionary(Of String, String) = dbMuke.getRow2dc(dbMuke.TableValue.Select(MakeInputForm.sColumn & " = '" & s & "'")(0))
                        If s.ToLower.Contains("mail") Then
                            ' A mail column counts as split only if its name contains "mail" and
                            ' its item type is domain. TextSelect and SelectText types split for
                            ' any column name.
                            If CDbl(dcMuke(MakeInputForm.genkoType)) = CInt(clsMakeEditInputForm.ItemType.domain) Then
                                _isMailCol = True
                            End If
                        End If
                        If CDbl(dcMuke(MakeInputForm.genkoType)) = CInt(clsMakeEditInputForm.ItemType.TextSelect) Then
                            _isCompany = True
                        End If
                        If CDbl(dcMuke(MakeInputForm.genkoType)) = CInt(clsMakeEditInputForm.ItemType.SelectText) Then
                            _isMailRenkeiCol = True
                        End If
                    End If
                    '-----(170717_選択肢 or テキスト項目 DefaultVal代入)-----Start
                    If _isMailCol Or _isCompany Or _isMailRenkeiCol Then

                        'テーブル取得
                        Dim dbQuotation As clsDataTable = New clsDataTable(tableNameList.QuotationTable, DBConnection)

                        '引数のrowMSDから情報取得
                        Dim dcQuotation As Dictionary(Of String, String) = New Dictionary(Of String, String)
                        ' Quotation rows are the fixed texts for this organisation, side and
                        ' column; createWhere builds the filter from these three pairs.
                        dcQuotation.Add(QuotationTable.sOrgaID, rowMSD(MSD.sOrgaID))
                        dcQuotation.Add(QuotationTable.iSide, rowMSD(MSD.lPrintSide))
                        dcQuotation.Add(QuotationTable.sType, s)

                        'WhereでSELECT
                        dbQuotation.DBSelect(dbQuotation.createWhere(dcQuotation, False, True, True, False), "", "", Nothing, 0, True)

                        Dim selectionStr As String = ""
                        Dim textStr As String = ""

                        ' The first quotation text found inside the current value splits it: the
                        ' text goes to default_ and the rest to default__d. For example, value
                        ' "AB" with sText "B" gives "B" and "A". If no text matches, both stay
                        ' empty.
                        For Each row_Quotation As DataRow In dbQuotation.TableValue.Rows
                            If rowMSD(s).ToString.Contains(row_Quotation(QuotationTable.sText)) Then
                                textStr = row_Quotation(QuotationTable.sText)
                                ' Replace removes every occurrence of the text, not just one.
                                selectionStr = rowMSD(s).ToString.Replace(textStr, "")
                                Exit For
                            End If
                        Next
                        ' The values are escaped before being placed inside double-quoted
                        ' JavaScript strings.
                        strDFLT.AppendLine("var default_" & s & " = """ & clsWebCommon.escapeJavascriptString(textStr) & """;")

                        strDFLT.AppendLine("var default_" & s & "_d = """ & clsWebCommon.escapeJavascriptString(selectionStr) & """;")


                        ' On submit the two inputs are joined back into one value. SelectText
                        ' columns put the text part first and the selection (_d) last; the other
                        ' two kinds put the selection first. The order must match how the value
                        ' was stored, or it will not split the same way on the next edit.
                        If _isMailRenkeiCol Then
                            ' SelectText joins as text input followed by the _d input.
                            strDatasubmitBeforeset.AppendLine("document.frm." & s & ".value = document.frm." & s & ".value + document.frm." & s & "_d.value;")
                        Else
                            ' The other two kinds join as the _d input followed by the text input.
                            strDatasubmitBeforeset.AppendLine("document.frm." & s & ".value = document.frm." & s & "_d.value + document.frm." & s & ".value;")
                        End If



                    Else
                        ' Unsplit columns take their default straight from the edited row, which
                        ' may differ from the stored value held in sP.
                        strDFLT.AppendLine("var default_" & s & " = """ & clsWebCommon.escapeJavascriptString(rowMSD(s)) & """;")
                    End If
                    '-----(170717_選択肢 or テキスト項目 DefaultVal代入)-----End
                    strCHECK.AppendLine("var check_" & s & " = """ & clsWebCommon.escapeJavascriptString(sP) & """;") '<非表示でもフィールドとして必要な項目に対して設定する>

                    ' addrLine is 0 for non-address columns, so marking aAddrLine(0) below has no
                    ' effect on the address selectors.
                    Dim addrLine = 0 '<完全に暫定処理の追加>
                    Dim strDisabled As String = ""
                    Dim isTargetEnable As Boolean = False
                    ' Any column containing "name" is enabled by whether the family or given name
                    ' is in the layout, not by its own presence. Once isNameLine is set, later
                    ' name columns stay False here and are treated as disabled.
                    If s.ToLower.Contains("name") Then '<完全に暫定処理の追加>
                        If Not isNameLine Then
                            isTargetEnable = (saToView.Contains(MSD.sNameSei) Or saToView.Contains(MSD.sNameMei))
                        End If
                    Else
                        isTargetEnable = saToView.Contains(s)
                    End If

                    If isTargetEnable Then
                        addrLine = checkAddressColumn(s) '<完全に暫定処理の追加>
                        ' A visible address column also marks its line, so the matching
                        ' address-master selector is built.
                        aAddrLine(addrLine) = True '<完全に暫定処理の追加>
                        strDisabled = "enabled"
                    Else
                        strDisabled = "disabled"

                        ' The pattern ID and department columns never have their check removed
                        ' when disabled.
                        If s = MSD.lPatternID Then
                            '-----(171011_無効で登録出来ない問題)-----Start
                            'スルー
                            '-----(171011_無効で登録出来ない問題)-----End
                        ElseIf s = MSD.sBusho Then
                            '部署はスルー
                        ElseIf _
                            (s = MSD.sNameSei) Or _
                            (s = MSD.sNameMei) Then
                            ' Only the first name column decides whether the shared name check is
                            ' commented out.
                            If Not isNameLine Then
                                If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.EditForm_ItemDisableNeedCheck).Equals("1") Then
                                    '2017_11_14 「EditForm_ItemDisableNeedCheck」をONにすると
                                    ' 名前項目も必須チェックがかかり、表示されていない場合でもエラーになります。
                                Else
                                    '-----(171011_無効で登録出来ない問題)-----Start
                                    setReplace_Value("if(LocalCheckVal(checkNamestr)==false)", "//")
                                    '-----(171011_無効で登録出来ない問題)-----End
                                End If
                            End If
                        Else
                            ' For every other disabled column, unless
                            ' EditForm_ItemDisableNeedCheck is "1", its own LocalCheck line in the
                            ' template is commented out with "//".
                            If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.EditForm_ItemDisableNeedCheck).Equals("1") Then
                                'スルー
                            Else
                                '-----(171011_無効で登録出来ない問題)-----Start
                                setReplace_Value("if(LocalCheck(document.frm." & s & ")==false)", "//") '<完全に暫定処理の追加>
                                '-----(171011_無効で登録出来ない問題)-----End
                            End If
                        End If

                    End If

                    '-----(16029_事業所名と名前両方表示対応)-----
                    If s.ToLower.Contains("name") Then
                        '対象名が"NAME"の場合
                        If Not isNameLine Then
                            '「Name_disable」と「sGaiji_disable」を置換
                            setReplace_Value("%Name_disable%", strDisabled) '<完全に暫定処理の追加>
                            ' The gaiji placeholder follows the name state, because gaiji display
                            ' depends on the name.
                            setReplace_Value("%sGaiji_disable%", strDisabled) '<完全に暫定処理の追加>
                            ' After this point, later name columns leave %Name_disable% and
                            ' %sGaiji_disable% as set by the first name column.
                            isNameLine = True '<完全に暫定処理の追加>
                        End If
                        '-----(16029_事業所名と名前両方表示対応)-----
                    Else
                        If Not s.ToLower.Contains("gaiji") Then '<完全に暫定処理の追加>
                            ' The placeholder name is built from the column, so the template must
                            ' contain %<column>_disable% for each visible-or-hidden MSD column.
                            setReplace_Value("%" & s & "_disable%", strDisabled) '<完全に暫定処理の追加>
                        Else
                            ' Gaiji columns present in MSD get no placeholder of their own; only a
                            ' debug log line is written.
                            clsLog.Debug("外字は非表示を名前に依存する。", Nothing) '<完全に暫定処理の追加>
                        End If
                    End If


                Else
                    '-----(170920_外字項目)-----Start
                    If s.ToLower.Contains("gaiji") Then '<完全に暫定処理の追加>
                        ' Gaiji columns outside MSD trigger setGaijiImage once for the whole loop.
                        If Not isGaijiAdd Then
                            setGaijiImage(dbMSD, rowMSD, dcMSDCheck, strDFLT, strCHECK)
                        End If
                        isGaijiAdd = True '<完全に暫定処理の追加>
                    End If
                    '-----(170920_外字項目)-----End
                End If
            End If
        Next


        '-----(170817_会社mail配信機能対応)-----Start
        setReplace_Value("%datasubmitBeforeset%", strDatasubmitBeforeset.ToString)
        '-----(170817_会社mail配信機能対応)-----End

        setReplace_Value("@DFLT_VAL@", strDFLT.ToString)
        ' The default and check script built in the loop replace their markers in one step each,
        ' after all columns are handled.
        setReplace_Value("@CHECK_VAL@", strCHECK.ToString)


        '<Solnero ADM連携拡張項目>
        Dim solneroADM_val As String = ""
        ' The ADM expansion block is wrapped in HTML comment markers by default, which hides it.
        ' Turning the setting to "1" empties the markers and shows it.
        Dim solneroADM_comS As String = "<!--"
        Dim solneroADM_comE As String = "-->"
        Dim solneroADM_SetVal As String = ""
        Dim selectSX As Dictionary(Of String, String) = New Dictionary(Of String, String)

        ' Only with this setting does ADMtoMSD run with the record, side and the two value
        ' strings. Otherwise @ADM_VAL@ and the set-line placeholder get empty strings.
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.Solnero_ADMExpansion).Equals("1") Then
            solneroADM_comS = ""
            solneroADM_comE = ""

            '<Solnero ADMにADMデータをセットする>
            Dim addr_ajustADM As Boolean = clsSolnero.ADMtoMSD(selectSX, rowMSD(MSD.lPrintSide), rowMSD, solneroADM_val, solneroADM_SetVal)

        End If
        ' The four replacements run in every case, so the template never keeps raw placeholders.
        setReplace_Value("@ADM_VAL@", solneroADM_val)
        setReplace_Value("%ADMtoMSD_S%", solneroADM_comS)
        setReplace_Value("%ADMtoMSD_E%", solneroADM_comE)
        setReplace_Value("//%SET_ADMtoMSDLine%", solneroADM_SetVal)

        '<DBに接続して選択中の書式に応じたパターンプルダウン要素をテキストで作成する>
        Dim strPattern As String = getPatternListStr(rowMSD)
        ' getPatternListStr builds the pattern dropdown options for the currently selected format.
        setReplace_Value("@PATTERN_LIST@", strPattern)

        '<機能03パターン分類変更を参照する>
        Dim strPatternBunrui As String = ""
        ' The pattern-category change list needs both the PatternBunrui setting and the
        ' organisation flag set to "1"; otherwise its placeholder is emptied.
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.PatternBunrui).Equals("ON") Then
            If _dc_loginOGM(OGM.lPtnBunrui).Equals("1") Then
                '分類変更項目を入れる
                strPatternBunrui = getPatternBunruiListStr(rowMSD)
            End If
        End If
        setReplace_Value("//%PATTERN_BUNRUI_CHANGE%", strPatternBunrui)

        '<名刺書式名を置き換える>
        For Each r2 As DataRow In dbPTM.TableValue.Rows
            ' The pattern name comes from the loaded PTM row whose ID matches the record's
            ' pattern, HTML-encoded because it goes into markup.
            If r2(PTM.lID).Equals(rowMSD(MSD.lPatternID)) Then
                setReplace_Value("%sPatternName%", HttpUtility.HtmlEncode(r2(PTM.T)))
            End If
        Next

        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.DratatiaFuto).Equals("ON") And clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.OGMGaikinAdd).Equals("ON") Then '<OGMGaikinAdd 外禁追加>
            ' For gaikin flag "4", with both settings on, the pattern image placeholder is emptied
            ' here. The search button built below is also blanked for the same case.
            If _dc_loginOGM(OGM.iGaikinFlg) = "4" Then
                Dim _patternlistimage = String.Empty
                setReplace_Value("%PATTERNLISTIMAGE%", _patternlistimage)

            End If
        End If

        Dim _patternlistimage2 As String = String.Empty

        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.PATTERN_LIST_IMAGE) = "ON" Then
            ' The search button opens the pattern image list. The organisation ID and print side
            ' are encrypted, then URL-encoded, in its query string.
            _patternlistimage2 = "<INPUT TYPE=""button"" class=""btn btn-sub btn-pattern"" VALUE=""%Common_Button_Search%"" onClick=""window.open('./Edit_PatternImageList.aspx"
            _patternlistimage2 &= "?sOrgaID=" & HttpUtility.UrlEncode(cKey.EncryptString(_dc_loginADM(ADM.sOrgaID), ""))
            _patternlistimage2 &= "&lPrintSide=" & HttpUtility.UrlEncode(cKey.EncryptString(CInt(rowMSD(MSD.lPrintSide)), ""))
            _patternlistimage2 &= "&windowStatus=1');"">"
        End If
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.DratatiaFuto).Equals("ON") And clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.OGMGaikinAdd).Equals("ON") Then '<OGMGaikinAdd 外禁追加>
            If _dc_loginOGM(OGM.iGaikinFlg) = "4" Then
                _patternlistimage2 = ""
            End If
        End If
        ' This is the value %PATTERNLISTIMAGE% receives when reached after the replacement above.
        setReplace_Value("%PATTERNLISTIMAGE%", _patternlistimage2)

        ' A selected part is restricted only if the permission table has any row for its file.
        ' Then a row with the user's base code (sKyotenCode) must also exist, or the part counts
        ' as not allowed.
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.MYPlusSelectPartsPermission).Equals("ON") Then  '<選択パーツ権限設定>
            Dim strSelectParts As String = ""
            Dim isDisp As Boolean = True
            Dim strSelPartsCheck As String = ""
            Dim strErrMsg As String = ""


            ' Loads all permission rows of the organisation once; both loops below filter this
            ' in-memory table.
            strSelectParts = "sOrgaID='" & _dc_loginOGM(OGM.sOrgaID) & "'"
            cSelPrtPermission = New clsDataTable(tblSelPrtPermission.tablename, DBConnection)
            cSelPrtPermission.DBSelect(strSelectParts, "", "", Nothing, 0, True)
            For i As Integer = 1 To 4
                ' Checks the four part slots of the record being edited.
                If rowMSD("sPartsSentaku" & i) <> "" Then
                    strSelectParts = "sOrgaID='" & _dc_loginOGM(OGM.sOrgaID) & "' and sFile='" & rowMSD("sPartsSentaku" & i) & "'"
                    If cSelPrtPermission.TableValue.Select(strSelectParts).Count > 0 Then
                        strSelectParts &= " and sKyotenCode='" & dcmsdADM(ADM.sKyotenCode) & "'" '<事業所コード追加>
                        If cSelPrtPermission.TableValue.Select(strSelectParts).Count = 0 Then
                            isDisp = False
                            ' For a disallowed part on this side, the generated script first
                            ' copies the dropdown value into the hidden field before the alert.
                            strSelPartsCheck &= "document.frm.sPartsSentaku" & i & ".value = document.frm.SelectPartsSentaku" & i & ".value;" & vbCrLf
                            strErrMsg = "現在の編集面で選択出来ないロゴが登録されています。データ保存を押して保存し直してから再度実行して下さい。"
                        End If
                    End If
                End If
            Next


            Dim cOtherPRT As New clsDataTable(PRT.tableName, DBConnection)
            Dim dcOtherPRT As New Dictionary(Of String, String)
            dcOtherPRT.Add(PRT.sOrgaID, rowMSD("sOrgaID"))
            dcOtherPRT.Add(PRT.sSyainNo, rowMSD("sSyainNo"))
            dcOtherPRT.Add(PRT.sMeishiNo, rowMSD("sMeishiNo"))
            ' Reads the opposite side of the same card: "0" maps to "1", and any other side value
            ' maps to "0".
            dcOtherPRT.Add(PRT.lPrintSide, IIf(rowMSD("lPrintSide") = "0", "1", "0"))
            dcOtherPRT.Add(PRT.lKigawari, rowMSD("lKigawari"))
            cOtherPRT.DBSelect(cOtherPRT.createWhere(dcOtherPRT, False, True, True, False), "", "", Nothing, 0, True)
            ' The other side is checked only if its PRT row exists. Its message tells the user to
            ' move to that side, and the first disallowed part there stops its loop.
            If cOtherPRT.TableValue.Rows.Count > 0 Then
                Dim dcPRT As Dictionary(Of String, String) = cOtherPRT.getRow2dc(Nothing)
                For i As Integer = 1 To 4
                    If dcPRT("sPartsSentaku" & i) <> "" Then
                        strSelectParts = "sOrgaID='" & _dc_loginOGM(OGM.sOrgaID) & "' and sFile='" & dcPRT("sPartsSentaku" & i) & "'"
                        If cSelPrtPermission.TableValue.Select(strSelectParts).Count > 0 Then
                            strSelectParts &= " and sKyotenCode='" & dcmsdADM(ADM.sKyotenCode) & "'" '<事業所コード追加>
                            If cSelPrtPermission.TableValue.Select(strSelectParts).Count = 0 Then
                                isDisp = False
                                If strErrMsg <> "" Then
                                    ' The "\n" is written literally into the JavaScript string, so
                                    ' the alert shows the messages on separate lines.
                                    strErrMsg &= "\n"
                                End If
                                strErrMsg &= IIf(rowMSD("lPrintSide") = "0", "うら面", "おもて面") & "で選択出来ないロゴが登録されています。" & IIf(rowMSD("lPrintSide") = "0", "うら面", "おもて面") & "に移動してデータを修正して下さい。"
                                Exit For

                            End If
                        End If
                    End If


                Next


            End If

            ' The permission script is inserted only when a disallowed part was found; it alerts
            ' and returns, stopping the caller's save path.
            If Not isDisp Then
                strSelPartsCheck &= "alert('" & strErrMsg & "');" & vbCrLf

                strSelPartsCheck &= "return;" & vbCrLf

                setReplace_Value("//%SelLogoPermissionCheck%", strSelPartsCheck)
            End If

        End If


        ' Each of the four part slots gets a %sPartsSentakuN_DDL% value. There is always a hidden
        ' sPartsSentakuN field, and a visible select only when allowed.
        For listNum As Integer = 1 To 4 '選択パーツ1～4
            Dim strSelectParts As String = ""
            ' The list is built only when the pattern marks this slot as selectable ("1");
            ' otherwise only the hidden field is written.
            If dcPTM("iSentaku" & listNum.ToString).Equals("1") Then
                strSelectParts = getPartsSentakuListStr(rowMSD, listNum) '<名刺書式で選択中の区分が実行出来た場合にプルダウンを作る>
            End If
            If strSelectParts.Equals("") Then
                strSelectParts &= "<input type=""hidden"" name=""sPartsSentaku" & listNum.ToString & """ value="""">" & vbCrLf
            Else
                ' The select starts with a no-selection option, and its onChange copies the chosen
                ' value into the hidden field that is submitted.
                strSelectParts = "<select name=""SelectPartsSentaku" & listNum.ToString & """ class=""form-control"" onChange=""document.frm.sPartsSentaku" & listNum.ToString & ".value = document.frm.SelectPartsSentaku" & listNum.ToString & ".value;"" id=""SelectPartsSentaku" & listNum.ToString & """> " & vbCrLf &
                "<OPTION VALUE=""""" & ">%ItemChange_List_NoSelect%</OPTION>" & vbCrLf & strSelectParts & vbCrLf & clsCommon.gTab(7) & "</select>" & vbCrLf
                strSelectParts &= "<input type=""hidden"" name=""sPartsSentaku" & listNum.ToString & """ value="""">"

                'オプション 選択パーツの検索欄 2018/06/27 START
                If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.FilterEditDdl).Equals("ON") Then
                    Dim strColumnName As String = MakeInputForm.sColumn & " = 'sPartsSentaku" & listNum.ToString & "'"
                    Dim drowMF As DataRow = Nothing
                    Dim dcMF As Dictionary(Of String, String) = Nothing
                    Try
                        ' Any failure here is swallowed by the empty Catch and leaves the plain
                        ' select, for example when no form row exists for this slot.
                        drowMF = dbMuke.TableValue.Select(strColumnName)(0)
                        dcMF = dbMuke.getRow2dc(drowMF)
                        If dcMF(MakeInputForm.filterEditDdlFlg) = "1" Then
                            'ロゴ一覧モードか（但し、BELNEZA_LogoSearchをONにした場合に限る）
                            Dim strLogoFileFlg As String = ""
                            Dim strStyle As String = ""
                            clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_LogoSearch)=" & clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_LogoSearch), Nothing)
                            ' With the logo-search setting "1", a logo-list button is added and
                            ' the filter box width is fixed to fit beside it.
                            If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_LogoSearch).Equals("1") Then
                                strLogoFileFlg = "<input type=""button"" class=""btn btn-sub"" value=""ロゴ一覧"" onclick=""window.open('./doc/logolist_html/logo_list.html');""><br>" & vbCrLf
                                strStyle = "style=""width: 300px;"""
                            End If
                            strSelectParts = "<input type=""text""  class=""form-control"" id=""txtSentaku" & listNum.ToString & """ placeholder=""絞込検索""" & strStyle & ">" & strLogoFileFlg & strSelectParts

                        End If
                    Catch ex As Exception

                    End Try
                End If
                'オプション 選択パーツの検索欄 2018/06/27 END
            End If
            'sPartsSentaku_DDL
            setReplace_Value("%sPartsSentaku" & listNum.ToString & "_DDL%", strSelectParts)

            ' Redirects the template's validation from the hidden field to the visible select, so
            ' the check reads what the user picked.
            setReplace_Value("LocalCheckSel(document.frm.sPartsSentaku" & listNum.ToString & ")", "LocalCheckSel(document.frm.SelectPartsSentaku" & listNum.ToString & ")")

        Next

        '-----(171120_住所マスター登録の選択機能を追加)-----
        '<営業所（DB操作
        Dim dbAddMaster As New clsDataTable(tableNameList.tblAddMaster, DBConnection)
        Dim dcAddMasterWhere As New Dictionary(Of String, String)
        dcAddMasterWhere.Add(tblAddMaster.sOrgaID, _dc_loginOGM(OGM.sOrgaID))

        ' Address master rows of the organisation are ordered by lSort and then sOfficeID, which
        ' sets the option order of the selectors.
        dbAddMaster.DBSelect(dbAddMaster.createWhere(dcAddMasterWhere, False, True, True, False), "lSort,sOfficeID", "", Nothing, 0, True)
        For addressNum As Integer = 1 To 3 '第1から第3まで行数分の住所マスター選択項目置換
            '1行作る
            Dim strSelectAddressMaster As String = ""
            ' aAddrLine(addressNum) tells the builder whether that address line is in use on this
            ' form.
            strSelectAddressMaster = getAddressMasterListStr(rowMSD, addressNum, dbAddMaster.TableValue, aAddrLine(addressNum))

            'オプション 営業所の選択欄 2018/06/27 START
            If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.AddMasterSelectUseType).Equals("ON") Then  'AddMaster_iUseTypeの設定をON時、Adm権限で設定した使用可否がDBに保存されているので判定する
                Dim strOption As String
                strOption = ""

                Select Case addressNum
                    Case 1
                        strOption = OGM.iUseAddType1
                    Case 2
                        strOption = OGM.iUseAddType2
                    Case 3
                        strOption = OGM.iUseAddType3
                End Select
                'もし、対象フラグが０だったら空にする
                If Me(strOption).Equals("0") Then
                    ' A use flag of "0" removes that line's selector.
                    strSelectAddressMaster = ""
                End If
                'オプション 営業所の選択欄 2018/06/27 END

            End If
            setReplace_Value("%ADDRESSMASTER" & addressNum.ToString & "%", strSelectAddressMaster)
        Next

        ' Writes the record's primary key into hidden fields so the post-back can find the record.
        Call setHiddenMSDPK(dbMSD, rowMSD)

        ' The key without the print side counts how many sides of this card are stored. For
        ' example, front only gives 1, so %lPAPR_MODE% is "0"; front and back give 2, so it is
        ' "1".
        Dim dcMSDPRKex As New Dictionary(Of String, String)(dcMSDKey) '<プライマリーキーで明細が何行在るか答える処理>
        dcMSDPRKex.Remove(MSD.lPrintSide)
        Dim intMSDCount As Integer = dbMSD.DBSelectCount(dbMSD.createWhere(dcMSDPRKex, False, True, True, False), True)
        setReplace_Value("%MSD_count%", intMSDCount.ToString) '<MSDのプライマリーキーで明細が何行在るか答える処理>
        setReplace_Value("%lPAPR_MODE%", IIf(intMSDCount = 2, "1", "0"))
        ''----------------------------------------------------------------------------------------------------

        Dim strKatamen_Disable As String = ""
        Dim strMenCheckScript As String = ""

        ' When single-sided orders are forbidden, the single-side option is disabled, double-sided
        ' mode is forced, and a client script refuses submission while MSD_count is "1".
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.RyomenOnly).Equals("ON") Then
            If _dc_loginOGM(OGM.iMenCheck) = "1" Then
                '片面だけの申請をさせない場合に以下の処理が挟まる
                strKatamen_Disable = "disabled"

                setReplace_Value("%lPAPR_MODE%", "1")

                strMenCheckScript = "if (MSD_count == ""1""){" & vbCrLf
                strMenCheckScript &= clsCommon.gTab(4) & "alert(""片面名刺は申請・注文出来ません。うら面を登録してから申請して下さい。"");" & vbCrLf
                strMenCheckScript &= clsCommon.gTab(4) & "return false;" & vbCrLf
                strMenCheckScript &= clsCommon.gTab(3) & "}" & vbCrLf
            End If
        End If

        setReplace_Value("%Katamen_Disabled%", strKatamen_Disable)
        setReplace_Value("%MenCheckScript%", strMenCheckScript)
        '/////
        '"編集画面初回表示両面申請設定"ONかつ新規登録時は両面申請にする
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.EditFormInitPAPRMODERyomen).Equals("ON") Then
            ' With this setting on, a new record opened in edit mode "0" starts in double-sided
            ' mode.
            If Me("Edit_Mode") = "0" And isNewMSD Then
                setReplace_Value("%lPAPR_MODE%", "1")
            End If
        End If


        If _dc_loginOGM(OGM.iJidori) = 1 Then
            ' The checkbox is checked only when the stored self-pickup value is "1"; DBNull is
            ' converted to a string first.
            setReplace_Value("%sJidori%", IIf(clsCommon.DBNull2String(rowMSD(MSD.sJidori)) = "1", "checked=""checked""", ""))   '<自取り空文字表示>
        Else
            setReplace_Value("%sJidori%", "")   '<自取り空文字表示>
        End If

        setReplace_Value("%jsParmPrintSide%", rowMSD(MSD.lPrintSide))

        'URL切り替えボタン　「表示名刺の反対の面へ移動するボタン」名表示に設定
        Dim BtnForm = IIf(dcMSDKey(MSD.lPrintSide).Equals("0"), "%Edit_ToBackSide%", "%Edit_ToFrontSide%")
        setReplace_Value("%SIDEBTN_VALUE%", BtnForm)

        Dim changeSideValue = ""

        If dcMSDKey(MSD.lPrintSide).Equals("0") Then
            changeSideValue = cKey.EncryptString("1", "")
        Else
            changeSideValue = cKey.EncryptString("0", "")
        End If
        setReplace_Value("%changeSideValue%", changeSideValue)

        ' hiddenApplyFlg "1" wraps the apply section in HTML comments; any other value leaves it
        ' in place. The flag value itself is echoed back into the page.
        Dim v1 As String = Me("hiddenApplyFlg")
        If v1.Equals("1") Then
            setReplace_Value("%VALID_APPLY_S%", "<!--")
            setReplace_Value("%VALID_APPLY_E%", "-->")
        Else
            setReplace_Value("%VALID_APPLY_S%", "")
            setReplace_Value("%VALID_APPLY_E%", "")
        End If
        setReplace_Value("%hiddenApplyFlg%", v1)

        '<Javasctipt一意化定数追加>
        setReplace_Value("%JSrandom%", Format(Now, "yyyyMMddHHmmssfffff"))

        ' Sets the handling for organisations that manage a missing back side, using the
        ' organisation and this record's print side.
        Call set_NoUramenExist(_dc_loginADM(ADM.sOrgaID), rowMSD(MSD.lPrintSide)) '<裏面なし管理追記
        '画面　：申込内容参照から開いたEdit.aspxかどうか
        Dim strMSDDataRef_S As String = ""
        Dim strMSDDataRef_E As String = ""
        If clsSettingXML._dcXMLValue(DM_Common.ConfigKeys.EditFormCopyNew).Equals("ON") Then
            ' Opening from copy-new on the order reference screen hides the following scripts by
            ' wrapping them in HTML comments.
            If _dc_loginOGM(OGM.iMSDListCopyNew) = "1" Then ' ４．申込内容参照（請求書）画面でコピー新規した場合にEdit.aspxを起動時、以降のスクリプトは実行してはいけない 
                strMSDDataRef_S = "<!--"
                strMSDDataRef_E = "-->"
            End If
        End If
        setReplace_Value("%DataRef_S%", strMSDDataRef_S)
        setReplace_Value("%DataRef_E%", strMSDDataRef_E)

        Dim strWork As String = ""
        ' Each optional block is built only when its setting is "ON". Otherwise its placeholder is
        ' replaced with an empty string. makeHTML_GenkoColumn builds the disabled-column script
        ' with "0" and the required-column script with "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Then
            strWork = makeHTML_GenkoColumn(rowMSD, "0")
        End If
        setReplace_Value("%DisabledGenkoColumn%", strWork)

        strWork = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
            strWork = makeHTML_GenkoColumn(rowMSD, "1")
        End If
        setReplace_Value("%RequiredGenkoColumn%", strWork)

        strWork = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.W500).Equals("ON") Then
            strWork = makeHTML_W500(rowMSD)
        End If
        setReplace_Value("%W500%", strWork)

        ' The code-check script is generated last and only when the MakeInputForm_checkCode
        ' setting is "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_checkCode).Equals("1") Then
            Call checkCodeScriptMake(dbMSD, rowMSD)
        End If


    End Sub

End Class
