Option Explicit On

Public Class ImgPreview
    Inherits Master_PageBase
    Public Overrides Sub mainProc()
        ' "notfound" is set as the template name. On success, the response body is written
        ' straight from the file instead.
        HTMLFileName = "notfound"

        Dim fileName As String = ""
        Dim extension As String = ".jpeg"
        ' Both branches overwrite the ".jpeg" initial value: the extension is .pdf when Mode_PDF
        ' is "ON" and .jpg otherwise.
        If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then
            extension = ".pdf"
        Else
            extension = ".jpg"
        End If

        Try
            fileName &= clsCommon.getBaseDirectory() & "work\"
            Dim inputParams = New Dictionary(Of String, String)
            '引数の復号化処理。
            Dim previewID = cKey.DecryptString(Me("previewID"), "")
            If previewID.Equals("") Then
                Throw New Exception("復号化に失敗")
            End If
            For Each param In previewID.Split("|")         '各パラメータを|で分割してループ
                Dim params = New List(Of String)                   '1パラメータを,で分割
                params.AddRange(param.Split(","))

                inputParams.Add(params(0), params(1))           'inputParamsに設定 params(0がキー params(1)が値)
            Next
            'ADMテーブルから権限情報取得
            Dim targetTable = New clsDataTable("ADM", DBConnection)
            Dim sWhere As New Dictionary(Of String, String)

            Dim sData As New Dictionary(Of String, String)
            sWhere.Add("sOrgaID", inputParams("sOrgaID"))
            sWhere.Add("sSyainNo", inputParams("sSyainNo"))
            targetTable.DBSelect(targetTable.createWhere(sWhere))
            sData = targetTable.getRow2dc

            ' The file is served only when isManagedADM accepts the logged-in administrator for
            ' the requested employee's ADM row.
            If Not clsWebCommon.isManagedADM(dc_loginADM, sData) Then
                '組織管理IDが一致する管理者以外の場合、処理を終了する
                Response.Redirect(clsWebCommon.SendErrPage("%ImgPreview_Msg_Error001%"))
            End If

            ' For example, sOrgaID A, sSyainNo 10, sMeishiNo 3, lPrintSide 1 and lKigawari 0 give
            ' work\A_10_3_1_0.jpg.
            fileName &= inputParams("sOrgaID") & "_" & inputParams("sSyainNo") & "_" & inputParams("sMeishiNo") & "_" & inputParams("lPrintSide") & "_" & inputParams("lKigawari") & extension
            If Not System.IO.File.Exists(fileName) Then
                clsLog.Err("存在しないファイル : " & fileName)
                Response.Redirect(clsWebCommon.SendErrPage("%ImgPreview_Msg_Error002%"))
            End If

            If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then

            End If

            Response.WriteFile(fileName)
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Response.Redirect(clsWebCommon.SendErrPage("%ImgPreview_Msg_Error003%"))
        End Try
    End Sub
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
