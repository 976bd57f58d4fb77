Imports BizCardWEB.clsLog
''' <summary>
''' Fills the Seikyu_Search.html template for the Seikyu master search page. mainProc checks the
''' production side against the login organization ID, then replaces placeholders in this order: the
''' organization ID, taken from the request only when the logged-in ID is "0" and otherwise sending
''' the user to an error page; a back link to SelectOrga.aspx with md=4; an empty EDI key; and the
''' HTML-encoded code and name search values from the request.
''' </summary>
Public Class Seikyu_Search
    Inherits MasterSearch_pageBase

#Region "初期処理"
    ''' <summary>
    ''' メイン処理
    ''' </summary>
    Public Overrides Sub mainProc()
        CheckProductionSide(dc_loginADM(ADM.sOrgaID), Response)

        Me.HTMLFileName = "Seikyu_Search.html"

        replace_seikyuColumn()

        setOrgaID()

        setBackURLPage()

        setEDI()

        setValue()

    End Sub

    Protected Sub setOrgaID()
        Dim sOrgaID As String = ""
        If dc_loginADM(ADM.sOrgaID).Equals("0") Then
            sOrgaID = Me(ADM.sOrgaID)
        Else
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err002%"))
        End If
        Debug(ADM.sOrgaID & sOrgaID)
        setReplace_Value("%ORGAIDVALUE%", System.Web.HttpUtility.HtmlEncode(sOrgaID))
    End Sub

    Protected Sub setBackURLPage()
        Dim backURLPage As String
        backURLPage = "SelectOrga.aspx?md=4"
        setReplace_Value("%BACK_URL%", backURLPage)
    End Sub

    Protected Sub setEDI()

        setReplace_Value("%KEYEDIORGAID%", "")
    End Sub

    Protected Sub setValue()
        setReplace_Value("%SEIKYUCODEVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblSeikyu.sSeikyuCode)))
        setReplace_Value("%SEIKYUNAMEVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblSeikyu.sSeikyuName)))
    End Sub
#End Region

End Class
