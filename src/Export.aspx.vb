Imports System.Web
Public Class Export
	Inherits Export_PageBase

    Private Sub Export_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Page.DataBind()
    End Sub

    Public Overrides Sub result_initProc()
        set_PageDataProc("RRK_Search.aspx", "", "%RRK_Master_Title%")
        ' Runs after set_PageDataProc has filled the base placeholders, so it sets
        ' %backPage_search% again and adds the %back_URL_MenuOrder% link, which the empty list URL
        ' passed above leaves out.
        SetPage_Data("RRK_Search.aspx", "MenuOrderSystem.aspx")
        setTitle("%RRK_Export_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = RRK_EX.tableName
    End Sub

    'Function：Menu Orderのデータエクスポートページを作成する
    'Argument：なし
    'Return：なし
    Public Sub SetPage_Data(ByVal backUrlSearch As String, ByVal backUrlMenuOrder As String)

        clsLog.Debug("backUrlSearch : " & backUrlSearch)
        clsLog.Debug("backUrlMenuOrder : " & backUrlMenuOrder)

        setReplace_Value("%backPage_search%", backUrlSearch)
        setReplace_Value("%back_URL_MenuOrder%", backUrlMenuOrder)
        ' The organisation ID is read through getSesseionValue from the session data kept in the
        ' database.
        setReplace_Value("%S_ORGA_ID%", MyBase.getSesseionValue("sOrgaID"))

    End Sub

End Class
