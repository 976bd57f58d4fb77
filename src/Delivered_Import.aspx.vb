''' <summary>
''' Import page for the RRK_EX table. result_initProc sends the user to the common error page unless
''' the Acceptance setting is "ON" and the login's organisation ID is "0". It then refuses mobile
''' access and links the page to the delivered search screen with its import title. checkFile
''' accepts any file.
''' </summary>
Public Class Delivered_Import
    Inherits Import_PageBase

    '------------------------------------------------------------------------------------------------------
    ' メインロジック
    '------------------------------------------------------------------------------------------------------
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function
    Public Overrides Sub result_initProc()
        clsLog.Debug("設定ファイル Option.Acceptance=" & clsSettingXML._dcXMLValue(ConfigKeys.Acceptance), Nothing)
        ' Or evaluates both sides, and either a setting other than "ON" or an organisation ID
        ' other than "0" leads to the redirect.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Or Not dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "", Nothing, Nothing, Me.Item("windowStatus"), ""))
        End If
        If isMobile() Then : mobileError()
        Else '--------------------------------------------------------------
            'ログインOGM権利チェック
            '--------------------------------------------------------------
            If Not dc_loginOGM(OGM.sOrgaID).Equals("0") Then
                Dim bError As Boolean = False
                If bError Then : notCompetenceError()
                End If
            End If
            set_PageDataProc("Delivered_Search.aspx", "", "%Delivered_Title%", "")

            setTitle("%Delivered_Import_Title%")

        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = RRK_EX.tableName
    End Sub

End Class
