''' <summary>
''' Search page for delivered records. mainProc redirects to the common error page unless the
''' Acceptance setting is "ON" and the organisation ID is "0". It then selects the
''' Delivered_Search.html template and calls reURL.
''' </summary>
Public Class Delivered_Search
    Inherits MasterSearch_pageBase

    '------------------------------------------------------------------------------------------------------
    ' メインロジック
    '------------------------------------------------------------------------------------------------------
    Public Overrides Sub mainProc()
        '設定フラグに紐づくRedirect先設定
        clsLog.Debug("設定ファイル Option.Acceptance=" & clsSettingXML._dcXMLValue(ConfigKeys.Acceptance), Nothing)
        If Not clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Or Not dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "", Nothing, Nothing, Me.Item("windowStatus"), ""))
        End If
        If Not dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            Dim bError As Boolean = False
            If bError Then : notCompetenceError()
            End If
        End If
        HTMLFileName = "Delivered_Search.html"
        '前の画面への復元処理
        reURL()
    End Sub

End Class
