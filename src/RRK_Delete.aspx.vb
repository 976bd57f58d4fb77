''' <summary>
''' Deletes or cancels order rows chosen by comma-separated row numbers and shows the outcome on a
''' result page. mainProc sets the table, checks access in result_initProc and sets the title from
''' hdnMode. It then runs CheckWhereValue, which validates the input, builds sWhere and checks the
''' row counts. After that it calls delete and picks the success or failure message. When hdnMode is
''' "DEL", delete_MainProc removes the rows; any other mode marks them with lState "1". Both paths
''' work inside one transaction.
''' </summary>
Public Class RRK_Delete
    Inherits Delete_PageBase

    Public Overrides Sub mainProc()
        HTMLFileName = "Result.html"
        Call setTableName()
        Call result_initProc()

        ' -- Title に表示する処理名の設定
        If Me("hdnMode") = "DEL" Then
            setTitle("%Delete_PageBase_Title%")
        Else
            setTitle("%Cancel_PageBase_Title%")
        End If

        '　-- Where, PK値のチェック処理 （OK=True, NG=False）
        If CheckWhereValue() = False Then
            ' Any message already set during the checks is appended below the error heading.
            setMSG("<h5 class=""text15"">%Delete_PageBase_Msg_Error001%</h5>" & vbCrLf & MSG)
            Exit Sub
        End If

        '　-- データーの削除処理 （OK=True, NG=False）
        If delete() = True Then
            If Me("hdnMode") = "DEL" Then
                setMSG("<h5 class=""text15"">%Delete_PageBase_Msg_Success%</h5>")   'このデータは正常に削除されました。
            Else
                setMSG("<h5 class=""text15"">%Cancel_PageBase_Msg_Success%</h5>")   'このデータは取消しされました。
            End If
        Else
            If Me("hdnMode") = "DEL" Then
                setMSG("<h5 class=""text15"">%Delete_PageBase_Msg_Error001%</h5>" & vbCrLf & MSG)   'このデータは削除出来ません。
            Else
                setMSG("<h5 class=""text15"">%Cancel_PageBase_Msg_Error001%</h5>" & vbCrLf & MSG)   'このデータは取消し出来ません。
            End If
        End If

    End Sub

    Public Overrides Sub result_initProc()
        ' Access requires administrator competence 3 or login organization "0"; anything else is
        ' redirected. Because Or evaluates both sides, a non-numeric competence throws even for
        ' organization "0".
        If Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(3) Or dc_loginOGM(OGM.sOrgaID).Equals("0") Then
        Else
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err004%", "", Nothing, Nothing, "", "")) 'アクセス権ありません
        End If
        ' An empty backPage falls back to RRK_List.aspx.
        Call set_PageDataProc("RRK_Search.aspx", IIf(Me("backPage").Equals(""), "RRK_List.aspx", Me("backPage")), "%RRK_Master_Title%", "")
    End Sub

    Public Overrides Sub setTableName()
        tableName = RRK_EX.tableName
    End Sub

    Public Overrides Function delete_MainProc() As Boolean
        Dim rtnValue As Boolean = False
        Try
            ' When isDelete is False, errMSG is shown and the function returns False without
            ' touching the database.
            If isDelete = True Then
                If Me("hdnMode") = "DEL" Then
                    ' データーの削除を実行
                    dbValue.DBBeginTransaction()

                    ' ロックを掛けないと削除不可なので。
                    dbValue.DBSelect(sWhere, "", "", Nothing, 0, True)
                    ' Rows are selected by sWhere inside the transaction, then each is deleted by
                    ' its nRowNo. The first failed delete stops the loop and everything rolls
                    ' back. If no row matched, rtnValue stays False, which also rolls back.
                    Dim wR As DataRowCollection = dbValue.TableValue.Rows
                    Dim rowValue As DataRow
                    For Each rowValue In wR
                        rtnValue = dbValue.DBDelete("nRowNo=" & rowValue("nRowNo"))
                        If rtnValue = False Then
                            Exit For
                        End If
                    Next

                    If rtnValue = True Then
                        dbValue.DBCommit()
                    Else
                        dbValue.DBRollBack()
                    End If
                Else
                    ' データーの取消を実行
                    dbValue.DBBeginTransaction()

                    ' ロックを掛けないと削除不可なので。
                    dbValue.DBSelect(sWhere, "", "", Nothing, 0, True)
                    Dim wR As DataRowCollection = dbValue.TableValue.Rows
                    Dim rowValue As DataRow
                    For Each rowValue In wR
                        ' Integer.Parse(CStr(1L)).ToString yields "1", so every matched row gets
                        ' lState "1".
                        rowValue("lState") = Integer.Parse(CStr(1L)).ToString
                    Next
                    ' A single DBUpdate call writes all the changed rows. It is committed only if
                    ' it succeeds.
                    rtnValue = dbValue.DBUpdate("", False, Nothing, True, True)
                    If rtnValue = True Then
                        dbValue.DBCommit()
                    Else
                        dbValue.DBRollBack()
                    End If
                End If
            Else
                Call setMSG(errMSG)
            End If
        Catch ex As Exception
            ' Any exception in either path rolls back the transaction and reports failure.
            rtnValue = False
            dbValue.DBRollBack()
        End Try
        Return rtnValue
    End Function

    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START", Nothing)
        Dim rtnValue As Boolean = False

        Dim arrValue() As String

        ' The input is a comma-separated list. For example, "5,,7" splits into three items, and
        ' the empty middle item rejects the whole request.
        Dim nRowNo As String = Me(RRK_EX.nRowNo)
        clsLog.Debug(RRK_EX.nRowNo & "=" & nRowNo, Nothing)

        '　-- 入力チェック処理
        If Trim(nRowNo) = "" Then
            clsLog.Debug("Input Value Error " & RRK_EX.nRowNo, Nothing)
            Return rtnValue
        End If
        arrValue = Split(nRowNo, ",")

        Dim count As Long = 0
        For count = 0 To arrValue.Length - 1
            If Trim(arrValue(count)) = "" Then
                clsLog.Debug("Input Value Error " & arrValue(count), Nothing)
                Return rtnValue
            End If
        Next

        '一度に削除できる件数をチェックする(Config.XML)
        Dim ncnt As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RRKListMax))
        Dim sCount As Integer = arrValue.Length
        Dim iCount As Integer

        '　-- SQL発行（WHERE文を作成）
        dbValue = New clsDataTable(RRK_EX.tableName, Me.DBConnection)
        ' sWhere is stored on the page, and delete_MainProc later uses it to select the rows.
        sWhere = dbPK2whereA(dbValue)
        iCount = dbValue.DBSelectCount(sWhere, True)
        dbValue = Nothing
        ' Delete_NumCheck receives the limit, the number of requested row numbers and the number
        ' of matching rows. A False result rejects the request.
        If Not (clsCommon.Delete_NumCheck(ncnt, sCount, iCount, True)) Then
            Return rtnValue
        End If

        rtnValue = True
        clsLog.Debug("E N D", Nothing)
        Return rtnValue

    End Function

End Class
