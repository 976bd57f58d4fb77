''' <summary>
''' Replaces the edit-token check for an MSD result page. A request in "reject" mode skips the check
''' entirely. Otherwise the session Token must equal the posted Token, and the session's exeName
''' must be Order_InfomationConfirm.aspx rather than a table's Edit page. A mismatch, or an
''' exception while checking, redirects to the token error page.
''' </summary>
Public MustInherit Class RegisterApplyMSD_PageBase : Inherits ResultMSD_PageBase

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' 更新・削除・登録直前にEditページをJumpしてきたか判定する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub check_EditToken()
        Dim beforeAsp As String = "Order_InfomationConfirm.aspx"
        Try

            If Me("mode") = "reject" Then
                'Rejectの場合には十分なデータを持っていないため、何もしない。
                clsLog.Debug("削除処理呼び出し")
                Return
            End If
            Dim isToken As Boolean = DBsessionData("Token").Equals(Me("Token")) And
                                     DBsessionData("exeName").Equals(beforeAsp)
            clsLog.Debug("isToken : " & isToken)

            If Not isToken Then
                'Tokenが不正なエラーページに遷移する
                Response.Redirect(clsWebCommon.SendErrPage("%Register_PageBase_Msg_Error003%"))

            End If
        Catch ex As Exception
            'Tokenが不正なエラーページに遷移する
            Response.Redirect(clsWebCommon.SendErrPage("%Register_PageBase_Msg_Error003%"))
        End Try
    End Sub

End Class
