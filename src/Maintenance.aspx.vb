''' <summary>
''' Only serves the Maintenance.html notice template; mainProc does nothing.
''' </summary>
Public Class Maintenance
    Inherits PageBase

    ''' <summary>
    ''' [I/F]唯一の派生元からオーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub startProc()
        HTMLFileName = "Maintenance.html"
    End Sub

    ''' <summary>
    ''' [I/F]唯一の派生元にあるメソッドを実装
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
    End Sub

    ''' <summary>
    ''' [I/F]唯一の派生元からオーバーライド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
