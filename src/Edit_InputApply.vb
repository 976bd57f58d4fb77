' Builds the Edit_InputApply.html page by filling template tokens through setReplace_Value.
' mainProc drives the work: it first splits every browser value into splitBrowseData, may stop
' early on the product check, and then calls a fixed series of builder methods. set_CheckPreview
' emits the preview flags and the previous-department and previous-employee lists, so lstPrevO and
' lstPrevU must be filled before it runs with the preview settings ON. make_FennevanInputForm
' emits an optional block of HTML input fields.
Imports BizCardWEB.clsOrderReadCSV

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

    ''' <summary>
    ''' 前回部門 リスト
    ''' </summary>
    ''' <remarks></remarks>
    Protected lstPrevO As List(Of String)

    ''' <summary>
    ''' 前回社員 リスト
    ''' </summary>
    ''' <remarks></remarks>
    Protected lstPrevU As List(Of String)

    ''' <summary>
    ''' browseDataを,で分割したデータ
    ''' </summary>
    ''' <remarks></remarks>
    Protected splitBrowseData As Dictionary(Of String, List(Of String))


    Dim dbMSD As clsMSDTable
    ''' <summary>
    ''' 部門ごと設定
    ''' </summary>
    ''' <remarks></remarks>
    Dim dbKGM As clsDataTable = Nothing
    ''' <summary>
    ''' 運賃種別
    ''' </summary>
    ''' <remarks></remarks>
    Dim dbHaiso As clsDataTable = Nothing
    ''' <summary>
    ''' 請求書欄
    ''' </summary>
    ''' <remarks></remarks>
    Dim dbSeikyu As clsDataTable = Nothing

    ''' <summary>
    ''' Order matters here: split_browseData runs before every builder, and the backPage rewrite
    ''' happens before setBackURL, setReturnValue and setRedirect are called.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "Edit_InputApply.html"

        setReplace_Value("%sOrgaID%", System.Web.HttpUtility.HtmlEncode(Me._browserData("sOrgaID")))

        split_browseData()

        ' 商品選択は必須チェックを行う場合、入力チェック
        If (Me._browserData("iProductMasterFlg").Equals("1")) Then
            ' When iProductMasterFlg is "1" and check_Product returns False, the sub returns at
            ' once, so none of the later placeholders are set.
            If Me.check_Product() = False Then
                '商品情報が選択されていない時
                Exit Sub
            End If
        End If

        ' The setting must equal "ON" exactly, since Equals is case-sensitive.
        If (clsSettingXML._dcXMLValue(ConfigKeys.OmoteUraLofSizeCheck).Equals("ON")) Then
            Me.check_OmoteUraLofSize()
        End If

        make_FennevanInputForm()

        make_HiyoFutanHtml()
        make_InputApplyForm()
        setSelectShoninProc()
        make_FennevanCheckScript()
        make_KyotenCodeMYCheckScript()
        Me.make_HaisoCheckScript()
        Me.make_HaisoType()
        make_SeikyuCheckScript()

        ' OrderNo.の説明文
        Me.make_titleStr()

        Me.make_DataCopyProc()

        Me.set_HaisoMax()

        Me.HaisoFilter()

        ' 編集画面での社員欄の変更　KGM_Jisha　sJishaSysGUID がなければ表示されない（sGuid 　ユーザ指定不可)
        Me.set_EditChangeSyainNo()
        ' 資材新フロー（配送方法として「資材」がある時に選択可にする>KGM）
        Me.make_NorrarixDeliveryTypeScript()

        Me.make_InputTempFile()
        meke_PreviewCheckMsg()

        ' A back link to Edit.aspx without an Edit_Mode parameter gets Edit_Mode=4 appended, using
        ' "?" or "&" as needed. For example, "Edit.aspx" becomes "Edit.aspx?Edit_Mode=4" and
        ' "Edit.aspx?id=5" becomes "Edit.aspx?id=5&Edit_Mode=4". A link that already has
        ' Edit_Mode= is left unchanged.
        Dim sbackPage As String = Me._browserData("backPage")
        If sbackPage.IndexOf("Edit.aspx") <> -1 Then
            If sbackPage.IndexOf("Edit_Mode=") = -1 Then
                If sbackPage.IndexOf("?") = -1 Then
                    sbackPage &= "?Edit_Mode=4"
                Else
                    sbackPage &= "&Edit_Mode=4"
                End If
                ' The value is read from _browserData but written back to browserData, with the
                ' old entry removed first so that the Add does not meet an existing backPage key.
                browserData.Remove("backPage")
                browserData.Add("backPage", sbackPage)
            End If
        End If
        Me.setBackURL()

        Me.setReturnValue()

        Me.setRedirect()

        replace_haisoColumn()

        replace_seikyuColumn()

        ' 検索時のオーダーステータス
        Me.setReplace_Value("%Search_OrderStatus%", System.Web.HttpUtility.HtmlEncode(Me._browserData("Search_OrderStatus")))

    End Sub

    ''' <summary>
    ''' チェックプレビューを作成
    ''' </summary>
    ''' <param name="iPreviewCount"></param>
    ''' <remarks></remarks>
    Protected Sub set_CheckPreview(ByVal iPreviewCount As Integer)
        ' By default the preview block is wrapped in "<!--" and "-->" and both lists stay empty.
        ' This only changes when EditInputApply_ShinseiUntilCheckAllPreview or
        ' EditInputApply_ShinseiPreview is ON.
        Dim sCheckPreview_S As String = "<!--"
        Dim sCheckPreview_E As String = "-->"
        Dim sOnLoad_CheckPreview As String = ""
        Dim sCheckPreview_element As String = ""
        Dim sPrevO_List As String = ""
        Dim sPrevU_List As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreview).Equals("ON") _
                Or clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiPreview).Equals("ON") Then
            sCheckPreview_S = ""
            sCheckPreview_E = ""
            Dim bBckFromOIC As String = Me._browserData("backFromOrderInfomationConfirm")
            Dim sMode As String = Me._browserData("mode")
            ' The onload call survives only when ShinseiPreview is not ON, PreviewInputApply is
            ' not "1", and the page did not come back from order-information confirmation. In
            ' approval mode, ShoninUntilCheckAllPreview must also be ON.
            sOnLoad_CheckPreview = "CheckPreviewDone(-1,'');"
            If clsSettingXML._dcXMLValue(ConfigKeys.PreviewInputApply) = "1" Then
                sOnLoad_CheckPreview = ""
            End If
            If bBckFromOIC = "1" Then
                sOnLoad_CheckPreview = ""
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiPreview).Equals("ON") Then
                sOnLoad_CheckPreview = ""
            End If
            If (sMode = "approval") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShoninUntilCheckAllPreview).Equals("ON") Then
                    '申請後、現在の優先度より下の優先度のオーダー全てのプレビュー表示をする（承認→申請する場合）場合
                Else
                    '承認の場合かつ設定ONの時、チェックプレビューは行わない
                    sOnLoad_CheckPreview = ""
                End If
            End If
            ' The bounds are inclusive, so iPreviewCount + 1 flags are written. For example, 2
            ' with every flag false gives "false,false,false", and a negative count gives an empty
            ' string.
            For i As Integer = 0 To iPreviewCount
                If sCheckPreview_element <> "" Then
                    sCheckPreview_element &= ","
                End If
                ' With ShoninUntilCheckAllPreview ON, a flag is true only when the page came back
                ' from confirmation. Otherwise it is true when ShinseiPreview is ON, when the page
                ' came back, or in approval mode, and false in every other case.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShoninUntilCheckAllPreview).Equals("ON") Then
                    '申請後、現在の優先度より下の優先度のオーダー全てのプレビュー表示をする（承認→申請する場合）場合
                    If bBckFromOIC = "1" Then
                        'オーダー情報修正戻り時
                        sCheckPreview_element &= "true"

                    Else
                        sCheckPreview_element &= "false"
                    End If
                Else
                    If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiPreview).Equals("ON") Then
                        'チェックプレビュー表示設定ON時
                        sCheckPreview_element &= "true"

                    ElseIf bBckFromOIC = "1" Or sMode = "approval" Then
                        'オーダー情報修正戻り時又は承認時はプレビュー未チェックにする
                        sCheckPreview_element &= "true"

                    Else
                        sCheckPreview_element &= "false"

                    End If
                End If
            Next

            ' Each entry is wrapped in single quotes and followed by a newline, with a comma
            ' before every entry after the first. For example, A and B give "'A'" + newline +
            ' ",'B'" + newline.
            For Each s As String In lstPrevO
                If sPrevO_List <> "" Then
                    sPrevO_List &= ","
                End If
                sPrevO_List &= "'" & s & "'" & vbNewLine
            Next

            For Each s As String In lstPrevU
                If sPrevU_List <> "" Then
                    sPrevU_List &= ","
                End If
                sPrevU_List &= "'" & s & "'" & vbNewLine
            Next
        End If
        ' 前回部門・社員情報リスト
        Me.setReplace_Value("%PrevO_List%", sPrevO_List)
        Me.setReplace_Value("%PrevU_List%", sPrevU_List)

        Me.setReplace_Value("%OnLoad_CheckPreview%", sOnLoad_CheckPreview)
        Me.setReplace_Value("%CheckPreview_element%", sCheckPreview_element)
        Me.setReplace_Value("%CheckPreview_S%", sCheckPreview_S)
        Me.setReplace_Value("%CheckPreview_E%", sCheckPreview_E)
    End Sub

    ''' <summary>
    ''' splitBrowseDataにbrowseDataをカンマで分割して格納する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub split_browseData()
        ' A new dictionary is created on every call, so a repeated call replaces the earlier split
        ' rather than adding to it.
        splitBrowseData = New Dictionary(Of String, List(Of String))

        For Each key As String In browserData.Keys

            Dim lst As New List(Of String)

            ' Only these seven keys, the order note and the delivery name, postal code, three
            ' address lines and contact, run each piece through clsCommon.decodeEscapeComma after
            ' the split. Every other key keeps the raw pieces.
            If key.Equals(MSD.sBikoHacchu) _
                    Or key.Equals(MSD.sHaisoSendName) _
                    Or key.Equals(MSD.sHaisoYubin) _
                    Or key.Equals(MSD.sHaisoAdd1) _
                    Or key.Equals(MSD.sHaisoAdd2) _
                    Or key.Equals(MSD.sHaisoAdd3) _
                    Or key.Equals(MSD.sHaisoContact) _
                    Then

                ' The split happens before decoding. For example, "a,b" yields two pieces, and
                ' each one is then decoded on its own.
                Dim sp As String() = browserData(key).Split(","c)
                For Each s As String In sp
                    lst.Add(clsCommon.decodeEscapeComma(s))
                Next

            Else
                lst.AddRange(browserData(key).Split(","c))
            End If

            splitBrowseData.Add(key, lst)

        Next

    End Sub


    Protected Sub make_FennevanInputForm()
        Dim s As String = ""
        ' Both tokens default to "//" and are set to an empty string only when the matching part
        ' of the block is built. The other part of the template decides where these tokens appear.
        Dim sFENNEVAN_INPUT As String = "//"
        Dim sFENNEVAN_INPUT_BRIMELIX As String = "//"
        ' The block is built only in approval mode with FennevanProduct ON. Otherwise
        ' %Fennevan_InputForm% gets an empty string.
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct) = "ON" And Me._browserData("mode") = "approval" Then

            s &= clsCommon.gTab(1) & "<div class=""form-body"" style=""border-bottom: 2px solid #dedede;"">" & vbNewLine '<!-- BEGIN プリセット入力項目部分 -->
            s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
            s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%ADM_str_Busho%</label>" & vbNewLine
            s &= clsCommon.gTab(3) & "<div class=""col-md-8 read-only"">" & Me._dc_loginADM(ADM.sBusho) & "</div>" & vbNewLine
            s &= clsCommon.gTab(2) & "</div>" & vbNewLine
            s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
            s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%ADM_str_Name%</label>" & vbNewLine
            s &= clsCommon.gTab(3) & "<div class=""col-md-8 read-only"">" & Me._dc_loginADM(ADM.sNameSei) & " " & Me._dc_loginADM(ADM.sNameMei) & "</div>" & vbNewLine
            s &= clsCommon.gTab(2) & "</div>" & vbNewLine

            '[%Edit_str_TollNo%]

            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
                s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_TollNo%</label>" & vbNewLine
                s &= clsCommon.gTab(3) & "<div class=""col-md-2"">" & vbNewLine

                ' The visible "_text" input and the hidden input carry the same HTML-encoded
                ' browser value under different names. The same pairing is used for the order
                ' number and the delivery date.
                s &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""20"" SIZE=""40"" NAME=""sTollNo_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me._browserData(OGM.sTollNo)) & """>"
                s &= "<input type=""hidden"" NAME=""sTollNo"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me._browserData(OGM.sTollNo)) & """>" & vbNewLine

                s &= clsCommon.gTab(3) & "</div>" & vbNewLine
                s &= clsCommon.gTab(2) & "</div>" & vbNewLine
                sFENNEVAN_INPUT_BRIMELIX = ""
            End If

            s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
            s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%ADM_str_EMail%</label>" & vbNewLine
            s &= clsCommon.gTab(3) & "<div class=""col-md-8 read-only"">" & Me._dc_loginADM(ADM.sEMail) & "</div>" & vbNewLine
            s &= clsCommon.gTab(2) & "</div>" & vbNewLine


            '[%Edit_str_OrderNo%]
            s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
            s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_OrderNo%</label>" & vbNewLine
            s &= clsCommon.gTab(3) & "<div class=""col-md-2"">" & vbNewLine

            s &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""15"" SIZE=""40"" NAME=""sOrderNo_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me._browserData(RRK_EX.sOrderNo)) & """>"
            s &= "<input type=""hidden"" NAME=""sOrderNo"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me._browserData(RRK_EX.sOrderNo)) & """>" & vbNewLine

            s &= clsCommon.gTab(3) & "</div>" & vbNewLine
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                s &= clsCommon.gTab(3) & "<div class=""col-md-7"">※購買注文書と同じ「%Edit_str_OrderNo%」を入れてください。</div>" & vbNewLine
            End If
            s &= clsCommon.gTab(2) & "</div>" & vbNewLine

            '[%Edit_str_Noki%]
            s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">注文年月日</label>" & vbNewLine
            Else
                s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">送付年月日</label>" & vbNewLine
            End If
            ' The date is taken from the server clock at render time and formatted as yyyy/MM/dd,
            ' followed by the full weekday name in parentheses.
            s &= clsCommon.gTab(3) & "<div class=""col-md-8 read-only"">" & Format(Now, "yyyy/MM/dd") _
                                          & "(" & WeekdayName(Weekday(Now, Microsoft.VisualBasic.FirstDayOfWeek.Sunday), False, Microsoft.VisualBasic.FirstDayOfWeek.System) _
                                          & ")</div>" & vbNewLine
            s &= clsCommon.gTab(2) & "</div>" & vbNewLine

            s &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbNewLine
            s &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Noki%</label>" & vbNewLine
            s &= clsCommon.gTab(3) & "<div class=""col-md-2"">" & vbNewLine

            ' The datepicker input has maxlength 10, which matches the length of the yyyy/MM/dd
            ' format described in the note below it.
            s &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control datepicker"" autocomplete=""off"" MAXLENGTH=""10"" SIZE=""40"" NAME=""sNoki_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me._browserData(OGM.sNoki)) & """>"
            s &= "<input type=""hidden"" NAME=""sNoki"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me._browserData(OGM.sNoki)) & """>" & vbNewLine

            s &= clsCommon.gTab(3) & "</div>" & vbNewLine
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                s &= clsCommon.gTab(3) & "<div class=""col-md-7"">※購買注文書と同じ「%Edit_str_Noki%」を入れてください。</div>" & vbNewLine
            Else
                s &= clsCommon.gTab(3) & "<div class=""col-md-7"">※納期は注文日を含めて５営業日を確保願います。</div>" & vbNewLine
            End If
            s &= clsCommon.gTab(3) & "<div class=""col-md-7"">※日付を直接入力する場合は9999/99/99形式で入力してください。</div>" & vbNewLine
            s &= clsCommon.gTab(2) & "</div>" & vbNewLine

            s &= clsCommon.gTab(1) & "</div>" & vbNewLine

            ' This token is cleared only after the whole block is built, so it stays "//" whenever
            ' the setting or the mode check fails.
            sFENNEVAN_INPUT = ""

        End If

        ' All three tokens are set on every call: with built values when the block is made, and
        ' otherwise with "//", "//" and an empty string.
        Me.setReplace_Value("%FENNEVAN_INPUT_BRIMELIX%", sFENNEVAN_INPUT_BRIMELIX)
        Me.setReplace_Value("%FENNEVAN_INPUT%", sFENNEVAN_INPUT)
        Me.setReplace_Value("%Fennevan_InputForm%", s)
    End Sub

End Class
