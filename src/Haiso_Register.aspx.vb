''' <summary>
''' Handles registration of records in the tblHaiso table, after CheckProductionSide has run against
''' the login organization. When the base registration succeeds and the request carries an sOrgaID,
''' it rebuilds that organization's delivery script through create_js_Haiso. If the rebuild fails,
''' the result is False and a dedicated error message is set.
''' </summary>
Public Class Haiso_Register
    Inherits Register_PageBase
    Public Overrides Sub result_initProc()
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)
        ' The return page is the request's backPage value, or Haiso_List.aspx when backPage is
        ' empty.
        set_PageDataProc("Haiso_Search.aspx", IIf(Me("backPage").Equals(""), "Haiso_List.aspx", Me("backPage")), "%Haiso_Master_Title%")
        setOrgaID(Me("sOrgaID"))
    End Sub
    Public Overrides Sub setTableName()
        tableName = "tblHaiso"
    End Sub
    Public Overrides Sub replaceNewEditPath()
        setReplace_Value("%newProc_URL%", "Haiso_Edit.aspx")
    End Sub

    Protected Overrides Function register_MainProc() As Boolean
        register_MainProc = MyBase.register_MainProc
        If register_MainProc Then
            If Not Me("sOrgaID") = "" Then
                register_MainProc = clsWebCommon.create_js_Haiso(Me("sOrgaID"), True)
            End If
            If register_MainProc = False Then errMessage = "%Haiso_Register_msg_jsCreateErr%"

        End If
    End Function

End Class
