''' <summary>
''' Collects the "MSK" table name and its column names as public shared read-only strings whose
''' values repeat their field names. They are Shared ReadOnly rather than Const, so they are read at
''' run time and cannot be used where Visual Basic needs a constant, such as an attribute argument.
''' There are no instance members, so an MSK value holds nothing.
''' </summary>
Public Structure MSK
    Public Shared ReadOnly tableName As String = "MSK"
    Public Shared ReadOnly lMoskmID As String = "lMoskmID"
    Public Shared ReadOnly dMoskmDate As String = "dMoskmDate"
    Public Shared ReadOnly sMoskmKaisyaNm As String = "sMoskmKaisyaNm"
    Public Shared ReadOnly sMoskmKaisyaBusyo As String = "sMoskmKaisyaBusyo"
    Public Shared ReadOnly sMoskmNameSei As String = "sMoskmNameSei"
    Public Shared ReadOnly sMoskmNameMei As String = "sMoskmNameMei"
    Public Shared ReadOnly lGenkoID As String = "lGenkoID"
    Public Shared ReadOnly sBiko As String = "sBiko"
    Public Shared ReadOnly dLastPrintDate As String = "dLastPrintDate"
    Public Shared ReadOnly lMoskmNum As String = "lMoskmNum"
    Public Shared ReadOnly lTantoID As String = "lTantoID"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"
    Public Shared ReadOnly sMeishiNo As String = "sMeishiNo"
    Public Shared ReadOnly lOrderStatus As String = "lOrderStatus"
    Public Shared ReadOnly sBikoSeisaku As String = "sBikoSeisaku"
    ''' <summary>
    ''' sHaisoCode and the other sHaiso columns are separate names. The address columns run from
    ''' sHaisoAdd1 to sHaisoAdd3 and have no member without a digit.
    ''' </summary>
    Public Shared ReadOnly sHaisoCode As String = "sHaisoCode"
    Public Shared ReadOnly sBusho As String = "sBusho"
    Public Shared ReadOnly dSCDAY As String = "dSCDAY"
    Public Shared ReadOnly sBikoHacchu As String = "sBikoHacchu"
    Public Shared ReadOnly dHasoDate As String = "dHasoDate"
    Public Shared ReadOnly lApproval As String = "lApproval"
    ''' <summary>
    ''' sShinseiSyainNo, sShoninSyainNo, sApprovalSyainNo, sSeikyuSyainNo and sMiddleApprovalSyainNo
    ''' all end in "SyainNo", yet each is its own column, so a lookup has to use the exact field and
    ''' not build the name from the shared ending.
    ''' </summary>
    Public Shared ReadOnly sShinseiSyainNo As String = "sShinseiSyainNo"
    Public Shared ReadOnly sShoninSyainNo As String = "sShoninSyainNo"
    Public Shared ReadOnly sHaisoName As String = "sHaisoName"
    Public Shared ReadOnly sHaisoAdd1 As String = "sHaisoAdd1"
    Public Shared ReadOnly sHaisoAdd2 As String = "sHaisoAdd2"
    Public Shared ReadOnly sHaisoAdd3 As String = "sHaisoAdd3"
    Public Shared ReadOnly sHaisoContact As String = "sHaisoContact"
    Public Shared ReadOnly sSeikyuCode As String = "sSeikyuCode"
    Public Shared ReadOnly sHaisoSendName As String = "sHaisoSendName"
    Public Shared ReadOnly sHaisoYubin As String = "sHaisoYubin"
    Public Shared ReadOnly dShinseiDate As String = "dShinseiDate"
    Public Shared ReadOnly sApprovalSyainNo As String = "sApprovalSyainNo"
    Public Shared ReadOnly lPAPR_MODE As String = "lPAPR_MODE"
    ''' <summary>
    ''' lHaisoType and lHiyoFutan have the same text as the OGM fields of those names, so the
    ''' strings are equal and only the tableName used with them tells the tables apart.
    ''' </summary>
    Public Shared ReadOnly lHaisoType As String = "lHaisoType"
    Public Shared ReadOnly lKigawari As String = "lKigawari"
    Public Shared ReadOnly sSeikyuName As String = "sSeikyuName"
    Public Shared ReadOnly sGenkaCode As String = "sGenkaCode"
    Public Shared ReadOnly sSeikyuSyainNo As String = "sSeikyuSyainNo"
    Public Shared ReadOnly dApprovalDate As String = "dApprovalDate"
    Public Shared ReadOnly lHiyoFutan As String = "lHiyoFutan"
    ''' <summary>
    ''' sKyotenCode and sKyotenName hold the same strings as the fields of those names in
    ''' KyotenMasterMYTable, so the same text names the column in both tables.
    ''' </summary>
    Public Shared ReadOnly sKyotenCode As String = "sKyotenCode"
    Public Shared ReadOnly sKyotenName As String = "sKyotenName"
    Public Shared ReadOnly lOnlineMode As String = "lOnlineMode"
    Public Shared ReadOnly sMiddleApprovalSyainNo As String = "sMiddleApprovalSyainNo"
    ''' <summary>
    ''' sShinseiInfoSyainNo differs from sShinseiSyainNo only by "Info", so the two are different
    ''' columns and must not be swapped.
    ''' </summary>
    Public Shared ReadOnly sShinseiInfoSyainNo As String = "sShinseiInfoSyainNo"
    Public Shared ReadOnly sShinseiInfoNameSei As String = "sShinseiInfoNameSei"
    Public Shared ReadOnly sShinseiInfoNameMei As String = "sShinseiInfoNameMei"
    Public Shared ReadOnly sShinseiInfoEMail As String = "sShinseiInfoEMail"


End Structure
