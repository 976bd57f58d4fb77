''' <summary>
''' Export page for the RRK_EX table that fills the back-link and title placeholders with its own
''' SetPage_Data instead of the base set_PageDataProc. That method always builds the hidden value
''' with makeHiddenValue and puts the session organisation ID into %S_ORGA_ID%. result_initProc then
''' passes the same ID to setOrgaID before it sets the title.
''' </summary>
Public Class Export_Kanri
    Inherits Export_PageBase

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call Page.DataBind()
    End Sub

    Public Overrides Sub result_initProc()
        SetPage_Data("RRK_Search.aspx", "RRK_List.aspx", "%RRK_Master_Title%")
        setOrgaID(getSesseionValue("sOrgaID"))
        setTitle("%RRK_Export_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = RRK_EX.tableName
    End Sub

    Public Sub SetPage_Data(ByVal backUrlSearch As String, ByVal backUrlList As String, ByVal menuIndex As String)

        clsLog.Debug("backUrlSearch : " & backUrlSearch)
        clsLog.Debug("backUrlList : " & backUrlList)
        clsLog.Debug("menuIndex : " & menuIndex)
        
		setReplace_Value("%backPage_search%", backUrlSearch)
        setReplace_Value("%back_URL_List%", backUrlList)
		setReplace_Value("%MENU_TITLE%", menuIndex)
		setReplace_Value("%S_ORGA_ID%", MyBase.getSesseionValue("sOrgaID"))
		sethiddenValue(makeHiddenValue())

	End Sub


End Class
