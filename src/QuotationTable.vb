''' <summary>
''' Gives the "QuotationTable" table name and its column names as shared read-only strings equal to
''' their field names.
''' </summary>
Public Structure QuotationTable
    Public Shared ReadOnly tableName As String = "QuotationTable"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly lID As String = "lID"
    Public Shared ReadOnly iSide As String = "iSide"
    Public Shared ReadOnly lSort As String = "lSort"
    ''' <summary>
    ''' This table uses "lID" and "lParentID", while KyotenMasterTable uses "sID" and "sParentID",
    ''' so code shared by the two tables cannot reuse one set of strings.
    ''' </summary>
    Public Shared ReadOnly lParentID As String = "lParentID"
    Public Shared ReadOnly lLevel As String = "lLevel"
    Public Shared ReadOnly sType As String = "sType"
    Public Shared ReadOnly sDisplay As String = "sDisplay"
    Public Shared ReadOnly sText As String = "sText"
    Public Shared ReadOnly sTextA As String = "sTextA"
    Public Shared ReadOnly sPatternID As String = "sPatternID"
    Public Shared ReadOnly sLogoFileAdd As String = "sLogoFileAdd"
    Public Shared ReadOnly sULogoFileAdd As String = "sULogoFileAdd"
End Structure
