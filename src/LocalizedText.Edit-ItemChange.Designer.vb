Option Strict On
Option Explicit On


'''<summary>
'''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
'''</summary>
Partial Public Class LocalizedText

    Public Shared ReadOnly Property Edit_str_DeliveryNormal() As String
        Get
            Return ResourceManager.GetString("Edit_str_DeliveryNormal", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_DeliveryType() As String
        Get
            Return ResourceManager.GetString("Edit_str_DeliveryType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_DeliveryUrgent() As String
        Get
            Return ResourceManager.GetString("Edit_str_DeliveryUrgent", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_EditPrintSide() As String
        Get
            Return ResourceManager.GetString("Edit_str_EditPrintSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_GaijiCount() As String
        Get
            Return ResourceManager.GetString("Edit_str_GaijiCount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_Haiso() As String
        Get
            Return ResourceManager.GetString("Edit_str_Haiso", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_HiyoFutan() As String
        Get
            Return ResourceManager.GetString("Edit_str_HiyoFutan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_KyotenCode() As String
        Get
            Return ResourceManager.GetString("Edit_str_KyotenCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_KyotenName() As String
        Get
            Return ResourceManager.GetString("Edit_str_KyotenName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_MeishiNo() As String
        Get
            Return ResourceManager.GetString("Edit_str_MeishiNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_Name() As String
        Get
            Return ResourceManager.GetString("Edit_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_Noki() As String
        Get
            Return ResourceManager.GetString("Edit_str_Noki", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_OfficeCode() As String
        Get
            Return ResourceManager.GetString("Edit_str_OfficeCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_OrderBiko() As String
        Get
            Return ResourceManager.GetString("Edit_str_OrderBiko", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_OrderCount() As String
        Get
            Return ResourceManager.GetString("Edit_str_OrderCount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_OrderNo() As String
        Get
            Return ResourceManager.GetString("Edit_str_OrderNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PaperMode0() As String
        Get
            Return ResourceManager.GetString("Edit_str_PaperMode0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PaperMode1() As String
        Get
            Return ResourceManager.GetString("Edit_str_PaperMode1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_Price() As String
        Get
            Return ResourceManager.GetString("Edit_str_Price", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PrintSide() As String
        Get
            Return ResourceManager.GetString("Edit_str_PrintSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("Edit_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("Edit_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PrintSideOmote() As String
        Get
            Return ResourceManager.GetString("Edit_str_PrintSideOmote", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_PrintSideUra() As String
        Get
            Return ResourceManager.GetString("Edit_str_PrintSideUra", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_Seikyu() As String
        Get
            Return ResourceManager.GetString("Edit_str_Seikyu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_SubTitle00() As String
        Get
            Return ResourceManager.GetString("Edit_str_SubTitle00", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Edit_str_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Edit_str_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Edit_str_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("Edit_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_TollNo() As String
        Get
            Return ResourceManager.GetString("Edit_str_TollNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_str_Zoom() As String
        Get
            Return ResourceManager.GetString("Edit_str_Zoom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_Title() As String
        Get
            Return ResourceManager.GetString("Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ToBackSide() As String
        Get
            Return ResourceManager.GetString("Edit_ToBackSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_ToFrontSide() As String
        Get
            Return ResourceManager.GetString("Edit_ToFrontSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit_unloadAlert_Msg() As String
        Get
            Return ResourceManager.GetString("Edit_unloadAlert_Msg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrPage_SubTitle() As String
        Get
            Return ResourceManager.GetString("ErrPage_SubTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrPage_Title() As String
        Get
            Return ResourceManager.GetString("ErrPage_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Export_Help01() As String
        Get
            Return ResourceManager.GetString("Export_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Export_Msg_Num01() As String
        Get
            Return ResourceManager.GetString("Export_Msg_Num01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Export_Msg_Num02() As String
        Get
            Return ResourceManager.GetString("Export_Msg_Num02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Export_PageBase_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Export_PageBase_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Export_PageBase_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("Export_PageBase_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Filter() As String
        Get
            Return ResourceManager.GetString("Filter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Filter_Remarks() As String
        Get
            Return ResourceManager.GetString("Filter_Remarks", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Forget_Password_Button01() As String
        Get
            Return ResourceManager.GetString("Forget_Password_Button01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Forget_Password_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Forget_Password_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Forget_Password_Msg_Help02() As String
        Get
            Return ResourceManager.GetString("Forget_Password_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Forget_Password_Msg_Help03() As String
        Get
            Return ResourceManager.GetString("Forget_Password_Msg_Help03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Forget_Password_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Forget_Password_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Forget_Password_Title() As String
        Get
            Return ResourceManager.GetString("Forget_Password_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_str_FontCode() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_str_FontCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_str_ID() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_str_ID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_str_OyamojiCode() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_str_OyamojiCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Edit_Title() As String
        Get
            Return ResourceManager.GetString("Gaiji_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Export_Title() As String
        Get
            Return ResourceManager.GetString("Gaiji_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Import_Title() As String
        Get
            Return ResourceManager.GetString("Gaiji_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_Help01() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_str_FontCode() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_str_FontCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_str_GaijiType() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_str_GaijiType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_str_ID() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_str_ID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_str_Oyamoji() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_str_Oyamoji", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_str_OyamojiFontCode() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_str_OyamojiFontCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_str_Yomi() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_str_Yomi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_List_Title() As String
        Get
            Return ResourceManager.GetString("Gaiji_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Master_Title() As String
        Get
            Return ResourceManager.GetString("Gaiji_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_alert004() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_alert004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_Import_Confirm() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_Import_Confirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_KakuNumSearch() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_KakuNumSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_OyamojiSearch() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_OyamojiSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Msg_YomiSearch() As String
        Get
            Return ResourceManager.GetString("Gaiji_Msg_YomiSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_Help() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_Help01() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_Search_Title() As String
        Get
            Return ResourceManager.GetString("Gaiji_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_str_KakuNum() As String
        Get
            Return ResourceManager.GetString("Gaiji_str_KakuNum", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_str_KakuNumFrom() As String
        Get
            Return ResourceManager.GetString("Gaiji_str_KakuNumFrom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_str_KakuNumTo() As String
        Get
            Return ResourceManager.GetString("Gaiji_str_KakuNumTo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_str_Oyamoji() As String
        Get
            Return ResourceManager.GetString("Gaiji_str_Oyamoji", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_str_Type() As String
        Get
            Return ResourceManager.GetString("Gaiji_str_Type", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Gaiji_str_Yomi() As String
        Get
            Return ResourceManager.GetString("Gaiji_str_Yomi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property groupName() As String
        Get
            Return ResourceManager.GetString("groupName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("Haiso_Edit_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Edit_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Haiso_Edit_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Haiso_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Haiso_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Edit_Title() As String
        Get
            Return ResourceManager.GetString("Haiso_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Export_Title() As String
        Get
            Return ResourceManager.GetString("Haiso_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Import_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Haiso_Import_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Import_Title() As String
        Get
            Return ResourceManager.GetString("Haiso_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Norrarix_DeliveryType() As String
        Get
            Return ResourceManager.GetString("Haiso_Norrarix_DeliveryType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_Help01() As String
        Get
            Return ResourceManager.GetString("Haiso_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_str_HaisoCode() As String
        Get
            Return ResourceManager.GetString("Haiso_List_str_HaisoCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_str_HaisoName() As String
        Get
            Return ResourceManager.GetString("Haiso_List_str_HaisoName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_str_HaisoType() As String
        Get
            Return ResourceManager.GetString("Haiso_List_str_HaisoType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_str_Price() As String
        Get
            Return ResourceManager.GetString("Haiso_List_str_Price", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_str_Sort() As String
        Get
            Return ResourceManager.GetString("Haiso_List_str_Sort", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Haiso_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_List_Title() As String
        Get
            Return ResourceManager.GetString("Haiso_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Master_Title() As String
        Get
            Return ResourceManager.GetString("Haiso_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Msg_ImportConfirm() As String
        Get
            Return ResourceManager.GetString("Haiso_Msg_ImportConfirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Price() As String
        Get
            Return ResourceManager.GetString("Haiso_Price", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Register_msg_jsCreateErr() As String
        Get
            Return ResourceManager.GetString("Haiso_Register_msg_jsCreateErr", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_Help01() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_str_type_1() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_str_type_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_str_type0() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_str_type0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_str_type1() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_str_type1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Search_Title() As String
        Get
            Return ResourceManager.GetString("Haiso_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_Searh_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Haiso_Searh_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Address1() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Address1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Address2() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Address2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Address3() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Address3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_HaisoCode() As String
        Get
            Return ResourceManager.GetString("Haiso_str_HaisoCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_HaisoName() As String
        Get
            Return ResourceManager.GetString("Haiso_str_HaisoName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_SendName() As String
        Get
            Return ResourceManager.GetString("Haiso_str_SendName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Sort() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Sort", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Tel() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Tel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Type() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Type", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Haiso_str_Yubin() As String
        Get
            Return ResourceManager.GetString("Haiso_str_Yubin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_Help02() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Fri() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Fri", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Mon() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Mon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Month() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Month", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Sat() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Sat", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Sun() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Sun", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Thu() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Thu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Tue() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Tue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Wed() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Wed", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_str_Year() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_str_Year", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Edit_Title() As String
        Get
            Return ResourceManager.GetString("Holiday_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_Result_caseBack() As String
        Get
            Return ResourceManager.GetString("Holiday_Result_caseBack", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_SelectYear_Help01() As String
        Get
            Return ResourceManager.GetString("Holiday_SelectYear_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_SelectYear_Help02() As String
        Get
            Return ResourceManager.GetString("Holiday_SelectYear_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_SelectYear_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Holiday_SelectYear_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holiday_SelectYear_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Holiday_SelectYear_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Holoday_Result_Button01() As String
        Get
            Return ResourceManager.GetString("Holoday_Result_Button01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImgPreview_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("ImgPreview_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImgPreview_Msg_Error002() As String
        Get
            Return ResourceManager.GetString("ImgPreview_Msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImgPreview_Msg_Error003() As String
        Get
            Return ResourceManager.GetString("ImgPreview_Msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_Common_Msg() As String
        Get
            Return ResourceManager.GetString("Import_Common_Msg", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_Confirm() As String
        Get
            Return ResourceManager.GetString("Import_Confirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_PageBase_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Import_PageBase_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_PageBase_Msg_Info001() As String
        Get
            Return ResourceManager.GetString("Import_PageBase_Msg_Info001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_PageBase_Msg_Info002() As String
        Get
            Return ResourceManager.GetString("Import_PageBase_Msg_Info002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_PageBase_Msg_Info003() As String
        Get
            Return ResourceManager.GetString("Import_PageBase_Msg_Info003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Import_PageBase_Msg_Info004() As String
        Get
            Return ResourceManager.GetString("Import_PageBase_Msg_Info004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataCheck001() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataCheck001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataCheck002() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataCheck002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataCheck003() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataCheck003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable001() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable002() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable003() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable004() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable005() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable006() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable007() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_DataTable008() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_DataTable008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error001() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error002() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error003() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error004() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error005() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error006() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error007() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error008() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error009() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error010() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error011() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg_Error012() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg_Error012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg001() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg002() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg003() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg004() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg005() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg006() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg007() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg008() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg009() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg010() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg011() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg012() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg012", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg013() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg013", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImportLog_msg014() As String
        Get
            Return ResourceManager.GetString("ImportLog_msg014", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InputTempFile() As String
        Get
            Return ResourceManager.GetString("InputTempFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IP_str_Example() As String
        Get
            Return ResourceManager.GetString("IP_str_Example", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IP_str_netMask() As String
        Get
            Return ResourceManager.GetString("IP_str_netMask", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Btn_Help01() As String
        Get
            Return ResourceManager.GetString("ItemChange_Btn_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItemChange_Btn_Help02() As String
        Get
            Return ResourceManager.GetString("ItemChange_Btn_Help02", resourceCulture)
        End Get
    End Property
End Class
