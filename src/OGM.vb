''' <summary>
''' Lists the "OGM" table name and its column names as public shared read-only strings, each equal
''' to its field name, so callers can write OGM.sName instead of repeating the literal. The
''' structure has no instance fields and every member is read through the type. Nothing here assigns
''' the values after the type is initialized, so they stay fixed. Several names also appear in MSK
''' or PTM with the same text, so one string can name a column in whichever table the caller pairs
''' it with.
''' </summary>
Public Structure OGM
    Public Shared ReadOnly tableName As String = "OGM"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sPassword As String = "sPassword"
    Public Shared ReadOnly sName As String = "sName"
    ''' <summary>
    ''' The order e-mail column comes in three forms: "sEMailForOrder", "sEMailForOrder2" and
    ''' "sEMailForOrder3". A loop over 1 to 3 would have to treat index 1 as the bare name without a
    ''' digit.
    ''' </summary>
    Public Shared ReadOnly sEMailForOrder As String = "sEMailForOrder"
    Public Shared ReadOnly iGaijiFontType As String = "iGaijiFontType"
    Public Shared ReadOnly iModeOfRubi As String = "iModeOfRubi"
    Public Shared ReadOnly iSyainFlg As String = "iSyainFlg"
    Public Shared ReadOnly iPatternFlg As String = "iPatternFlg"
    Public Shared ReadOnly iGenkoImportFlg As String = "iGenkoImportFlg"
    Public Shared ReadOnly iSyainImportFlg As String = "iSyainImportFlg"
    Public Shared ReadOnly iPartsVariable As String = "iPartsVariable"
    Public Shared ReadOnly iJidori As String = "iJidori"
    Public Shared ReadOnly iDispPreviewOnFirstTime As String = "iDispPreviewOnFirstTime"
    Public Shared ReadOnly iSizeOfRubi As String = "iSizeOfRubi"
    Public Shared ReadOnly iFontType As String = "iFontType"
    ''' <summary>
    ''' iMailFrom and the later iEmailFrom differ in the letters "E" and "m", so they are two
    ''' separate columns. lPrintSideMail and iPrintSideMail differ only in their first letter, so
    ''' they are separate columns as well.
    ''' </summary>
    Public Shared ReadOnly iMailFrom As String = "iMailFrom"
    Public Shared ReadOnly iDirectOrder As String = "iDirectOrder"
    Public Shared ReadOnly iDirectOrderAll As String = "iDirectOrderAll"
    Public Shared ReadOnly iInputRestrictIppan As String = "iInputRestrictIppan"
    Public Shared ReadOnly iInputRestrictShonin As String = "iInputRestrictShonin"
    Public Shared ReadOnly iAddMasterFlg As String = "iAddMasterFlg"
    Public Shared ReadOnly lMultiApproval As String = "lMultiApproval"
    Public Shared ReadOnly lMultiApprovalLvl As String = "lMultiApprovalLvl"
    Public Shared ReadOnly sEMailForOrder2 As String = "sEMailForOrder2"
    Public Shared ReadOnly sEMailForOrder3 As String = "sEMailForOrder3"
    Public Shared ReadOnly lPrintSideMail As String = "lPrintSideMail"
    ''' <summary>
    ''' The menu strings run from sMenuStringA to sMenuStringO, fifteen letters. For a letter k the
    ''' name is "sMenuString" &amp; k, so "C" gives "sMenuStringC", while any letter after "O"
    ''' matches no field here.
    ''' </summary>
    Public Shared ReadOnly sMenuStringA As String = "sMenuStringA"
    Public Shared ReadOnly sMenuStringB As String = "sMenuStringB"
    Public Shared ReadOnly sMenuStringC As String = "sMenuStringC"
    Public Shared ReadOnly sMenuStringD As String = "sMenuStringD"
    Public Shared ReadOnly sMenuStringE As String = "sMenuStringE"
    Public Shared ReadOnly sMenuStringF As String = "sMenuStringF"
    Public Shared ReadOnly sMenuStringG As String = "sMenuStringG"
    Public Shared ReadOnly sMenuStringH As String = "sMenuStringH"
    Public Shared ReadOnly sMenuStringI As String = "sMenuStringI"
    Public Shared ReadOnly sMenuStringJ As String = "sMenuStringJ"
    Public Shared ReadOnly sMenuStringK As String = "sMenuStringK"
    Public Shared ReadOnly sMenuStringL As String = "sMenuStringL"
    Public Shared ReadOnly sMenuStringM As String = "sMenuStringM"
    Public Shared ReadOnly sMenuStringN As String = "sMenuStringN"
    Public Shared ReadOnly sMenuStringO As String = "sMenuStringO"
    ''' <summary>
    ''' sInfoStringA to sInfoStringO use the same letters as the menu set. For example, sMenuStringF
    ''' and sInfoStringF share the suffix "F" but name different columns.
    ''' </summary>
    Public Shared ReadOnly sInfoStringA As String = "sInfoStringA"
    Public Shared ReadOnly sInfoStringB As String = "sInfoStringB"
    Public Shared ReadOnly sInfoStringC As String = "sInfoStringC"
    Public Shared ReadOnly sInfoStringD As String = "sInfoStringD"
    Public Shared ReadOnly sInfoStringE As String = "sInfoStringE"
    Public Shared ReadOnly sInfoStringF As String = "sInfoStringF"
    Public Shared ReadOnly sInfoStringG As String = "sInfoStringG"
    Public Shared ReadOnly sInfoStringH As String = "sInfoStringH"
    Public Shared ReadOnly sInfoStringI As String = "sInfoStringI"
    Public Shared ReadOnly sInfoStringJ As String = "sInfoStringJ"
    Public Shared ReadOnly sInfoStringK As String = "sInfoStringK"
    Public Shared ReadOnly sInfoStringL As String = "sInfoStringL"
    Public Shared ReadOnly sInfoStringM As String = "sInfoStringM"
    Public Shared ReadOnly sInfoStringN As String = "sInfoStringN"
    Public Shared ReadOnly sInfoStringO As String = "sInfoStringO"
    Public Shared ReadOnly iItemChangeFlg As String = "iItemChangeFlg"
    Public Shared ReadOnly iKigawariFlg As String = "iKigawariFlg"
    Public Shared ReadOnly iDelSyainImportFlg As String = "iDelSyainImportFlg"
    Public Shared ReadOnly lTaskOrder As String = "lTaskOrder"
    ''' <summary>
    ''' sShimeH, sShimeM, sShimeHour and sShimeMinute are four different strings, so the short forms
    ''' and the long forms point to different columns and cannot stand in for each other.
    ''' </summary>
    Public Shared ReadOnly sShimeH As String = "sShimeH"
    Public Shared ReadOnly sShimeM As String = "sShimeM"
    Public Shared ReadOnly iSeikyu As String = "iSeikyu"
    Public Shared ReadOnly iHaiso As String = "iHaiso"
    Public Shared ReadOnly iSelectShonin As String = "iSelectShonin"
    Public Shared ReadOnly sShimeHour As String = "sShimeHour"
    Public Shared ReadOnly sShimeMinute As String = "sShimeMinute"
    Public Shared ReadOnly sEigyoDate As String = "sEigyoDate"
    Public Shared ReadOnly iDeliDiv As String = "iDeliDiv"
    Public Shared ReadOnly iOrderStatusSearch As String = "iOrderStatusSearch"
    Public Shared ReadOnly iShimeDateFlg As String = "iShimeDateFlg"
    Public Shared ReadOnly iProductMasterFlg As String = "iProductMasterFlg"
    Public Shared ReadOnly iAutoInsertFlg As String = "iAutoInsertFlg"
    Public Shared ReadOnly iEmailFrom As String = "iEmailFrom"
    Public Shared ReadOnly iPrintSideMail As String = "iPrintSideMail"
    Public Shared ReadOnly iSendMailToShinseiUketsuke As String = "iSendMailToShinseiUketsuke"
    Public Shared ReadOnly iSendMailToShoninKanryo As String = "iSendMailToShoninKanryo"
    ''' <summary>
    ''' lHaisoType, like lHiyoFutan below, has the same text as MSK's field of that name.
    ''' OGM.lHaisoType and MSK.lHaisoType give equal strings, so which table is meant comes only
    ''' from the tableName used with it.
    ''' </summary>
    Public Shared ReadOnly lHaisoType As String = "lHaisoType"
    Public Shared ReadOnly iGenkoFlg As String = "iGenkoFlg"
    Public Shared ReadOnly iEditNewEmailRefFromADM As String = "iEditNewEmailRefFromADM"
    ''' <summary>
    ''' ippanRRK, MSDSearchFlg and scheduleDate each use their own casing, so that casing has to be
    ''' copied exactly wherever the string is written out again.
    ''' </summary>
    Public Shared ReadOnly ippanRRK As String = "ippanRRK"
    Public Shared ReadOnly MSDSearchFlg As String = "MSDSearchFlg"
    Public Shared ReadOnly scheduleDate As String = "scheduleDate"
    ''' <summary>
    ''' ShoninCheck_MSD and ShoninCheck_ADM differ only after the underscore.
    ''' </summary>
    Public Shared ReadOnly ShoninCheck_MSD As String = "ShoninCheck_MSD"
    Public Shared ReadOnly ShoninCheck_ADM As String = "ShoninCheck_ADM"
    Public Shared ReadOnly DelAtMark As String = "DelAtMark"
    ''' <summary>
    ''' The Password_ and AccountLock_ groups keep their underscores in the strings, so a name built
    ''' without the underscore would not match.
    ''' </summary>
    Public Shared ReadOnly Password_Length_min As String = "Password_Length_min"
    Public Shared ReadOnly Password_Length_max As String = "Password_Length_max"
    Public Shared ReadOnly Password_inputType_EStr As String = "Password_inputType_EStr"
    Public Shared ReadOnly Password_inputType_Num As String = "Password_inputType_Num"
    Public Shared ReadOnly Password_inputType_sym As String = "Password_inputType_sym"
    Public Shared ReadOnly Password_Limit_Date As String = "Password_Limit_Date"
    Public Shared ReadOnly AccountLock As String = "AccountLock"
    Public Shared ReadOnly AccountLock_count As String = "AccountLock_count"
    Public Shared ReadOnly AccountLock_minutes As String = "AccountLock_minutes"
    Public Shared ReadOnly iMaintenanceFlg As String = "iMaintenanceFlg"
    Public Shared ReadOnly iQuotationFlg As String = "iQuotationFlg"
    Public Shared ReadOnly iKyotenMasterFlg As String = "iKyotenMasterFlg"
    Public Shared ReadOnly iLoginRestriction As String = "iLoginRestriction"
    Public Shared ReadOnly salt As String = "salt"
    Public Shared ReadOnly iPBPlusConnect As String = "iPBPlusConnect"
    Public Shared ReadOnly sOshirase As String = "sOshirase"
    Public Shared ReadOnly iAcceptance As String = "iAcceptance"
    Public Shared ReadOnly iApprovalOnlyOwnShinsei As String = "iApprovalOnlyOwnShinsei"
    Public Shared ReadOnly iMSDImportNewADMPasswordPrefix As String = "iMSDImportNewADMPasswordPrefix"
    ''' <summary>
    ''' iUseAddType1 to iUseAddType3 start at 1 and have no form without a digit, which differs from
    ''' the sEMailForOrder set.
    ''' </summary>
    Public Shared ReadOnly iUseAddType1 As String = "iUseAddType1"
    Public Shared ReadOnly iUseAddType2 As String = "iUseAddType2"
    Public Shared ReadOnly iUseAddType3 As String = "iUseAddType3"
    Public Shared ReadOnly lADMNewADDLink As String = "lADMNewADDLink"
    Public Shared ReadOnly iMenCheck As String = "iMenCheck"
    Public Shared ReadOnly iMSDListCopyNew As String = "iMSDListCopyNew"
    Public Shared ReadOnly lEditChangeSyain As String = "lEditChangeSyain"
    Public Shared ReadOnly iGaikinFlg As String = "iGaikinFlg"
    Public Shared ReadOnly lApplyKanriID As String = "lApplyKanriID"
    Public Shared ReadOnly lDefaultOrderNum As String = "lDefaultOrderNum"
    Public Shared ReadOnly lHiyoFutan As String = "lHiyoFutan"
    Public Shared ReadOnly lMYSType As String = "lMYSType"
    Public Shared ReadOnly lPtnBunrui As String = "lPtnBunrui"
    Public Shared ReadOnly iHiyoCode As String = "iHiyoCode"
    Public Shared ReadOnly sBizRelateAPIKey As String = "sBizRelateAPIKey"
    Public Shared ReadOnly sBizRelateAppID As String = "sBizRelateAppID"
    Public Shared ReadOnly sBizRelateReturnURL As String = "sBizRelateReturnURL"
    Public Shared ReadOnly iChangePass As String = "iChangePass"
    ''' <summary>
    ''' iTokureiShinsei has the same text as PTM.iTokureiShinsei, while iTsujyoShinseiLevel appears
    ''' only in this structure.
    ''' </summary>
    Public Shared ReadOnly iTokureiShinsei As String = "iTokureiShinsei"
    Public Shared ReadOnly iTsujyoShinseiLevel As String = "iTsujyoShinseiLevel"
    Public Shared ReadOnly iBushoMaster As String = "iBushoMaster"
    ''' <summary>
    ''' sShimeHourExp and sShimeMinuteExp add "Exp" to the sShimeHour and sShimeMinute strings. The
    ''' ExtraExp pair puts "Extra" before "Exp", which gives four more distinct columns. iSeikyuExp
    ''' extends iSeikyu in the same way.
    ''' </summary>
    Public Shared ReadOnly sShimeHourExp As String = "sShimeHourExp"
    Public Shared ReadOnly sShimeMinuteExp As String = "sShimeMinuteExp"
    Public Shared ReadOnly sShimeHourExtraExp As String = "sShimeHourExtraExp"
    Public Shared ReadOnly sShimeMinuteExtraExp As String = "sShimeMinuteExtraExp"
    Public Shared ReadOnly iSeikyuExp As String = "iSeikyuExp"
    Public Shared ReadOnly sTollNo As String = "sTollNo"
    Public Shared ReadOnly sNoki As String = "sNoki"
End Structure
