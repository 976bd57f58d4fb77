' Holds the RRK_EX table name and its column names as Shared ReadOnly strings, so other code
' refers to a column as RRK_EX.member instead of writing a literal. Every column string is
' identical to its field's identifier, and the table name equals the structure's name. The fields
' fall into groups that share a stem and differ only by a prefix or a numeric suffix: App_ and
' Own_ person fields, three numbered address slots, a front set with an ura_ copy, and numbered
' Free and Parts slots. There are no methods or instance fields and no call order to keep; only
' the string values matter.
Option Strict Off

''' <summary>
''' All members are Shared, so no instance is needed and each member is read as RRK_EX.name. Shared
''' ReadOnly fields are set once when the type initializes and cannot be reassigned afterwards.
''' Unlike Const values, callers read them from this assembly at run time instead of copying them in
''' when they compile.
''' </summary>
Public Structure RRK_EX
    ''' <summary>
    ''' tableName is the one member whose value is not its own identifier: RRK_EX.tableName yields
    ''' "RRK_EX", the structure's name, whereas RRK_EX.sOrderNo yields "sOrderNo". Changing a string
    ''' here changes the name every caller uses. Renaming a field without touching its string leaves
    ''' the name unchanged.
    ''' </summary>
    Public Shared ReadOnly tableName As String = "RRK_EX"
    ''' <summary>
    ''' nRowNo has the same string as tblSAPUser.nRowNo, so either member produces the identical
    ''' name.
    ''' </summary>
    Public Shared ReadOnly nRowNo As String = "nRowNo"
    Public Shared ReadOnly sOrderNo As String = "sOrderNo"
    ''' <summary>
    ''' sOrgaID and sSyainNo use the same strings as the members of those names in tblADMTmpRegist
    ''' and several other structures, so a name taken from either structure is the same text.
    ''' </summary>
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    Public Shared ReadOnly sMeishiNo As String = "sMeishiNo"
    Public Shared ReadOnly sOrgaName As String = "sOrgaName"
    ''' <summary>
    ''' The sApp_ group repeats the seven stems of the sOwn_ group below (Competence, Busho,
    ''' NameSei, NameMei, EMail, HiKanriID, KanriID) and adds OrgaID and SyainNo, which sOwn_ lacks.
    ''' The same seven stems appear unprefixed in tblADMTmpRegist. Each App name is that unprefixed
    ''' name with "App_" inserted after its first letter: "s" + "App_" + "EMail" gives "sApp_EMail".
    ''' </summary>
    Public Shared ReadOnly sApp_OrgaID As String = "sApp_OrgaID"
    Public Shared ReadOnly sApp_SyainNo As String = "sApp_SyainNo"
    Public Shared ReadOnly iApp_Competence As String = "iApp_Competence"
    Public Shared ReadOnly sApp_Busho As String = "sApp_Busho"
    Public Shared ReadOnly sApp_NameSei As String = "sApp_NameSei"
    Public Shared ReadOnly sApp_NameMei As String = "sApp_NameMei"
    Public Shared ReadOnly sApp_EMail As String = "sApp_EMail"
    Public Shared ReadOnly sApp_HiKanriID As String = "sApp_HiKanriID"
    Public Shared ReadOnly sApp_KanriID As String = "sApp_KanriID"
    Public Shared ReadOnly sMoskmContact As String = "sMoskmContact"
    ''' <summary>
    ''' The sOwn_ names follow the same insertion with "Own_", so "iCompetence" becomes
    ''' "iOwn_Competence". This group has no OrgaID or SyainNo column.
    ''' </summary>
    Public Shared ReadOnly iOwn_Competence As String = "iOwn_Competence"
    Public Shared ReadOnly sOwn_Busho As String = "sOwn_Busho"
    Public Shared ReadOnly sOwn_NameSei As String = "sOwn_NameSei"
    Public Shared ReadOnly sOwn_NameMei As String = "sOwn_NameMei"
    Public Shared ReadOnly sOwn_EMail As String = "sOwn_EMail"
    Public Shared ReadOnly sOwn_HiKanriID As String = "sOwn_HiKanriID"
    Public Shared ReadOnly sOwn_KanriID As String = "sOwn_KanriID"
    Public Shared ReadOnly lMoskmID As String = "lMoskmID"
    Public Shared ReadOnly dMoskmDate As String = "dMoskmDate"
    Public Shared ReadOnly lOrderStatus As String = "lOrderStatus"
    Public Shared ReadOnly sMoskmKaisyaNm As String = "sMoskmKaisyaNm"
    Public Shared ReadOnly sMoskmKaisyaBusyo As String = "sMoskmKaisyaBusyo"
    Public Shared ReadOnly sMoskmNameSei As String = "sMoskmNameSei"
    Public Shared ReadOnly sMoskmNameMei As String = "sMoskmNameMei"
    ''' <summary>
    ''' lPAPR_MODE, like dSCDAY below, is written partly in capitals, unlike its neighbours. The
    ''' string keeps that exact casing, so a case-sensitive comparison against "lPapr_Mode" would
    ''' not match.
    ''' </summary>
    Public Shared ReadOnly lPAPR_MODE As String = "lPAPR_MODE"
    Public Shared ReadOnly sBiko As String = "sBiko"
    Public Shared ReadOnly sBikoSeisaku As String = "sBikoSeisaku"
    Public Shared ReadOnly sDeliveryTo As String = "sDeliveryTo"
    Public Shared ReadOnly dLastPrintDate As String = "dLastPrintDate"
    Public Shared ReadOnly lMoskmNum As String = "lMoskmNum"
    Public Shared ReadOnly sBusho As String = "sBusho"
    Public Shared ReadOnly dSCDAY As String = "dSCDAY"
    Public Shared ReadOnly dHasoDate As String = "dHasoDate"
    Public Shared ReadOnly lTantoID As String = "lTantoID"
    Public Shared ReadOnly sBikoHacchu As String = "sBikoHacchu"
    ' 2011/11/07 以下、作業項目90（詳細画面修正）で追加----------START
    Public Shared ReadOnly lGenkoID As String = "lGenkoID"
    ''' <summary>
    ''' lGenkoID and lPatternID head a set of fields that is repeated below with an "ura_" prefix.
    ''' Each value there is exactly "ura_" &amp; the value here, for example "ura_" &amp;
    ''' "sKaisyaNm" = "ura_sKaisyaNm". Two exceptions break the pairing: the sTelFaxA–C names have
    ''' no ura_ counterpart, and ura_lNumChgMode has none on this side.
    ''' </summary>
    Public Shared ReadOnly lPatternID As String = "lPatternID"
    Public Shared ReadOnly sKaisyaNm As String = "sKaisyaNm"
    Public Shared ReadOnly sSosikiNm As String = "sSosikiNm"
    Public Shared ReadOnly sBusyoNm1 As String = "sBusyoNm1"
    Public Shared ReadOnly sBusyoNm2 As String = "sBusyoNm2"
    Public Shared ReadOnly sBusyoNm3 As String = "sBusyoNm3"
    Public Shared ReadOnly sYakuNm1 As String = "sYakuNm1"
    Public Shared ReadOnly sYakuNm2 As String = "sYakuNm2"
    Public Shared ReadOnly sSikakuNm1 As String = "sSikakuNm1"
    Public Shared ReadOnly sSikakuNm2 As String = "sSikakuNm2"
    Public Shared ReadOnly sRubiSei As String = "sRubiSei"
    Public Shared ReadOnly sRubiMei As String = "sRubiMei"
    Public Shared ReadOnly sNameSei As String = "sNameSei"
    Public Shared ReadOnly sNameMei As String = "sNameMei"
    ''' <summary>
    ''' The Keitai trio, like the Email trio below, starts with a name that has no digit: sKeitai,
    ''' sKeitai2, sKeitai3. Building "sKeitai" &amp; n therefore gives a declared name only for n =
    ''' 2 and 3. For n = 1 it produces "sKeitai1", which is not declared.
    ''' </summary>
    Public Shared ReadOnly sKeitai As String = "sKeitai"
    Public Shared ReadOnly sKeitai2 As String = "sKeitai2"
    Public Shared ReadOnly sKeitai3 As String = "sKeitai3"
    Public Shared ReadOnly sPasoID As String = "sPasoID"
    Public Shared ReadOnly sEmail As String = "sEmail"
    Public Shared ReadOnly sEmail2 As String = "sEmail2"
    Public Shared ReadOnly sEmail3 As String = "sEmail3"
    Public Shared ReadOnly sVmail As String = "sVmail"
    Public Shared ReadOnly sURL As String = "sURL"
    ''' <summary>
    ''' sFree1 through sFree10 are numbered without gaps, so "sFree" &amp; n matches for every n
    ''' from 1 to 10. Because "sFree1" is also the start of "sFree10", matching by prefix instead of
    ''' by whole string picks up both.
    ''' </summary>
    Public Shared ReadOnly sFree1 As String = "sFree1"
    Public Shared ReadOnly sFree2 As String = "sFree2"
    Public Shared ReadOnly sFree3 As String = "sFree3"
    Public Shared ReadOnly sFree4 As String = "sFree4"
    Public Shared ReadOnly sFree5 As String = "sFree5"
    Public Shared ReadOnly sFree6 As String = "sFree6"
    Public Shared ReadOnly sFree7 As String = "sFree7"
    Public Shared ReadOnly sFree8 As String = "sFree8"
    Public Shared ReadOnly sFree9 As String = "sFree9"
    Public Shared ReadOnly sFree10 As String = "sFree10"
    Public Shared ReadOnly sGaiji As String = "sGaiji"
    Public Shared ReadOnly sJidori As String = "sJidori"
    ''' <summary>
    ''' Three address slots follow, told apart only by the trailing digit 1, 2 or 3. Each slot has
    ''' the same eleven stems: AddressNm, Yubin, AddressA–C, TelA, TelB, Fax and TelFaxD–F. For slot
    ''' 2, "sYubin" &amp; 2 gives "sYubin2". tblADMlinkADR declares the same three slots with
    ''' identical strings, while tblAddMaster has only slot 1.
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
    '' CSV入出力の見出し名（clsAboutCSV.ConvertColumnList で sTelA*, sTelB*, sFax* と対応）
    Public Shared ReadOnly sTelFaxA1 As String = "sTelFaxA1"
    ''' <summary>
    ''' None of the nine sTelFaxA–C names appears in the ura_ block, in tblADMlinkADR or in
    ''' tblAddMaster. Those places carry only the sTelA, sTelB and sFax forms.
    ''' </summary>
    Public Shared ReadOnly sTelFaxB1 As String = "sTelFaxB1"
    Public Shared ReadOnly sTelFaxC1 As String = "sTelFaxC1"
    Public Shared ReadOnly sTelFaxA2 As String = "sTelFaxA2"
    Public Shared ReadOnly sTelFaxB2 As String = "sTelFaxB2"
    Public Shared ReadOnly sTelFaxC2 As String = "sTelFaxC2"
    Public Shared ReadOnly sTelFaxA3 As String = "sTelFaxA3"
    Public Shared ReadOnly sTelFaxB3 As String = "sTelFaxB3"
    Public Shared ReadOnly sTelFaxC3 As String = "sTelFaxC3"
    ''' <summary>
    ''' sParts1 to sParts10 follow the same gap-free numbering as sFree, and "sParts1" is likewise a
    ''' prefix of "sParts10". Every name through sPartsSentaku4 begins with "sParts", so a
    ''' StartsWith("sParts") test also catches sPartsKoyu and the four sPartsSentaku names.
    ''' </summary>
    Public Shared ReadOnly sParts1 As String = "sParts1"
    Public Shared ReadOnly sParts2 As String = "sParts2"
    Public Shared ReadOnly sParts3 As String = "sParts3"
    Public Shared ReadOnly sParts4 As String = "sParts4"
    Public Shared ReadOnly sParts5 As String = "sParts5"
    Public Shared ReadOnly sParts6 As String = "sParts6"
    Public Shared ReadOnly sParts7 As String = "sParts7"
    Public Shared ReadOnly sParts8 As String = "sParts8"
    Public Shared ReadOnly sParts9 As String = "sParts9"
    Public Shared ReadOnly sParts10 As String = "sParts10"
    Public Shared ReadOnly sPartsKoyu As String = "sPartsKoyu"
    Public Shared ReadOnly sPartsSentaku1 As String = "sPartsSentaku1"
    Public Shared ReadOnly sPartsSentaku2 As String = "sPartsSentaku2"
    Public Shared ReadOnly sPartsSentaku3 As String = "sPartsSentaku3"
    Public Shared ReadOnly sPartsSentaku4 As String = "sPartsSentaku4"
    Public Shared ReadOnly sPatternName As String = "sPatternName"
    Public Shared ReadOnly sPatternFile As String = "sPatternFile"
    ' 追加（裏面）
    Public Shared ReadOnly ura_lGenkoID As String = "ura_lGenkoID"
    ''' <summary>
    ''' The order here follows the block above entry for entry, with two differences.
    ''' ura_lNumChgMode is inserted after ura_sFree10, and no ura_sTelFaxA–C names follow
    ''' ura_sTelFaxF3.
    ''' </summary>
    Public Shared ReadOnly ura_lPatternID As String = "ura_lPatternID"
    Public Shared ReadOnly ura_sKaisyaNm As String = "ura_sKaisyaNm"
    Public Shared ReadOnly ura_sSosikiNm As String = "ura_sSosikiNm"
    Public Shared ReadOnly ura_sBusyoNm1 As String = "ura_sBusyoNm1"
    Public Shared ReadOnly ura_sBusyoNm2 As String = "ura_sBusyoNm2"
    Public Shared ReadOnly ura_sBusyoNm3 As String = "ura_sBusyoNm3"
    Public Shared ReadOnly ura_sYakuNm1 As String = "ura_sYakuNm1"
    Public Shared ReadOnly ura_sYakuNm2 As String = "ura_sYakuNm2"
    Public Shared ReadOnly ura_sSikakuNm1 As String = "ura_sSikakuNm1"
    Public Shared ReadOnly ura_sSikakuNm2 As String = "ura_sSikakuNm2"
    Public Shared ReadOnly ura_sRubiSei As String = "ura_sRubiSei"
    Public Shared ReadOnly ura_sRubiMei As String = "ura_sRubiMei"
    Public Shared ReadOnly ura_sNameSei As String = "ura_sNameSei"
    Public Shared ReadOnly ura_sNameMei As String = "ura_sNameMei"
    Public Shared ReadOnly ura_sKeitai As String = "ura_sKeitai"
    Public Shared ReadOnly ura_sKeitai2 As String = "ura_sKeitai2"
    Public Shared ReadOnly ura_sKeitai3 As String = "ura_sKeitai3"
    Public Shared ReadOnly ura_sPasoID As String = "ura_sPasoID"
    Public Shared ReadOnly ura_sEmail As String = "ura_sEmail"
    Public Shared ReadOnly ura_sEmail2 As String = "ura_sEmail2"
    Public Shared ReadOnly ura_sEmail3 As String = "ura_sEmail3"
    Public Shared ReadOnly ura_sVmail As String = "ura_sVmail"
    Public Shared ReadOnly ura_sURL As String = "ura_sURL"
    Public Shared ReadOnly ura_sFree1 As String = "ura_sFree1"
    Public Shared ReadOnly ura_sFree2 As String = "ura_sFree2"
    Public Shared ReadOnly ura_sFree3 As String = "ura_sFree3"
    Public Shared ReadOnly ura_sFree4 As String = "ura_sFree4"
    Public Shared ReadOnly ura_sFree5 As String = "ura_sFree5"
    Public Shared ReadOnly ura_sFree6 As String = "ura_sFree6"
    Public Shared ReadOnly ura_sFree7 As String = "ura_sFree7"
    Public Shared ReadOnly ura_sFree8 As String = "ura_sFree8"
    Public Shared ReadOnly ura_sFree9 As String = "ura_sFree9"
    Public Shared ReadOnly ura_sFree10 As String = "ura_sFree10"
    ''' <summary>
    ''' ura_lNumChgMode is the one name in this block with no unprefixed partner in this structure.
    ''' Stripping "ura_" from it yields "lNumChgMode", which RRK_EX does not declare.
    ''' </summary>
    Public Shared ReadOnly ura_lNumChgMode As String = "ura_lNumChgMode"
    Public Shared ReadOnly ura_sGaiji As String = "ura_sGaiji"
    Public Shared ReadOnly ura_sJidori As String = "ura_sJidori"
    Public Shared ReadOnly ura_sAddressNm1 As String = "ura_sAddressNm1"
    Public Shared ReadOnly ura_sYubin1 As String = "ura_sYubin1"
    Public Shared ReadOnly ura_sAddressA1 As String = "ura_sAddressA1"
    Public Shared ReadOnly ura_sAddressB1 As String = "ura_sAddressB1"
    Public Shared ReadOnly ura_sAddressC1 As String = "ura_sAddressC1"
    Public Shared ReadOnly ura_sTelA1 As String = "ura_sTelA1"
    Public Shared ReadOnly ura_sTelB1 As String = "ura_sTelB1"
    Public Shared ReadOnly ura_sFax1 As String = "ura_sFax1"
    Public Shared ReadOnly ura_sTelFaxD1 As String = "ura_sTelFaxD1"
    Public Shared ReadOnly ura_sTelFaxE1 As String = "ura_sTelFaxE1"
    Public Shared ReadOnly ura_sTelFaxF1 As String = "ura_sTelFaxF1"
    Public Shared ReadOnly ura_sAddressNm2 As String = "ura_sAddressNm2"
    Public Shared ReadOnly ura_sYubin2 As String = "ura_sYubin2"
    Public Shared ReadOnly ura_sAddressA2 As String = "ura_sAddressA2"
    Public Shared ReadOnly ura_sAddressB2 As String = "ura_sAddressB2"
    Public Shared ReadOnly ura_sAddressC2 As String = "ura_sAddressC2"
    Public Shared ReadOnly ura_sTelA2 As String = "ura_sTelA2"
    Public Shared ReadOnly ura_sTelB2 As String = "ura_sTelB2"
    Public Shared ReadOnly ura_sFax2 As String = "ura_sFax2"
    Public Shared ReadOnly ura_sTelFaxD2 As String = "ura_sTelFaxD2"
    Public Shared ReadOnly ura_sTelFaxE2 As String = "ura_sTelFaxE2"
    Public Shared ReadOnly ura_sTelFaxF2 As String = "ura_sTelFaxF2"
    Public Shared ReadOnly ura_sAddressNm3 As String = "ura_sAddressNm3"
    Public Shared ReadOnly ura_sYubin3 As String = "ura_sYubin3"
    Public Shared ReadOnly ura_sAddressA3 As String = "ura_sAddressA3"
    Public Shared ReadOnly ura_sAddressB3 As String = "ura_sAddressB3"
    Public Shared ReadOnly ura_sAddressC3 As String = "ura_sAddressC3"
    Public Shared ReadOnly ura_sTelA3 As String = "ura_sTelA3"
    Public Shared ReadOnly ura_sTelB3 As String = "ura_sTelB3"
    Public Shared ReadOnly ura_sFax3 As String = "ura_sFax3"
    Public Shared ReadOnly ura_sTelFaxD3 As String = "ura_sTelFaxD3"
    Public Shared ReadOnly ura_sTelFaxE3 As String = "ura_sTelFaxE3"
    Public Shared ReadOnly ura_sTelFaxF3 As String = "ura_sTelFaxF3"
    Public Shared ReadOnly ura_sParts1 As String = "ura_sParts1"
    Public Shared ReadOnly ura_sParts2 As String = "ura_sParts2"
    Public Shared ReadOnly ura_sParts3 As String = "ura_sParts3"
    Public Shared ReadOnly ura_sParts4 As String = "ura_sParts4"
    Public Shared ReadOnly ura_sParts5 As String = "ura_sParts5"
    Public Shared ReadOnly ura_sParts6 As String = "ura_sParts6"
    Public Shared ReadOnly ura_sParts7 As String = "ura_sParts7"
    Public Shared ReadOnly ura_sParts8 As String = "ura_sParts8"
    Public Shared ReadOnly ura_sParts9 As String = "ura_sParts9"
    Public Shared ReadOnly ura_sParts10 As String = "ura_sParts10"
    Public Shared ReadOnly ura_sPartsKoyu As String = "ura_sPartsKoyu"
    Public Shared ReadOnly ura_sPartsSentaku1 As String = "ura_sPartsSentaku1"
    Public Shared ReadOnly ura_sPartsSentaku2 As String = "ura_sPartsSentaku2"
    Public Shared ReadOnly ura_sPartsSentaku3 As String = "ura_sPartsSentaku3"
    Public Shared ReadOnly ura_sPartsSentaku4 As String = "ura_sPartsSentaku4"
    Public Shared ReadOnly ura_sPatternName As String = "ura_sPatternName"
    Public Shared ReadOnly ura_sPatternFile As String = "ura_sPatternFile"
    ' 2011/11/07 ここまで作業項目90（詳細画面修正）で追加----------END
    ' 20120319 追加 ↓
    Public Shared ReadOnly sShinseiSyainNo As String = "sShinseiSyainNo"
    ''' <summary>
    ''' lPrice uses the same string as tblHaiso.lPrice and tblPriceTable.lPrice, and sSeikyuCode and
    ''' sSeikyuName match tblSeikyu's members.
    ''' </summary>
    Public Shared ReadOnly lPrice As String = "lPrice"
    Public Shared ReadOnly sSeikyuCode As String = "sSeikyuCode"
    Public Shared ReadOnly sSeikyuName As String = "sSeikyuName"
    Public Shared ReadOnly lState As String = "lState"
    Public Shared ReadOnly sUketsukeNameSei As String = "sUketsukeNameSei"
    Public Shared ReadOnly sUketsukeNameMei As String = "sUketsukeNameMei"
    Public Shared ReadOnly lKigawari As String = "lKigawari"
    ''' <summary>
    ''' sHaisoCode, sHaisoName and lHaisoType match tblHaiso's strings. The remaining Haiso columns
    ''' here carry an extra Haiso stem (sHaisoSendName, sHaisoYubin, sHaisoAdd1–3), where tblHaiso
    ''' uses sSendName, sYubin and sAdd1–3. Those names therefore do not line up one to one by text.
    ''' </summary>
    Public Shared ReadOnly sHaisoCode As String = "sHaisoCode"
    Public Shared ReadOnly sHaisoName As String = "sHaisoName"
    Public Shared ReadOnly sHaisoSendName As String = "sHaisoSendName"
    Public Shared ReadOnly sHaisoYubin As String = "sHaisoYubin"
    Public Shared ReadOnly sHaisoAdd1 As String = "sHaisoAdd1"
    Public Shared ReadOnly sHaisoAdd2 As String = "sHaisoAdd2"
    Public Shared ReadOnly sHaisoAdd3 As String = "sHaisoAdd3"
    Public Shared ReadOnly sHaisoContact As String = "sHaisoContact"
    Public Shared ReadOnly lHaisoType As String = "lHaisoType"
    ''' <summary>
    ''' delFlg begins without the lowercase letter that starts most names here; its string is
    ''' exactly "delFlg".
    ''' </summary>
    Public Shared ReadOnly delFlg As String = "delFlg"
    Public Shared ReadOnly sGUID As String = "sGUID"
    Public Shared ReadOnly iDeliveryRecord As String = "iDeliveryRecord"
    Public Shared ReadOnly iDelivered As String = "iDelivered"
    Public Shared ReadOnly iAcceptance As String = "iAcceptance"
    Public Shared ReadOnly sAcceptanceSyainNo As String = "sAcceptanceSyainNo"
    Public Shared ReadOnly dAcceptanceDate As String = "dAcceptanceDate"
    Public Shared ReadOnly iCancelAcceptance As String = "iCancelAcceptance"
    Public Shared ReadOnly dCancelAcceptanceDate As String = "dCancelAcceptanceDate"
    Public Shared ReadOnly iMailSend As String = "iMailSend"
    ''' <summary>
    ''' Casing varies within this group: sPTorderNo and sPTorderSEQ use "PTorder", while
    ''' iPTOrderNum, dPTOrderTanka and iPTOrderPrice use "PTOrder". Each string must be reproduced
    ''' exactly wherever names are compared case-sensitively.
    ''' </summary>
    Public Shared ReadOnly sPTorderNo As String = "sPTorderNo"
    Public Shared ReadOnly sPTorderSEQ As String = "sPTorderSEQ"
    Public Shared ReadOnly iPTOrderNum As String = "iPTOrderNum"
    Public Shared ReadOnly dPTOrderTanka As String = "dPTOrderTanka"
    Public Shared ReadOnly iPTOrderPrice As String = "iPTOrderPrice"
    Public Shared ReadOnly sGenkaCode As String = "sGenkaCode"
    Public Shared ReadOnly sSeikyuSyainNo As String = "sSeikyuSyainNo"
    ''' <summary>
    ''' sKyotenCode matches tblSelPrtPermission.sKyotenCode. sProductCode below matches the member
    ''' of that name in tblProduct, tblPriceTable and tblProductPTM.
    ''' </summary>
    Public Shared ReadOnly sKyotenCode As String = "sKyotenCode"
    Public Shared ReadOnly sKyotenName As String = "sKyotenName"
    Public Shared ReadOnly lHiyoFutan As String = "lHiyoFutan"
    Public Shared ReadOnly sProductCode As String = "sProductCode"
    Public Shared ReadOnly lOnlineMode As String = "lOnlineMode"
    Public Shared ReadOnly sBumonCode As String = "sBumonCode"
    Public Shared ReadOnly sTantouNo As String = "sTantouNo"
    Public Shared ReadOnly sKanriCode As String = "sKanriCode"
    Public Shared ReadOnly sKakariCode As String = "sKakariCode"
    Public Shared ReadOnly sMiddleApprovalSyainNo As String = "sMiddleApprovalSyainNo"
    Public Shared ReadOnly sTempFileName As String = "sTempFileName"
    Public Shared ReadOnly lTempFileFlg As String = "lTempFileFlg"
    Public Shared ReadOnly dHasoLimitDate As String = "dHasoLimitDate"
    ''' <summary>
    ''' The sShinseiInfo names form a group separate from sShinseiSyainNo declared earlier, and
    ''' sShinseiInfoSyainNo and sShinseiSyainNo are different strings.
    ''' </summary>
    Public Shared ReadOnly sShinseiInfoSyainNo As String = "sShinseiInfoSyainNo"
    Public Shared ReadOnly sShinseiInfoNameSei As String = "sShinseiInfoNameSei"
    Public Shared ReadOnly sShinseiInfoNameMei As String = "sShinseiInfoNameMei"
    Public Shared ReadOnly sShinseiInfoEMail As String = "sShinseiInfoEMail"
End Structure
