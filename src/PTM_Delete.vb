Option Explicit On

''' <summary>
''' Fills the Delete_PageBase hooks. CheckWhereValue validates the keys and stores sWhere, and
''' delete_MainProc then deletes using that same sWhere, so the check has to run before the delete.
''' </summary>
Public Class PTM_Delete
    Inherits Delete_PageBase

    ''' <summary>
    ''' コンストラクター
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
            Exit Sub
        End If


#Region "契約機能チェック"

        Dim NG_User_Flag As Boolean = False
        '#######################################
        'IDがADMINの場合
        '#######################################
        Try
            ' Same competence rules as the search pages: 0, 1 and 4 are rejected, and 2 and 5 need
            ' the contract's pattern flag to be "1". A parse failure is caught and also rejects.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    NG_User_Flag = True
                Case 2, 5
                    ' 契約管理画面の[利用帳票の制限]にチェックが入っているかチェック
                    If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        NG_User_Flag = True
                    End If
                Case 1
                    NG_User_Flag = True
                Case 4
                    NG_User_Flag = True
            End Select
        Catch ex As Exception
            NG_User_Flag = True
        End Try

        If NG_User_Flag Then
            notCompetenceError()
        End If

#End Region


        '画面の設定をする
        set_PageDataProc("PTM_Search.aspx", CStr(IIf(Me("backPage").Equals(""), "PTM_List.aspx", Me("backPage"))), "%PTM_Master_Title%", "")

    End Sub

    ''' <summary>
    ''' テーブル名代入
    ''' </summary>
    Public Overrides Sub setTableName()
        ' Points the base class at the PTM table.
        tableName = PTM.tableName
    End Sub

    ''' <summary>
    ''' 入力値をチェックする
    ''' </summary>
    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START")

        ' Starts as False, so every early Exit Function below reports invalid input.
        CheckWhereValue = False

        Dim sOrgaID As String
        Dim sID As String

        ' sOrgaID and sID come through the default indexer.
        sOrgaID = Me(PTM.sOrgaID)
        sID = Me(PTM.lID)
        clsLog.Debug(PTM.sOrgaID & "=" + sOrgaID)
        clsLog.Debug(PTM.lID & "=" + sID)

        '変数チェック
        If Not Trim(sOrgaID) = "" Then
        Else
            ' A blank or whitespace-only organisation value fails before any splitting.
            clsLog.Debug("Input Value Error " & PTM.sOrgaID)
            Exit Function
        End If

        If Not Trim(sID) = "" Then
        Else
            ' The same rule applies to the ID value.
            clsLog.Debug("Input Value Error " & PTM.lID)
            Exit Function
        End If

        ' Either value may hold a comma-separated list covering several rows. Every element must
        ' be non-blank, so "A,,B" or a trailing comma fails the check.
        Dim sOrgaIDList() As String = Split(sOrgaID, ",")
        Dim sIDList() As String = Split(sID, ",")

        Dim iLoop As Long = 0

        For iLoop = 0 To sOrgaIDList.Length - 1
            If Trim(sOrgaIDList(iLoop)) = "" Then
                clsLog.Debug("Input Value Error " & sOrgaIDList(iLoop))
                Exit Function
            End If
        Next

        For iLoop = 0 To sIDList.Length - 1
            If Trim(sIDList(iLoop)) = "" Then
                clsLog.Debug("Input Value Error " & sIDList(iLoop))
                Exit Function
            End If
        Next

        ' The page maximum comes from settings. A non-numeric setting makes Integer.Parse throw
        ' out of this function.
        Dim iDelete_PageMAX As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        ' idmax is the longer of the two lists. For example, three organisation IDs with two
        ' record IDs gives 3.
        Dim idmax As Integer = sOrgaIDList.Length
        If sIDList.Length > idmax Then
            idmax = sIDList.Length
        End If

        'Select数の取得
        dbValue = New clsDataTable(PTM.tableName, Me.DBConnection)
        ' dbPK2whereA builds the key condition from the current row values and keeps it in the
        ' shared sWhere field.
        sWhere = dbPK2whereA(dbValue)
        ' This counts the rows matching sWhere. Delete_NumCheck then weighs the page maximum, the
        ' requested count and the found count, and a False result leaves CheckWhereValue False.
        Dim iRegistration As Integer = dbValue.DBSelectCount(sWhere, True)
        dbValue = Nothing

        'DB取得結果数のチェック
        If clsCommon.Delete_NumCheck(iDelete_PageMAX, idmax, iRegistration, True) = False Then
            Exit Function
        End If

        CheckWhereValue = True
        clsLog.Debug("E N D")
    End Function

    ''' <summary>
    ''' データベースの更新作業を行う
    ''' </summary>
    Public Overrides Function delete_MainProc() As Boolean
        Dim bResult As Boolean = False
        Try
            ' When isDelete is not set, only errMSG is shown and the method returns False.
            If isDelete Then
                dbValue.DBBeginTransaction()

                bResult = dbValue.DBDelete(sWhere)
                If bResult Then
                    ' The companion table is cleared with the same sWhere only after the main
                    ' delete succeeds, and only when either setting is exactly "ON". Because Or
                    ' does not short-circuit, both settings are always looked up.
                    If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
                        Dim dbPTMEnColumn As New clsDataTable(tblPTMEnableGenkoColumn.tablename, DBConnection)
                        bResult = dbPTMEnColumn.DBDelete(sWhere)
                    End If
                End If

                ' The transaction is committed only when every attempted delete returned True. A
                ' False from either delete rolls everything back.
                If bResult Then
                    dbValue.DBCommit()
                Else
                    dbValue.DBRollBack()
                End If
            Else
                setMSG(errMSG)
            End If
        Catch ex As Exception
            ' Any exception is logged, rolled back and reported as False.
            clsLog.Err("削除処理で例外が発生しました。", ex)
            dbValue.DBRollBack()
            bResult = False
        End Try

        Return bResult

    End Function

End Class
