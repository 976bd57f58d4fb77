' Names the tblHaiso table and its columns as Shared ReadOnly strings, each equal to its
' identifier.
Option Strict Off

Public Structure tblHaiso
    Public Shared ReadOnly tableName As String = "tblHaiso"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sHaisoCode As String = "sHaisoCode"
    Public Shared ReadOnly sHaisoName As String = "sHaisoName"
    Public Shared ReadOnly lHaisoType As String = "lHaisoType"
    ''' <summary>
    ''' RRK_EX's matching columns carry a Haiso stem (sHaisoSendName, sHaisoYubin, sHaisoAdd1–3), so
    ''' these names do not equal RRK_EX's.
    ''' </summary>
    Public Shared ReadOnly sSendName As String = "sSendName"
    Public Shared ReadOnly sYubin As String = "sYubin"
    Public Shared ReadOnly sAdd1 As String = "sAdd1"
    Public Shared ReadOnly sAdd2 As String = "sAdd2"
    Public Shared ReadOnly sAdd3 As String = "sAdd3"
    Public Shared ReadOnly sTel As String = "sTel"
    Public Shared ReadOnly sEtc1 As String = "sEtc1"
    Public Shared ReadOnly sEtc2 As String = "sEtc2"
    Public Shared ReadOnly lPrice As String = "lPrice"
    Public Shared ReadOnly lSort As String = "lSort"
End Structure
