''' <summary>
''' Handles the password change post and, once the checks pass, hands the logged-in user's ADM row
''' to the inherited register logic as an update. The old password is accepted if it matches an
''' ADM_Password row as typed, or the ADM row after hashing with the user's salt. If neither
''' matches, or the new password equals the old one, the user is redirected to an error page that
''' returns to ChangePassword_Edit.aspx with the same Edit_Mode. browserData is then filled, and
''' set_PageDataProc continues with Login.aspx as the target.
''' </summary>
Public Class ChangePassword_Register
    Inherits BizCardWEB.ADM_Register


    Public Overrides Sub result_initProc()
        HTMLFileName = "ChangePassword_Register.html"

        Dim wheresql As String = ""

        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(ADM.sOrgaID, _dc_loginADM(ADM.sOrgaID))
        dcWhere.Add(ADM.sSyainNo, _dc_loginADM(ADM.sSyainNo))
        dcWhere.Add(ADM.sPassword, Me("pswOld"))

        Dim ADM_PasswordDB As New clsDataTable(ADM_Password.tableName, DBConnection)

        Dim ADMdb = New clsDataTable(ADM.tableName, DBConnection)

        ' The typed old password is looked up first in ADM_Password by organisation and employee
        ' number. It is hashed and checked against ADM only when there is no match.
        If ADM_PasswordDB.DBSelectCount(ADM_PasswordDB.createWhere(dcWhere), True) > 0 Then
            clsLog.info("パスワードテーブルでの合致")
            '何もしない
        Else
            dcWhere.Item(ADM.sPassword) = cKey.HashPassword(Me("pswOld"), _dc_loginADM(ADM.salt))

            wheresql = ADMdb.createWhere(dcWhere)

            '同じパスワードかどうかを確認しておく。
            If ADMdb.DBSelectCount(wheresql, True) > 0 Then
                '何もしない
            Else
                '古いパスワード入力が間違っていたら、変更画面へ再度遷移
                Dim urlparam As New Dictionary(Of String, String)
                urlparam.Add("Edit_Mode", Me("Edit_Mode"))

                ' Response.Redirect given only a URL ends the response, so the code below does not
                ' run after a wrong old password.
                Response.Redirect(clsWebCommon.SendErrPage("%ChangePassword_Msg_Error001%", "ChangePassword_Edit.aspx", urlparam))
            End If
        End If


        '古いパスワードと新パスワードが同じでも画面に戻す。
        If Me("pswOld") = Me("pswNew1") Then
            'エラーページへ遷移
            Dim urlparam As New Dictionary(Of String, String)
            urlparam.Add("Edit_Mode", Me("Edit_Mode"))
            Response.Redirect(clsWebCommon.SendErrPage("%ChangePassword_Msg_Error002%" + vbCrLf + "%ChangePassword_Msg_Error003%", "ChangePassword_Edit.aspx", urlparam))
        End If

        '初期表示も含め、とりあえず全部入れ込む
        For Each key As String In dc_loginADM.Keys
            browserData.Item(key) = _dc_loginADM(key)
        Next

        'パスワード
        'パスワードのみ、PasswordSecureCheck関数を用いて厳密なチェックを行うため、ここでは仮にhashしない。
        '最後にbrowserdataに入れる事と、パスワードチェックでハッシュ化する。

        '変更時間に、処理時間をセットしておく

        browserData.Item(ADM.sPassword) = Me("pswNew1")
        ' changePass "0" and today's date record the change, and Edit_Mode "U" makes ADM_Register
        ' update the existing row.
        browserData.Item(ADM.changePass) = "0"
        browserData.Item(ADM.changePassDate) = Date.Now.ToShortDateString
        'ログイン者の行の更新(ADM_Registerの更新モード)
        browserData.Item("Edit_Mode") = "U"

        '合致する情報がある場合の処理
        set_PageDataProc("Login.aspx", "Login.aspx", "%ChangePassword_Edit_Title%")

    End Sub

    Public Overrides Sub setTableName()
        ' Points the inherited register logic at the ADM table.
        tableName = ADM.tableName

    End Sub

    Protected Overrides Function setBackFunction() As String

        ' The back action on this page calls ButtonProc(1).
        Return "ButtonProc(1)"

    End Function

End Class
