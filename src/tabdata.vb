''' <summary>
''' Holds the table and column names that the data checks use as dictionary keys and in WHERE and
''' ORDER BY text, as Shared ReadOnly strings read through the type name, such as ADM.tableName.
''' Each column structure pairs a tableName with one field per column, and almost every value equals
''' its field's identifier. Several structures declare the same column names with the same strings,
''' so a row dictionary filled under one table's names can be read through another's. Because the
''' fields are Shared ReadOnly rather than Const, they are set when each type is first used and
''' cannot appear in constant expressions such as attribute arguments. structure_ declares no
''' members.
''' </summary>
Public Class structure_
End Class

''' <summary>
''' Every value equals its field name. The MSD, ADM, ADM_Password, ADR and KGM entries hold the same
''' strings as the tableName fields below, so a rename must change both places.
''' </summary>
Public Structure tableNameList
    Public Shared ReadOnly MSD As String = "MSD"
    Public Shared ReadOnly ADM As String = "ADM"
    Public Shared ReadOnly ADM_Password As String = "ADM_Password"
    Public Shared ReadOnly ADR As String = "ADR"
    Public Shared ReadOnly GNK As String = "GNK"
    Public Shared ReadOnly KGM As String = "KGM"
    Public Shared ReadOnly MakeInputForm As String = "MakeInputForm"
    Public Shared ReadOnly MSK As String = "MSK"
    Public Shared ReadOnly OGM As String = "OGM"
    Public Shared ReadOnly PRT As String = "PRT"
    Public Shared ReadOnly PTM As String = "PTM"
    Public Shared ReadOnly QuotationTable As String = "QuotationTable"
    Public Shared ReadOnly KyotenMaster As String = "KyotenMaster"
    Public Shared ReadOnly RRK_EX As String = "RRK_EX"
    Public Shared ReadOnly tblAddMaster As String = "tblAddMaster"
    Public Shared ReadOnly tblGaiji As String = "tblGaiji"
    ''' <summary>
    ''' These are members of tableNameList, so an unqualified name such as tblHaiso.sOrgaID
    ''' elsewhere resolves to a type of that name, not to this string.
    ''' </summary>
    Public Shared ReadOnly tblHaiso As String = "tblHaiso"
    Public Shared ReadOnly tblHoliday As String = "tblHoliday"
    Public Shared ReadOnly tblOshirase As String = "tblOshirase"
    Public Shared ReadOnly tblPriceTable As String = "tblPriceTable"
    Public Shared ReadOnly tblProduct As String = "tblProduct"
    Public Shared ReadOnly tblProductPTM As String = "tblProductPTM"
    Public Shared ReadOnly tblSeikyu As String = "tblSeikyu"
    Public Shared ReadOnly tblSession As String = "tblSession"
    Public Shared ReadOnly tblBushoMaster As String = "tblBushoMaster"

End Structure

''' <summary>
''' DBとのマッピングに利用するShain_MSDの列情報を保持する構造体(データはすべてString型)
''' </summary>
''' <remarks></remarks>
Public Structure MSD
    ''' <summary>
    ''' tableName repeats the tableNameList.MSD string.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "MSD"

    '' 所属組織ID
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    '' 社員の識別番号
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    Public Shared ReadOnly sMeishiNo As String = "sMeishiNo"
    Public Shared ReadOnly lKigawari As String = "lKigawari"

    ''' <summary>
    ''' lPrintSide has the same value in ADR.
    ''' </summary>
    Public Shared ReadOnly lPrintSide As String = "lPrintSide"
    Public Shared ReadOnly lPatternID As String = "lPatternID"
    Public Shared ReadOnly lOrderStatus As String = "lOrderStatus"

    '' 日本語
    Public Shared ReadOnly sBusyoNm1 As String = "sBusyoNm1"
    Public Shared ReadOnly sBusyoNm2 As String = "sBusyoNm2"
    Public Shared ReadOnly sBusyoNm3 As String = "sBusyoNm3"
    Public Shared ReadOnly sSikakuNm1 As String = "sSikakuNm1"
    Public Shared ReadOnly sSikakuNm2 As String = "sSikakuNm2"
    Public Shared ReadOnly sRubiSei As String = "sRubiSei"
    Public Shared ReadOnly sRubiMei As String = "sRubiMei"
    '' ルビモード1の入力欄名（clsMakeEditInputForm.makeRubiHtml の "Rubi" & n と同じ）
    Public Shared ReadOnly sRubi1 As String = "Rubi1"
    Public Shared ReadOnly sRubi2 As String = "Rubi2"
    Public Shared ReadOnly sRubi3 As String = "Rubi3"
    Public Shared ReadOnly sRubi4 As String = "Rubi4"
    Public Shared ReadOnly sRubi5 As String = "Rubi5"
    Public Shared ReadOnly sRubi6 As String = "Rubi6"
    Public Shared ReadOnly sRubi7 As String = "Rubi7"
    Public Shared ReadOnly sRubi8 As String = "Rubi8"
    Public Shared ReadOnly sRubi9 As String = "Rubi9"
    Public Shared ReadOnly sRubi10 As String = "Rubi10"
    ''' <summary>
    ''' sNameSei and sNameMei hold the same strings as the ADM fields of the same names.
    ''' </summary>
    Public Shared ReadOnly sNameSei As String = "sNameSei"
    Public Shared ReadOnly sNameMei As String = "sNameMei"
    Public Shared ReadOnly sKeitai As String = "sKeitai"
    Public Shared ReadOnly sPasoID As String = "sPasoID"
    ''' <summary>
    ''' sEmail differs in case from ADM.sEMail, so under the default case-sensitive Dictionary
    ''' comparer the two are different keys.
    ''' </summary>
    Public Shared ReadOnly sEmail As String = "sEmail"
    Public Shared ReadOnly sURL As String = "sURL"
    Public Shared ReadOnly sFree1 As String = "sFree1"
    Public Shared ReadOnly sFree2 As String = "sFree2"
    Public Shared ReadOnly sFree3 As String = "sFree3"
    Public Shared ReadOnly sFree4 As String = "sFree4"
    Public Shared ReadOnly sKeitai2 As String = "sKeitai2"
    Public Shared ReadOnly sKeitai3 As String = "sKeitai3"
    Public Shared ReadOnly sEmail2 As String = "sEmail2"
    Public Shared ReadOnly sEmail3 As String = "sEmail3"
    Public Shared ReadOnly sFree5 As String = "sFree5"
    Public Shared ReadOnly sFree6 As String = "sFree6"
    Public Shared ReadOnly sFree7 As String = "sFree7"
    Public Shared ReadOnly sFree8 As String = "sFree8"
    Public Shared ReadOnly sFree9 As String = "sFree9"
    Public Shared ReadOnly sFree10 As String = "sFree10"
    Public Shared ReadOnly sGaiji As String = "sGaiji"
    Public Shared ReadOnly sJidori As String = "sJidori"
    Public Shared ReadOnly sMoskmNameSei As String = "sMoskmNameSei"
    Public Shared ReadOnly sMoskmNameMei As String = "sMoskmNameMei"
    Public Shared ReadOnly sBiko As String = "sBiko"
    Public Shared ReadOnly sHaisoCode As String = "sHaisoCode"
    Public Shared ReadOnly lMoskmNum As String = "lMoskmNum"
    Public Shared ReadOnly sBusho As String = "sBusho"
    Public Shared ReadOnly sBikoHacchu As String = "sBikoHacchu"
    ''' <summary>
    ''' This is the same string as ADM.lApproval.
    ''' </summary>
    Public Shared ReadOnly lApproval As String = "lApproval"
    Public Shared ReadOnly sShoninSyainNo As String = "sShoninSyainNo"

    ''' <summary>
    ''' Three address blocks share one suffix pattern: sAddressNm, sYubin, sAddressA to C, sTelA,
    ''' sTelB, sFax and sTelFaxD to F, followed by 1, 2 or 3. ADR declares the same 33 names with
    ''' the same values.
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
    Public Shared ReadOnly sAddressNm2 As String = "sAddressNm2"
    Public Shared ReadOnly sYubin2 As String = "sYubin2"
    Public Shared ReadOnly sAddressA2 As String = "sAddressA2"
    Public Shared ReadOnly sAddressB2 As String = "sAddressB2"
    Public Shared ReadOnly sAddressC2 As String = "sAddressC2"
    Public Shared ReadOnly sTelA2 As String = "sTelA2"
    Public Shared ReadOnly sTelB2 As String = "sTelB2"
    Public Shared ReadOnly sFax2 As String = "sFax2"
    Public Shared ReadOnly sTelFaxD2 As String = "sTelFaxD2"
    Public Shared ReadOnly sTelFaxE2 As String = "sTelFaxE2"
    Public Shared ReadOnly sTelFaxF2 As String = "sTelFaxF2"
    Public Shared ReadOnly sAddressNm3 As String = "sAddressNm3"
    Public Shared ReadOnly sYubin3 As String = "sYubin3"
    Public Shared ReadOnly sAddressA3 As String = "sAddressA3"
    Public Shared ReadOnly sAddressB3 As String = "sAddressB3"
    Public Shared ReadOnly sAddressC3 As String = "sAddressC3"
    Public Shared ReadOnly sTelA3 As String = "sTelA3"
    Public Shared ReadOnly sTelB3 As String = "sTelB3"
    Public Shared ReadOnly sFax3 As String = "sFax3"
    Public Shared ReadOnly sTelFaxD3 As String = "sTelFaxD3"
    Public Shared ReadOnly sTelFaxE3 As String = "sTelFaxE3"
    Public Shared ReadOnly sTelFaxF3 As String = "sTelFaxF3"
    Public Shared ReadOnly sPartsSentaku1 As String = "sPartsSentaku1"
    Public Shared ReadOnly sPartsSentaku2 As String = "sPartsSentaku2"
    Public Shared ReadOnly sPartsSentaku3 As String = "sPartsSentaku3"
    Public Shared ReadOnly sPartsSentaku4 As String = "sPartsSentaku4"
    Public Shared ReadOnly sHaisoName As String = "sHaisoName"
    Public Shared ReadOnly sSeikyuCode As String = "sSeikyuCode"
    Public Shared ReadOnly sSeikyuName As String = "sSeikyuName"
    Public Shared ReadOnly sYakuNm1 As String = "sYakuNm1"
    Public Shared ReadOnly sYakuNm2 As String = "sYakuNm2"
    ''' <summary>
    ''' Names starting with d, l or s all hold String values, as every field here does; the prefix
    ''' does not change the type.
    ''' </summary>
    Public Shared ReadOnly dSCDAY As String = "dSCDAY"
    Public Shared ReadOnly dMoskmDate As String = "dMoskmDate"
    Public Shared ReadOnly dShinseiDate As String = "dShinseiDate"
    Public Shared ReadOnly sApprovalSyainNo As String = "sApprovalSyainNo"
    Public Shared ReadOnly lPAPR_MODE As String = "lPAPR_MODE"
    Public Shared ReadOnly sShinseiSyainNo As String = "sShinseiSyainNo"
    Public Shared ReadOnly sVmail As String = "sVmail"
    Public Shared ReadOnly sHaisoYubin As String = "sHaisoYubin"
    Public Shared ReadOnly sHaisoSendName As String = "sHaisoSendName"
    Public Shared ReadOnly sHaisoContact As String = "sHaisoContact"
    Public Shared ReadOnly sHaisoAdd3 As String = "sHaisoAdd3"
    Public Shared ReadOnly sHaisoAdd2 As String = "sHaisoAdd2"
    Public Shared ReadOnly sHaisoAdd1 As String = "sHaisoAdd1"
    Public Shared ReadOnly lHaisoType As String = "lHaisoType"
    Public Shared ReadOnly sMoskmKaisyaNm As String = "sMoskmKaisyaNm"
    Public Shared ReadOnly sMoskmKaisyaBusyo As String = "sMoskmKaisyaBusyo"
    Public Shared ReadOnly sKaisyaNm As String = "sKaisyaNm"
    Public Shared ReadOnly sSosikiNm As String = "sSosikiNm"
    Public Shared ReadOnly sQuotation As String = "sQuotation"
    Public Shared ReadOnly lSeiOut As String = "lSeiOut"
    Public Shared ReadOnly lMeiOut As String = "lMeiOut"
    Public Shared ReadOnly sGenkaCode As String = "sGenkaCode"
    Public Shared ReadOnly sSeikyuSyainNo As String = "sSeikyuSyainNo"
    Public Shared ReadOnly sKyotenCode As String = "sKyotenCode"
    Public Shared ReadOnly sKyotenName As String = "sKyotenName"
    Public Shared ReadOnly lHiyoFutan As String = "lHiyoFutan"
    Public Shared ReadOnly lOnlineMode As String = "lOnlineMode"
    Public Shared ReadOnly sSeikyuCodeK As String = "sSeikyuCodeK"
    Public Shared ReadOnly sSeikyuName1 As String = "sSeikyuName1"
    Public Shared ReadOnly sSeikyuName2 As String = "sSeikyuName2"
    Public Shared ReadOnly sSeikyuName3 As String = "sSeikyuName3"
    Public Shared ReadOnly sSeikyuContact As String = "sSeikyuContact"
    Public Shared ReadOnly lDeliveryType As String = "lDeliveryType"


End Structure
''' <summary>
''' DBとのマッピングに利用するADM以降の列情報を保持する構造体(データはすべてString型)
''' </summary>
Public Structure ADM
    ''' <summary>
    ''' The registration check builds its ADM table from this tableName and uses that table's key
    ''' columns to find existing accounts. The sOrgaID value is the same in every structure in this
    ''' file.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "ADM"

    '' 所属組織ID
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    '' 社員の識別番号
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"

    '' パスワード
    Public Shared ReadOnly sPassword As String = "sPassword"

    ''' <summary>
    ''' The i prefix does not make this numeric; the value is only the column name text.
    ''' </summary>
    Public Shared ReadOnly iCompetence As String = "iCompetence"

    '' 事業所
    Public Shared ReadOnly sBusho As String = "sBusho"

    '' アカウント画面でのフリーワード検索 漢字姓
    Public Shared ReadOnly sNameSei As String = "sNameSei"

    '' アカウント画面でのフリーワード検索 漢字名
    Public Shared ReadOnly sNameMei As String = "sNameMei"

    '' E-MailAddress
    Public Shared ReadOnly sEMail As String = "sEMail"

    '' 部長管理者ID(枝直すID)
    Public Shared ReadOnly sHiKanriID As String = "sHiKanriID"

    '' 部門管理者ID
    Public Shared ReadOnly sKanriID As String = "sKanriID"

    '' 上長承認必要N/不要Y 1 or 0
    Public Shared ReadOnly iRecvAplyMail As String = "iRecvAplyMail"

    '' 承認1 or 否認0 or 未承認 '
    Public Shared ReadOnly lApproval As String = "lApproval"

    '' パスワード
    Public Shared ReadOnly changePass As String = "changePass"

    Public Shared ReadOnly sWindowsID As String = "sWindowsID"

    Public Shared ReadOnly sOfficeCode As String = "sOfficeCode"

    Public Shared ReadOnly sYosanCode As String = "sYosanCode"

    Public Shared ReadOnly sKyotenCode As String = "sKyotenCode"

    Public Shared ReadOnly sKyotenName As String = "sKyotenName"

    Public Shared ReadOnly sKeitai As String = "sKeitai"

    Public Shared ReadOnly sLineID As String = "sLineID"

    Public Shared ReadOnly sQRCode As String = "sQRCode"

    Public Shared ReadOnly iApplyFlow As String = "iApplyFlow"

    ''' <summary>
    ''' sFirstName and sLastName are separate columns from sNameSei and sNameMei.
    ''' </summary>
    Public Shared ReadOnly sFirstName As String = "sFirstName"
    Public Shared ReadOnly sLastName As String = "sLastName"

    Public Shared ReadOnly sJigyosho As String = "sJigyosho"
    Public Shared ReadOnly sBiko As String = "sBiko"
    Public Shared ReadOnly sSoshiki2 As String = "sSoshiki2"
    Public Shared ReadOnly sSoshiki4 As String = "sSoshiki4"
    Public Shared ReadOnly sYakushoku As String = "sYakushoku"
    Public Shared ReadOnly sTel As String = "sTel"
    Public Shared ReadOnly sFax As String = "sFax"
    Public Shared ReadOnly sDialIn As String = "sDialIn"
    Public Shared ReadOnly sYubin As String = "sYubin"
    Public Shared ReadOnly sAddress1 As String = "sAddress1"
    Public Shared ReadOnly sAddress2 As String = "sAddress2"
    Public Shared ReadOnly sJyochoSyainNo As String = "sJyochoSyainNo"
    Public Shared ReadOnly sUraSei As String = "sUraSei"
    Public Shared ReadOnly sUraMei As String = "sUraMei"
    Public Shared ReadOnly accountLock_Time As String = "accountLock_Time"
    '' 3回以上パスワード誤りするとアカウントロック
    Public Shared ReadOnly password_mistake As String = "password_mistake"
    Public Shared ReadOnly lastLoginDate As String = "lastLoginDate"
    Public Shared ReadOnly changePassDate As String = "changePassDate"
    ''' <summary>
    ''' The registration check reads the stored salt under ADM.salt when hashing a password, so this
    ''' value must match the salt key it writes.
    ''' </summary>
    Public Shared ReadOnly salt As String = "salt"
    Public Shared ReadOnly sContact As String = "sContact"

    Public Shared ReadOnly notLogin As String = "notLogin"
End Structure
''' <summary>
''' DBとのマッピングに利用するADM以降の列情報を保持する構造体(データはすべてString型)
''' </summary>
Public Structure ADM_Password
    ''' <summary>
    ''' Repeats three ADM column names with identical values, so a row built with ADM keys can be
    ''' read with these fields.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "ADM_Password"

    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    '' 社員の識別番号
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"

    '' パスワード
    Public Shared ReadOnly sPassword As String = "sPassword"

End Structure
''' <summary>
''' DBとのマッピングに利用するADR_住所情報マスタ 以降の列情報を保持する構造体(データはすべてString型)
''' </summary>
''' <remarks></remarks>
Public Structure ADR
    ''' <summary>
    ''' Holds the key columns shared with MSD, lGenkoID, lPrintSide and the same 33 address names as
    ''' MSD.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "ADR"

    '' 所属組織ID
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    '' 社員の識別番号
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    ''' <summary>
    ''' sMeishiNo and lKigawari repeat MSD's strings, so these columns keep their names when copied
    ''' between MSD and ADR rows.
    ''' </summary>
    Public Shared ReadOnly sMeishiNo As String = "sMeishiNo"
    Public Shared ReadOnly lKigawari As String = "lKigawari"

    ''' <summary>
    ''' Among these structures, lGenkoID appears only in ADR.
    ''' </summary>
    Public Shared ReadOnly lGenkoID As String = "lGenkoID"

    Public Shared ReadOnly lPrintSide As String = "lPrintSide"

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
    Public Shared ReadOnly sAddressNm2 As String = "sAddressNm2"
    Public Shared ReadOnly sYubin2 As String = "sYubin2"
    Public Shared ReadOnly sAddressA2 As String = "sAddressA2"
    Public Shared ReadOnly sAddressB2 As String = "sAddressB2"
    Public Shared ReadOnly sAddressC2 As String = "sAddressC2"
    Public Shared ReadOnly sTelA2 As String = "sTelA2"
    Public Shared ReadOnly sTelB2 As String = "sTelB2"
    Public Shared ReadOnly sFax2 As String = "sFax2"
    Public Shared ReadOnly sTelFaxD2 As String = "sTelFaxD2"
    Public Shared ReadOnly sTelFaxE2 As String = "sTelFaxE2"
    Public Shared ReadOnly sTelFaxF2 As String = "sTelFaxF2"
    Public Shared ReadOnly sAddressNm3 As String = "sAddressNm3"
    Public Shared ReadOnly sYubin3 As String = "sYubin3"
    Public Shared ReadOnly sAddressA3 As String = "sAddressA3"
    Public Shared ReadOnly sAddressB3 As String = "sAddressB3"
    Public Shared ReadOnly sAddressC3 As String = "sAddressC3"
    Public Shared ReadOnly sTelA3 As String = "sTelA3"
    Public Shared ReadOnly sTelB3 As String = "sTelB3"
    Public Shared ReadOnly sFax3 As String = "sFax3"
    Public Shared ReadOnly sTelFaxD3 As String = "sTelFaxD3"
    Public Shared ReadOnly sTelFaxE3 As String = "sTelFaxE3"
    Public Shared ReadOnly sTelFaxF3 As String = "sTelFaxF3"

End Structure
''' <summary>
''' DBとのマッピングに利用するKGM_空き番号管理テーブル 以降の列情報を保持する構造体(データはすべてString型)
''' </summary>
''' <remarks></remarks>
Public Structure KGM
    ''' <summary>
    ''' tableName repeats the tableNameList.KGM string. Like every field here, lHakoNum and iSort
    ''' hold only column name text, not data or an ordering.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "KGM"

    '' 所属組織ID
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    '' 名刺番号
    Public Shared ReadOnly lHakoNum As String = "lHakoNum"

    '' 画面上の並び順
    Public Shared ReadOnly iSort As String = "iSort"

End Structure
