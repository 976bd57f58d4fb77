''' <summary>
''' Runs the register and edit screen for KyotenMasterMY rows. result_initProc gates on mobile
''' clients and competence, then passes the posted backPage and hidden key fields to the base class.
''' register_MainProc takes key values from dbValue's current rows and opens a transaction. It
''' builds one row from the login organization and the posted code and name, replaces the table
''' contents with that row, and then inserts or updates it according to Edit_Mode. Its Finally block
''' commits and rebuilds the JS on success, or rolls back otherwise.
''' </summary>
Public Class KyotenMasterMY_Register
    Inherits Register_PageBase

    ''' <summary>
    ''' 補助HTML生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function makeHiddenString() As String

        '隠し項目
        clsLog.Debug("keyKyotenCode = " & Me("keyKyotenCode"))
        clsLog.Debug("keyKyotenName = " & Me("keyKyotenName"))
        Dim sHidden As String = String.Empty
        ' Encoding keeps posted quotes and angle brackets from breaking the hidden input's value
        ' attribute.
        sHidden &= "<input type=""hidden"" name=""sKyotenCode"" value=""" & Net.WebUtility.HtmlEncode(Me("keyKyotenCode")) & """ />" & vbCrLf
        sHidden &= "<input type=""hidden"" name=""sKyotenName"" value=""" & Net.WebUtility.HtmlEncode(Me("keyKyotenName")) & """ />" & vbCrLf

        Return sHidden
    End Function

    ''' <summary>
    ''' [I/F]唯一の派生元をオーバーライドする形で処理を定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()

        If isMobile() Then
            mobileError()
        Else
            '----------------------
            '権限チェック
            '----------------------
            Dim error_flg As Boolean = False
            '社員権限チェック 20110420
            Try
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 2, 3, 5
                        ' 2…OK, 3…OK, 5…OK
                    Case Else
                        '上記以外はエラー
                        error_flg = True
                End Select
            Catch ex As Exception
                '例外が発生した場合もエラー
                error_flg = True
            End Try

            If error_flg Then
                notCompetenceError()
            End If

            Dim sBackPage As String = Me("backPage")
            ' The posted backPage becomes the list-page argument, so the return target comes from
            ' the request.
            set_PageDataProc("KyotenMasterMY_Search.aspx", sBackPage, "%KyotenMaster_Master_Title%", makeHiddenString())
        End If
    End Sub

    ''' <summary>
    ''' 登録処理について定義
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function register_MainProc() As Boolean
        clsLog.Debug("register_MainProc start")
        Dim blnRet As Boolean = False
        Dim dcWhere As New Dictionary(Of String, String)
        Dim clDb As New clsDataTable(sTableName:=KyotenMasterMYTable.tableName, bydbcon:=DBConnection)

        '値セット
        For Each key As String In dbValue.GetTableKey '条件指定
            ' Dictionary.Add rejects a repeated key. This loop therefore finishes only when
            ' TableValue holds at most one row; otherwise it throws outside the Try block.
            For Each dr As DataRow In dbValue.TableValue.Rows
                'キー値が未入力ならエラー
                If IsDBNull(dr(key)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                    blnRet = False
                    Exit Function
                End If
                dcWhere.Add(key, clsCommon.DBNull2String(dr(key)))
            Next
        Next

        Try

            ' From here on, the Finally block always either commits or rolls back this
            ' transaction.
            dbValue.DBBeginTransaction()

            'ユニークキー取得
            Dim sKyotenCode As String = Me(KyotenMasterMYTable.sKyotenCode)
            Dim dcKoushin As New Dictionary(Of String, String)
            ' The organization ID comes from the login record, not the request, so a stored row
            ' always belongs to the logged-in organization.
            dcKoushin.Add(KyotenMasterMYTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dcKoushin.Add(KyotenMasterMYTable.sKyotenCode, sKyotenCode)
            dcKoushin.Add(KyotenMasterMYTable.sKyotenName, Me(KyotenMasterMYTable.sKyotenName))


            Select Case Me("Edit_Mode")
                Case "I"
                    '登録(Insert)
                    Dim ukey As New Dictionary(Of String, String)
                    ukey.Add(KyotenMasterMYTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    Dim where As String = dbValue.createWhere(ukey)

                Case "U"
                    '編集(Update)

            End Select

            '更新データセット
            Dim dr As DataRow = dbValue.TableValue.NewRow
            ' Only columns whose names match a dcKoushin key are filled. CTypeDynamic converts
            ' each string to the column's type, so "12" becomes 12 in an integer column. A value
            ' that cannot convert throws, which leads to a rollback and a rethrow.
            For Each column As DataColumn In dbValue.TableValue.Columns
                If dcKoushin.Keys.Contains(column.ToString) Then
                    dr(column) = CTypeDynamic(dcKoushin(column.ToString), column.DataType)
                End If
            Next
            ' The table is emptied so that DBInsert and DBUpdate write only the new row.
            dbValue.TableValue.Rows.Clear()
            dbValue.TableValue.Rows.Add(dr)

            Select Case Me("Edit_Mode")
                Case "I"
                    '登録(Insert)
                    '該当データが既に登録されているかチェック
                    Dim iCnt As Integer = dbValue.DBSelectCount(dbValue.createWhere(dcWhere), True)    'Insert時は該当データ0件

                    If iCnt > 0 Then
                        blnRet = False
                        clsLog.Debug("該当のデータは既に登録されています。")
                        'エラーメッセージを設定
                        setMSG("%KyotenMaster_Msg_Err008%")
                    Else
                        blnRet = dbValue.DBInsert()
                    End If

                Case "U"
                    '編集(Update)
                    Dim dcWhereU As New Dictionary(Of String, String)
                    dcWhereU.Add(KyotenMasterMYTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    dcWhereU.Add(KyotenMasterMYTable.sKyotenCode, sKyotenCode)
                    Dim sWhere As String = dbValue.createWhere(dcWhereU)
                    blnRet = dbValue.DBUpdate(sWhere, False)
            End Select

        Catch ex As Exception
            ' blnRet is set to False before the rethrow so that the Finally block rolls back.
            blnRet = False '登録失敗
            Throw ex
        Finally
            ' The commit happens before the JS rebuild. If the rebuild fails, the method sets
            ' Err001 and returns False, but the saved data stays committed.
            If blnRet Then
                dbValue.DBCommit() '登録完了
                Try
                    '拠点一覧作成
                    If clsCommon.lf_MakeKyotenMasterMYJS(_dc_loginOGM(OGM.sOrgaID), DBConnection) = False Then
                        setMSG("%KyotenMaster_Msg_Err001%")
                        blnRet = False
                    End If
                Catch ex As Exception
                    clsLog.Debug(ex.Message, ex)
                    setMSG("%KyotenMaster_Msg_Err001%")
                    blnRet = False
                End Try
            Else
                dbValue.DBRollBack()
            End If
            clsLog.Debug("register_MainProc end")
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' テーブル名設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        tableName = KyotenMasterMYTable.tableName
    End Sub

    ''' <summary>
    ''' 下部の[新規登録]押下時の遷移先設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub replaceNewEditPath()
        ' The [New] button on this screen opens the edit page.
        setReplace_Value("%newProc_URL%", "KyotenMasterMY_Edit.aspx")
    End Sub

End Class
