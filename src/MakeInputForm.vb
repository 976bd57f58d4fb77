''' <summary>
''' Gives the "MakeInputForm" table name and its column names as shared read-only strings equal to
''' their field names, read through the type without an instance.
''' </summary>
Public Structure MakeInputForm
    Public Shared ReadOnly tableName As String = "MakeInputForm"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"
    Public Shared ReadOnly isHidden As String = "isHidden"
    Public Shared ReadOnly lID As String = "lID"
    Public Shared ReadOnly lSort As String = "lSort"
    Public Shared ReadOnly sColumn As String = "sColumn"
    ''' <summary>
    ''' ItemType, InputType, HankakuCheck and AlertOnFocus start with a capital letter, unlike most
    ''' names here. The strings keep that casing exactly, so a case-sensitive comparison matches
    ''' only the same casing.
    ''' </summary>
    Public Shared ReadOnly ItemType As String = "ItemType"
    Public Shared ReadOnly InputType As String = "InputType"
    Public Shared ReadOnly sGroupName As String = "sGroupName"
    Public Shared ReadOnly sViewName As String = "sViewName"
    Public Shared ReadOnly inputSize As String = "inputSize"
    Public Shared ReadOnly dispSize As String = "dispSize"
    Public Shared ReadOnly readOnlyType As String = "readOnlyType"
    Public Shared ReadOnly sComment As String = "sComment"
    Public Shared ReadOnly minStrCount As String = "minStrCount"
    Public Shared ReadOnly iNeed As String = "iNeed"
    Public Shared ReadOnly inputHan As String = "inputHan"
    Public Shared ReadOnly inputZen As String = "inputZen"
    Public Shared ReadOnly genkoType As String = "genkoType"
    ''' <summary>
    ''' focusAlert and AlertOnFocus are different strings, so they name two distinct columns.
    ''' </summary>
    Public Shared ReadOnly focusAlert As String = "focusAlert"
    Public Shared ReadOnly sMatching As String = "sMatching"
    Public Shared ReadOnly exampleSentence As String = "exampleSentence"
    Public Shared ReadOnly iIndependentFlg As String = "iIndependentFlg"
    Public Shared ReadOnly filterEditDdlFlg As String = "filterEditDdlFlg"
    Public Shared ReadOnly codeCheck As String = "codeCheck"
    Public Shared ReadOnly HankakuCheck As String = "HankakuCheck"
    Public Shared ReadOnly AlertOnFocus As String = "AlertOnFocus"
End Structure
