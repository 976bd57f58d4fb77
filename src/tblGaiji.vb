' Names the tblGaiji table and its columns as Shared ReadOnly strings. Unlike most structures
' here, it has no sOrgaID column.
Option Strict Off

Public Structure tblGaiji
    Public Shared ReadOnly tableName As String = "tblGaiji"
    Public Shared ReadOnly lID As String = "lID"
    Public Shared ReadOnly sFontCode As String = "sFontCode"
    Public Shared ReadOnly sYomi As String = "sYomi"
    Public Shared ReadOnly sOyamoji As String = "sOyamoji"
    Public Shared ReadOnly lKakuNum As String = "lKakuNum"
    Public Shared ReadOnly lGaijiType As String = "lGaijiType"
    Public Shared ReadOnly sConvFontCode As String = "sConvFontCode"
End Structure
