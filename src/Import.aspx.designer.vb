Option Strict On
Option Explicit On


Partial Public Class Import
End Class
