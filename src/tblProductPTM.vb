' Names the tblProductPTM table and its columns; sProductCode and lPrintSide use the same strings
' as tblProduct.
Option Strict Off

Public Structure tblProductPTM
    Public Shared ReadOnly tableName As String = "tblProductPTM"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sProductCode As String = "sProductCode"
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"
    Public Shared ReadOnly lID As String = "lID"
End Structure
