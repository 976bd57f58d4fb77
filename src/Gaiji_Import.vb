Option Strict Off
Option Explicit On

'------------------------------------------------------------------------------------------------------------------------
'機能：      外字マスタ登録
'------------------------------------------------------------------------------------------------------------------------

Public Class Gaiji_Import
   Inherits Import_PageBase

    ''' <summary>
    ''' Returning True accepts every uploaded file at this page's level.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function

    ''' <summary>初期処理</summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        'ログインした組織IDが都設定で運用しているとき、処理をストップする     2008/08/19 START
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)
        ' 2008/08/19 END
        set_PageDataProc("Gaiji_Search.aspx", "", "%Gaiji_Master_Title%", "")
        ' This uses the same page data as export, with an import-specific title key.
        setTitle("%Gaiji_Import_Title%")
    End Sub

    ''' <summary>テーブル名の設定</summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        ' Imported rows go to the external-character table named here.
        tableName = tableNameList.tblGaiji
    End Sub

End Class
