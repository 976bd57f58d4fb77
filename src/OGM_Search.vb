''' <summary>
''' Renders the search page by putting the HTML-encoded organisation ID and name from Me.Item into
''' its template, after a check on the logged-in administrator's organisation ID.
''' </summary>
Public Class OGM_Search
    Inherits BizCardWEB.MasterSearch_pageBase

    Protected OGMID As String = String.Empty
    Protected OGMName As String = String.Empty

    Public Overrides Sub mainProc()
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Response)

        Me.HTMLFileName = "OGM_Search.html"

        ' Values are HTML-encoded because they are inserted straight into the HTML template.
        OGMID = System.Web.HttpUtility.HtmlEncode(Me.Item(OGM.sOrgaID))
        OGMName = System.Web.HttpUtility.HtmlEncode(Me.Item(OGM.sName))

        ' These placeholder tokens must match the ones written in OGM_Search.html.
        Me.setReplace_Value("%COMPANYIDVALUE%", OGMID)
        Me.setReplace_Value("%COMPANYNAMEVALUE%", OGMName)

    End Sub
End Class
