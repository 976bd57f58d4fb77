''' <summary>
'''    拠点情報一覧　削除
''' </summary>
Public Class KyotenMaster_Delete : Inherits Delete_PageBase

#Region "ページ初期表示"

    ''' <summary>
    '''     ページ初期表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()

        'モバイルチェック
        If isMobile() Then
            ' The page stops here for mobile clients, so neither the permission check nor the page
            ' data setup runs for them.
            mobileError()
            Exit Sub
        End If

        '******************************************************************************************
        '権限チェック
        '*権限情報
        ' 0:システム管理者
        ' 1:管理補助者（システム管理）
        ' 2:管理補助者（企業管理）
        ' 4:一般
        ' 5:ゲスト
        '******************************************************************************************
        Dim bErr As Boolean = False
        ' Parsing sits inside the Try, so a missing or non-numeric competence value is caught
        ' below and treated as a permission error rather than ending the page with an exception.
        Try
            Dim iCompetence As Integer = Integer.Parse(dc_loginADM(ADM.iCompetence))
            '権限チェック
            Select Case iCompetence
                ' Competence 0 and 1 always pass. Competence 2 and 5 pass only when the
                ' organization's master-use flag is exactly "1". Competence 4 always fails. Any
                ' value not listed leaves bErr False and therefore passes.
                Case 0
                    '権限OK
                    bErr = False
                Case 1
                    '権限OK
                    bErr = False
                Case 2
                    '拠点マスタ利用フラグチェック
                    If Not dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1") Then
                        '権限エラー
                        bErr = True
                    End If
                Case 5
                    '拠点マスタ利用フラグチェック
                    If Not dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1") Then
                        '権限エラー
                        bErr = True
                    End If
                Case 4
                    '権限エラー
                    bErr = True
            End Select

        Catch ex As Exception
            bErr = True
        End Try
        If bErr Then
            notCompetenceError()
        End If

        ' データ設定処理
        set_PageDataProc("KyotenMaster_Search.aspx ", _
                         "KyotenMaster_List.aspx", _
                         "%KyotenMaster_Master_Title%", _
                         makeHiddenString())

    End Sub

    ''' <summary>
    '''     検索に使用した隠し項目部分を作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function makeHiddenString() As String
        ' Rebuilds the search conditions as hidden inputs under new names: keySide becomes iSide,
        ' keyType becomes sType, keyText becomes sText, and keyDisplay becomes sDisplay. This lets
        ' the return to the search or list page restore the earlier search.
        clsLog.Debug("makeHiddenString start")

        clsLog.Debug("keySide = " & Me("keySide"))
        clsLog.Debug("keyType = " & Me("keyType"))
        clsLog.Debug("keyText = " & Me("keyText"))
        clsLog.Debug("keyDisplay = " & Me("keyDisplay"))

        Dim strReturn As String = String.Empty

        ' HtmlEncode escapes quotes and angle brackets, so a request value cannot close the value
        ' attribute or add markup. Each of the four inputs ends with vbCrLf.
        strReturn = "<input type=""hidden"" name=""iSide"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keySide")) & """ />" & vbCrLf
        strReturn = strReturn & "<input type=""hidden"" name=""sType"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keyType")) & """ />" & vbCrLf
        strReturn = strReturn & "<input type=""hidden"" name=""sText"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keyText")) & """ />" & vbCrLf
        strReturn = strReturn & "<input type=""hidden"" name=""sDisplay"" value=""" & System.Net.WebUtility.HtmlEncode(Me("keyDisplay")) & """ />" & vbCrLf

        makeHiddenString = strReturn

        clsLog.Debug("makeHiddenString end")
    End Function

    ''' <summary>
    '''     テーブル名を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        ' The base class reads tableName to know which table it deletes from.
        tableName = KyotenMasterTable.tableName
    End Sub

#End Region

#Region " データを削除する処理 "

    ''' <summary>
    '''     実際にデータを削除する処理を実行する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function delete_MainProc() As Boolean

        clsLog.Debug("delete_MainProc start")

        '基本「TRUE」(エラーになったら「FALSE」)
        Dim funcRet As Boolean = True

        ' The standard base deletion runs first. The two regeneration steps below run only if it
        ' returned True.
        funcRet = MyBase.delete_MainProc()
        If funcRet = True Then
            ' Regenerates the location script for the logged-in user's organization. On failure
            ' the records have already been deleted by the base call, but the method still reports
            ' False with message Err001.
            If Not clsCommon.lf_MakeKyotenMasterJS(_dc_loginOGM(OGM.sOrgaID), DBConnection) Then
                setMSG("%KyotenMaster_Msg_Err001%")
                funcRet = False
            End If 'lf_MakeKyotenMasterJS
        End If

        ' The input form is rebuilt only when both the deletion and the script regeneration
        ' succeeded. Its failure sets message Err002.
        If funcRet = True Then
            '*****************************
            '入力画面作成
            Dim cMakeEditInputForm As New clsMakeEditInputForm(_dc_loginOGM(OGM.sOrgaID), _
                                                               "", _
                                                               DBConnection)

            If Not cMakeEditInputForm.makeInputFormMain(DBConnection) Then
                setMSG("%KyotenMaster_Msg_Err002%")
                funcRet = False
            End If

        End If

        clsLog.Debug("delete_MainProc end")

        delete_MainProc = funcRet
    End Function

#End Region

#Region " 削除条件を設定 CheckWhereValue "

    ''' <summary>
    '''     標準削除処理の削除条件処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function CheckWhereValue() As Boolean

        clsLog.Debug("START")
        ' funcRet starts False, so every Exit Function below returns False.
        Dim funcRet As Boolean = False

        '\'''''''''''''''''''''''''''''''''''''''''''''''''
        '\   値チェック
        '\'''''''''''''''''''''''''''''''''''''''''''''''''
        Dim arr_sOrgaID As String = Me(KyotenMasterTable.sOrgaID)
        Dim arr_sID As String = Me(KyotenMasterTable.sID)

        clsLog.Debug(KyotenMasterTable.sOrgaID & "=" & arr_sOrgaID)
        clsLog.Debug(KyotenMasterTable.sID & "=" & arr_sID)

        ' Both values are comma-separated key lists, one entry per selected row. An empty or
        ' whitespace-only list is rejected before splitting.
        If (Trim(arr_sOrgaID) = "") Then
            clsLog.Debug("Input Value Error " & KyotenMasterTable.sOrgaID)
            Exit Function
        End If

        If (Trim(arr_sID) = "") Then
            clsLog.Debug("Input Value Error " & KyotenMasterTable.sID)
            Exit Function
        End If

        ' For example, "A,A" and "1,2" each split into two elements. Position i of the first list
        ' pairs with position i of the second.
        Dim ArrayOrgaID As String() = Split(arr_sOrgaID, ",")
        Dim ArrayID As String() = Split(arr_sID, ",")

        Dim i As Long = 0

        ' Any blank element is rejected. For example, "1,,2" splits into "1", "", "2" and fails
        ' here.
        For i = 0 To ArrayOrgaID.Length - 1
            If (Trim(ArrayOrgaID(i)) = "") Then
                clsLog.Debug("Input Value Error " & ArrayOrgaID(i))
                Exit Function
            End If
        Next

        For i = 0 To ArrayID.Length - 1
            If (Trim(ArrayID(i)) = "") Then
                clsLog.Debug("Input Value Error " & ArrayID(i))
                Exit Function
            End If
        Next

        ' The expected row count is the larger of the two list lengths. For example, OrgaID "A"
        ' with ID "1,2" gives cntLoop = 2.
        Dim cntLoop As Integer = ArrayOrgaID.Length
        If ArrayID.Length > cntLoop Then
            cntLoop = ArrayID.Length
        End If

        '存在チェック
        dbValue = New clsDataTable(KyotenMasterTable.tableName, DBConnection)
        ' The built condition is kept in the sWhere field. The count uses that same condition.
        sWhere = dbPK2whereA(dbValue)
        Dim RecCnt As Integer = dbValue.DBSelectCount(sWhere, True)
        dbValue = Nothing
        ' If fewer rows match than keys were sent, the check fails. For example, with two IDs and
        ' only one matching row, RecCnt 1 < 2, so the method returns False.
        If RecCnt < cntLoop Then
            clsLog.Debug("Record Not Found " & RecCnt & "/" & cntLoop)
            Exit Function
        End If

        ' The method reaches True only after every value check and the existence check have
        ' passed.
        funcRet = True

        clsLog.Debug("E N D")
        CheckWhereValue = funcRet
    End Function

#End Region


End Class
