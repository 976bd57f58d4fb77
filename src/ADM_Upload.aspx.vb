''' <summary>
''' ADMアップロードページ
''' </summary>
''' <remarks> </remarks>
Public Class ADM_Upload
    Inherits MasterSearch_pageBase
    Public Sub New()

    End Sub

    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()


        ' ログインチェック
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        ' 対象テンプレート
        HTMLFileName = "ADM_Upload.html"

        '１画面単位の初期化処理---------------------------------------------------------------
        MakeHtml()


    End Sub

    ''' <summary>
    ''' view生成 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub MakeHtml()

        Dim sRelativeADMFileName As String
        Dim sADMFileName As String
        ' An empty ADM_AutoImportPath falls back to upload/PersonnelData. Either way the path is
        ' relative to the parent folder and is mapped to disk below.
        Dim sImportDir As String = clsSettingXML._dcXMLValue(ConfigKeys.ADM_AutoImportPath)
        If sImportDir = "" Then
            sImportDir = "../upload/PersonnelData"
        Else
            sImportDir = "../" & sImportDir
        End If
        Dim sDir As String = System.Web.HttpContext.Current.Server.MapPath(sImportDir)
        ' The file is named after the login's organisation ID, e.g. sOrgaID org1 gives
        ' ...\org1.csv in that folder.
        sADMFileName = sDir & "\" & _dc_loginADM("sOrgaID") & ".csv"

        'ログインしたアカウントの組織IDをCSVファイル名にする
        Dim strBtn = String.Empty
        ' When the file exists the page shows a link with its last write time and a delete button.
        ' Otherwise it shows the none marker and an empty button placeholder.
        If System.IO.File.Exists(sADMFileName) Then
            Dim Fi As New System.IO.FileInfo(sADMFileName)

            Dim sTime = "　アップロード日：" + Format(Fi.LastWriteTime, "yyyy/MM/dd HH:mm:ss")

            ' The link uses the relative URL path, not the mapped disk path.
            sRelativeADMFileName = "<a href=""" + sImportDir + "/" + _dc_loginADM("sOrgaID") + ".csv"">(あり)" + sTime + "</a>"

            strBtn += "<div>"
            strBtn += "<p>%Kigawari_Menu_str_DeleteTitle%<input id=""btnDelete"" class=""action btn btn-sub"" type=""button"" value=""削除"" name=""op"" OnClick=""JavaScript:DeleteProc();"" /></p>"
            strBtn += "</div>"

        Else
            sRelativeADMFileName = "(なし)"
        End If


        Me.setReplace_Value("%UPLOADED_FILE%", CType(sRelativeADMFileName, String))
        Me.setReplace_Value("%UPLOADED_BUTTON%", CType(strBtn, String))

        Dim sReturnUrl As String = "MenuOrderSystem.aspx"

        Me.setReplace_Value("%RETURN_URL%", CType(sReturnUrl, String))

    End Sub

End Class
