Imports System.Web

''' <summary>
''' Renders the select-parts-permission search form, refusing mobile access and logins whose
''' competence is not 2, 4 or 5. After the check, mainProc names the template and fills the parts
''' ID, kyoten code and file fields with the HTML-encoded posted values.
''' </summary>
Public Class SelectPartsPermission_Search
    Inherits MasterSearch_pageBase

    Public Overrides Sub mainProc()

        If isMobile() Then
            mobileError()
        Else
            Dim b_competence As Boolean = False

            'ログインユーザーの権限をオブジェクトにセット
            Try
                Dim comp As Integer
                comp = Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                ' Unlike on the register page, competence 0 and 1 fall to Case Else here and are
                ' refused, as is a parse failure.
                Select Case comp
                    Case 2
                    Case 4
                    Case 5
                    Case Else
                        b_competence = True
                End Select
            Catch ex As Exception
                b_competence = True
            End Try

            If b_competence Then notCompetenceError()

            Me.HTMLFileName = "SelectPartsPermission_Search.html"
            Me.setValue()
        End If

    End Sub

    Protected Sub setValue()
        ' Encoded so a search value containing quotes or "<" cannot break the template markup.
        Me.setReplace_Value("%PARTSIDVALUE%", HttpUtility.HtmlEncode(Me.Item(tblSelPrtPermission.sPartsID)))
        Me.setReplace_Value("%KYOTENCODEVALUE%", HttpUtility.HtmlEncode(Me.Item(tblSelPrtPermission.sKyotenCode)))
        Me.setReplace_Value("%FILEVALUE%", HttpUtility.HtmlEncode(Me.Item(tblSelPrtPermission.sFile)))
    End Sub
End Class
