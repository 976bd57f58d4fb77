Imports System.Web

''' <summary>
''' Renders the payment master search form, refusing mobile access and any login whose competence is
''' not 2. After the competence check, mainProc names the template and fills its search fields with
''' the HTML-encoded posted ID and payment number.
''' </summary>
Public Class PaymentMaster_Search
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
                ' Competence 2 is the only value that leaves the flag unset; 0, 1, any other
                ' number and a parse failure all set it.
                Select Case comp
                    Case 0
                        b_competence = True
                    Case 1
                        b_competence = True
                    Case 2
                    Case Else
                        b_competence = True
                End Select
            Catch ex As Exception
                b_competence = True
            End Try

            If b_competence Then notCompetenceError()

            Me.HTMLFileName = "PaymentMaster_Search.html"
            Me.setValue()
        End If

    End Sub

    Protected Sub setValue()
        ' Encoded so a search value containing quotes or "<" cannot break the template markup.
        Me.setReplace_Value("%IDVALUE%", HttpUtility.HtmlEncode(Me.Item(tblPaymentMaster.sID)))
        Me.setReplace_Value("%PAYMENTNUMBERVALUE%", HttpUtility.HtmlEncode(Me.Item(tblPaymentMaster.sPaymentNumber)))
    End Sub


End Class
