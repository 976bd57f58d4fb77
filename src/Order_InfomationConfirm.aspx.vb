Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Data
Imports System.Drawing
Imports ClosedXML.Excel
Imports System.IO
Imports System.Text
Imports _Log = BizCardWEB.clsLog

''' <summary>
''' Page class for the order confirmation screen. mainProc loads the HTML template, and most helpers
''' here render one read-only region and pass it to setReplace_Value under a %...% key. Behaviour
''' depends on the posted "mode" value ("approval", "cancel", "reject", "edit", or anything else,
''' which is treated as a normal apply), on flags in the login organisation record _dc_loginOGM, and
''' on clsSettingXML switches. make_InputApplyForm splits the selected detail rows out of
''' browserData. It re-reads each row from the database by its composite key, then renders hidden
''' inputs, a preview, labelled field rows and a price for it.
''' </summary>
Public Class Order_InfomationConfirm
    Inherits BizCardWEB.Edit_PageBase

    Protected lstPrevO As List(Of String)
    Protected lstPrevU As List(Of String)

    ''' <summary>
    ''' Shared detail table, created in make_InputApplyForm and read again by make_PreviewProc,
    ''' make_kakaku and the schedule step of that loop. make_PreviewProc (setting "1") and the
    ''' cancel/reject price branch call DBSelect on this same object. Any later getRow2dc or
    ''' TableValue read in the same loop pass therefore sees the rows of the most recent select, not
    ''' necessarily the row loaded at the top of the pass.
    ''' </summary>
    Dim dbMSD As clsMSDTable

    ''' <summary>
    ''' Runs the status check first. When the check returns text, the user is sent to the error
    ''' page; otherwise each region is built and stored under its placeholder in the sequence below.
    ''' </summary>
    Public Overrides Sub mainProc()

        ' Template for this page; the %...% keys set here and in the helpers are its placeholders.
        Me.HTMLFileName = "Order_InfomationConfirm.html"

        Me.setReplace_Value("%sOrgaID%", Me._dc_loginOGM(OGM.sOrgaID))
        ' Posted value written back unchanged. The error redirects in this class also prefer
        ' backPage_search over backPage whenever it is non-empty.
        Me.setReplace_Value("%backPage_search%", Me._browserData("backPage_search"))

        ' An empty return means the selection is still valid; anything else is the message to
        ' show.
        Dim msg As String = CheckOrderStatus_BeforeApprove()
        If msg <> "" Then
            ' Response.Redirect ends the response here, so none of the builders below run;
            ' Order_ListMSD.aspx is handed to SendErrPage along with the message.
            Response.Redirect(clsWebCommon.SendErrPage(msg.ToString, "Order_ListMSD.aspx", Nothing, Nothing))
        Else
            '入力画面作成
            Me.make_FennevanInputForm()

            '入力申請情報
            Me.make_InputApplyForm()

            '各モード情報設定
            Me.make_titleStr()

            Me.set_HaisoMax()

            ' %SelectShonin% stays empty unless the organisation has iSelectShonin "1".
            Me.make_ShoninSelect()

            ' %HIYOFUTAN% stays empty unless MYPlusHiyoFutan is "ON" and the mode is neither
            ' cancel nor reject.
            Me.make_HiyoFutan()


            'パラメータ再設定
            Me.setBackParam()

            ' Turns the preview-check part of the template into an HTML comment; see
            ' set_CheckPreview.
            Me.set_CheckPreview()

            Me.replace_haisoColumn()
            Me.replace_seikyuColumn()

            Me.setBackURL()

            Me.set_EditToken()

            ' Only sets %ORDER_MSG% when DratatiaAgency is "ON".
            Me.set_OrderMsg()
        End If
    End Sub

    ''' <summary>
    ''' Guards approval against rows whose status changed after the list was searched. It acts only
    ''' in "approval" mode with a Search_OrderStatus of "0" or "1". The posted lOrderStatus is split
    ''' on commas, and the first entry that differs from the searched status yields a three-line
    ''' message separated by CR LF. Example: search status "1" with lOrderStatus "1,1,0" gives the
    ''' message at the third entry, while "1,1" or an empty lOrderStatus returns "".
    ''' </summary>
    Private Function CheckOrderStatus_BeforeApprove() As String
        Dim msg As String = ""

        Dim sNowSearchOrderStatus As String = _browserData("Search_OrderStatus")   '検索条件での「明細状況」項目
        If _browserData("mode").Equals("approval") AndAlso sNowSearchOrderStatus <> "" Then
            Dim strOrderStatus As String = Me._browserData("lOrderStatus")
            If strOrderStatus <> "" Then
                If sNowSearchOrderStatus = "0" Or sNowSearchOrderStatus = "1" Then      '申請中 or承認待ちの時
                    ' The "," argument splits on the comma character, so "1,,1" yields an empty
                    ' entry, which also differs from the searched status and triggers the message.
                    Dim arrOrderStatus As String() = strOrderStatus.Split(",")
                    For Each value As String In arrOrderStatus
                        If value <> sNowSearchOrderStatus Then
                            msg = "承認しようとしているデータの中にステータスが変更されたデータがあります。" & Chr(13) & Chr(10)
                            msg = msg & "他の人が申請、承認、却下等行った可能性があります。" & Chr(13) & Chr(10)
                            msg = msg & "再度検索し直して下さい。"
                            ' Stops at the first mismatch; the message is the same however many
                            ' entries differ.
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Builds the read-only requester block for %Fennevan_InputForm%, filled only when
    ''' FennevanProduct is "ON" and the mode is "approval". Department, name and e-mail come from
    ''' the login admin record. Order number, due date and toll number come from the posted data and
    ''' are HTML-encoded before output.
    ''' </summary>
    Protected Sub make_FennevanInputForm()
        Dim strFennevanInputForm As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct) = "ON" And _
            Me._browserData("mode") = "approval" Then   '承認の場合

            strFennevanInputForm = strFennevanInputForm & gTab(1) & "<div class=""form-body"" style=""border-bottom: 2px solid #dedede;"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">%ADM_str_Busho%</label>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & _dc_loginADM("sBusho") & "</div>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine

            strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">%ADM_str_Name%</label>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & _dc_loginADM("sNameSei") & " " & _dc_loginADM("sNameMei") & "</div>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine

            ' The toll-number row appears only when the brimelixEditInput setting equals the login
            ' organisation's sOrgaID; the same comparison below switches the date label.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
                strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_TollNo%</label>" & vbNewLine
                strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                strFennevanInputForm = strFennevanInputForm & gTab(4) & System.Web.HttpUtility.HtmlEncode(Me._browserData("sTollNo")) & vbNewLine
                strFennevanInputForm = strFennevanInputForm & gTab(3) & "</div>" & vbNewLine
                strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine
            End If


            strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">%ADM_str_EMail%</label>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & _dc_loginADM("sEMail") & "</div>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine

            strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_OrderNo%</label>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(4) & System.Web.HttpUtility.HtmlEncode(Me._browserData("sOrderNo")) & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "</div>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine


            strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
            ' Order date label (注文年月日) for the brimelixEditInput organisation, sending date label
            ' (送付年月日) otherwise; the value shown is the same either way.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">注文年月日</label>" & vbNewLine
            Else
                strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">送付年月日</label>" & vbNewLine
            End If
            ' The value is the server's current date, formatted yyyy/MM/dd with the WeekdayName
            ' result in parentheses. It reflects when the page was rendered, not a stored order
            ' date.
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & Format(Now, "yyyy/MM/dd") & "(" & WeekdayName(Weekday(Now)) & ")</div>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine

            strFennevanInputForm = strFennevanInputForm & gTab(2) & "<div class=""form-group"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Noki%</label>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(4) & System.Web.HttpUtility.HtmlEncode(Me._browserData("sNoki")) & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(3) & "</div>" & vbNewLine
            strFennevanInputForm = strFennevanInputForm & gTab(2) & "</div>" & vbNewLine

            strFennevanInputForm = strFennevanInputForm & gTab(1) & "</div>" & vbNewLine
        End If

        ' Called unconditionally, so the placeholder is always replaced, with "" when the block is
        ' not shown.
        Me.setReplace_Value("%Fennevan_InputForm%", strFennevanInputForm)
    End Sub

    ''' <summary>
    ''' Returns the cost code and SAP user rows for one detail row, or "" unless the organisation
    ''' has iSeikyu "1" and SAPUserSelectMode is "ON". In cancel and reject modes the values come
    ''' from the stored row dcMSD. In other modes they come from posted data, with index (the row's
    ''' position in the selection) picking from the comma lists sSelectSeikyu and sSeikyuSyainNo.
    ''' Those lists must therefore hold one entry per selected row, in the same order.
    ''' </summary>
    Protected Function make_SAPInputForm(ByVal dcMSD As Dictionary(Of String, String), ByVal splitBrowserData As Dictionary(Of String, String), ByVal index As Integer) As String
        Dim strHtml As String = ""

        Dim sSeikyuHtml As String = ""
        If dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            '請求先機能有効
            If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                '選択式
                If _browserData("mode").Equals("cancel") Or _browserData("mode").Equals("reject") Then
                    '修正キャンセル却下は一覧にある情報をそのまま表示
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<label class=""col-md-3 control-label"">原価コード</label>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(dcMSD.Item(MSD.sGenkaCode)) & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "</div>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "</div>" & vbNewLine

                    '選択式のSAPユーザー氏名を表示
                    Dim sapUserName As String = ""
                    Dim tableSAPUser As New clsDataTable(tblSAPUser.tableName)
                    Dim dc As New Dictionary(Of String, String)
                    Dim dcResult As New Dictionary(Of String, String)
                    dc.Add(tblSAPUser.sOrgaID, dcMSD.Item(MSD.sOrgaID))
                    dc.Add(tblSAPUser.sSeikyuCode, dcMSD.Item(MSD.sSeikyuCode))
                    dc.Add(tblSAPUser.sSyainNo, dcMSD.Item(MSD.sSeikyuSyainNo))
                    ' The SAP user is matched on organisation, billing code and billing employee
                    ' number from the stored row. When the result is empty, the Count test below
                    ' falls back to showing the stored employee number alone.
                    tableSAPUser.DBSelect(tableSAPUser.createWhere(dc))
                    dcResult = tableSAPUser.getRow2dc()
                    If dcResult.Count > 0 Then
                        ' Shows "number name" as one HTML-encoded string.
                        sapUserName = System.Web.HttpUtility.HtmlEncode(dcResult.Item(tblSAPUser.sSyainNo) & " " & dcResult.Item(tblSAPUser.sName))
                    Else
                        '選択式で請求先のSAPユーザーが無いのはおかしい
                        sapUserName = System.Web.HttpUtility.HtmlEncode(dcMSD.Item(MSD.sSeikyuSyainNo))
                    End If
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<label class=""col-md-3 control-label"">SAPユーザー氏名コード</label>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(4) & sapUserName & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "</div>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "</div>" & vbNewLine
                Else
                    '選択式のSAPユーザー
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<label class=""col-md-3 control-label"">原価コード</label>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(splitBrowserData.Item("sGenkaCode")) & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "</div>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "</div>" & vbNewLine
                    ' Index picks this row's entry: with sSelectSeikyu "a,b" and index 1, the row
                    ' shows "b". A list shorter than the selection raises IndexOutOfRangeException
                    ' here.
                    Dim _lstSelectSeikyu As String() = _browserData("sSelectSeikyu").Split(",")
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<label class=""col-md-3 control-label"">SAPユーザー氏名コード</label>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(_lstSelectSeikyu(index)) & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(3) & "</div>" & vbNewLine
                    sSeikyuHtml = sSeikyuHtml & gTab(2) & "</div>" & vbNewLine

                    ' The posted billing employee number for this row must exist in ADM within the
                    ' login organisation. A count of zero redirects with Err003 and ends the
                    ' response; otherwise nothing more is added.
                    Dim _lstSeikyuBusho As String() = _browserData("sSeikyuSyainNo").Split(",")
                    Dim seikyuSyainNo As String = _lstSeikyuBusho(index)
                    Dim tableADM As New clsDataTable(ADM.tableName)
                    Dim dcADM As New Dictionary(Of String, String)
                    dcADM.Add(ADM.sOrgaID, Me._dc_loginOGM(OGM.sOrgaID))
                    dcADM.Add(ADM.sSyainNo, seikyuSyainNo)
                    Dim seikyuValid As Integer = tableADM.DBSelectCount(tableADM.createWhere(dcADM))
                    If seikyuValid > 0 Then
                    Else
                        ' The return target is backPage_search when it is non-empty, otherwise
                        ' backPage; IIf reads both regardless. The chosen value is percent-escaped
                        ' with Uri.EscapeDataString before being given to SendErrPage.
                        Dim backPage As Object = IIf((_browserData("backPage_search").Equals("")), _browserData("backPage"), _browserData("backPage_search"))
                        '実態に合わせメッセージ変更
                        backPage = System.Uri.EscapeDataString(backPage)
                        Response.Redirect(clsWebCommon.SendErrPage("%Order_InfomationConfirm_Msg_Err003%", backPage))
                    End If
                End If
            End If
        End If

        strHtml = sSeikyuHtml

        Return strHtml
    End Function

    ''' <summary>
    ''' Builds the page body in three stages. It first decides which columns to show: dcViewItem
    ''' maps a column or pseudo-key to its label. It then loads this year's and next year's holidays
    ''' and splits the posted selection into one dictionary per detail row. For each row it re-reads
    ''' the stored record and writes hidden inputs, preview, labelled rows, SAP rows, schedule date
    ''' and price, summing prices. Finally it fills %Make_InputForm%, %Confirm_TrueFalse% and
    ''' %Order_Confirm_Message%.
    ''' </summary>
    Protected Sub make_InputApplyForm()

        Dim disableTitle As New Dictionary(Of String, List(Of String))

        Dim listAddDisableTitle As New List(Of String)

        '表示する項目の設定
        dbMSD = New clsMSDTable("", DBConnection)
        ' Used only for its column list: make_InfomationConfirm treats keys that are columns of
        ' this table differently from keys that are not.
        Dim dbMSK As New clsDataTable(MSK.tableName, DBConnection)

        ' Dictionary.Add throws on a key that is already present, so each branch below adds a key
        ' at most once. The Welbetor branch uses the indexer, which adds or overwrites instead.
        Dim dcViewItem As New Dictionary(Of String, String)

        '請求先対応
        If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixSeikyu).Equals("ON") Then
            dcViewItem.Add(MSD.sSeikyuName1, "%Seikyu_Norrarix_SeikyuName1%")
            dcViewItem.Add(MSD.sSeikyuName2, "%Seikyu_Norrarix_SeikyuName2%")
            dcViewItem.Add(MSD.sSeikyuCodeK, "%Seikyu_Norrarix_SeikyuCodeK%")
            dcViewItem.Add(MSD.sSeikyuName3, "%Seikyu_Norrarix_SeikyuName3%")
            dcViewItem.Add(MSD.sSeikyuContact, "%Seikyu_Norrarix_SeikyuContact%")
        End If

        ' Employee number and card number rows are always requested; when NorrarixSeikyu is on,
        ' its billing rows are added ahead of them.
        dcViewItem.Add(MSD.sSyainNo, "%Order_str_SyainNo%")
        dcViewItem.Add(MSD.sMeishiNo, "%Order_str_MeishiNo%")

        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg) = "3" Then
                ' sFree4 is shown, labelled 募集人コード, only when DratatiaAgency is "ON" and the
                ' organisation's iGaikinFlg is "3".
                dcViewItem.Add(MSD.sFree4, "募集人コード")
            End If
        End If

        dcViewItem.Add(MSD.sNameSei, "%Order_str_Name%")
        dcViewItem.Add(MSD.lMoskmNum, "%Order_str_MoskmNum%")
        dcViewItem.Add(MSD.sBikoHacchu, "%Order_str_BikoHacchu%")

        ' The whole delivery block, including the BushoMaster replacement, applies only to
        ' organisations with iHaiso "1".
        If _dc_loginOGM(OGM.iHaiso).Equals("1") Then '配送使用の場合

            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                dcViewItem.Add(MSD.lDeliveryType, "%Haiso_Norrarix_DeliveryType%")
            End If


            dcViewItem.Add(MSD.sHaisoCode, "%Edit_str_Haiso%")

            Dim Haisodisp_Column As String = clsSettingXML._dcXMLValue(ConfigKeys.Haisodisp_Column)
            ' An empty Haisodisp_Column means every delivery column. Otherwise a column is shown
            ' when its name occurs anywhere in the setting string; this is a substring test, not a
            ' list split. Example: a setting naming tblHaiso.sYubin and tblHaiso.sAdd1 shows
            ' postal code and address 1 only, plus the delivery code, which is always added.
            Dim sHaisoAll As Boolean = Haisodisp_Column.Equals("")

            _Log.Debug("表示する配送カラム : " & Haisodisp_Column)

            ' The delivery name needs both EditInputApply_DispHaisoName "ON" and the column filter
            ' above.
            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
                If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sHaisoName) Then      '%haisoName%と%Haiso_Name%があるが設計書記載は %haisoName%
                    dcViewItem.Add(MSD.sHaisoName, "%haisoName%")
                End If
            End If

            If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sSendName) Then
                dcViewItem.Add(MSD.sHaisoSendName, "%sendName%")

            End If
            If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sYubin) Then
                dcViewItem.Add(MSD.sHaisoYubin, "%Yubin%")
            End If
            If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sAdd1) Then
                dcViewItem.Add(MSD.sHaisoAdd1, "%address1%")
            End If
            If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sAdd2) Then
                dcViewItem.Add(MSD.sHaisoAdd2, "%address2%")
            End If
            If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sAdd3) Then
                dcViewItem.Add(MSD.sHaisoAdd3, "%address3%")
            End If

            If sHaisoAll Or Haisodisp_Column.Contains(tblHaiso.sTel) Then     '連絡先
                dcViewItem.Add(MSD.sHaisoContact, "%tel%")
            End If

            ' For the brimelixEditInput organisation the delivery code and address rows are
            ' removed again. Remove on a key the filter never added just returns False. sHaisoName
            ' and lDeliveryType, if added, stay.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                dcViewItem.Remove(MSD.sHaisoCode)
                dcViewItem.Remove(MSD.sHaisoSendName)
                dcViewItem.Remove(MSD.sHaisoYubin)
                dcViewItem.Remove(MSD.sHaisoAdd1)
                dcViewItem.Remove(MSD.sHaisoAdd2)
                dcViewItem.Remove(MSD.sHaisoAdd3)
                dcViewItem.Remove(MSD.sHaisoContact)
            End If

            ' When both the BushoMaster setting and the organisation's iBushoMaster are "1",
            ' make_InputApplyForm_BushoMaster clears dcViewItem in place and refills a fixed list.
            ' This discards everything added so far: Norrarix billing rows, sFree4, delivery type
            ' and the filtered delivery columns. Keys added after this point still go on top.
            If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
                _Log.Debug("dc_loginOGM(OGM.iBushoMaster)=" & dc_loginOGM(OGM.iBushoMaster))
                If dc_loginOGM(OGM.iBushoMaster).Equals("1") Then
                    make_InputApplyForm_BushoMaster(dcViewItem)
                End If
            End If

        End If
        ' Billing code row for organisations with iSeikyu "1"; the brimelixEditInput organisation
        ' sees the billing name row instead.
        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then '請求先使用の場合
            dcViewItem.Add(MSD.sSeikyuCode, "%Order_str_SeikyuCode%")

            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = Me._dc_loginOGM(OGM.sOrgaID) Then
                dcViewItem.Remove(MSD.sSeikyuCode)
                dcViewItem.Add(MSD.sSeikyuName, "%Order_str_SeikyuName%")
            End If
        End If
        ' The delivery type row needs lHaisoType "1" and HaisoDDLHidden not "ON".
        If _dc_loginOGM(OGM.lHaisoType).Equals("1") Then	  '配送種類有効の場合
            If clsSettingXML._dcXMLValue(ConfigKeys.HaisoDDLHidden).Equals("ON") Then

            Else
                dcViewItem.Add(MSD.lHaisoType, "%Order_str_HaisoType%")
            End If
        End If
        ' Kyoten rows are never added in cancel or reject mode.
        Select Case Me._browserData("mode")
            Case "cancel", "reject"
            Case Else
                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                    dcViewItem.Add(MSD.sKyotenCode, "%Order_str_KyotenCode%")
                    dcViewItem.Add(MSD.sKyotenName, "%Order_str_KyotenName%")
                End If
        End Select

        ' With Welbetor_SelectShonin "1", sHaisoName is relabelled, and added if the delivery
        ' block did not add it. In cancel/reject, the stored sHaisoSendName and sSeikyuCode are
        ' shown under the approver and billing labels, added if missing. In other modes, three
        ' posted-only pseudo-keys are added instead; make_InfomationConfirm resolves them itself.
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            dcViewItem("sHaisoName") = "受取先(ロケーションコード+氏名)"

            If Me._browserData("mode").Equals("cancel") Or Me._browserData("mode").Equals("reject") Then
                dcViewItem(MSD.sHaisoSendName) = "申請先・承認者"
                dcViewItem(MSD.sSeikyuCode) = "請求先"
            Else
                dcViewItem.Add("selHikanriID", "申請先・承認者")
                dcViewItem.Add("selYosanCode", "請求先")
                dcViewItem.Add("txtYosanCode", "請求先に関する備考")
            End If

        End If
        'オンライン利用時変数
        If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
            ' The online-mode row requires Online "ON" with Online_OnlineMode "1". When
            ' OGMGaikinAdd is "ON" it is also suppressed for iGaikinFlg 4. The key is the MSK
            ' column name.
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then '外禁19文字対応
                Else
                    dcViewItem.Add(MSK.lOnlineMode, "%OnlineMode_Title%")
                End If
            Else
                dcViewItem.Add(MSK.lOnlineMode, "%OnlineMode_Title%")
            End If
        End If


        '他社業務委託用
        If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
            ' Four pseudo-keys for MelrevanHiyoCode organisations with iHiyoCode "1";
            ' make_InfomationConfirm adds a fixed account-code row after sBumonCode.
            If _dc_loginOGM(OGM.iHiyoCode).Equals("1") Then
                dcViewItem.Add("sBumonCode", "部門コード")
                dcViewItem.Add("sTantouNo", "担当者No")
                dcViewItem.Add("sKanriCode", "管理コード")
                dcViewItem.Add("sKakariCode", "係コード")
            End If
        End If


        '休日一覧取得
        Dim tableHoliday As New clsDataTable(tblHoliday.tableName, DBConnection)
        Dim dcHoliday As New Dictionary(Of String, String)
        Dim _whereHoliday As String = ""
        Dim dtNow As DateTime = System.DateTime.Now
        '今年と来年の休日取得
        dcHoliday.Add(tblHoliday.dDayOff, Format(dtNow, "yyyy"))
        ' The holiday condition is built from the year text alone, with createWhere's second
        ' argument True, then ORed with the same condition for the following year.
        _whereHoliday = tableHoliday.createWhere(dcHoliday, True)
        dcHoliday.Clear()
        ' Format yields the year as text; "+ 1" makes VB convert it to a number and add one, and
        ' the sum is converted back to text for Integer.Parse.
        dcHoliday.Add(tblHoliday.dDayOff, Integer.Parse(Format(dtNow, "yyyy") + 1).ToString)
        _whereHoliday = _whereHoliday & " or " & tableHoliday.createWhere(dcHoliday, True)
        ' One select covers both years. The loaded table is passed unchanged to make_ShimeDateHtml
        ' and make_ScheduleHassoDate for every row.
        tableHoliday.DBSelect(_whereHoliday)
        Dim pageBody As String = ""

        '申請完了時に使用するデータ取得
        Dim lstBrowserData As List(Of Dictionary(Of String, String)) = clsWebCommon.getSplitBrowserData(dbMSD, browserData, cKey)

        ' No rows means nothing to confirm; the redirect ends the response before any markup is
        ' built.
        If lstBrowserData.Count.Equals(0) Then
            Me.Page.Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%"))
        End If
        ' Collects the schedule part of the confirmation text: a header, then one date per row,
        ' each preceded by "\n". VB does not treat "\n" as an escape, so these stay as literal
        ' backslash-n pairs.
        Dim StrBuild As New StringBuilder

        _Log.Debug("_dc_loginOGM(iShimeDateFlg) : " & Me._dc_loginOGM(OGM.iShimeDateFlg))
        If Me._dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Then  '企業経費明細出力で使用
            StrBuild.Append("【%Order_str_ShimeDate%】")
        End If
        ' Running total across rows, added to either by make_kakaku through its ByRef parameter or
        ' directly in the posted-price branch.
        Dim intTotalPrice_Detail As Integer = 0
        For Each splitData As Dictionary(Of String, String) In lstBrowserData
            ' IndexOf compares dictionary instances, giving the row's position; e.g. the third
            ' selected row has index 2.
            Dim index As Integer = lstBrowserData.IndexOf(splitData)

            _Log.Debug(index.ToString & "個目の選択行")


            '複合キーのMSD明細が入力データ内にあるか
            Dim isExistError As Boolean = False
            Dim keyMSD As New Dictionary(Of String, String)
            ' Collects the composite key from the posted row, ignoring lPrintSide. A row lacking
            ' any other key column is skipped entirely: no hidden inputs, preview or price.
            For Each key As String In dbMSD.GetTableKey
                If key.Equals(MSD.lPrintSide) Then
                    Continue For
                End If
                If splitData.ContainsKey(key) = False Then
                    isExistError = True
                    Exit For
                Else
                    keyMSD.Add(key, splitData.Item(key))
                End If
            Next

            If isExistError Then
                Continue For
            End If

            ' Loads the stored record for this key. Because lPrintSide is not in the filter, both
            ' front and back rows can match.
            dbMSD.DBSelect(dbMSD.createWhere(keyMSD))
            Dim rowMSD As Dictionary(Of String, String) = dbMSD.getRow2dc()

            ' The first row opens a plain div; each later row closes the previous div and opens an
            ' otherMSD div, and the tag after the loop closes the last. Three rows give div, /div
            ' + otherMSD, /div + otherMSD, then /div.
            If index = 0 Then
                '１件目
                pageBody = pageBody & gTab(1) & "<div >" & vbCrLf
            Else
                '２件目以降オプションの部分
                pageBody = pageBody & gTab(1) & "</div >" & vbCrLf
                pageBody = pageBody & gTab(1) & "<div class=""otherMSD"" style=""padding:20px 0 0;margin: 20px 0 0;border-top: 1px solid #dedede;"" display:none >" & vbCrLf
            End If
            ' Each posted key except lPrintSide becomes a hidden input, so the next step receives
            ' the same row. Values come from getData_BrowserOrDB, which prefers posted over
            ' stored. Key columns are encrypted with cKey, then HTML-encoded into the value
            ' attribute.
            For Each key As String In splitData.Keys
                If key.Equals(MSD.lPrintSide) Then
                    '裏面情報は裏部分で取得
                    Continue For
                End If
                Dim browserValue As String = getData_BrowserOrDB(key, splitData, rowMSD)
                If dbMSD.GetTableKey.Contains(key) Then
                    browserValue = cKey.EncryptString(browserValue)
                End If
                ' In cancel/reject the hidden sBikoHacchu is left out here, because
                ' make_InfomationConfirm writes its own text box and an empty hidden field with
                ' that name in those modes.
                If key.Equals(MSD.sBikoHacchu) And (Me._browserData("mode").Equals("cancel") Or Me._browserData("mode").Equals("reject")) Then
                    '修正キャンセル・却下の場合、備考発注表示を行わない
                Else
                    pageBody = pageBody & gTab(2) & "<input type=""hidden"" name=""" & key & """ value=""" & System.Web.HttpUtility.HtmlEncode(browserValue) & """>" & vbCrLf
                End If
                '指定配送先
                If key.Equals(MSD.sHaisoCode) Then
                    ' When the row has a delivery code but no delivery name, the name is looked up
                    ' from tblHaiso and added comma-escaped; the billing name below follows the
                    ' same rule.
                    If splitData.Keys.Contains(MSD.sHaisoName) = False Then
                        pageBody = pageBody & gTab(2) & "<input type=""hidden"" name=""sHaisoName"" value=""" & clsCommon.encodeEscapeComma(getHaisoName(getData_BrowserOrDB(MSD.sHaisoCode, splitData, rowMSD))) & """>" & vbCrLf
                    End If
                End If
                If key.Equals(MSD.sSeikyuCode) Then
                    If splitData.Keys.Contains(MSD.sSeikyuName) = False Then
                        pageBody = pageBody & gTab(2) & "<input type=""hidden"" name=""sSeikyuName"" value=""" & clsCommon.encodeEscapeComma(getSeikyuName(getData_BrowserOrDB(MSD.sSeikyuCode, splitData, rowMSD))) & """>" & vbCrLf
                    End If
                End If
            Next

            'Payment必須対応
            'Detail情報
            If clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_Payment).Equals("ON") Then
                ' With RennotecLife_Payment "ON", sBikoHacchu is a required payment number for
                ' every row. Each of these redirects to the error page and ends the response: an
                ' empty value; a value already in RRK_EX for this organisation; or, with
                ' RennotecLife_PaymentMaster "ON", a value listed in the payment master.
                Dim BikoHacchu As String = getData_BrowserOrDB("sBikoHacchu", splitData, rowMSD)

                Dim dcBrowserDataAlias As New Dictionary(Of String, String)

                ' Copies every posted value URL-encoded, with backPage forced to
                ' Edit_ListMSD.aspx; the copy is handed to SendErrPage together with
                ' Edit_InputApply.aspx.
                For Each key As String In browserData.Keys
                    dcBrowserDataAlias.Add(key, HttpUtility.UrlEncode(browserData(key)))
                Next

                If dcBrowserDataAlias.ContainsKey("backPage") Then
                    dcBrowserDataAlias("backPage") = "Edit_ListMSD.aspx"
                End If

                If BikoHacchu <> "" Then
                    Dim tableRRK_EX As New clsDataTable(RRK_EX.tableName, DBConnection)
                    ' Single quotes in the number are doubled before it is placed inside the
                    ' quoted literal of the where clause.
                    Dim where As String = RRK_EX.sOrgaID & "='" & dc_loginOGM(OGM.sOrgaID) & "' and " &
                                                        RRK_EX.sBikoHacchu & "='" & Replace(BikoHacchu, "'", "''") & "'"
                    If tableRRK_EX.DBSelectCount(where) > 0 Then
                        Response.Redirect(clsWebCommon.SendErrPage("入力された決済番号「" & BikoHacchu & "」は既に使用されています。別の決済番号入力してください。", "Edit_InputApply.aspx", dcBrowserDataAlias))
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_PaymentMaster).Equals("ON") Then
                        Dim tablePaymentMaster As New clsDataTable(tblPaymentMaster.tablename, DBConnection)
                        where = tblPaymentMaster.sOrgaID & "='" & dc_loginOGM(OGM.sOrgaID) & "' and " &
                                                        tblPaymentMaster.sPaymentNumber & "='" & Replace(BikoHacchu, "'", "''") & "'"
                        If tablePaymentMaster.DBSelectCount(where) > 0 Then
                            Response.Redirect(clsWebCommon.SendErrPage("入力された決済番号「" & BikoHacchu & "」は使用できません。別の決済番号入力してください。", "Edit_InputApply.aspx", dcBrowserDataAlias))
                        End If
                    End If
                Else
                    Response.Redirect(clsWebCommon.SendErrPage("決済番号が入力されていません。決済番号は必ず入力してください。", "Edit_InputApply.aspx", dcBrowserDataAlias))
                End If
            End If

            ' Preview markup first, then the labelled rows and the SAP rows, each appended to
            ' pageBody in that order.
            pageBody = pageBody & make_PreviewProc(rowMSD, index)

            pageBody = pageBody & make_InfomationConfirm(dcViewItem, rowMSD, splitData, dbMSK, index)

            'SAPユーザー
            Dim sSapUserHtml As String = ""
            sSapUserHtml = make_SAPInputForm(rowMSD, splitData, index)
            pageBody = pageBody & sSapUserHtml


            _Log.Debug("_dc_loginOGM(""iShimeDateFlg"") : " & Me._dc_loginOGM(OGM.iShimeDateFlg))
            ' Schedule date: lHaisoType comes from the posted row when that key is present
            ' (non-numeric gives 0); otherwise it comes from dbMSD's current row through CInt.
            If Me._dc_loginOGM("iShimeDateFlg").Equals("1") Then  '企業経費明細出力で使用
                Dim setHaisoType As Integer = 0
                If splitData.ContainsKey(MSD.lHaisoType) Then
                    If IsNumeric(splitData.Item(MSD.lHaisoType)) Then
                        setHaisoType = CInt(splitData.Item(MSD.lHaisoType))    '選択されている処理方法
                    End If
                Else
                    'splitBrowserDataにデータがない場合はMSDテーブルから処理方法取得
                    Dim seletrow As Dictionary(Of String, String) = dbMSD.getRow2dc()
                    setHaisoType = CInt(seletrow.Item(MSD.lHaisoType))
                End If
                ' With BELNEZA_TokureiShinsei "1" no date row is shown, but the date is still
                ' appended to the confirmation text below.
                If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                    '日程希望入力はなしでOK
                Else
                    pageBody = pageBody & Me.make_ShimeDateHtml(setHaisoType, tableHoliday)
                End If
                StrBuild.Append("\n")
                ' Computes the same schedule date again for the message, formatted with
                ' clsWebCommon.dateFormat.
                StrBuild.Append(Format(clsWebCommon.make_ScheduleHassoDate(Me.dc_loginADM, Me.dc_loginOGM, DateTime.Now, setHaisoType, tableHoliday, DBConnection), clsWebCommon.dateFormat))
            End If

            ' When FennevanProduct or ProductMaster_NotShowPrice is "ON", price handling is
            ' skipped for the row, so the total stays 0.
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_NotShowPrice).Equals("ON") Then
                '価格表示なしの場合は以下の処理を処理しない
                Continue For
            End If
            '1.価格マスタが有効なら価格マスタの値段をSumしてHTML化
            '価格、計
            _Log.Debug("_dc_loginOGM(""iProductMasterFlg"") : " & Me._dc_loginOGM(OGM.iProductMasterFlg))
            ' Prices apply only with iProductMasterFlg "1". chkMode becomes False only when
            ' ProductMaster_HaisoType is "1" and delivery is on; the price then comes from the
            ' posted lPrice instead of the price master.
            If Me._dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then     '価格マスタを使って画面を動作
                Dim chkMode As Boolean = True
                If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
                    If dc_loginOGM(OGM.iHaiso).Equals("1") Then     '配送が有効なら以下のスキップは不要
                        chkMode = False
                    End If
                End If
                If chkMode = True Then
                    pageBody = pageBody & make_kakaku(dbMSD, splitData, intTotalPrice_Detail, rowMSD)
                Else
                    Dim work_lPrice As Long = 0
                    Dim lPrice As String = ""
                    Dim dHaisoDate As Date = "1900/01/01"
                    Dim HaisoDate As String = ""
                    Try
                        ' Val reads leading digits only, so "1500" gives 1500 and "1,500" gives 1.
                        ' Any exception in this block, such as a missing key or an unparsable
                        ' dHaisoDate, is swallowed and keeps the values set before it.
                        work_lPrice = Val(splitData.Item("lPrice"))
                        lPrice = Format(work_lPrice, "#,0")

                        dHaisoDate = splitData.Item("dHaisoDate")       'カレンダー選択された時のバリデーション
                        HaisoDate = Format(dHaisoDate, "yyyy/MM/dd")
                    Catch ex As Exception
                    End Try
                    ' In cancel/reject the price is recalculated from the stored record by
                    ' clsCommon.GetProductList instead of using the posted lPrice. The
                    ' recalculation uses the record's lPAPR_MODE, lHaisoType and lMoskmNum, and
                    ' work_lPrice is reformatted after the call.
                    If browserData("mode") = "cancel" Or browserData("mode") = "reject" Then
                        '修正キャンセル時のdHaisoDate
                        '配送日は修正キャンセル時の設定のため現在日から
                        Dim dtHaisoBase As DateTime = Now
                        HaisoDate = clsCommon.lf_MakeScheduleHasoDate(dc_loginOGM, dtHaisoBase, CLng(dbMSD.TableValue.Rows(0).Item(MSD.lHaisoType)))
                        Dim _row_dc As New Dictionary(Of String, String)
                        Dim _row_dcOnline As New Dictionary(Of String, String)
                        Dim _listDCProduct As New List(Of Dictionary(Of String, String))
                        _row_dc.Clear()
                        _row_dcOnline.Clear()
                        Dim lPapr As Long = -1
                        _row_dc = dbMSD.getRow2dc(dbMSD.TableValue.Rows(0))
                        Dim mode As Long = _row_dc.Item(MSD.lPAPR_MODE)

                        'オンラインマスター取得
                        Dim tableMSD As New clsDataTable(MSD.tableName, dbMSD.dbconnect)
                        Dim _dcMsd As New Dictionary(Of String, String)
                        _dcMsd.Add(MSD.sOrgaID, _row_dc.Item(MSD.sOrgaID))
                        _dcMsd.Add(MSD.sSyainNo, _row_dc.Item(MSD.sSyainNo))
                        _dcMsd.Add(MSD.sMeishiNo, _row_dc.Item(MSD.sMeishiNo))
                        _dcMsd.Add(MSD.lPrintSide, 1)      '身分証明は裏のみ
                        _dcMsd.Add(MSD.lKigawari, 0)        '身分証明は裏のみ
                        ' Looks for the companion row with lPrintSide 1 and lKigawari 0 for the
                        ' same employee and card. When found, dbMSD is reselected to it and its
                        ' record is passed as the online row; otherwise an empty dictionary is
                        ' passed.
                        If tableMSD.DBSelectCount(tableMSD.createWhere(_dcMsd)) > 0 Then
                            dbMSD.DBSelect(dbMSD.createWhere(_dcMsd))
                            _row_dcOnline = dbMSD.getRow2dc()
                        End If
                        lPapr = clsCommon.GetProductList(_row_dc, _row_dcOnline, mode, _listDCProduct, Val(_row_dc.Item(MSD.lHaisoType)), Val(_row_dc.Item(MSD.lMoskmNum)), work_lPrice)
                        lPrice = Format(work_lPrice, "#,0")
                    End If
                    pageBody = pageBody & "<div class=""form-group"">" & vbNewLine
                    pageBody = pageBody & "<label class=""col-md-3 control-label"">価格</label>" & vbNewLine
                    pageBody = pageBody & "    <div class=""col-md-8 read-only"">" & lPrice & "円</div>" & vbNewLine
                    pageBody = pageBody & "    </div>" & vbNewLine
                    ' Adds the row's price, posted or recalculated, to the running total.
                    intTotalPrice_Detail = intTotalPrice_Detail + work_lPrice
                End If
            End If

        Next

        ' Closes the div opened for the last row.
        pageBody = pageBody & gTab(1) & "</div >" & vbCrLf

        Me.setReplace_Value("%Make_InputForm%", pageBody)

        'Save確認メッセージ
        Dim confirmTF As String = "false"
        Dim confirmStr As String = String.Empty
        If Me._browserData("mode").Equals("cancel") Or Me._browserData("mode").Equals("reject") Then
        Else
            If _dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Or _dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then    '日程希望が有効または価格マスタが有効の場合
                If _dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Then    '日程希望が有効の場合
                    confirmStr = StrBuild.ToString & "\n\n"
                End If
                If _dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                    confirmStr = confirmStr & "【%Order_str_TotalPrice%】\n" & String.Format("{0:#,0}", intTotalPrice_Detail) & "\n\n"
                End If

                '価格マスタ利用時 日程利用時のMessageはここで表示
                If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_NotShowPrice).Equals("ON") Then
                    '価格表示なしの場合は任意メッセージなしのため空文字
                    confirmStr = ""
                End If
                'MESSAGEIDのメッセージから受け取った文字列を表示
                confirmStr = confirmStr & getMessage("Order_InfomationConfirm_Msg_Confirm001", CStr(IIf(_browserData("mode").Equals("approval"), "%Order_InfomationConfirm_mode_InfoB2%", "%Order_InfomationConfirm_mode_InfoB3%")))
                confirmTF = "true"
            Else
            End If
        End If
        ' FennevanMode "ON" replaces the whole text with Confirm002, in every mode, without
        ' changing the flag.
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanMode).Equals("ON") Then
            confirmStr = getMessage("Order_InfomationConfirm_Msg_Confirm002", CStr(IIf(_browserData("mode").Equals("approval"), "%Order_InfomationConfirm_mode_InfoB2%", "%Order_InfomationConfirm_mode_InfoB3%")))
        End If
        '費用負担選択用
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            ' With MYPlusHiyoFutan "ON", a non-approval request with lHiyoFutan "1" replaces the
            ' text with Confirm001 using the approval wording, again without changing the flag.
            Select Case _browserData("mode")
                Case "approval"
                Case Else
                    If _browserData("lHiyoFutan") = "1" Then
                        confirmStr = getMessage("Order_InfomationConfirm_Msg_Confirm001", {"%Order_InfomationConfirm_mode_InfoB2%"})
                    End If
            End Select
        End If
        setReplace_Value("%Confirm_TrueFalse%", confirmTF)
        setReplace_Value("%Order_Confirm_Message%", confirmStr)
    End Sub

    ''' <summary>
    ''' One read-only row showing the date from clsWebCommon.make_ScheduleHassoDate for the given
    ''' delivery type. The calculation starts from the current time and uses the preloaded holiday
    ''' table; the confirmation text computes the same value for its schedule lines.
    ''' </summary>
    Protected Function make_ShimeDateHtml(ByVal HaisoType As Integer, ByVal Holiday As clsDataTable) As String
        Dim strHtml As String = ""
        strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
        strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">%Order_str_ShimeDate%</label>" & vbNewLine
        strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
        strHtml = strHtml & Format(clsWebCommon.make_ScheduleHassoDate(Me.dc_loginADM, Me.dc_loginOGM, DateTime.Now, HaisoType, Holiday, DBConnection), clsWebCommon.dateFormat)
        strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
        strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
        Return strHtml
    End Function

    ''' <summary>
    ''' Looks up one row's price in the price master and adds it to totalKakaku. It first requires
    ''' at least one product row for the organisation, then takes the front (lPrintSide 0) and back
    ''' (lPrintSide 1) pattern IDs from the rows currently in dbMSD. It resolves the product and
    ''' selects the price by organisation, product code and quantity (lMoskmNum, posted or stored).
    ''' A missing product or price redirects with Err001 or Err002 and ends the response.
    ''' </summary>
    Protected Function make_kakaku(ByVal dbMSD As clsMSDTable, ByVal splitBrowserData As Dictionary(Of String, String), ByRef totalKakaku As Integer, ByVal inputFormMSD As Dictionary(Of String, String)) As String
        Dim strHtml As String

        Dim row As Dictionary(Of String, String) = dbMSD.getRow2dc()

        Dim dbMST As New clsDataTable(tblProduct.tableName, DBConnection)
        Dim dcMST As New Dictionary(Of String, String)
        dcMST.Add(tblProduct.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        If dbMST.DBSelectCount(dbMST.createWhere(dcMST)) > 0 Then
        Else
			'backPage_searchあれば使用
            Dim backPage As Object = IIf((_browserData("backPage_search").Equals("")), _browserData("backPage"), _browserData("backPage_search"))
            '実態に合わせメッセージ変更
            backPage = System.Uri.EscapeDataString(backPage)
            Response.Redirect(clsWebCommon.SendErrPage("%Order_InfomationConfirm_Msg_Err001%", backPage))
        End If
        Dim pattern0 As Integer = 0
        Dim pattern1 As Integer = 0
        ' A side with no row keeps pattern 0; if several rows share a side, the last one wins.
        For Each row1 As DataRow In dbMSD.TableValue.Rows
            Select Case row1.Item(MSD.lPrintSide)
                Case 0
                    pattern0 = CInt(row1.Item(MSD.lPatternID))
                Case 1
                    pattern1 = CInt(row1.Item(MSD.lPatternID))
            End Select
        Next
        Dim dcMSD As New Dictionary(Of String, String) '決済にデータない為から
        Dim productRow As Dictionary(Of String, String) = clsWebCommon.getProductRow(_dc_loginOGM(OGM.sOrgaID), pattern0, pattern1, dbMST, Nothing, DBConnection)
        Dim dbPrice As New clsDataTable(tblPriceTable.tableName, DBConnection)
        Dim dcPrice As New Dictionary(Of String, String)
        ' The organisation is read from the posted row, using OGM.sOrgaID as the key name.
        dcPrice.Add(tblPriceTable.sOrgaID, splitBrowserData.Item(OGM.sOrgaID))
        dcPrice.Add(tblPriceTable.sProductCode, productRow.Item(tblPriceTable.sProductCode))
        dcPrice.Add(tblPriceTable.lHakoNum, Me.getData_BrowserOrDB(MSD.lMoskmNum, splitBrowserData, inputFormMSD))
        dbPrice.DBSelect(dbPrice.createWhere(dcPrice))
        clsLog.Debug("価格マスタ件数 : " & dbPrice.TableValue.Rows.Count.ToString)

        If dbPrice.TableValue.Rows.Count < 1 Then
            clsLog.Debug("価格マスタ取得失敗 SQLWhere句=[" & dbPrice.createWhere(dcPrice) & "]")

            Dim backPage As Object = IIf((_browserData("backPage_search").Equals("")), _browserData("backPage"), _browserData("backPage_search"))
            '実態に合わせメッセージ変更
            backPage = System.Uri.EscapeDataString(backPage)
            Response.Redirect(clsWebCommon.SendErrPage("%Order_InfomationConfirm_Msg_Err002%", backPage))
        End If
        Dim rowMST As Dictionary(Of String, String) = dbPrice.getRow2dc()

        strHtml = ""
        strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
        strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">%Order_str_Price%</label>" & vbNewLine
        strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine

        Dim price As Integer = 0
        ' A blank lPrice counts as 0; otherwise CInt is used, e.g. "1200" shows as 1,200 and adds
        ' 1200 to the total.
        If rowMST.Item("lPrice") <> "" Then
            price = CInt(rowMST.Item("lPrice"))
        End If
        strHtml = strHtml & gTab(3) & "<div class=""Price"">" & String.Format("{0:#,0}", price) & "</div>" & vbNewLine

        strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
        strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
        totalKakaku = totalKakaku + price
        Return strHtml
    End Function

    ''' <summary>
    ''' Chooses title, info texts, subtitle, button label, button id and the ApplyProc call. Cancel
    ''' and reject use sets 5 and 4. Otherwise the request is a direct order (set 1,
    ''' ApplyProc('order')) when directFlg is set, or when a login admin with iCompetence "3" is
    ''' approving. Failing that, "approval" uses set 2 with btnApply, and any other mode uses set 3
    ''' with ApplyProc('apply').
    ''' </summary>
    Protected Sub make_titleStr()
        Dim strDirectTitle As String = ""
        Dim strDirectInfoA As String = ""
        Dim strDirectInfoB As String = ""
        Dim strDirectSubTitle As String = ""
        Dim strDirectButton As String = ""
        Dim strConfirmButton As String = ""
        Dim strProcFunc As String = ""

        _Log.Debug("mode : " & _browserData("mode"))

        If Me._browserData("mode").Equals("cancel") Then
            _Log.Debug("キャンセルモードで遷移")
            strDirectTitle = "%Order_InfomationConfirm_mode_Title5%"
            strDirectInfoA = "%Order_InfomationConfirm_mode_InfoA5%"
            strDirectInfoB = "%Order_InfomationConfirm_mode_InfoB5%"
            strDirectSubTitle = "%Order_InfomationConfirm_mode_SubTitle5%"
            strDirectButton = "%Order_InfomationConfirm_mode_Button5%"
            strConfirmButton = "btnConfirmOrder"
            strProcFunc = "ApplyProc('" & Me._browserData("mode") & "')"
            '下へModeは押下された申請ボタンがする
        ElseIf Me._browserData("mode").Equals("reject") Then
            _Log.Debug("却下モードで遷移")
            strDirectTitle = "%Order_InfomationConfirm_mode_Title4%"
            strDirectInfoA = "%Order_InfomationConfirm_mode_InfoA4%"
            strDirectInfoB = "%Order_InfomationConfirm_mode_InfoB4%"
            strDirectSubTitle = "%Order_InfomationConfirm_mode_SubTitle4%"
            strDirectButton = "%Order_InfomationConfirm_mode_Button4%"
            strConfirmButton = "btnConfirmOrder"
            strProcFunc = "ApplyProc('" & Me._browserData("mode") & "')"

            '下へModeは押下された申請ボタンがする
        Else
            Dim directFlg As Boolean = False

            ' When clsCommon.EnableApplyFlow accepts the organisation's iDirectOrder and
            ' lMultiApproval, directFlg is True only for a login admin with iCompetence "0" and
            ' iApplyFlow "1". Otherwise it is True when iDirectOrder is "2".
            If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then
                Dim compe As String = Me._dc_loginADM(ADM.iCompetence)
                If compe = CStr(0) Then   '新規管理者
                    '事前承認フロー有効で新規管理者なら
                    If Me._dc_loginADM(ADM.iApplyFlow).Equals("1") Then
                        directFlg = True
                    Else
                        directFlg = False
                    End If
                Else

                End If
            Else
                If _dc_loginOGM(OGM.iDirectOrder).Equals("2") Then
                    directFlg = True
                End If
            End If
            _Log.Debug("directFlg : " & directFlg)
            If directFlg Or (Me._dc_loginADM("iCompetence").Equals("3") And Me._browserData("mode").Equals("approval")) Then
                '直接発注か、新規管理者の所属しているグループの情報を承認している場合
                _Log.Debug("直接発注モードで遷移")
                strDirectTitle = "%Order_InfomationConfirm_mode_Title1%"
                strDirectInfoA = "%Order_InfomationConfirm_mode_InfoA1%"
                strDirectInfoB = "%Order_InfomationConfirm_mode_Button1%"
                strDirectSubTitle = "%Order_InfomationConfirm_mode_SubTitle1%"
                strDirectButton = "%Order_InfomationConfirm_mode_Button1%"
                strConfirmButton = "btnConfirmOrder"
                strProcFunc = "ApplyProc('order')"
            Else
                Select Case Me._browserData("mode")
                    Case "approval"
                        _Log.Debug("承認発注モードで遷移")
                        strDirectTitle = "%Order_InfomationConfirm_mode_Title2%"
                        strDirectInfoA = "%Order_InfomationConfirm_mode_InfoA2%"
                        strDirectInfoB = "%Order_InfomationConfirm_mode_InfoB2%"
                        strDirectSubTitle = "%Order_InfomationConfirm_mode_SubTitle2%"
                        strDirectButton = "%Order_InfomationConfirm_mode_Button2%"
                        strConfirmButton = "btnApply"
                        strProcFunc = "ApplyProc('approval')"
                    Case Else
                        '通常
                        _Log.Debug("通常申請モードで遷移")
                        strDirectTitle = "%Order_InfomationConfirm_mode_Title3%"
                        strDirectInfoA = "%Order_InfomationConfirm_mode_InfoA3%"
                        strDirectInfoB = "%Order_InfomationConfirm_mode_InfoB3%"
                        strDirectSubTitle = "%Order_InfomationConfirm_mode_SubTitle3%"
                        strDirectButton = "%Order_InfomationConfirm_mode_Button3%"
                        strConfirmButton = "btnApply"
                        strProcFunc = "ApplyProc('apply')"
                End Select
            End If

            '費用負担選択用
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                ' With MYPlusHiyoFutan "ON" and lHiyoFutan "1", the direct-order set overrides the
                ' choice above, even in approval mode. Cancel and reject are unaffected because
                ' this sits in the else branch.
                If _browserData("lHiyoFutan") = "1" Then
                    _Log.Debug("個人負担のため、直接発注モードで遷移")
                    strDirectTitle = "%Order_InfomationConfirm_mode_Title1%"
                    strDirectInfoA = "%Order_InfomationConfirm_mode_InfoA1%"
                    strDirectInfoB = "%Order_InfomationConfirm_mode_Button1%"
                    strDirectSubTitle = "%Order_InfomationConfirm_mode_SubTitle1%"
                    strDirectButton = "%Order_InfomationConfirm_mode_Button1%"
                    strConfirmButton = "btnConfirmOrder"
                    strProcFunc = "ApplyProc('order')"
                End If
            End If

        End If

        ' The raw posted mode is also echoed into the page.
        setReplace_Value("%mode%", Me._browserData("mode"))
        setReplace_Value("%DIRECT_TITLE%", strDirectTitle)
        setReplace_Value("%DIRECT_INFOA%", strDirectInfoA)
        setReplace_Value("%DIRECT_INFOB%", strDirectInfoB)
        setReplace_Value("%DIRECT_SUBTITLE%", strDirectSubTitle)
        setReplace_Value("%DIRECT_BUTTON%", strDirectButton)
        setReplace_Value("%DIRECT_BUTTON_ID%", strConfirmButton)
        setReplace_Value("%DIRECT_BUTTON_PROC%", strProcFunc)


        Dim HelpMsg As String = ""
        ' Help text is assembled from two message placeholders: Help02 inside a "case" span,
        ' followed by Help01.
        HelpMsg = HelpMsg & "<p><span class=""case"">%Order_InfomationConfirm_Msg_Help02%</span>"
        HelpMsg = HelpMsg & "%Order_InfomationConfirm_Msg_Help01%</p>"
        setReplace_Value("%HELPMSG%", HelpMsg)
        setReplace_Value("%Proc_Mode%", Me._browserData("Proc_Mode"))
    End Sub

    ''' <summary>
    ''' Always writes empty preview lists and sets the start and end markers to "&lt;!--" and
    ''' "--&gt;". Whatever the template places between %CheckPreview_S% and %CheckPreview_E% is
    ''' therefore emitted inside an HTML comment.
    ''' </summary>
    Protected Sub set_CheckPreview()

        Dim prev_S As String = "<!--"
        Dim prev_E As String = "-->"

        Dim PrevO_List As String = "" 'PrevOのリスト
        Dim PrevU_List As String = "" 'PrevUのリスト

        setReplace_Value("%PrevO_List%", PrevO_List)
        setReplace_Value("%PrevU_List%", PrevU_List)
        setReplace_Value("%CheckPreview_S%", prev_S)
        setReplace_Value("%CheckPreview_E%", prev_E)

    End Sub

    ''' <summary>
    ''' Returns the preview markup for one row according to PreviewInputApply: "0" or "3" gives a
    ''' button calling MeishiPreview, "1" gives server-rendered front and back images, and "2" gives
    ''' PDF viewer iframes. Any other value gives "". Setting "2" falls back to the button in cancel
    ''' and reject.
    ''' </summary>
    Protected Function make_PreviewProc(ByVal dcMSD As Dictionary(Of String, String), ByVal index As Integer) As String

        Dim strHtml As String = ""

        Dim PreviewInputApplyMode As String = clsSettingXML._dcXMLValue(ConfigKeys.PreviewInputApply)

        If PreviewInputApplyMode = "2" Then
            If Me._browserData("mode").Equals("cancel") Or Me._browserData("mode").Equals("reject") Then
                PreviewInputApplyMode = "0"
            End If
        End If

        Select Case PreviewInputApplyMode
            Case "0", "3"
                'プレビューが無効の場合
                strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label""></label>" & vbNewLine
                strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                ' The four key values are encrypted with cKey and URI-escaped before being placed
                ' in the quoted JavaScript arguments of the onclick handler.
                Dim sOrgaID As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD(MSD.sOrgaID)))
                Dim sSyainNo As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD(MSD.sSyainNo)))
                Dim sMeishiNo As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD(MSD.sMeishiNo)))
                Dim lKigawari As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD(MSD.lKigawari)))
                strHtml = strHtml & gTab(3) & "<input id=""btnPreview2"" class=""btn btn-sub btn-main"" type=""button"" value=""%Order_Button_Preview%"" name=""op"" OnClick=""JavaScript:MeishiPreview('" & sOrgaID & "','" & sSyainNo & "','" & sMeishiNo & "','" & lKigawari & "');"">" & vbNewLine
                strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
                strHtml = strHtml & gTab(2) & "</div>" & vbNewLine

            Case "1"
                '画像プレビュー表示
                Dim rowMSD_U As Dictionary(Of String, String) = New Dictionary(Of String, String)

                Dim clsPre As New clsPreview

                Dim listkey As New Dictionary(Of String, String)
                ' The key is built from every dbMSD key column of the given row, with lPrintSide
                ' forced to "1" to find the back side. The row must contain each key column, or
                ' the lookup throws KeyNotFoundException. The DBSelect here replaces what dbMSD
                ' holds for the rest of the loop pass.
                For Each key As String In dbMSD.GetTableKey
                    listkey.Add(key, dcMSD(key))
                Next
                listkey(MSD.lPrintSide) = "1"
                If dbMSD.DBSelectCount(dbMSD.createWhere(listkey)) > 0 Then
                    dbMSD.DBSelect(dbMSD.createWhere(listkey))
                    rowMSD_U = dbMSD.getRow2dc()

                    'ここで表面のプレビューを表示する
                    strHtml = strHtml & gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbNewLine
                    strHtml = strHtml & clsPre.setPreviewHtml(dcMSD, Nothing, Me.dc_loginADM, Me.dc_loginOGM, False, "", DBConnection, Session.SessionID.ToString, index)
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                    'ここで裏面のプレビューを表示する
                    strHtml = strHtml & gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbNewLine
                    strHtml = strHtml & clsPre.setPreviewHtml(rowMSD_U, Nothing, Me.dc_loginADM, Me.dc_loginOGM, False, "", DBConnection, Session.SessionID.ToString, index)
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                Else
                    ' No back row exists, so only the front preview is shown.
                    rowMSD_U = Nothing
                    'ここで表面のプレビューを表示する
                    strHtml = strHtml & gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbNewLine
                    strHtml = strHtml & clsPre.setPreviewHtml(dcMSD, Nothing, Me.dc_loginADM, Me.dc_loginOGM, False, "", DBConnection, Session.SessionID.ToString, index)
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine

                End If

            Case "2"
                'マルチプレビュー表示
                Dim listkeyU As New Dictionary(Of String, String)
                Dim PreviewPathU As String = ""
                Dim parameterU As String = ""
                For Each key As String In dbMSD.GetTableKey
                    listkeyU.Add(key, dcMSD(key))
                Next
                listkeyU(MSD.lPrintSide) = "1"
                ' Both iframes load ZoomPreview.aspx inside the viewer, and the back one adds
                ' PrintSide=1. The whole query, "?" and "&" included, is URL-encoded, so it
                ' travels inside the viewer's file parameter; e.g. index 0 starts as
                ' "%3findex%3d0". Iframe ids are iframeO or iframeU followed by the index.
                If dbMSD.DBSelectCount(dbMSD.createWhere(listkeyU)) > 0 Then
                    strHtml = strHtml & gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbNewLine
                    parameterU = System.Web.HttpUtility.UrlEncode("?" & "index=" & index)
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&sOrgaID=" & dcMSD.Item("sOrgaID"))
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&sSyainNo=" & dcMSD.Item("sSyainNo"))
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&sMeishiNo=" & dcMSD.Item("sMeishiNo"))
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&lKigawari=" & dcMSD.Item("lKigawari"))
                    PreviewPathU = "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" & parameterU & "#zoom=page-fit"
                    strHtml = strHtml & gTab(4) & "<iframe id=""iframeO" & index & """ frameborder=""0"" src=""" & PreviewPathU & """></iframe>" & vbNewLine
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine

                    strHtml = strHtml & gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbNewLine
                    parameterU = System.Web.HttpUtility.UrlEncode("?" & "PrintSide=1")
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&index=" & index)
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&sOrgaID=" & dcMSD.Item("sOrgaID"))
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&sSyainNo=" & dcMSD.Item("sSyainNo"))
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&sMeishiNo=" & dcMSD.Item("sMeishiNo"))
                    parameterU = parameterU & System.Web.HttpUtility.UrlEncode("&lKigawari=" & dcMSD.Item("lKigawari"))
                    PreviewPathU = "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" & parameterU & "#zoom=page-fit"
                    strHtml = strHtml & gTab(4) & "<iframe id=""iframeU" & index & """ frameborder=""0"" src=""" & PreviewPathU & """></iframe>" & vbNewLine
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                Else
                    strHtml = strHtml & gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbNewLine
                    Dim parameter As String = System.Web.HttpUtility.UrlEncode("?" & "index=" & index)
                    parameter = parameter & System.Web.HttpUtility.UrlEncode("&sOrgaID=" & dcMSD.Item("sOrgaID"))
                    parameter = parameter & System.Web.HttpUtility.UrlEncode("&sSyainNo=" & dcMSD.Item("sSyainNo"))
                    parameter = parameter & System.Web.HttpUtility.UrlEncode("&sMeishiNo=" & dcMSD.Item("sMeishiNo"))
                    parameter = parameter & System.Web.HttpUtility.UrlEncode("&lKigawari=" & dcMSD.Item("lKigawari"))
                    Dim PreviewPath As String = "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" & parameter & "#zoom=page-fit"
                    strHtml = strHtml & gTab(4) & "<iframe id=""iframeO" & index & """ frameborder=""0"" src=""" & PreviewPath & """></iframe>" & vbNewLine
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                End If

        End Select

        Return strHtml
    End Function

    ''' <summary>
    ''' Renders one labelled read-only row for each entry of viewDictinary. Values mostly come from
    ''' getData_BrowserOrDB (posted first, then the stored record inputFormMSD). The branch depends
    ''' on whether the key is a dbMSK column, then on the key itself. Codes are turned into names
    ''' (delivery, billing, approver, delivery type), and free text is comma-unescaped and
    ''' HTML-encoded. With NorrarixHaisoSelect "ON", the row's lDeliveryType decides which delivery
    ''' rows appear and how they are labelled.
    ''' </summary>
    Private Function make_InfomationConfirm(ByVal viewDictinary As Dictionary(Of String, String),
                                            ByVal inputFormMSD As Dictionary(Of String, String),
                                            ByVal splitBrowserData As Dictionary(Of String, String),
                                            ByVal dbMSK As clsDataTable,
                                            ByVal index As Integer) As String

        Dim strHtml As String = ""

        Dim listkeyMSK As List(Of String) = dbMSK.GetColumns

        For Each keyName As String In viewDictinary.Keys
            Dim titleName As String = viewDictinary.Item(keyName)
            ' sShoninSyainNo is skipped when the login organisation record has an empty value
            ' under that key name.
            If keyName.Equals(MSD.sShoninSyainNo) And Me._dc_loginOGM(MSD.sShoninSyainNo).Equals("") Then
            Else
                Dim NorrarixHaisoSelect As String = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect)
                If NorrarixHaisoSelect.Equals("ON") Then
                    Dim browserMSDValue As String = ""


                    Select Case keyName
                        Case MSD.sHaisoCode,
                        MSD.sHaisoName,
                        MSD.sHaisoSendName,
                        MSD.sHaisoYubin,
                        MSD.sHaisoAdd1,
                        MSD.sHaisoAdd2,
                        MSD.sHaisoAdd3,
                        MSD.sHaisoContact
                            ' The row's lDeliveryType decides whether this delivery field appears.
                            ' The helper may also replace titleName, which is passed ByRef, before
                            ' the label is written.
                            browserMSDValue = getData_BrowserOrDB(MSD.lDeliveryType, splitBrowserData, inputFormMSD)
                            If make_InfomationConfirm_norrarixDeliveryType(keyName, browserMSDValue, titleName) = False Then
                                Continue For
                            End If
                    End Select

                End If


                ' The label is also written into an HTML comment ahead of its row.
                strHtml = strHtml & "<!--" & titleName & "-->"
                strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">" & titleName & "</label>" & vbNewLine
                strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                ' In cancel/reject, sBikoHacchu becomes an empty text box named sBikoHacchu_text
                ' plus an empty hidden sBikoHacchu. VB evaluates And before Or, so either mode
                ' combined with this key matches.
                If keyName.Equals(MSD.sBikoHacchu) And Me._browserData("mode").Equals("cancel") Or
                    keyName.Equals(MSD.sBikoHacchu) And Me._browserData("mode").Equals("reject") Then
                    strHtml = strHtml & gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""255"" SIZE=""40"" NAME=""sBikoHacchu_text"" VALUE=""""placeholder=""%Order_InfomationConfirm_mode_Cancel%"" >"
                    strHtml = strHtml & "<input type=""hidden"" NAME=""sBikoHacchu"" VALUE="""">" & vbNewLine
                Else
                    If listkeyMSK.Contains(keyName) Then
                        '項目名DBでそもそもMSDにあるカラム名
                        If keyName = MSD.lHaisoType And IsNumeric(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)) Then
                            strHtml = strHtml & gTab(4) & clsWebCommon.setHassoTypeValue(Integer.Parse(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)), Me.dc_loginOGM) & vbNewLine
                        ElseIf keyName = MSD.sHaisoCode Then
                            '指定配送先
                            strHtml = strHtml & gTab(4) & getHaisoName(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)) & vbNewLine
                        ElseIf keyName = MSD.sHaisoName Then
                            ' If EditInputApply_DispHaisoName is "ON" and Welbetor_SelectShonin is
                            ' "1", the name is written twice.
                            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
                                strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD))) & vbNewLine
                            End If
                            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                                strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD))) & vbNewLine
                            End If
                        ElseIf keyName = MSD.sSeikyuCode Then
                            '請求先
                            strHtml = strHtml & gTab(4) & getSeikyuName(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)) & vbNewLine

                            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                                ' Under Welbetor the billing value is split on tabs and the second
                                ' part is appended. A value without a tab raises
                                ' IndexOutOfRangeException, which is caught and adds nothing.
                                Dim selectSeikyu As String = System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)))
                                Dim commaSeikyu As String() = Split(selectSeikyu, vbTab)

                                Try
                                    strHtml = strHtml & gTab(4) & commaSeikyu(1) & vbNewLine

                                Catch ex As Exception

                                End Try
                            End If
                        ElseIf keyName = MSD.sHaisoSendName Then
                            ' Under Welbetor the stored sHaisoSendName is treated as an employee
                            ' number and looked up in ADM for the stored row's organisation. It
                            ' shows the family name, plus the given name when that is non-empty;
                            ' no match shows nothing.
                            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                                Dim tableADM As New clsDataTable(ADM.tableName)
                                Dim wherestr As String = " sOrgaID='" & Replace(inputFormMSD.Item(MSD.sOrgaID), "'", "''") & "' and sSyainNo='" & Replace(inputFormMSD.Item(MSD.sHaisoSendName), "'", "''") & "'"
                                Dim gResult As String = ""
                                If tableADM.DBSelectCount(wherestr) > 0 Then
                                    tableADM.DBSelect(wherestr)
                                    gResult = tableADM.TableValue.Rows(0).Item(ADM.sNameSei) & IIf(tableADM.TableValue.Rows(0).Item(ADM.sNameMei).ToString.Length > 0, " " & tableADM.TableValue.Rows(0).Item(ADM.sNameMei), "")
                                End If
                                strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(gResult)) & vbNewLine
                            Else
                                strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)) & vbNewLine
                            End If
                        ElseIf keyName = MSD.sKyotenCode Or keyName = MSD.sKyotenName Then
                            If Me._browserData("mode").Equals("cancel") Or Me._browserData("mode").Equals("reject") Then
                            Else
                                strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD))) & vbNewLine
                            End If
                        ElseIf keyName = MSD.sBikoHacchu Or
                                keyName = MSD.sHaisoSendName Or
                                keyName = MSD.sHaisoYubin Or
                                keyName = MSD.sHaisoAdd1 Or
                                keyName = MSD.sHaisoAdd2 Or
                                keyName = MSD.sHaisoAdd3 Or
                                keyName = MSD.sHaisoContact Then
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD))) & vbNewLine
                        ElseIf keyName = MSD.lOnlineMode Then
                            'オンライン利用
                            Dim work As String = ""
                            Dim title As String = ""
                            ' GetOnlineModeStr fills work with markup that is appended without
                            ' encoding; title is not used.
                            Call clsWebCommon.GetOnlineModeStr(Val(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)), work, title)
                            strHtml = strHtml & work
                        ElseIf keyName = "sBumonCode" Or
                                keyName = "sTantouNo" Or
                                keyName = "sKanriCode" Or
                                keyName = "sKakariCode" Then
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)) & vbNewLine
                        ElseIf keyName = MSD.lDeliveryType Then
                            '配送タイプ変換
                            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelectType) <> "" Then
                                Dim arKey As String() = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelectType).Split("|")
                                Dim arCodeValue As String()
                                Dim DeliveryTypeCode As String = getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)
                                For i As Integer = 0 To arKey.Count - 1
                                    arCodeValue = arKey(i).Split(",")
                                    If (arCodeValue(0) = DeliveryTypeCode) Then
                                        strHtml = strHtml & gTab(4) & arCodeValue(1) & vbNewLine
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)) & vbNewLine
                        End If
                    Else
                        '項目名DBに存在しないカラム
                        If keyName.Equals(MSD.sNameSei) Then
                            ' The full name is built from the stored record's family and given
                            ' names, not from posted data.
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(inputFormMSD.Item(keyName) & " " & inputFormMSD.Item(MSD.sNameMei)) & vbNewLine
                        ElseIf keyName.Equals(MSD.sShoninSyainNo) Then
                        ElseIf keyName.Equals(MSD.sBikoHacchu) Then
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(inputFormMSD.Item(keyName)) & vbNewLine
                        ElseIf keyName.Equals("sOrderNo") Or
                                keyName.Equals("sNoki") Or
                                keyName.Equals("sTollNo") Then
                            ' These three are read from the posted row only, so they must be
                            ' present there.
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(splitBrowserData.Item(keyName)) & vbNewLine
                        ElseIf keyName.Equals("selYosanCode") Then
                            Dim Yosan As String = getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD)
                            ' Budget code "-1" is shown as その他 (other).
                            If Yosan = "-1" Then
                                Yosan = "その他"
                            Else

                            End If
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(Yosan)) & vbNewLine
                        ElseIf keyName.Equals("selHikanriID") Then
                            Dim tableADM As New clsDataTable(ADM.tableName)
                            Dim wherestr As String = " sOrgaID='" & Replace(inputFormMSD.Item(MSD.sOrgaID), "'", "''") & "' and sSyainNo='" & Replace(splitBrowserData.Item(keyName), "'", "''") & "'"
                            Dim gResult As String = ""
                            ' When the posted organisation and approver equal the login admin's,
                            ' the row reads 最終承認者 (final approver) without a lookup. Otherwise the
                            ' name is looked up in ADM the same way as for sHaisoSendName.
                            If dc_loginADM(ADM.sOrgaID) = splitBrowserData(ADM.sOrgaID) And _
                                            dc_loginADM(ADM.sSyainNo) = splitBrowserData("selHikanriID") Then
                                gResult = "最終承認者"
                            Else
                                If tableADM.DBSelectCount(wherestr) > 0 Then
                                    tableADM.DBSelect(wherestr)
                                    gResult = tableADM.TableValue.Rows(0).Item(ADM.sNameSei) & IIf(tableADM.TableValue.Rows(0).Item(ADM.sNameMei).ToString.Length > 0, " " & tableADM.TableValue.Rows(0).Item(ADM.sNameMei), "")
                                End If
                            End If
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(gResult)) & vbNewLine
                        ElseIf keyName.Equals("txtYosanCode") Then
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(clsCommon.decodeEscapeComma(getData_BrowserOrDB(keyName, splitBrowserData, inputFormMSD))) & vbNewLine
                        Else
                            strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(inputFormMSD.Item(keyName)) & vbNewLine
                        End If
                    End If

                End If
                strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
                strHtml = strHtml & gTab(2) & "</div>" & vbNewLine

                ' After the sBumonCode row, MelrevanHiyoCode organisations with iHiyoCode "1" get
                ' a fixed account-code row. Its value is the MelrevanKanjoKamokuCode setting,
                ' written unencoded.
                If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
                    If _dc_loginOGM(OGM.iHiyoCode).Equals("1") Then
                        If keyName.Equals("sBumonCode") Then
                            strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                            strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">勘定科目コード</label>" & vbNewLine
                            strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                            strHtml = strHtml & gTab(3) & clsSettingXML._dcXMLValue(ConfigKeys.MelrevanKanjoKamokuCode) & vbNewLine
                            strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
                            strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                        End If
                    End If
                End If
            End If


        Next


        Return strHtml
    End Function

    ''' <summary>
    ''' Decides whether a delivery field is shown for a delivery type, and with which label. sValue
    ''' "1" to "4" selects the NorrarixDeliveryType1..4 setting, read as "key,label|key,label"; any
    ''' other value returns False and hides the field. A field is shown when its key is listed, and
    ''' an entry named selhaiso (any case) stands for sHaisoCode. The label of the last matching
    ''' entry replaces sTitle. Example: "sHaisoAdd1,A|selHaiso,B" shows sHaisoAdd1 as A and
    ''' sHaisoCode as B, and hides the rest.
    ''' </summary>
    Private Function make_InfomationConfirm_norrarixDeliveryType(ByVal viewKey As String,
                                                              ByVal sValue As String,
                                                              ByRef sTitle As String) As Boolean

        Dim sDeliveryType As String = ""
        make_InfomationConfirm_norrarixDeliveryType = False

        Select Case sValue
            Case "1"
                sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType1)
            Case "2"
                sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType2)
            Case "3"
                sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType3)
            Case "4"
                sDeliveryType = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType4)
            Case Else
                Exit Function
        End Select

        Dim sDelTypeList As String() = sDeliveryType.Split("|")
        Dim sDelType As String()
        For i As Integer = 0 To sDelTypeList.Count - 1
            sDelType = sDelTypeList(i).Split(",")
            If viewKey = sDelType(0) Then
                make_InfomationConfirm_norrarixDeliveryType = True
                sTitle = sDelType(1)
            ElseIf viewKey = MSD.sHaisoCode And sDelType(0).ToLower = "selhaiso" Then
                make_InfomationConfirm_norrarixDeliveryType = True
                sTitle = sDelType(1)
            End If
        Next

    End Function

    ''' <summary>
    ''' Fills %SelectShonin% when the organisation has iSelectShonin "1". A posted sSelectShonin is
    ''' shown as is. When none was posted and DratatiaShoninShitei is "1", organisations whose
    ''' iGaikinFlg is not 1, 2 or 3 instead get the possible approvers from ADM, one name per line.
    ''' </summary>
    Private Sub make_ShoninSelect()
        Dim strHtml As String = ""

        _Log.Debug("_dc_loginOGM(iSelectShonin) : " & Me._dc_loginOGM(OGM.iSelectShonin))
        If Me._dc_loginOGM(OGM.iSelectShonin).Equals("1") Then
            Dim SelectShonin As String = Me._browserData("sSelectShonin")
            If SelectShonin.Equals("") Then

                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaShoninShitei).Equals("1") Then
                    '決裁者情報取得
                    If Me.dc_loginOGM(OGM.iGaikinFlg).ToString() <> "1" And Me.dc_loginOGM(OGM.iGaikinFlg).ToString() <> "2" _
                    And Me.dc_loginOGM(OGM.iGaikinFlg).ToString() <> "3" Then
                        Dim clsADM As New clsDataTable(ADM.tableName)
                        Dim WhereADM As String = ""
                        WhereADM = "sOrgaID='" & Replace(Me.dc_loginOGM(OGM.sOrgaID), "'", "''") & "'"
                        ' Login admins with iCompetence "2" or "3" see only iCompetence 2 admins;
                        ' others also see iCompetence 1 admins that share their sHikanriID.
                        If Me.dc_loginADM(ADM.iCompetence).Equals("2") Or Me.dc_loginADM(ADM.iCompetence).Equals("3") Then
                            WhereADM = WhereADM & " and (iCompetence=2)"
                        Else
                            WhereADM = WhereADM & " and (iCompetence=2 or (iCompetence=1 and sHikanriID='" & Replace(Me.dc_loginADM(ADM.sHiKanriID), "'", "''") & "'))"
                        End If

                        ' With multi-level approval only higher levels qualify; e.g. a login admin
                        ' at lApproval 1 gets the condition "lApproval > 1".
                        If Me.dc_loginOGM(OGM.lMultiApproval) > 0 Then  ''Ver2.10.12.6対応
                            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") And Me.dc_loginOGM(OGM.iGaikinFlg).Equals("3") Then
                                WhereADM = WhereADM & " and lApproval = " & (Val(Me.dc_loginADM(ADM.lApproval)) + 1)
                            Else
                                WhereADM = WhereADM & " and lApproval > " & Me.dc_loginADM(ADM.lApproval)
                            End If

                        End If
                        Dim strKessaisya As String = ""
                        ' Rows are counted first and then selected; the loop uses the count as its
                        ' bound, so it assumes both queries see the same rows.
                        Dim KessaisyaCnt As Integer = clsADM.DBSelectCount(WhereADM)
                        If KessaisyaCnt > 0 Then
                            clsADM.DBSelect(WhereADM, "sOrgaID, sSyainNo", "", Nothing, 0, True)

                            For i As Long = 0 To KessaisyaCnt - 1
                                If i <> 0 Then
                                    strKessaisya = strKessaisya & vbCrLf
                                End If
                                strKessaisya = strKessaisya & clsADM.TableValue.Rows(i).Item(ADM.sNameSei) & " " & clsADM.TableValue.Rows(i).Item(ADM.sNameMei)
                            Next
                        End If
                        strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                        strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">%Order_str_ShoninSyain%</label>" & vbNewLine
                        strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                        strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(strKessaisya)
                        strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
                        strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                        strHtml = strHtml & gTab(2) & "<hr class=""form-divider"" style=""height: 1px;border: none;margin: 20px 0;border-top: 1px solid #dedede;"">" & vbNewLine
                    End If
                End If
            Else
                strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">%Order_str_ShoninSyain%</label>" & vbNewLine
                strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine
                strHtml = strHtml & gTab(4) & System.Web.HttpUtility.HtmlEncode(Me._browserData("sSelectShonin"))
                strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
                strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                strHtml = strHtml & gTab(2) & "<hr class=""form-divider"" style=""height: 1px;border: none;margin: 20px 0;border-top: 1px solid #dedede;"">" & vbNewLine
            End If
        End If

        Setreplace_Value("%SelectShonin%", strHtml)
    End Sub

    ''' <summary>
    ''' Fills %HIYOFUTAN% only when MYPlusHiyoFutan is "ON", the mode is neither cancel nor reject,
    ''' and lHiyoFutan was posted. "1" reads 個人負担 (personal), "2" reads 企業負担 (company), and any
    ''' other non-empty value gives a row with no value.
    ''' </summary>
    Private Sub make_HiyoFutan()
        Dim strHtml As String = ""

        '費用負担選択用
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            If Me._browserData("mode").Equals("cancel") Or Me._browserData("mode").Equals("reject") Then
            Else
                Dim HiyoFutan As String = Me._browserData("lHiyoFutan")
                If Not HiyoFutan.Equals("") Then
                    strHtml = strHtml & gTab(2) & "<div class=""form-group"">" & vbNewLine
                    strHtml = strHtml & gTab(3) & "<label class=""col-md-3 control-label"">%Order_str_HiyoFutan%</label>" & vbNewLine
                    strHtml = strHtml & gTab(3) & "<div class=""col-md-8 read-only"">" & vbNewLine

                    Select Case Me._browserData("lHiyoFutan")
                        Case "1"
                            strHtml = strHtml & gTab(4) & "個人負担" & vbNewLine
                        Case "2"
                            strHtml = strHtml & gTab(4) & "企業負担" & vbNewLine
                    End Select
                    strHtml = strHtml & gTab(3) & "</div>" & vbNewLine
                    strHtml = strHtml & gTab(2) & "</div>" & vbNewLine
                    strHtml = strHtml & gTab(2) & "<hr class=""form-divider"" style=""height: 1px;border: none;margin: 20px 0;border-top: 1px solid #dedede;"">" & vbNewLine
                End If
            End If
        End If

        Setreplace_Value("%HIYOFUTAN%", strHtml)
    End Sub
    ''' <summary>
    ''' The posted value wins whenever the key exists in the posted row, even if it is empty. The
    ''' stored value is used only when the key is absent, and a key absent from both gives "".
    ''' Example: posted sNoki "" with stored "x" returns "".
    ''' </summary>
    Private Function getData_BrowserOrDB(ByVal key As String, ByVal lstBrowser As Dictionary(Of String, String), ByVal MSDForm As Dictionary(Of String, String)) As String
        Dim result As String = ""
        If lstBrowser.Keys.Contains(key) Then
            result = lstBrowser.Item(key)

        ElseIf MSDForm.Keys.Contains(key) Then
            result = MSDForm.Item(key)
        Else
            result = ""
        End If
        Return result
    End Function
    '承認フロー用　パラメータのセット
    Private Sub setBackParam()
        ' Fills %HiddenParam% only when backPage contains Edit_InputApply.aspx (case-sensitive
        ' match). Each posted field except backPage is then re-posted as a hidden input, backPage
        ' is replaced by launchPage, and backFromOrderInfomationConfirm=1 is added.
        If Me._browserData("backPage").IndexOf("Edit_InputApply.aspx") = -1 Then
            Setreplace_Value("%HiddenParam%", "")
        Else
            ' 入力された内容はHiddenにて送る
            Dim HiddenStr As New StringBuilder
            For Each key As String In Me.browserData.Keys
                If key.Equals("backPage") Then
                    Continue For
                End If
                HiddenStr.Append("<input type=hidden name=""" & HttpUtility.HtmlEncode(key) & """ value=""")
                HiddenStr.Append(HttpUtility.HtmlEncode(Me._browserData(key)))
                HiddenStr.Append(""">" & vbCrLf)
            Next
            'launchPageをbackPageに設定
            HiddenStr.Append("<input type=hidden name=""backPage"" value=""" & HttpUtility.HtmlEncode(Me._browserData("launchPage")) & """ />")
            HiddenStr.Append("<input type=hidden name=""backFromOrderInfomationConfirm"" value=""1"" />")
            Setreplace_Value("%HiddenParam%", HiddenStr.ToString)
        End If

    End Sub
    '配送先名の取得（指定配送先のコードから）
    Private Function getHaisoName(ByVal haisoCode As String) As String
        ' An empty code returns "" without a query. The lookup uses the login admin's
        ' organisation, and the name is HTML-encoded here, so callers write it without encoding
        ' again; no match returns "".
        Dim strHaisoName As String = String.Empty
        '配送先コードがある場合のみ実施
        If Not haisoCode = "" Then
            Dim dbHaiso As New clsDataTable(tblHaiso.tableName, DBConnection)
            Dim dcHaiso As New Dictionary(Of String, String)
            dcHaiso.Add(tblHaiso.sOrgaID, _dc_loginADM(ADM.sOrgaID))
            dcHaiso.Add(tblHaiso.sHaisoCode, haisoCode)
            dbHaiso.DBSelect(dbHaiso.createWhere(dcHaiso))
            If dbHaiso.TableValue.Rows.Count > 0 Then
                strHaisoName = System.Web.HttpUtility.HtmlEncode(dbHaiso.TableValue.Rows(0).Item(tblHaiso.sHaisoName))
            Else
            End If
        Else
        End If
        Return strHaisoName
    End Function
    '請求先名の返却
    Private Function getSeikyuName(ByVal seikyuCode As String) As String

        ' Unlike getHaisoName there is no empty-code guard, so each call runs the query. The
        ' organisation is read from the login admin record under tblSeikyu.sOrgaID's name; the
        ' result is HTML-encoded, or "" when not found.
        Dim _strSeikyuName As String = String.Empty

        Dim dbSeikyu As New clsDataTable(tblSeikyu.tableName, DBConnection)
        Dim dcSeikyu As New Dictionary(Of String, String)

        dcSeikyu.Add(tblSeikyu.sOrgaID, _dc_loginADM(tblSeikyu.sOrgaID))
        dcSeikyu.Add(tblSeikyu.sSeikyuCode, seikyuCode)
        dbSeikyu.DBSelect(dbSeikyu.createWhere(dcSeikyu))
        If dbSeikyu.TableValue.Rows.Count > 0 Then
            _strSeikyuName = System.Web.HttpUtility.HtmlEncode(dbSeikyu.TableValue.Rows(0).Item(tblSeikyu.sSeikyuName))
        Else
        End If

        Return _strSeikyuName
    End Function



    ''' <summary>
    ''' 戻るボタン押下処理メソッド
    ''' </summary>
    ''' <returns>javascript関数の呼び出しタグ</returns>
    Protected Overrides Function setBackFunction() As String
        ' The returned text is the JavaScript call itself, not a URL.
        Return "BackProc()"
    End Function
    ''Ver2.10.5.2-仕様4.22(6)対応
    Private Sub set_OrderMsg()
        ' Sets %ORDER_MSG% only when DratatiaAgency is "ON". The return page (backPage_search,
        ' else backPage, lower-cased) and the mode choose the text. From edit_listmsd.aspx, cancel
        ' gets the cancel question and other modes the order question. From order_listmsd.aspx,
        ' reject gets the reject question and other modes approve-and-order. Any other page keeps
        ' approve-and-order; the page name must match exactly after lower-casing.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            Return
        End If
        Dim isOrder As Boolean = True
        _Log.Debug("isOrder : " & isOrder.ToString)

        Dim OrderMsg As String = "表示されている内容を承認し、注文します。\nよろしいですか？"
        Dim BackPage As String = ""
        Dim BrowserMode As String
        ' If reading or lower-casing backPage_search throws, the handler tries backPage instead
        ' and leaves BackPage empty if that also fails.
        Try
            BackPage = browserData("backPage_search").ToLower
            If BackPage = "" Then
                BackPage = browserData("backPage").ToLower
            End If
        Catch ex As Exception
            Try
                BackPage = browserData("backPage").ToLower
            Catch ex2 As Exception
            End Try
        End Try
        ' Mode is read outside the Try, so it must be present.
        BrowserMode = browserData("mode").ToLower

        If BackPage = "edit_listmsd.aspx" Then
            Select Case BrowserMode
                Case "edit"
                    OrderMsg = "表示されている内容を注文します。\nよろしいですか？"       ''Ver2.10.5.2-仕様5.5(13)対応
                Case "cancel"
                    OrderMsg = "表示されている内容をキャンセルします。\nよろしいですか？"    ''Ver2.10.4-仕様4.12(2)対応
                Case Else
                    OrderMsg = "表示されている内容を注文します。\nよろしいですか？"
            End Select
        ElseIf BackPage = "order_listmsd.aspx" Then
            Select Case BrowserMode
                Case "reject"
                    OrderMsg = "表示されている内容を却下します。\nよろしいですか？"
                Case Else
                    OrderMsg = "表示されている内容を承認し、注文します。\nよろしいですか？"
            End Select
        End If

        Me.setReplace_Value("%ORDER_MSG%", OrderMsg)
    End Sub

    ''' <summary>
    ''' 部署マスターを使用する場合の入力画面作成
    ''' </summary>
    Protected Sub make_InputApplyForm_BushoMaster(ByVal dicView As Dictionary(Of String, String))       ''Ver2.10.11対応
        ' Works on the caller's dictionary in place: after Clear it holds only the fixed list
        ' below, and the delivery contact column is labelled %haisoName%.
        dicView.Remove(MSD.sHaisoCode)
        dicView.Remove(MSD.sHaisoSendName)
        dicView.Remove(MSD.sHaisoYubin)
        dicView.Remove(MSD.sHaisoAdd1)
        dicView.Remove(MSD.sHaisoAdd2)
        dicView.Remove(MSD.sHaisoAdd3)
        dicView.Remove(MSD.sHaisoContact)
        dicView.Clear()

        dicView.Add(MSD.sSyainNo, "%Order_str_SyainNo%")
        dicView.Add(MSD.sMeishiNo, "%Order_str_MeishiNo%")
        dicView.Add(MSD.sNameSei, "%Order_str_Name%")
        dicView.Add(MSD.lMoskmNum, "%Order_str_MoskmNum%")
        dicView.Add(MSD.sBikoHacchu, "%Order_str_BikoHacchu%")
        dicView.Add(MSD.sHaisoContact, "%haisoName%")
        dicView.Add(MSD.sHaisoAdd1, "%address1%")
        dicView.Add(MSD.sHaisoAdd2, "%address2%")
        dicView.Add(MSD.sHaisoAdd3, "%address3%")
        dicView.Add(MSD.sHaisoCode, "%haisoCode%")
        dicView.Add(MSD.sHaisoYubin, "%Yubin%")
        dicView.Add(MSD.sHaisoSendName, "%sendName%")
    End Sub
End Class
