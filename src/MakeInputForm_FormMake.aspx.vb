''' <summary>
''' Builds the input form for the request's sOrgaID and reports the outcome. mainProc first passes
''' the login organisation to CheckProductionSide, then result_initProc sets the template, title and
''' page data. The Boolean from makeInputFormMain picks the success or error message.
''' </summary>
Public Class MakeInputForm_FormMake
    Inherits Result_PageBase
    Public Overrides Sub mainProc()

        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        result_initProc()
        Dim mainClass As New clsMakeEditInputForm(Me("sOrgaID"), "", DBConnection)

        Dim ret As Boolean = mainClass.makeInputFormMain(Me.DBConnection)
        If ret Then
            setMSG("%MakeInputForm_FormMake_Msg_Success%")
        Else
            setMSG("%MakeInputForm_FormMake_Msg_Error001%")
        End If

        setReplace_Value("%FormSubmit%", "")
    End Sub
    '   結果画面の初期化
    Public Overrides Sub result_initProc()
        HTMLFileName = "MakeInputForm_FormMakeResult.html"
        '   タイトル設定
        setTitle("%MakeInputForm_FormMake_Title%")
        '   「戻る」ボタンのHELFでのwithpostの設定

        set_PageDataProc("selectorga.aspx?md=7", "", "", "")

    End Sub

    Public Overrides Sub setTableName()
        tableName = MakeInputForm.tableName
    End Sub

End Class
