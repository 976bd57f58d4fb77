''' <summary>
''' Export page for the RRK_EX table that uses the standard back links, menu title and export title
''' through Export_PageBase.set_PageDataProc.
''' </summary>
Public Class Export_GaikinHattyu
    Inherits Export_PageBase

    'Function：ページロード
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Page.DataBind()
    End Sub

    Public Overrides Sub result_initProc()
        set_PageDataProc("RRK_Search.aspx", "RRK_List.aspx", "%RRK_Master_Title%")
        setTitle("%RRK_Export_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = RRK_EX.tableName
    End Sub
End Class
