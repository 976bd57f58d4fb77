' Renders the department master search form for administrators. mainProc picks the template, turns
' mobile clients away and checks the login's competence level. It then fills the template in a
' fixed order: the search values echoed back, the company ID section, and the field that gets
' focus on load. OrgaID_Set and Focus_OnloadSet test the same condition: the
' MakeSideBushoMasterMente setting is "ON" and the login's organization ID is "0". Because they
' share it, the company ID box is shown and focused together.
Imports System.Web

Public Class BushoMaster_Search
    Inherits MasterSearch_pageBase

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Public Overrides Sub mainProc()
        Me.HTMLFileName = "BushoMaster_Search.html"

        ' Mobile clients get mobileError, and the rest of the page is not built.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim blnErr As Boolean = False
        Try
            ' A missing or non-numeric competence value makes Integer.Parse throw, and the Catch
            ' below treats that as a competence error. A number outside 0 to 5 matches no case and
            ' passes without error.
            Dim iComp As Integer = Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
            Select Case iComp
                Case 0
                    '名刺画像管理者（受注＆発送）
                    blnErr = True
                Case 1
                    '名刺画像管理者（受注のみ）
                    blnErr = True
                Case 2
                    '一般管理者（受注＆発送）
                    If Not _dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        blnErr = True
                    End If
                Case 3
                    Rem'通常ユーザ分の処理は実装しない）
                    Rem'分割時、権限でWebを振り分ける
                Case 4
                    '一般管理者（発送のみ）
                    blnErr = True
                Case 5
                    '一般管理者（発送データ作成のみ）
                    If Not _dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        blnErr = True
                    End If
            End Select
        Catch ex As Exception
            blnErr = True
        End Try

        If blnErr = True Then
            '権限エラー
            notCompetenceError()
        End If

        set_Value()

        OrgaID_Set()

        Focus_OnloadSet()
    End Sub

    Protected Sub set_Value()
        ' Each search field is HTML-encoded before it replaces its %..._VALUE% marker, so user
        ' input shown again in the form is displayed as text, not markup.
        Dim sID As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sID))
        Dim sOmoteData1 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData1))
        Dim sOmoteData2 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData2))
        Dim sOmoteData3 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData3))
        Dim sOmoteData4 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData4))

        Dim sUraData1 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData1))
        Dim sUraData2 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData2))
        Dim sUraData3 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData3))
        Dim sUraData4 As String = System.Web.HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData4))

        Me.setReplace_Value("%sID_VALUE%", sID)
        Me.setReplace_Value("%sOmoteData1_VALUE%", sOmoteData1)
        Me.setReplace_Value("%sOmoteData2_VALUE%", sOmoteData2)
        Me.setReplace_Value("%sOmoteData3_VALUE%", sOmoteData3)
        Me.setReplace_Value("%sOmoteData4_VALUE%", sOmoteData4)

        Me.setReplace_Value("%sUraData1_VALUE%", sUraData1)
        Me.setReplace_Value("%sUraData2_VALUE%", sUraData2)
        Me.setReplace_Value("%sUraData3_VALUE%", sUraData3)
        Me.setReplace_Value("%sUraData4_VALUE%", sUraData4)

        '%COMPANYIDVALUE%
        '企業ID
        Dim sOrgaID As String = System.Web.HttpUtility.HtmlEncode(Me.Item("SearchOrgaID"))
        clsLog.Debug("COMPANYIDVALUE = " & sOrgaID, Nothing)
        Me.setReplace_Value("%COMPANYIDVALUE%", sOrgaID)

    End Sub

    Protected Sub OrgaID_Set()

        Dim startComment As String = "<!--"
        Dim endComment As String = "-->"

        ' Only when the setting is "ON" and the organization ID is "0" do the markers become
        ' empty, which exposes the template block between %ORGAID_S% and %ORGAID_E%. In every
        ' other case that block is wrapped in an HTML comment.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            startComment = ""
            endComment = ""
        End If


        Me.setReplace_Value("%ORGAID_S%", startComment)
        Me.setReplace_Value("%ORGAID_E%", endComment)

    End Sub

    Private Sub Focus_OnloadSet()
        Dim strObjectSetFocus As String = "sID"

        ' Uses the same condition as OrgaID_Set, so focus goes to SearchOrgaID only when the
        ' company ID section is uncommented. Otherwise the sID field gets focus.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            strObjectSetFocus = "SearchOrgaID"
        End If

        Me.setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", strObjectSetFocus)
    End Sub

End Class
