' Fills the pattern master search form from the PTM_Search.html template. mainProc checks mobile
' use and role access, then restores the previous search values, shows or hides the organisation
' field and picks the field to focus on load. Text values are HTML-encoded before substitution.
' The radio groups for side and number-change mode are rebuilt by writing "checked" into exactly
' one placeholder per group.
Imports System.Web
Imports BizCardWEB.clsCommon
Imports BizCardWEB.DBColumnNames
Imports BizCardWEB.ConfigKeys
Imports System.DirectoryServices

Public Class PTM_Search
    Inherits MasterSearch_pageBase
    Public Sub New()
        Call MyBase.New()

    End Sub
    Public Overrides Sub mainProc()
        HTMLFileName = "PTM_Search.html"

        If isMobile() Then
            Call mobileError()
        Else

            '-------------------------------------
            ' 権限チェック
            ' 権限による制限がある場合 
            '-------------------------------------
            Dim isNotAccess As Boolean = False

            Try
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
                ' Exceptions from reading the role or pattern flag refuse access.
                isNotAccess = True

            End Try

            If isNotAccess Then Call notCompetenceError()
            Call set_Value()

            Call OrgaID_Set()
            '２ページ目以降のメインフレーム等にフォーカスがあたっていた場合の動きについての処理
            Call Focus_OnloadSet()
        End If
    End Sub

    Protected Sub set_Value()

        Dim idValue As String = HttpUtility.HtmlEncode(Item(PTM.lID))
        Call set_iSide()
        Dim idseisakuValue As String = HttpUtility.HtmlEncode(Item(PTM.lIDSeisaku))
        Call set_NumChgMode()
        Dim orderIDValue As String = HttpUtility.HtmlEncode(Item(PTM.lSort))
        Dim orderTValue As String = HttpUtility.HtmlEncode(Item(PTM.T))
        Dim orderFValue As String = HttpUtility.HtmlEncode(Item(PTM.F))

        setReplace_Value("%IDVALUE%", idValue)
        setReplace_Value("%IDSEISAKUVALUE%", idseisakuValue)
        setReplace_Value("%SORTIDVALUE%", orderIDValue)
        setReplace_Value("%TVALUE%", orderTValue)
        setReplace_Value("%FVALUE%", orderFValue)
        ' The organisation filter comes from the SearchOrgaID request item, the same item PTM_List
        ' writes back into its page.
        Dim orgaid As String = HttpUtility.HtmlEncode(Item("SearchOrgaID"))
        clsLog.Debug("COMPANYIDVALUE = " & orgaid, Nothing)
        setReplace_Value("%COMPANYIDVALUE%", orgaid)

    End Sub

    ''' <summary>
    ''' Maps the iSide request value onto three radio placeholders. A value equal to 0 checks
    ''' sidevalue_0, a value equal to 1 checks sidevalue_1, and any other value checks the -1
    ''' choice. The Case values are numbers, so the request string is compared numerically.
    ''' </summary>
    Protected Sub set_iSide()
        '表裏
        Dim iSideName() As String = New String() {"", "", ""}
        Select Case Item(PTM.iSide)
            Case 0
                iSideName(1) = "checked"
            Case 1
                iSideName(2) = "checked"
            Case Else
                iSideName(0) = "checked"
        End Select
        setReplace_Value("%sidevalue_-1%", iSideName(0))
        setReplace_Value("%sidevalue_0%", iSideName(1))
        setReplace_Value("%sidevalue_1%", iSideName(2))
    End Sub

    ''' <summary>
    ''' Uses the same pattern with five placeholders: values 0 to 3 check defnumchgmodevalue_0 to
    ''' _3, and other values check the -1 choice. Example: value 2 writes checked into index 3,
    ''' which feeds %defnumchgmodevalue_2%.
    ''' </summary>
    Protected Sub set_NumChgMode()
        '回転時の番号振りなおし
        Dim lDefNumChgName() As String = New String() {"", "", "", "", ""}
        Select Case Item(PTM.lDefNumChgMode)
            Case 0
                lDefNumChgName(1) = "checked"
            Case 1
                lDefNumChgName(2) = "checked"
            Case 2
                lDefNumChgName(3) = "checked"
            Case 3
                lDefNumChgName(4) = "checked"
            Case Else
                lDefNumChgName(0) = "checked"
        End Select
        setReplace_Value("%defnumchgmodevalue_-1%", lDefNumChgName(0))
        setReplace_Value("%defnumchgmodevalue_0%", lDefNumChgName(1))
        setReplace_Value("%defnumchgmodevalue_1%", lDefNumChgName(2))
        setReplace_Value("%defnumchgmodevalue_2%", lDefNumChgName(3))
        setReplace_Value("%defnumchgmodevalue_3%", lDefNumChgName(4))

    End Sub

    ''' <summary>
    ''' Wraps the organisation search field in an HTML comment unless MakeSidePTMMente is ON and the
    ''' login organisation ID is "0". In that case both markers become empty and the field shows.
    ''' </summary>
    Protected Sub OrgaID_Set()
        Dim OrgaID_S_S As String = "<!--"
        Dim OrgaID_S_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") _
            And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then

            OrgaID_S_S = ""
            OrgaID_S_E = ""
        End If

        setReplace_Value("%ORGAID_S%", OrgaID_S_S)
        setReplace_Value("%ORGAID_E%", OrgaID_S_E)
    End Sub
    ''' <summary>
    ''' Focuses SearchOrgaID under the same condition that shows the organisation field, and lID
    ''' otherwise, so the focus target is never the commented-out field.
    ''' </summary>
    Private Sub Focus_OnloadSet()
        Dim Focusid As String = "lID"
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") _
            And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            Focusid = "SearchOrgaID"
        End If
        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", Focusid)
    End Sub

End Class
