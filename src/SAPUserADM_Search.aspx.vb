Imports System.Web

''' <summary>
''' SAPユーザーADM検索画面クラス
''' </summary>
''' <remarks></remarks>
Public Class SAPUserADM_Search

    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Employee-number length limit, read from settings by Length_Set and written into the
    ''' template.
    ''' </summary>
    Protected SYAINNO_LENGTH As Integer

    Protected NAME_MAXLEN As Integer

    ''' <summary>
    ''' Access requires the token: a missing session entry or a mismatch with Me(MV_TOKEN) redirects
    ''' to the Err_003 page. Value_Set runs before Length_Set.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = DtsPageCost.SAPUserADM_Search
        Dim Check As Boolean = False

        If DBsessionData.ContainsKey(MV_TOKEN) Then
            Check = DBsessionData.Item(MV_TOKEN).Equals(Me(MV_TOKEN))
        End If
        If Check Then
        Else
            Response.Redirect(clsWebCommon.SendErrPage(DtsMsg.Err_003))
        End If

        Value_Set()

        Length_Set()

    End Sub

    ''' <summary>
    ''' 可変部の設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Value_Set()
        Dim SeikyuCode As String = ""
        Dim SeikyuName As String = ""
        Dim SyainNo As String = ""
        Dim NameSei As String = ""
        Dim NameMei As String = ""

        SeikyuCode = Me(tblSAPUser.sSeikyuCode)
        SyainNo = Me(tblSAPUser.sSyainNo)
        NameSei = Me(ADM.sNameSei)
        NameMei = Me(ADM.sNameMei)

        clsLog.info("sSeikyuCode:" & SeikyuCode)

        ' Looks up the tblSeikyu row by the login organization id and the incoming code to find
        ' the name to display. If no row is found, Response.Redirect(url) ends the response, so
        ' the replacements below are not reached.
        Dim dbSeikyu As clsDataTable = New clsDataTable(tblSeikyu.tableName)
        Dim dicSeikyuWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim dicSeikyuValue As Dictionary(Of String, String) = New Dictionary(Of String, String)

        '検索条件はOrgaID、SeikyuCode
        dicSeikyuWhere.Add(tblSeikyu.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        dicSeikyuWhere.Add(tblSeikyu.sSeikyuCode, SeikyuCode)

        dbSeikyu.DBSelect(dbSeikyu.createWhere(dicSeikyuWhere))
        dicSeikyuValue = dbSeikyu.getRow2dc()

        If dicSeikyuValue.Count > 0 Then
            '取得した値を取得
            SeikyuName = dicSeikyuValue.Item((tblSeikyu.sSeikyuName))
        Else
            clsLog.info("検索件数が0 : sSeikyuCode=" & SeikyuCode)

            Response.Redirect(clsWebCommon.SendErrPage(DtsMsg.Err_003))
        End If

        ' Incoming search values are HTML-encoded before being put into the template.
        setReplace_Value(DtsPageCost.MV_SEIKYUCODE & MV_VALUE, HttpUtility.HtmlEncode(SeikyuCode))
        setReplace_Value(DtsPageCost.MV_SEIKYUNAME & MV_VALUE, HttpUtility.HtmlEncode(SeikyuName))
        setReplace_Value(tblSAPUser.sSyainNo & MV_VALUE, HttpUtility.HtmlEncode(SyainNo))
        setReplace_Value(ADM.sNameSei & MV_VALUE, HttpUtility.HtmlEncode(NameSei))
        setReplace_Value(ADM.sNameMei & MV_VALUE, HttpUtility.HtmlEncode(NameMei))
        setReplace_Value(MV_ORGAIDVALUE, _dc_loginADM(OGM.sOrgaID))
        setReplace_Value(tblSAPUser.sSyainNo & "login" & MV_VALUE, HttpUtility.HtmlEncode(Me(tblSAPUser.sSyainNo & "login")))
        setReplace_Value(MV_TOKEN, HttpUtility.HtmlEncode(Me(MV_TOKEN)))
        ' The index placeholder is filled from the "i" value, not from MV_INDEX.
        setReplace_Value(MV_INDEX, HttpUtility.HtmlEncode(Me("i")))
    End Sub

    ''' <summary>
    ''' 文字数制限セット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Length_Set()
        ' Integer.Parse throws if the setting is missing or non-numeric, so both settings must
        ' hold whole numbers.
        SYAINNO_LENGTH = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH))
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)

        NAME_MAXLEN = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        setReplace_Value("%NAME_MAXLEN%", NAME_MAXLEN)
    End Sub

End Class
