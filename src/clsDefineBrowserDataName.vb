''' <summary>
''' Keys of the request and login values (browserData) that ListMSD_PageBase reads. Each value is
''' its own name.
''' </summary>
Public Class clsDefineBrowserDataName
    Public Const sOrgaID As String = "sOrgaID"
    Public Const lOrderStatus As String = "lOrderStatus"
    Public Const lvCheck As String = "lvCheck"
    Public Const iDirectOrder As String = "iDirectOrder"
    Public Const iProductMasterFlg As String = "iProductMasterFlg"
End Class
