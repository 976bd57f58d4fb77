Partial Public Class LocalizedText

    Public Shared ReadOnly Property OGM_Edit_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert005() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert006() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert007() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert008() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert009() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert010() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert011() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert012() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert013() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert013", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert014() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert014", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert015() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert015", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert016() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert016", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert017() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert017", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert018() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert018", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert019() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert019", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert020() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert020", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert021() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert021", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_alert022() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_alert022", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_CheckInputIppan() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_CheckInputIppan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_CheckInputNoEdit() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_CheckInputNoEdit", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_CheckInputShonin() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_CheckInputShonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_DelAtmark() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_DelAtmark", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_DelImportFlg() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_DelImportFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_DirectOrder1() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_DirectOrder1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_DirectOrder2() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_DirectOrder2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_GenkoFlg_Shonin() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_GenkoFlg_Shonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_GenkoImportFlg_Shonin() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_GenkoImportFlg_Shonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Help03() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Hidden() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Hidden", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_ImportFlg() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_ImportFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Length() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Length", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_LengthFrom() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_LengthFrom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_LockMinutes() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_LockMinutes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Mail01() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Mail01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_Mail02() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_Mail02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_MultiApproval() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_MultiApproval", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_View() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_View", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_PatternBunruiFlg() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_PatternBunruiFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_AuthEMail() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_AuthEMail", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_AuthID() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_AuthID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_AuthNameMei() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_AuthNameMei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_AuthNameSei() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_AuthNameSei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_AuthPassword() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_AuthPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_CompanyPassword() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_CompanyPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Description() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Description", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Do() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Do", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_DoNot() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_DoNot", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_EMail() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_EMail", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_EMailFrom() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_EMailFrom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_FirstPreview() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_FirstPreview", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Impossible() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Impossible", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ImpossibleWithJidori() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ImpossibleWithJidori", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringA() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringA", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringB() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringB", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringC() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringC", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringD() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringD", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringE() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringF() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringF", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringG() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringG", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringH() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringI() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringI", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringJ() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringJ", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringK() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringL() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringL", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringM() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringM", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringN() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InfoStringO() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InfoStringO", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InitDisplay() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InitDisplay", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_InitMenu() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_InitMenu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_LoginAuth() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_LoginAuth", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Menu() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Menu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuDescription() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuDescription", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuName() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringA() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringA", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringB() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringB", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringC() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringC", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringD() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringD", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringE() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringF() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringF", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringG() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringG", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringH() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringI() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringI", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringJ() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringJ", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringK() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringL() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringL", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringM() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringM", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringN() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MenuStringO() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MenuStringO", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi1() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi2_1() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi2_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi2_2() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi2_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi3() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi4_1() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi4_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi4_2() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi4_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_ModeOfRubi5() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_ModeOfRubi5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_MultiApproval() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_MultiApproval", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Name() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_OrderRrk() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_OrderRrk", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Password() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Password", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_Possible() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_Possible", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_RubiCheck() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_RubiCheck", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_RubiDetailText() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_RubiDetailText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_RubiWidth() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_RubiWidth", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_SystemAccount() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_SystemAccount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_TsujyoShinsei() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_TsujyoShinsei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_str_UserAccount() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_str_UserAccount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle03() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle04() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle05() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle06() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle06", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle07() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle07", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle08() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle08", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle09() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle09", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle10() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle10", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle11() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle11", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle12() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle12", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle13() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle13", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle14() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle14", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle15() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle15", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle16() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle16", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle17() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle17", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle18() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle18", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle19() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle19", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle20() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle20", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle21() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle21", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle22() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle22", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle23() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle23", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle24() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle24", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle25() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle25", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle26() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle26", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle27() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle27", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle28() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle28", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle29() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle29", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle30() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle30", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle31() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle31", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle32() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle32", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle33() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle33", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle34() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle34", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle35() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle35", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle36() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle36", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle37() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle37", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle38() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle38", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle39() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle39", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle40() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle40", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle41() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle41", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle42() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle42", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle43() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle43", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle44() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle44", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle45() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle45", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_SubTitle46() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_SubTitle46", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Title() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_True01() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_True01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_True02() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_True02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_Help01() As String
        Get
            Return ResourceManager.GetString("OGM_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("OGM_List_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_AddMasterFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_AddMasterFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_All() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_All", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_AllSyain() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_AllSyain", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Biblos() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Biblos", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_BiblosGaijiKanji() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_BiblosGaijiKanji", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_BiblosSenteiGaiji() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_BiblosSenteiGaiji", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_BizRelateAPIKey() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_BizRelateAPIKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_DelSyainImportFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_DelSyainImportFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_DirectOrder() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_DirectOrder", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_DisplayOff() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_DisplayOff", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_DisplayOn() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_DisplayOn", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_DispPreviewOnFirstTime() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_DispPreviewOnFirstTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Do() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Do", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_DoNot() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_DoNot", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_EMailForOrder() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_EMailForOrder", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_FontType() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_FontType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_GaijiFontType() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_GaijiFontType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_GenkoFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_GenkoFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_GenkoImportFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_GenkoImportFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_iKyotenMasterFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_iKyotenMasterFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Impossible() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Impossible", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_InputRestrictIppan() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_InputRestrictIppan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_InputRestrictShonin() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_InputRestrictShonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_InputRestrictTaget() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_InputRestrictTaget", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Invalid() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Invalid", resourceCulture)
        End Get
    End Property

End Class
