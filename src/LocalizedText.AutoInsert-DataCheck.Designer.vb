Partial Public Class LocalizedText

    Public Shared ReadOnly Property AutoInsert_Master_Title() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Register_Confirm() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Register_Confirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_Search_Title() As String
        Get
            Return ResourceManager.GetString("AutoInsert_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_AfterConvert() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_AfterConvert", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_AfterConvert2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_AfterConvert2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_AfterConvert3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_AfterConvert3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_BeforeConvert() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_BeforeConvert", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_BeforeConvert2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_BeforeConvert2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_BeforeConvert3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_BeforeConvert3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_DBName() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_DBName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_DBName2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_DBName2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_DBName3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_DBName3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Mode() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Mode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Mode1() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Mode1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Mode2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Mode2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Mode3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Mode3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Omote1() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Omote1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Omote2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Omote2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Omote3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Omote3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_UpdateDBName() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_UpdateDBName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_UpdateDBName2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_UpdateDBName2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_UpdateDBName3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_UpdateDBName3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Ura1() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Ura1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Ura2() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Ura2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoInsert_str_Ura3() As String
        Get
            Return ResourceManager.GetString("AutoInsert_str_Ura3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_List_Help() As String
        Get
            Return ResourceManager.GetString("Busho_List_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_List_Title() As String
        Get
            Return ResourceManager.GetString("Busho_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_Search_Help() As String
        Get
            Return ResourceManager.GetString("Busho_Search_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_Search_Title() As String
        Get
            Return ResourceManager.GetString("Busho_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_SelectMsg() As String
        Get
            Return ResourceManager.GetString("Busho_SelectMsg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Busho_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Busho_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Busho_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Busho_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Edit_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Edit_Title() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Export_Title() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_List_Help01() As String
        Get
            Return ResourceManager.GetString("BushoMaster_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("BushoMaster_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_List_Title() As String
        Get
            Return ResourceManager.GetString("BushoMaster_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Master_Title() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Search_Help01() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Search_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_Search_Title() As String
        Get
            Return ResourceManager.GetString("BushoMaster_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sID() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sOmoteData1() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sOmoteData1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sOmoteData2() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sOmoteData2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sOmoteData3() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sOmoteData3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sOmoteData4() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sOmoteData4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sOmoteData5() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sOmoteData5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sUraData1() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sUraData1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sUraData2() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sUraData2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sUraData3() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sUraData3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sUraData4() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sUraData4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_sUraData5() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_sUraData5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BushoMaster_str_userfile() As String
        Get
            Return ResourceManager.GetString("BushoMaster_str_userfile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property bushoName() As String
        Get
            Return ResourceManager.GetString("bushoName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cancel_PageBase_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Cancel_PageBase_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cancel_PageBase_Msg_Success() As String
        Get
            Return ResourceManager.GetString("Cancel_PageBase_Msg_Success", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cancel_PageBase_Title() As String
        Get
            Return ResourceManager.GetString("Cancel_PageBase_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Button_Login() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Button_Login", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Edit_Title() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("ChangePassword_Msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_Help01() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_Help02() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_Help03() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_Help04() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_Help04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_Help05() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_Help05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_Help06() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_Help06", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_NewPassword() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_NewPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_NewPassword_re() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_NewPassword_re", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_OldPassword() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_OldPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePassword_str_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ChangePassword_str_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangePasswordReg_str_Help() As String
        Get
            Return ResourceManager.GetString("ChangePasswordReg_str_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property clsPreview_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("clsPreview_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property clsPreview_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("clsPreview_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Column_QRType_Contact() As String
        Get
            Return ResourceManager.GetString("Column_QRType_Contact", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Column_QRType_LINE() As String
        Get
            Return ResourceManager.GetString("Column_QRType_LINE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Column_QRType_Memo() As String
        Get
            Return ResourceManager.GetString("Column_QRType_Memo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Column_QRType_URL() As String
        Get
            Return ResourceManager.GetString("Column_QRType_URL", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Column_QRType_vCard() As String
        Get
            Return ResourceManager.GetString("Column_QRType_vCard", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Back() As String
        Get
            Return ResourceManager.GetString("Common_Back", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_AllCancel() As String
        Get
            Return ResourceManager.GetString("Common_Button_AllCancel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_AllSelect() As String
        Get
            Return ResourceManager.GetString("Common_Button_AllSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Back() As String
        Get
            Return ResourceManager.GetString("Common_Button_Back", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_BackList() As String
        Get
            Return ResourceManager.GetString("Common_Button_BackList", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Change() As String
        Get
            Return ResourceManager.GetString("Common_Button_Change", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Clear() As String
        Get
            Return ResourceManager.GetString("Common_Button_Clear", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Close() As String
        Get
            Return ResourceManager.GetString("Common_Button_Close", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Delete() As String
        Get
            Return ResourceManager.GetString("Common_Button_Delete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_DelImport() As String
        Get
            Return ResourceManager.GetString("Common_Button_DelImport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Edit() As String
        Get
            Return ResourceManager.GetString("Common_Button_Edit", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Export() As String
        Get
            Return ResourceManager.GetString("Common_Button_Export", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Import() As String
        Get
            Return ResourceManager.GetString("Common_Button_Import", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_NewProc() As String
        Get
            Return ResourceManager.GetString("Common_Button_NewProc", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_reEdit() As String
        Get
            Return ResourceManager.GetString("Common_Button_reEdit", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Register() As String
        Get
            Return ResourceManager.GetString("Common_Button_Register", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_ReSearch() As String
        Get
            Return ResourceManager.GetString("Common_Button_ReSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Reset() As String
        Get
            Return ResourceManager.GetString("Common_Button_Reset", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Search() As String
        Get
            Return ResourceManager.GetString("Common_Button_Search", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Select() As String
        Get
            Return ResourceManager.GetString("Common_Button_Select", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Button_Upload() As String
        Get
            Return ResourceManager.GetString("Common_Button_Upload", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseBackMenu() As String
        Get
            Return ResourceManager.GetString("Common_caseBackMenu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseDelete() As String
        Get
            Return ResourceManager.GetString("Common_caseDelete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseDelImport() As String
        Get
            Return ResourceManager.GetString("Common_caseDelImport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseEditBack() As String
        Get
            Return ResourceManager.GetString("Common_caseEditBack", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseEditDelete() As String
        Get
            Return ResourceManager.GetString("Common_caseEditDelete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseEditRegister() As String
        Get
            Return ResourceManager.GetString("Common_caseEditRegister", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseExport() As String
        Get
            Return ResourceManager.GetString("Common_caseExport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseImport() As String
        Get
            Return ResourceManager.GetString("Common_caseImport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseListBack() As String
        Get
            Return ResourceManager.GetString("Common_caseListBack", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseNewProc() As String
        Get
            Return ResourceManager.GetString("Common_caseNewProc", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_casereEdit() As String
        Get
            Return ResourceManager.GetString("Common_casereEdit", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseRegister() As String
        Get
            Return ResourceManager.GetString("Common_caseRegister", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseReSearch() As String
        Get
            Return ResourceManager.GetString("Common_caseReSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseSearchOrNew() As String
        Get
            Return ResourceManager.GetString("Common_caseSearchOrNew", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_caseSignUp() As String
        Get
            Return ResourceManager.GetString("Common_caseSignUp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_description() As String
        Get
            Return ResourceManager.GetString("Common_description", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Edit_subTitle01() As String
        Get
            Return ResourceManager.GetString("Common_Edit_subTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Help() As String
        Get
            Return ResourceManager.GetString("Common_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_InputFile() As String
        Get
            Return ResourceManager.GetString("Common_InputFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Logout() As String
        Get
            Return ResourceManager.GetString("Common_Logout", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert005() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert006() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert007() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert008() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert009() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert010() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert011() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert012() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert013() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert013", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert014() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert014", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert015() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert015", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_alert016() As String
        Get
            Return ResourceManager.GetString("Common_Msg_alert016", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_DelImport01() As String
        Get
            Return ResourceManager.GetString("Common_Msg_DelImport01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_DelImport02() As String
        Get
            Return ResourceManager.GetString("Common_Msg_DelImport02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err005() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err006() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err007() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err008() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err009() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err010() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err011() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_Err012() As String
        Get
            Return ResourceManager.GetString("Common_Msg_Err012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Msg_notExportFile() As String
        Get
            Return ResourceManager.GetString("Common_Msg_notExportFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_notFileSelect() As String
        Get
            Return ResourceManager.GetString("Common_notFileSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_PageKeyWords() As String
        Get
            Return ResourceManager.GetString("Common_PageKeyWords", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_PageTitle() As String
        Get
            Return ResourceManager.GetString("Common_PageTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_PassView() As String
        Get
            Return ResourceManager.GetString("Common_PassView", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Register_Confirm() As String
        Get
            Return ResourceManager.GetString("Common_Register_Confirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Count() As String
        Get
            Return ResourceManager.GetString("Common_str_Count", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Day() As String
        Get
            Return ResourceManager.GetString("Common_str_Day", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_EStr() As String
        Get
            Return ResourceManager.GetString("Common_str_EStr", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Hour() As String
        Get
            Return ResourceManager.GetString("Common_str_Hour", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_HourExp() As String
        Get
            Return ResourceManager.GetString("Common_str_HourExp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_HourExtraExp() As String
        Get
            Return ResourceManager.GetString("Common_str_HourExtraExp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Menu() As String
        Get
            Return ResourceManager.GetString("Common_str_Menu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Minute() As String
        Get
            Return ResourceManager.GetString("Common_str_Minute", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_MinuteExp() As String
        Get
            Return ResourceManager.GetString("Common_str_MinuteExp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_MinuteExtraExp() As String
        Get
            Return ResourceManager.GetString("Common_str_MinuteExtraExp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Num() As String
        Get
            Return ResourceManager.GetString("Common_str_Num", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_NumChgMode0() As String
        Get
            Return ResourceManager.GetString("Common_str_NumChgMode0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_NumChgMode1() As String
        Get
            Return ResourceManager.GetString("Common_str_NumChgMode1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_NumChgMode2() As String
        Get
            Return ResourceManager.GetString("Common_str_NumChgMode2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_NumChgMode3() As String
        Get
            Return ResourceManager.GetString("Common_str_NumChgMode3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_SearchInput() As String
        Get
            Return ResourceManager.GetString("Common_str_SearchInput", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Select() As String
        Get
            Return ResourceManager.GetString("Common_str_Select", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Sym() As String
        Get
            Return ResourceManager.GetString("Common_str_Sym", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_userfile() As String
        Get
            Return ResourceManager.GetString("Common_str_userfile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_str_Yen() As String
        Get
            Return ResourceManager.GetString("Common_str_Yen", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Common_Window_Close() As String
        Get
            Return ResourceManager.GetString("Common_Window_Close", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck() As String
        Get
            Return ResourceManager.GetString("DataCheck", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err002_0() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err002_0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err002_1() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err002_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err003_1() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err003_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err003_2() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err003_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err005() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err006() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err007() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err008_1() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err008_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err008_2() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err008_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err009() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err010() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err011() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err012() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err013() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err013", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataCheck_Msg_Err0133() As String
        Get
            Return ResourceManager.GetString("DataCheck_Msg_Err0133", resourceCulture)
        End Get
    End Property
End Class
