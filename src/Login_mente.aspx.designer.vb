Option Strict On
Option Explicit On

Partial Public Class Login_mente
End Class
