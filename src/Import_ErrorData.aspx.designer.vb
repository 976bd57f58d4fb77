Option Strict On
Option Explicit On


Partial Public Class Import_ErrorData
End Class
