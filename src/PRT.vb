''' <summary>
''' Holds the "PRT" table name and its column names as shared read-only strings equal to their field
''' names, read through the type without an instance.
''' </summary>
Public Structure PRT
    Public Shared ReadOnly tableName As String = "PRT"
    Public Shared ReadOnly lGenkoID As String = "lGenkoID"
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"
    ''' <summary>
    ''' The part columns run from sParts1 to sParts10 with no gap, so "sParts" &amp; n for n from 1
    ''' to 10 always gives an existing value; for example, n = 7 gives "sParts7". sOrgaID, sSyainNo
    ''' and sMeishiNo are declared between sParts4 and sParts5, but that does not change the
    ''' numbering.
    ''' </summary>
    Public Shared ReadOnly sParts1 As String = "sParts1"
    Public Shared ReadOnly sParts2 As String = "sParts2"
    Public Shared ReadOnly sParts3 As String = "sParts3"
    Public Shared ReadOnly sParts4 As String = "sParts4"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    Public Shared ReadOnly sMeishiNo As String = "sMeishiNo"
    Public Shared ReadOnly sParts5 As String = "sParts5"
    Public Shared ReadOnly sParts6 As String = "sParts6"
    Public Shared ReadOnly sParts7 As String = "sParts7"
    Public Shared ReadOnly sParts8 As String = "sParts8"
    Public Shared ReadOnly sParts9 As String = "sParts9"
    Public Shared ReadOnly sParts10 As String = "sParts10"
    Public Shared ReadOnly sPartsKoyu As String = "sPartsKoyu"
    ''' <summary>
    ''' PTM has iKoyu and iSentaku1 to iSentaku4 with the same endings as these columns but a
    ''' different prefix, so none of the strings are equal.
    ''' </summary>
    Public Shared ReadOnly sPartsSentaku1 As String = "sPartsSentaku1"
    Public Shared ReadOnly sPartsSentaku2 As String = "sPartsSentaku2"
    Public Shared ReadOnly sPartsSentaku3 As String = "sPartsSentaku3"
    Public Shared ReadOnly sPartsSentaku4 As String = "sPartsSentaku4"
    Public Shared ReadOnly lKigawari As String = "lKigawari"

End Structure
