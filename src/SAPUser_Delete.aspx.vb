''' <summary>
''' Configures deletion of tblSAPUser rows and validates the request before deleting.
''' result_initProc checks the production side and sets the pages; when MV_BACKPAGE is empty the
''' back page becomes SAPUser_List. CheckWhereValue requires non-blank comma-separated sOrgaID and
''' nRowNo lists with no blank element. It takes the longer list's length, so "A,B" and "1,2,3" give
''' 3. It then counts matching rows using dbPK2whereA and lets clsCommon.Delete_NumCheck judge the
''' page maximum, requested count and database count. Every failure jumps to Ret, where endLog
''' records the result.
''' </summary>
Public Class SAPUser_Delete
    Inherits Delete_PageBase

    Public Overrides Sub result_initProc()
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Response)
        ' ページセット（受取ページ名, 戻りページ名, メインタイトル, サブタイトル)
        Me.set_PageDataProc(DtsPageCost.SAPUser_Search,
                            IIf(Me(DtsPageCost.MV_BACKPAGE).Equals(""),
                                DtsPageCost.SAPUser_List,
                                Me(DtsPageCost.MV_BACKPAGE)), "%SAPUser_Master_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSAPUser.tableName
    End Sub

    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START")

        Dim rtn As Boolean = False
        Dim sOrgaID As String = Me(tblSAPUser.sOrgaID)
        Dim nRowNo As String = Me(tblSAPUser.nRowNo)

        clsLog.Debug(tblSAPUser.sOrgaID & "=" & sOrgaID)
        clsLog.Debug(tblSAPUser.nRowNo & "=" & nRowNo)

        If Trim(sOrgaID) = "" Then
            clsLog.Debug("Input Value Error " & tblSAPUser.sOrgaID)
            GoTo Ret
        End If

        If Trim(nRowNo) = "" Then
            clsLog.Debug("Input Value Error " & tblSAPUser.nRowNo)
            GoTo Ret
        End If

        Dim iDeleteNum() As String
        Dim iDeleteRowNo() As String
        iDeleteNum = Split(sOrgaID, ",")
        iDeleteRowNo = Split(nRowNo, ",")
        Dim index As Long = 0

        For index = 0 To iDeleteNum.Length - 1
            If Trim(iDeleteNum(index)) = "" Then
                clsLog.Debug("Input Value Error " & iDeleteNum(index))
                GoTo Ret
            End If
        Next

        For index = 0 To iDeleteRowNo.Length - 1
            If Trim(iDeleteRowNo(index)) = "" Then
                clsLog.Debug("Input Value Error " & iDeleteRowNo(index))
                GoTo Ret
            End If
        Next

        Dim intPageMAX As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        Dim ArrCount As Integer = iDeleteNum.Length
        Dim intDBCount As Integer = 0
        If iDeleteRowNo.Length > ArrCount Then
            ArrCount = iDeleteRowNo.Length
        End If

        '存在チェック
        Me.dbValue = New clsDataTable(tblSAPUser.tableName, DBConnection)
        Me.sWhere = dbPK2whereA(dbValue)

        intDBCount = dbValue.DBSelectCount(sWhere)
        dbValue = Nothing

        If clsCommon.Delete_NumCheck(intPageMAX, ArrCount, intDBCount) = False Then
            GoTo Ret
        End If

        rtn = True
Ret:
        Me.endLog(rtn)
        Return rtn

    End Function

    ''' <summary>
    ''' 処理終了と結果をログに出力する
    ''' </summary>
    Private Sub endLog(ByVal rtn As Boolean)
        clsLog.Debug("END " & rtn.ToString)
    End Sub


End Class
