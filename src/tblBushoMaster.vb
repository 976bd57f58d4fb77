''' <summary>
''' Names the tblBushoMaster table and its columns: two five-slot groups, sOmoteData1–5 and
''' sUraData1–5, plus update columns. The table-name field is spelled tablename. Because VB binds
''' identifiers case-insensitively, tblBushoMaster.tableName also compiles and returns the same
''' string.
''' </summary>
Public Structure tblBushoMaster

    Public Shared ReadOnly tablename As String = "tblBushoMaster"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sID As String = "sID"
    Public Shared ReadOnly sOmoteData1 As String = "sOmoteData1"
    Public Shared ReadOnly sOmoteData2 As String = "sOmoteData2"
    Public Shared ReadOnly sOmoteData3 As String = "sOmoteData3"
    Public Shared ReadOnly sOmoteData4 As String = "sOmoteData4"
    Public Shared ReadOnly sOmoteData5 As String = "sOmoteData5"
    Public Shared ReadOnly sUraData1 As String = "sUraData1"
    Public Shared ReadOnly sUraData2 As String = "sUraData2"
    Public Shared ReadOnly sUraData3 As String = "sUraData3"
    Public Shared ReadOnly sUraData4 As String = "sUraData4"
    Public Shared ReadOnly sUraData5 As String = "sUraData5"
    Public Shared ReadOnly dUpdate As String = "dUpdate"
    Public Shared ReadOnly sUpSyainNo As String = "sUpSyainNo"

End Structure
