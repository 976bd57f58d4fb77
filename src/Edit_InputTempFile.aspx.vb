''' <summary>
''' Builds the temporary-file upload page. It echoes the browser's encrypted organization, employee
''' and card numbers into the page, HTML-encoded. It also decrypts those same values to form the
''' expected upload file name.
''' </summary>
Public Class Edit_InputTempFile
    Inherits MasterSearch_pageBase

    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Edit_InputTempFile.html"

        MakeHtml()
    End Sub

    Protected Sub MakeHtml()
        Dim uploadfilename As String = ""
        Dim uploadbutton As String = ""
        Dim relativePath As String = clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFilePath)

        ' An empty Order_InputTempFilePath setting falls back to ../work. Otherwise ../ is
        ' prefixed, so "upload" becomes ../upload before Server.MapPath.
        If relativePath = "" Then
            relativePath = "../work"
        Else
            relativePath = "../" & relativePath
        End If

        Dim InputTempFilePath As String = System.Web.HttpContext.Current.Server.MapPath(relativePath)

        'die隠し用
        Me.setReplace_Value("%Tmp_OrgaID%", System.Web.HttpUtility.HtmlEncode(browserData.Item("sOrgaID")))
        Me.setReplace_Value("%Tmp_SyainNo%", System.Web.HttpUtility.HtmlEncode(browserData.Item("sSyainNo")))
        Me.setReplace_Value("%Tmp_MeishiNo%", System.Web.HttpUtility.HtmlEncode(browserData.Item("sMeishiNo")))
        Me.setReplace_Value("%Token%", System.Web.HttpUtility.HtmlEncode(browserData.Item("Token")))


        'ファイル名を取得
        Dim orgaId As String = Me.cKey.DecryptString(browserData.Item("sOrgaID"), "")
        Dim snocrya As String = Me.cKey.DecryptString(browserData.Item("sSyainNo"), "")
        Dim sMeishiNocrya As String = Me.cKey.DecryptString(browserData.Item("sMeishiNo"), "")
        ' With decrypted values 12, 345 and 6 this gives "Untreated_12_345_6.", which ends with a
        ' dot and has no extension.
        uploadfilename = "Untreated_" & orgaId & "_" & snocrya & "_" & sMeishiNocrya & "."

        Me.setReplace_Value("%UPLOADED_FILE%", uploadfilename)
        Me.setReplace_Value("%UPLOADED_BUTTON%", uploadbutton)

        ' ONLOAD_CLOSE is always "false" on this page.
        Me.setReplace_Value("%ONLOAD_CLOSE%", "false")
    End Sub

End Class
