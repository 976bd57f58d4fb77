' Page startup loads session data, builds the side bar, then calls replace_editUnload, with
' isStartProc stopping any repeat startProc call from running these steps again.
Imports System.Data.SqlClient.SqlConnection
Imports System.Data.SqlClient.SqlCommand
Imports System.Data.SqlClient.SqlDataReader
Partial Public Class Edit
    Inherits Master_PageBase
    Protected isNewGNK As Boolean
    Protected searchListURL As String = ""
    Protected isNewMSD As Boolean
    Protected dbPTM As clsDataTable
    Protected dcPTM As Dictionary(Of String, String)
    Protected PTMFilePath As String = String.Empty
    Protected dbMakeInputForm As clsDataTable = Nothing
    Protected Overrides Sub startProc()
        If isStartProc = True Then Exit Sub

        getDBsessionData()
        setSideBar()
        ' Because this is set before replace_editUnload, any startProc call made from inside it
        ' returns at once.
        isStartProc = True
        replace_editUnload()

    End Sub

End Class
