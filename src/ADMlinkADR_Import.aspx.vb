Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsDataTable
Imports BizCardWEB.tblADMlinkADR
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ADMlinkADR_Import
    Inherits BizCardWEB.Import_PageBase

#Region "checkFile"
    ''' <summary>
    ''' The import goes ahead without any file check, because this override returns True
    ''' unconditionally.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        'チェックファイル明示なし
        checkFile = True
    End Function
#End Region

#Region "Page_Init"
    Public Overrides Sub result_initProc()

        If isMobile() Then
            mobileError()
        Else
            '権限チェック　アクセス不許可の人
            Dim competence As Boolean = False
            ' If the competence value cannot be parsed as an integer, it is refused through the
            ' Catch.
            Try
                ' As on the export page, competence True means denial. Only kanri, whose empty
                ' branch leaves it False, and values that match no branch reach the import.
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        competence = True
                    Case clsCommon.iCompetence.shonin
                        competence = True
                    Case clsCommon.iCompetence.kanri
                    Case clsCommon.iCompetence.dairiKanri
                        competence = True
                    Case clsCommon.iCompetence.dairiShinsei
                        competence = True
                End Select
            Catch ex As Exception
                competence = True
            End Try
            If competence = True Then
                Call notCompetenceError()
            End If
            ' The search, list and title setup is the same as on the export page; only the page
            ' title placeholder differs.
            Call set_PageDataProc("ADMlinkADR_Search.aspx",
                          "ADMlinkADR_List.aspx",
                          "%ADMlinkADR_Master_Title%",
                          "")

            Call setTitle("%ADMlinkADR_Import_Title%")
        End If
    End Sub
#End Region

#Region "setTableName"
    Public Overrides Sub setTableName()
        tableName = tblADMlinkADR.tableName
    End Sub
#End Region

End Class
