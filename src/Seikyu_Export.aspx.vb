''' <summary>
''' Sets up the Seikyu export page: the search page, the request's backPage as the return target,
''' the export title, and the Seikyu table as the export source.
''' </summary>
Public Class Seikyu_Export
    Inherits Export_PageBase

    Public Overrides Sub result_initProc()
        'Add 2022/11/07
        '本番・開発の切り分け
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Response)

        set_PageDataProc("Seikyu_Search.aspx", Me("backPage"), "%Seikyu_Master_Title%", "")

        'タイトル名書き換え
        setTitle("%Seikyu_Export_Title%")
    End Sub


    Public Overrides Sub setTableName()
        tableName = tblSeikyu.tableName
    End Sub
End Class
