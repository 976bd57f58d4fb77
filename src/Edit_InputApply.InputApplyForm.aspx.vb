' Builds the order-input form for one or more selected orders and fills the page template's
' placeholders with the generated HTML and JavaScript. The posted key columns arrive encrypted and
' comma-joined, with one value per selected order. They are decrypted into parallel lists, and
' each order's side-0 row is read from the MSD table. Each row is then rendered as a block of
' read-only details, input fields and drop-downs. The row blocks are joined into one string for
' %Make_InputForm%, and settings from clsSettingXML and the login OGM row switch each section on
' or off.
Option Explicit On

Imports System.Web.HttpContext
Imports System.IO
Imports System.Configuration

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

    ''' <summary>
    ''' The result leaves through setReplace_Value calls, not a return value. Each section helper
    ''' gets the row index so that generated fields and scripts can address one order.
    ''' </summary>
    Protected Sub make_InputApplyForm()
        ' Starts False and is assigned nowhere else in this method. It is handed to
        ' setSelectYosanCodeProc for each row and, after the loop, decides whether the
        ' selHikanriID check is added to the script.
        Dim bMakeYosanCodeFlg As Boolean = False
        Dim sOnLoadKyotenMaster As String = ""
        ' Maps each key column name to its list of decrypted values, one entry per selected order,
        ' in posted order.
        Dim dcMSDRow As New Dictionary(Of String, List(Of String))
        Dim liData As New List(Of String)
        ' GetTableKey on this object drives both the decrypting loop here and the hidden key
        ' inputs written per row, so the posted names and the read names come from the same list.
        dbMSD = New clsMSDTable("", DBConnection)
        '複数注文をループさせるための設定
        For Each sKey As String In dbMSD.GetTableKey()
            ' liData is reused for every key, so it is cleared here and copied into a new list
            ' when stored. Storing liData itself would leave every key pointing at one list
            ' holding only the last key's values.
            liData.Clear()
            ' Several orders post several values under one key name, which arrive here as a
            ' comma-separated string. For example, sOrgaID "a,b" becomes a two-entry list of
            ' decrypted values.
            For Each sData As String In browserData(sKey).Split(","c)
                liData.Add(cKey.DecryptString(sData))
            Next
            dcMSDRow.Add(sKey, New List(Of String)(liData))
        Next


        ' dcData holds one database row per selected order, in the same order as the posted key
        ' values.
        Dim dcData As New List(Of Dictionary(Of String, String))
        Dim dcRow As New Dictionary(Of String, String)
        Dim dcPreRow As New Dictionary(Of String, String)
        Dim icount As Integer = 0
        ' The number of orders is taken from the sOrgaID list. Every other key list is indexed
        ' with the same icount, so each must hold at least that many values, or Item throws.
        For icount = 0 To dcMSDRow(MSD.sOrgaID).Count - 1

            dcRow.Clear()
            dcPreRow.Clear()
            For Each sKey As String In dcMSDRow.Keys
                ' Builds the key set of order icount by taking the icount-th value from every key
                ' list.
                dcPreRow.Add(sKey, dcMSDRow(sKey).Item(icount))
            Next
            ' The print side is forced to "0" whatever was posted, so the select finds the side-0
            ' row of the order. The side-1 row is only counted later, when choosing the print-side
            ' label.
            dcPreRow(MSD.lPrintSide) = "0"
            dbMSD.DBSelect(dbMSD.createWhere(dcPreRow))
            dcRow = dbMSD.getRow2dc()

            ' dcRow is cleared at the top of the next pass, so the row is copied here. Adding
            ' dcRow itself would let that Clear empty the stored row.
            dcData.Add(New Dictionary(Of String, String)(dcRow))

        Next

        'other make_InputFormの前にやるべき処理
        Dim sOtherHtml As String = ""
        ' Cleared once the copy button has been written, so the button appears at most once.
        Dim bFirstFlg As Boolean = True
        ' Handed to make_SAPInputForm for every row. After the loop its contents are placed inside
        ' the try block of %CHANGE_SEIKYU%.
        Dim make_SApInputForm_onloadscript As String = ""


        For Each dcRowDetail As Dictionary(Of String, String) In dcData
            ' Each element of dcData is a distinct dictionary instance, and Dictionary compares by
            ' reference. IndexOf therefore returns the row's position: 0 for the first order, 1
            ' for the second, and so on.
            Dim iRowCount As Integer = dcData.IndexOf(dcRowDetail)
            clsLog.Debug(iRowCount.ToString() & "個目の選択行")
            ' The first order's block is a plain div. Every later block carries the otherMSD class
            ' and a top border that separates it from the previous order.
            If iRowCount = 0 Then
                sOtherHtml &= gTab(1) & "<div >" & vbCrLf
            Else
                sOtherHtml &= gTab(1) & "<div class=""otherMSD"" style=""padding:20px 0 0;margin: 20px 0 0;border-top: 1px solid #dedede;"" display:none >" & vbCrLf
            End If
            'コンボボックスや、●、★の処理
            resetMSDValue(dcRowDetail)
            ' Setting values are compared with Equals, so the match is case-sensitive: "on" does
            ' not enable the preview.
            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApplyPreview).Equals("ON") Then
                '仮プレビューの処理表示
                sOtherHtml &= make_PreviewProc(dcRowDetail, iRowCount)
            End If
            ' Each Seikyu field is a visible _text input plus a hidden input under the bare name,
            ' both seeded from backBrowserData. The script built for %KUBOTASEIKYU_ESCAPE% later
            ' copies each text value through escapeComma into its hidden field and disables the
            ' text field. Disabled inputs are not submitted, so only the hidden value is posted.
            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixSeikyu).Equals("ON") Then
                sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Seikyu_Norrarix_SeikyuName1%</label>" & vbCrLf
                sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                sOtherHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""50"" SIZE=""40"" NAME=""sSeikyuName1_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuName1", iRowCount)) & """>"
                sOtherHtml &= "<input type=""hidden"" NAME=""sSeikyuName1"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuName1", iRowCount)) & """>" & vbCrLf
                sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                sOtherHtml &= gTab(2) & "</div>" & vbCrLf

                sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Seikyu_Norrarix_SeikyuName2%</label>" & vbCrLf
                sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                sOtherHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""50"" SIZE=""40"" NAME=""sSeikyuName2_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuName2", iRowCount)) & """>"
                sOtherHtml &= "<input type=""hidden"" NAME=""sSeikyuName2"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuName2", iRowCount)) & """>" & vbCrLf
                sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                sOtherHtml &= gTab(2) & "</div>" & vbCrLf

                sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Seikyu_Norrarix_SeikyuCodeK%</label>" & vbCrLf
                sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                sOtherHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""50"" SIZE=""40"" NAME=""sSeikyuCodeK_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuCodeK", iRowCount)) & """>"
                sOtherHtml &= "<input type=""hidden"" NAME=""sSeikyuCodeK"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuCodeK", iRowCount)) & """>" & vbCrLf
                sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                sOtherHtml &= gTab(2) & "</div>" & vbCrLf

                sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Seikyu_Norrarix_SeikyuName3%</label>" & vbCrLf
                sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                sOtherHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""50"" SIZE=""40"" NAME=""sSeikyuName3_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuName3", iRowCount)) & """>"
                sOtherHtml &= "<input type=""hidden"" NAME=""sSeikyuName3"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuName3", iRowCount)) & """>" & vbCrLf
                sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                sOtherHtml &= gTab(2) & "</div>" & vbCrLf

                sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Seikyu_Norrarix_SeikyuContact%</label>" & vbCrLf
                sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                sOtherHtml &= gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""50"" SIZE=""40"" NAME=""sSeikyuContact_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuContact", iRowCount)) & """>"
                sOtherHtml &= "<input type=""hidden"" NAME=""sSeikyuContact"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sSeikyuContact", iRowCount)) & """>" & vbCrLf
                sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                sOtherHtml &= gTab(2) & "</div>" & vbCrLf
            End If


            '社員№
            sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            ' Employee number, card number and name are shown read-only from the database row,
            ' HtmlEncoded. They are not form fields, so they cannot be changed on this form.
            sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_SyainNo%</label>" & vbCrLf
            sOtherHtml &= gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf
            sOtherHtml &= gTab(4) & System.Web.HttpUtility.HtmlEncode(dcRowDetail("sSyainNo")) & vbCrLf
            sOtherHtml &= gTab(3) & "</div>" & vbCrLf
            sOtherHtml &= gTab(2) & "</div>" & vbCrLf

            'カード№      
            sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_MeishiNo%</label>" & vbCrLf
            sOtherHtml &= gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf
            sOtherHtml &= gTab(4) & System.Web.HttpUtility.HtmlEncode(dcRowDetail("sMeishiNo")) & vbCrLf
            sOtherHtml &= gTab(3) & "</div>" & vbCrLf
            sOtherHtml &= gTab(2) & "</div>" & vbCrLf

            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                '募集人コードの表示
                If _dc_loginOGM(OGM.iGaikinFlg) = "3" Then
                    ' Shown only when the agency setting is ON and the login's iGaikinFlg is "3";
                    ' the code comes from the row's sFree4 column.
                    sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                    sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">" & "募集人コード" & "</label>" & vbCrLf
                    sOtherHtml &= gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf
                    sOtherHtml &= gTab(4) & System.Web.HttpUtility.HtmlEncode(dcRowDetail("sFree4")) & vbCrLf
                    sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                    sOtherHtml &= gTab(2) & "</div>" & vbCrLf
                End If
            End If
            '氏名      
            sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Name%</label>" & vbCrLf
            sOtherHtml &= gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf
            sOtherHtml &= gTab(4) & System.Web.HttpUtility.HtmlEncode(dcRowDetail("sNameSei")) & " " & System.Web.HttpUtility.HtmlEncode(dcRowDetail("sNameMei")) & vbCrLf
            sOtherHtml &= gTab(3) & "</div>" & vbCrLf
            sOtherHtml &= gTab(2) & "</div>" & vbCrLf

            '両面印刷該当フラグ
            sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_PrintSide%</label>" & vbCrLf
            sOtherHtml &= gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf

            ' iPrintSide chooses the label: 0 gives %Edit_str_PrintSide0% and any other value
            ' gives %Edit_str_PrintSide1%.
            Dim iPrintSide As Integer = 0
            ' For an order whose status is "1", the stored lPAPR_MODE is used directly. CType
            ' throws if that value is not numeric.
            If DBNull2String(dcRowDetail.Item(MSD.lOrderStatus)).Equals("1") Then
                iPrintSide = CType(dcRowDetail.Item(MSD.lPAPR_MODE), Integer)
            Else
                ' Otherwise the label depends on whether the same organization, employee, card and
                ' lKigawari also have a row with print side "1". A count of one or more gives 1; a
                ' count of zero gives 0.
                Dim rcdClose As New clsMSDTable("", DBConnection)
                Dim searchKey As New Dictionary(Of String, String)
                searchKey.Add(MSD.sOrgaID, DBNull2String(dcRowDetail.Item(MSD.sOrgaID)))
                searchKey.Add(MSD.sSyainNo, DBNull2String(dcRowDetail.Item(MSD.sSyainNo)))
                searchKey.Add(MSD.sMeishiNo, DBNull2String(dcRowDetail.Item(MSD.sMeishiNo)))
                searchKey.Add(MSD.lKigawari, DBNull2String(dcRowDetail.Item(MSD.lKigawari)))
                searchKey.Add(MSD.lPrintSide, "1")
                Dim cntClose As Integer = rcdClose.DBSelectCount(rcdClose.createWhere(searchKey))
                iPrintSide = IIf(cntClose > 0, 1, 0)
            End If
            sOtherHtml &= gTab(4) & IIf(iPrintSide = 0, "%Edit_str_PrintSide0%", "%Edit_str_PrintSide1%") & vbCrLf
            sOtherHtml &= gTab(3) & "</div>" & vbCrLf
            sOtherHtml &= gTab(2) & "</div>" & vbCrLf
            '共通カラムのセット
            For Each sKey As String In dbMSD.GetTableKey
                ' One encrypted hidden input is written per key column and per row. With several
                ' rows, the browser posts several values under each key name, which the decrypting
                ' loop at the top of this method splits on commas.
                sOtherHtml &= gTab(2) & "<input type=""hidden"" name=""" & sKey & """ value=""" & cKey.EncryptString(dcRowDetail(sKey)) & """ >" & vbCrLf
            Next
            ' Unlike the key columns, lOrderStatus is posted as plain HtmlEncoded text, not
            ' encrypted.
            sOtherHtml &= gTab(2) & "<input type=""hidden"" name=""lOrderStatus"" value=""" & System.Web.HttpUtility.HtmlEncode(dcRowDetail("lOrderStatus")) & """ >" & vbCrLf
            '注文部数
            sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_OrderCount%</label>" & vbCrLf
            sOtherHtml &= gTab(3) & "<div class=""col-md-2"">" & vbCrLf
            sOtherHtml &= gTab(4) & "<div class=""setting-drop-down"">" & vbCrLf
            sOtherHtml &= gTab(5) & make_lMoskmNumHtml(dcRowDetail, iRowCount)
            sOtherHtml &= gTab(4) & "</div>" & vbCrLf
            sOtherHtml &= gTab(3) & "</div>" & vbCrLf
            sOtherHtml &= gTab(2) & "</div>" & vbCrLf
            '備考
            sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
            sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_OrderBiko%</label>" & vbCrLf
            sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf

            ' The %BIKO_ONCLICK% token lets one Replace either insert the onclick attribute or
            ' drop it. When the setting is not "1" (the check is against "1", not "ON"), the token
            ' becomes empty and the input has no handler.
            Dim BikoHacchuText As String = gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""255"" SIZE=""40"" NAME=""sBikoHacchu_text"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sBikoHacchu", iRowCount)) & """ %BIKO_ONCLICK%>"
            Dim BikoOnclick As String = ""
            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApplyBikoOnFocus).Equals("1") Then
                BikoOnclick = "onclick=""JavaScript:onClickBiko();"""
            End If
            sOtherHtml &= BikoHacchuText.Replace("%BIKO_ONCLICK%", BikoOnclick)
            ' The hidden sBikoHacchu starts with the same echoed value as the visible text input.
            sOtherHtml &= "<input type=""hidden"" NAME=""sBikoHacchu"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(backBrowserData(dcRowDetail, "sBikoHacchu", iRowCount)) & """><!-- Input sBikoHacchu -->" & vbCrLf

            sOtherHtml &= gTab(3) & "</div>" & vbCrLf
            sOtherHtml &= gTab(2) & "</div>" & vbCrLf

            '備考必須入力機能(リクエストタグ無し)
            Dim RequiredInputTagStart As String = "//"
            ' The generated check stays prefixed with "//" unless the login organization appears
            ' in the comma-separated setting. The comparison ignores case, so the setting
            ' "abc,DEF" enables the check for organization "def". An empty setting leaves "//".
            If clsSettingXML._dcXMLValue(ConfigKeys.BikoHacchu_RequiredInputOrgaID) <> "" Then
                For Each sOrgaID As String In clsSettingXML._dcXMLValue(ConfigKeys.BikoHacchu_RequiredInputOrgaID).Split(","c)
                    If sOrgaID.ToLower = dc_loginOGM.Item(OGM.sOrgaID).ToLower Then
                        RequiredInputTagStart = ""
                    End If
                Next
            End If
            ' The value depends only on the login and settings, so every row passes the same
            ' string.
            setReplace_Value("%BikoHacchu_RequiredInput%", RequiredInputTagStart)

            '配送先
            Dim makeHaisoHtml As String = ""
            ' The department-master variant needs both the setting "1" and the login's
            ' iBushoMaster "1". Any other combination uses make_HaisoHtml.
            Dim bUseBushoMaster As Boolean = False
            If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
                clsLog.Debug("_dc_loginOGM(OGM.iBushoMaster)=" & _dc_loginOGM(OGM.iBushoMaster))
                If _dc_loginOGM(OGM.iBushoMaster).Equals("1") Then
                    bUseBushoMaster = True
                End If
            End If
            If bUseBushoMaster Then
                makeHaisoHtml = make_HaisoHtml_BushoMaster(iRowCount, dcRowDetail)
            Else
                '顧客向けで配送先が合えるものを作成する
                makeHaisoHtml = make_HaisoHtml(iRowCount, dcRowDetail)
            End If

            sOtherHtml &= makeHaisoHtml

            '請求先
            Dim makeSeikyuHtml As String = ""
            ' Delivery, billing and SAP input sections are appended in this order, which is the
            ' order the form shows them for each row.
            makeSeikyuHtml = make_SeikyuHtml(iRowCount, dcRowDetail)

            sOtherHtml &= makeSeikyuHtml

            Dim makeSAPInputFormHtml As String = ""
            makeSAPInputFormHtml = make_SAPInputForm(dcRowDetail, iRowCount, make_SApInputForm_onloadscript)
            sOtherHtml &= makeSAPInputFormHtml

            '配送区分 
            Dim iHaiso As Integer = 0
            ' Val returns 0 for an empty or non-numeric lHaisoType. Such logins get no
            ' delivery-type section, and iHaiso stays 0.
            If Val(_dc_loginOGM(OGM.lHaisoType).ToString) > 0 Then
                Dim HaisoTypeList As New List(Of String)
                Dim sHaisoType As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr)
                ' Without a HaisoTypeStr setting, the three built-in labels are used. Otherwise
                ' the setting is split on commas, giving one option per entry, in order.
                If sHaisoType.Equals("") Then
                    HaisoTypeList.Add("%Edit_str_DeliveryNormal%")         'Msg.33
                    HaisoTypeList.Add("%Edit_str_DeliveryUrgent%")         'Msg.35
                    HaisoTypeList.Add("%Edit_str_DeliveryExpress%")        'Msg.36
                Else
                    For Each row As String In Split(sHaisoType, ",")
                        HaisoTypeList.Add(row)
                    Next
                End If

                ' With this setting ON the list is rebuilt from lHaisoType: 1 gives normal only, 2
                ' gives normal and urgent, 3 gives normal and express, and 4 gives all three. Any
                ' other value leaves the list empty.
                If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
                    HaisoTypeList.Clear()
                    Dim saryHaisoType As String() = Nothing
                    If sHaisoType.Equals("") Then
                        Select Case Val(_dc_loginOGM(OGM.lHaisoType).ToString)
                            Case 1
                                HaisoTypeList.Add("%Edit_str_DeliveryNormal%")         'Msg.33
                            Case 2
                                HaisoTypeList.Add("%Edit_str_DeliveryNormal%")         'Msg.33
                                HaisoTypeList.Add("%Edit_str_DeliveryUrgent%")         'Msg.35
                            Case 3
                                HaisoTypeList.Add("%Edit_str_DeliveryNormal%")         'Msg.33
                                HaisoTypeList.Add("%Edit_str_DeliveryExpress%")        'Msg.36
                            Case 4
                                HaisoTypeList.Add("%Edit_str_DeliveryNormal%")         'Msg.33
                                HaisoTypeList.Add("%Edit_str_DeliveryUrgent%")         'Msg.35
                                HaisoTypeList.Add("%Edit_str_DeliveryExpress%")        'Msg.36
                        End Select
                    Else
                        Try
                            ' Custom labels are taken by position: entry 0 is normal, 1 urgent and
                            ' 2 express. The Catch swallows a setting with too few entries and
                            ' keeps what was added before the failure. For example, "A,B" with
                            ' type 3 adds "A" and stops, leaving one option.
                            saryHaisoType = Split(sHaisoType, ",")
                            Select Case Val(_dc_loginOGM(OGM.lHaisoType).ToString)
                                Case 1
                                    HaisoTypeList.Add(saryHaisoType(0))         'Msg.33
                                Case 2
                                    HaisoTypeList.Add(saryHaisoType(0))         'Msg.33
                                    HaisoTypeList.Add(saryHaisoType(1))         'Msg.35
                                Case 3
                                    HaisoTypeList.Add(saryHaisoType(0))         'Msg.33
                                    HaisoTypeList.Add(saryHaisoType(2))         'Msg.36
                                Case 4
                                    HaisoTypeList.Add(saryHaisoType(0))         'Msg.33
                                    HaisoTypeList.Add(saryHaisoType(1))         'Msg.35
                                    HaisoTypeList.Add(saryHaisoType(2))         'Msg.36
                            End Select

                        Catch ex As Exception
                        End Try
                    End If
                End If

                '外宣以外の場合外宣の分を外す
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    '外宣以外のとき
                    If _dc_loginOGM(OGM.iGaikinFlg).Equals("0") Then
                        ' With the GaikinAdd setting ON, the list is replaced outright: iGaikinFlg
                        ' "0" leaves only 通常, and "1", "2" or "3" leave 通常 and 点字. Other flag
                        ' values keep the list built above.
                        HaisoTypeList.Clear()
                        HaisoTypeList.Add("通常")
                    End If

                    If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("3") Then
                        HaisoTypeList.Clear()
                        HaisoTypeList.Add("通常")
                        HaisoTypeList.Add("点字")
                    End If
                End If


                '社員別配送先マスタ選択の判定
                Dim iCntHaisoSelect As Integer = 0
                ' Option values are list positions, not labels, so the stored lHaisoType is an
                ' index into HaisoTypeList. For example, a stored "1" matches the second entry.
                If clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON") Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.HaisoDDLHidden).Equals("ON") Then
                        'hidden追加して終了
                        Dim SelHaiso As String = dcRowDetail(tblHaiso.lHaisoType)
                        ' A hidden lHaisoType is written only when the stored value equals some
                        ' list index. With a stored "5" and three entries, no lHaisoType field is
                        ' written for this row.
                        For Each iro As String In HaisoTypeList
                            If SelHaiso.Equals(iCntHaisoSelect.ToString()) Then
                                sOtherHtml &= gTab(5) & "<input type=""hidden"" name=""lHaisoType"" id=""HaisoType"" value=""" & iCntHaisoSelect.ToString & """ >" & vbCrLf
                            End If
                            iCntHaisoSelect += 1
                        Next
                        ' Integer.Parse throws on an empty or non-numeric stored value.
                        iHaiso = Integer.Parse(dcRowDetail(tblHaiso.lHaisoType))
                    Else
                        sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                        sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_DeliveryType%</label>" & vbCrLf
                        sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                        ' The OnChange handler is given this row's index, so each order's
                        ' drop-down calls changeHaisoType with its own position.
                        sOtherHtml &= gTab(5) & "<SELECT name=""lHaisoType"" id=""HaisoType"" class=""form-control width-auto"" OnChange=""changeHaisoType(this," & iRowCount & ");"" >" & vbCrLf
                        Dim SelHaiso As String = dcRowDetail(tblHaiso.lHaisoType)
                        Dim haisoSelected As String = ""
                        For Each iro As String In HaisoTypeList
                            If SelHaiso.Equals(iCntHaisoSelect.ToString()) Then
                                haisoSelected = "selected"
                            Else
                                haisoSelected = ""
                            End If
                            sOtherHtml &= gTab(6) & "<OPTION value=""" & iCntHaisoSelect.ToString & """ " & haisoSelected & " >" & iro & "</OPTION>" & vbCrLf
                            iCntHaisoSelect += 1
                        Next
                        sOtherHtml &= gTab(5) & "</SELECT>" & vbCrLf
                        sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                        sOtherHtml &= gTab(2) & "</div>" & vbCrLf
                    End If
                    iHaiso = Integer.Parse(dcRowDetail(tblHaiso.lHaisoType))
                Else
                    ' Under the GaikinAdd setting, a login with iGaikinFlg "4" gets no
                    ' delivery-type control at all, and iHaiso stays 0.
                    Dim bSelectDdl As Boolean = True
                    If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                        If _dc_loginOGM(OGM.iGaikinFlg).Equals("4") Then
                            bSelectDdl = False
                        End If
                    End If
                    If bSelectDdl Then
                        sOtherHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                        sOtherHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_DeliveryType%</label>" & vbCrLf
                        sOtherHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                        sOtherHtml &= gTab(4) & "<div class=""setting-drop-down"">" & vbCrLf
                        sOtherHtml &= gTab(5) & "<SELECT name=""lHaisoType"" id=""HaisoType"" class=""form-control width-auto"" OnChange=""changeHaisoType(this," & iRowCount & ");"" >" & vbCrLf
                        ' The value echoed back from the browser wins, so a user returning to the
                        ' form keeps their choice. When it is not numeric, for example empty on
                        ' first display, the stored database value is used.
                        Dim SelHaiso As String = backBrowserData(dcRowDetail, MSD.lHaisoType, iRowCount)
                        If Not IsNumeric(SelHaiso) Then SelHaiso = dcRowDetail(MSD.lHaisoType)
                        Dim haisoSelected As String = ""
                        For Each iro As String In HaisoTypeList                                'Msg.33    Msg.35    Msg.36
                            If SelHaiso.Equals(iCntHaisoSelect.ToString()) Then
                                haisoSelected = "selected"
                            Else
                                haisoSelected = ""
                            End If
                            sOtherHtml &= gTab(6) & "<OPTION value=""" & iCntHaisoSelect.ToString & """ " & haisoSelected & " >" & iro & "</OPTION>" & vbCrLf
                            iCntHaisoSelect += 1
                        Next
                        sOtherHtml &= gTab(5) & "</SELECT>" & vbCrLf
                        sOtherHtml &= gTab(4) & "</div>" & vbCrLf
                        sOtherHtml &= gTab(3) & "</div>" & vbCrLf
                        sOtherHtml &= gTab(2) & "</div>" & vbCrLf
                        ' iHaiso, the selected index, is what make_ShimeDateHtml receives to build
                        ' this row's deadline section.
                        iHaiso = Integer.Parse(SelHaiso)
                    End If
                End If

            End If

            '締切日
            Dim shimeDateList As String = ""
            ' When the flag isn't "1" the placeholder is emptied. With the BELNEZA setting "1"
            ' the deadline HTML is skipped but the date list is still built.
            If _dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                Else
                    sOtherHtml &= make_ShimeDateHtml(iHaiso, iRowCount)
                End If
                ' The three dates are make_ScheduleHassoDate results for offsets 0, 1 and 2 from
                ' now, each formatted with clsWebCommon.dateFormat. They are quoted and
                ' comma-joined into text of the form "d0","d1","d2", usable as script array items.
                shimeDateList = """" & Format(clsWebCommon.make_ScheduleHassoDate(dc_loginADM, dc_loginOGM, Date.Now, 0, Nothing, DBConnection), clsWebCommon.dateFormat) & ""","
                shimeDateList &= """" & Format(clsWebCommon.make_ScheduleHassoDate(dc_loginADM, dc_loginOGM, Date.Now, 1, Nothing, DBConnection), clsWebCommon.dateFormat) & ""","
                shimeDateList &= """" & Format(clsWebCommon.make_ScheduleHassoDate(dc_loginADM, dc_loginOGM, Date.Now, 2, Nothing, DBConnection), clsWebCommon.dateFormat) & """"
            End If
            ' Set on every row. The list depends on the login and the current time, not on the
            ' row.
            setReplace_Value("%shimeDateList%", shimeDateList)

            '共通送信機能        
            Dim makeKdihHtml As String = ""
            'この拠点向けに作っている処理を確認するないようをラップする
            makeKdihHtml = make_KyotenCodeMYHtml(iRowCount, dcRowDetail)
            sOtherHtml &= makeKdihHtml
            '拠点マスタMY　hidden向け

            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                If _browserData("mode") = "approval" Then
                Else
                    Dim KyotenJs As String = clsCommon.getBaseDirectory & "js\" & _dc_loginOGM(OGM.sOrgaID) & "\" & _dc_loginOGM(OGM.sOrgaID) & "_KyotenMasterMY" & ".js"
                    If File.Exists(KyotenJs) Then
                    End If
                End If
            End If

            '部材用法人名
            If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
                ' When this setting is off, %HIYOCODECHECKSCRIPT% is cleared here. When it is on,
                ' the section comes from the helper and this method does not touch that
                ' placeholder.
                Dim makeMelrevanHiyoCodeHtml As String = ""
                makeMelrevanHiyoCodeHtml = make_MelrevanHiyoCode(iRowCount, dcRowDetail)
                sOtherHtml &= makeMelrevanHiyoCodeHtml
            Else
                setReplace_Value("%HIYOCODECHECKSCRIPT%", "")

            End If

            '予算選択
            If dcData.Count > 1 And bFirstFlg Then
                ' The copy button is written only when more than one order is shown and the
                ' SelectShonin setting is not "1". It appears after the first row's fields only,
                ' because bFirstFlg is cleared.
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                Else
                    sOtherHtml &= "<input id=""btnRecord"" class=""btn btn-primary btn-auto"" type=""button"" value=""%Edit_str_ApplyCopyTitle%"" name=""op"" onclick=""JavaScript:copyProc();"">"
                End If
                bFirstFlg = False
            End If
            ' Called for every row; the same bMakeYosanCodeFlg variable is passed each time.
            sOtherHtml &= setSelectYosanCodeProc(dcRowDetail, bMakeYosanCodeFlg)
            'Online Mode
            If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.Online_OnlineMode).Equals("1") Then
                ' Offers online modes 0 to 2, labelled through clsWebCommon.GetOnlineModeStr. Val
                ' of an empty echoed value is 0, so mode 0 is preselected by default.
                Dim makeOnlineHtml As String = ""
                makeOnlineHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                makeOnlineHtml &= gTab(3) & "<label class=""col-md-3 control-label"">%OnlineMode_Title%</label>" & vbCrLf
                makeOnlineHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                makeOnlineHtml &= gTab(4) & "<div class=""setting-drop-down"">" & vbCrLf
                makeOnlineHtml &= gTab(5) & "<SELECT name=""lOnlineMode"" id=""OnlineMode"" class=""form-control width-auto"" >" & vbCrLf
                Dim iCntOnlineSelect As Integer = 0
                Dim sSelOnline As String = backBrowserData(dcRowDetail, MSD.lOnlineMode, iRowCount)
                For iCntOnlineSelect = 0 To 2
                    Dim sOnlineSelected As String = ""
                    If iCntOnlineSelect = Val(sSelOnline) Then
                        sOnlineSelected = "selected"
                    End If
                    Dim sOnlineName As String = ""
                    Dim sOnlineTitle As String = ""
                    clsWebCommon.GetOnlineModeStr(iCntOnlineSelect, sOnlineName, sOnlineTitle)
                    makeOnlineHtml &= gTab(6) & "<OPTION value=""" & iCntOnlineSelect & """ " & sOnlineSelected & ">" & sOnlineName & "</OPTION>" & vbCrLf
                Next
                makeOnlineHtml &= gTab(5) & "</SELECT>" & vbCrLf
                makeOnlineHtml &= gTab(4) & "</div>" & vbCrLf
                makeOnlineHtml &= gTab(3) & "</div>" & vbCrLf
                makeOnlineHtml &= gTab(2) & "</div>" & vbCrLf
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    ' The flag string is compared with the number 4 through VB conversion. A flag
                    ' of "4" under the GaikinAdd setting replaces the whole drop-down with a
                    ' hidden lOnlineMode of 0.
                    If _dc_loginOGM(OGM.iGaikinFlg) = 4 Then
                        makeOnlineHtml = "<input type=""hidden"" name=""lOnlineMode"" value=""0"">"
                    End If
                End If

                sOtherHtml &= makeOnlineHtml
            End If

            '注文時の添付ファイルアップロードをする場合
            'アプリの場合は何もしない
            If clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1") And browserData("mode") <> "approval" Then
                ' Adds a read-only field showing the attachment name, plus empty hidden
                ' hdnUploadFlg and hdnUploadFile inputs. And evaluates both the setting test and
                ' the mode test.
                Dim Attach_Filename As String = ""
                Dim Exist_Flg As String = ""
                Dim div_upload As String = ""

                'ファイルパスに設定する文字を取得
                Dim orgaid As String = cKey.DecryptString(backBrowserData(dcRowDetail, "sOrgaID", iRowCount))   '編集価を復号
                Dim syainno As String = cKey.DecryptString(backBrowserData(dcRowDetail, "sSyainNo", iRowCount))
                Dim meishino As String = cKey.DecryptString(backBrowserData(dcRowDetail, "sMeishiNo", iRowCount))

                '承認編集画面の時はファイルの存在チェック
                If browserData("mode") = "approval" Then
                    ' The search pattern is TempFile_<org>_<employee>_<card> under
                    ' ../upload/TempFile with a trailing wildcard. Dir returns the first matching
                    ' file name, or an empty string when there is none.
                    div_upload = "white"
                    Dim Attach_Filepath As String = ""
                    Dim APP_TEMPFASE_PATH As String = "../upload/TempFile"
                    Dim uploadpath As String = System.Web.HttpContext.Current.Server.MapPath(APP_TEMPFASE_PATH)
                    Attach_Filepath = uploadpath & "\" & "TempFile_" & orgaid & "_" & syainno & "_" & meishino
                    Attach_Filename = Dir(Attach_Filepath & "*")

                    If Len(Attach_Filename) > 0 Then
                        Dim fname As String
                        fname = System.IO.Path.GetFileName(Attach_Filename)
                        ' Removing the prefix and its dot leaves only the suffix; for example,
                        ' TempFile_o_s_m.pdf becomes pdf.
                        Attach_Filename = fname.Replace("TempFile_" & orgaid & "_" & syainno & "_" & meishino & ".", "")
                        Exist_Flg = "1"
                    Else
                        Attach_Filename = "なし"
                    End If
                Else
                    ' Here div_upload stays empty, so the style's background-color has no value.
                    Attach_Filename = "なし"
                End If

                '添付ファイル
                sOtherHtml &= "<div class=""form-group"">" & vbCrLf
                sOtherHtml &= "<label class=""col-md-3 control-label"">" & "アップロード済添付ファイル：" & "</label>" & vbCrLf
                sOtherHtml &= "<div class=""col-md-8"">" & vbCrLf
                sOtherHtml &= "<input type=""text"" class=""form-control"" NAME=""upload_tempfile"" id=""upload_tempfile"" VALUE=""" & Attach_Filename & """ readonly style=""background-color:" & div_upload & ";"">" & vbCrLf
                sOtherHtml &= vbTab & vbTab & vbTab & "<INPUT TYPE=""hidden"" NAME=""hdnUploadFlg"" VALUE="""">" & vbCrLf
                sOtherHtml &= vbTab & vbTab & vbTab & "<INPUT TYPE=""hidden"" NAME=""hdnUploadFile"" VALUE="""">" & vbCrLf
                sOtherHtml &= "</div>" & vbCrLf
                sOtherHtml &= "</div>" & vbCrLf
            End If
            ' Closes the per-row wrapper div opened at the start of the iteration.
            sOtherHtml &= gTab(1) & "</div>" & vbCrLf

        Next

        ' All rows' HTML goes into this one placeholder, so the page shows every order's block in
        ' dcData order.
        setReplace_Value("%Make_InputForm%", sOtherHtml)
        setReplace_Value("%OnLoadKyotenMaster%", sOnLoadKyotenMaster)

        Dim sChangeSeikyu As String = ""
        ' The generated loop calls changeSeikyu(0) through changeSeikyu(n-1), one call per order.
        ' It then runs the collected SAP onload script inside try/catch, and the empty catch means
        ' an error there is ignored.
        If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            'リクエストで請求先選択させる場合
            'AP連携している場合
            If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                Dim iCountRowcount As Integer = dcData.Count
                sChangeSeikyu &= "for(i = 0; i < " & iCountRowcount & "; i++){" & vbCrLf
                sChangeSeikyu &= gTab(2) & "changeSeikyu(i);" & vbCrLf
                sChangeSeikyu &= gTab(1) & "};" & vbCrLf
                sChangeSeikyu &= gTab(1) & "try{" & vbCrLf
                sChangeSeikyu &= make_SApInputForm_onloadscript
                sChangeSeikyu &= gTab(1) & "}catch(e){" & vbCrLf
                sChangeSeikyu &= gTab(1) & "}" & vbCrLf
            End If
        End If

        setReplace_Value("%CHANGE_SEIKYU%", sChangeSeikyu)


        Dim sSelectYosanCodeScript As String = ""

        ' The validation script has two branches. When arrFlg is set, each field is an array
        ' indexed by row; otherwise each name is one element. sHaisoName must be non-empty and
        ' within 40, and in the array case each message is prefixed with the 1-based row number.
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
            sSelectYosanCodeScript &= gTab(2) & vbCrLf & "if (arrFlg) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        if(InputCheck( document.frm.sHaisoName[i], ""%sendName%"",""false"")==false){ " & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "            sErrMsg += ""\n"" + (i+1) + ""行目データ"" + ""\n"" + ""%sendName%%Edit_InputApply_Msg_alert002%"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        }" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        if(InputStrLengthChk( document.frm.sHaisoName[i], ""%sendName%"",40,""false"")==false){ " & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "            sErrMsg += ""\n"" + (i+1) + ""行目データ"" + ""\n"" + ""%sendName%%Edit_InputApply_Msg_alert003%"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        }" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(2) & "} else {" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    if(InputCheck( document.frm.sHaisoName, ""%sendName%"",""false"")==false){ " & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        sErrMsg += ""%sendName% %Edit_InputApply_Msg_alert002%"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    if(InputStrLengthChk( document.frm.sHaisoName, ""%sendName%"",40,""false"")==false){ " & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        sErrMsg += ""%sendName% 40文字%Edit_InputApply_Msg_alert004%"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(2) & "}" & vbCrLf

            sSelectYosanCodeScript &= gTab(2) & "        var yosan_id;" & vbCrLf
            sSelectYosanCodeScript &= gTab(2) & "        var yosan_code;" & vbCrLf
            ' A selYosanCode value of -1 requires text in txtYosanCode. In the single-row case,
            ' text longer than 100 by bytelength adds an error, shorter text asks for confirmation
            ' and returns on cancel, and any other budget choice blanks txtYosanCode.
            sSelectYosanCodeScript &= gTab(2) & vbCrLf & "if (arrFlg) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        yosan_id=document.frm.selYosanCode[i].options[document.frm.selYosanCode[i].selectedIndex].value;" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        yosan_code=document.frm.txtYosanCode[i].value;" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        if (yosan_id==-1 && bytelength(yosan_code) == 0 ) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "            sErrMsg += ""\n"" + (i+1) + ""行目データ"" + ""\n"" + ""請求先が「その他」の場合「請求先に関する備考」に「プロジェクトの予算コード、承認者名」を必ず入力してください。\n"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "        }" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(2) & "} else {" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    yosan_id=document.frm.selYosanCode.options[document.frm.selYosanCode.selectedIndex].value;" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    yosan_code=document.frm.txtYosanCode.value;" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    if (yosan_id==-1 && bytelength(yosan_code) == 0 ) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "       sErrMsg += ""\n"" + ""請求先が「その他」の場合「請求先に関する備考」に「プロジェクトの予算コード、承認者名」を必ず入力してください。\n"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    else if (yosan_id==-1 && bytelength(yosan_code) > 100 ) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "       sErrMsg += ""\n"" + ""「請求先に関する備考」は50文字以内で入力してください。\n"";" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    else if (yosan_id==-1 && bytelength(yosan_code) < 100 ) {" & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "    if(confirm(""請求先は「"" + document.frm.txtYosanCode.value + ""」でよろしいですか？"")==false){" & vbCrLf
            sSelectYosanCodeScript &= gTab(6) & "    return;" & vbCrLf
            sSelectYosanCodeScript &= gTab(5) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    else{" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    document.frm.txtYosanCode.value="""";" & vbCrLf
            sSelectYosanCodeScript &= gTab(4) & "    }" & vbCrLf
            sSelectYosanCodeScript &= gTab(2) & "}" & vbCrLf

        End If

        ' Added only when the SelectShonin setting is "1" and bMakeYosanCodeFlg is True after the
        ' row loop. Submission then stops with an alert when selHikanriID has nothing selected.
        If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") And bMakeYosanCodeFlg Then
            sSelectYosanCodeScript &= gTab(2) & "if( document.frm.selHikanriID.selectedIndex == -1){" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "alert(""%Edit_InputApply_Msg_Error003%"");" & vbCrLf
            sSelectYosanCodeScript &= gTab(3) & "return;" & vbCrLf
            sSelectYosanCodeScript &= gTab(2) & "}" & vbCrLf
            '予算管理必須のときのみ
        End If


        setReplace_Value("%SELECT_YOSAN_CODE_SCRIPT%", sSelectYosanCodeScript)

        Dim sNorrarixSeikyuEscapeCommaScript As String = ""

        Dim sOnLoadHaisoTypeChangeScript As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixSeikyu).Equals("ON") Then
            ' next("input") relies on each hidden field sitting directly after its text input, as
            ' the row HTML writes them. Changing that order would copy values into the wrong
            ' element.
            sNorrarixSeikyuEscapeCommaScript &= "$(""input[name='sSeikyuCodeK_text']"").each(function(){" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "var hiddenObj = $(this).next(""input"");" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "hiddenObj.val(escapeComma($(this).val()));" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "$(this).prop(""disabled"", true);" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "});" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= "$(""input[name='sSeikyuName1_text']"").each(function(){" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "var hiddenObj = $(this).next(""input"");" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "hiddenObj.val(escapeComma($(this).val()));" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "$(this).prop(""disabled"", true);" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "});" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= "$(""input[name='sSeikyuName2_text']"").each(function(){" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "var hiddenObj = $(this).next(""input"");" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "hiddenObj.val(escapeComma($(this).val()));" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "$(this).prop(""disabled"", true);" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "});" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= "$(""input[name='sSeikyuName3_text']"").each(function(){" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "var hiddenObj = $(this).next(""input"");" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "hiddenObj.val(escapeComma($(this).val()));" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "$(this).prop(""disabled"", true);" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "});" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= "$(""input[name='sSeikyuContact_text']"").each(function(){" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "var hiddenObj = $(this).next(""input"");" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "hiddenObj.val(escapeComma($(this).val()));" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(2) & "$(this).prop(""disabled"", true);" & vbCrLf
            sNorrarixSeikyuEscapeCommaScript &= gTab(1) & "});" & vbCrLf
        End If


        ' HaisoTypeChange runs once per row on load, counting rows by the sOrgaID inputs, which
        ' the hidden key inputs supply one per row. Its second argument is false in approval mode
        ' or when backFromOrderInfomationConfirm is "1", and true otherwise.
        If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
            Dim BackFromOrderInfomationConfirm As String = ""
            If _browserData("mode") = "approval" Then
                BackFromOrderInfomationConfirm = "1"
            Else
                BackFromOrderInfomationConfirm = _browserData("backFromOrderInfomationConfirm")
            End If
            sOnLoadHaisoTypeChangeScript &= gTab(1) & "if (arrFlg) {" & vbCrLf
            sOnLoadHaisoTypeChangeScript &= gTab(2) & "for (i = 0; i < document.frm.sOrgaID.length; i++) {" & vbCrLf
            sOnLoadHaisoTypeChangeScript &= gTab(3) & "HaisoTypeChange(i," & IIf(BackFromOrderInfomationConfirm = "1", "false", "true") & ")" & vbCrLf
            sOnLoadHaisoTypeChangeScript &= gTab(2) & "}" & vbCrLf
            sOnLoadHaisoTypeChangeScript &= gTab(1) & "} else {" & vbCrLf
            sOnLoadHaisoTypeChangeScript &= gTab(2) & "HaisoTypeChange(0," & IIf(BackFromOrderInfomationConfirm = "1", "false", "true") & ")" & vbCrLf
            sOnLoadHaisoTypeChangeScript &= gTab(1) & "}" & vbCrLf
        End If
        setReplace_Value("%KUBOTASEIKYU_ESCAPE%", sNorrarixSeikyuEscapeCommaScript)
        setReplace_Value("%OnLoadHaisoTypeChange%", sOnLoadHaisoTypeChangeScript)

        ' Exactly one of the two script blocks is commented out. By default the payment script
        ' gets "//"; with the Payment setting ON, the Biko script does instead.
        Dim sBikoScript As String = ""
        Dim sPaymentScript As String = "//"
        If clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_Payment).Equals("ON") Then
            sBikoScript = "//"
            sPaymentScript = ""
        End If
        setReplace_Value("%Biko_Script%", sBikoScript)
        setReplace_Value("%Payment_Script%", sPaymentScript)
        make_ProductHaisoScript()
        ' Receives the last row index, dcData.Count - 1; with a single order that is 0.
        set_CheckPreview(dcData.Count - 1)

    End Sub

End Class
