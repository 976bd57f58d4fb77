Imports System.Web
Imports System.Web.HttpUtility
Imports System.Web.UI
Imports Ionic

Public Class Edit_LaunchGaiji
    Inherits Master_PageBase
    ''' <summary>
    ''' The only step is choosing the HTML template that this page renders.
    ''' </summary>
    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Edit_LaunchGaiji.html"


    End Sub

    ''' <summary>
    ''' An empty string is returned because this page has no back action.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
