Public Class Export_Calling
    Inherits Export_PageBase

    'Function：ページロード
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Page.DataBind()
    End Sub
End Class
