Imports System.Web.HttpUtility

Public Class Gaiji
    Inherits Master_PageBase
    ''' <summary>
    ''' The page only names the template to render.
    ''' </summary>
    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Gaiji.html"

    End Sub

    ''' <summary>
    ''' An empty string means there is no back action.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
