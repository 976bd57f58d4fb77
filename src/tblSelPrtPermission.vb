''' <summary>
''' Names the tblSelPrtPermission table and its columns. The field is spelled tablename, which VB
''' callers may also write as tableName.
''' </summary>
Public Structure tblSelPrtPermission

    Public Shared ReadOnly tablename As String = "tblSelPrtPermission"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sPartsID As String = "sPartsID"
    Public Shared ReadOnly sKyotenCode As String = "sKyotenCode"
    Public Shared ReadOnly sFile As String = "sFile"

End Structure
