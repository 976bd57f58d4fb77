''' <summary>
''' Runs the base login start-up, then renders Login_mente.html instead.
''' </summary>
Public Class Login_mente
    Inherits Login

    Protected Overrides Sub startProc()
        MyBase.startProc()
        HTMLFileName = "Login_mente.html"
    End Sub

End Class
