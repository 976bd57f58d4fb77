' Names the tblADMlinkADR table and its columns as Shared ReadOnly strings, each equal to its
' identifier. The columns form three address slots numbered 1 to 3, each with a name, postal code,
' three address parts, two phone parts, fax and TelFax D–F. After them comes a second full set
' whose names insert "U_" after the leading "s": "sTelA2" becomes "sU_TelA2". This differs from
' RRK_EX's ura_ names, which prepend their prefix instead of inserting it.
Option Strict Off

''' <summary>
''' All members are Shared and read-only, so the structure is used only through its type name and
''' holds no instance data.
''' </summary>
Public Structure tblADMlinkADR

    ''' <summary>
    ''' Spelled tableName here, while tblBushoMaster and some other structures spell it tablename.
    ''' VB resolves identifiers without regard to case, so callers written in VB may use either
    ''' spelling.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "tblADMlinkADR"
    ''' <summary>
    ''' Same "sOrgaID" string as in every other structure in this document that declares sOrgaID.
    ''' The office column that follows is "sOfficeCode", whereas tblAddMaster uses "sOfficeID".
    ''' </summary>
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    'オフィスコード
    Public Shared ReadOnly sOfficeCode As String = "sOfficeCode"

    '印刷面
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"

    '住所名称1
    Public Shared ReadOnly sAddressNm1 As String = "sAddressNm1"

    '郵便番号1
    Public Shared ReadOnly sYubin1 As String = "sYubin1"

    '住所（市区町村）1
    Public Shared ReadOnly sAddressA1 As String = "sAddressA1"

    '住所（ビル）1
    Public Shared ReadOnly sAddressB1 As String = "sAddressB1"

    '住所（他）1
    Public Shared ReadOnly sAddressC1 As String = "sAddressC1"

    '電番（Ａ）1
    Public Shared ReadOnly sTelA1 As String = "sTelA1"

    '電番（Ｂ）1
    Public Shared ReadOnly sTelB1 As String = "sTelB1"

    'FAX1
    Public Shared ReadOnly sFax1 As String = "sFax1"

    '住所名称2
    Public Shared ReadOnly sAddressNm2 As String = "sAddressNm2"

    '郵便番号2
    Public Shared ReadOnly sYubin2 As String = "sYubin2"

    '住所（市区町村）2
    Public Shared ReadOnly sAddressA2 As String = "sAddressA2"

    '住所（ビル）2
    Public Shared ReadOnly sAddressB2 As String = "sAddressB2"

    '住所（他）2
    Public Shared ReadOnly sAddressC2 As String = "sAddressC2"

    '電番（Ａ）2
    Public Shared ReadOnly sTelA2 As String = "sTelA2"

    '電番（Ｂ）2
    Public Shared ReadOnly sTelB2 As String = "sTelB2"

    'FAX2
    Public Shared ReadOnly sFax2 As String = "sFax2"

    '住所名称3
    Public Shared ReadOnly sAddressNm3 As String = "sAddressNm3"

    '郵便番号3
    Public Shared ReadOnly sYubin3 As String = "sYubin3"

    '住所（市区町村）3
    Public Shared ReadOnly sAddressA3 As String = "sAddressA3"

    '住所（ビル）3
    Public Shared ReadOnly sAddressB3 As String = "sAddressB3"

    '住所（他）3
    Public Shared ReadOnly sAddressC3 As String = "sAddressC3"

    '電番（Ａ）3
    Public Shared ReadOnly sTelA3 As String = "sTelA3"

    '電番（Ｂ）3
    Public Shared ReadOnly sTelB3 As String = "sTelB3"

    'FAX3
    Public Shared ReadOnly sFax3 As String = "sFax3"

    '2012/11/13 以下追加----START
    '電番FAX１D
    Public Shared ReadOnly sTelFaxD1 As String = "sTelFaxD1"

    '電番FAX１E
    Public Shared ReadOnly sTelFaxE1 As String = "sTelFaxE1"

    '電番FAX１F
    Public Shared ReadOnly sTelFaxF1 As String = "sTelFaxF1"

    '電番FAX2D
    Public Shared ReadOnly sTelFaxD2 As String = "sTelFaxD2"

    '電番FAX2E
    Public Shared ReadOnly sTelFaxE2 As String = "sTelFaxE2"

    '電番FAX2F
    Public Shared ReadOnly sTelFaxF2 As String = "sTelFaxF2"

    '電番FAX3D
    Public Shared ReadOnly sTelFaxD3 As String = "sTelFaxD3"

    '電番FAX3E
    Public Shared ReadOnly sTelFaxE3 As String = "sTelFaxE3"

    '電番FAX3F
    Public Shared ReadOnly sTelFaxF3 As String = "sTelFaxF3"
    '2012/11/13 ここまで追加-----END

    '以下追加------START
    '住所名称1
    Public Shared ReadOnly sU_AddressNm1 As String = "sU_AddressNm1"

    '郵便番号1
    Public Shared ReadOnly sU_Yubin1 As String = "sU_Yubin1"

    '住所（市区町村）1
    Public Shared ReadOnly sU_AddressA1 As String = "sU_AddressA1"

    '住所（ビル）1
    Public Shared ReadOnly sU_AddressB1 As String = "sU_AddressB1"

    '住所（他）1
    Public Shared ReadOnly sU_AddressC1 As String = "sU_AddressC1"

    '電番（Ａ）1
    Public Shared ReadOnly sU_TelA1 As String = "sU_TelA1"

    '電番（Ｂ）1
    Public Shared ReadOnly sU_TelB1 As String = "sU_TelB1"

    'FAX1
    Public Shared ReadOnly sU_Fax1 As String = "sU_Fax1"

    '住所名称2
    Public Shared ReadOnly sU_AddressNm2 As String = "sU_AddressNm2"

    '郵便番号2
    Public Shared ReadOnly sU_Yubin2 As String = "sU_Yubin2"

    '住所（市区町村）2
    Public Shared ReadOnly sU_AddressA2 As String = "sU_AddressA2"

    '住所（ビル）2
    Public Shared ReadOnly sU_AddressB2 As String = "sU_AddressB2"

    '住所（他）2
    Public Shared ReadOnly sU_AddressC2 As String = "sU_AddressC2"

    '電番（Ａ）2
    Public Shared ReadOnly sU_TelA2 As String = "sU_TelA2"

    '電番（Ｂ）2
    Public Shared ReadOnly sU_TelB2 As String = "sU_TelB2"

    'FAX2
    Public Shared ReadOnly sU_Fax2 As String = "sU_Fax2"

    '住所名称3
    Public Shared ReadOnly sU_AddressNm3 As String = "sU_AddressNm3"

    '郵便番号3
    Public Shared ReadOnly sU_Yubin3 As String = "sU_Yubin3"

    '住所（市区町村）3
    Public Shared ReadOnly sU_AddressA3 As String = "sU_AddressA3"

    '住所（ビル）3
    Public Shared ReadOnly sU_AddressB3 As String = "sU_AddressB3"

    '住所（他）3
    Public Shared ReadOnly sU_AddressC3 As String = "sU_AddressC3"

    '電番（Ａ）3
    Public Shared ReadOnly sU_TelA3 As String = "sU_TelA3"

    '電番（Ｂ）3
    Public Shared ReadOnly sU_TelB3 As String = "sU_TelB3"

    'FAX3
    Public Shared ReadOnly sU_Fax3 As String = "sU_Fax3"

    '電番FAX１D
    Public Shared ReadOnly sU_TelFaxD1 As String = "sU_TelFaxD1"

    '電番FAX１E
    Public Shared ReadOnly sU_TelFaxE1 As String = "sU_TelFaxE1"

    '電番FAX１F
    Public Shared ReadOnly sU_TelFaxF1 As String = "sU_TelFaxF1"

    '電番FAX2D
    Public Shared ReadOnly sU_TelFaxD2 As String = "sU_TelFaxD2"

    '電番FAX2E
    Public Shared ReadOnly sU_TelFaxE2 As String = "sU_TelFaxE2"

    '電番FAX2F
    Public Shared ReadOnly sU_TelFaxF2 As String = "sU_TelFaxF2"

    '電番FAX3D
    Public Shared ReadOnly sU_TelFaxD3 As String = "sU_TelFaxD3"

    '電番FAX3E
    Public Shared ReadOnly sU_TelFaxE3 As String = "sU_TelFaxE3"

    '電番FAX3F
    Public Shared ReadOnly sU_TelFaxF3 As String = "sU_TelFaxF3"

End Structure
