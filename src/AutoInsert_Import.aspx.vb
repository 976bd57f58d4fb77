''' <summary>
''' Import page for the auto-insertion rule table. result_initProc refuses mobile access and applies
''' the shared competence rule: 0, 1 and 4 are refused, and 2 and 5 need the organisation's
''' auto-insert flag "1". It then links the page to the search screen and sets the import title.
''' checkFile returns True for every file, so no file check is added at this level.
''' </summary>
Public Class AutoInsert_Import
    Inherits Import_PageBase

    '------------------------------------------------------------------------------------------------------
    ' メインロジック
    '------------------------------------------------------------------------------------------------------
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function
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

            Me.set_PageDataProc("AutoInsert_Search.aspx", "", "%AutoInsert_Master_Title%", "")

            '復活PC
            Me.setTitle("%AutoInsert_Import_Title%")
        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = AutoInsert.tableName
    End Sub
End Class
