' Serves the menu page for non-mobile browsers. It checks the logged-in administrator's competence
' code and then fills template placeholders that link to the organization's uploaded CSV. When
' that file exists, it also offers a delete button.
Imports System.Web
Imports RENNOVIA.com

Public Class Kigawari_Menu
    Inherits MasterSearch_pageBase


    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")
        HTMLFileName = "Kigawari_Menu.html"

        If isMobile() Then
            mobileError()
        Else
            ' Competence codes not named in the Select leave notCompetence False. The two codes in
            ' the shared Case pass only when the organization's OGM iKigawariFlg is exactly "1". A
            ' competence value that does not parse as an integer lands in the Catch and is
            ' refused.
            Dim notCompetence As Boolean = False
            Try
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case Consts.CompetenceCode.バックアップ_リストア
                        notCompetence = True
                    Case Consts.CompetenceCode.PICアップロード
                        notCompetence = True
                    Case Consts.CompetenceCode.PIC編集_デバイス設定, Consts.CompetenceCode.売上情報ダウンロード
                        If Not dc_loginOGM(OGM.iKigawariFlg).Equals("1") Then
                            notCompetence = True
                        End If
                    Case Consts.CompetenceCode.全体設定
                        notCompetence = True
                End Select
            Catch ex As Exception
                notCompetence = True
            End Try

            If notCompetence Then
                notCompetenceError()
            End If

            MakeHtml()


            clsLog.Debug("mainProc start")
        End If
    End Sub
    Protected Sub MakeHtml()
        clsLog.Debug("MakeHtml start")

        ' The file is looked up by organization ID. For example, sOrgaID 123 maps to
        ' upload\123.csv one folder above the page, the same name Kigawari_Upload stores under.
        Dim dirPath As String = HttpContext.Current.Server.MapPath("../") & "upload\"
        Dim strDirPath As String = "../"
        Dim filePath As String = dirPath & _dc_loginADM("sOrgaID") & ".csv"
        Dim uploadButton As String = String.Empty
        Dim uploadData As String = String.Empty

        If IO.File.Exists(filePath) Then
            uploadData = "<a href=""" & strDirPath & "upload/" & _dc_loginADM("sOrgaID") & ".csv"">%Kigawari_Menu_str_Ari%</a>"
            uploadButton &= "                <div>"
            ' The button calls OnClickProc(2) in the page script. When no file exists,
            ' uploadButton stays empty, so %UPLOADED_BUTTON% is replaced with nothing.
            uploadButton &= "                    <p>%Kigawari_Menu_str_DeleteTitle%<input id=""btnDelete"" class=""action btn btn-sub"" type=""button"" value=""%Kigawari_Menu_str_Delete%"" name=""op"" OnClick=""JavaScript:OnClickProc(2);"" /></p>"
            uploadButton &= "                </div>"
        Else
            uploadData = "<a href=""#uploadfile"">%Kigawari_Menu_str_Nashi%</a>"
        End If

        setReplace_Value("%UPLOADED_FILE%", uploadData)
        setReplace_Value("%UPLOADED_BUTTON%", uploadButton)

        Dim FileName As String = "MenuOrderSys.exe"
        setReplace_Value("%RETURN_URL%", FileName)

        clsLog.Debug("MakeHtml end")
    End Sub
    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function

End Class
