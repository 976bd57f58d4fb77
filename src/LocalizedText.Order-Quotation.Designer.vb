Partial Public Class LocalizedText

    Public Shared ReadOnly Property Order_SearchMSD_str_OrderStatus() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_str_OrderStatus", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_str_OrderStatus_0() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_str_OrderStatus_0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_str_OrderStatus_1() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_str_OrderStatus_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_str_OrderStatus_All() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_str_OrderStatus_All", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_SearchMSD_Title() As String
        Get
            Return ResourceManager.GetString("Order_SearchMSD_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Biko() As String
        Get
            Return ResourceManager.GetString("Order_str_Biko", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_BikoHacchu() As String
        Get
            Return ResourceManager.GetString("Order_str_BikoHacchu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Change() As String
        Get
            Return ResourceManager.GetString("Order_str_Change", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Daishi() As String
        Get
            Return ResourceManager.GetString("Order_str_Daishi", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_FormNo() As String
        Get
            Return ResourceManager.GetString("Order_str_FormNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Genko() As String
        Get
            Return ResourceManager.GetString("Order_str_Genko", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_HaisoCode() As String
        Get
            Return ResourceManager.GetString("Order_str_HaisoCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_HaisoType() As String
        Get
            Return ResourceManager.GetString("Order_str_HaisoType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_HiyoFutan() As String
        Get
            Return ResourceManager.GetString("Order_str_HiyoFutan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Jidori_False() As String
        Get
            Return ResourceManager.GetString("Order_str_Jidori_False", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Jidori_True() As String
        Get
            Return ResourceManager.GetString("Order_str_Jidori_True", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_JidoriHelp() As String
        Get
            Return ResourceManager.GetString("Order_str_JidoriHelp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Kigawari() As String
        Get
            Return ResourceManager.GetString("Order_str_Kigawari", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_KyotenCode() As String
        Get
            Return ResourceManager.GetString("Order_str_KyotenCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_KyotenName() As String
        Get
            Return ResourceManager.GetString("Order_str_KyotenName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_MeishiNo() As String
        Get
            Return ResourceManager.GetString("Order_str_MeishiNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_MoskmNum() As String
        Get
            Return ResourceManager.GetString("Order_str_MoskmNum", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Name() As String
        Get
            Return ResourceManager.GetString("Order_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_NameMei() As String
        Get
            Return ResourceManager.GetString("Order_str_NameMei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_NameSei() As String
        Get
            Return ResourceManager.GetString("Order_str_NameSei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_OrderStatus0() As String
        Get
            Return ResourceManager.GetString("Order_str_OrderStatus0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_OrderStatus1() As String
        Get
            Return ResourceManager.GetString("Order_str_OrderStatus1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Other() As String
        Get
            Return ResourceManager.GetString("Order_str_Other", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PaperMode() As String
        Get
            Return ResourceManager.GetString("Order_str_PaperMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PaperMode1() As String
        Get
            Return ResourceManager.GetString("Order_str_PaperMode1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PaperMode2() As String
        Get
            Return ResourceManager.GetString("Order_str_PaperMode2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PatternMDRT() As String
        Get
            Return ResourceManager.GetString("Order_str_PatternMDRT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PatternName() As String
        Get
            Return ResourceManager.GetString("Order_str_PatternName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Price() As String
        Get
            Return ResourceManager.GetString("Order_str_Price", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PrintSide() As String
        Get
            Return ResourceManager.GetString("Order_str_PrintSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("Order_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("Order_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_PrvImage() As String
        Get
            Return ResourceManager.GetString("Order_str_PrvImage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_RubiMei() As String
        Get
            Return ResourceManager.GetString("Order_str_RubiMei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_RubiSei() As String
        Get
            Return ResourceManager.GetString("Order_str_RubiSei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_RubiStr() As String
        Get
            Return ResourceManager.GetString("Order_str_RubiStr", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_SeikyuCode() As String
        Get
            Return ResourceManager.GetString("Order_str_SeikyuCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_SeikyuName() As String
        Get
            Return ResourceManager.GetString("Order_str_SeikyuName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_SeiMei() As String
        Get
            Return ResourceManager.GetString("Order_str_SeiMei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_SelectShonin() As String
        Get
            Return ResourceManager.GetString("Order_str_SelectShonin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_ShimeDate() As String
        Get
            Return ResourceManager.GetString("Order_str_ShimeDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_ShinseiName() As String
        Get
            Return ResourceManager.GetString("Order_str_ShinseiName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_ShoninName() As String
        Get
            Return ResourceManager.GetString("Order_str_ShoninName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_ShoninSyain() As String
        Get
            Return ResourceManager.GetString("Order_str_ShoninSyain", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_ShoninSyainNo() As String
        Get
            Return ResourceManager.GetString("Order_str_ShoninSyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_Status() As String
        Get
            Return ResourceManager.GetString("Order_str_Status", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("Order_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_TotalPrice() As String
        Get
            Return ResourceManager.GetString("Order_str_TotalPrice", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Order_str_UpdateDate() As String
        Get
            Return ResourceManager.GetString("Order_str_UpdateDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Password_Strength_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_Msg_Err002_0() As String
        Get
            Return ResourceManager.GetString("Password_Strength_Msg_Err002_0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_Msg_Err002_1() As String
        Get
            Return ResourceManager.GetString("Password_Strength_Msg_Err002_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_Msg_Err002_2() As String
        Get
            Return ResourceManager.GetString("Password_Strength_Msg_Err002_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_Msg_Err003_1() As String
        Get
            Return ResourceManager.GetString("Password_Strength_Msg_Err003_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_Msg_Err003_2() As String
        Get
            Return ResourceManager.GetString("Password_Strength_Msg_Err003_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_str_Alphabetical() As String
        Get
            Return ResourceManager.GetString("Password_Strength_str_Alphabetical", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_str_Numeric() As String
        Get
            Return ResourceManager.GetString("Password_Strength_str_Numeric", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password_Strength_str_Symbol() As String
        Get
            Return ResourceManager.GetString("Password_Strength_str_Symbol", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Pattern_List_Help01() As String
        Get
            Return ResourceManager.GetString("Pattern_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Pattern_List_str_Image() As String
        Get
            Return ResourceManager.GetString("Pattern_List_str_Image", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Pattern_List_str_PatternName() As String
        Get
            Return ResourceManager.GetString("Pattern_List_str_PatternName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Pattern_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Pattern_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Pattern_List_Title() As String
        Get
            Return ResourceManager.GetString("Pattern_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Pattern_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("Pattern_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PatternNotFound() As String
        Get
            Return ResourceManager.GetString("PatternNotFound", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_HaisoType() As String
        Get
            Return ResourceManager.GetString("Product_Edit_HaisoType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Msg_alert002() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Msg_alert002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Msg_alert003() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Msg_alert003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Msg_Error001() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Msg_Error001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Msg_MultiSelect() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Msg_MultiSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_PrintSideType() As String
        Get
            Return ResourceManager.GetString("Product_Edit_PrintSideType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_str_AllCheckBoxText() As String
        Get
            Return ResourceManager.GetString("Product_Edit_str_AllCheckBoxText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("Product_Edit_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("Product_Edit_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Product_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Product_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Product_Edit_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_SubTitle04() As String
        Get
            Return ResourceManager.GetString("Product_Edit_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Edit_Title() As String
        Get
            Return ResourceManager.GetString("Product_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Export_Title() As String
        Get
            Return ResourceManager.GetString("Product_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Import_Title() As String
        Get
            Return ResourceManager.GetString("Product_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Product_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Product_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_List_Title() As String
        Get
            Return ResourceManager.GetString("Product_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Master_Title() As String
        Get
            Return ResourceManager.GetString("Product_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Product_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Product_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_Msg_ImportConfirm() As String
        Get
            Return ResourceManager.GetString("Product_Search_Msg_ImportConfirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Product_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Product_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Product_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("Product_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_Search_Title() As String
        Get
            Return ResourceManager.GetString("Product_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Color() As String
        Get
            Return ResourceManager.GetString("Product_str_Color", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Color01() As String
        Get
            Return ResourceManager.GetString("Product_str_Color01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Color04() As String
        Get
            Return ResourceManager.GetString("Product_str_Color04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_DoubleSide() As String
        Get
            Return ResourceManager.GetString("Product_str_DoubleSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Kakaku() As String
        Get
            Return ResourceManager.GetString("Product_str_Kakaku", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Language00() As String
        Get
            Return ResourceManager.GetString("Product_str_Language00", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Language01() As String
        Get
            Return ResourceManager.GetString("Product_str_Language01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Monochrome() As String
        Get
            Return ResourceManager.GetString("Product_str_Monochrome", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Name() As String
        Get
            Return ResourceManager.GetString("Product_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_notSelect() As String
        Get
            Return ResourceManager.GetString("Product_str_notSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_OmoteAll() As String
        Get
            Return ResourceManager.GetString("Product_str_OmoteAll", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_OrderCount() As String
        Get
            Return ResourceManager.GetString("Product_str_OrderCount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_PaperMode() As String
        Get
            Return ResourceManager.GetString("Product_str_PaperMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Price() As String
        Get
            Return ResourceManager.GetString("Product_str_Price", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("Product_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("Product_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Product() As String
        Get
            Return ResourceManager.GetString("Product_str_Product", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_ProductCode() As String
        Get
            Return ResourceManager.GetString("Product_str_ProductCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_SingleSide() As String
        Get
            Return ResourceManager.GetString("Product_str_SingleSide", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_Tanka() As String
        Get
            Return ResourceManager.GetString("Product_str_Tanka", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Product_str_UraAll() As String
        Get
            Return ResourceManager.GetString("Product_str_UraAll", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_OutputCov() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_OutputCov", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_OutputCov_0() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_OutputCov_0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_OutputCov_1() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_OutputCov_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_OutputCov_2() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_OutputCov_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_OutputCov_3() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_OutputCov_3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_PatternType0() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_PatternType0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_str_PatternType1() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_str_PatternType1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Edit_Title() As String
        Get
            Return ResourceManager.GetString("PTM_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Export_Title() As String
        Get
            Return ResourceManager.GetString("PTM_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Import_Title() As String
        Get
            Return ResourceManager.GetString("PTM_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("PTM_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("PTM_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_List_Title() As String
        Get
            Return ResourceManager.GetString("PTM_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Master_Title() As String
        Get
            Return ResourceManager.GetString("PTM_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("PTM_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("PTM_Search_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("PTM_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_str_notSelect() As String
        Get
            Return ResourceManager.GetString("PTM_Search_str_notSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("PTM_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("PTM_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("PTM_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("PTM_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_Search_Title() As String
        Get
            Return ResourceManager.GetString("PTM_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Color() As String
        Get
            Return ResourceManager.GetString("PTM_str_Color", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Color01() As String
        Get
            Return ResourceManager.GetString("PTM_str_Color01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Color04() As String
        Get
            Return ResourceManager.GetString("PTM_str_Color04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_DefNumChgMode() As String
        Get
            Return ResourceManager.GetString("PTM_str_DefNumChgMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_F() As String
        Get
            Return ResourceManager.GetString("PTM_str_F", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_False01() As String
        Get
            Return ResourceManager.GetString("PTM_str_False01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_FileName() As String
        Get
            Return ResourceManager.GetString("PTM_str_FileName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_HinmeiCode() As String
        Get
            Return ResourceManager.GetString("PTM_str_HinmeiCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_ID() As String
        Get
            Return ResourceManager.GetString("PTM_str_ID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_IDSeisaku() As String
        Get
            Return ResourceManager.GetString("PTM_str_IDSeisaku", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_IDSeisaku2() As String
        Get
            Return ResourceManager.GetString("PTM_str_IDSeisaku2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Koyu() As String
        Get
            Return ResourceManager.GetString("PTM_str_Koyu", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Language() As String
        Get
            Return ResourceManager.GetString("PTM_str_Language", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Language00() As String
        Get
            Return ResourceManager.GetString("PTM_str_Language00", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Language01() As String
        Get
            Return ResourceManager.GetString("PTM_str_Language01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_PaperMode() As String
        Get
            Return ResourceManager.GetString("PTM_str_PaperMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_PrintSide0() As String
        Get
            Return ResourceManager.GetString("PTM_str_PrintSide0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_PrintSide1() As String
        Get
            Return ResourceManager.GetString("PTM_str_PrintSide1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Sentaku01() As String
        Get
            Return ResourceManager.GetString("PTM_str_Sentaku01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Sentaku02() As String
        Get
            Return ResourceManager.GetString("PTM_str_Sentaku02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Sentaku03() As String
        Get
            Return ResourceManager.GetString("PTM_str_Sentaku03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Sentaku04() As String
        Get
            Return ResourceManager.GetString("PTM_str_Sentaku04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_SentakuSearch() As String
        Get
            Return ResourceManager.GetString("PTM_str_SentakuSearch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Side() As String
        Get
            Return ResourceManager.GetString("PTM_str_Side", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Sort() As String
        Get
            Return ResourceManager.GetString("PTM_str_Sort", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_T() As String
        Get
            Return ResourceManager.GetString("PTM_str_T", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Tokurei() As String
        Get
            Return ResourceManager.GetString("PTM_str_Tokurei", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Tokurei0() As String
        Get
            Return ResourceManager.GetString("PTM_str_Tokurei0", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_Tokurei1() As String
        Get
            Return ResourceManager.GetString("PTM_str_Tokurei1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PTM_str_True01() As String
        Get
            Return ResourceManager.GetString("PTM_str_True01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotaiton_List_Msg_alert001() As String
        Get
            Return ResourceManager.GetString("Quotaiton_List_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotaiton_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Quotaiton_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotaiton_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Quotaiton_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotaiton_List_Title() As String
        Get
            Return ResourceManager.GetString("Quotaiton_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Edit_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Quotation_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Quotation_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Edit_Title() As String
        Get
            Return ResourceManager.GetString("Quotation_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Export_Title() As String
        Get
            Return ResourceManager.GetString("Quotation_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Import_Title() As String
        Get
            Return ResourceManager.GetString("Quotation_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_List_str_NotSelect() As String
        Get
            Return ResourceManager.GetString("Quotation_List_str_NotSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Master_Title() As String
        Get
            Return ResourceManager.GetString("Quotation_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err001() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err002() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err002", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err003() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err003", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err004() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err004", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err005() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err005", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err006() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err006", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err007() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err007", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err008() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err008", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err009() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err009", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err010() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err010", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Msg_Err011() As String
        Get
            Return ResourceManager.GetString("Quotation_Msg_Err011", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_Msg_Confirm01() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_Msg_Confirm01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_notSelect() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_notSelect", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_Search_Title() As String
        Get
            Return ResourceManager.GetString("Quotation_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_str_Display() As String
        Get
            Return ResourceManager.GetString("Quotation_str_Display", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_str_InputValue() As String
        Get
            Return ResourceManager.GetString("Quotation_str_InputValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Quotation_str_ParentColumn() As String
        Get
            Return ResourceManager.GetString("Quotation_str_ParentColumn", resourceCulture)
        End Get
    End Property

End Class
