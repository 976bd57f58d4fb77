' Builds the gaiji input page for one MSD row, identified by the login organization ID and four
' encrypted request values. It loads the organization's input-form items and the MSD row, then
' splits the row's sGaiji string ("column,index,code" entries joined by "|") into at most GaijiMax
' parsed entries. It renders exactly GaijiMax form rows: rows for the parsed entries come first
' with their values preselected, and the rest are blank. Each row has a column dropdown, the
' column's current text, a character index, an image link and a hidden code field. The selGaijiN,
' txtIndexN and hdnGaijiCodeN fields are what Edit_GaijiRegister reads on submit.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Edit_InputGaiji
    Inherits Edit_PageBase

    ''' <summary>
    ''' Whitelist of columns that may carry gaiji; only input-form items whose column is listed here
    ''' become dropdown options and entries in %MSDVALUE%.
    ''' </summary>
    Private TargetGaijiColumn() As String = New String() {
                                            MSD.sKaisyaNm,
                                            MSD.sSosikiNm,
                                            MSD.sBusyoNm1,
                                            MSD.sBusyoNm2,
                                            MSD.sBusyoNm3,
                                            MSD.sYakuNm1,
                                            MSD.sYakuNm2,
                                            MSD.sSikakuNm1,
                                            MSD.sSikakuNm2,
                                            MSD.sNameMei,
                                            MSD.sNameSei,
                                            MSD.sAddressA1,
                                            MSD.sAddressA2,
                                            MSD.sAddressA3,
                                            MSD.sAddressB1,
                                            MSD.sAddressB2,
                                            MSD.sAddressB3,
                                            MSD.sAddressC1,
                                            MSD.sAddressC2,
                                            MSD.sAddressC3,
                                            MSD.sAddressNm1,
                                            MSD.sAddressNm2,
                                            MSD.sAddressNm3,
                                            MSD.sFree1,
                                            MSD.sFree2,
                                            MSD.sFree3,
                                            MSD.sFree4,
                                            MSD.sFree5,
                                            MSD.sFree6,
                                            MSD.sFree7,
                                            MSD.sFree8,
                                            MSD.sFree9,
                                            MSD.sFree10
                                            }

    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start", Nothing)

        ' Set before MakeHTML, which fills this template's placeholders through setReplace_Value.
        HTMLFileName = "Edit_InputGaiji.html"

        MakeHTML()

        clsLog.Debug("mainProc end", Nothing)
    End Sub

    ''' <summary>
    ''' HTML生成
    ''' </summary>
    Private Sub MakeHTML()
        clsLog.Debug("MakeHTML start")

        Dim wOrgaID = _dc_loginADM(ADM.sOrgaID)    '組織ID
        Dim wPrintSide = Me(MSD.lPrintSide)     '印刷面
        Dim wSyainNo = Me(MSD.sSyainNo)    '社員No.
        Dim wMeisihNo = Me(MSD.sMeishiNo)       '名刺No.
        Dim wKigawari = Me(MSD.lKigawari)       '機変

        '外字数
        Dim wGaijiMax = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.GaijiMax))

        ' Query values for the error page's return link to Edit.aspx.
        Dim GNKDC As Dictionary(Of String, String)

        GNKDC = New Dictionary(Of String, String)
        GNKDC.Add("Edit_Mode", "4")
        GNKDC.Add("backPage_search", System.Uri.EscapeDataString(Me("backPage_search")))

        '項目名が無い場合
        If wOrgaID = String.Empty Or
           wPrintSide = String.Empty Or
           wSyainNo = String.Empty Or
           wMeisihNo = String.Empty Or
           wKigawari = String.Empty Then

            clsLog.Debug("必須パラメータが未指定です。")

            Response.Redirect(clsWebCommon.SendErrPage(getMessage("MSG013", "%Edit_InputGaiji_Msg_Error001%"),
                                                       "MenuOrderSystem.aspx"))
            Exit Sub

        End If

        Dim GNKDC_MSD As Dictionary(Of String, String)

        GNKDC_MSD = New Dictionary(Of String, String)

        '復号処理
        wPrintSide = cKey.DecryptString(wPrintSide)
        wSyainNo = cKey.DecryptString(wSyainNo)
        wMeisihNo = cKey.DecryptString(wMeisihNo)
        wKigawari = cKey.DecryptString(wKigawari)

        clsLog.Debug("MakeInputFormテーブル読み込み start")
        Dim fm_List As List(Of Dictionary(Of String, String))

        ' Each returned item is a dictionary read through the MakeInputForm.sColumn and
        ' MakeInputForm.sViewName keys; an empty list ends at the error page.
        fm_List = clsCommon.GetInputFormItems(wOrgaID, wPrintSide, 0, DBConnection)

        If fm_List.Count < 1 Then
            clsLog.Debug("MakeInputFormテーブル読み込み(対象データなし) end")
            Response.Redirect(clsWebCommon.SendErrPage(getMessage("MSG013", "%Edit_InputGaiji_Msg_Error002%"),
                                                       "Edit.aspx", GNKDC))
            Exit Sub
        End If
        clsLog.Debug("MakeInputFormテーブル読み込み end")

        clsLog.Debug("MSDテーブル読み込み start")
        Dim TableMSD As clsMSDTable = New clsMSDTable("", DBConnection)

        'DB抽出条件設定
        GNKDC_MSD.Clear()
        GNKDC_MSD.Add(MSD.sOrgaID, wOrgaID)
        GNKDC_MSD.Add(MSD.lPrintSide, wPrintSide)
        GNKDC_MSD.Add(MSD.sSyainNo, wSyainNo)
        GNKDC_MSD.Add(MSD.sMeishiNo, wMeisihNo)
        GNKDC_MSD.Add(MSD.lKigawari, wKigawari)

        TableMSD.DBSelect(TableMSD.createWhere(GNKDC_MSD))

        If TableMSD.TableValue.Rows.Count < 1 Then
            clsLog.Debug("名刺テーブル読み込み(対象データなし) end")

            Response.Redirect(clsWebCommon.SendErrPage(getMessage("MSG013", "%Edit_InputGaiji_Msg_Error003%"),
                                                       "Edit.aspx", GNKDC))
            Exit Sub
        End If
        clsLog.Debug("MSDテーブル読み込み end")

        clsLog.Debug("外字情報 解析 start")

        ' The three dictionaries share keys of the form "column|position" (e.g. "sNameSei|0"); the
        ' position suffix keeps keys unique, so one column can hold several entries without Add
        ' throwing. arrGaijiTarget stores the index text, arrGaijiCode the code, and arrGaijiValue
        ' the column's current text.
        Dim arrGaijiTarget As Dictionary(Of String, String) = New Dictionary(Of String, String)       '項目名(DBカラム)
        Dim arrGaijiValue As Dictionary(Of String, String) = New Dictionary(Of String, String)         '表示値
        Dim arrGaijiCode As Dictionary(Of String, String) = New Dictionary(Of String, String)          '文字コード

        ' Only the first row of the selection is used.
        Dim wArrGaiji As String = TableMSD.TableValue.Rows(0)(MSD.sGaiji)
        Dim wOneGaiji() As String
        Dim gIdx As Integer = 0

        ' An empty sGaiji splits into one empty element, which has one comma part and is logged as
        ' invalid, so no rows are prefilled.
        For Each wValue In wArrGaiji.Split("|"c)

            wOneGaiji = wValue.Split(","c)

            ' After wGaijiMax entries have been accepted, every later entry is logged and dropped.
            If arrGaijiTarget.Count < wGaijiMax Then
                '要素数は正しい値か
                If wOneGaiji.Length = 3 Then
                    ' gIdx counts accepted entries only, so keys run 0..n-1 in string order; for
                    ' example, "sNameSei,2,code" becomes key "sNameSei|0" with index "2". The
                    ' column named in the entry must exist in the MSD row.
                    arrGaijiTarget.Add(wOneGaiji(0) & "|" & gIdx, wOneGaiji(1))       '項目名(DBカラム)
                    arrGaijiCode.Add(wOneGaiji(0) & "|" & gIdx, wOneGaiji(2))         '文字コード
                    arrGaijiValue.Add(wOneGaiji(0) & "|" & gIdx, TableMSD.TableValue.Rows(0)(wOneGaiji(0)))  '表示値
                    gIdx += 1
                Else
                    clsLog.Debug("無効の値[" & wValue & "]")
                End If
            Else
                clsLog.Debug("外字情報は" & CStr(wGaijiMax) & "件まで有効、" & CStr(wGaijiMax + 1) & "件目以降は無効の値[" & wValue & "]")
            End If
        Next

        clsLog.Debug("外字情報 解析 end")

        clsLog.Debug("DDL情報作成 start")

        Dim arrMSDValue As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim jsonMSDValue As String = String.Empty       'JavaScript用に文字列連結する

        ' Dropdown options follow fm_List order; arrMSDValue.Add throws if the same column appears
        ' twice in fm_List.
        For Each fm In fm_List

            '適応対象カラムのみ処理を行う
            If TargetGaijiColumn.Contains(fm(MakeInputForm.sColumn)) Then
                arrMSDValue.Add(fm(MakeInputForm.sColumn), fm(MakeInputForm.sViewName))

                '表示値の作成
                Dim stmp As String = String.Empty
                stmp = TableMSD.TableValue.Rows(0)(fm(MakeInputForm.sColumn))

                ' Each pair is written as "column":"value" with a trailing comma, including the
                ' last pair, e.g. "sNameSei":"x","sFree1":"",
                jsonMSDValue &= """" & fm(MakeInputForm.sColumn) & """" & ":" & """" & clsWebCommon.escapeJavascriptString(stmp) & ""","
            End If

        Next

        clsLog.Debug("DDL情報作成 end")

        clsLog.Debug("入力フォーム作成 start")

        '外字選択エレメント作成
        Dim List_DDL As StringBuilder = New StringBuilder()

        Dim sColumns As String               '対象のカラム名
        Dim sValues As String                '項目に設定されている値
        Dim sIndex As String                 '項目に設定されているIndex

        ' Keys(i) and Values(i) index the three dictionaries by position, so they rely on matching
        ' enumeration order; all three are filled together with identical keys and nothing is ever
        ' removed.
        For iGaijiLoop As Integer = 0 To arrGaijiTarget.Count - 1

            sColumns = ""
            sValues = ""
            sIndex = ""

            ' The blank option has an empty value, so leaving it chosen makes Edit_GaijiRegister
            ' skip the row.
            sColumns = "<option value = """" >--------------------</option>" & vbCrLf

            '選択されている項目を設定
            For Each MSDValue In arrMSDValue

                sColumns &= clsCommon.gTab(9) & "<option value = """ & MSDValue.Key & """ "

                ' sValues and sIndex are set only when the entry's column is among the options;
                ' otherwise the row shows an empty value and index, and nothing is marked
                ' selected.
                If arrGaijiTarget.Keys(iGaijiLoop).Split("|"c)(0) = MSDValue.Key Then
                    sColumns &= "selected"
                    sValues = System.Web.HttpUtility.HtmlEncode(arrGaijiValue.Values(iGaijiLoop))       '名称選択
                    sIndex = System.Web.HttpUtility.HtmlEncode(arrGaijiTarget.Values(iGaijiLoop))       '文字位置
                End If

                sColumns &= ">" & System.Web.HttpUtility.HtmlEncode(MSDValue.Value) & "</option>" & vbCrLf
            Next

            List_DDL.Append(clsCommon.gTab(6) & "<div class=""form-group"">" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "<label class=""col-md-3 control-label"">" & vbCrLf)
            ' Field suffixes are iGaijiLoop + 1, so rows are 1-based, matching the loop in
            ' Edit_GaijiRegister.
            List_DDL.Append(clsCommon.gTab(8) & "%Edit_InputGaiji_str_Gaiji%" & CStr(iGaijiLoop + 1) & "</label>" &
                            "<div class=""col-md-2"">" &
                            "<select class=""form-control"" id=""selGaiji" & CStr(iGaijiLoop + 1) & """ name=""selGaiji" & CStr(iGaijiLoop + 1) & """>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(8) & sColumns)
            List_DDL.Append(clsCommon.gTab(8) & "</select></div>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "<div class=""col-md-3"">" & vbCrLf)
            ' Disabled inputs are not submitted, so txtValueN is display-only.
            List_DDL.Append(clsCommon.gTab(8) & "<input class=""text ime_on form-control"" " &
                                         " type=""text"" " &
                                         "id=""txtValue" & CStr(iGaijiLoop + 1) & """ " &
                                         "name=""txtValue" & CStr(iGaijiLoop + 1) & """ " &
                                         "value=""" & sValues & """ disabled=""disabled"">")
            List_DDL.Append(clsCommon.gTab(7) & "</div>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "<div class=""col-md-1"">" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(8) & "<input class=""text ime_off form-control"" " &
                                         " type=""text"" " &
                                         "id=""txtIndex" & CStr(iGaijiLoop + 1) & """ " &
                                         "name=""txtIndex" & CStr(iGaijiLoop + 1) & """ " &
                                         "value=""" & sIndex & """>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "</div><label class=""col-md-1 control-label"">%Edit_InputGaiji_str_MojiMe%</label>" & vbCrLf)

            Dim ImagePath As String = "../images/GaijiBlank.gif"
            ' The code is found by the same "column|position" key.
            Dim chr_code As String = arrGaijiCode(arrGaijiTarget.Keys(iGaijiLoop))
            If chr_code <> String.Empty Then

                'Windowsフォントに外字があるか判定
                Dim Bitmap As String = clsWebCommon.getGaijiImagePath(_dc_loginOGM(OGM.iGaijiFontType), chr_code)
                ' The image sits in a subfolder named after the code's first two characters, e.g.
                ' code "ABCD" gives "../GaijiImg/<font type>/AB/ABCD.jpg"; Substring(0, 2) throws
                ' for a one-character code.
                ImagePath = "../GaijiImg/" & _dc_loginOGM(OGM.iGaijiFontType) & "/" & chr_code.Substring(0, 2) & "/" & chr_code & ".jpg"

            Else
                ImagePath = "../images/GaijiBlank.gif"

            End If
            List_DDL.Append("<div class=""col-md-1"">" & vbCrLf)
            List_DDL.Append("<a href=""JavaScript:GaijiSelect('" & CStr(iGaijiLoop + 1) & "');"">")
            List_DDL.Append("<img style=""width:29px;height:29px;"" name=""imgGaiji" & CStr(iGaijiLoop + 1) & """ id=""imgGaiji" & CStr(iGaijiLoop + 1) & """ src=""" & System.Web.HttpUtility.HtmlEncode(ImagePath) & """ ></a>")
            ' The hidden field carries the code back on submit; Edit_GaijiRegister rejects codes
            ' longer than 6 characters or containing a quote.
            List_DDL.Append("<input type=""hidden"" name=""hdnGaijiCode" & CStr(iGaijiLoop + 1) & """ id=""hdnGaijiCode" & CStr(iGaijiLoop + 1) & """ value=""" & System.Web.HttpUtility.HtmlEncode(chr_code) & """>")
            List_DDL.Append("</div>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "</div>" & vbCrLf)

        Next iGaijiLoop

        '字無し表示分
        For iGaijiLoop As Integer = arrGaijiTarget.Count To wGaijiMax - 1

            ' Pads from the parsed count up to wGaijiMax - 1, so the page always has wGaijiMax
            ' rows; when the count already equals wGaijiMax, no blank rows are added.
            sColumns = ""
            sValues = ""
            sIndex = ""

            ' The blank option is marked selected, since no entry exists for this row.
            sColumns = "<option value = """" selected >--------------------</option>" & vbCrLf

            '選択されている項目を設定
            For Each MSDValue In arrMSDValue
                sColumns &= clsCommon.gTab(9) & "<option value = """ & MSDValue.Key & """ "
                sColumns &= ">" & System.Web.HttpUtility.HtmlEncode(MSDValue.Value) & "</option>" & vbCrLf
            Next

            List_DDL.Append(clsCommon.gTab(6) & "<div class=""form-group"">" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "<label class=""col-md-3 control-label"">" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(8) & "%Edit_InputGaiji_str_Gaiji%" & CStr(iGaijiLoop + 1) & "</label>" &
                            "<div class=""col-md-2"">" &
                            "<select class=""form-control"" id=""selGaiji" & CStr(iGaijiLoop + 1) & """ name=""selGaiji" & CStr(iGaijiLoop + 1) & """>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(8) & sColumns)
            List_DDL.Append(clsCommon.gTab(8) & "</select></div>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "<div class=""col-md-3"">" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(8) & "<input class=""text ime_on form-control"" " &
                                         " type=""text"" " &
                                         "id=""txtValue" & CStr(iGaijiLoop + 1) & """ " &
                                         "name=""txtValue" & CStr(iGaijiLoop + 1) & """ " &
                                         "value=""" & sValues & """ disabled=""disabled"">")
            List_DDL.Append(clsCommon.gTab(7) & "</div>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "<div class=""col-md-1"">" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(8) & "<input class=""text ime_off form-control"" " &
                                         " type=""text"" " &
                                         "id=""txtIndex" & CStr(iGaijiLoop + 1) & """ " &
                                         "name=""txtIndex" & CStr(iGaijiLoop + 1) & """ " &
                                         "value=""" & sIndex & """>" & vbCrLf)
            List_DDL.Append(clsCommon.gTab(7) & "</div><label class=""col-md-1 control-label"">%Edit_InputGaiji_str_MojiMe%</label>" & vbCrLf)

            Dim ImagePath As String = "../images/GaijiBlank.gif"
            List_DDL.Append("<div class=""col-md-1"">" & vbCrLf)
            List_DDL.Append("<a href=""JavaScript:GaijiSelect('" & CStr(iGaijiLoop + 1) & "');"">")
            List_DDL.Append("<img style=""width:29px;height:29px;"" name=""imgGaiji" & CStr(iGaijiLoop + 1) & """ id=""imgGaiji" & CStr(iGaijiLoop + 1) & """ src=""" & ImagePath & """ ></a>")
            ' Empty until the GaijiSelect script fills it, so an untouched row is skipped on
            ' submit.
            List_DDL.Append("<input type=""hidden"" name=""hdnGaijiCode" & CStr(iGaijiLoop + 1) & """ id=""hdnGaijiCode" & CStr(iGaijiLoop + 1) & """ value="""">" & vbCrLf)
            List_DDL.Append("</div>" & vbCrLf)

            List_DDL.Append(clsCommon.gTab(7) & "</div>" & vbCrLf)

        Next iGaijiLoop

        clsLog.Debug("入力フォーム作成 end")

        ' The generated rows replace the %INPUT_GAIJI% placeholder.
        setReplace_Value("%INPUT_GAIJI%", List_DDL.ToString)

        'MSDデータ値
        setReplace_Value("%MSDVALUE%", jsonMSDValue)

        '暗号化する
        wOrgaID = cKey.EncryptString(wOrgaID)
        ' The keys are re-encrypted for the page, including the organization ID, which was read
        ' unencrypted from the login data.
        wPrintSide = cKey.EncryptString(wPrintSide)
        wSyainNo = cKey.EncryptString(wSyainNo)
        wMeisihNo = cKey.EncryptString(wMeisihNo)
        wKigawari = cKey.EncryptString(wKigawari)

        setReplace_Value("%sOrgaID%", wOrgaID)
        setReplace_Value("%lPrintSide%", wPrintSide)
        setReplace_Value("%sSyainNo%", wSyainNo)
        setReplace_Value("%sMeishiNo%", wMeisihNo)
        setReplace_Value("%lKigawari%", wKigawari)

        ' The passthrough values are HTML-encoded before they are inserted into the template.
        setReplace_Value("%backPageSearch%", System.Web.HttpUtility.HtmlEncode(Me("backPage_search")))
        setReplace_Value("%hiddenApplyFlg%", System.Web.HttpUtility.HtmlEncode(Me("hiddenApplyFlg")))

        clsLog.Debug("MakeHTML end")

    End Sub  'MakeHTML

End Class
