''' <summary>
''' [パーツ会員指定]リストインポート
''' </summary>
''' <remarks></remarks>
Public Class SelectPartsPermission_Import
    Inherits Import_PageBase

    ''' <summary>
    ''' Overrides the file check to accept any uploaded file.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        checkFile = True
        Exit Function
    End Function

    ''' <summary>
    ''' ページ初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
        Else

            ' A True b_competence means refused; only competence 2, 4 or 5 passes, and an
            ' unparsable value is refused as well.
            Dim b_competence As Boolean = False

            ' ログインユーザーの権限をオブジェクトにセット
            Try
                Dim comp As Integer
                comp = Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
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

            ' The search and list pages are fixed here; the back link does not depend on a
            ' backPage parameter.
            Me.set_PageDataProc("SelectPartsPermission_Search.aspx", _
                                "SelectPartsPermission_List.aspx", _
                                "%SelectPartsPermission_Master_Title%", "")

            ' The import title placeholder is set after set_PageDataProc, which receives the
            ' master-list title.
            Me.setTitle("%SelectPartsPermission_Import_Title%")

        End If
    End Sub

    ''' <summary>
    ''' テーブル名をフィールドtableNameにセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        ' This is the same table that the delete and export pages of this list use.
        Me.tableName = tblSelPrtPermission.tablename
    End Sub


End Class
