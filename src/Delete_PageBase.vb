''' <summary>
''' Deletes the record named by the request's key values after a table-specific integrity check, and
''' reports the outcome on Result.html. mainProc first asks the overridable CheckWhereValue; delete
''' then picks a table object, builds a where clause from the key fields, loads the matching rows
''' and lets DataCheck_base decide isDelete. delete_MainProc removes the rows inside a transaction
''' only when isDelete is True. dbValue, sWhere, isDelete and errMSG are filled by delete and read
''' by delete_MainProc, so an override of delete_MainProc relies on delete having run first.
''' </summary>
Public MustInherit Class Delete_PageBase : Inherits Result_PageBase

    Protected errMSG As String
    Protected errcsv As String
    Protected isDelete As Boolean
    Protected sWhere As String
    Protected dbValue As clsDataTable

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' メイン処理呼び出し
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()

        HTMLFileName = "Result.html"
        setTableName()
        result_initProc()


        setTitle("%Delete_PageBase_Title%")

        If Not CheckWhereValue() Then
            ' The failure heading goes before the existing MSG, so messages set earlier stay
            ' visible.
            setMSG("<h5 class=""text15"">%Delete_PageBase_Msg_Error001%</h5>" & vbCrLf & Me.MSG)
        Else
            If delete() Then      '削除処理
                setMSG("<h5 class=""text15"">%Delete_PageBase_Msg_Success%</h5>")
            Else
                setMSG("<h5 class=""text15"">%Delete_PageBase_Msg_Error001%</h5>" & vbCrLf & Me.MSG)
            End If
        End If

    End Sub

    ''' <summary>
    ''' データベース削除処理
    ''' </summary>
    ''' <returns>True=削除成功,False=失敗</returns>
    ''' <remarks></remarks>
    Public Function delete() As Boolean
        delete = False

        ' MSD and product tables use their own table classes; every other table uses the generic
        ' clsDataTable.
        If tableName.Equals(MSD.tableName) Then
            dbValue = New clsMSDTable("", DBConnection)
        ElseIf tableName.Equals(tblProduct.tableName) Then
            dbValue = New clsProductPTMTable(DBConnection)
        Else
            dbValue = New clsDataTable(tableName, DBConnection)
        End If

        Dim dcFindEntity As New Dictionary(Of String, String)

        sWhere = dbPK2whereA(dbValue)

        ' An empty where clause would match every row. In that case isDelete is forced False and
        ' nothing is deleted.
        If Not sWhere.Equals("") Then
            dbValue.DBSelect(sWhere)


            '2 データ整合性チェック（削除用）を呼び出す
            Dim dc As DataCheck_base
            dc = DataCheck_base.GetInstance(tableName)
            dc.Proc_init(dc_loginADM, dc_loginOGM, browserData)

            '3 データ整合性チェック（削除用）でデータの整合性チェックを行う
            errMSG = ""
            errcsv = ""
            ' The check sees the rows loaded by DBSelect and may fill errMSG and errcsv. Its
            ' result alone decides whether delete_MainProc deletes.
            isDelete = dc.deleteDataCheck(clsCommon.DataTable2listDictionary(dbValue.TableValue), errMSG, errcsv, DBConnection)
            '4 データ整合性チェック（削除用）の戻り値によって、処理をわける
        Else
            clsLog.Debug("Where区が存在しないので全件削除を行おうとしている。")
            clsLog.Debug("削除を行わない")
            Me.isDelete = False
        End If

        clsLog.Debug("削除可能かどうか = " & Me.isDelete)


        ' delete_MainProc is called even when the check failed; it then only shows errMSG and
        ' returns False.
        delete = (delete_MainProc())

    End Function


    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function delete_MainProc() As Boolean
        Dim result As Boolean = False

        Try
            If Me.isDelete Then
                dbValue.DBBeginTransaction()
                ' DBDelete's result chooses commit or rollback, and an exception also rolls back.
                result = dbValue.DBDelete(sWhere)

                If result Then
                    dbValue.DBCommit()
                Else
                    dbValue.DBRollBack()
                End If
            Else
                setMSG(errMSG)
            End If

        Catch ex As Exception
            clsLog.Err("削除処理で例外が発生しました。", ex)
            dbValue.DBRollBack()
            result = False
        End Try

        Return result
    End Function

    Public Overridable Function CheckWhereValue() As Boolean
        Return True
    End Function

End Class
