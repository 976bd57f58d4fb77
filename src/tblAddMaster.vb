' Names the tblAddMaster table and its columns as Shared ReadOnly strings, each equal to its
' identifier. It holds only address slot 1 of the stems that RRK_EX and tblADMlinkADR repeat for
' slots 1 to 3.
Option Strict Off

Public Structure tblAddMaster
    Public Shared ReadOnly tableName As String = "tblAddMaster"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    ''' <summary>
    ''' "sOfficeID" is not the same string as tblADMlinkADR's "sOfficeCode", so a value copied
    ''' between the two tables needs its column name mapped.
    ''' </summary>
    Public Shared ReadOnly sOfficeID As String = "sOfficeID"
    Public Shared ReadOnly sOfficeName As String = "sOfficeName"
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"
    Public Shared ReadOnly lSort As String = "lSort"
    Public Shared ReadOnly sAddressNm1 As String = "sAddressNm1"
    Public Shared ReadOnly sYubin1 As String = "sYubin1"
    Public Shared ReadOnly sAddressA1 As String = "sAddressA1"
    Public Shared ReadOnly sAddressB1 As String = "sAddressB1"
    Public Shared ReadOnly sAddressC1 As String = "sAddressC1"
    Public Shared ReadOnly sTelA1 As String = "sTelA1"
    Public Shared ReadOnly sTelB1 As String = "sTelB1"
    Public Shared ReadOnly sFax1 As String = "sFax1"
    Public Shared ReadOnly sTelFaxD1 As String = "sTelFaxD1"
    Public Shared ReadOnly sTelFaxE1 As String = "sTelFaxE1"
    Public Shared ReadOnly sTelFaxF1 As String = "sTelFaxF1"
    Public Shared ReadOnly sReserveA As String = "sReserveA"
    Public Shared ReadOnly sReserveB As String = "sReserveB"
    Public Shared ReadOnly lType As String = "lType"
End Structure
