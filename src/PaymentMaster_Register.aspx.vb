''' <summary>
''' 支払先登録
''' </summary>
''' <remarks></remarks>
Public Class PaymentMaster_Register
    Inherits Register_PageBase

    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
        Else

            ' A True b_competence means refused; only competence 2 leaves it False, and a value
            ' that fails to parse is refused too.
            Dim b_competence As Boolean = False

            Try
                Dim comp As Integer
                comp = Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Select Case comp
                    Case 0
                        b_competence = True
                    Case 1
                        b_competence = True
                    Case 2
                    Case Else
                        b_competence = True
                End Select
            Catch ex As Exception
                b_competence = True
            End Try

            If b_competence Then notCompetenceError()
            ' With no backPage parameter, the back link falls back to PaymentMaster_List.aspx.
            Me.set_PageDataProc("PaymentMaster_Search.aspx", _
                                CStr(IIf(Me.Item("backPage").Equals(""), "PaymentMaster_List.aspx", Me.Item("backPage"))), _
                                "決済番号制限マスタ", "")
        End If

    End Sub

    Public Overrides Sub setTableName()
        Me.tableName = tblPaymentMaster.tablename
    End Sub

    ''' <summary>
    ''' Replaces the %newProc_URL% placeholder with the edit page address.
    ''' </summary>
    Public Overrides Sub replaceNewEditPath()
        Me.setReplace_Value("%newProc_URL%", "PaymentMaster_Edit.aspx")
    End Sub

    ''' <summary>
    ''' Collects every key column value from dbValue.TableValue into dicWhere. It then inserts or
    ''' updates within one transaction and commits only on success.
    ''' </summary>
    Protected Overrides Function register_MainProc() As Boolean

        Register_MainProc = False

        Dim bRET As Boolean = False

        Dim dicWhere As New Generic.Dictionary(Of String, String)
        '' 基本キーが存在すること
        For Each keyNm As String In dbValue.GetTableKey
            Try
                For Each row As DataRow In dbValue.TableValue.Rows
                    ' A NULL key value ends the method with False before any transaction is
                    ' opened. With more than one row, adding the same key name to dicWhere again
                    ' throws ArgumentException.
                    If IsDBNull(row.Item(keyNm)) Then
                        '' 空のデータベースは入れてこない
                        Call clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                        Exit Function
                    Else
                        dicWhere.Add(keyNm, clsCommon.DBNull2String(row.Item(keyNm)))
                    End If
                Next
            Finally
                ''dispose
            End Try
        Next

        ''トランザクション開始
        dbValue.DBBeginTransaction()

        Select Case Item("Edit_Mode")
            Case "I"
                ''新規
                If dbValue.DBSelectCount(dbValue.createWhere(dicWhere, False)) > 0 Then
                    bRET = False
                    Me.setMSG("該当のデータは既に登録されています。")
                Else
                    bRET = dbValue.DBInsert()
                End If
            Case "U"
                ''更新処理
                bRET = dbValue.DBUpdate()
        End Select

        ''結果にあわせてロールバック or コミット
        If bRET Then
            dbValue.DBCommit()
        Else
            dbValue.DBRollBack()
        End If

        Register_MainProc = bRET
    End Function


End Class
