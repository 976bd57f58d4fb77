''' <summary>
''' Checks a delete request for Seikyu rows before the delete base page acts on it. CheckWhereValue
''' takes comma-separated organization IDs and Seikyu codes from the request, rejects blanks, and
''' builds the key where clause, keeping it in sWhere. clsCommon.Delete_NumCheck then compares the
''' configured maximum, the requested count and the number of matching rows. The method returns True
''' only when every check passes.
''' </summary>
Public Class Seikyu_Delete
    Inherits Delete_PageBase

    'Web画面初期化
    Public Overrides Sub result_initProc()

        Dim LoginID As String = _dc_loginADM("sOrgaID")

        '本番・開発の切り分け
        CheckProductionSide(LoginID, Response)

        'データ持ち（セッション）
        set_PageDataProc("Seikyu_Search.aspx", CStr(IIf(Me("backPage").Equals(""), "Seikyu_List.aspx", Me("backPage"))), "%Seikyu_Master_Title%", "")

    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSeikyu.tableName
    End Sub

    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START", Nothing)
        Dim rtn As Boolean = False

        'キー情報取得
        Dim val_sOrgaID As String = Me(tblSeikyu.sOrgaID)
        Dim val_sSeikyuCode As String = Me(tblSeikyu.sSeikyuCode)

        clsLog.Debug(tblSeikyu.sOrgaID & "=" & val_sOrgaID, Nothing)
        clsLog.Debug(tblSeikyu.sSeikyuCode & "=" & val_sSeikyuCode, Nothing)

        'Nullチェック
        If Trim(val_sOrgaID) = "" Then
            clsLog.Debug("Input Value Error " & tblSeikyu.sOrgaID, Nothing)
            ' Exit Function returns False when either list is blank.
            Exit Function
        End If

        If Trim(val_sSeikyuCode) = "" Then
            clsLog.Debug("Input Value Error " & tblSeikyu.sSeikyuCode, Nothing)
            Exit Function
        End If

        'データ分割
        Dim arr_sOrgaID() As String = Split(val_sOrgaID, ",")
        ' Each list is split on commas, so "1,,2" yields an empty middle piece and fails the
        ' checks below.
        Dim arr_sSeikyuCode() As String = Split(val_sSeikyuCode, ",")

        Dim lFor As Long = 0
        'Nullチェック（分割後）
        For lFor = 0 To arr_sOrgaID.Length - 1
            If Trim(arr_sOrgaID(lFor)) = "" Then
                clsLog.Debug("Input Value Error " & arr_sOrgaID(lFor), Nothing)
                Exit Function
            End If
        Next

        For lFor = 0 To arr_sSeikyuCode.Length - 1
            If Trim(arr_sSeikyuCode(lFor)) = "" Then
                clsLog.Debug("Input Value Error " & arr_sSeikyuCode(lFor), Nothing)
                Exit Function
            End If
        Next

        'Where文生成
        Dim iDeleteMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))

        ' The requested count is the longer list's length; "A,B" as IDs with "1,2,3" as codes
        ' gives 3.
        Dim iDeleteRow As Integer = arr_sOrgaID.Length
        If arr_sSeikyuCode.Length > iDeleteRow Then
            iDeleteRow = arr_sSeikyuCode.Length
        End If

        dbValue = New clsDataTable(tblSeikyu.tableName, DBConnection)
        ' sWhere is a page member, so the clause built here stays available after this method
        ' returns.
        sWhere = dbPK2whereA(dbValue)

        Dim iTableCount As Integer = dbValue.DBSelectCount(sWhere, True)

        '取得データ件数チェック
        dbValue = Nothing
        ' A False from Delete_NumCheck makes the method return False.
        If clsCommon.Delete_NumCheck(iDeleteMax, iDeleteRow, iTableCount, True) = False Then
            Exit Function
        End If

        rtn = True
        clsLog.Debug("E N D", Nothing)
        Return rtn
    End Function
End Class
