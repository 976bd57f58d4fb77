Imports System.Runtime.InteropServices

''' <summary>
''' Settings of DllAuto_u.dll, the library that runs DllAutoMain4 in mdPrint.
''' </summary>
Public Class clsDllAuto
    <DllImportAttribute("DllAuto_u.dll")>
    Public Shared Sub SetTableVersion(ByVal version As Long)
    End Sub

    <DllImportAttribute("DllAuto_u.dll")>
    Public Shared Sub SetPrinterPreviewMode(ByVal mode As Long)
    End Sub
End Class
