Option Strict Off
Option Explicit On

'------------------------------------------------------------------------------------------------------------------------
'機能：      外字マスター登録
'------------------------------------------------------------------------------------------------------------------------

Public Class Gaiji_Register
   Inherits Register_PageBase


    ''' <summary>初期処理</summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        'ログインした組織IDが都設定で運用しているとき、処理をストップする     2008/08/19 START
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)
        ' 2008/08/19 END
        set_PageDataProc("Gaiji_Search.aspx", IIf(Me("backPage").Equals(""), "Gaiji_List.aspx", Me("backPage")), "%Gaiji_Master_Title%", "")
    End Sub

    ''' <summary>テーブル名の設定</summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        ' The base register page writes to the external-character table named here.
        tableName = tableNameList.tblGaiji
    End Sub


    ''' <summary>遷移先ファイル名の変換</summary>
    ''' <remarks></remarks>
    Public Overrides Sub replaceNewEditPath()
        ' The new-entry link goes to the edit page.
        setReplace_Value("%newProc_URL%", "Gaiji_Edit.aspx")
    End Sub

End Class
