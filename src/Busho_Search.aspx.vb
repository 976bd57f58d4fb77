''' <summary>
''' Renders the department search page from an HTML template. mainProc compares the posted Token
''' with the one stored in the session data and redirects to the common error page on a mismatch.
''' Only after that does Value_Set fill the template's placeholders from the request. Each value is
''' HTML-encoded before it is substituted.
''' </summary>
Public Class Busho_Search
    Inherits MasterSearch_pageBase

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected SYAINNO_LENGTH As Integer
    Protected NAME_MAXLEN As Integer
    Protected EMAIL_LENGTH As Integer

    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Busho_Search.html"


        ' A missing session token counts as a mismatch. Only an exact match between the stored
        ' token and the posted one lets the page render.
        Dim matchTOKEN As Boolean = False
        If DBsessionData.ContainsKey("Token") Then
            '二重実行チェック
            matchTOKEN = DBsessionData.Item("Token").Equals(Me.Item("Token"))
        End If

        If matchTOKEN Then
            'OK
        Else
            'ERR
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "", Nothing, Nothing, "", ""))
        End If


        ' This line runs only after a match, because a single-argument Response.Redirect ends the
        ' response.
        Value_Set()
    End Sub

    Private Sub Value_Set()

        ' HtmlEncode turns markup characters in the posted text into entities, so "a<b" is written
        ' into the template as "a&lt;b".
        Dim sID As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sID))
        Dim sOmoteData1 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData1))
        Dim sOmoteData2 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData2))
        Dim sOmoteData3 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData3))
        Dim sOmoteData4 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData4))

        Dim sUraData1 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData1))
        Dim sUraData2 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData2))
        Dim sUraData3 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData3))
        Dim sUraData4 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData4))

        ' Each placeholder gets the encoded value of the request field with the same name.
        Me.setReplace_Value("%sID_VALUE%", sID)
        Me.setReplace_Value("%sOmoteData1_VALUE%", sOmoteData1)
        Me.setReplace_Value("%sOmoteData2_VALUE%", sOmoteData2)
        Me.setReplace_Value("%sOmoteData3_VALUE%", sOmoteData3)
        Me.setReplace_Value("%sOmoteData4_VALUE%", sOmoteData4)

        Me.setReplace_Value("%sUraData1_VALUE%", sUraData1)
        Me.setReplace_Value("%sUraData2_VALUE%", sUraData2)
        Me.setReplace_Value("%sUraData3_VALUE%", sUraData3)
        Me.setReplace_Value("%sUraData4_VALUE%", sUraData4)

        ' The token is written back into the page so that the next post can pass the check in
        ' mainProc again.
        Me.setReplace_Value("%TOKEN%", System.Web.HttpUtility.HtmlEncode(Me.Item("Token")))
        Me.setReplace_Value("%MODE%", System.Web.HttpUtility.HtmlEncode(Me.Item("Mode")))
        ' The key company comes from the operator's login data, not from the request.
        Me.setReplace_Value("%KEYEDIORGAID%", dc_loginOGM.Item(OGM.sOrgaID))
    End Sub
End Class
