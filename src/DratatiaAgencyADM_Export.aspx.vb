''' <summary>
''' Sets up the agency-master export page for the base export class. Mobile access goes to
''' mobileError and stops. A login competence of 0, 1, 2, 4 or 5, or one that fails to parse, leads
''' to notCompetenceError. Then the search page is registered as the return target, the export title
''' is set, and setTableName supplies the agency table.
''' </summary>
Public Class DratatiaAgencyADM_Export
    Inherits Export_PageBase
    ''' <summary>
    ''' 画面表示前の初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()

        '携帯からのアクセスの場合
        If isMobile() Then
            mobileError()
            Return
        End If
        Dim nCompetence As Integer
        Dim bCompetence As Boolean = False

        Try
            nCompetence = Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
            '権限設定(0：営業、1：＊代理店、2：会社全体、4：会社)全員(0～4)
            Select Case nCompetence
                Case 0, 1, 2, 5, 4
                    bCompetence = True
            End Select
        Catch ex As Exception
            bCompetence = True
        End Try

        '対象外の権限の場合
        If bCompetence Then
            notCompetenceError()
        End If
        set_PageDataProc("DratatiaAgencyADM_Search.aspx", "", "%DratatiaAgencyADM_Master_Title%", "")
        setTitle("%DratatiaAgencyADM_Export_Title%")

    End Sub

    Public Overrides Sub setTableName()
        Me.tableName = tblDratatiaAgency.tablename
    End Sub
End Class
