' Exports the busho master table, leaving out the fifth front and back data columns and the update
' date and updater columns. result_initProc turns away mobile clients and disqualified competence
' levels, then gives the exclusion list, search page and titles to Export_PageBase.
Option Strict On

Public Class BushoMaster_Export
    Inherits BizCardWEB.Export_PageBase

    Public Overrides Sub result_initProc()

        ' These column names are left out of the export.
        Dim strExclusionList() As String = New String() _
                {tblBushoMaster.sOmoteData5, _
                 tblBushoMaster.sUraData5, _
                 tblBushoMaster.dUpdate, _
                 tblBushoMaster.sUpSyainNo}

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

        ' The array is copied into the ExclusionList property of the base export page.
        ExclusionList = New List(Of String)(strExclusionList)

        MyBase.set_PageDataProc("BushoMaster_Search.aspx", "", "%Busho_Master_Title%", "")
        setTitle("%Busho_Export_Title%")


    End Sub

    Public Overrides Sub setTableName()
        ' Points the base page at the busho master table.
        tableName = tblBushoMaster.tablename
    End Sub

   
End Class
