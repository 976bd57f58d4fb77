''' <summary>
''' Holds the table and column names for two tables as shared read-only strings. KyotenMasterTable
''' points at "KyotenMaster" and KyotenMasterMYTable points at "tblKyoten", so neither table name
''' matches its structure name. The structures have no instance data, so members are read through
''' the type, as in KyotenMasterTable.sID.
''' </summary>
Public Structure KyotenMasterTable
    Public Shared ReadOnly tableName As String = "KyotenMaster"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sID As String = "sID"
    Public Shared ReadOnly iSide As String = "iSide"
    Public Shared ReadOnly lSort As String = "lSort"
    Public Shared ReadOnly sParentID As String = "sParentID"
    Public Shared ReadOnly lLevel As String = "lLevel"
    Public Shared ReadOnly sType As String = "sType"
    Public Shared ReadOnly sDisplay As String = "sDisplay"
    Public Shared ReadOnly sText As String = "sText"
    ''' <summary>
    ''' The digit is part of each string from sAddressNm1 to sTelFaxF1, so a second numbered set
    ''' would need new fields with new strings.
    ''' </summary>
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

End Structure

''' <summary>
''' This structure and KyotenMasterTable each declare sOrgaID with the same text, but they are
''' separate fields and changing one does not change the other.
''' </summary>
Public Structure KyotenMasterMYTable
    Public Shared ReadOnly tableName As String = "tblKyoten"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sKyotenCode As String = "sKyotenCode"
    Public Shared ReadOnly sKyotenName As String = "sKyotenName"
End Structure
