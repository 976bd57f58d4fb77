Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class Import
	Inherits Import_PageBase

	Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
		Call Page.DataBind()
	End Sub

	''' <summary>
	''' After the base start-up, session values are copied into the browser data.
	''' </summary>
	Protected Overrides Sub startProc()
		MyBase.startProc()
		MyBase.setSession2BrowserData(False)
	End Sub

	Public Overrides Sub result_initProc()
		' The back page and the table name are read through the page's default indexer under
		' "backPage" and "tableName".
		set_PageDataProc(Me("backPage"), "", "")
		setTitle("%Common_Button_Import%")
	End Sub

	Public Overrides Sub setTableName()
		tableName = Me("tableName")
	End Sub

	''' <summary>
	''' ファイルが存在するかチェック
	''' </summary>
	''' <returns></returns>
	Protected Overrides Function checkFile() As Boolean
		'ファイルが存在するかチェックする
		Dim mydb As DataCheck_base = DataCheck_base.GetInstance(tableName)
		' The check passes only if importDos.exe exists one folder above the page, as reported by
		' the table's DataCheck_base instance.
		If Not mydb.CheckFileExist(Server.MapPath("../") & "importDos.exe") Then
			Return False
		End If

		Return True
	End Function

End Class
