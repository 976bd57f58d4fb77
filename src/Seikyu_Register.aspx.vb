''' <summary>
''' Connects the Seikyu register page to the Seikyu table. Its return targets are the search page
''' and the request's backPage, or Seikyu_List.aspx when backPage is empty, and new entries go to
''' Seikyu_Edit.aspx. It adds no save logic of its own.
''' </summary>
Public Class Seikyu_Register
    Inherits Register_PageBase

    Public Overrides Sub result_initProc()

        Dim LoginID As String = _dc_loginADM(ADM.sOrgaID)

        '本番・開発の切り分け
        CheckProductionSide(LoginID, Response)

        'データ持ち（セッション）
        set_PageDataProc("Seikyu_Search.aspx", CStr(IIf(Me("backPage").Equals(""), "Seikyu_List.aspx", Me("backPage"))), "%Seikyu_Master_Title%", "")

    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSeikyu.tableName
    End Sub

    Public Overrides Sub replaceNewEditPath()

        setReplace_Value("%newProc_URL%", "Seikyu_Edit.aspx")

    End Sub

End Class
