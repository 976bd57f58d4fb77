Partial Public Class LocalizedText

#Region "自動生成のフィールド"

#End Region
#Region "国際化文字列"

    Public Shared ReadOnly Property MakeInputForm_AllGen_Msg_Help002() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_AllGen_Msg_Help002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_AllGen_SectionTitle() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_AllGen_SectionTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_AllGen_SubTitle() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_AllGen_SubTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_AllGen_Title() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_AllGen_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_alert01() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_alert01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_alert02() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_alert02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_alert03() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_alert03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_alert04() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_alert04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_alert05() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_alert05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Button_PrintSide0() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Button_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Button_PrintSide1() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Button_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Button_Register() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Button_Register", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Button_Run() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Button_Run", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Help02() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Help03() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Help04() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Help04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Help05() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Help05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_AlertOnFocus() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_AlertOnFocus", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_BaseViewName() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_BaseViewName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_codeCheck() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_codeCheck", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_codeCheck_alfahan() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_codeCheck_alfahan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_codeCheck_kanazen() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_codeCheck_kanazen", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_codeCheck_non() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_codeCheck_non", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_codeCheck_numhan() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_codeCheck_numhan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_codeCheck_symbolhan() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_codeCheck_symbolhan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_DispSize() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_DispSize", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Domain() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Domain", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_ExampleSentence() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_ExampleSentence", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_filterEditDdlFlg() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_filterEditDdlFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_GenkoType() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_GenkoType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_GroupName() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_GroupName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_HankakuCheck() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_HankakuCheck", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_IndependentFlg() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_IndependentFlg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_InputHan() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_InputHan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_InputZen() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_InputZen", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Ippan() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Ippan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_IsHidden() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_IsHidden", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Kyoten() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Kyoten", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_MinStrCount() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_MinStrCount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Need() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Need", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_OrgaID() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_OrgaID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_ReadOnlyType() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_ReadOnlyType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Select() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Select", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_SelectText() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_SelectText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Shonin() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Shonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Sort() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Sort", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_SortAction() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_SortAction", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_Text() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_Text", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_TextAndSelect() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_TextAndSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_TextSelect() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_TextSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_str_ViewName() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_str_ViewName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Edit_Title() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_FormMake_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_FormMake_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_FormMake_Msg_Success() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_FormMake_Msg_Success", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_FormMake_Title() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_FormMake_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Master_Title() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_label001() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_label001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_label002() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_label002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_label003() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_label003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_label004() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_label004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_RubiNoComma() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_RubiNoComma", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_SizeFrom() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_SizeFrom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Msg_SizeTo() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Msg_SizeTo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Register_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Register_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Result_Help01() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Result_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_Result_SubTitle01() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_Result_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_str_GaijiSearch() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_str_GaijiSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_str_notSelect01() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_str_notSelect01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_str_notSelect02() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_str_notSelect02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property makeOrgaList_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("makeOrgaList_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property makeOrgaList_str_notSelect() As String
        Get
            Return ResourceManager.GetString("makeOrgaList_str_notSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_Page_Message001() As String
        Get
            Return ResourceManager.GetString("Master_Page_Message001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_Adress1() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_Adress1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_Adress2() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_Adress2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_Adress3() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_Adress3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_DispLoginUserFmt() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_DispLoginUserFmt", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_HaisoCode() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_HaisoCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_HaisoName() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_HaisoName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_TelNo() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_TelNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_To() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_To", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Master_PageBase_str_YubinNo() As String
        Get
            Return ResourceManager.GetString("Master_PageBase_str_YubinNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_All() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_All", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_KigawariData() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_KigawariData", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_KigawariMeishi() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_KigawariMeishi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_Mei() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_Mei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_NotKigawariData() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_NotKigawariData", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_SearchItem() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_SearchItem", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MasterSearch_pageBase_str_Sei() As String
        Get
            Return ResourceManager.GetString("MasterSearch_pageBase_str_Sei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Menu_str_DataManage() As String
        Get
            Return ResourceManager.GetString("Menu_str_DataManage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Menu_str_MSDOrder() As String
        Get
            Return ResourceManager.GetString("Menu_str_MSDOrder", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Menu_str_TopMenu() As String
        Get
            Return ResourceManager.GetString("Menu_str_TopMenu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_ADD_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_ADD_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_ADD_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_ADD_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_ADM_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_ADM_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_ADM_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_ADM_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_ChangePassword_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_ChangePassword_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_ChangePassword_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_ChangePassword_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Delivered_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Delivered_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Delivered_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Delivered_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Gaiji_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Gaiji_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Gaiji_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Gaiji_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Haiso_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Haiso_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Haiso_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Haiso_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Holiday_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Holiday_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Holiday_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Holiday_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_LoginInfo_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_LoginInfo_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_LoginInfo_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_LoginInfo_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_MakeInputForm_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_MakeInputForm_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_MakeInputForm_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_MakeInputForm_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_MSD_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_MSD_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_MSD_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_MSD_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_OGM_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_OGM_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_OGM_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_OGM_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_PTM_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_PTM_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_PTM_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_PTM_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_RRK_Count1() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_RRK_Count1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_RRK_Count2() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_RRK_Count2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_RRK_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_RRK_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_RRK_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_RRK_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_SAPUser_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_SAPUser_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_SAPUser_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_SAPUser_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Seikyu_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Seikyu_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_Seikyu_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_Seikyu_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_SyainUpload_Info() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_SyainUpload_Info", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_str_SyainUpload_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_str_SyainUpload_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuMakeSide_Title() As String
        Get
            Return ResourceManager.GetString("MenuMakeSide_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuOrderSystem_str_EditChangeSyainInfo() As String
        Get
            Return ResourceManager.GetString("MenuOrderSystem_str_EditChangeSyainInfo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuOrderSystem_str_EditChangeSyainTitle() As String
        Get
            Return ResourceManager.GetString("MenuOrderSystem_str_EditChangeSyainTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MenuOrderSystem_Title() As String
        Get
            Return ResourceManager.GetString("MenuOrderSystem_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Delete() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Delete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Export() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Export", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Export_Title() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Import_Title() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Master_Title() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Search_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Search_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Search_Msg_Import_Confirm() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Search_Msg_Import_Confirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_Search_Title() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DratatiaAgencyADM_str_userfile() As String
        Get
            Return ResourceManager.GetString("DratatiaAgencyADM_str_userfile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Export_Title() As String
        Get
            Return ResourceManager.GetString("MSD_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg001() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg002() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg003() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg004() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg005() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg006() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg007() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Msg008() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Msg008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Import_Title() As String
        Get
            Return ResourceManager.GetString("MSD_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_Help01() As String
        Get
            Return ResourceManager.GetString("MSD_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_Msg_Shinsei() As String
        Get
            Return ResourceManager.GetString("MSD_List_Msg_Shinsei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_BusyoNm1() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_BusyoNm1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_BusyoNm2() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_BusyoNm2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_Kigawari() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_Kigawari", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_MeishiNo() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_MeishiNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_NameSei() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_NameSei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_OrderStatus() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_OrderStatus", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("MSD_List_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("MSD_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_List_Title() As String
        Get
            Return ResourceManager.GetString("MSD_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Master_Title() As String
        Get
            Return ResourceManager.GetString("MSD_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_Help01() As String
        Get
            Return ResourceManager.GetString("MSD_Search_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_Msg_ImportConfirm() As String
        Get
            Return ResourceManager.GetString("MSD_Search_Msg_ImportConfirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("MSD_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("MSD_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("MSD_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_SubTitle03_1() As String
        Get
            Return ResourceManager.GetString("MSD_Search_SubTitle03_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("MSD_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_Search_Title() As String
        Get
            Return ResourceManager.GetString("MSD_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MSD_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("MSD_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NewLine() As String
        Get
            Return ResourceManager.GetString("NewLine", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Delete_str_Error001() As String
        Get
            Return ResourceManager.GetString("OGM_Delete_str_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_False01() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_False01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_False02() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_False02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_ADMFlg_Shonin() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_ADMFlg_Shonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property OGM_Edit_Msg_ADMImportFlg_Shonin() As String
        Get
            Return ResourceManager.GetString("OGM_Edit_Msg_ADMImportFlg_Shonin", resourceCulture)
        End Get
    End Property

#End Region

End Class
