' Sets up the bulk-delete import page for the ADM table. checkFile accepts every file, Start_Shell
' runs the base shell step against the ADM table, and result_initProc checks authority before
' setting titles and back pages.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BizCardWEB.ConfigKeys

Public Class ADM_DelImport
    Inherits DelImport_PageBase

    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function


    Protected Overrides Sub Start_Shell()
        Start_Shell(ADM.tableName)

    End Sub

    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
        Else
            ' ippan, shonin and dairiShinsei are refused; kanri and dairiKanri need both iSyainFlg
            ' and iDelSyainImportFlg set to "1". No Try surrounds this check, so an unreadable
            ' competence value raises an exception instead of counting as refused.
            Dim competencecheck As Boolean = False
            'アクセス許可チェック
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    competencecheck = True
                    Exit Select
                Case clsCommon.iCompetence.shonin
                    competencecheck = True
                    Exit Select
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    If Not _dc_loginOGM(OGM.iSyainFlg).Equals("1") Then
                        competencecheck = True
                    Else
                        If Not Me.dc_loginOGM(OGM.iDelSyainImportFlg).Equals("1") Then
                            competencecheck = True
                        End If
                    End If
                    Exit Select
                Case clsCommon.iCompetence.dairiShinsei
                    competencecheck = True
                    Exit Select
            End Select
            If competencecheck Then
                '権限なし
                Call notCompetenceError()
            End If

            ' Both the page's back link and the error page's back link lead to ADM_Search.aspx.
            Call set_PageDataProc("ADM_Search.aspx", "", "%ADM_Master_Title%", "")
            Call setTitle("%ADM_Delete_Import_Title%")
            Call setErrBackPage("ADM_Search.aspx")
        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = ADM.tableName
    End Sub

End Class
