' Holds platform-invoke declarations for native printing and conversion libraries, plus an enum of
' encoding codes. The quarinor.dll entries take paths, a device-context handle and layout numbers.
' The DllAuto entries come in pairs: one is bound to dllauto.dll under an _SJIS name, and one to
' DllAuto_u.dll under the export's own name. Callers choose the library by which VB name they
' call. Strings marked VBByRefStr can be rewritten by the native code, while ByVal strings only
' flow inward.
Imports System.Runtime.InteropServices

Module mdPrint
    ''' <summary>
    ''' Each preview code is its base code plus 10, so Preview_shift_jis is 11, which is shift_jis 1
    ''' plus 10.
    ''' </summary>
    Public Enum utf_fontType
        shift_jis = 1
        utf_8 = 2
        Preview_shift_jis = 11
        Preview_utf_8 = 12
    End Enum

    Private Const C_PRINTINFO_FILE As String = "PrintInfo.dat"

    ''' <summary>
    ''' VBByRefStr passes each string by reference as an ANSI buffer, so the native side can
    ''' overwrite it and the new text is copied back into the VB string. With ExactSpelling the
    ''' export must be named exactly QuarinorAuto2, and no A or W suffix is tried.
    ''' </summary>
    <DllImportAttribute("quarinor.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function QuarinorAuto2(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef txtfile As String, ByVal iType As Integer, ByVal pHDC As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pHomePath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pFtbl As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef epsname As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef UserSetTitle As String, ByVal iPrinter As Integer) As Integer
    End Function

    ''' <summary>
    ''' Shares the pszDefHeader, pszTmbPath, pszUtf, pszPitch, pszLog and pszJidori parameters with
    ''' the AutoSetFilePath pair, and adds pszMenPath and pszWorkPath. All eight are passed by
    ''' reference.
    ''' </summary>
    <DllImportAttribute("quarinor.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function QuarinorSetFilePath(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszMenPath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszTmbPath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszWorkPath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszDefHeader As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszUtf As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszPitch As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszLog As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszJidori As String) As Integer
    End Function

    <DllImportAttribute("quarinor.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Sub SetPaperStretch(ByVal ox As Double, ByVal oy As Double, ByVal ux As Double, ByVal uy As Double)
    End Sub

    ''' <summary>
    ''' Takes the same four Double parameters as SetPaperStretch, but this export returns a value.
    ''' </summary>
    <DllImportAttribute("quarinor.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function SetRyomenOffset(ByVal ox As Double, ByVal oy As Double, ByVal ux As Double, ByVal uy As Double) As Long
    End Function

    <DllImportAttribute("quarinor.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Sub SetTableVersionQuarinor(ByVal version As Long)
    End Sub

    ''' <summary>
    ''' Takes one file name by reference, so the library may replace the text in the caller's
    ''' variable.
    ''' </summary>
    <DllImportAttribute("foropentype.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function doChange(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef utf_filename As String) As Long
    End Function

    ''' <summary>
    ''' EntryPoint binds the VB name gUtfFileToPdf to the export UtfFileToPdf. hDC is passed as a
    ''' 32-bit Integer.
    ''' </summary>
    <DllImportAttribute("UtfToPdf.DLL", EntryPoint:="UtfFileToPdf", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function gUtfFileToPdf(ByVal hDC As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef sOutFile As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef sUtfFile As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef sFontTbl As String, ByVal nRes As Integer) As Integer
    End Function

    ''' <summary>
    ''' The _SJIS suffix exists only in VB. EntryPoint calls AutoSetFilePath inside DllAuto.dll,
    ''' which keeps it apart from the DllAuto_u.dll function of the same export name declared below.
    ''' </summary>
    <DllImportAttribute("DllAuto.dll", EntryPoint:="AutoSetFilePath", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function AutoSetFilePath_SJIS(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszDefHeader As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszTmbPath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszUtf As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszPitch As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszLog As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszJidori As String) As Integer
    End Function

    ''' <summary>
    ''' A Declare without an Ansi, Unicode or Auto modifier marshals strings as ANSI. Alias binds
    ''' this name to DllAutoMain4 in dllauto.dll.
    ''' </summary>
    Declare Function DllAutoMain4_SJIS Lib "dllauto.dll" Alias "DllAutoMain4" (ByVal deffile As String, ByVal txtfile As String, ByVal pstr As String, ByVal iType As Integer,
                                                                 ByVal pHDC As Integer, ByVal pHomePath As String, ByVal pFtbl As String) As Integer
    ''' <summary>
    ''' No CharSet is given, so strings use the DllImport default. Because they are passed ByVal,
    ''' nothing the native side writes is copied back.
    ''' </summary>
    <DllImportAttribute("DllAuto_u.dll")>
    Public Function AutoSetFilePath(ByVal pszDefHeader As String, ByVal pszTmbPath As String, ByVal pszUtf As String, ByVal pszPitch As String, ByVal pszLog As String, ByVal pszJidori As String) As Integer
    End Function

    <DllImportAttribute("DllAuto_u.dll")>
    Public Function DllAutoMain4(ByVal deffile As String, ByVal txtfile As String, ByVal pstr As String, ByVal iType As Integer, ByVal pHDC As Integer, ByVal pHomePath As String, ByVal pFtbl As String) As Integer
    End Function

End Module
