' Names the tblOshirase table and its three columns; it has no sOrgaID column.
Option Strict Off

Public Structure tblOshirase

    Public Shared ReadOnly tableName As String = "tblOshirase"
    Public Shared ReadOnly lID As String = "lID"
    Public Shared ReadOnly lMode As String = "lMode"
    Public Shared ReadOnly sInfo As String = "sInfo"
End Structure
