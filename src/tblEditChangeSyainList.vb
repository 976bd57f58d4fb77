''' <summary>
''' Names the tblEditChangeSyainList table and its columns. The sEdit_ names repeat the OrgaID,
''' SyainNo and MeishiNo stems that RRK_EX uses without a prefix.
''' </summary>
Public Structure tblEditChangeSyainList

    Public Shared ReadOnly tablename As String = "tblEditChangeSyainList"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    Public Shared ReadOnly lNo As String = "lNo"
    Public Shared ReadOnly sEdit_OrgaID As String = "sEdit_OrgaID"
    Public Shared ReadOnly sEdit_SyainNo As String = "sEdit_SyainNo"
    Public Shared ReadOnly sEdit_MeishiNo As String = "sEdit_MeishiNo"
End Structure
