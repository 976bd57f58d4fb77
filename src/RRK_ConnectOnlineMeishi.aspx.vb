' Loads one order row by the requested row number and fills the placeholders of an HTML template
' with its fields, configured connection values, preview image URLs and a tag-wrapped data string.
' mainProc checks the row number, then calls setRRK to load dcRRK, then setValue to write the
' placeholders. setValue and gPBPlusGNKDataMake both read dcRRK, so they depend on setRRK having
' run first. A missing row number, or a row outside the login organization's scope, redirects to
' an error page.
Imports System.Web

Public Class RRK_ConnectOnlineMeishi
    Inherits Master_PageBase

    Protected dbRRK As clsDataTable
    ''' <summary>
    ''' Holds the single order row loaded by setRRK as column name to value. Every placeholder and
    ''' the data string are read from it.
    ''' </summary>
    Protected dcRRK As Dictionary(Of String, String)
    Protected dcOGM As Dictionary(Of String, String)

    Protected monoRubiFlg As Boolean = False

    Public Overrides Sub mainProc()
        HTMLFileName = "RRK_ConnectOnlineMeishi.html"
        ' An empty row number goes to the error page before any database access.
        If Me(RRK_EX.nRowNo).Equals("") = True Then
            clsLog.Debug("注文番号が未指定", Nothing)
            Response.Redirect(clsWebCommon.SendErrPage("%RRK_View_str_Msg001%", "", Nothing, Nothing, Me("windowStatus"), "")) '注文情報が存在しません。
            Exit Sub
        End If
        Call setRRK()

        Call setValue()
    End Sub

    Protected Sub setRRK()
        dbRRK = New clsDataTable(RRK_EX.tableName, DBConnection)

        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(RRK_EX.nRowNo, Me(RRK_EX.nRowNo))

        ' A login organization ID of "0" may open any organization's order. Any other login is
        ' limited to its own rows, so another organization's row counts as zero and is rejected.
        If dc_loginOGM(OGM.sOrgaID).Equals("0") = False Then
            dcWhere.Add(RRK_EX.sOrgaID, dc_loginOGM(OGM.sOrgaID))
        End If
        ' The row is counted first, so a missing or out-of-scope row is reported as an error
        ' before any field is read.
        If dbRRK.DBSelectCount(dbRRK.createWhere(dcWhere, False, True, True, False), True) < 1 Then
            Dim MsgCode As String = "%RRK_Msg_Err001%"
            setMSG(MsgCode)
            clsLog.Debug(MsgCode, Nothing)
            Response.Redirect(clsWebCommon.SendErrPage(MsgCode, "", Nothing, Nothing, Me("windowStatus"), ""))
            Exit Sub
        End If
        dbRRK.DBSelect(dbRRK.createWhere(dcWhere, False, True, True, False), "", "", Nothing, 0, True)
        dcRRK = dbRRK.getRow2dc(Nothing)
    End Sub

    Protected Sub setValue()
        '★ユーザー登録処理セット
        Dim sOrgaIDA = clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnectOrgaID)
        ' The configured organization ID may contain the %sOrgaID% token, which is replaced by the
        ' order's organization ID. For example, config "ABC%sOrgaID%" with organization "12" gives
        ' "ABC12".
        setReplace_Value("%sOrgaID%", sOrgaIDA.Replace("%sOrgaID%", dcRRK(RRK_EX.sOrgaID))) 'PBPlusCONNECT取得の団体ID
        setReplace_Value("%sOrgaPass%", clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnectOrgaPass))
        setReplace_Value("%sOrderNo%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sOrderNo))) '注文番号
        setReplace_Value("%sOrderDate%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.dMoskmDate))) '注文日付
        setReplace_Value("%sSyainNo%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sSyainNo))) '社員番号
        setReplace_Value("%sSyainName%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sOwn_NameSei) & dcRRK(RRK_EX.sOwn_NameMei))) '氏名
        setReplace_Value("%sOrgaName%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sOrgaName))) '会社名
        setReplace_Value("%sCompetence%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.iOwn_Competence))) '権限
        ' Integer.Parse throws if the stored competence is empty or not numeric.
        setReplace_Value("%sCompetenceName%", clsCommon.getCompName(Integer.Parse(clsCommon.DBNull2String(dcRRK(RRK_EX.iOwn_Competence))))) '権限名
        setReplace_Value("%sItemID%", "1") '機能
        setReplace_Value("%sItemName%", "名刺") '機能名
        setReplace_Value("%sOmotePatternID%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.lPatternID))) 'パターンID
        setReplace_Value("%sOmotePatternName%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sPatternName))) 'パターン名
        setReplace_Value("%sUraPatternID%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.ura_lPatternID))) 'パターンID
        setReplace_Value("%sUraPatternName%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.ura_sPatternName))) 'パターン名
        '表があればプレビューのURLの生成
        Dim PreUrl As String = clsSettingXML._dcXMLValue(ConfigKeys.SiteURL) &
                               "Online/" &
                               Format(CDate(dcRRK(RRK_EX.dMoskmDate)), "yyyyMM") & "/" &
                               dcRRK(RRK_EX.nRowNo) & "/" &
                               dcRRK(RRK_EX.sGUID)
        ' The preview base is SiteURL + "Online/" + the order month as yyyyMM + "/" + row number +
        ' "/" + GUID. For row 15 the front image is ".../Online/yyyyMM/15/<GUID>_0_pr.jpg" and the
        ' back image ends in "_1_pr.jpg".
        Dim OMOTEPreUrl As String = PreUrl & "_0_pr.jpg"
        Dim URAPreUrl As String = PreUrl & "_1_pr.jpg"
        ' When lPAPR_MODE is "0" the back preview URL is left blank. The front URL is always set.
        If dcRRK(RRK_EX.lPAPR_MODE).Equals("0") Then
            URAPreUrl = ""
        End If
        setReplace_Value("%sOmotePreviewURL%", OMOTEPreUrl)
        setReplace_Value("%sUraPreviewURL%", URAPreUrl)
        setReplace_Value("%sDataNo%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sMeishiNo))) 'データNo
        ' The data string contains angle-bracket tags and unescaped values, so the whole string is
        ' HTML-encoded here.
        setReplace_Value("%sData%", HttpUtility.HtmlEncode(gPBPlusGNKDataMake())) 'データ
        setReplace_Value("%ACTION%", clsSettingXML._dcXMLValue(ConfigKeys.PBPlusConnectURL)) '送信用URL（問合せ）
    End Sub


    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

    '文言の作成
    Public Function gPBPlusGNKDataMake() As String
        Dim r As String = ""
        ' The mapping file is cgi\PBPlusData.txt, resolved from the folder one level above the
        ' current request.
        Dim sDataPath As String = HttpContext.Current.Server.MapPath("../") + "cgi\PBPlusData.txt"
        clsLog.Debug("PBPlusData:" & sDataPath, Nothing)
        Dim lstInput As New List(Of String)
        ' The file is split on CRLF. Each line is expected as "tag,column".
        lstInput.AddRange(Split(clsCommon.OpenFile_getString(sDataPath, IO.FileShare.ReadWrite, Nothing, True), vbCrLf))
        Dim sInput As String
        For i = 0 To lstInput.Count - 1
            sInput = lstInput(i)
            clsLog.Debug("sInput:" & sInput, Nothing)
            Dim arrText() As String = Split(sInput, ",")
            ' Blank lines and lines whose comma count is not exactly one are skipped.
            If arrText.Count = 2 Then
                Dim s1 As String = "<" & arrText(0) & ">"
                Dim s2 As String = "</" & arrText(0) & ">"
                ' Column names not in dcRRK are skipped without error. For example,
                ' "Name,sOrgaName" with value X appends "<Name>X</Name>".
                If dcRRK.ContainsKey(arrText(1)) Then
                    r = r & s1 & dcRRK(arrText(1)) & s2
                End If
            End If
        Next
        clsLog.Debug("Data:" & r, Nothing)
        Return r
    End Function

End Class
