'''<summary>
'''  1つのローカライズされた文字列などを検索する、厳密に型指定されたリソース クラスです。
'''</summary>
Partial Public Class LocalizedText

    Public Shared ReadOnly Property ItemChange_List_caseEdit() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_caseEdit", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_caseRun() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_caseRun", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_MeishiNo() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_MeishiNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_alert004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_Confirm02() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_Confirm02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_NoSelect() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_NoSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Omote() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Omote", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_PrintSide() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_PrintSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_PrintSide0() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_PrintSide1() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Select() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Select", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SubTitle03() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SubTitle04() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SubTitle05() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SubTitle05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SubTitle06() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SubTitle06", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_SyainNo() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Title() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_List_Ura() As String
        Get
            Return ResourceManager.GetString("ItemChange_List_Ura", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Register_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("ItemChange_Register_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Register_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("ItemChange_Register_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Register_Msg_Info001() As String
        Get
            Return ResourceManager.GetString("ItemChange_Register_Msg_Info001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Result_Title() As String
        Get
            Return ResourceManager.GetString("ItemChange_Result_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_str_All() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_str_All", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_str_ExceptKigawari() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_str_ExceptKigawari", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_str_Kigawari() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_str_Kigawari", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_str_MeishiNo() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_str_MeishiNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Search_Title() As String
        Get
            Return ResourceManager.GetString("ItemChange_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Title() As String
        Get
            Return ResourceManager.GetString("ItemChange_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Delete_Msg_INFO001() As String
        Get
            Return ResourceManager.GetString("Kigawari_Delete_Msg_INFO001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Delete_Msg_INFO002() As String
        Get
            Return ResourceManager.GetString("Kigawari_Delete_Msg_INFO002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Delete_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Kigawari_Delete_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Delete_Title() As String
        Get
            Return ResourceManager.GetString("Kigawari_Delete_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Launch_MenuTitle() As String
        Get
            Return ResourceManager.GetString("Kigawari_Launch_MenuTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Launch_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Kigawari_Launch_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Launch_Msg_Init() As String
        Get
            Return ResourceManager.GetString("Kigawari_Launch_Msg_Init", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Launch_Title() As String
        Get
            Return ResourceManager.GetString("Kigawari_Launch_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Master_Title() As String
        Get
            Return ResourceManager.GetString("Kigawari_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help01() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help02() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help03() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help04() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help05() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help06() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help06", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help07() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help07", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help08() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help08", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help09() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help09", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Help10() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Help10", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm02() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm03() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm04() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm05() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm05", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm06() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm06", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_Confirm07() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_Confirm07", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_Msg_UploadTitle() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_Msg_UploadTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_str_Ari() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_str_Ari", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_str_Delete() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_str_Delete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_str_DeleteTitle() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_str_DeleteTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_str_Nashi() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_str_Nashi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Menu_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Kigawari_Menu_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Msg_Help_caseContiune() As String
        Get
            Return ResourceManager.GetString("Kigawari_Msg_Help_caseContiune", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg001() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg002() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg003() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg004() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg005() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg006() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg007() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg008() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg009() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg010() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg011() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg012() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg013() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg013", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_str_msg014() As String
        Get
            Return ResourceManager.GetString("Kigawari_str_msg014", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Help01() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error004() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error005() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error006() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error007() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error008() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error009() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error010() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error011() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error012() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error013() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error013", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error014() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error014", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error015() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error015", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Error016() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Error016", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Msg_Success() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Msg_Success", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Kigawari_Upload_Title() As String
        Get
            Return ResourceManager.GetString("Kigawari_Upload_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Edit_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Edit_Title() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Export_Title() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Import_Title() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_List_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_List_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_List_str_NotSelect() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_List_str_NotSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_List_Title() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Master_Title() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err005() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err006() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err007() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err008() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err009() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err010() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Msg_Err011() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Msg_Err011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_notSelect() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_notSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_Search_Title() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_Display() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_Display", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_ID() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_ID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_InputValue() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_InputValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_KyotenCode() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_KyotenCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_KyotenName() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_KyotenName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_ParentColumn() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_ParentColumn", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_PrindSide() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_PrindSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_PrindSide0() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_PrindSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_PrindSide1() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_PrindSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_Sort() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_Sort", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property KyotenMaster_str_Type() As String
        Get
            Return ResourceManager.GetString("KyotenMaster_str_Type", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property List_PageBase_ResultZeroCount() As String
        Get
            Return ResourceManager.GetString("List_PageBase_ResultZeroCount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property List_PageBase_str_Select() As String
        Get
            Return ResourceManager.GetString("List_PageBase_str_Select", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_Error001() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_Msg_Alert001() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_Msg_Alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_HaisoMaster() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_HaisoMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_Preview() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_Preview", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_SeikyuMaster() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_SeikyuMaster", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_SelectShoninDescription() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_SelectShoninDescription", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ListMSD_PageBase_str_SelectShoninTitle() As String
        Get
            Return ResourceManager.GetString("ListMSD_PageBase_str_SelectShoninTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_EMail() As String
        Get
            Return ResourceManager.GetString("Login_EMail", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_LoginButton() As String
        Get
            Return ResourceManager.GetString("Login_LoginButton", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_msg_DefaultForgetPassword() As String
        Get
            Return ResourceManager.GetString("Login_msg_DefaultForgetPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_msg_SignInOrga() As String
        Get
            Return ResourceManager.GetString("Login_msg_SignInOrga", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_msg_SignInSeisaku() As String
        Get
            Return ResourceManager.GetString("Login_msg_SignInSeisaku", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_msg_SignUp() As String
        Get
            Return ResourceManager.GetString("Login_msg_SignUp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_OrgaID() As String
        Get
            Return ResourceManager.GetString("Login_OrgaID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_Password() As String
        Get
            Return ResourceManager.GetString("Login_Password", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_SeisakuID() As String
        Get
            Return ResourceManager.GetString("Login_SeisakuID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_SyainNo() As String
        Get
            Return ResourceManager.GetString("Login_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_Title() As String
        Get
            Return ResourceManager.GetString("Login_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_TypeSelect_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Login_TypeSelect_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_TypeSelect_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("Login_TypeSelect_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_TypeSelect_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("Login_TypeSelect_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_TypeSelect_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("Login_TypeSelect_Msg_Err004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Login_TypeSelect_Title() As String
        Get
            Return ResourceManager.GetString("Login_TypeSelect_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_Msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_Msg_Success() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_Msg_Success", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Edit_Title() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Help01() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Help02() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LoginInfo_Help03() As String
        Get
            Return ResourceManager.GetString("LoginInfo_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Maintenance_Msg_Infomation() As String
        Get
            Return ResourceManager.GetString("Maintenance_Msg_Infomation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MainTenance_Title() As String
        Get
            Return ResourceManager.GetString("MainTenance_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_AllGen_Button_Title() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_AllGen_Button_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MakeInputForm_AllGen_Msg_Help001() As String
        Get
            Return ResourceManager.GetString("MakeInputForm_AllGen_Msg_Help001", resourceCulture)
        End Get
    End Property

End Class
