''' <summary>
''' [パーツ会員指定]リスト登録
''' </summary>
''' <remarks></remarks>
Public Class SelectPartsPermission_Register
    Inherits Register_PageBase

    Public Overrides Sub result_initProc()
        ' Competence 0, 1, 2, 4 and 5 may register. Any other value, or one that fails to parse,
        ' raises notCompetenceError.
        If isMobile() Then
            mobileError()
        Else

            Dim b_competence As Boolean = False

            Try
                Dim comp As Integer
                comp = Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Select Case comp
                    Case 0
                    Case 1
                    Case 2
                    Case 4
                    Case 5
                    Case Else
                        b_competence = True
                End Select
            Catch ex As Exception
                b_competence = True
            End Try

            If b_competence Then notCompetenceError()

            ' The back page defaults to SelectPartsPermission_List.aspx when the posted backPage
            ' is an empty string; otherwise the posted value, for example Other.aspx, is used.
            Me.set_PageDataProc("SelectPartsPermission_Search.aspx", _
                                CStr(IIf(Me.Item("backPage").Equals(""), "SelectPartsPermission_List.aspx", Me.Item("backPage"))), _
                                "%SelectPartsPermission_Master_Title%", "")
        End If
    End Sub

    Public Overrides Sub setTableName()

        Me.tableName = tblSelPrtPermission.tablename
    End Sub

    Public Overrides Sub replaceNewEditPath()
        Me.setReplace_Value("%newProc_URL%", "SelectPartsPermission_Edit.aspx")
    End Sub

    Protected Overrides Function register_MainProc() As Boolean

        ' Preset to False so the early Exit Function below returns False.
        Register_MainProc = False

        Dim bRET As Boolean = False

        ' Collects one value per key column; the inner loop adds each key once per row, so a table
        ' with two or more rows makes Dictionary.Add throw ArgumentException on the repeated key.
        Dim dicWhere As New Generic.Dictionary(Of String, String)
        '' 基本キーが存在すること
        For Each keyNm As String In dbValue.GetTableKey
            Try
                For Each row As DataRow In dbValue.TableValue.Rows
                    If IsDBNull(row.Item(keyNm)) Then
                        '' 空のデータベースは入れてこない
                        Call clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                        ' Exits before the transaction is started, so nothing needs rolling back.
                        Exit Function
                    Else
                        ' DBNull2String converts the non-null key value to the string form the
                        ' String-keyed dictionary holds.
                        dicWhere.Add(keyNm, clsCommon.DBNull2String(row.Item(keyNm)))
                    End If
                Next
            Finally
                ''dispose
            End Try
        Next

        ''トランザクション開始
        dbValue.DBBeginTransaction()

        ' An Edit_Mode other than "I" or "U" leaves bRET False, so the empty transaction is rolled
        ' back.
        Select Case Item("Edit_Mode")
            ' Insert first counts rows matching the collected keys; any match counts as a
            ' duplicate, so the message is set and bRET stays False, which leads to rollback.
            Case "I"
                ''新規
                If dbValue.DBSelectCount(dbValue.createWhere(dicWhere, False)) > 0 Then
                    bRET = False
                    Me.setMSG("該当のデータは既に登録されています。")
                Else
                    bRET = dbValue.DBInsert()
                End If
            ' Update runs with no existence check and relies on the result of DBUpdate.
            Case "U"
                ''更新処理
                bRET = dbValue.DBUpdate()
        End Select

        ''結果にあわせてロールバック or コミット
        If bRET Then
            ' Commits only when the insert or update reported success.
            dbValue.DBCommit()
        Else
            dbValue.DBRollBack()
        End If

        ' The caller receives the same flag that chose between commit and rollback.
        Register_MainProc = bRET
    End Function

End Class
