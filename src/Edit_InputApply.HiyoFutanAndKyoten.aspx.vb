' Builds the HTML and JavaScript fragments for the apply-input edit page, and prepares the order
' data behind them. Each fragment builder is switched on by a setting compared with the exact
' string "ON", then passes its result to setReplace_Value under a placeholder token, so the token
' is replaced with an empty string when the feature is off. The builders read request values
' through Me(...) and the login organisation dictionary _dc_loginOGM. checkProductMSD and
' resetMSDValue work on the form's MSD data, and gMakeSQLKanriIDMulti builds a WHERE fragment. The
' cost-bearer radio ids written by make_HiyoFutanHtml are read by the script from
' make_KyotenCodeMYCheckScript, so the two must stay in step.
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Web
Imports BizCardWEB.Common
Imports BizCardWEB.DBCommon
Imports BizCardWEB.DBCommon.MasterCommon
Imports ClosedXML
Imports ClosedXML.Excel


Partial Public Class Edit_InputApply
    Inherits Edit_PageBase


#Region "HTML作成処理"
    ''' <summary>
    ''' HaisoFilterHtml作成
    ''' </summary>
    Private Sub HaisoFilter()
        ' Stays empty when the filter setting is off, so the %HAISO_FILTER% token is still
        ' replaced, with nothing.
        Dim str As String = String.Empty

        If clsSettingXML._dcXMLValue(ConfigKeys.HaisoFilter).Equals("ON") Then
            str &= gTab(0) & "<script type=""text/javascript"">" & vbCrLf
            str &= gTab(1) & "$(document).ready(function(){" & vbCrLf
            ' The full option list is copied once, on document ready, so each keystroke rebuilds
            ' the list from every original option and not from an already filtered one.
            str &= gTab(2) & "var dataNameList = [];" & vbCrLf
            str &= gTab(2) & "var dataCodeList = [];" & vbCrLf

            str &= gTab(2) & "selectObject = $(""#selHaiso"").children();" & vbCrLf
            str &= gTab(2) & "var selLength = selectObject.length;" & vbCrLf
            str &= gTab(2) & "for(i=0; i < selLength; i++){" & vbCrLf
            str &= gTab(3) & "targetObject=selectObject.eq(i);" & vbCrLf
            str &= gTab(3) & "dataNameList[i] = targetObject.text();" & vbCrLf
            str &= gTab(3) & "dataCodeList[i] = targetObject.val();" & vbCrLf
            str &= gTab(2) & "}" & vbCrLf

            ' On every key release, all options are removed from the select and the matches are
            ' added back. Matching is a case-insensitive substring test on the option text. An
            ' empty box restores every option, and an option whose text is exactly "-----" is kept
            ' for any input. Example: typing "os" keeps an option whose text contains "OS", plus
            ' the separator.
            str &= gTab(2) & "$(""input[id='txtHaiso']"").keyup(function(){" & vbCrLf
            str &= gTab(3) & "targetString = $(this).val();" & vbCrLf
            ' .next('select') only matches when the select is the sibling directly after the text
            ' box's parent, so the page layout must keep that order.
            str &= gTab(3) & "selHaiso = $(this).parent().next('select'); //txtHaisoの後のselectを取得" & vbCrLf
            str &= gTab(3) & "selHaiso.children('option').remove(); //Optionを削除" & vbCrLf
            str &= gTab(3) & "for(i=0; i < selLength; i++){" & vbCrLf
            str &= gTab(4) & "text = dataNameList[i];" & vbCrLf
            str &= gTab(4) & "code = dataCodeList[i];" & vbCrLf
            str &= gTab(4) & "add = false;" & vbCrLf
            str &= gTab(4) & "if(targetString == """"){" & vbCrLf
            str &= gTab(5) & "add = true;" & vbCrLf
            str &= gTab(4) & "}else{" & vbCrLf
            str &= gTab(5) & "if(text.toLowerCase().indexOf(targetString.toLowerCase()) != -1){" & vbCrLf
            str &= gTab(6) & "add = true;" & vbCrLf
            str &= gTab(5) & "}else{" & vbCrLf
            str &= gTab(6) & "if(text == ""-----""){" & vbCrLf
            str &= gTab(7) & "add = true;" & vbCrLf
            str &= gTab(6) & "}" & vbCrLf
            str &= gTab(5) & "}" & vbCrLf
            str &= gTab(4) & "}" & vbCrLf
            str &= gTab(4) & "if( add ){" & vbCrLf
            str &= gTab(5) & "selHaiso.append($(""<option>"").html(text).val(code));" & vbCrLf
            str &= gTab(4) & "}" & vbCrLf
            str &= gTab(3) & "}" & vbCrLf
            str &= gTab(2) & "});" & vbCrLf

            str &= gTab(1) & "});" & vbCrLf
            str &= gTab(0) & "</script>" & vbCrLf

        End If

        setReplace_Value("%HAISO_FILTER%", str)

    End Sub


    ''' <summary>
    ''' MSDからマスタ情報を取得しなかった場合、チェック処理を行う
    ''' </summary>
    ''' <param name="errmsg">create_InputForm()にて定義したerrMsg</param>
    ''' <returns>True:処理を続ける　False:処理を中断する</returns>
    Private Function checkProductMSD(ByRef errmsg As StringBuilder, dbMSD As clsMSDTable) As Boolean
        ' Returns True to continue processing and False to stop. On False, one message token has
        ' been appended to errmsg.
        clsLog.Debug("START", Nothing)

        '枚数マスター設定を使用しない場合は処理を終了する
        If Not (Me("iProductMasterFlg").Equals("1")) Then
            ' Any value of iProductMasterFlg other than exactly "1" skips the check and lets
            ' processing continue.
            checkProductMSD = True
            Exit Function
        End If

        ' The result defaults to False and turns True only when a product code is found.
        checkProductMSD = False

        Dim omoteP As Integer = 0
        Dim uraP As Integer = 0
        Dim dcResult As Dictionary(Of String, String)

        '表裏の値を取得
        For Each dataRow As DataRow In dbMSD.TableValue.Rows
            ' The first row with a nonzero pattern goes to omoteP, and every later row overwrites
            ' uraP. Rows with patterns 5 and 7 give omoteP=5 and uraP=7. A single row gives
            ' uraP=0, and no rows leave both at 0. Integer.Parse throws if lPatternID is not
            ' numeric.
            If omoteP.Equals(0) Then
                omoteP = Integer.Parse(dataRow("lPatternID"))
            Else
                uraP = Integer.Parse(dataRow("lPatternID"))
            End If
        Next

        clsLog.Debug("omoteP=" & omoteP, Nothing)
        clsLog.Debug("uraP  =" & uraP, Nothing)

        ' The product is looked up by the login admin's organisation ID and the two pattern IDs.
        dcResult = clsWebCommon.getProductRow(_dc_loginADM("sOrgaID"), omoteP, uraP, Nothing, Nothing, DBConnection)

        ' An empty product code counts as not found. The returned dictionary must contain
        ' sProductCode, or the indexer throws KeyNotFoundException.
        If Not (dcResult("sProductCode").Equals("")) Then
            checkProductMSD = True
        Else
            errmsg.AppendLine("%Edit_ResultApply_Msg_Err004%")
        End If

        clsLog.Debug("E N D", Nothing)

    End Function

    ''' <summary>
    ''' 入力値を初期値に戻す
    ''' </summary>
    ''' <param name="inputFormMSD">フォームMSD値が格納されているDict</param>
    Private Sub resetMSDValue(ByRef inputFormMSD As Dictionary(Of String, String))

        '-----------------------------------------------------------------------------------------------
        '全体で発注処理に対して入力値を初期値に戻す

        If clsSettingXML._dcXMLValue(ConfigKeys.ResetMSDInputValue).Equals("ON") Then
            '処理中ステータスの場合
            If inputFormMSD(MSD.lOrderStatus).Equals("0") Then
                ' Runs only when the order status is "0". The clearing edits the caller's
                ' dictionary in place. Numeric fields are reset to "0" and text fields to an empty
                ' string.
                clsLog.Debug("申請時に入力値を初期値に戻すモードがONのため、MSD情報をクリアする", Nothing)
                '承認者
                inputFormMSD(MSD.sShoninSyainNo) = ""
                '部門決裁者
                inputFormMSD(MSD.lMoskmNum) = "0"
                '備考
                inputFormMSD(MSD.sBikoHacchu) = ""
                '配送先コード
                inputFormMSD(MSD.sHaisoCode) = ""
                '配送先-住所1
                inputFormMSD(MSD.sHaisoAdd1) = ""
                '配送先-住所2
                inputFormMSD(MSD.sHaisoAdd2) = ""
                '配送先-住所3
                inputFormMSD(MSD.sHaisoAdd3) = ""
                '請求先コード
                inputFormMSD(MSD.sSeikyuCode) = ""
                '原価部門コード
                inputFormMSD(MSD.sGenkaCode) = ""
                '請求先社員番号
                inputFormMSD(MSD.sSeikyuSyainNo) = ""
                '配送先区分
                inputFormMSD(MSD.lHaisoType) = "0"
            End If
        End If

        '-----------------------------------------------------------------------------------------------
        '申請時に配送先の入力項目を初期化する
        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiHaisoReset).Equals("ON") Then
            ' This block is independent of the one above, and both can run. Together they clear
            ' the overlapping delivery fields twice. This block also clears the name, send name,
            ' postal code and contact, which the first block leaves alone.
            If inputFormMSD(MSD.lOrderStatus).Equals("0") Then
                clsLog.Debug("申請時に入力値を初期値に戻すモードがONのため、MSD情報をクリアする", Nothing)
                '配送先コード
                inputFormMSD(MSD.sHaisoCode) = ""
                '配送先名
                inputFormMSD(MSD.sHaisoName) = ""
                '配送先名（送り状）
                inputFormMSD(MSD.sHaisoSendName) = ""
                '配送先--郵便番号
                inputFormMSD(MSD.sHaisoYubin) = ""
                '配送先-住所1
                inputFormMSD(MSD.sHaisoAdd1) = ""
                '配送先-住所2
                inputFormMSD(MSD.sHaisoAdd2) = ""
                '配送先-住所3
                inputFormMSD(MSD.sHaisoAdd3) = ""
                '配送先--連絡先
                inputFormMSD(MSD.sHaisoContact) = ""

                '【設定】配送先依頼書選択機能
                If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                    ' The delivery type is reset to an empty string, unlike lHaisoType above,
                    ' which is reset to "0".
                    inputFormMSD(MSD.lDeliveryType) = ""
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' 選択された配送先区分のコードが含まれているレコードを取得
    ''' </summary>
    ''' <param name="sDBCol">検索カラム配列</param>
    ''' <param name="sKanriID">
    '''<p>
    ''' 管理ID。
    ''' 主に部門コードを想定。
    '''</p>
    ''' <p>例）3010|00006|14工場|13|5000</p>
    ''' </param>
    ''' <returns>sWhere：複数検索SQL文字列</returns>
    Public Shared Function gMakeSQLKanriIDMulti(ByVal sDBCol As String, ByVal sKanriID As String) As String

        Dim sArray As String()  '部門names

        Dim l As Integer
        Dim lMax As Long
        Dim sWhere As String = ""

        clsLog.Debug("sKanriID=" & sKanriID, Nothing)

        ' VB's Split returns one empty element for an empty string, so the loop below always runs
        ' at least once.
        sArray = Split(sKanriID, "|")

        lMax = UBound(sArray)
        clsLog.Debug(" lMax=" & lMax, Nothing)

        ' The fragment begins with " AND (", so the caller must append it to a query that already
        ' has a WHERE clause.
        sWhere &= " AND ("

        ' First matches the column against the whole pipe-joined input. Each value goes through
        ' clsCommon.sqlStrFilter, but sDBCol is concatenated as it is, so callers must pass a
        ' column name and not user input.
        sWhere &= sDBCol & " = '" & clsCommon.sqlStrFilter(sKanriID, False) & "' or "
        For l = 0 To lMax
            ' The first iteration adds no separator because the previous line already ends in " or
            ' ". Later iterations add " or " here, because each iteration's last term below has no
            ' trailing "or".
            If l <> 0 Then
                sWhere &= " or "
            End If
            ' For each code, the four tests match a column holding a pipe-delimited list that
            ' contains the code as the whole value, the first item, the last item or a middle
            ' item. Example: sKanriID "A|B" yields = 'A|B', then = 'A', like 'A|%', like '%|A',
            ' like '%|A|%', and the same four tests for B.
            sWhere &= sDBCol & " = '" & clsCommon.sqlStrFilter(sArray(l), False) & "' or "
            sWhere &= sDBCol & " like '" & clsCommon.sqlStrFilter(sArray(l), False) & "|%' or "
            sWhere &= sDBCol & " like '%|" & clsCommon.sqlStrFilter(sArray(l), False) & "' or "
            sWhere &= sDBCol & " like '%|" & clsCommon.sqlStrFilter(sArray(l), False) & "|%'"
        Next

        sWhere &= ") "

        clsLog.Debug("sWhere=" & sWhere, Nothing)

        Return sWhere

    End Function


    ''' <summary>
    ''' 【MY+対応】費用負担選択用HTML作成
    ''' </summary>
    Protected Sub make_HiyoFutanHtml()

        Dim retHtml As String = ""
        Dim onLoad As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then

            ' Index 0 is unused. Index 1 is personal cost (value 1) and index 2 is corporate cost
            ' (value 2), and personal is checked by default.
            Dim li_Futan As String() = {"", "checked", ""}

            'OGM.lHiyoFutan
            Select Case _dc_loginOGM(OGM.lHiyoFutan)
                ' An organisation default of "2" moves the check to corporate.
                Case "2"
                    li_Futan(1) = ""
                    li_Futan(2) = "checked"
            End Select


            'MSD.lHiyoFutan
            Select Case Me("lHiyoFutan")
                ' Only a request value of "2" changes the selection here. Any other value keeps
                ' whatever the organisation default left.
                Case "2"
                    li_Futan(1) = ""
                    li_Futan(2) = "checked"
            End Select

            '承認モード
            Select Case True
                ' In approval mode both retHtml and onLoad stay empty, so no radio group is shown
                ' and no HiyoFutanChange call runs on load.
                Case Me("mode").Equals("approval")
                    '承認時は表示しない

                Case Else
                    retHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                    retHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_HiyoFutan%</label>" & vbCrLf
                    retHtml &= gTab(3) & "<div class=""col-md-9"">" & vbCrLf
                    retHtml &= gTab(4) & "<div class=""formbox-radio-inline"">" & vbCrLf
                    ' Organisation value "1" shows only personal, "2" only corporate, and "3"
                    ' both. Any other value produces an empty radio group.
                    Select Case _dc_loginOGM(OGM.lHiyoFutan)
                        Case "1", "3"
                            ' The onchange handler is added only when the organisation's
                            ' iSelectShonin is "1". The ids lHiyoFutan0 and lHiyoFutan1 are what
                            ' the check script looks up.
                            retHtml &= gTab(5) & "<label class=""label-radio"" for=""lHiyoFutan0""><input class=""lHiyoFutan"" type=""radio"" name=""lHiyoFutan"" id=""lHiyoFutan0"" " & IIf(dc_loginOGM(OGM.iSelectShonin) = "1", "onchange=""JavaScript:HiyoFutanChange(1);""", "") & " value=""1"" " & li_Futan(1) & ">個人負担</label>" & vbCrLf
                    End Select
                    Select Case _dc_loginOGM(OGM.lHiyoFutan)
                        Case "2", "3"
                            retHtml &= gTab(5) & "<label class=""label-radio"" for=""lHiyoFutan1""><input class=""lHiyoFutan"" type=""radio"" name=""lHiyoFutan"" id=""lHiyoFutan1"" " & IIf(dc_loginOGM(OGM.iSelectShonin) = "1", "onchange=""JavaScript:HiyoFutanChange(2);""", "") & " value=""2"" " & li_Futan(2) & ">企業負担</label>" & vbCrLf
                    End Select
                    retHtml &= gTab(4) & "</div>" & vbCrLf
                    retHtml &= gTab(3) & "</div>" & vbCrLf
                    retHtml &= gTab(2) & "</div>" & vbCrLf
                    retHtml &= gTab(2) & "<hr class=""form-divider"" style=""height: 1px;border: none;margin: 20px 0;border-top: 1px solid #dedede;"">" & vbCrLf

                    ' The on-load call uses the request value first, and falls back to the
                    ' organisation default when the request value is neither "1" nor "2". Example:
                    ' an empty request value with organisation value "3" gives HiyoFutanChange(1).
                    Select Case Me("lHiyoFutan")
                        Case "1"
                            onLoad = "HiyoFutanChange(1);"
                        Case "2"
                            onLoad = "HiyoFutanChange(2);"
                        Case Else
                            'OGM.lHiyoFutan
                            Select Case _dc_loginOGM(OGM.lHiyoFutan)
                                Case "2"
                                    onLoad = "HiyoFutanChange(2);"
                                Case Else
                                    onLoad = "HiyoFutanChange(1);"
                            End Select
                    End Select
            End Select

        End If

        ' Both tokens are replaced even when the feature is off or approval mode is active, in
        ' those cases with empty strings.
        Call setReplace_Value("%HIYOFUTAN%", retHtml)
        Call setReplace_Value("%OnLoadHiyoFutan%", onLoad)

    End Sub

    ''' <summary>
    ''' 【MY+対応】拠点コード作成
    ''' </summary>
    ''' <returns>retHtml：HTML</returns>
    Protected Function make_KyotenCodeMYHtml(ByVal index As Integer, ByRef inputFormMSD As Dictionary(Of String, String)) As String

        '拠点コードHTML
        make_KyotenCodeMYHtml = ""

        '【MY+】拠点マスター機能（拠点情報を表示する）
        Dim Kyoten_Detail_Js As String = ""

        '拠点コードを判定する
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then

            ' Both values are HTML-encoded before they go into value attributes of the generated
            ' inputs.
            Dim sKyotenCode As String = ""
            Dim sKyotenName As String = ""

            ' Approval mode shows the saved values as they are, even if empty. Other modes fill in
            ' any missing value from the employee's ADM record.
            Select Case Me("mode")
                '承認時
                Case Is = "approval"
                    sKyotenCode = HttpUtility.HtmlEncode(backBrowserData(inputFormMSD, "sKyotenCode", index))
                    sKyotenName = HttpUtility.HtmlEncode(backBrowserData(inputFormMSD, "sKyotenName", index))

                    'その他
                Case Else
                    sKyotenCode = HttpUtility.HtmlEncode(backBrowserData(inputFormMSD, "sKyotenCode", index))
                    sKyotenName = HttpUtility.HtmlEncode(backBrowserData(inputFormMSD, "sKyotenName", index))

                    '拠点名が入力されていなければ初期値としてADMより取得する
                    If sKyotenCode = "" Or sKyotenName = "" Then
                        ' ADM is searched by the form's organisation ID and employee number, and
                        ' only the first row is used.
                        Dim dbADM As New clsDataTable(ADM.tableName, Nothing)
                        Dim dcSearch As New Dictionary(Of String, String)
                        dcSearch.Add(MSD.sOrgaID, DBNull2String(inputFormMSD.Item(MSD.sOrgaID)))
                        dcSearch.Add(MSD.sSyainNo, DBNull2String(inputFormMSD.Item(MSD.sSyainNo)))

                        dbADM.DBSelect(dbADM.createWhere(dcSearch, False, True, True, False), "", "", Nothing, 0, True)

                        ' Each field is filled only when it is empty, so a code the user entered
                        ' is kept while a missing name is taken from sBusho.
                        If dbADM.TableValue.Rows.Count > 0 Then
                            If sKyotenCode = "" Then
                                sKyotenCode = HttpUtility.HtmlEncode(CStr(dbADM.TableValue.Rows(0)("sKyotenCode")))
                            End If
                            If sKyotenName = "" Then
                                sKyotenName = HttpUtility.HtmlEncode(CStr(dbADM.TableValue.Rows(0)("sBusho")))
                            End If
                        End If

                    End If

            End Select

            '拠点コード
            make_KyotenCodeMYHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_KyotenCode%</label>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
            ' Every row reuses the name sKyotenCode, so on multi-row forms the check script reads
            ' them as an array. The onKeyUp call passes this row's index to SetKyotenName.
            make_KyotenCodeMYHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""6"" name=""sKyotenCode"" value=""" & sKyotenCode & """ onKeyUp=""javascript:SetKyotenName(" & CStr(index) & ");"">" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(4) & "<br>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(4) & "<label style=""color:#ff0000; margin-top: 5px;"">※「請求先コード」が異なる場合は書換をしてください。<br>請求書誤発送の原因となるので、入力間違いにご注意ください。</label>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(3) & "</div>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(2) & "</div>" & vbCrLf

            '拠点名称
            make_KyotenCodeMYHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_KyotenName%</label>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
            ' The name box is readonly, so it is filled only by the server value or by script.
            make_KyotenCodeMYHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""100"" name=""sKyotenName"" value=""" & sKyotenName & """ readonly>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(3) & "</div>" & vbCrLf
            make_KyotenCodeMYHtml &= gTab(2) & "</div>" & vbCrLf

            Dim sOrgaID As String = _dc_loginOGM(OGM.sOrgaID)
            ' The script is looked up per organisation, under js\<org>\<org>_KyotenMasterMY.js in
            ' the base directory, and the tag is emitted only if that file exists.
            Dim srcPath As String = getBaseDirectory() & "js\" & sOrgaID & "\" & sOrgaID & "_KyotenMasterMY" & ".js"

            If File.Exists(srcPath) Then
                Kyoten_Detail_Js = "<script src=""../js/" & sOrgaID + "/" & sOrgaID & "_KyotenMasterMY" & ".js""></script>"
            End If
        End If

        ' This replacement is a side effect beside the returned HTML. Calling the function once
        ' per row writes the same value each time, and the token is cleared when the setting is
        ' off.
        Call setReplace_Value("%MYKyotenMasterJS%", Kyoten_Detail_Js)

    End Function

    ''' <summary>
    ''' 【MY+対応】拠点コードチェックスクリプト作成
    ''' </summary>
    Protected Sub make_KyotenCodeMYCheckScript()

        Dim sScript As String = ""
        Dim isExistJs As Boolean = False

        '拠点コードを判定する
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
            ' The emitted statements are inserted into a page validation routine. They use arrFlg,
            ' chkCnt, sErrMsg, bytelength and document.frm without declaring them, so the routine
            ' must have these in scope.
            sScript &= gTab(2) & "var kyoten = """";" & vbCrLf
            sScript &= gTab(2) & "var HiyoFutan = """";" & vbCrLf
            sScript &= gTab(2) & "let elements;" & vbCrLf
            Dim sOrgaID As String = _dc_loginOGM(OGM.sOrgaID)

            Dim LoadHfCode1 As String = _dc_loginOGM(OGM.lHiyoFutan)
            ' This is the same path make_KyotenCodeMYHtml checks, so CheckKyotenCode is only
            ' called when the script that provides it is included.
            Dim jsFilePath2 As String = getBaseDirectory() & "js\" & sOrgaID & "\" & sOrgaID & "_KyotenMasterMY" & ".js"

            If File.Exists(jsFilePath2) Then
                isExistJs = True
            End If

            '承認モード
            Select Case True
                '承認時は制御を変更する費用負担：個人負担　は選択出来ない制御する
                Case Me("mode").Equals("approval")
                    ' In approval mode the cost bearer is fixed at "2", so the restricted-code
                    ' check always applies.
                    sScript &= gTab(2) & "HiyoFutan=""2"";" & vbCrLf
                    'other
                Case Else
                    ' Reads the checked radio button, but only for the ids that make_HiyoFutanHtml
                    ' rendered for the same organisation value. getElementById would return null
                    ' for a button that was not rendered, so these case sets must match that
                    ' method's.
                    sScript &= gTab(2) & "HiyoFutan="""";" & vbCrLf
                    Select Case LoadHfCode1
                        '費用負担情報の種類＝個人負担、個人負担/企業負担
                        Case "1", "3"
                            sScript &= gTab(2) & "elements = document.getElementById('lHiyoFutan0');" & vbCrLf
                            sScript &= gTab(2) & "if (elements.checked){" & vbCrLf
                            sScript &= gTab(3) & "HiyoFutan = elements.value;" & vbCrLf
                            sScript &= gTab(2) & "}" & vbCrLf
                    End Select
                    Select Case LoadHfCode1
                        '費用負担情報の種類＝企業負担、個人負担/企業負担
                        Case "2", "3"
                            sScript &= gTab(2) & "elements = document.getElementById('lHiyoFutan1');" & vbCrLf
                            sScript &= gTab(2) & "if (elements.checked){" & vbCrLf
                            sScript &= gTab(3) & "HiyoFutan = elements.value;" & vbCrLf
                            sScript &= gTab(2) & "}" & vbCrLf
                    End Select
            End Select

            ' When arrFlg is true, the fields are arrays and each message is prefixed with the row
            ' number i+1. Otherwise a single field is checked.
            sScript &= gTab(2) & "if (arrFlg) {" & vbCrLf
            sScript &= gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            sScript &= gTab(4) & "if (document.frm.sKyotenCode[i].value == """"){" & vbCrLf
            sScript &= gTab(5) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""拠点コードが入力されていません。"";" & vbCrLf
            sScript &= gTab(4) & "} else {" & vbCrLf
            ' The code must have a byte length of exactly 5. An empty code only gets the "not
            ' entered" message, because it is handled in the other branch.
            sScript &= gTab(5) & "if (bytelength(document.frm.sKyotenCode[i].value) != 5 ){" & vbCrLf
            sScript &= gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""拠点コードは半角5文字で入力してください。"";" & vbCrLf
            sScript &= gTab(5) & "}" & vbCrLf
            If isExistJs Then
                ' An unknown code, where CheckKyotenCode returns an empty string, is rejected only
                ' under corporate cost. Example: HiyoFutan "1" with an unknown code adds no error,
                ' while HiyoFutan "2" adds one.
                sScript &= gTab(5) & "kyoten = CheckKyotenCode(document.frm.sKyotenCode[i].value);" & vbCrLf
                sScript &= gTab(5) & "if (kyoten == """" && HiyoFutan == ""2"" ){" & vbCrLf
                sScript &= gTab(6) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""指定できない拠点コードが入力されています。"";" & vbCrLf
                sScript &= gTab(5) & "}" & vbCrLf
            End If
            sScript &= gTab(4) & "}" & vbCrLf
            sScript &= gTab(4) & "if (document.frm.sKyotenName[i].value == """"){" & vbCrLf
            sScript &= gTab(5) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + ""拠点名が入力されていません。"";" & vbCrLf
            sScript &= gTab(4) & "}" & vbCrLf

            sScript &= gTab(3) & "}" & vbCrLf
            sScript &= gTab(2) & "}else{" & vbCrLf
            ' The single-row branch repeats the same three checks without row numbers in the
            ' messages.
            sScript &= gTab(3) & "if (document.frm.sKyotenCode.value == """"){" & vbCrLf
            sScript &= gTab(4) & "sErrMsg += ""\n"" + ""拠点コードが入力されていません。"";" & vbCrLf
            sScript &= gTab(3) & "} else {" & vbCrLf
            sScript &= gTab(3) & "if (bytelength(document.frm.sKyotenCode.value) != 5 ){" & vbCrLf
            sScript &= gTab(4) & "sErrMsg += ""\n"" + ""拠点コードは半角5文字で入力してください。"";" & vbCrLf
            sScript &= gTab(3) & "}" & vbCrLf
            If isExistJs Then
                sScript &= gTab(3) & "kyoten = CheckKyotenCode(document.frm.sKyotenCode.value);" & vbCrLf
                sScript &= gTab(4) & "if (kyoten == """" && HiyoFutan == ""2"" ){" & vbCrLf
                sScript &= gTab(5) & "sErrMsg += ""\n"" + ""指定できない拠点コードが入力されています。"";" & vbCrLf
                sScript &= gTab(4) & "}" & vbCrLf
            End If
            sScript &= gTab(3) & "}" & vbCrLf
            sScript &= gTab(3) & "if (document.frm.sKyotenName.value == """"){" & vbCrLf
            sScript &= gTab(4) & "sErrMsg += ""\n"" + ""拠点名が入力されていません。"";" & vbCrLf
            sScript &= gTab(3) & "}" & vbCrLf
            sScript &= gTab(2) & "}" & vbCrLf
        End If

        ' The token is cleared when the setting is off, so no kyoten checks are added to the
        ' validation routine.
        Call setReplace_Value("%KYOTENCODECHECKSCRIPT%", sScript)

    End Sub

    ''' <summary>
    ''' 社員番号変更モードの保持
    ''' </summary>
    Protected Sub set_EditChangeSyainNo()
        Dim sHtml As String = String.Empty
        ' The hidden field is emitted only when the request carries mode "1", the setting is ON
        ' and the organisation allows the change. This carries the employee-change mode to the
        ' next post.
        If Me("Edit_ChangeSyain_Mode").Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            If _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
                sHtml = "<input type=""hidden"" name=""Edit_ChangeSyain_Mode"" value=""1"">"
            End If
        End If
        Call setReplace_Value("%hidden_Edit_ChangeSyain_Mode%", sHtml)
    End Sub

#End Region

End Class
