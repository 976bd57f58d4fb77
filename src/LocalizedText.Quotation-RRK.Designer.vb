Option Strict On
Option Explicit On


Partial Public Class LocalizedText
	
	Public Shared ReadOnly Property Quotation_str_PrindSide() As String
		Get
			Return ResourceManager.GetString("Quotation_str_PrindSide", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Quotation_str_PrindSide0() As String
		Get
			Return ResourceManager.GetString("Quotation_str_PrindSide0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Quotation_str_PrindSide1() As String
		Get
			Return ResourceManager.GetString("Quotation_str_PrindSide1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Quotation_str_Sort() As String
		Get
			Return ResourceManager.GetString("Quotation_str_Sort", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Quotation_str_Type() As String
		Get
			Return ResourceManager.GetString("Quotation_str_Type", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Qutotation_Edit_SubTitle02() As String
		Get
			Return ResourceManager.GetString("Qutotation_Edit_SubTitle02", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_Msg_AlreadyRegist() As String
		Get
			Return ResourceManager.GetString("Register_Msg_AlreadyRegist", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_Msg_ExpDate_False() As String
		Get
			Return ResourceManager.GetString("Register_Msg_ExpDate_False", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_Msg_ProvRegist() As String
		Get
			Return ResourceManager.GetString("Register_Msg_ProvRegist", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_Msg_SignUpComplete() As String
		Get
			Return ResourceManager.GetString("Register_Msg_SignUpComplete", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_PageBase_Msg_Error001() As String
		Get
			Return ResourceManager.GetString("Register_PageBase_Msg_Error001", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_PageBase_Msg_Error002() As String
		Get
			Return ResourceManager.GetString("Register_PageBase_Msg_Error002", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_PageBase_Msg_Error003() As String
		Get
			Return ResourceManager.GetString("Register_PageBase_Msg_Error003", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_PageBase_Msg_Success() As String
		Get
			Return ResourceManager.GetString("Register_PageBase_Msg_Success", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property Register_PageBase_Title() As String
		Get
			Return ResourceManager.GetString("Register_PageBase_Title", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_Msg_Error001() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_Msg_Error001", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_Msg_Error002() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_Msg_Error002", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_Msg_Error003() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_Msg_Error003", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_Msg_Error004() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_Msg_Error004", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_Msg_Error005() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_Msg_Error005", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_MaxSendCount() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_MaxSendCount", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_MeishiNo() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_MeishiNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_MoskmNum() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_MoskmNum", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_NoMailUser() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_NoMailUser", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_OrderNo() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_OrderNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_PrintSide0() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_PrintSide0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_PrintSide1() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_PrintSide1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property ResultMSD_PageBase_str_SyainNo() As String
		Get
			Return ResourceManager.GetString("ResultMSD_PageBase_str_SyainNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Button_Acceptance() As String
		Get
			Return ResourceManager.GetString("RRK_Button_Acceptance", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Button_Cancel() As String
		Get
			Return ResourceManager.GetString("RRK_Button_Cancel", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Button_Delete() As String
		Get
			Return ResourceManager.GetString("RRK_Button_Delete", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Button_MakeDateSubmit() As String
		Get
			Return ResourceManager.GetString("RRK_Button_MakeDateSubmit", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Button_NohinNotification() As String
		Get
			Return ResourceManager.GetString("RRK_Button_NohinNotification", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Button_RRKView() As String
		Get
			Return ResourceManager.GetString("RRK_Button_RRKView", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Export_Title() As String
		Get
			Return ResourceManager.GetString("RRK_Export_Title", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Button_Download() As String
		Get
			Return ResourceManager.GetString("RRK_List_Button_Download", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_alert001() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_alert001", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_alert002() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_alert002", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_alert003() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_alert003", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_alert004() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_alert004", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm01() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm01", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm02() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm02", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm03() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm03", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm04() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm04", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm05() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm05", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm06() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm06", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Confirm07() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Confirm07", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Help01() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Help01", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Help02() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Help02", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Msg_Help03() As String
		Get
			Return ResourceManager.GetString("RRK_List_Msg_Help03", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_RegistDeliveryPrice() As String
		Get
			Return ResourceManager.GetString("RRK_List_RegistDeliveryPrice", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_str_Status() As String
		Get
			Return ResourceManager.GetString("RRK_List_str_Status", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_str_UketsukeMei() As String
		Get
			Return ResourceManager.GetString("RRK_List_str_UketsukeMei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_str_UketsukeSei() As String
		Get
			Return ResourceManager.GetString("RRK_List_str_UketsukeSei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_SubTitle01() As String
		Get
			Return ResourceManager.GetString("RRK_List_SubTitle01", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_SupplyBilling_Download() As String
		Get
			Return ResourceManager.GetString("RRK_List_SupplyBilling_Download", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_Title() As String
		Get
			Return ResourceManager.GetString("RRK_List_Title", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_List_TransferData_Download() As String
		Get
			Return ResourceManager.GetString("RRK_List_TransferData_Download", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Master_Title() As String
		Get
			Return ResourceManager.GetString("RRK_Master_Title", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Msg_Err001() As String
		Get
			Return ResourceManager.GetString("RRK_Msg_Err001", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Msg_Err002() As String
		Get
			Return ResourceManager.GetString("RRK_Msg_Err002", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_OrderDownload_Title() As String
		Get
			Return ResourceManager.GetString("RRK_OrderDownload_Title", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Msg_alert001() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Msg_alert001", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Msg_alert002() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Msg_alert002", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Msg_alert003() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Msg_alert003", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Msg_alert004() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Msg_alert004", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Msg_Help01() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Msg_Help01", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Msg_Help02() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Msg_Help02", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_str_All() As String
		Get
			Return ResourceManager.GetString("RRK_Search_str_All", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_str_Off() As String
		Get
			Return ResourceManager.GetString("RRK_Search_str_Off", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_str_On() As String
		Get
			Return ResourceManager.GetString("RRK_Search_str_On", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_str_SortType() As String
		Get
			Return ResourceManager.GetString("RRK_Search_str_SortType", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_SubTitle01() As String
		Get
			Return ResourceManager.GetString("RRK_Search_SubTitle01", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_SubTitle02() As String
		Get
			Return ResourceManager.GetString("RRK_Search_SubTitle02", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_SubTitle03() As String
		Get
			Return ResourceManager.GetString("RRK_Search_SubTitle03", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_Search_Title() As String
		Get
			Return ResourceManager.GetString("RRK_Search_Title", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Acceptance1() As String
		Get
			Return ResourceManager.GetString("RRK_str_Acceptance1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Add1() As String
		Get
			Return ResourceManager.GetString("RRK_str_Add1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Add2() As String
		Get
			Return ResourceManager.GetString("RRK_str_Add2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Add3() As String
		Get
			Return ResourceManager.GetString("RRK_str_Add3", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_App() As String
		Get
			Return ResourceManager.GetString("RRK_str_App", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Biko() As String
		Get
			Return ResourceManager.GetString("RRK_str_Biko", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_BikoHacchu() As String
		Get
			Return ResourceManager.GetString("RRK_str_BikoHacchu", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Busho() As String
		Get
			Return ResourceManager.GetString("RRK_str_Busho", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_BusyoCode() As String
		Get
			Return ResourceManager.GetString("RRK_str_BusyoCode", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Competence() As String
		Get
			Return ResourceManager.GetString("RRK_str_Competence", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_CompetenceName0() As String
		Get
			Return ResourceManager.GetString("RRK_str_CompetenceName0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_CompetenceName1() As String
		Get
			Return ResourceManager.GetString("RRK_str_CompetenceName1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_CompetenceName2() As String
		Get
			Return ResourceManager.GetString("RRK_str_CompetenceName2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_CompetenceName3() As String
		Get
			Return ResourceManager.GetString("RRK_str_CompetenceName3", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_CompetenceName4() As String
		Get
			Return ResourceManager.GetString("RRK_str_CompetenceName4", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_CompetenceName5() As String
		Get
			Return ResourceManager.GetString("RRK_str_CompetenceName5", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Contact() As String
		Get
			Return ResourceManager.GetString("RRK_str_Contact", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_dAcceptanceDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_dAcceptanceDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_dCancelAcceptanceDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_dCancelAcceptanceDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryExpress() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryExpress", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryNormal() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryNormal", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryPrice() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryPrice", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryRecord() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryRecord", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryRecord_All() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryRecord_All", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryRecord1() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryRecord1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryRecord2() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryRecord2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_DeliveryUrgent() As String
		Get
			Return ResourceManager.GetString("RRK_str_DeliveryUrgent", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIDaishiMoney() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIDaishiMoney", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIDaishiName() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIDaishiName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIGenka() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIGenka", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIKakoName() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIKakoName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIKakoTanka() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIKakoTanka", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIOrderStatus() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIOrderStatus", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIPrice() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIPrice", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EDIShohinName() As String
		Get
			Return ResourceManager.GetString("RRK_str_EDIShohinName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_EMail() As String
		Get
			Return ResourceManager.GetString("RRK_str_EMail", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Etc1() As String
		Get
			Return ResourceManager.GetString("RRK_str_Etc1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Etc2() As String
		Get
			Return ResourceManager.GetString("RRK_str_Etc2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoAdd1() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoAdd1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoAdd2() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoAdd2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoAdd3() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoAdd3", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoCode() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoCode", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoContact() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoContact", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoInfo() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoInfo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoName() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoPrice() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoPrice", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoSaki() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoSaki", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoSendName() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoSendName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoType() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoType", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoType01() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoType01", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoType02() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoType02", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoType1() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoType1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HaisoYubin() As String
		Get
			Return ResourceManager.GetString("RRK_str_HaisoYubin", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HasoLimitDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_HasoLimitDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HiyoFutan() As String
		Get
			Return ResourceManager.GetString("RRK_str_HiyoFutan", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HiyoFutan0() As String
		Get
			Return ResourceManager.GetString("RRK_str_HiyoFutan0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_HiyoFutan1() As String
		Get
			Return ResourceManager.GetString("RRK_str_HiyoFutan1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_iAcceptance() As String
		Get
			Return ResourceManager.GetString("RRK_str_iAcceptance", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_KanriID() As String
		Get
			Return ResourceManager.GetString("RRK_str_KanriID", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Kigawari() As String
		Get
			Return ResourceManager.GetString("RRK_str_Kigawari", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_KyotenCode() As String
		Get
			Return ResourceManager.GetString("RRK_str_KyotenCode", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_KyotenName() As String
		Get
			Return ResourceManager.GetString("RRK_str_KyotenName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_MakeDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_MakeDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Mei() As String
		Get
			Return ResourceManager.GetString("RRK_str_Mei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_MeishiInfo() As String
		Get
			Return ResourceManager.GetString("RRK_str_MeishiInfo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_MeishiNo() As String
		Get
			Return ResourceManager.GetString("RRK_str_MeishiNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_MoskmBiko() As String
		Get
			Return ResourceManager.GetString("RRK_str_MoskmBiko", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_MoskmDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_MoskmDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_MoskmNum() As String
		Get
			Return ResourceManager.GetString("RRK_str_MoskmNum", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Name() As String
		Get
			Return ResourceManager.GetString("RRK_str_Name", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_NameMei() As String
		Get
			Return ResourceManager.GetString("RRK_str_NameMei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_NameSei() As String
		Get
			Return ResourceManager.GetString("RRK_str_NameSei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_OLogoPrice() As String
		Get
			Return ResourceManager.GetString("RRK_str_OLogoPrice", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_OrderDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_OrderDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_OrderNo() As String
		Get
			Return ResourceManager.GetString("RRK_str_OrderNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_OrderStatus() As String
		Get
			Return ResourceManager.GetString("RRK_str_OrderStatus", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_orderStatus0() As String
		Get
			Return ResourceManager.GetString("RRK_str_orderStatus0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_orderStatus1() As String
		Get
			Return ResourceManager.GetString("RRK_str_orderStatus1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_orderStatus2() As String
		Get
			Return ResourceManager.GetString("RRK_str_orderStatus2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_orderStatus3() As String
		Get
			Return ResourceManager.GetString("RRK_str_orderStatus3", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_orderStatus4() As String
		Get
			Return ResourceManager.GetString("RRK_str_orderStatus4", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_OrgaID() As String
		Get
			Return ResourceManager.GetString("RRK_str_OrgaID", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_OrgaName() As String
		Get
			Return ResourceManager.GetString("RRK_str_OrgaName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Own() As String
		Get
			Return ResourceManager.GetString("RRK_str_Own", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PaperMode() As String
		Get
			Return ResourceManager.GetString("RRK_str_PaperMode", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PaperMode_All() As String
		Get
			Return ResourceManager.GetString("RRK_str_PaperMode_All", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PaperMode1() As String
		Get
			Return ResourceManager.GetString("RRK_str_PaperMode1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PaperMode2() As String
		Get
			Return ResourceManager.GetString("RRK_str_PaperMode2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PAPR_MODE() As String
		Get
			Return ResourceManager.GetString("RRK_str_PAPR_MODE", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Price() As String
		Get
			Return ResourceManager.GetString("RRK_str_Price", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PrintSide0() As String
		Get
			Return ResourceManager.GetString("RRK_str_PrintSide0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_PrintSide1() As String
		Get
			Return ResourceManager.GetString("RRK_str_PrintSide1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_RubiMei() As String
		Get
			Return ResourceManager.GetString("RRK_str_RubiMei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_RubiSei() As String
		Get
			Return ResourceManager.GetString("RRK_str_RubiSei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_sAcceptanceSyainNo() As String
		Get
			Return ResourceManager.GetString("RRK_str_sAcceptanceSyainNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Sei() As String
		Get
			Return ResourceManager.GetString("RRK_str_Sei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_SeikyuCode() As String
		Get
			Return ResourceManager.GetString("RRK_str_SeikyuCode", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_SeikyuInfo() As String
		Get
			Return ResourceManager.GetString("RRK_str_SeikyuInfo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_SeikyuName() As String
		Get
			Return ResourceManager.GetString("RRK_str_SeikyuName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_SeikyuSakiInfo() As String
		Get
			Return ResourceManager.GetString("RRK_str_SeikyuSakiInfo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Sentaku() As String
		Get
			Return ResourceManager.GetString("RRK_str_Sentaku", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_ShimeDate() As String
		Get
			Return ResourceManager.GetString("RRK_str_ShimeDate", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_ShimeTime() As String
		Get
			Return ResourceManager.GetString("RRK_str_ShimeTime", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Shinsei() As String
		Get
			Return ResourceManager.GetString("RRK_str_Shinsei", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_ShinseiSyainNo() As String
		Get
			Return ResourceManager.GetString("RRK_str_ShinseiSyainNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Sort() As String
		Get
			Return ResourceManager.GetString("RRK_str_Sort", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Sort0() As String
		Get
			Return ResourceManager.GetString("RRK_str_Sort0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Sort1() As String
		Get
			Return ResourceManager.GetString("RRK_str_Sort1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State0() As String
		Get
			Return ResourceManager.GetString("RRK_str_State0", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State1() As String
		Get
			Return ResourceManager.GetString("RRK_str_State1", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State2() As String
		Get
			Return ResourceManager.GetString("RRK_str_State2", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State3() As String
		Get
			Return ResourceManager.GetString("RRK_str_State3", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State4() As String
		Get
			Return ResourceManager.GetString("RRK_str_State4", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State5() As String
		Get
			Return ResourceManager.GetString("RRK_str_State5", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_State6() As String
		Get
			Return ResourceManager.GetString("RRK_str_State6", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_SyainNo() As String
		Get
			Return ResourceManager.GetString("RRK_str_SyainNo", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_TempFile() As String
		Get
			Return ResourceManager.GetString("RRK_str_TempFile", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Tokuisaki() As String
		Get
			Return ResourceManager.GetString("RRK_str_Tokuisaki", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_TokuisakiName() As String
		Get
			Return ResourceManager.GetString("RRK_str_TokuisakiName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Total() As String
		Get
			Return ResourceManager.GetString("RRK_str_Total", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Uketsuke() As String
		Get
			Return ResourceManager.GetString("RRK_str_Uketsuke", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_ULogoPrice() As String
		Get
			Return ResourceManager.GetString("RRK_str_ULogoPrice", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_str_Yubin() As String
		Get
			Return ResourceManager.GetString("RRK_str_Yubin", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_FileName() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_FileName", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_JidoriMuko() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_JidoriMuko", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_JidoriOnOff() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_JidoriOnOff", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_JidoriYuko() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_JidoriYuko", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_Msg001() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_Msg001", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_Name() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_Name", resourceCulture)
		End Get
	End Property
	
	Public Shared ReadOnly Property RRK_View_str_Omote() As String
		Get
			Return ResourceManager.GetString("RRK_View_str_Omote", resourceCulture)
		End Get
	End Property
End Class
