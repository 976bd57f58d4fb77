''' <summary>
''' Names the tblDratatiaAgency table and its columns as Shared ReadOnly strings: sOrgaID,
''' sShareCode and the numbered sCol1–sCol6, each value equal to its identifier.
''' </summary>
Public Structure tblDratatiaAgency

    Public Shared ReadOnly tablename As String = "tblDratatiaAgency"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sShareCode As String = "sShareCode"
    Public Shared ReadOnly sCol1 As String = "sCol1"
    Public Shared ReadOnly sCol2 As String = "sCol2"
    Public Shared ReadOnly sCol3 As String = "sCol3"
    Public Shared ReadOnly sCol4 As String = "sCol4"
    Public Shared ReadOnly sCol5 As String = "sCol5"
    Public Shared ReadOnly sCol6 As String = "sCol6"

End Structure
