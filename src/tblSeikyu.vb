' Names the tblSeikyu table and its columns; sSeikyuCode and sSeikyuName match RRK_EX's strings
' exactly.
Option Strict Off

Public Structure tblSeikyu
    Public Shared ReadOnly tableName As String = "tblSeikyu"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sSeikyuCode As String = "sSeikyuCode"
    Public Shared ReadOnly sSeikyuName As String = "sSeikyuName"
    Public Shared ReadOnly lSort As String = "lSort"
End Structure
