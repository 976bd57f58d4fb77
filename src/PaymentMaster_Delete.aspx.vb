Imports TKMP

Public Class PaymentMaster_Delete
    Inherits Delete_PageBase

#Region "メイン処理"

    ''' <summary>
    ''' 初期設定
    ''' </summary>
    Public Overrides Sub result_initProc()
        ' Mobile clients are stopped here, before the permission check and before the page data is
        ' set up.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        'アクセス制限チェック
        Dim HaveCompetence As Boolean = False
        Try
            ' If the login user's competence value is missing or not numeric, Integer.Parse throws
            ' and the empty Catch swallows the error. HaveCompetence then stays False, so the
            ' denial branch below runs.
            Select Case Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    HaveCompetence = True
                Case Else
            End Select
        Catch ex As Exception

        End Try

        ' Only the four listed competence levels pass; any other value leads to
        ' notCompetenceError.
        If Not HaveCompetence Then
            notCompetenceError()
        End If

        '戻り先ページを選定
        set_PageDataProc("PaymentMaster_Search.aspx ",
                         IIf(Me("backPage").Equals(""), "PaymentMaster_List.aspx", Me("backPage")), "決済番号制限マスタ")


    End Sub

    ''' <summary>
    ''' テーブル名設定
    ''' </summary>
    Public Overrides Sub setTableName()

        ' Stores the payment-number master table name in the inherited tableName field, where the
        ' base delete page can use it.
        tableName = tblPaymentMaster.tablename

    End Sub

#End Region

End Class
