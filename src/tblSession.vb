' Names the tblSession table and its four columns. LastDate, like delFlg in RRK_EX, starts without
' the lowercase letter most names begin with.
Option Strict Off

Public Structure tblSession
    Public Shared ReadOnly tableName As String = "tblSession"
    Public Shared ReadOnly sSessionID As String = "sSessionID"
    Public Shared ReadOnly sKey As String = "sKey"
    Public Shared ReadOnly sValue As String = "sValue"
    Public Shared ReadOnly LastDate As String = "LastDate"
End Structure
