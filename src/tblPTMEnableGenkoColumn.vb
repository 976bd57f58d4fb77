''' <summary>
''' Names the tblPTMEnableGenkoColumn table and its four columns; lID and lType use the same strings
''' found in other structures here.
''' </summary>
Public Structure tblPTMEnableGenkoColumn

    Public Shared ReadOnly tablename As String = "tblPTMEnableGenkoColumn"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly lID As String = "lID"
    Public Shared ReadOnly sColumn As String = "sColumn"
    Public Shared ReadOnly lType As String = "lType"

End Structure
