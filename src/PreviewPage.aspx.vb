''' <summary>
''' Builds the pdf_js viewer URL for the file named by PreviewPath, under work, or under cgi when
''' PreviewPDFHide is "ON". It fits the page to the window, replaces %baseURL%, and sets
''' %PreViewSouce%.
''' </summary>
Public Class PreviewPage : Inherits Master_PageBase
    Public Overrides Sub mainProc()
        HTMLFileName = "PreviewPage.html"
        'ログ出力
        clsLog.Debug("拡大プレビューが開かれました")

        Dim zoom As String = "page-fit"
        Dim output As String = "../pdf_js/web/viewer.html?file=../../work/" & System.Net.WebUtility.HtmlEncode(Me("PreviewPath")) & "#zoom=" & zoom
        If clsSettingXML._dcXMLValue(ConfigKeys.PreviewPDFHide).Equals("ON") Then
            output = "../pdf_js/web/viewer.html?file=../../cgi/" & System.Net.WebUtility.HtmlEncode(Me("PreviewPath")) & "#zoom=" & zoom
        End If
        output = output.Replace("%baseURL%", baseURL)
        setReplace_Value("%PreViewSouce%", output)
    End Sub
    Protected Overrides Function setBackFunction() As String
        Return "Exit"
    End Function
End Class
