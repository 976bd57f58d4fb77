Imports System.Web.SessionState

Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' The inner exception is logged; when it is Nothing, the error itself is logged, and the
        ' redirect still runs.
        Dim objErr As Exception = Server.GetLastError().InnerException
        If IsNothing(objErr) Then objErr = Server.GetLastError()
        If Not IsNothing(objErr) Then clsLog.Err(objErr.Message, objErr)
        Response.Redirect("~/cgi/" & clsWebCommon.SendErrPage("システムエラー", "", Nothing, Nothing, "", ""))
    End Sub
    Sub Application_PreSendRequestHeaders()
        ' レスポンスヘッダの削除(セキュリティのため)
        Response.Headers.Remove("Server")
    End Sub

End Class
