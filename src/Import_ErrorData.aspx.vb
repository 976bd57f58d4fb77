''' <summary>
''' Import page variant whose file check passes when the error file named from the "filedata"
''' resource exists in the work folder under the base directory. It looks for _error_b.csv first and
''' then _error_b.txt. Otherwise it fills the back page, title and table name the same way as
''' Import.
''' </summary>
Public Class Import_ErrorData
	Inherits Import_PageBase


	Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
		Call Page.DataBind()
	End Sub


	Public Overrides Sub result_initProc()
		set_PageDataProc(Me("backPage"), "", "")
		setTitle("%Common_Button_Import%")
	End Sub

	Public Overrides Sub setTableName()
		tableName = Me("tableName")
	End Sub

	Protected Overrides Function checkFile() As Boolean
		'ファイルが存在するかチェックする
		Dim path As String
		path = clsCommon.getBaseDirectory() & "work\" & stringResources.GetString("filedata") & "_error_b.csv"

		Dim result As Boolean = clsCommon.CheckFileExist(path)
		If result Then
			Return True
		End If

		path = clsCommon.getBaseDirectory() & "work\" & stringResources.GetString("filedata") & "_error_b.txt"

		result = clsCommon.CheckFileExist(path)
		If result Then
			Return True
		End If

        Return False
	End Function

End Class
