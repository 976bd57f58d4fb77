' Builds the preview area, the client-side data-copy script and the header links for the
' input-application page, and checks the selected records before they are applied.
' make_PreviewProc returns the HTML for one record, chosen by the preview-mode setting. In modes 2
' and 3 it also appends one front link and one back link to lstPrevO and lstPrevU on each call.
' The other builders put their output into %...% template tokens through setReplace_Value.
' check_Product and check_OmoteUraLofSize walk the parallel encrypted key arrays in
' splitBrowseData and reload each record through the shared dbMSD field. They collect problems in
' a StringBuilder and redirect to an error page if any text was gathered.
Option Strict Off
Imports System.IO
Imports System.Text
Imports System.Web

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

    ''' <summary>
    ''' 表裏プレビュー
    ''' </summary>
    ''' <param name="dcMSD">MSDデータ</param>
    ''' <param name="index">連番</param>
    ''' <returns></returns>
    Protected Function make_PreviewProc(dcMSD As Dictionary(Of String, String), index As Integer) As String

        Dim retHtml As String = ""
        ' The mode comes from the settings XML; only "0", "1", "2" and "3" are handled, and any
        ' other value makes the function return an empty string.
        Dim PreviewMode As String = clsSettingXML._dcXMLValue(ConfigKeys.PreviewInputApply)
        Select Case PreviewMode
            Case "0"
                ' The four key fields are encrypted and then URI-escaped so they can sit inside
                ' single-quoted arguments of MeishiPreview; dcMSD must hold all four keys, or the
                ' dictionary lookup throws.
                Dim css As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("sOrgaID"), ""))
                Dim cso As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("sSyainNo"), ""))
                Dim csm As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("sMeishiNo"), ""))
                Dim csk As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("lKigawari"), ""))
                retHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                retHtml &= gTab(3) & "<label class=""col-md-3 control-label""></label>" & vbCrLf
                retHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                retHtml &= gTab(3) & "<input id=""btnPreview2"" class=""btn btn-primary btn-main"" type=""button"" value=""プレビュー"" name=""op"" OnClick=""JavaScript:MeishiPreview('" & css & "','" & cso & "','" & csm & "','" & csk & "');"
                ' The optional CheckPreviewDone call is appended inside the same OnClick attribute
                ' before it is closed, so one click runs both scripts in order.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreview).Equals("ON") Then
                    retHtml &= "CheckPreviewDone(" & index & ");"
                End If
                retHtml &= """>" & vbCrLf
                retHtml &= gTab(3) & "</div>" & vbCrLf
                retHtml &= gTab(2) & "</div>" & vbCrLf
            Case "1"
                'セッション内では同一レイアウトだがPrintSide[0,1]の違いより別object扱いと考える.
                '存在する行は１行固定とする.
                Dim dcData As New Dictionary(Of String, String)
                Dim dcPrev As New Dictionary(Of String, String)
                Dim objPrev As New clsPreview

                ' Every key column of the table is copied from dcMSD, so dcMSD must contain each
                ' of them. The print side is then forced to "1", so the WHERE clause finds the
                ' side-1 row of the same record whatever side dcMSD holds.
                For Each K As String In dbMSD.GetTableKey()
                    dcPrev.Add(K, dcMSD(K))
                Next
                dcPrev(MSD.lPrintSide) = "1"

                ' Count first, then select. When a side-1 row exists, the passed record and that
                ' row are rendered side by side in two 450px cards; otherwise only the passed
                ' record is rendered.
                If (dbMSD.DBSelectCount(dbMSD.createWhere(dcPrev))) > 0 Then

                    dbMSD.DBSelect(dbMSD.createWhere(dcPrev))
                    ' With no argument, getRow2dc converts the current row of the last selection,
                    ' which the comment above says is a single row.
                    dcData = dbMSD.getRow2dc()

                    retHtml &= gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbCrLf
                    retHtml &= objPrev.setPreviewHtml(dcMSD, Nothing, dc_loginADM, dc_loginOGM, False, "", DBConnection, Session.SessionID.ToString(), index)
                    retHtml &= gTab(2) & "</div>" & vbCrLf
                    retHtml &= gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbCrLf
                    retHtml &= objPrev.setPreviewHtml(dcData, Nothing, dc_loginADM, dc_loginOGM, False, "", DBConnection, Session.SessionID.ToString(), index)
                    retHtml &= gTab(2) & "</div>" & vbCrLf
                Else
                    dcData = Nothing
                    retHtml &= gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbCrLf
                    retHtml &= objPrev.setPreviewHtml(dcMSD, Nothing, dc_loginADM, dc_loginOGM, False, "", DBConnection, Session.SessionID.ToString(), index)
                    retHtml &= gTab(2) & "</div>" & vbCrLf
                End If

            ' Modes 2 and 3 produce identical output here.
            Case "2", "3"
                Dim css As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("sOrgaID"), ""))
                Dim cso As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("sSyainNo"), ""))
                Dim csm As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("sMeishiNo"), ""))
                Dim csk As String = System.Uri.EscapeUriString(cKey.EncryptString(dcMSD("lKigawari"), ""))
                retHtml &= gTab(2) & "<div class=""form-group"">" & vbCrLf
                retHtml &= gTab(3) & "<label class=""col-md-3 control-label""></label>" & vbCrLf
                retHtml &= gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                ' The button is emitted only if either setting is "ON", and its click only calls
                ' CheckPreviewDone with this row's index.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreview).Equals("ON") _
                    Or clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiPreview).Equals("ON") Then
                    retHtml &= gTab(3) & "<input id=""btnPreview2"" class=""btn btn-primary btn-main"" type=""button"" value=""プレビュー"" name=""op"" OnClick=""CheckPreviewDone(" & index & ");"">" & vbCrLf
                End If
                ' Only a %CheckAllPreviewMsg01% token is emitted, not the message text itself, and
                ' only when the configured message is non-empty.
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_ShinseiUntilCheckAllPreviewMsg01).Length > 0 Then
                    retHtml &= "%CheckAllPreviewMsg01%"
                End If
                retHtml &= gTab(3) & "</div>" & vbCrLf
                retHtml &= gTab(2) & "</div>" & vbCrLf

                Dim dcData As New Dictionary(Of String, String)
                Dim dcPrev As New Dictionary(Of String, String)
                Dim objPrev As New clsPreview
                Dim strPrevLink As String = ""
                Dim strPrintSide As String = ""

                For Each K As String In dbMSD.GetTableKey()
                    dcPrev.Add(K, dcMSD(K))
                Next
                dcPrev(MSD.lPrintSide) = "1"

                ' The lists are created lazily and keep growing across calls. Both branches below
                ' add exactly one entry to each list, so the two lists stay the same length and
                ' line up entry by entry.
                If lstPrevO Is Nothing Then lstPrevO = New List(Of String)
                If lstPrevU Is Nothing Then lstPrevU = New List(Of String)

                ' The wrapper is hidden, and its iframes (iframeO/iframeU plus the index) start
                ' with an empty src.
                retHtml &= gTab(1) & "<div id=""Prev" & index & """ style=""display:none;"">" &
                    "<!-- Preview area start -->" & vbCrLf
                If (dbMSD.DBSelectCount(dbMSD.createWhere(dcPrev))) > 0 Then

                    dbMSD.DBSelect(dbMSD.createWhere(dcPrev))
                    dcData = dbMSD.getRow2dc()

                    retHtml &= gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbCrLf
                    retHtml &= gTab(4) & "<iframe id=""iframeO" & index & """ frameborder=""0"" src=""""></iframe>" & vbCrLf
                    retHtml &= gTab(2) & "</div>" & vbCrLf
                    retHtml &= gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbCrLf
                    retHtml &= gTab(4) & "<iframe id=""iframeU" & index & """ frameborder=""0"" src=""""></iframe>" & vbCrLf
                    retHtml &= gTab(2) & "</div>" & vbCrLf

                    ' Each query fragment is URL-encoded on its own, so "?", "&" and "=" become
                    ' %3f, %26 and %3d. For index 3 this gives "%3findex%3d3". The whole query
                    ' therefore travels inside the viewer's file parameter and is not read as
                    ' parameters of viewer.html itself. The key values are plain text here, unlike
                    ' the encrypted ones in mode 0.
                    strPrintSide = HttpUtility.UrlEncode("?index=" & index)  'OMOTE
                    strPrintSide &= HttpUtility.UrlEncode("&PrevMake=1")
                    strPrintSide &= HttpUtility.UrlEncode("&sOrgaID=" & dcMSD("sOrgaID"))
                    strPrintSide &= HttpUtility.UrlEncode("&sSyainNo=" & dcMSD("sSyainNo"))
                    strPrintSide &= HttpUtility.UrlEncode("&sMeishiNo=" & dcMSD("sMeishiNo"))
                    strPrintSide &= HttpUtility.UrlEncode("&lKigawari=" & dcMSD("lKigawari"))

                    ' The "#zoom=page-fit" fragment is left unencoded, so it stays a fragment of
                    ' viewer.html and is not part of the file URL.
                    strPrevLink = "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" & strPrintSide & "#zoom=page-fit"

                    lstPrevO.Add(strPrevLink)

                    ' The back (URA) link differs from the front link only in its leading
                    ' PrintSide=1; the front link carries no PrintSide parameter at all.
                    strPrintSide = HttpUtility.UrlEncode("?PrintSide=1") 'URA
                    strPrintSide &= HttpUtility.UrlEncode("&index=" & index)
                    strPrintSide &= HttpUtility.UrlEncode("&PrevMake=1")
                    strPrintSide &= HttpUtility.UrlEncode("&sOrgaID=" & dcMSD("sOrgaID"))
                    strPrintSide &= HttpUtility.UrlEncode("&sSyainNo=" & dcMSD("sSyainNo"))
                    strPrintSide &= HttpUtility.UrlEncode("&sMeishiNo=" & dcMSD("sMeishiNo"))
                    strPrintSide &= HttpUtility.UrlEncode("&lKigawari=" & dcMSD("lKigawari"))

                    strPrevLink = "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" & strPrintSide & "#zoom=page-fit"

                    lstPrevU.Add(strPrevLink)

                Else
                    ' Without a side-1 row, only the front iframe is rendered. An empty string is
                    ' still pushed to lstPrevU so the front and back lists stay aligned.
                    dcData = Nothing
                    retHtml &= gTab(3) & "<div class=""card-box"" style=""width:450px;display:inline-block"">" & vbCrLf
                    retHtml &= gTab(4) & "<iframe id=""iframeO" & index & """ frameborder=""0"" src=""""></iframe>" & vbCrLf
                    retHtml &= gTab(2) & "</div>" & vbCrLf

                    strPrintSide = HttpUtility.UrlEncode("?index=" & index)     'OMOTE
                    strPrintSide &= HttpUtility.UrlEncode("&PrevMake=1")
                    strPrintSide &= HttpUtility.UrlEncode("&sOrgaID=" & dcMSD("sOrgaID"))
                    strPrintSide &= HttpUtility.UrlEncode("&sSyainNo=" & dcMSD("sSyainNo"))
                    strPrintSide &= HttpUtility.UrlEncode("&sMeishiNo=" & dcMSD("sMeishiNo"))
                    strPrintSide &= HttpUtility.UrlEncode("&lKigawari=" & dcMSD("lKigawari"))

                    strPrevLink = "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" & strPrintSide & "#zoom=page-fit"

                    lstPrevO.Add(strPrevLink)

                    strPrevLink = ""
                    lstPrevU.Add(strPrevLink)
                End If
                ' Closes the hidden Prev wrapper that was opened before the branch.
                retHtml &= gTab(1) & "<!-- Preview area end --></div>" & vbCrLf

        End Select
        Return retHtml
    End Function

    ''' <summary>
    ''' データコピーボタンを生成
    ''' </summary>
    Protected Sub make_DataCopyProc()

        Dim dataCopyButton As String = ""
        Dim dataCopyScript As String = ""

        ' 複数申請の場合だけデータコピーを行う。
        If Me(OGM.sOrgaID).Contains(",") Then
            ' The generated JavaScript loop takes the number of rows from the repeated sOrgaID
            ' form field and copies each field from row 0 into every later row. Each field named
            ' below must exist as a repeated form element, or the script fails.
            dataCopyScript &= gTab(2) & "for (i = 1; i < document.frm.sOrgaID.length; i++) {" & vbCrLf
            dataCopyScript &= gTab(3) & "document.frm.lMoskmNum[i].selectedIndex=document.frm.lMoskmNum[0].selectedIndex;" & vbCrLf
            dataCopyScript &= gTab(3) & "document.frm.sBikoHacchu_text[i].value=document.frm.sBikoHacchu_text[0].value;" & vbCrLf
            ' Delivery fields are copied only when the login organization's iHaiso flag is "1".
            ' HaisoTypeChange(i) runs after the delivery type is copied and before the other
            ' delivery fields, so those copies are applied after it.
            If _dc_loginOGM(OGM.iHaiso).Equals("1") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                    dataCopyScript &= gTab(3) & "document.frm.lDeliveryType[i].value=document.frm.lDeliveryType[0].value;" & vbCrLf
                    dataCopyScript &= gTab(3) & "HaisoTypeChange(i);" & vbCrLf
                End If
                dataCopyScript &= gTab(3) & "document.frm.selHaiso[i].value=document.frm.selHaiso[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sHaisoCode[i].value=document.frm.sHaisoCode[0].value;" & vbCrLf
                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
                    dataCopyScript &= gTab(3) & "document.frm.sHaisoName_text[i].value=document.frm.sHaisoName_text[0].value;" & vbCrLf
                End If
                dataCopyScript &= gTab(3) & "document.frm.sHaisoSendName_text[i].value=document.frm.sHaisoSendName_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sHaisoYubin_text[i].value=document.frm.sHaisoYubin_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sHaisoAdd1_text[i].value=document.frm.sHaisoAdd1_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sHaisoAdd2_text[i].value=document.frm.sHaisoAdd2_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sHaisoAdd3_text[i].value=document.frm.sHaisoAdd3_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sHaisoContact_text[i].value=document.frm.sHaisoContact_text[0].value;" & vbCrLf
            End If
            If _dc_loginOGM(OGM.iSeikyu).Equals("1") Then
                dataCopyScript &= gTab(3) & "document.frm.sSeikyuCode[i].value=document.frm.sSeikyuCode[0].value;" & vbCrLf
                '請求先名称もコピー
                If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
                    dataCopyScript &= gTab(3) & "document.frm.sSeikyuName_text[i].value=document.frm.sSeikyuName_text[0].value;" & vbCrLf
                End If
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixSeikyu).Equals("ON") Then
                dataCopyScript &= gTab(3) & "document.frm.sSeikyuCodeK_text[i].value=document.frm.sSeikyuCodeK_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sSeikyuName1_text[i].value=document.frm.sSeikyuName1_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sSeikyuName2_text[i].value=document.frm.sSeikyuName2_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sSeikyuName3_text[i].value=document.frm.sSeikyuName3_text[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sSeikyuContact_text[i].value=document.frm.sSeikyuContact_text[0].value;" & vbCrLf
            End If
            If _dc_loginOGM(OGM.lHaisoType).Equals("1") Then
                dataCopyScript &= gTab(3) & "document.frm.lHaisoType[i].value=document.frm.lHaisoType[0].value;" & vbCrLf
            End If
            If Me.dc_loginOGM.Item(OGM.iSeikyu).Equals("1") Then
                ' Besides values, this block copies the readOnly and disabled states, so later
                ' rows get the same locking as row 0.
                If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                    Dim SAPSeikyu As String = ""
                    SAPSeikyu &= gTab(3) & "document.frm.sGenkaCode[i].value=document.frm.sGenkaCode[0].value;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.txtGenkaCode_text[i].value=document.frm.txtGenkaCode_text[0].value;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.txtGenkaCodeMax[i].value=document.frm.txtGenkaCodeMax[0].value;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.sSeikyuSyainNo[i].value=document.frm.sSeikyuSyainNo[0].value;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.sSelectSeikyu[i].value=document.frm.sSelectSeikyu[0].value;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.sSelectSeikyu[i].readOnly=document.frm.sSelectSeikyu[0].readOnly;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.sSelectSeikyuButton[i].disabled=document.frm.sSelectSeikyuButton[0].disabled;" & vbCrLf
                    SAPSeikyu &= gTab(3) & "document.frm.txtGenkaCode_text[i].readOnly=document.frm.txtGenkaCode_text[0].readOnly;" & vbCrLf
                    dataCopyScript &= SAPSeikyu
                End If
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                dataCopyScript &= gTab(3) & "document.frm.sKyotenCode[i].value = document.frm.sKyotenCode[0].value;" & vbCrLf
                dataCopyScript &= gTab(3) & "document.frm.sKyotenName[i].value = document.frm.sKyotenName[0].value;" & vbCrLf
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
                If _dc_loginOGM(OGM.iHiyoCode).Equals("1") Then
                    dataCopyScript &= gTab(3) & "document.frm.sBumonCode[i].value  = document.frm.sBumonCode[0].value;" & vbCrLf
                    dataCopyScript &= gTab(3) & "document.frm.sTantouNo[i].value   = document.frm.sTantouNo[0].value;" & vbCrLf
                    dataCopyScript &= gTab(3) & "document.frm.sKanriCode[i].value  = document.frm.sKanriCode[0].value;" & vbCrLf
                    dataCopyScript &= gTab(3) & "document.frm.sKakariCode[i].value = document.frm.sKakariCode[0].value;" & vbCrLf
                End If
            End If
            ' Closes the generated loop. For a single application, both tokens below are replaced
            ' with empty strings.
            dataCopyScript &= gTab(2) & "}" & vbCrLf
        End If

        setReplace_Value("%COPYBUTTON%", dataCopyButton)
        setReplace_Value("%COPYSCRPT%", dataCopyScript)
    End Sub

    ''' <summary>
    ''' 返信ページ等の設定
    ''' </summary>
    Protected Sub setReturnValue()
        Dim sRet As String = ""

        ' 処理区分
        Dim mode As String = Me("mode")
        clsLog.Debug("mode : " & mode)
        ' IIf evaluates both arguments. backPage_search wins unless it is empty, in which case
        ' backPage is used. The request value must not be null, because Equals is called on it.
        setReplace_Value("%backPage_search%", IIf(Me("backPage_search").Equals(""), Me("backPage"), Me("backPage_search")))

    End Sub

    Protected Sub setRedirect()
        Dim mode As String = Me("mode")
        clsLog.Debug("mode : " & mode)
        Dim _hcoS As String = ""
        Dim _hcoE As String = ""
        Dim _logoOut As String = ""
        Dim _toplogo As String = ""

        ' In "list" mode, the %HCO_S%/%HCO_E% tokens wrap part of the template in an HTML comment,
        ' the logout link becomes a window.close link, and the logo is not clickable. Otherwise
        ' the logout link goes to Login.aspx and the logo links to the menu. mode must not be
        ' null.
        If mode.Equals("list") Then
            _hcoS = "<!-- "
            _hcoE = " -->"
            _logoOut = "<li><a href=""JavaScript:window.close();""><span class=""icon-logout""></span>%Common_Button_Close%</a></li>"
            _toplogo = "<img src=""../images/logo.png"" alt=""logo"" width=""200"">"
        Else
            _logoOut = "<li><a href=""Login.aspx""><span class=""icon-logout""></span>%Common_Logout%</a></li>"
            _toplogo = "<a href=""MenuOrderSystem.aspx""><img src=""../images/logo.png"" alt=""logo"" width=""200""></a>"
        End If
        setReplace_Value("%HCO_S%", _hcoS)
        setReplace_Value("%HCO_E%", _hcoE)
        setReplace_Value("%LogOutOrClose%", _logoOut)
        setReplace_Value("%TopLogo%", _toplogo)
    End Sub


    ''' <summary>
    ''' 選択されたMSDで製品が存在するかをチェックする。
    ''' </summary>
    ''' <returns></returns>
    Private Function check_Product() As Boolean
        clsLog.Debug("START")
        Dim sRet As Boolean = False

        ' This replaces the shared dbMSD field, so any later code using dbMSD sees this instance
        ' and its last selection.
        dbMSD = New clsMSDTable("", DBConnection)
        Dim dcMSD As New Dictionary(Of String, String)

        Dim bRet As Boolean = False
        Dim msg As New StringBuilder

        ' The splitBrowseData arrays are parallel: element ii of each array belongs to the same
        ' record, stored encrypted and decrypted here. The arrays must be the same length.
        For ii As Long = 0 To splitBrowseData(MSD.sOrgaID).Count - 1
            dcMSD.Clear()
            dcMSD.Add(MSD.sOrgaID, cKey.DecryptString(splitBrowseData(MSD.sOrgaID)(ii)))
            dcMSD.Add(MSD.sSyainNo, cKey.DecryptString(splitBrowseData(MSD.sSyainNo)(ii)))
            dcMSD.Add(MSD.sMeishiNo, cKey.DecryptString(splitBrowseData(MSD.sMeishiNo)(ii)))
            dcMSD.Add(MSD.lKigawari, cKey.DecryptString(splitBrowseData(MSD.lKigawari)(ii)))
            ' The selection is passed to checkProductMSD along with msg. The outcome depends only
            ' on whether msg holds text after the loop, not on the returned value.
            dbMSD.DBSelect(dbMSD.createWhere(dcMSD))

            '製品が存在するかチェック.
            bRet = checkProductMSD(msg, dbMSD)

        Next

        ' Any message redirects to the error page. The back page defaults to Edit_ListMSD.aspx
        ' unless a backPage request value is given, and the edit token goes along as a hidden
        ' value. Response.Redirect with one argument ends the response, so the Return is not
        ' reached on that path.
        If msg.Length > 0 Then
            Dim backPage As String = "Edit_ListMSD.aspx"
            Dim mpHidden As New Dictionary(Of String, String)
            If Me("backPage").ToString.Length > 0 Then backPage = Me("backPage")
            mpHidden.Add("Token", Me.EditToken)
            Response.Redirect(clsWebCommon.SendErrPage(msg.ToString(), backPage, mpHidden))
        Else
            sRet = True
            clsLog.Debug("E N D")
        End If

        Return sRet
    End Function

    ''' <summary>
    ''' おもて面とうら面で選択されたパターンのサイズが一致するかをチェックする。
    ''' </summary>
    Private Sub check_OmoteUraLofSize()
        dbMSD = New clsMSDTable("", DBConnection)
        Dim dbPTM As New clsDataTable(PTM.tableName, Nothing)

        Dim dcMSD As New Dictionary(Of String, String)
        Dim dcTempMSD As Dictionary(Of String, String)
        Dim dcTempPTM As New Dictionary(Of String, String)
        Dim dcPTM As New Dictionary(Of String, String)

        Dim bRet As Boolean = False
        Dim msg As New StringBuilder
        ' Both two-element arrays use slot 0 for the first selected row and slot 1 for the second.
        Dim PatternId() As Long = New Long(1) {}
        Dim PatternName() As String = New String(1) {}
        Dim BusinessAreaX() As Double = New Double(1) {}
        Dim BusinessAreaY() As Double = New Double(1) {}

        ' Patterns are selected once for the login organization before the loop, and
        ' changePatternName reuses that selection for every record.
        dcTempPTM.Clear()
        dcTempPTM.Add(MSD.sOrgaID, Me.dc_loginOGM(OGM.sOrgaID))
        dbPTM.DBSelect(dbPTM.createWhere(dcTempPTM))

        ' The key here has no lKigawari, so a selection can return several rows; a record is
        ' compared only when exactly two rows come back.
        For ii As Integer = 0 To splitBrowseData(MSD.sOrgaID).Count - 1

            dcMSD.Clear()
            dcMSD.Add(MSD.sOrgaID, cKey.DecryptString(splitBrowseData(MSD.sOrgaID)(ii)))
            dcMSD.Add(MSD.sSyainNo, cKey.DecryptString(splitBrowseData(MSD.sSyainNo)(ii)))
            dcMSD.Add(MSD.sMeishiNo, cKey.DecryptString(splitBrowseData(MSD.sMeishiNo)(ii)))

            dbMSD.DBSelect(dbMSD.createWhere(dcMSD))

            If dbMSD.TableValue.Rows.Count = 2 Then
                PatternId(0) = dbMSD.TableValue.Rows(0)("lPatternID")
                PatternId(1) = dbMSD.TableValue.Rows(1)("lPatternID")
                ' A record is skipped unless both rows have a positive pattern ID.
                If PatternId(0) > 0 And PatternId(1) > 0 Then
                    For i As Integer = 0 To 1
                        dcTempMSD = dbMSD.getRow2dc(dbMSD.TableValue.Rows(i))
                        ' changePatternName fills dcPTM, and the display name is read from dcPTM
                        ' right after, so the name depends on that call. The returned Pattern is
                        ' the file name used in the path below.
                        Dim Pattern As String = changePatternName(CStr(PatternId(i)), dbMSD.TableValue.Rows(i)(MSD.lPrintSide), dbPTM, dcPTM)
                        PatternName(i) = dcPTM(PTM.T)
                        Dim LofPath As String = getBaseDirectory() & "cgi\patternstd\" & Me.dc_loginOGM(OGM.sOrgaID) & "\" & Pattern   'パス名はパターンコードのみ
                        clsLog.Debug("パターン：" & LofPath)
                        ' A missing pattern file leaves the whole method at once. The remaining
                        ' records and the error redirect are then skipped, even if messages were
                        ' already collected.
                        If Not File.Exists(LofPath) Then Exit Sub
                        Dim AutoPS As String = ""
                        ' For pattern type "2", clsAutoPS works out the real pattern from the
                        ' record's data and print side, and the path is rebuilt with that name
                        ' plus ".lof".
                        If dcPTM("lPatternType").Equals("2") Then 'AutoPS パターン
                            Dim A As New clsAutoPS(LofPath)
                            AutoPS = A.GetPatternFromJTF(dcTempMSD, dcTempMSD("lPrintSide"))
                            LofPath = getBaseDirectory() & "cgi\patternstd\" & Me.dc_loginOGM(OGM.sOrgaID) & "\" & AutoPS & ".lof"
                        End If
                        clsLog.Debug(ii + 1 & "件目　" & i & "　パターンファイル：" & LofPath)
                        ' The business-area width and height of side i are read from the .lof file
                        ' into slot i of the two size arrays.
                        clsWebCommon.getLofSize(LofPath, BusinessAreaX(i), BusinessAreaY(i))
                    Next
                    ' A mismatch in either width or height adds a line. For example, 91×55 against
                    ' 55×91 is reported, with the record number ii+1 and both pattern names.
                    If Not BusinessAreaX(0) = BusinessAreaX(1) Or Not BusinessAreaY(0) = BusinessAreaY(1) Then
                        msg.AppendLine(ii + 1 & "件目　おもて面とうら面でサイズの異なるパターンが選択されています。" & PatternName(0) & ":" &
                                       BusinessAreaX(0) & "×" & BusinessAreaY(0) & "　" &
                                       PatternName(1) & ":" & BusinessAreaX(1) & "×" & BusinessAreaY(1))
                    End If
                End If
            End If
        Next

        ' Unlike check_Product, this redirect always goes back to Edit_ListMSD.aspx and passes no
        ' hidden token. When there are no messages, nothing happens.
        If msg.Length > 0 Then
            Response.Redirect(clsWebCommon.SendErrPage(msg.ToString(), "Edit_ListMSD.aspx"))
        Else

        End If

    End Sub
End Class
