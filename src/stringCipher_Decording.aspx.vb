' A page whose main step hashes a fixed password with cKey.HashPassword and writes the result to
' the debug log.
Imports System.Web.UI.WebControls

Public Class stringCipher_Decording
    Inherits PageBase


    Public Overrides Sub mainProc()
        Dim d As String = cKey.HashPassword("2__a", "2")
        clsLog.Debug("password : " & d, Nothing)
    End Sub

    Protected Overrides Sub startProc()
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function




End Class
