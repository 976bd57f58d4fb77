''' <summary>
''' Row table bound to tblProduct, which the product delete page reads the chosen products from;
''' deleting also clears their pattern and price rows when the setting is not ON.
''' </summary>
Public Class clsProductPTMTable
    Inherits clsDataTable


    ''' <summary>
    ''' Binds the instance to tblProduct and passes along the optional connection, which DBDelete
    ''' reuses for every helper table it creates.
    ''' </summary>
    Public Sub New(Optional bydbcon As clsDBConnection = Nothing)
        MyBase.New("tblProduct", bydbcon)
    End Sub

    ''' <summary>
    ''' DBにUPSERT処理
    ''' </summary>
    ''' <param name="isEmpryWrite">空項目を書き込みを行うか？</param>
    ''' <param name="isNotUpdate">更新処理を抑止するか？</param>
    Public Overrides Function DBUpsert(Optional isEmpryWrite As Boolean = False, Optional isNotUpdate As Boolean = False, Optional ByRef dtInsert As DataTable = Nothing) As Boolean
        clsLog.info("DBUpsert start")
        clsLog.Debug("DBUpsert")

        clsLog.Debug("引数表示")
        clsLog.Debug("isEmpryWrite = " & isEmpryWrite.ToString())

        Dim DBUpsertProductPTM As Boolean
        DBUpsertProductPTM = False


        ''********************DB処理********************
        Try

            ' Works on the caller's dtInsert when one is given; otherwise it works on this
            ' object's own rows.
            Dim dtUpdateTable As DataTable = IIf(dtInsert Is Nothing, Me.TableValue, dtInsert)

            Dim i As Integer

            '------------------------------------
            '削除処理
            '------------------------------------
            clsLog.Debug("Delete処理開始")
            ' Each row's existing record is removed first, so the insert that follows replaces it;
            ' the delete plus insert is what makes this an upsert.
            For i = 0 To dtUpdateTable.Rows.Count - 1


                Dim dllWhere As String = ""

                ' Matches on organisation and product code, doubling single quotes so values stay
                ' inside the string literals; for example, a code O'A becomes sProductCode='O''A'.
                dllWhere &= "sOrgaID = '" & dtUpdateTable.Rows.Item(i)("sOrgaID").ToString().Replace("'", "''") & "' and sProductCode='" & dtUpdateTable.Rows.Item(i)("sProductCode").ToString().Replace("'", "''") & "'"


                ' Calls this class's own DBDelete override, so when the setting is not ON the same
                ' condition also removes the matching price-table and PTM rows.
                Me.DBDelete(dllWhere)

            Next
            clsLog.Debug("Delete処理終了")

            '------------------------------------
            'Insert処理
            '------------------------------------
            clsLog.Debug("Insert処理開始")

            Dim Result As Boolean = True

            ' With no rows there is nothing to insert, so the result stays False even though
            ' nothing failed.
            If dtUpdateTable.Rows.Count() > 0 Then
                DBUpsertProductPTM = Me.DBInsert(dtUpdateTable)
            End If

            clsLog.Debug("Insert処理終了")

            clsLog.Debug("result = " & DBUpsertProductPTM.ToString())

        Catch ex As Exception
            ' Any exception from the delete or insert loop is logged and written to the import
            ' log, and the method returns False.
            clsLog.Err(ex.Message, ex)
            importlog.importLog("登録に失敗", 2, False)

        Finally

            clsLog.info("DBUpsert end")
        End Try

        Return DBUpsertProductPTM
    End Function


    ''' <summary>
    ''' DB上の削除処理
    ''' </summary>
    ''' <returns> 成功か失敗か</returns>
    Public Overrides Function DBDelete(Optional sWhere As String = "") As Boolean
        Dim result As Boolean = False       '確認用

        ' Starts as True, but every branch below overwrites it, so the final value comes from the
        ' DBDelete calls.
        Dim DBDeleteProductPTMTable As Boolean = True

        Try
            '--------------------------------
            '削除処理
            '--------------------------------
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then

                Dim dbProduct As New clsDataTable(tblProduct.tableName, dbconnect)

                ' With no condition, the rows to delete come from this object's TableValue, copied
                ' into a fresh table object.
                If sWhere.Equals("") Then

                    ' Passes Nothing for the price and PTM tables because the ON branch of the
                    ' helper fills only dbProduct.
                    setProduct2DataTable(Me.TableValue, dbProduct, Nothing, Nothing)

                    If dbProduct.DBDelete() Then
                        DBDeleteProductPTMTable = True
                    Else
                        DBDeleteProductPTMTable = False
                    End If


                Else
                    If dbProduct.DBDelete(sWhere) Then
                        DBDeleteProductPTMTable = True
                    Else
                        DBDeleteProductPTMTable = False
                    End If
                End If
            Else
                'PriceTableも一括で削除する
                Dim dbProduct As New clsDataTable(tblProduct.tableName, dbconnect)
                Dim dbPriceTable As New clsDataTable(tblPriceTable.tableName, dbconnect)
                Dim dbProductPTM As New clsDataTable(tblProductPTM.tableName, dbconnect)

                If sWhere.Equals("") Then

                    setProduct2DataTable(Me.TableValue, dbProduct, dbPriceTable, dbProductPTM)

                    ' And evaluates every operand, so all three deletes are attempted even if an
                    ' earlier one returns False; the result is True only if all three succeed.
                    If dbProduct.DBDelete() And dbPriceTable.DBDelete() And dbProductPTM.DBDelete() Then
                        DBDeleteProductPTMTable = True
                    Else
                        DBDeleteProductPTMTable = False
                    End If

                Else
                    ' The same condition string is applied to all three tables, so the columns it
                    ' names must exist in each.
                    If dbProduct.DBDelete(sWhere) And dbPriceTable.DBDelete(sWhere) And dbProductPTM.DBDelete(sWhere) Then
                        DBDeleteProductPTMTable = True
                    Else
                        DBDeleteProductPTMTable = False
                    End If
                End If

            End If

            If DBDeleteProductPTMTable = False Then
                clsLog.Debug("Deleteに失敗")
            End If

        Catch ex As Exception
            ' Any failure, including one rethrown by setProduct2DataTable, makes the method return
            ' False.
            clsLog.Err(ex.Message, Nothing)
            DBDeleteProductPTMTable = False

        End Try

        Return DBDeleteProductPTMTable
    End Function

    ''' <summary>
    ''' Copies each source row into a new row of every target table passed in, giving each table the
    ''' same key values.
    ''' </summary>
    Private Sub setProduct2DataTable(ByVal dtProduct As DataTable, ByRef dbProduct As clsDataTable, ByRef dbPriceTable As clsDataTable, ByRef dbProductPTM As clsDataTable)
        clsLog.Debug("各テーブルに名刺データの挿入を行う")

        Try
            For Each drOrders As DataRow In dtProduct.Rows


                Try

                    ' Checks the setting again for each row; it must agree with the caller's
                    ' check, since the price and PTM tables are Nothing when it is ON.
                    If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then

                        Dim drProduct As DataRow = dbProduct.TableValue.NewRow

                        CopyDataRow(drOrders, drProduct)

                        dbProduct.TableValue.Rows.Add(drProduct)

                    Else
                        Dim drProduct As DataRow = dbProduct.TableValue.NewRow
                        Dim drPriceTable As DataRow = dbPriceTable.TableValue.NewRow
                        Dim drProductPTM As DataRow = dbProductPTM.TableValue.NewRow

                        CopyDataRow(drOrders, drProduct)
                        CopyDataRow(drOrders, drPriceTable)
                        CopyDataRow(drOrders, drProductPTM)

                        dbProduct.TableValue.Rows.Add(drProduct)
                        dbPriceTable.TableValue.Rows.Add(drPriceTable)
                        dbProductPTM.TableValue.Rows.Add(drProductPTM)

                    End If

                Catch ex As Exception
                    ' Logs the key values of the row that failed to copy, then rethrows so that
                    ' DBDelete reports the failure.
                    clsLog.Err(ex.Message)
                    For Each Key In GetTableKey()
                        clsLog.Err(drOrders.Item(Key))
                    Next
                    Throw ex
                End Try
            Next
        Finally

        End Try
    End Sub


End Class
