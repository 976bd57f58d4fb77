' Fills the SAP user search page's placeholders with the organization ID, a fixed back link, an
' empty EDI key and the search fields echoed from the request; each request value is HTML-encoded.
' Only a login whose organization ID is "0" may use the page, and any other login is redirected to
' an error page.
Imports System.Web

Public Class SAPUser_Search
    Inherits MasterSearch_pageBase

    Public Overrides Sub mainProc()

        '値取得
        'ログインIDチェック
        Dim LogINID As String = _dc_loginADM(ADM.sOrgaID)
        '本番・開発の切り分け
        CheckProductionSide(LogINID, Response)

        '検索画面のHTMLファイル名をセット
        HTMLFileName = "SAPUser_Search.html"

        setOrgaID()
        setBackURLPage()
        setEDI()

        Call setValue()

    End Sub


    Protected Sub setOrgaID()
        Dim OrgaID As String = ""
        ' Only the "0" login reads the organization from the request; for any other login
        ' Response.Redirect ends the request, so the lines below don't run.
        If dc_loginADM(ADM.sOrgaID).Equals("0") Then
            OrgaID = Me(ADM.sOrgaID)
        Else
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err002%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If

        clsLog.Debug(ADM.sOrgaID & OrgaID, Nothing)

        setReplace_Value("%ORGAIDVALUE%", HttpUtility.HtmlEncode(OrgaID))

    End Sub

    Protected Sub setBackURLPage()
        ' The back link is fixed and carries md=8 to the organization selection page.
        Dim BackURLPage As String = "SelectOrga.aspx" & "?md=8"
        setReplace_Value("%BACK_URL%", BackURLPage)
    End Sub

    Protected Sub setEDI()
        setReplace_Value("%KEYEDIORGAID%", "")
    End Sub

    Protected Sub setValue()
        Call setReplace_Value("%CorporateCode_Value%", HttpUtility.HtmlEncode(Me(tblSAPUser.sCorporateCode)))
        Call setReplace_Value("%SyainNo_Value%", HttpUtility.HtmlEncode(Me(tblSAPUser.sSyainNo)))
        Call setReplace_Value("%Name_Value%", HttpUtility.HtmlEncode(Me(tblSAPUser.sName)))
    End Sub

End Class
