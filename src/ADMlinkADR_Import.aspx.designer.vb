Option Strict On
Option Explicit On


Partial Public Class ADMlinkADR_Import
End Class
