
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
Partial Public Class LocalizedText
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_CheckOyamojiExist_Error001() As String
        Get
            Return ResourceManager.GetString("Edit_CheckOyamojiExist_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_CheckOyamojiExist_Error002() As String
        Get
            Return ResourceManager.GetString("Edit_CheckOyamojiExist_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_CheckOyamojiExist_SearchingMsg() As String
        Get
            Return ResourceManager.GetString("Edit_CheckOyamojiExist_SearchingMsg", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_GaijiRegister_Error001() As String
        Get
            Return ResourceManager.GetString("Edit_GaijiRegister_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_GaijiRegister_Error002() As String
        Get
            Return ResourceManager.GetString("Edit_GaijiRegister_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectButtonTitle() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectButtonTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectButtonTitle1() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectButtonTitle1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectButtonTitle2() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectButtonTitle2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectInfo001() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectInfo001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectInfo0011() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectInfo0011", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectInfo0012() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectInfo0012", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectInfo002() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectInfo002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectInfo0021() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectInfo0021", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectInfo0022() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectInfo0022", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectSubTitle() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectSubTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectSubTitle1() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectSubTitle1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectSubTitle2() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectSubTitle2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectTitle() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectTitle1() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectTitle1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_DirectTitle2() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_DirectTitle2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Help02() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Help02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_HelpMsgToEdit() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_HelpMsgToEdit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_HelpMsgToList() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_HelpMsgToList", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_alert003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_alert004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Msg_Error003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Title() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Title1() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Title1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputApply_Title2() As String
        Get
            Return ResourceManager.GetString("Edit_InputApply_Title2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_alert003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_alert004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_alert005() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_alert005", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_Confirm01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Msg_Error003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_str_Gaiji() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_str_Gaiji", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_str_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_str_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_str_Help02() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_str_Help02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_str_MojiMe() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_str_MojiMe", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_InputGaiji_Title() As String
        Get
            Return ResourceManager.GetString("Edit_InputGaiji_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListADM_caseNewProc() As String
        Get
            Return ResourceManager.GetString("Edit_ListADM_caseNewProc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListADM_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_ListADM_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListADM_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ListADM_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListADM_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_ListADM_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListADM_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ListADM_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_Msg_Info001() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_Msg_Info001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_Msg_Info002() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_Msg_Info002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_str_KakuSu() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_str_KakuSu", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_str_KohoList() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_str_KohoList", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_str_Oyamoji() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_str_Oyamoji", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_str_Yomi() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_str_Yomi", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListGaiji_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ListGaiji_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_Msg_Help001() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_Msg_Help001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_Msg_Help002() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_Msg_Help002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_Msg_Help003() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_Msg_Help003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_AddressA1() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_AddressA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_ApplyCancel() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_ApplyCancel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_ApprovalDate() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_ApprovalDate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_Atesaki() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_Atesaki", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_Biko() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_Biko", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_BoshuniCode() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_BoshuniCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_BusyoNm1() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_BusyoNm1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoAddress1() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoAddress1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoAddress2() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoAddress2", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoAddress3() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoAddress3", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoCode() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoContact() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoContact", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoName() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoType() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_HaisoYubin() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_HaisoYubin", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_Kigawari() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_Kigawari", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_OfficeCode() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_OfficeCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_Order() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_Order", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_OrderApply() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_OrderApply", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_OrderStatus() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_OrderStatus", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_PreView() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_PreView", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_PrintSideType() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_PrintSideType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_ProductName() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_ProductName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_ShinseiDate() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_ShinseiDate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_ShoninSyain() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_ShoninSyain", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_SikakuNm1() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_SikakuNm1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_TelA1() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_TelA1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_Update() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_Update", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_str_YakuNm1() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_str_YakuNm1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListMSD_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ListMSD_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListRefMSD_Button01() As String
        Get
            Return ResourceManager.GetString("Edit_ListRefMSD_Button01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListRefMSD_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_ListRefMSD_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListRefMSD_Help02() As String
        Get
            Return ResourceManager.GetString("Edit_ListRefMSD_Help02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListRefMSD_Msg_Confirm() As String
        Get
            Return ResourceManager.GetString("Edit_ListRefMSD_Msg_Confirm", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListRefMSD_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ListRefMSD_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ListRefMSD_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ListRefMSD_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Button_ApproveInfo() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Button_ApproveInfo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Button_CopyNewProc() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Button_CopyNewProc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Button_NewProc() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Button_NewProc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Button_Reference() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Button_Reference", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_caseEdit() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_caseEdit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_caseNewProc() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_caseNewProc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_ListTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_ListTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Msg_alert003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Msg_Confirm01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_Msg_Confirm02() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_Msg_Confirm02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_str_SyainNo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_MSD_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_MSD_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert005() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert005", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert006() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert006", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert007() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert007", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert008() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert008", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert009() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert009", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert010() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert010", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert011() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert011", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert012() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert012", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_alert013() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_alert013", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm001() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm002() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm003() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm004() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm005() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm005", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm006() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm006", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm007() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm007", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm008() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm008", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm009() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm009", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm010() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm010", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm011() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm011", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm012() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm012", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm013() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm013", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Confirm014() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Confirm014", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Err001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error004() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error005() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error005", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error006() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error006", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error007() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error007", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error008() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error008", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error009() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error009", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error010() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error010", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Error011() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Error011", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Option01() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Option01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Option02() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Option02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Option03() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Option03", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Option04() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Option04", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Option05() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Option05", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Msg_Option06() As String
        Get
            Return ResourceManager.GetString("Edit_Msg_Option06", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Order() As String
        Get
            Return ResourceManager.GetString("Edit_Order", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_OrderApply() As String
        Get
            Return ResourceManager.GetString("Edit_OrderApply", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_Msg_Complete() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_Msg_Complete", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_Msg_Err001", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_Msg_Err002", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_Msg_Err003", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_Msg_Err004", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_ResultApply_Title() As String
        Get
            Return ResourceManager.GetString("Edit_ResultApply_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_Search_MSD_LengthOver() As String
        Get
            Return ResourceManager.GetString("Edit_Search_MSD_LengthOver", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchADM_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_SearchADM_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchADM_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_SearchADM_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchADM_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_SearchADM_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchADM_Title() As String
        Get
            Return ResourceManager.GetString("Edit_SearchADM_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchGaiji_Title() As String
        Get
            Return ResourceManager.GetString("Edit_SearchGaiji_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchMSD_Help01() As String
        Get
            Return ResourceManager.GetString("Edit_SearchMSD_Help01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchMSD_Help02() As String
        Get
            Return ResourceManager.GetString("Edit_SearchMSD_Help02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchMSD_Help03() As String
        Get
            Return ResourceManager.GetString("Edit_SearchMSD_Help03", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchMSD_Title() As String
        Get
            Return ResourceManager.GetString("Edit_SearchMSD_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchRefMSD_Help() As String
        Get
            Return ResourceManager.GetString("Edit_SearchRefMSD_Help", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchRefMSD_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_SearchRefMSD_SubTitle01", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchRefMSD_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_SearchRefMSD_SubTitle02", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SearchRefMSD_Title() As String
        Get
            Return ResourceManager.GetString("Edit_SearchRefMSD_Title", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_SelectAddress() As String
        Get
            Return ResourceManager.GetString("Edit_SelectAddress", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_str_ApplyCopyTitle() As String
        Get
            Return ResourceManager.GetString("Edit_str_ApplyCopyTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_str_Competence() As String
        Get
            Return ResourceManager.GetString("Edit_str_Competence", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_str_DeliveryDate() As String
        Get
            Return ResourceManager.GetString("Edit_str_DeliveryDate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  指定された文字列に一致するローカライズされた文字列を検索します。
    '''</summary>
    Public Shared ReadOnly Property Edit_str_DeliveryExpress() As String
        Get
            Return ResourceManager.GetString("Edit_str_DeliveryExpress", resourceCulture)
        End Get
    End Property
    
End Class
