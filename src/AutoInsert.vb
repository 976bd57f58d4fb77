''' <summary>
''' Names the "tblAutoInsert" table and its columns as shared read-only strings, so code can refer
''' to a column through a field instead of repeating the literal. Each column value equals its field
''' name, but the table name does not match the structure name.
''' </summary>
Public Structure AutoInsert
    Public Shared ReadOnly tableName As String = "tblAutoInsert"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly lNo As String = "lNo"
    Public Shared ReadOnly lMode As String = "lMode"
    ''' <summary>
    ''' These names come in three numbered sets and the first set has no digit: "sDBName", then
    ''' "sDBName2" and "sDBName3". Each one sits with the sBeforeConvert field that has the same
    ''' suffix.
    ''' </summary>
    Public Shared ReadOnly sDBName As String = "sDBName"
    Public Shared ReadOnly sBeforeConvert As String = "sBeforeConvert"
    Public Shared ReadOnly sDBName2 As String = "sDBName2"
    Public Shared ReadOnly sBeforeConvert2 As String = "sBeforeConvert2"
    Public Shared ReadOnly sDBName3 As String = "sDBName3"
    Public Shared ReadOnly sBeforeConvert3 As String = "sBeforeConvert3"
    Public Shared ReadOnly sUpdateDBName As String = "sUpdateDBName"
    Public Shared ReadOnly sAfterConvert As String = "sAfterConvert"
    Public Shared ReadOnly sUpdateDBName2 As String = "sUpdateDBName2"
    Public Shared ReadOnly sAfterConvert2 As String = "sAfterConvert2"
    Public Shared ReadOnly sUpdateDBName3 As String = "sUpdateDBName3"
    Public Shared ReadOnly sAfterConvert3 As String = "sAfterConvert3"

End Structure
