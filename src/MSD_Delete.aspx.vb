''' <summary>
''' Deletes MSD records chosen on the list page, following the base page's lifecycle hooks.
''' result_initProc first refuses the login when its competence type and OGM flags do not permit MSD
''' maintenance, then creates dbMSD and sets the back link. CheckWhereValue validates the three
''' posted key lists, counts how many key sets match a deletable row and, on success, leaves dbValue
''' holding a new clsMSDTable. delete_MainProc acts only when the inherited isDelete is True, hands
''' dbValue's table to dbMSD and runs the delete inside one transaction, committing only when
''' DBDelete reports success.
''' </summary>
Public Class MSD_Delete
    Inherits Delete_PageBase

    Protected dbMSD As clsMSDTable

    ''' <summary>
    ''' クエリー処理後実行
    ''' </summary>
    Public Overrides Sub result_initProc()

        If isMobile() Then mobileError()

        Dim isError As Boolean = False
        ' Only shonin, kanri and dairiKanri logins are tested; ippan, dairiShinsei and any other
        ' type pass. Any exception while parsing the competence value or reading the flags lands
        ' in the Catch and counts as no permission.
        Try
            '権限種別によって分岐
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    'do nothing
                Case clsCommon.iCompetence.shonin
                    ' A shonin login needs the MSD approval setting to be "1" or "2"; any other
                    ' value, including an empty one, is refused.
                    If Not (dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")) Then
                        isError = True
                    End If

                ' Both manager types need the login's OGM iGenkoFlg to equal "1".
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    '現調フラグチェック
                    If Not dc_loginOGM(OGM.iGenkoFlg).Equals("1") Then
                        isError = True
                    End If

                Case clsCommon.iCompetence.dairiShinsei
                    'なにもしない
                Case Else
            End Select

        Catch ex As Exception
            isError = True

        End Try

        If isError Then notCompetenceError()

        ' dbMSD is the table object that delete_MainProc later deletes through, so it must exist
        ' before that method runs.
        dbMSD = New clsMSDTable("", DBConnection)

        ' An empty backPage request value falls back to MSD_List.aspx, so the back button always
        ' has a target.
        Dim strBackPage As String = ""

        '一覧に戻るボタンのリンク先を切り替える
        strBackPage = IIf(Me("backPage").Equals(""), "MSD_List.aspx", Me("backPage"))
        Dim strMasSyubetsu As String = "%MSD_Master_Title%"

        set_PageDataProc("MSD_Search.aspx", strBackPage, strMasSyubetsu, "")
    End Sub

    Public Overrides Sub setTableName()
        tableName = MSD.tableName
    End Sub

    ''' <summary>
    ''' 削除処理
    ''' </summary>
    ''' <remarks>
    ''' 返り値:True  ：削除が成功
    '''                  False ：削除が失敗
    ''' </remarks>
    Public Overrides Function delete_MainProc() As Boolean
        ' The result stays False unless DBDelete succeeds. When isDelete is False, nothing is
        ' deleted and errMSG is shown instead.
        delete_MainProc = False

        Try
            If isDelete = True Then
                ' The table prepared in dbValue is handed to dbMSD. The delete then runs in a
                ' transaction that is committed only when DBDelete returns True and rolled back
                ' otherwise.
                dbMSD.TableValue = dbValue.TableValue
                dbMSD.DBBeginTransaction()
                If dbMSD.DBDelete("") Then delete_MainProc = True
                If delete_MainProc = True Then
                    dbMSD.DBCommit()
                Else
                    dbMSD.DBRollBack()
                End If
            Else
                setMSG(errMSG)
            End If
        Catch ex As Exception
            ' Any exception is logged and the method returns False.
            clsLog.Err("削除処理で例外が発生しました。", ex)
            dbValue.DBRollBack()
            delete_MainProc = False
        End Try

    End Function

    ''' <summary>
    ''' 画面側の入力値チェックに合格した場合の処理<br/>
    ''' 削除処理で使用する「where文」に使用する値のチェックを行う<br/>
    ''' </summary>
    ''' <returns>True：OK　，　False：入力エラー</returns>
    Public Overrides Function CheckWhereValue() As Boolean
        ' The result stays False until every check passes, so each early Exit Function reports an
        ' input error.
        clsLog.Debug("START", Nothing) : CheckWhereValue = False

        Dim sOrgaID As String = Me(MSD.sOrgaID)
        Dim sSyainNo As String = Me(MSD.sSyainNo)
        Dim sMeishiNo As String = Me(MSD.sMeishiNo)
        clsLog.Debug(MSD.sOrgaID & "=" & sOrgaID, Nothing)
        clsLog.Debug(MSD.sSyainNo & "=" & sSyainNo, Nothing)
        clsLog.Debug(MSD.sMeishiNo & "=" & sMeishiNo, Nothing)

        ' Each of the three key values must be non-blank before it is split.
        If Trim(sOrgaID) = "" Then clsLog.Debug("Input Value Error " & MSD.sOrgaID, Nothing) : Exit Function
        If Trim(sSyainNo) = "" Then clsLog.Debug("Input Value Error " & MSD.sSyainNo, Nothing) : Exit Function
        If Trim(sMeishiNo) = "" Then clsLog.Debug("Input Value Error " & MSD.sMeishiNo, Nothing) : Exit Function

        ' The values are comma-separated lists read position by position, so item i of each list
        ' forms one key set; "A,,B" fails below because its middle item is blank.
        Dim strOrgaID As String() = Split(sOrgaID, ",")
        Dim strSyainNo As String() = Split(sSyainNo, ",")
        Dim strMeishiNo As String() = Split(sMeishiNo, ",")

        Dim i As Long = 0
        For i = 0 To strOrgaID.Length - 1
            If Trim(strOrgaID(i)) = "" Then clsLog.Debug("Input Value Error " & strOrgaID(i), Nothing) : Exit Function
        Next
        For i = 0 To strSyainNo.Length - 1
            If Trim(strSyainNo(i)) = "" Then clsLog.Debug("Input Value Error " & strSyainNo(i), Nothing) : Exit Function
        Next
        For i = 0 To strMeishiNo.Length - 1
            If Trim(strMeishiNo(i)) = "" Then clsLog.Debug("Input Value Error " & strMeishiNo(i), Nothing) : Exit Function
        Next

        Dim pageMAX As Integer
        pageMAX = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))

        ' sendMAX is the length of the longest list. With lists of lengths 2, 2 and 3 it is 3, and
        ' the loop then reads a missing item of a shorter list; that exception is caught and the
        ' check fails.
        Dim sendMAX As Integer = strOrgaID.Length
        If sendMAX < strSyainNo.Length Then sendMAX = strSyainNo.Length
        If sendMAX < strMeishiNo.Length Then sendMAX = strMeishiNo.Length

        Dim selectMAX As Integer
        dbValue = New clsMSDTable("", DBConnection)

        selectMAX = 0
        selectMAX = 0
        Try
            ' A key set counts once when at least one row matches it with lPrintSide and lKigawari
            ' both 0 and an ADM row shares its sOrgaID and sSyainNo. Single quotes are doubled so
            ' a value such as O'K stays inside its literal.
            For i = 0 To sendMAX - 1
                Dim strWhere As String = ""
                strWhere = "MSD." & MSD.sOrgaID & "='" & Replace(strOrgaID(i), "'", "''") & "'"
                strWhere = strWhere & " and MSD." & MSD.sSyainNo & "='" & Replace(strSyainNo(i), "'", "''") & "'"
                strWhere = strWhere & " and MSD." & MSD.sMeishiNo & "='" & Replace(strMeishiNo(i), "'", "''") & "'"
                strWhere = strWhere & " and MSD." & MSD.lPrintSide & "=0"
                strWhere = strWhere & " and MSD." & MSD.lKigawari & "=0"
                strWhere = strWhere & " and MSD.sOrgaID = ADM.sOrgaID and MSD.sSyainNo = ADM.sSyainNo"
                ' selectMAX counts key sets, not rows: three key sets of which two match give
                ' selectMAX 2 and sendMAX 3.
                If dbValue.DBSelectCount(strWhere, True) > 0 Then selectMAX = selectMAX + 1
            Next
        Catch ex As Exception
            clsLog.Debug("Error Get MSD " & ex.Message, Nothing)
            Exit Function
        End Try

        ' Delete_NumCheck receives the configured page maximum, the requested count and the
        ' matched count, and a False result ends the check as failed.
        If clsCommon.Delete_NumCheck(pageMAX, sendMAX, selectMAX, True) = False Then Exit Function

        CheckWhereValue = True

        clsLog.Debug("E N D", Nothing)
    End Function

End Class
