' Names the tblOGMAuthoIP table and its five columns as Shared ReadOnly strings, each equal to its
' identifier.
Option Strict Off

Public Structure tblOGMAuthoIP
    Public Shared ReadOnly tableName As String = "tblOGMAuthoIP"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly lNo As String = "lNo"
    Public Shared ReadOnly iType As String = "iType"
    Public Shared ReadOnly sFor As String = "sFor"
    Public Shared ReadOnly sTo As String = "sTo"
End Structure
