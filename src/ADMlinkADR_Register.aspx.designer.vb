Option Strict On
Option Explicit On


Partial Public Class ADMlinkADR_Register
End Class
