''' <summary>
''' Page names, request keys and placeholder parts of the SAP user pages. A module, so the MV_
''' names are also reachable without the module name. Names ending in a column name plus MV_VALUE,
''' MV_BACK_VALUE or MV_SEARCH (for example "sSyainNo_Value") are the placeholders and request keys
''' the pages' templates use.
''' </summary>
Public Module DtsPageCost
    Public Const SAPUser_Search As String = "SAPUser_Search.aspx"
    Public Const SAPUser_List As String = "SAPUser_List.aspx"
    Public Const SAPUserADM_Search As String = "SAPUserADM_Search.html"

    ''' <summary>Request key of the page to go back to, as Register_PageBase pages read it.</summary>
    Public Const MV_BACKPAGE As String = "backPage"
    Public Const MV_BACK_URL As String = "%BACK_URL%"
    Public Const MV_ORGAIDVALUE As String = "%ORGAIDVALUE%"
    Public Const MV_SEIKYUCODE As String = "sSeikyuCode"
    Public Const MV_SEIKYUNAME As String = "sSeikyuName"

    Public Const MV_VALUE As String = "_Value"
    Public Const MV_BACK_VALUE As String = "_BackValue"
    Public Const MV_SEARCH As String = "_Search"

    ''' <summary>Session and request key of the page token, the same "Token" the other pages check.</summary>
    Public Const MV_TOKEN As String = "Token"
    Public Const MV_INDEX As String = "Index"
    ''' <summary>Request key of the edit mode ("I" or "U"), as SAPUser_Register reads it.</summary>
    Public Const MV_EDIT_MODE As String = "Edit_Mode"
End Module
