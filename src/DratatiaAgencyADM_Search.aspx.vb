''' <summary>
''' Runs on every request of the agency-master search page. It selects the HTML template, sends
''' mobile access to mobileError, and sends competence values 0, 1, 2, 4 and 5 to
''' notCompetenceError. Finally it sets which field receives focus on load.
''' </summary>
Public Class DratatiaAgencyADM_Search
    Inherits MasterSearch_pageBase


    ''' <summary>
    ''' 毎回動く処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        Me.HTMLFileName = "DratatiaAgencyADM_Search.html"

        '携帯からのアクセスの場合
        If isMobile() Then
            mobileError()
            Return
        End If

        ' 外金フラグがパケット外金の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("3") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("4") Then
            End If
        End If

        Dim bCompetence As Boolean = False
        ' Unlike the export and import pages, this parse has no Try, so a non-numeric competence
        ' raises an exception out of mainProc.
        Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
            Case 0, 1, 2, 5, 4
                bCompetence = True
        End Select

        '対象外の権限の場合
        If bCompetence Then
            notCompetenceError()
        End If
        Me.Focus_OnloadSet()
    End Sub

    ''' <summary>
    ''' onloadのfocus先を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Focus_OnloadSet()
        Dim sTargetID As String

        sTargetID = "sSyainNo"
        ' SearchOrgaID is focused only for the login whose ADM sOrgaID is "0" when
        ' MakeSideADMMente is ON.
        If (clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And Me.dc_loginADM(ADM.sOrgaID).Equals("0")) Then
            sTargetID = "SearchOrgaID"
        End If

        Me.setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", sTargetID)
    End Sub
End Class
