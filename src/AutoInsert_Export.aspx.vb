''' <summary>
''' Export page for the auto-insertion rule table. result_initProc refuses mobile access and applies
''' the same competence rule as the other AutoInsert pages: 0, 1 and 4 are refused, and 2 and 5 need
''' the organisation's auto-insert flag set to "1". It then sets the page data, linked to the search
''' page, and the export title. setTableName gives the base export its table.
''' </summary>
Public Class AutoInsert_Export
    Inherits Export_PageBase

    '------------------------------------------------------------------------------------------------------
    ' メイン処理
    '------------------------------------------------------------------------------------------------------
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

            ' The search page and the master title are passed as the related page data; the two
            ' empty arguments are left blank.
            Me.set_PageDataProc("AutoInsert_Search.aspx", "", "%AutoInsert_Master_Title%", "")

            '復活PC
            Me.setTitle("%AutoInsert_Export_Title%")

        End If

    End Sub

    Public Overrides Sub setTableName()
        tableName = AutoInsert.tableName
    End Sub
End Class
