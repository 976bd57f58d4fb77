' Names the tblProduct table and its columns as Shared ReadOnly strings, and defines the numeric
' values used for lHaisoType.
Option Strict Off

Public Structure tblProduct
    Public Shared ReadOnly tableName As String = "tblProduct"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sProductCode As String = "sProductCode"
    Public Shared ReadOnly sName As String = "sName"
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"
    Public Shared ReadOnly lTanka As String = "lTanka"
    Public Shared ReadOnly lOColor As String = "lOColor"
    Public Shared ReadOnly lUColor As String = "lUColor"
    Public Shared ReadOnly lOLanguage As String = "lOLanguage"
    Public Shared ReadOnly lULanguage As String = "lULanguage"
    Public Shared ReadOnly lHaisoType As String = "lHaisoType"

    ''' <summary>
    ''' Values stored in lHaisoType; the same numbers index the tab-separated HaisoTypeStr labels.
    ''' </summary>
    Public Enum HaisoType As Long
        ''' <summary>
        ''' Numbering starts at 0 with no gaps, so a value can be used directly as a zero-based
        ''' position. Inserting a member in the middle would shift every later number and change the
        ''' meaning of values already stored.
        ''' </summary>
        Normal = 0
        Urgent1 = 1
        Urgent2 = 2
    End Enum
End Structure
