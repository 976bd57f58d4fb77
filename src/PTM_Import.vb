' Prepares the import page for the pattern master table. Mobile clients get an error page;
' otherwise the login role and the organisation's pattern flag decide whether access is refused.
' After that, the back link to the search page and the title are set. checkFile is overridden to
' accept every file, and setTableName points the base class at the PTM table.
Imports BizCardWEB.DBColumnNames
Imports System.DirectoryServices

Public Class PTM_Import

    Inherits Import_PageBase
    ''' <summary>
    ''' Overrides the base file check so that any uploaded file passes; no file content is examined
    ''' in this class.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function
    Public Overrides Sub result_initProc()
        '-------------------------------------
        '権限チェック
        '(複数の権限に対応させない場合)
        '-------------------------------------
        If isMobile() Then
            Call mobileError()
        Else
            Dim isNotAccess As Boolean = False

            '-------------------------------------
            ' 権限チェック
            ' 権限による制限がある場合 
            '-------------------------------------
            Try
                ' ippan, shonin and dairiShinsei are refused. kanri and dairiKanri need the
                ' organisation's pattern flag to be "1". Roles not listed pass.
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        isNotAccess = True
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                            'パターン図面フラグが1の時はOK
                            isNotAccess = True
                        End If
                    Case clsCommon.iCompetence.shonin
                        isNotAccess = True
                    Case clsCommon.iCompetence.dairiShinsei
                        isNotAccess = True
                End Select
            Catch ex As Exception
                ' Any exception raised while reading the role or the pattern flag, such as a
                ' non-numeric role, refuses access.
                isNotAccess = True

            End Try

            If isNotAccess Then Call notCompetenceError()
            '----------------------------------------

            Call set_PageDataProc("PTM_Search.aspx", "", "%PTM_Master_Title%", "")
            Call setTitle("%PTM_Import_Title%")
        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = PTM.tableName
    End Sub


End Class
