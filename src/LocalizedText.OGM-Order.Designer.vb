'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
Partial Public Class LocalizedText

    Public Shared ReadOnly Property OGM_List_str_IppanSyainNomi() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_IppanSyainNomi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_iProductMasterFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_iProductMasterFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_iQuotationFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_iQuotationFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ItemChangeFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ItemChangeFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Jidori() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Jidori", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_KigawariFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_KigawariFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_MailFrom() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_MailFrom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ModeOfRubi() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ModeOfRubi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ModeOfRubi1() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ModeOfRubi1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ModeOfRubi2() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ModeOfRubi2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ModeOfRubi3() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ModeOfRubi3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ModeOfRubi4() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ModeOfRubi4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ModeOfRubi5() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ModeOfRubi5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_MultiApproval() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_MultiApproval", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_OrgaID() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_OrgaID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_OrgaName() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_OrgaName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_PatternFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_PatternFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Possible() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Possible", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_PrintSideMail() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_PrintSideMail", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_PS() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_PS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_ShoninCheck_MSD() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_ShoninCheck_MSD", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_SyainFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_SyainFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_SyainImportFlg() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_SyainImportFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_System() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_System", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_TT() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_TT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_User() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_User", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_str_Valid() As String
        Get
            Return ResourceManager.GetString("OGM_List_str_Valid", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("OGM_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_List_Title() As String
        Get
            Return ResourceManager.GetString("OGM_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Master_Title() As String
        Get
            Return ResourceManager.GetString("OGM_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_OrderOnChangeAlert() As String
        Get
            Return ResourceManager.GetString("OGM_OrderOnChangeAlert", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Register_str_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("OGM_Register_str_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Register_str_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("OGM_Register_str_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Register_str_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("OGM_Register_str_Msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Register_str_Msg_Error004() As String
        Get
            Return ResourceManager.GetString("OGM_Register_str_Msg_Error004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Search_Help01() As String
        Get
            Return ResourceManager.GetString("OGM_Search_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Search_Help02() As String
        Get
            Return ResourceManager.GetString("OGM_Search_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("OGM_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("OGM_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Search_Title() As String
        Get
            Return ResourceManager.GetString("OGM_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_AccountLock_count() As String
        Get
            Return ResourceManager.GetString("OGM_str_AccountLock_count", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_AccountLock_minutes() As String
        Get
            Return ResourceManager.GetString("OGM_str_AccountLock_minutes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ADDMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_ADDMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ADMMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_ADMMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ApplyKanriID() As String
        Get
            Return ResourceManager.GetString("OGM_str_ApplyKanriID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ApprovalOnlyOwnShinsei() As String
        Get
            Return ResourceManager.GetString("OGM_str_ApprovalOnlyOwnShinsei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_AutoInsertMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_AutoInsertMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_BushoMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_BushoMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ChangePass() As String
        Get
            Return ResourceManager.GetString("OGM_str_ChangePass", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_EigyoDate() As String
        Get
            Return ResourceManager.GetString("OGM_str_EigyoDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_EMail1() As String
        Get
            Return ResourceManager.GetString("OGM_str_EMail1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_EMail2() As String
        Get
            Return ResourceManager.GetString("OGM_str_EMail2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_EMail3() As String
        Get
            Return ResourceManager.GetString("OGM_str_EMail3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_EMailForOrder() As String
        Get
            Return ResourceManager.GetString("OGM_str_EMailForOrder", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_GaijiFontType() As String
        Get
            Return ResourceManager.GetString("OGM_str_GaijiFontType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_HaisoMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_HaisoMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_HaisoType() As String
        Get
            Return ResourceManager.GetString("OGM_str_HaisoType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_HassoSchedule() As String
        Get
            Return ResourceManager.GetString("OGM_str_HassoSchedule", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ItemChange() As String
        Get
            Return ResourceManager.GetString("OGM_str_ItemChange", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Kigawari() As String
        Get
            Return ResourceManager.GetString("OGM_str_Kigawari", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_KyotenMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_KyotenMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_MSDImportNewADMPassword() As String
        Get
            Return ResourceManager.GetString("OGM_str_MSDImportNewADMPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_MSDMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_MSDMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Name() As String
        Get
            Return ResourceManager.GetString("OGM_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_OfficeAddMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_OfficeAddMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_OrgaID() As String
        Get
            Return ResourceManager.GetString("OGM_str_OrgaID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Password() As String
        Get
            Return ResourceManager.GetString("OGM_str_Password", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Password_Length_Max() As String
        Get
            Return ResourceManager.GetString("OGM_str_Password_Length_Max", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Password_Length_Min() As String
        Get
            Return ResourceManager.GetString("OGM_str_Password_Length_Min", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Password_Limit_Date() As String
        Get
            Return ResourceManager.GetString("OGM_str_Password_Limit_Date", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_PatternMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_PatternMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_PBPlusConnect() As String
        Get
            Return ResourceManager.GetString("OGM_str_PBPlusConnect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ProductMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_ProductMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_Quotation() As String
        Get
            Return ResourceManager.GetString("OGM_str_Quotation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_reference() As String
        Get
            Return ResourceManager.GetString("OGM_str_reference", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_RubiType() As String
        Get
            Return ResourceManager.GetString("OGM_str_RubiType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_SeikyuMaster() As String
        Get
            Return ResourceManager.GetString("OGM_str_SeikyuMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ShimeDate() As String
        Get
            Return ResourceManager.GetString("OGM_str_ShimeDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ShimeDateExp() As String
        Get
            Return ResourceManager.GetString("OGM_str_ShimeDateExp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ShimeDateExtraExp() As String
        Get
            Return ResourceManager.GetString("OGM_str_ShimeDateExtraExp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ShimeHour() As String
        Get
            Return ResourceManager.GetString("OGM_str_ShimeHour", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ShimeMinute() As String
        Get
            Return ResourceManager.GetString("OGM_str_ShimeMinute", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_str_ShoninTitle() As String
        Get
            Return ResourceManager.GetString("OGM_str_ShoninTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OnlineMode_Mode_Meishi() As String
        Get
            Return ResourceManager.GetString("OnlineMode_Mode_Meishi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OnlineMode_Mode_MeishiAndOnline() As String
        Get
            Return ResourceManager.GetString("OnlineMode_Mode_MeishiAndOnline", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OnlineMode_Mode_Online() As String
        Get
            Return ResourceManager.GetString("OnlineMode_Mode_Online", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OnlineMode_Title() As String
        Get
            Return ResourceManager.GetString("OnlineMode_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_Err004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_Err005() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_Err005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_Err006() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_Err006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_result001() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_result001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_result002() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_result002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Msg_result003() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Msg_result003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Biko() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Biko", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Busho() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Busho", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_HaisoCode() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_HaisoCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_MenuTitle01() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_MenuTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_MenuTitle02() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_MenuTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Name() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_No() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_No", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Omote() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Omote", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_OrderNo() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_OrderNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Pattern() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Pattern", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_SeikyuCode() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_SeikyuCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Select1() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Select1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Select2() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Select2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Select3() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Select3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Select4() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Select4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Shinsei() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Shinsei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_str_Ura() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_str_Ura", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Title01() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Title01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ApprovalMSD_Title02() As String
        Get
            Return ResourceManager.GetString("Order_ApprovalMSD_Title02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Button_Preview() As String
        Get
            Return ResourceManager.GetString("Order_Button_Preview", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Cancel_MenuTitle() As String
        Get
            Return ResourceManager.GetString("Order_Cancel_MenuTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Cancel_Title() As String
        Get
            Return ResourceManager.GetString("Order_Cancel_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Cancel_TitleBar() As String
        Get
            Return ResourceManager.GetString("Order_Cancel_TitleBar", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_str_Before() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_str_Before", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_str_ItemName() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_str_ItemName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_str_Now() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_str_Now", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_CheckDef_Title() As String
        Get
            Return ResourceManager.GetString("Order_CheckDef_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Edit_ListMSD_Title1() As String
        Get
            Return ResourceManager.GetString("Order_Edit_ListMSD_Title1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Help01() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Help02() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Button1() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Button1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Button2() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Button2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Button3() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Button3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Button4() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Button4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Button5() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Button5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Cancel() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Cancel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoA1() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoA1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoA2() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoA2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoA3() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoA3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoA4() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoA4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoA5() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoA5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoB1() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoB1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoB2() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoB2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoB3() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoB3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoB4() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoB4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_InfoB5() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_InfoB5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_SubTitle1() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_SubTitle1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_SubTitle2() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_SubTitle2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_SubTitle3() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_SubTitle3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_SubTitle4() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_SubTitle4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_SubTitle5() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_SubTitle5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Title1() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Title1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Title2() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Title2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Title3() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Title3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Title4() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Title4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_mode_Title5() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_mode_Title5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Confirm001() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Confirm001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Confirm002() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Confirm002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_str_Search() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_str_Search", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_InfomationConfirm_Title() As String
        Get
            Return ResourceManager.GetString("Order_InfomationConfirm_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Button01() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Button01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Button02() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Button02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_alert004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_alert005() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_alert005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Msg_Help03() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Msg_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_ListMSD_Title() As String
        Get
            Return ResourceManager.GetString("Order_ListMSD_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Master_Title() As String
        Get
            Return ResourceManager.GetString("Order_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Preview_Msg_CloseWindow() As String
        Get
            Return ResourceManager.GetString("Order_Preview_Msg_CloseWindow", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Preview_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Order_Preview_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Preview_Title() As String
        Get
            Return ResourceManager.GetString("Order_Preview_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Reject_MenuTitle() As String
        Get
            Return ResourceManager.GetString("Order_Reject_MenuTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Reject_Msg001() As String
        Get
            Return ResourceManager.GetString("Order_Reject_Msg001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Reject_Title() As String
        Get
            Return ResourceManager.GetString("Order_Reject_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_Reject_TitleBar() As String
        Get
            Return ResourceManager.GetString("Order_Reject_TitleBar", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_str_checkApLv() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_str_checkApLv", resourceCulture)
        End Get
    End Property
End Class
