Imports System.DirectoryServices
Imports Ionic.Zip
Imports System.IO
Imports System.Text
Imports System.Web

Public Class RRK_List : Inherits List_PageBase

    ''' <summary>
    ''' Both constants are compared with a cell value formatted as "yyyy/MM/dd HH:mm:ss" in set_Date
    ''' and set_makeDate. A cell that matches either one is shown as a full-width blank instead of a
    ''' date. The comment on the second constant ties it to a second environment.
    ''' </summary>
    Const DATE_INT As String = "1899/12/30 00:00:00"    '定数宣言
    Const DATE_INT2 As String = "1900/01/01 00:00:00"   '定数宣言(40番環境用)

    ''' <summary>
    ''' Runs in a fixed order. setBackValue and makeListHead must run before Make_ListHTML:
    ''' makeListHead returns the column definitions that Make_ListHTML needs, and both methods fill
    ''' template placeholders as side effects. The comment-marker placeholders set afterwards only
    ''' show or hide template sections, so they do not depend on the row data.
    ''' </summary>
    Public Overrides Sub mainProc()

        HTMLFileName = "RRK_List.html"
        reURL()
        setBackValue()
        Dim lList As List(Of List(Of String)) = New List(Of List(Of String))
        ' makeListHead returns a new list, so the empty list created on the line above is simply
        ' replaced.
        lList = makeListHead()

        Dim where As Dictionary(Of String, String) = New Dictionary(Of String, String)
        where.Add("lSort", "%RRK_str_Sort%")

        ' nMax stays 0 when the RRKListMax setting is not numeric. In that case 0, not a parsed
        ' value, is passed to Make_ListHTML as the page size.
        Dim nMax As Integer = 0
        If IsNumeric(clsSettingXML._dcXMLValue(ConfigKeys.RRKListMax)) Then
            nMax = CInt(clsSettingXML._dcXMLValue(ConfigKeys.RRKListMax))
            clsLog.Debug("履歴一覧の1ページ当たりの表示件数設定 : " & nMax.ToString)
        End If

        Dim tableEndNum As Integer
        ' tableEndNum is 2 when isHiddenBox() is True (the selection column is hidden) and 1
        ' otherwise. It is passed to Make_ListHTML together with the column list.
        If isHiddenBox() Then
            tableEndNum = 2
        Else
            tableEndNum = 1
        End If
        ' The third argument is Nothing and the row limit is nMax. The table name comes from
        ' RRK_EX.
        Make_ListHTML(RRK_EX.tableName, lList, Nothing, tableEndNum, nMax)

        '2020/06/30 <Mod Start> 改善対応(全選択ボタンの制御)
        '一括削除ボタン(隠し)
        Dim bDeleteAuth As String = "<!--"
        Dim aDeleteAuth As String = "-->"
        ' isHiddenBox(True) applies only the competence-3 / organization-"0" rule, so the
        ' bulk-delete section is shown only to those users. The notification rule for competence 2
        ' and 5 does not apply here.
        If isHiddenBox(True) = False Then
            bDeleteAuth = ""
            aDeleteAuth = ""
        End If
        setReplace_Value("%DELETEBUTTON_S%", bDeleteAuth)
        setReplace_Value("%DELETEBUTTON_E%", aDeleteAuth)
        '全選択ボタン
        Dim bAllSelectButtonAuth As String = "<!--"
        Dim aAllSelectButtonAuth As String = "-->"
        ' The select-all button uses isHiddenBox() without arguments. When RirekiNohinNotification
        ' is ON, it is also shown to competence 2 and 5 users, who do not get the bulk-delete
        ' button.
        If isHiddenBox() = False Then
            bAllSelectButtonAuth = ""
            aAllSelectButtonAuth = ""
        End If
        setReplace_Value("%ALLSELECTBUTTON_S%", bAllSelectButtonAuth)
        setReplace_Value("%ALLSELECTBUTTON_E%", aAllSelectButtonAuth)
        '2020/06/30 <Mod End> 改善対応(全選択ボタンの制御)

        setEDIValue()

        '検収部分を作る
        Dim bAcceptanceButtonAuth As String = ""
        Dim aAcceptanceButtonAuth As String = ""
        ' The acceptance section is wrapped in "<!--" / "-->" unless the Acceptance setting is
        ' exactly "ON". Empty markers leave the template section visible.
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") = False Then
            bAcceptanceButtonAuth = "<!--"
            aAcceptanceButtonAuth = "-->"
        End If
        ' Even with Acceptance ON, a user from a specific organization (sOrgaID not "0") sees the
        ' section only if that organization has iAcceptance "1".
        If dc_loginOGM(OGM.sOrgaID) <> "0" AndAlso _dc_loginOGM(OGM.iAcceptance) <> "1" Then
            bAcceptanceButtonAuth = "<!--"
            aAcceptanceButtonAuth = "-->"
        End If
        setReplace_Value("%ACCEPTANCE_S%", bAcceptanceButtonAuth)
        setReplace_Value("%ACCEPTANCE_E%", aAcceptanceButtonAuth)

        '検収ボタン
        Dim bAcceptanceBtnAuth1 As String = ""
        Dim bAcceptanceBtnAuth2 As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") = False Then
            bAcceptanceBtnAuth1 = "<!--"
            bAcceptanceBtnAuth2 = "-->"
        End If
        ' The acceptance button section is stricter than the section above: only users of
        ' organization "0" ever see it.
        If dc_loginOGM(OGM.sOrgaID) <> "0" Then
            bAcceptanceBtnAuth1 = "<!--"
            bAcceptanceBtnAuth2 = "-->"
        End If
        setReplace_Value("%ACCEPTANCEBUTTON_S%", bAcceptanceBtnAuth1)
        setReplace_Value("%ACCEPTANCEBUTTON_E%", bAcceptanceBtnAuth2)

        '納品通知の自動表示
        Dim bCommentAuth1 As String = "<!--"
        Dim bCommentAuth2 As String = "-->"

        '除外組織ＩＤチェック用ビット 2020/10/8
        Dim sExceptOrgaCheck As String 'checkboxなので非選択なら返り値なし

        ' The delivery-notification block starts hidden. It is revealed only when the setting is
        ' ON and the user's competence is 3, 2 or 5. CInt throws if the stored competence is not
        ' numeric.
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiNohinNotification).Equals("ON") Then
            Select Case CInt(_dc_loginADM(ADM.iCompetence))
                Case 3, 2, 5
                    bCommentAuth1 = ""
                    bCommentAuth2 = ""
            End Select
        End If

        setReplace_Value("%NohinNotification_S%", bCommentAuth1)
        setReplace_Value("%NohinNotification_E%", bCommentAuth2)

        sExceptOrgaCheck = ""
        ' %EXCEPTORGAID% becomes "1" only when the feature is ON and the posted checkbox value is
        ' "1". In every other case it is an empty string, because an unchecked checkbox posts
        ' nothing.
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiExceptOrgaID).Equals("ON") Then
            If Me("chkExceptOrgaID").Equals("1") Then 'チェックありなら
                sExceptOrgaCheck = "1"
            End If
        End If
        setReplace_Value("%EXCEPTORGAID%", sExceptOrgaCheck)
    End Sub

    'パラメータより前画面の入力情報を取り込む(Protected)
    Protected Overrides Sub setBackValue()

        ' Copies every search criterion from the request into its placeholder, HTML-encoded. The
        ' page can then carry the criteria back to the search screen. Each placeholder name must
        ' match the template exactly, or that value is silently lost.
        setReplace_Value("%sOrgaValue%", HttpUtility.HtmlEncode(Me(RRK_EX.sOrgaID)))
        setReplace_Value("%sOrderNoValue%", HttpUtility.HtmlEncode(Me(RRK_EX.sOrderNo)))
        setReplace_Value("%sSyaiNoValue%", HttpUtility.HtmlEncode(Me(RRK_EX.sSyainNo)))    '2020/06/30 社員No追加対応
        setReplace_Value("%sMeishiNo%", HttpUtility.HtmlEncode(Me(RRK_EX.sMeishiNo)))     '社員ID検索方法追加対応_No65
        setReplace_Value("%sNameSeiValue%", HttpUtility.HtmlEncode(Me(RRK_EX.sNameSei)))
        setReplace_Value("%sNameMeiValue%", HttpUtility.HtmlEncode(Me(RRK_EX.sNameMei)))

        ' The date, hour/minute and radio fields are read by literal form names rather than RRK_EX
        ' constants. Renaming those inputs on the search form breaks the round trip.
        setReplace_Value("%selOrderDateS%", HttpUtility.HtmlEncode(Me("selOrderDateS")))
        setReplace_Value("%selOrderDateE%", HttpUtility.HtmlEncode(Me("selOrderDateE")))
        setReplace_Value("%selLastPrintDateS%", HttpUtility.HtmlEncode(Me("selLastPrintDateS")))
        setReplace_Value("%selLastPrintDateE%", HttpUtility.HtmlEncode(Me("selLastPrintDateE")))

        setReplace_Value("%lPAPR_MODEValue%", HttpUtility.HtmlEncode(Me(RRK_EX.lPAPR_MODE)))
        setReplace_Value("%sKanriIDValue%", HttpUtility.HtmlEncode(Me("sKanriID")))

        setReplace_Value("%rdoSortValue%", HttpUtility.HtmlEncode(Me("rdoSort")))    '20200106 手動表示対応 add start
        setReplace_Value("%rdoSortOrderValue%", HttpUtility.HtmlEncode(Me("rdoSortOrder")))    '20200106 手動表示対応 add start

        '会社情報項目（前の画面に引き継ぎ）
        setReplace_Value("%SELMSD1Value%", HttpUtility.HtmlEncode(Me("selMSD1")))
        setReplace_Value("%SELMSD2Value%", HttpUtility.HtmlEncode(Me("selMSD2")))
        setReplace_Value("%SELMSD3Value%", HttpUtility.HtmlEncode(Me("selMSD3")))
        setReplace_Value("%SELMSD4Value%", HttpUtility.HtmlEncode(Me("selMSD4")))
        setReplace_Value("%SELMSD5Value%", HttpUtility.HtmlEncode(Me("selMSD5")))
        setReplace_Value("%TXTMSD1Value%", HttpUtility.HtmlEncode(Me("txtMSD1")))
        setReplace_Value("%TXTMSD2Value%", HttpUtility.HtmlEncode(Me("txtMSD2")))
        setReplace_Value("%TXTMSD3Value%", HttpUtility.HtmlEncode(Me("txtMSD3")))
        setReplace_Value("%TXTMSD4Value%", HttpUtility.HtmlEncode(Me("txtMSD4")))
        setReplace_Value("%TXTMSD5Value%", HttpUtility.HtmlEncode(Me("txtMSD5")))

        '柔軟検索
        '==========================================================================  柔軟検索追加項目
        setReplace_Value("%lStateValue%", HttpUtility.HtmlEncode(Me(RRK_EX.lState)))                    'ステータス
        setReplace_Value("%lKigawari%", HttpUtility.HtmlEncode(Me(RRK_EX.lKigawari)))
        setReplace_Value("%iDeliveryRecord%", HttpUtility.HtmlEncode(Me(RRK_EX.iDeliveryRecord)))    '納品記録
        setReplace_Value("%lHiyoFutan%", HttpUtility.HtmlEncode(Me(RRK_EX.lHiyoFutan)))        '費用負担区分
        setReplace_Value("%sKyotenCode%", HttpUtility.HtmlEncode(Me(RRK_EX.sKyotenCode)))        '拠点コード

        setReplace_Value("%selHourS%", HttpUtility.HtmlEncode(Me("selHourS")))                    '作成日 時    自
        setReplace_Value("%selMinuteS%", HttpUtility.HtmlEncode(Me("selMinuteS")))
        setReplace_Value("%selHourE%", HttpUtility.HtmlEncode(Me("selHourE")))                    '作成日 時    至
        setReplace_Value("%selMinuteE%", HttpUtility.HtmlEncode(Me("selMinuteE")))

        setReplace_Value("%lMoskmNum_Value%", HttpUtility.HtmlEncode(Me(RRK_EX.lMoskmNum)))        '注文部数
        '納品予定日
        setReplace_Value("%selHasoLimitDateS_Value%", HttpUtility.HtmlEncode(Me("selHasoLimitDateS")))
        '納品予定日
        setReplace_Value("%selHasoLimitDateE_Value%", HttpUtility.HtmlEncode(Me("selHasoLimitDateE")))
        setReplace_Value("%sUketsukeNameSei_Value%", HttpUtility.HtmlEncode(Me(RRK_EX.sUketsukeNameSei)))    '受付者名（姓）
        setReplace_Value("%sUketsukeNameMei_Value%", HttpUtility.HtmlEncode(Me(RRK_EX.sUketsukeNameMei)))    '受付者名（名）

        '=============================================================================================

        setReplace_Value("%lHaisoType_Value%", HttpUtility.HtmlEncode(Me("chkHaisoType")))                            '発送区分
        setReplace_Value("%lTempFileFlg_Value%", HttpUtility.HtmlEncode(Me("rdoTempFile")))            '仮注文
        setReplace_Value("%rdoSentakuParts_Value%", HttpUtility.HtmlEncode(Me("rdoSentakuParts")))
        setReplace_Value("%sBikoHacchu_Value%", HttpUtility.HtmlEncode(Me("rdoBikoHacchu")))

        ' The back link always points to RRK_Search.aspx, whatever page posted here.
        setReplace_Value("%RKK_BACK_URL%", "RRK_Search.aspx")
    End Sub

    ''' <summary>
    ''' Renders one cell. ColumnName is the first element of a column definition from makeListHead,
    ''' and row is the data row. Special keys get custom HTML. Any column not handled, or a handled
    ''' column that sets bitNext, falls back to the HTML-encoded raw value of row(ColumnName).
    ''' Finally the result is trimmed.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ColumnName As String, ByVal row As DataRow) As String
        Dim litString As String = ""
        Dim sBuf As String = ""
        Dim bitNext As Boolean = False

        Select Case ColumnName
            Case RRK_EX.sOrderNo    'sOrderNo
                ' The order number becomes a link that opens RRK_View.aspx for this row's nRowNo
                ' in a new window.
                sBuf = "<a onClick=""window.open('RRK_View.aspx?nRowNo=" & CStr(row(RRK_EX.nRowNo)) & "&windowStatus=1','_blank','')"">"
                sBuf = sBuf & clsCommon.DBNull2String(row(ColumnName))
                sBuf = sBuf & "</a>"
                ' When the selection column is hidden, a hidden delFlg=1 input is attached to the
                ' order number cell instead.
                If isHiddenBox() Then '※2020/06/26 一括削除用要素非表示時一覧アンカータグに引き渡し
                    sBuf = sBuf & "<input type=""hidden"" name=""delFlg"" id=""delFlg"" value=""1"">"
                End If
            Case RRK_EX.lPAPR_MODE  '起票の種類（用紙）
                Dim sBuf2 As String = clsCommon.DBNull2String(row(ColumnName))
                ' Paper mode "0" maps to the PaperMode1 placeholder and "1" to PaperMode2. Any
                ' other value, including DBNull (converted to an empty string), renders nothing.
                If sBuf2 = CStr(0) Then
                    sBuf = "%RRK_str_PaperMode1%"
                ElseIf sBuf2 = CStr(1) Then
                    sBuf = "%RRK_str_PaperMode2%"
                Else
                    sBuf = ""
                End If

            Case RRK_EX.lKigawari '「気変わり」
                Dim sBuf2 As String = clsCommon.DBNull2String(row(ColumnName))

                ' Only "1" is marked with ○; "0", empty and any other value render blank.
                If sBuf2 = CStr(0) Then
                    sBuf = ""
                ElseIf sBuf2 = CStr(1) Then
                    sBuf = "○"
                Else
                    sBuf = ""
                End If

            Case RRK_EX.dMoskmDate  '作成日
                ' CStr gives the date with its time part. A midnight time is stripped so that only
                ' the date remains; any other time is kept as is.
                sBuf = CStr(row(ColumnName))
                sBuf = sBuf.Replace(" 00:00:00", "")

            Case "action_makeDate"  '作成日
                ' set_makeDate returns an empty string unless the RRKMakeDate setting is ON.
                sBuf = set_makeDate(row)

            Case RRK_EX.dHasoDate   '納品予定日
                sBuf = set_Date(ColumnName, row)

            Case "action_dlLink"    '受付者名
                sBuf = set_uketsukeName(row)

            Case "action_RRKView"   '詳細アクション
                sBuf = set_RRKView(row)
            Case "action_RRKOnlinePreview"  'online用プレビュー
                sBuf = set_RRKOnlinePreview(row)
            Case "action_RRKOnlineVCF"  'onlin用vcf
                sBuf = set_RRKOnlineVCF(row)
            Case "action_RRKOnlineQR"  'onlin用QR
                sBuf = set_RRKOnlineQR(row)
            Case "action_RRKPBPlus"  'PBPlus用QR
                sBuf = set_RRKPBPlus(row)
            Case RRK_EX.lHaisoType  '発送種別
                Dim ltrHaisoType As List(Of String) = New List(Of String)
                ' Delivery-type labels come from the comma-separated HaisoTypeStr setting, or from
                ' three default placeholders when it is empty. The row value is used as a
                ' zero-based index. For example, a setting of "A,B,C" with a stored 2 shows "C". A
                ' value past the end of the list throws.
                Dim sHaisoTypeStr As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr)
                If sHaisoTypeStr.Equals("") = True Then
                    ltrHaisoType.Add("%Edit_str_DeliveryNormal%")
                    ltrHaisoType.Add("%Edit_str_DeliveryUrgent%")
                    ltrHaisoType.Add("%Edit_str_DeliveryExpress%")
                Else
                    For Each sHaisoType In Split(sHaisoTypeStr, ",")
                        ltrHaisoType.Add(sHaisoType)
                    Next
                End If
                sBuf = ltrHaisoType(row(ColumnName))

            Case RRK_EX.lState  'ステータス
                Dim iDeleteFlg As Integer = 0
                Dim sBuf2 As String = clsCommon.DBNull2String(row(ColumnName))
                ' Status codes map to labels as follows: 0 or empty → State0, 1 → State1, 3 →
                ' State2, 4 → State3, 5 → State4, 6 → State5. Code 2 and unknown codes get no
                ' label but still get the hidden input.
                If sBuf2 = CStr(0) OrElse sBuf2 = "" Then
                    sBuf = "%RRK_str_State0%"
                ElseIf sBuf2 = CStr(1) Then
                    sBuf = "%RRK_str_State1%"
                    iDeleteFlg = 1
                ElseIf sBuf2 = CStr(3) Then
                    sBuf = "%RRK_str_State2%"
                ElseIf sBuf2 = CStr(4) Then
                    sBuf = "%RRK_str_State3%"
                ElseIf sBuf2 = CStr(5) Then
                    sBuf = "%RRK_str_State4%"
                ElseIf sBuf2 = CStr(6) Then
                    sBuf = "%RRK_str_State5%"
                End If
                ' Every status cell carries a hidden delFlg input. Its value is 1 only for status
                ' "1" (for example, status "1" yields the State1 label plus value="1"); all others
                ' get 0.
                sBuf = sBuf & "<input type=""hidden"" name=""delFlg"" id=""delFlg"" value=""" & CStr(iDeleteFlg) & """>"


            Case RRK_EX.sNameSei    '名前
                ' Family and given names are encoded separately and joined with one space. A
                ' missing part leaves a leading or trailing space, which the final Trim removes.
                sBuf = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(RRK_EX.sNameSei))) & " " & HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(RRK_EX.sNameMei)))

            Case RRK_EX.lPrice  '価格
                Dim wStr As String = clsCommon.DBNull2String(row(ColumnName))
                ' An empty or DBNull price shows as "0". Other values are formatted with thousands
                ' separators: 1234567 becomes "1,234,567". CInt throws for text that is not
                ' numeric or is beyond the Int32 range.
                If wStr = "" Then
                    wStr = "0"
                End If
                sBuf = String.Format("{0:#,0}", CInt(wStr))

            Case "action_RRKAcceptance" '検収アクション(20210311検収対象判定)
                Dim sOrgaAcceptance As String = String.Empty
                Dim sDelivered As String = String.Empty
                Dim sState As String = String.Empty
                Dim objDTOGM As New clsDataTable(OGM.tableName, Nothing)
                Dim swhOGM As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim dcOGM As New Dictionary(Of String, String)

                ' A user of organization "0" sees rows from many organizations, so the row's own
                ' organization is read from OGM with one query per rendered row. Other users reuse
                ' their login organization's iAcceptance.
                If _dc_loginOGM(OGM.sOrgaID) = "0" Then
                    swhOGM.Add(OGM.sOrgaID, clsCommon.DBNull2String(row(RRK_EX.sOrgaID)))
                    objDTOGM.createWhere(swhOGM, False, True, True, False)
                    objDTOGM.DBSelect(objDTOGM.createWhere(swhOGM, False, True, True, False), "", "", Nothing, 0, True)
                    dcOGM = objDTOGM.getRow2dc(Nothing)
                    sOrgaAcceptance = clsCommon.DBNull2String(dcOGM(OGM.iAcceptance))
                Else
                    sOrgaAcceptance = _dc_loginOGM(OGM.iAcceptance)
                End If
                sDelivered = clsCommon.DBNull2String(row(RRK_EX.iDelivered)) '納品記録
                sState = clsCommon.DBNull2String(row(RRK_EX.lState)) '状態
                ' The acceptance cell is filled only when all of these hold: the organization
                ' accepts deliveries ("1"), the row has a delivery record ("1"), and the status is
                ' not "1". In every other case the cell stays empty.
                If sOrgaAcceptance.Equals("1") Then '組織の検収をする設定のみ
                    If sDelivered.Equals("1") Then '納品記録がある場合
                        '状態は削除済、下書き(検収済)では出さない
                        If sState.Equals("1") = False Then
                            If clsCommon.DBNull2String(row(RRK_EX.iAcceptance)).Equals("1") Then '検収済
                                '管理者の場合のみ検収取消可能(20210311)
                                If _dc_loginADM(ADM.iCompetence) = "3" Then
                                    sBuf = "<input type=""button"" value=""検収取消"" onClick=""JavaScript:acceptanceProc(" & row(RRK_EX.nRowNo) & ",0)"">"
                                Else
                                    sBuf = "%RRK_str_Acceptance1%"
                                End If
                            Else
                                sBuf = "<input type=""button"" value=""検収"" onClick=""JavaScript:acceptanceProc(" & row(RRK_EX.nRowNo) & ",1)"">"
                            End If
                        End If
                    End If
                End If
            Case "action_sSeikyuCodeA"
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    Dim tmparray() As String = Nothing
                    ' sSeikyuCode holds tab-separated parts. Column A shows the first part, or
                    ' "その他" when it is "-1". Column B shows the second part only when the first is
                    ' "-1". For example, "-1<TAB>note" gives A="その他" and B="note"; "123" gives
                    ' A="123" and B="". Index errors are swallowed, which leaves the cell empty.
                    tmparray = Split(row("sSeikyuCode"), vbTab)
                    Dim streibisearch As String = ""
                    Try
                        If tmparray(0) = "-1" Then
                            streibisearch = "その他"
                        Else
                            streibisearch = tmparray(0)
                        End If
                    Catch ex As Exception
                    End Try
                    sBuf = HttpUtility.HtmlEncode(clsCommon.DBNull2String(streibisearch))
                Else
                    bitNext = True
                End If

            Case "action_sSeikyuCodeB"
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    Dim tmparray() As String = Nothing
                    tmparray = Split(row("sSeikyuCode"), vbTab)
                    Dim streibisearch As String = ""
                    Try
                        If tmparray(0) = "-1" Then
                            streibisearch = tmparray(1)
                        Else
                            streibisearch = ""
                        End If
                    Catch ex As Exception
                    End Try
                    sBuf = HttpUtility.HtmlEncode(clsCommon.DBNull2String(streibisearch))
                Else
                    bitNext = True
                End If

            Case "action_DratatiaAgency"

                ' The agency code (MSD.sFree4) is shown only when DratatiaAgency is ON and the
                ' login organization's iGaikinFlg is "3". Otherwise the cell is empty.
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                    If _dc_loginOGM(OGM.iGaikinFlg) = "3" Then
                        sBuf = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(MSD.sFree4)))
                    End If
                End If
            Case "action_OnlineMode"
                Dim sOnlineModeStr As String = ""
                Dim sClastStr As String = ""
                ' Val turns a non-numeric or empty lOnlineMode into 0 before CInt. Only the string
                ' left in sOnlineModeStr is shown.
                clsWebCommon.GetOnlineModeStr(CInt(Val(row(MSD.lOnlineMode))), sOnlineModeStr, sClastStr)
                sBuf = sOnlineModeStr
            Case "action_TempFile" 'InputTempデータリンクstr　2021/01/22
                ' A non-empty sTempFileName becomes a link to a PDF under
                ' ../work/InputTemp/yyyy/MM/dd/, where the date parts come from dMoskmDate. An
                ' empty name leaves the cell empty.
                Dim sTempFileName As String = row(RRK_EX.sTempFileName)
                If sTempFileName.Length > 0 Then

                    Dim wws As String = "..\work\InputTemp\"


                    Dim wStr As Date = row(RRK_EX.dMoskmDate)
                    wws = wws + Format(wStr, "yyyy") + "\" + Format(wStr, "MM") + "\" + Format(wStr, "dd") + "\"
                    wws = wws.Replace("\", "/")
                    ' The file name is the encrypted string of orgID_syainNo_meishiNo_rowNo. For
                    ' example, values 10, E01, M5 and 42 give the key "10_E01_M5_42".
                    Dim wwsKey As String = row(RRK_EX.sOrgaID) & "_" & row(RRK_EX.sSyainNo) & "_" & row(RRK_EX.sMeishiNo) & "_" & row(RRK_EX.nRowNo)
                    Dim waStr As String = cKey.EncryptString(wwsKey, "")
                    ' "+" and "/" from the encrypted text are replaced with "-" and "_", so the
                    ' name is usable in a URL path. The file saved on disk must be named with the
                    ' same replacements.
                    waStr = waStr.Replace("+", "-")
                    waStr = waStr.Replace("/", "_")
                    waStr = waStr & ".pdf"
                    waStr = waStr.Replace("\", "/")
                    Dim sLink As String = "<a href=""javascript:void(0);"" onClick=""window.open('" & wws & waStr & "','_target')"">"

                    sLink = sLink & HttpUtility.HtmlEncode(sTempFileName) & "</a>"
                    sBuf = sLink
                End If
            Case RRK_EX.dHasoLimitDate
                sBuf = set_Date(ColumnName, row)
            Case Else
                bitNext = True

        End Select
        ' Fallback for unhandled columns and for the budget-code columns when
        ' Welbetor_SelectShonin is not "1". The raw value is HTML-encoded here.
        If bitNext = True Then
            sBuf = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If

        ' Trim also removes the gTab indentation that set_Date and set_makeDate put before their
        ' label.
        sBuf = sBuf.Trim()
        litString = sBuf

        Return litString

    End Function

    ''' <summary>
    ''' Builds the header row into %LIST_VIEW%. Each column definition is {key, label, flag,
    ''' alignment, optional style}. The header cells must line up one-to-one with the cells rendered
    ''' by valueConvertTableData.
    ''' </summary>
    Public Overrides Sub Make_View(ViewColumnList As List(Of List(Of String)), isInner As Boolean, Optional ByVal boxState As Integer = 1)
        Dim sView As New StringBuilder

        '追加処理
        If isHiddenBox() = False Then
            ' The extra "選択" header appears only when isHiddenBox() is False, matching the
            ' selection column that the rows then contain.
            sView.AppendLine(clsCommon.gTab(7) & "<th>選択</th>")     '2020/06/08 一括削除機能追加時風貌使用に伴い選択列追加
        End If

        For Each lstm As List(Of String) In ViewColumnList
            ' Empty definitions are skipped. set_orderDataDownload returns an empty list when
            ' downloads are off, and makeListHead adds that list unconditionally.
            If lstm.Count > 0 Then
                sView.Append(clsCommon.gTab(7) & "<th")
                ' The third element decides whether the header gets the hidden-sp class.
                ' Definitions with the view or noAction flag stay visible on small screens.
                If lstm(2).Equals(clsCommon.ListFlg.spHidden) Then
                    sView.Append(" class=""hidden-sp""")
                End If
                Dim sField As String = ""
                ' Three keys get special headers. action_dlLink uses the download header built by
                ' set_orderDataDownload. action_makeDate uses a fixed placeholder. action_RRKView
                ' is hidden with display:none, matching the style given in makeListHead.
                Select Case lstm(0)
                    Case "action_dlLink" 'データリンクの列
                        sField = "%ORDERDOWNLOAD_HEAD%"
                    Case "action_makeDate"
                        sField = "%RRK_str_MakeDate%"
                    Case "action_RRKView"
                        sView.Append(" style=""display:none;"" ") '配送会社情報の検索画面風貌対応(20200704)
                        sField = lstm(1)
                    Case Else
                        sField = lstm(1)
                End Select
                sView.Append(">" & sField & "</th>" & vbNewLine)
            End If
        Next
        '組織管理用List
        sView.Append(clsCommon.gTab(7) & "<th")
        ' A trailing blank header cell is always added. When isInner is False, it gets the
        ' shown-sp class.
        If isInner = False Then
            sView.Append(" class=""shown-sp""")
        End If
        sView.Append("><br></th>")
        setReplace_Value("%LIST_VIEW%", sView.ToString)

    End Sub

#Region "一覧表示アクション関連メソッド"

    ''' <summary>
    ''' Returns the ordered column definitions. The list order is the display order. Each entry is
    ''' {key, label placeholder, flag, alignment}, with an optional fifth style element. The method
    ''' also fills several header placeholders and calls the set_ helpers that toggle template
    ''' sections.
    ''' </summary>
    Protected Function makeListHead() As List(Of List(Of String))

        Dim lRet As New List(Of List(Of String))
        ' lstm is reused for every column. Each Add stores a new copy, so later Clear calls do not
        ' empty the entries already added.
        Dim lstm As New List(Of String)
        lstm.Clear()

        lstm.AddRange({RRK_EX.sOrderNo, "%RRK_str_OrderNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        lRet.Add(New List(Of String)(lstm))

        ' 配送先名の表示
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiListShowHaisoName).Equals("ON") Then
            ' The delivery-destination name column is added only when RirekiListShowHaisoName is
            ' ON.
            lstm.Clear()
            lstm.AddRange({RRK_EX.sHaisoName, "%RRK_str_HaisoName%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))
        End If

        Dim sCompanyName As String = ""
        ' Find starts True and is set back to True after every disabled-column check. This keeps
        ' one column's exclusion from hiding the next column.
        Dim Find As Boolean = True

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn)=" & clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn))
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn).Length > 0 Then
            ' The organization column is dropped when the RirekiDisableColumn list contains
            ' MSD.sOrgaID.
            If isDisableColumn(MSD.sOrgaID) Then
                Find = False
            End If
        End If
        clsLog.Debug("bDisp=" & Find)

        If Find = True Then
            lstm.Clear()
            lstm.AddRange({RRK_EX.sOrgaID, "%RRK_str_OrgaID%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))
        Else
            Find = True
        End If

        ' %COMPANY_NAME% and, below, %SYAINNO_INPUT%, %KIGAWARI_HEAD% and %HAISOTYPE_HEAD% are
        ' always replaced with empty strings.
        setReplace_Value("%COMPANY_NAME%", sCompanyName)

        Dim sSyainNoInput As String = ""
        '20200702追加 start
        If Not Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(0) Then
            ' The employee number column is added for every competence except 0. Integer.Parse
            ' throws if the competence value is not an integer.
            lstm.Clear()
            lstm.AddRange({RRK_EX.sSyainNo, "%RRK_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))
        End If

        setReplace_Value("%SYAINNO_INPUT%", sSyainNoInput)
        '20200702追加 end

        lstm.Clear()
        ' The card number column is always present and right-aligned.
        lstm.AddRange({RRK_EX.sMeishiNo, "%RRK_str_MeishiNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
        lRet.Add(New List(Of String)(lstm))

        ' The branch code column depends only on MYPlusKyotenMaster being ON.
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
            lstm.Clear()
            lstm.AddRange({RRK_EX.sKyotenCode, "%RRK_str_KyotenCode%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))
        End If

        '気変わり
        Dim sKigawari As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn).Length > 0 Then
            If isDisableColumn(MSD.lKigawari) Then
                Find = False
            End If
        End If
        If Find = True Then
            ' The mind-change column needs all three of these: the column is not disabled, isKanri
            ' accepts the user's competence, and either the login organization has iKigawariFlg
            ' "1" or it is organization "0".
            If clsWebCommon.isKanri(Integer.Parse(_dc_loginADM(ADM.iCompetence))) And (_dc_loginOGM(OGM.iKigawariFlg).Equals("1") Or _dc_loginOGM(OGM.sOrgaID).Equals("0")) Then
                lstm.Clear()
                lstm.AddRange({RRK_EX.lKigawari, "%RRK_str_Kigawari%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                lRet.Add(New List(Of String)(lstm))
            End If
        Else
            Find = True
        End If

        setReplace_Value("%KIGAWARI_HEAD%", sKigawari)

        ' The agency code column uses the same condition as its cell rendering in
        ' valueConvertTableData, so the header and the cells appear together.
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg) = "3" Then
                lstm.Clear()
                lstm.AddRange({"action_DratatiaAgency", "募集人コード", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                lRet.Add(New List(Of String)(lstm))
            End If
        End If

        lstm.Clear()
        ' Name and order date columns carry the view flag, so they stay visible on small screens.
        lstm.AddRange({RRK_EX.sNameSei, "%RRK_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        lRet.Add(New List(Of String)(lstm))

        lstm.Clear()
        lstm.AddRange({RRK_EX.dMoskmDate, "%RRK_str_OrderDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        lRet.Add(New List(Of String)(lstm))

        ' Its return value may be an empty list; Make_View skips empty lists. The four set_ calls
        ' that follow only toggle template sections and add no columns.
        lRet.Add(set_orderDataDownload())
        set_TransferDataDownload()
        set_RegistDeliveryPrice()
        set_DeleteButton()
        set_SupllyBillingDataDownload()


        '納品予定日表示なし指定あれば該当をコメントアウト
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchHasoLimitDate).Equals("1") Then
            ' When Rireki_SearchHasoLimitDate is "1", the scheduled delivery date column is used.
            ' Otherwise the delivery date column appears only if the login organization's
            ' iShimeDateFlg is "1".
            lstm.Clear()
            lstm.AddRange({RRK_EX.dHasoLimitDate, "%RRK_str_HasoLimitDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            lRet.Add(New List(Of String)(lstm))

        Else

            '納品日表示あれば該当をコメントアウト
            If _dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Then

                lstm.Clear()
                lstm.AddRange({RRK_EX.dHasoDate, "%Edit_str_DeliveryDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
                lRet.Add(New List(Of String)(lstm))
            End If
        End If

        Dim sMakeDateAuth As String = ""
        Dim sMakeDateHead As String = ""
        Dim sButtonHead As String = ""

        ' With RRKMakeDate ON, every user gets the make-date column. Only competence "3"
        ' additionally gets the date input and submit button in %MAKEDATE%.
        If clsSettingXML._dcXMLValue(ConfigKeys.RRKMakeDate).Equals("ON") Then

            If dc_loginADM("iCompetence").Equals("3") Then
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(12) & "<div class=""has-feedback-container"">" & vbCrLf
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(12) & "<div class=""form-group has-feedback datepickbox"">" & vbCrLf
                ' On mobile devices the input is named txtHasoDate, and otherwise dLastPrintDate.
                ' Whatever handles the posted form must read the name that matches the device.
                If isMobileDevice() Then
                    sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(13) & "<input type=""text"" id=""input-completion-date"" name=""txtHasoDate"" data-plugin-datepicker="""" Class=""datepicker form-control"" placeholder=""%RRK_str_MakeDate%""> "
                Else
                    sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(13) & "<input type=""text"" id=""input-completion-date"" name=""dLastPrintDate"" data-plugin-datepicker="""" Class=""datepicker form-control"" placeholder=""%RRK_str_MakeDate%"">" & vbCrLf
                End If
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(13) & "<div Class=""form-control-feedback"">" & vbCrLf
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(14) & "<span Class=""icon-calendar""></span>" & vbCrLf
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(13) & "</div>" & vbCrLf
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(12) & "</div><!--" & vbCrLf
                ' The comment markers around the line break remove the whitespace between the date
                ' box and the button. The button calls ButtonProc with 'U' and 'chkHasoDate'.
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(12) & "--><input name="""" id=""btn-regist-date"" value=""%RRK_Button_MakeDateSubmit%"" onclick=""JavaScript:ButtonProc('U','chkHasoDate');"" type=""button"" class=""btn btn-default btn-sm"">" & vbCrLf
                sMakeDateAuth = sMakeDateAuth & clsCommon.gTab(12) & "</div>"
            End If

            lstm.Clear()
            lstm.AddRange({"action_makeDate", "%RRK_str_MakeDate%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
            lRet.Add(New List(Of String)(lstm))

        End If

        setReplace_Value("%MAKEDATE%", sMakeDateAuth)
        setReplace_Value("%MAKEDATE_HEAD%", sMakeDateHead)
        setReplace_Value("%BTN_UPDATE%", sButtonHead)


        Dim sScheduleHasoDateHead As String = ""
        setReplace_Value("%SCHEDULEHAISODATE_HEAD%", sScheduleHasoDateHead)


        '柔軟検索設定分フィールドリスト追加

        lstm.Clear()
        ' Paper mode and order quantity are always added.
        lstm.AddRange({RRK_EX.lPAPR_MODE, "%RRK_str_PaperMode%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        lRet.Add(New List(Of String)(lstm))

        lstm.Clear()
        lstm.AddRange({RRK_EX.lMoskmNum, "%RRK_str_MoskmNum%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
        lRet.Add(New List(Of String)(lstm))


        '価格表示なし指定あれば該当をコメントアウト
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiListPrice).Equals("ON") Then
            ' The price column appears only when RirekiListPrice is ON.
            lstm.Clear()
            lstm.AddRange({RRK_EX.lPrice, "%RRK_str_Price%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
            lRet.Add(New List(Of String)(lstm))
        End If

        Dim sHaisoTypeHead As String = ""

        ' Find still holds True from the previous reset, so only this column's own entry in
        ' RirekiDisableColumn can drop it.
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn).Length > 0 Then
            If isDisableColumn(RRK_EX.lHaisoType) Then
                Find = False
            End If
        End If
        If Find = True Then
            ' The delivery-type column also needs the login organization's lHaisoType to be "1",
            ' or the user to belong to organization "0".
            If dc_loginOGM("lHaisoType").Equals("1") Or dc_loginOGM(OGM.sOrgaID).Equals("0") Then
                lstm.Clear()
                lstm.AddRange({RRK_EX.lHaisoType, "%RRK_str_HaisoType%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                lRet.Add(New List(Of String)(lstm))
            End If
        Else
            Find = True
        End If

        setReplace_Value("%HAISOTYPE_HEAD%", sHaisoTypeHead)

        lstm.Clear()
        ' The fifth element adds a word-break style, so long remarks wrap.
        lstm.AddRange({RRK_EX.sBikoHacchu, "%RRK_str_Biko%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left, "word-break:break-all;"})
        lRet.Add(New List(Of String)(lstm))


        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin)=" & clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin))
        ' Both budget-code columns are added only when Welbetor_SelectShonin is "1". This matches
        ' the condition under which valueConvertTableData renders them specially.
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            lstm.Clear()
            lstm.AddRange({"action_sSeikyuCodeA", "予算コード", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))

            lstm.Clear()
            lstm.AddRange({"action_sSeikyuCodeB", "請求先備考欄", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))


        End If
        '予算コード検索項目追加 ここまで


        lstm.Clear()
        ' The detail button column is hidden with display:none. Its header gets the same style in
        ' Make_View.
        lstm.AddRange({"action_RRKView", "%RRK_Button_RRKView%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center, "display:none;"})
        lRet.Add(New List(Of String)(lstm))


        lstm.Clear()
        lstm.AddRange({RRK_EX.lState, "%RRK_List_str_Status%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        lRet.Add(New List(Of String)(lstm))


        '検収ボタンリストに出す
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
            ' The acceptance column appears for organization "0", or for an organization with
            ' iAcceptance "1". This is the same gate that mainProc applies to the acceptance
            ' section.
            If dc_loginOGM(OGM.sOrgaID).Equals("0") OrElse dc_loginOGM(OGM.iAcceptance).Equals("1") Then
                lstm.Clear()
                lstm.AddRange({"action_RRKAcceptance", "検収", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                lRet.Add(New List(Of String)(lstm))
            End If
        End If

        'online用ボタンリストに出す
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") Then

            ' The three online columns (preview, vcf, QR) come as a group when Online is ON.
            lstm.Clear()
            lstm.AddRange({"action_RRKOnlinePreview", "プレビュー", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            lRet.Add(New List(Of String)(lstm))

            lstm.Clear()
            lstm.AddRange({"action_RRKOnlineVCF", "vcf", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            lRet.Add(New List(Of String)(lstm))

            lstm.Clear()
            lstm.AddRange({"action_RRKOnlineQR", "QR", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            lRet.Add(New List(Of String)(lstm))
        End If


        'PBPlus用ボタンリストに出す
        If clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnect).Equals("ON") Then
            ' The PBPlus column needs PBPlusConnect ON, and either organization "0" or an
            ' organization whose iPBPlusConnect is "1".
            If _dc_loginOGM(OGM.sOrgaID).Equals("0") Or _dc_loginOGM(OGM.iPBPlusConnect).Equals("1") Then

                lstm.Clear()
                lstm.AddRange({"action_RRKPBPlus", "PBPlus連携", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
                lRet.Add(New List(Of String)(lstm))

            End If
        End If

        ' The online mode column requires both Online ON and Online_OnlineMode "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
            lstm.Clear()
            lstm.AddRange({"action_OnlineMode", "%OnlineMode_Title%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            lRet.Add(New List(Of String)(lstm))
        End If
        'InputTempデータリンクstr　2021/01/22
        If clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1") Then
            ' The temp-file column appears when Order_InputTempFile is "1".
            lstm.Clear()
            lstm.AddRange({"action_TempFile", "%TempFile_Title%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            lRet.Add(New List(Of String)(lstm))
        End If

        Return lRet

    End Function
    ''' <summary>
    ''' Unlike the other toggles, this one hides the header image section when EDI is ON and shows
    ''' it otherwise.
    ''' </summary>
    Protected Sub setEDIValue()
        '2020/05/08 インポート対応 ここから

        Dim bEDIAuth1 As String = ""
        Dim bEDIAuth2 As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then
            bEDIAuth1 = "<!-- "
            bEDIAuth2 = " -->"
        End If
        setReplace_Value("%HEAD_IMG_S%", bEDIAuth1)
        setReplace_Value("%HEAD_IMG_E%", bEDIAuth2)

        '2020/05/08 インポート対応 ここまで
    End Sub
    ''' <summary>
    ''' Returns the receiver-name column definition, or an empty list when OrderDataDownloadMode is
    ''' neither "1" nor "2". It also sets the download section markers, the header text and the
    ''' script comment markers.
    ''' </summary>
    Protected Function set_orderDataDownload() As List(Of String)
        '名刺データダウンロード部分を記載する
        Dim sOrderDataHead As String = ""
        Dim bOrderDataAuth1 As String = "<!-- "
        Dim bOrderDataAuth2 As String = " -->"

        Dim lstm As New List(Of String)
        lstm.Clear()

        ' In modes "1" and "2", the header is the receiver label. The download section stays
        ' wrapped in HTML comments unless the user is organization "0" with competence "3".
        If clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("2") Then
            sOrderDataHead = "%RRK_str_Uketsuke%"
            ' For those users, the header also gets family-name and given-name inputs, and the
            ' download section is revealed.
            If dc_loginOGM("sOrgaID").Equals("0") And dc_loginADM("iCompetence").Equals("3") Then
                sOrderDataHead = sOrderDataHead & "姓<input type=""text"" class=""form-control"" name=""sUketsukeNameSei"" MAXLENGTH=""20"" SIZE=""15"" width=""100px"" /><BR>"
                sOrderDataHead = sOrderDataHead & "名<input type=""text"" class=""form-control"" name=""sUketsukeNameMei"" MAXLENGTH=""20"" SIZE=""15"" width=""100px"" />"
                bOrderDataAuth1 = ""
                bOrderDataAuth2 = ""
            End If
            lstm.AddRange({"action_dlLink", "%RRK_str_Uketsuke%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        End If

        Dim bLorsaraAuth1 As String = ""
        Dim bLorsaraAuth2 As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraRRKStatus).Equals("1") Then
            sOrderDataHead = "%RRK_str_Uketsuke%"
            bLorsaraAuth1 = "/*"
            bLorsaraAuth2 = "*/"
        End If

        setReplace_Value("%ORDERDOWNLOAD_S%", bOrderDataAuth1)
        setReplace_Value("%ORDERDOWNLOAD_E%", bOrderDataAuth2)
        setReplace_Value("%ORDERDOWNLOAD_HEAD%", sOrderDataHead)
        setReplace_Value("%Uketsuke_Script_S%", bLorsaraAuth1)
        setReplace_Value("%Uketsuke_Script_E%", bLorsaraAuth2)

        ' A copy is returned, so the caller gets its own list.
        Return New List(Of String)(lstm)
    End Function
    ''' <summary>
    ''' Shows the transfer-data download section only when AddDeliveryRecord is "1" and the user
    ''' belongs to organization "0". Otherwise it stays inside HTML comments.
    ''' </summary>
    Protected Sub set_TransferDataDownload()

        '振込データダウンロードできるように
        Dim bTransferDataAuth1 As String = "<!-- "
        Dim bTransferDataAuth2 As String = " -->"

        If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") Then
            If dc_loginOGM("sOrgaID").Equals("0") Then
                bTransferDataAuth1 = ""
                bTransferDataAuth2 = ""
            End If
        End If

        setReplace_Value("%TRANSFERDATADOWNLOAD_S%", bTransferDataAuth1)
        setReplace_Value("%TRANSFERDATADOWNLOAD_E%", bTransferDataAuth2)

    End Sub

    Protected Sub set_SupllyBillingDataDownload()

        '年間通信費請求書データダウンロードできるように
        Dim bSupllyBillingDataAuth1 As String = "<!-- "
        Dim bSupllyBillingDataAuth2 As String = " -->"

        ' This section depends only on DratatiaSupplyBilling being "1"; the user's organization
        ' does not matter.
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaSupplyBilling).Equals("1") Then
            bSupllyBillingDataAuth1 = ""
            bSupllyBillingDataAuth2 = ""
        End If
        setReplace_Value("%SUPPLYBILLING_DOWNLOAD_S%", bSupllyBillingDataAuth1)
        setReplace_Value("%SUPPLYBILLING_DOWNLOAD_E%", bSupllyBillingDataAuth2)

    End Sub
    ''' <summary>
    ''' Uses the same condition as set_TransferDataDownload, so the receipt-record button and the
    ''' transfer download appear together.
    ''' </summary>
    Protected Sub set_RegistDeliveryPrice()

        '受領記録ボタン
        Dim bRegistDeliveryPriceAuth1 As String = "<!-- "
        Dim bRegistDeliveryPriceAuth2 As String = " -->"

        If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") Then
            If dc_loginOGM("sOrgaID").Equals("0") Then
                bRegistDeliveryPriceAuth1 = ""
                bRegistDeliveryPriceAuth2 = ""
            End If
        End If

        setReplace_Value("%REGISTDELIVERYPRICE_S%", bRegistDeliveryPriceAuth1)
        setReplace_Value("%REGISTDELIVERYPRICE_E%", bRegistDeliveryPriceAuth2)

    End Sub

    ''' <summary>
    ''' Reveals %DELBUTTON_S%/%DELBUTTON_E% only when RirekiDelete is "1" and the user is
    ''' organization "0". This pair is separate from %DELETEBUTTON_S% set in mainProc.
    ''' </summary>
    Protected Sub set_DeleteButton()

        '一括削除ボタン
        Dim bDeleteAuth1 As String = "<!-- "
        Dim bDeleteAuth2 As String = " -->"

        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiDelete).Equals("1") Then
            If dc_loginOGM("sOrgaID").Equals("0") Then
                bDeleteAuth1 = ""
                bDeleteAuth2 = ""
            End If
        End If

        setReplace_Value("%DELBUTTON_S%", bDeleteAuth1)
        setReplace_Value("%DELBUTTON_E%", bDeleteAuth2)

    End Sub

    ''' <summary>
    ''' Renders dLastPrintDate for the make-date column. It returns an empty string when RRKMakeDate
    ''' is not ON.
    ''' </summary>
    Protected Function set_makeDate(ByVal row As DataRow) As String

        'メーカーの場合作成日の列
        Dim lstm As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.RRKMakeDate).Equals("ON") Then
            If dc_loginADM("iCompetence").Equals("3") Then


            End If

            Try
                ' The date is formatted with its time part so it can be compared with both
                ' placeholder constants. A match shows a full-width blank.
                If Format(row(RRK_EX.dLastPrintDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT _
                Or Format(row(RRK_EX.dLastPrintDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT2 Then
                    lstm = lstm & clsCommon.gTab(2) & "　"
                Else
                    lstm = lstm & clsCommon.gTab(2) & "<label for=""dLastPrintDate"">" & FontFilter(Format(row(RRK_EX.dLastPrintDate), "yyyy/MM/dd")) & "</label>"
                End If

            Catch ex As Exception
                ' Any exception while formatting the value (for example, a value that is not a
                ' date) also yields the blank.
                lstm = lstm & clsCommon.gTab(2) & "　"
            End Try

        End If

        Return lstm

    End Function

    ''' <summary>
    ''' Shared date renderer for the delivery date and scheduled delivery date columns. It returns a
    ''' label with the yyyy/MM/dd date, or a full-width blank for a placeholder date or a formatting
    ''' error.
    ''' </summary>
    Protected Function set_Date(ByVal sColumn As String, ByVal row As DataRow) As String

        Dim lstm As String = ""
        Try
            If Format(row(sColumn), "yyyy/MM/dd HH:mm:ss") = DATE_INT _
            Or Format(row(sColumn), "yyyy/MM/dd HH:mm:ss") = DATE_INT2 Then
                lstm = lstm & clsCommon.gTab(2) & "　"
            Else
                lstm = lstm & clsCommon.gTab(2) & "<label for="""">" & FontFilter(Format(row(sColumn), "yyyy/MM/dd")) & "</label>"
            End If
        Catch ex As Exception
            lstm = lstm & clsCommon.gTab(2) & "　"
        End Try

        Return lstm
    End Function

    ''' <summary>
    ''' Detail button that opens RRK_View.aspx for the row's nRowNo in a new window. It has the same
    ''' target as the order number link.
    ''' </summary>
    Protected Function set_RRKView(ByVal row As DataRow) As String
        'View(詳細ボタン)
        Dim sBuf As String = ""
        sBuf = "<button type=""button"" class=""preview btn btn-primary btn-sm"" onClick=""window.open('RRK_View.aspx?nRowNo=" & CStr(row(RRK_EX.nRowNo)) & "&windowStatus=1','_blank','')"">" &
               " <span class=""icon-find_in_page""></span> 詳細</button>" & vbNewLine
        Return sBuf
    End Function

    Protected Function set_RRKOnlinePreview(ByVal row As DataRow) As String
        'Viewアクション追加対応(20200212)
        Dim sBuf As String = "　"
        Dim sFilePath As String
        ' Online files live under online\yyyyMM\nRowNo\GUID, relative to the cgi folder. The month
        ' comes from dMoskmDate.
        Dim sFileName As String = "online\" & Format(row("dMoskmDate"), "yyyyMM") & "\" & row(RRK_EX.nRowNo) & "\" & row(RRK_EX.sGUID)
        ' A link is emitted only if the front image (_0_pr.jpg) exists on disk. Otherwise the cell
        ' keeps its full-width blank.
        sFilePath = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\" & sFileName & "_0_pr.jpg"
        If File.Exists(sFilePath) Then

            sBuf = "<a href=""" & sFileName & "_0_pr.jpg"" target=""_blank"" download>"
            sBuf = sBuf & "<img src=""../images/meishi.png"" border=""0"" style=""width:20px;"">"
            sBuf = sBuf & "</a>"
        End If

        ' The back image (_1_pr.jpg) adds a second icon when it exists, so a two-sided card shows
        ' two links.
        sFilePath = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\" & sFileName & "_1_pr.jpg"
        If File.Exists(sFilePath) Then
            sBuf = sBuf & "<a href=""" & sFileName & "_1_pr.jpg"" target=""_blank"" download>"
            sBuf = sBuf & "<img src=""../images/meishi.png"" border=""0"" style=""width:20px;"">"
            sBuf = sBuf & "</a>"
        End If

        '2020/09/30追加（表面のみの場合も対象とする）
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' With Online and OGMGaikinAdd both ON, the links survive only when OnlineMode is "1"
            ' and the organization's iGaikinFlg is not 4. Even then, they are blanked for rows
            ' whose lOnlineMode equals 0. In all other cases the cell is blanked.
            If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") And _dc_loginOGM(OGM.iGaikinFlg) <> 4 Then
                If row(RRK_EX.lOnlineMode).Equals(0) Then sBuf = "　"
            Else
                sBuf = "　"
            End If
        End If
        Return sBuf
    End Function
    ''' <summary>
    ''' Same path and blanking rules as set_RRKOnlinePreview, but for a single .vcf file with a
    ''' vCard icon.
    ''' </summary>
    Protected Function set_RRKOnlineVCF(ByVal row As DataRow) As String
        'Viewアクション追加対応(20200212)
        Dim sBuf As String = "　"
        Dim sFilePath As String
        Dim sFileName As String = "online\" & Format(row("dMoskmDate"), "yyyyMM") & "\" & row(RRK_EX.nRowNo) & "\" & row(RRK_EX.sGUID)
        sFilePath = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\" & sFileName & ".vcf"
        If File.Exists(sFilePath) Then
            sBuf = "<a href=""" & sFileName & ".vcf"" target=""_blank"" download>"
            sBuf = sBuf & "<img src=""../images/vcard.png"" border=""0"" style=""width:20px;"">"
            sBuf = sBuf & "</a>"
        End If
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd)=" & clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd))
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode)=" & clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode))
        '2020/09/30追加（表面のみの場合も対象とする）
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") And _dc_loginOGM(OGM.iGaikinFlg) <> 4 Then
                clsLog.Debug("row(RRK_EX.lOnlineMode)=" & row(RRK_EX.lOnlineMode))
                If row(RRK_EX.lOnlineMode).Equals(0) Then sBuf = "　"
            Else
                sBuf = "　"
            End If
        End If
        Return sBuf
    End Function

    ''' <summary>
    ''' Same path and blanking rules as set_RRKOnlinePreview, but for the _vc.jpg QR image.
    ''' </summary>
    Protected Function set_RRKOnlineQR(ByVal row As DataRow) As String
        'Viewアクション追加対応(20200212)
        Dim sBuf As String = "　"
        Dim sFilePath As String
        Dim sFileName As String = "online\" & Format(row("dMoskmDate"), "yyyyMM") & "\" & row(RRK_EX.nRowNo) & "\" & row(RRK_EX.sGUID)
        sFilePath = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\" & sFileName & "_vc.jpg"
        If File.Exists(sFilePath) Then
            sBuf = "<a href=""" & sFileName & "_vc.jpg"" target=""_blank"" download>"
            sBuf = sBuf & "<img src=""../images/qrcode.png"" border=""0"" style=""width:20px;"">"
            sBuf = sBuf & "</a>"
        End If
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd)=" & clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd))
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode)=" & clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode))
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") And _dc_loginOGM(OGM.iGaikinFlg) <> 4 Then
                If row(RRK_EX.lOnlineMode).Equals(0) Then sBuf = "　"
            Else
                sBuf = "　"
            End If
        End If
        Return sBuf
    End Function
    ''' <summary>
    ''' Builds a link to RRK_ConnectOnlineMeishi.aspx for the row, then replaces it with a blank
    ''' when the row cannot be linked.
    ''' </summary>
    Protected Function set_RRKPBPlus(ByVal row As DataRow) As String
        'Viewアクション追加対応(20200212)
        Dim sBuf As String = ""
        sBuf = "<a onClick=""window.open('RRK_ConnectOnlineMeishi.aspx?nRowNo=" & CStr(row(RRK_EX.nRowNo)) & "&windowStatus=1','_blank','')"">"
        sBuf = sBuf & "PBPlus連携"
        sBuf = sBuf & "</a>"

        ' A row qualifies only with a non-null, non-empty GUID and an existing front preview
        ' image.
        If IsDBNull(row(RRK_EX.sGUID)) Then
            sBuf = "　"
        Else
            'ｇuidがブランクの場合は"　"
            If row(RRK_EX.sGUID).Equals("") = True Then
                sBuf = "　"
            Else
                Dim sFilePath As String
                ' Checks the same _0_pr.jpg path as set_RRKOnlinePreview, with dMoskmDate
                ' converted by CDate before formatting.
                sFilePath = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\" & "online\" & Format(CDate(row(RRK_EX.dMoskmDate)), "yyyyMM") & "\" & row(RRK_EX.nRowNo) & "\" & row(RRK_EX.sGUID) & "_0_pr.jpg"
                If Not File.Exists(sFilePath) Then
                    sBuf = "　"
                End If
            End If
        End If
        Return sBuf
    End Function
    ''' <summary>
    ''' Replaces an empty or all-space value with a full-width space, so the label never renders
    ''' empty.
    ''' </summary>
    Private Function FontFilter(ByVal sVal As String) As String
        If Len(Trim(sVal)) = 0 Then
            sVal = "　"
        End If

        Return sVal
    End Function
    ''' <summary>
    ''' HTML-encodes the receiver's family and given names separately and joins them with a space.
    ''' </summary>
    Protected Function set_uketsukeName(ByVal row As DataRow) As String
        Return HttpUtility.HtmlEncode(row(RRK_EX.sUketsukeNameSei)) & " " & HttpUtility.HtmlEncode(row(RRK_EX.sUketsukeNameMei))
    End Function
    ''' <summary>
    ''' Returns True when the selection and bulk-delete elements should be hidden. It is False for
    ''' competence 3 or organization "0". With RirekiNohinNotification ON and bCancelButton False,
    ''' it is also False for competence 2 and 5. Integer.Parse throws if the competence value is not
    ''' an integer.
    ''' </summary>
    Protected Function isHiddenBox(Optional ByVal bCancelButton As Boolean = False) As Boolean
        Dim bRet As Boolean = True
        '権限がシステム管理者または組織「0」の場合は表示する（一括削除ボタンをかくすため）
        If Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(3) Or _dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            bRet = False
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiNohinNotification).Equals("ON") Then
            ' When bCancelButton is True, the notification rule is skipped and only the first rule
            ' decides.
            If bCancelButton Then
                '納品通知自動発火している場合、削除取消ボタンも表示させる
            Else
                '発火している場合に納品ボタンは裏に隠す
                If Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(2) _
                Or Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(5) Then
                    bRet = False
                End If
            End If
        End If

        Return bRet
    End Function
    ''' <summary>
    ''' Returns True when sTargetName appears in the tab-separated RirekiDisableColumn setting.
    ''' Matching is exact and case-sensitive. For example, a setting of
    ''' "sOrgaID&lt;TAB&gt;lKigawari" disables "lKigawari" but not "lkigawari".
    ''' </summary>
    Protected Function isDisableColumn(ByVal sTargetName As String) As Boolean
        clsLog.Debug("sTargetName=" & sTargetName)
        '指定されたColumnの表示を非表示とするフラグ
        Dim bRet As Boolean = False
        '非表示指定がない場合
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn).Length = 0 Then
        Else
            Dim vDisalble() As String = Nothing
            vDisalble = Split(clsSettingXML._dcXMLValue(ConfigKeys.RirekiDisableColumn), vbTab)
            Dim i As Long = 0
            For i = 0 To CLng(vDisalble.Count - 1)
                clsLog.Debug("vDisalble(" & i & ")=" & vDisalble(i))
                ' Stops at the first match; duplicate entries make no difference.
                If vDisalble(i) = sTargetName Then
                    bRet = True
                    Exit For
                End If
            Next
        End If
        Return bRet
    End Function

#End Region


End Class
