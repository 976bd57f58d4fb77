' Imports data into the busho master table through Import_PageBase, after turning away mobile
' clients and disqualified competence levels. setTableName names the target table, and
' result_initProc sets the search page and title.
Option Strict On

Imports System.Web

Public Class BushoMaster_Import
    Inherits BizCardWEB.Import_PageBase

    ''' <summary>
    ''' Every file is accepted here; no page-specific check is added.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function

    Public Overrides Sub result_initProc()
        '//PC専用チェック
        If Me.isMobile Then
            Me.mobileError()
            Exit Sub
        End If
        '//権限チェック
        Dim bolCompetenceFlg As Boolean = False
        Try
            ' Levels 0, 1 and 4 are refused, and 2 and 5 unless the pattern flag is "1". An
            ' unparsable level is refused too; an unlisted level passes.
            Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case 0
                    ' 表示
                    bolCompetenceFlg = True
                Case 2, 5
                    ' データチェック
                    If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        bolCompetenceFlg = True
                    End If
                Case 1
                    '表示不可
                    bolCompetenceFlg = True
                Case 4
                    '閲覧のみ（物理削除出来ず）
                    bolCompetenceFlg = True
            End Select

        Catch ex As Exception
            bolCompetenceFlg = True

        End Try

        If bolCompetenceFlg Then
            Me.notCompetenceError()
        End If
        'page propety



        Me.set_PageDataProc("BushoMaster_Search.aspx", "", "%BushoMaster_Master_Title%", "")
        setTitle("%BushoMaster_Import_Title%")


    End Sub

    Public Overrides Sub setTableName()

        ' Points the base page at the busho master table.
        tableName = tblBushoMaster.tablename

    End Sub

End Class
