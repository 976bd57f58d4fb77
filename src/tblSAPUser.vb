' Names the tblSAPUser table and its columns; nRowNo, sSeikyuCode and sSyainNo use the same
' strings as RRK_EX's members of those names.
Option Strict Off

Public Structure tblSAPUser
    Public Shared ReadOnly tableName As String = "tblSAPUser"
    Public Shared ReadOnly nRowNo As String = "nRowNo"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sCorporateCode As String = "sCorporateCode"
    Public Shared ReadOnly sSeikyuCode As String = "sSeikyuCode"
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    Public Shared ReadOnly sName As String = "sName"
End Structure
