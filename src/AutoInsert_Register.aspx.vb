''' <summary>
''' Registration page for auto-insertion rules. result_initProc refuses mobile access and applies
''' the shared competence rule, then sets page data with the posted backPage as the return URL. The
''' actual registration is left to the base class. replaceNewEditPath points the new-entry link at
''' the edit page.
''' </summary>
Public Class AutoInsert_Register
    Inherits Register_PageBase

    Public Overrides Sub result_initProc()
        If isMobile() Then : mobileError()
        Else '--------------------------------------------------------------
            'ログインOGM権利チェック
            '--------------------------------------------------------------
            Dim bError As Boolean = False
            Try
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        bError = True
                    Case 2, 5
                        If Not _dc_loginOGM(OGM.iAutoInsertFlg).Equals("1") Then
                            bError = True
                        End If
                    Case 1
                        bError = True
                    Case 4
                        bError = True
                End Select
            Catch ex As Exception
                bError = True
            End Try

            If bError Then : notCompetenceError()
            End If

            ' The posted backPage value is passed through unchanged as the return URL.
            Dim url As String = Me.Item("backPage")
            Me.set_PageDataProc("AutoInsert_Search.aspx", url, "%AutoInsert_Master_Title%", "")
        End If

    End Sub
    Public Overrides Sub setTableName()
        tableName = AutoInsert.tableName
    End Sub

    Protected Overrides Function register_MainProc() As Boolean
        Dim flg As Boolean = False

        ' Delegates entirely to the base registration and returns its result unchanged.
        flg = MyBase.register_MainProc

        Return flg
    End Function
    Public Overrides Sub replaceNewEditPath()
        Me.setReplace_Value("%newProc_URL%", "AutoInsert_Edit.aspx")
    End Sub

End Class
