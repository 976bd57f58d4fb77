''' <summary>
''' Configures export of the tblSAPUser table. It checks the production side, sets the search page,
''' the back page from MV_BACKPAGE and the titles, and excludes nRowNo and sSeikyuCode from output
''' through ExclusionList.
''' </summary>
Public Class SAPUser_Export
    Inherits Export_PageBase

    Public Overrides Sub result_initProc()
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Response)
        ' ページセットアップ（前画面URL, 戻るボタン,title, subTitle)
        Me.set_PageDataProc(DtsPageCost.SAPUser_Search,
                            Me(DtsPageCost.MV_BACKPAGE),
                            "%SAPUser_Master_Title%")
        Me.setTitle("%SAPUser_Export_Title%")

        Dim Exclusion() As String = {
        tblSAPUser.nRowNo,
        tblSAPUser.sSeikyuCode
        }
        ExclusionList = New List(Of String)(Exclusion)
    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSAPUser.tableName
    End Sub
End Class
