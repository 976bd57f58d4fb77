''' <summary>
''' Names of the columns of the card list (MSD joined with MSK), as ListMSD_PageBase compares them
''' with the list's column names. Each value is its own name; the action_ names are list columns
''' with no table column behind them.
''' </summary>
Public Class clsDefineDBTableName

    Public Class MSD
        Public Const sOrgaID As String = "sOrgaID"
        Public Const sSyainNo As String = "sSyainNo"
        Public Const sMeishiNo As String = "sMeishiNo"
        Public Const lKigawari As String = "lKigawari"
        Public Const lPrintSide As String = "lPrintSide"
        Public Const lOrderStatus As String = "lOrderStatus"
        Public Const lPAPR_MODE As String = "lPAPR_MODE"
        Public Const lHaisoType As String = "lHaisoType"
        Public Const dSCDAY As String = "dSCDAY"
        Public Const dMoskmDate As String = "dMoskmDate"
        Public Const dShinseiDate As String = "dShinseiDate"
        Public Const dApprovalDate As String = "dApprovalDate"
        Public Const sShinseiSyainNo As String = "sShinseiSyainNo"
        Public Const sShoninSyainNo As String = "sShoninSyainNo"
        Public Const sSeikyuSyainNo As String = "sSeikyuSyainNo"
        Public Const sOfficeCode As String = "sOfficeCode"
        Public Const sBikoHacchu As String = "sBikoHacchu"
        Public Const action_shinseiNm As String = "action_shinseiNm"
        Public Const action_change As String = "action_change"
        Public Const action_shohinNm As String = "action_shohinNm"
        Public Const action_Preview As String = "action_Preview"
        Public Const action_Edit As String = "action_Edit"
        Public Const action_HaisoType As String = "action_HaisoType"
        Public Const action_lPatternMDRT As String = "action_lPatternMDRT"
        Public Const action_DratatiaAgency As String = "action_DratatiaAgency"
        Public Const action_PatternName As String = "action_PatternName"
        Public Const action_OnlineMode As String = "action_OnlineMode"
        Public Const action_ShoninSyain As String = "action_ShoninSyain"
    End Class

    Public Class MSK
        Public Const sNameSei As String = "sNameSei"
        Public Const sNameMei As String = "sNameMei"
    End Class

End Class
