' Names the tblPriceTable table and its columns. sProductCode matches tblProduct's string, and
' lPrice matches RRK_EX's and tblHaiso's.
Option Strict Off

Public Structure tblPriceTable
    Public Shared ReadOnly tableName As String = "tblPriceTable"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sProductCode As String = "sProductCode"
    Public Shared ReadOnly lHakoNum As String = "lHakoNum"
    Public Shared ReadOnly lPrice As String = "lPrice"
End Structure
