Option Strict On
Option Explicit On
Option Infer Off

Public Class Edit_SearchGaiji
    Inherits MasterSearch_pageBase

#Region " public overrides "

    Public Overrides Sub mainProc()

        ' An empty windowmode selects the full-page template. Any other value selects the window
        ' template.
        If Me("windowmode").Equals("") Then
            HTMLFileName = "Edit_SearchGaiji.html"
        Else
            HTMLFileName = "Edit_SearchGaiji_window.html"
        End If

        ' An empty way is sent to the error page.
        If Me("way").Equals("") Then
            Me.Page.Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "", Nothing, Nothing, "", ""))
        End If

        Dim tmpString As String() = {"", "", ""}
        ' A non-empty but unknown way checks the yomi option, just as "yomi" does. Exactly one
        ' option is always checked.
        Select Case Me("way")
            Case "yomi"
                tmpString(0) = "checked"
            Case "kaku"
                tmpString(1) = "checked"
            Case "oyamoji"
                tmpString(2) = "checked"
            Case Else
                tmpString(0) = "checked"
        End Select
        setReplace_Value("%way_yomi%", tmpString(0))
        setReplace_Value("%YOMI%", System.Web.HttpUtility.HtmlEncode(Me("yomi")))
        setReplace_Value("%way_kaku%", tmpString(1))
        setReplace_Value("%KAKUFROM%", System.Web.HttpUtility.HtmlEncode(Me("kakufrom")))
        setReplace_Value("%KAKUTO%", System.Web.HttpUtility.HtmlEncode(Me("kakuto")))
        setReplace_Value("%way_oyamoji%", tmpString(2))
        setReplace_Value("%OYAMOJI%", System.Web.HttpUtility.HtmlEncode(Me("oyamoji")))

        setReplace_Value("%GAIJINO%", System.Web.HttpUtility.HtmlEncode(Me("GaijiNo")))

    End Sub

#End Region

End Class
