''' <summary>
''' Names the tblPaymentMaster table and its three columns as Shared ReadOnly strings.
''' </summary>
Public Structure tblPaymentMaster

    Public Shared ReadOnly tablename As String = "tblPaymentMaster"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sID As String = "sID"
    Public Shared ReadOnly sPaymentNumber As String = "sPaymentNumber"

End Structure
