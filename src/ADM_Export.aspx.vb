' Prepares the ADM export. result_initProc checks authority, then builds ExclusionList, the
' columns left out of the exported file. The list combines fixed columns, settings and the login
' organization's flags. The back pages and title are set last.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BizCardWEB.ConfigKeys

Public Class ADMExport
    Inherits Export_PageBase

    Public Overrides Sub result_initProc()
        'エクスポートに 含めたくない 項目
        Dim NoExport As String() = {
            ADM.accountLock_Time, ADM.password_mistake, ADM.changePassDate
        }

        ' ReDim Preserve grows the array by one: with three items, nums is 3, the new upper bound
        ' is 3, and sKyotenName lands in the fourth slot.
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
            Dim nums As Integer = NoExport.Length
            ReDim Preserve NoExport(nums)
            NoExport(nums) = ADM.sKyotenName
        End If

        If isMobile() Then
            mobileError()
        Else
            Dim competencecheck As Boolean = False
            'アクセス許可チェック
            Try

                ' ippan is refused; shonin needs ShoninCheck_ADM "2"; kanri and dairiKanri need
                ' both iSyainFlg and iSyainImportFlg "1". dairiShinsei needs
                ' ADM_DairiShinseiSyainMaster "ON" and ShoninCheck_ADM "2". An exception while
                ' reading the competence counts as refused.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        competencecheck = True
                        Exit Select
                    Case clsCommon.iCompetence.shonin
                        If _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                        Else
                            competencecheck = True
                        End If
                        Exit Select
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not _dc_loginOGM(OGM.iSyainFlg).Equals("1") Then
                            competencecheck = True
                        Else
                            If Not _dc_loginOGM(OGM.iSyainImportFlg).Equals("1") Then
                                competencecheck = True
                            End If
                        End If
                        Exit Select
                    Case clsCommon.iCompetence.dairiShinsei
                        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                            If _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                            Else
                                competencecheck = True
                            End If
                        Else
                            competencecheck = True
                        End If
                        Exit Select
                End Select


            Catch ex As Exception
                competencecheck = True
            End Try

            If competencecheck Then
                '権限なし
                Call notCompetenceError()
            End If

            ' ExclusionList starts as a copy of NoExport. lApproval stays in the export only when
            ' lMultiApproval is "1".
            ExclusionList = New List(Of String)(NoExport)
            If Not _dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                ExclusionList.Add(ADM.lApproval)
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                ExclusionList.Add(ADM.sHiKanriID)
            End If
            ExclusionList.Add(ADM.notLogin) '非表示順番　N+1　
            ExclusionList.Add(ADM.lastLoginDate) '非表示順番　N+2　


            ' iRecvAplyMail is excluded when HiddenApplyMailRecv is "ON", or when gf_FlagCheck
            ' returns True for that setting and the login organization's ID.
            If clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv).Equals("ON") Then
                ExclusionList.Add(ADM.iRecvAplyMail)
            Else
                If clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv), dc_loginOGM(OGM.sOrgaID)) Then
                    ExclusionList.Add(ADM.iRecvAplyMail)
                End If
            End If

            ' sOfficeCode is exported only when ApplyKanriID or ADMNewAddLink is "ON" and the
            ' organization's matching flag is "1"; otherwise it is excluded.
            Dim ApplyKanriID As Boolean = True
            If clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") Then
                If _dc_loginOGM(OGM.lApplyKanriID).Equals("1") Then
                    ApplyKanriID = False
                End If
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
                If _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
                    ApplyKanriID = False
                End If
            End If

            If ApplyKanriID Then
                ExclusionList.Add(ADM.sOfficeCode)
            End If

            Call set_PageDataProc("ADM_Search.aspx", IIf(Me("backPage").Equals(""), "ADM_List.aspx", Me("backPage")), "%ADM_Master_Title%", "")
            Call setTitle("%ADM_Export_Title%")
        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = ADM.tableName
    End Sub

End Class
