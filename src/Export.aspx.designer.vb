Option Strict On
Option Explicit On


Partial Public Class Export
End Class
