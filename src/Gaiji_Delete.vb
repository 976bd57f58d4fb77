Option Strict Off
Option Explicit On

'------------------------------------------------------------------------------------------------------------------------
'機能：      外字マスター登録
'------------------------------------------------------------------------------------------------------------------------

Public Class Gaiji_Delete
    Inherits Delete_PageBase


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
        ' The base delete page acts on the external-character table named here.
        tableName = tableNameList.tblGaiji
    End Sub

    ''' <summary>WHERE文字列の設定</summary>
    ''' <remarks></remarks>
    Public Overrides Function CheckWhereValue() As Boolean
        ' Every Exit Function below returns the Boolean default False, so any failed check blocks
        ' the deletion.
        Dim bErrChk As Boolean = False
        clsLog.Debug("START")

        Dim strValue As String = Me(tblGaiji.lID)

        clsLog.Debug(tblGaiji.lID & "=" & strValue)

        ' An empty or whitespace-only lID is rejected before any database work.
        If Trim(strValue) = "" Then
            clsLog.Debug("Input Value Error " & tblGaiji.lID)
            Exit Function
        End If

        ' lID may hold several comma-separated IDs. An empty element such as the middle of "3,,5"
        ' rejects the whole request.
        Dim strSplitValue() As String = Split(strValue, ",")
        Dim cnt As Long = 0L
        For cnt = 0 To strSplitValue.Length - 1
            If Trim(strSplitValue(cnt)) = "" Then
                clsLog.Debug("Input Value Error " & strSplitValue(cnt))
                Exit Function
            End If
        Next

        ' MASTER_PAGEMAX goes through Integer.Parse, which throws if the setting is not numeric.
        Dim pagemax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        Dim valuemax As Integer = strSplitValue.Length
        dbValue = New clsDataTable(tblGaiji.tableName, DBConnection)
        ' The WHERE clause built by dbPK2whereA stays in sWhere. The row count it matches, the
        ' number of requested IDs and the page maximum all go to Delete_NumCheck, and a False from
        ' it aborts.
        sWhere = dbPK2whereA(dbValue)
        Dim CheckVal As Integer = dbValue.DBSelectCount(sWhere)
        dbValue = Nothing

        If clsCommon.Delete_NumCheck(pagemax, valuemax, CheckVal) = False Then
            Exit Function
        End If

        bErrChk = True

        clsLog.Debug("E N D")
        Return bErrChk
    End Function

End Class
