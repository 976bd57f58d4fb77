Imports BizCardWeb.clsBizCardDB.tableName
Imports BizCardWeb.ADM
Imports BizCardWeb.clsBizCardDB.CStatusMessage
Imports BizCardWeb.clsBizCardDB.OGM
''' <summary>
''' Employee search form. startProc syncs the browser data with the session. mainProc fills the
''' template with the request's search values, the readonly rule, the copy-to-new values, the
''' management-ID setting and the competence setting.
''' </summary>
Public Class Edit_SearchADM
    Inherits ADM_Search

    ''' <summary>
    ''' Runs the base start first, then setSession2BrowserData(False), then setBrowserData2Session,
    ''' in that order.
    ''' </summary>
    Protected Overrides Sub startProc()

        MyBase.startProc()
        setSession2BrowserData(False)
        setBrowserData2Session()

    End Sub

    Public Overrides Sub mainProc()

        HTMLFileName = "Edit_SearchADM.html" '表示する\HTML

        ADMValue_Set()                 'データを戻り値を格納
        Length_Set()                   '文字の長さを指定するメソッド
        KanriID_Set()                  '管理ID利用(ON/OFF)
        setCOMPETENCE()
        setBackURL()                    '戻り値処理チェック

            ' Competence 0 users are redirected to the list with an empty Search parameter, after
            ' all template values have been set.
            If _dc_loginADM(iCompetence).Equals("0") Then
                Response.Redirect("Edit_ListADM.aspx?Search=")
            End If

    End Sub

    ''' <summary>
    ''' Only SYAINNOVALUE is checked against the three substrings, and it is checked raw, before
    ''' encoding. The other fields are only encoded.
    ''' </summary>
    Protected Sub ADMValue_Set()

        SYAINNOVALUE = Me(sSyainNo)
        NAMESEIVALUE = Me(sNameSei)
        NAMEMEIVALUE = Me(sNameMei)
        COMPETENCEVALUE = Me(iCompetence)
        EMAILVALUE = Me(sEMail)
        BUSHOVALUE = Me(sBusho)
        KANRIIDVALUE = Me(sKanriID)
        HIKANRIIDVALUE = Me(sHiKanriID)
        Dim listXSS As New List(Of String)

        listXSS.Add("script")
        listXSS.Add("onmouseover")
        listXSS.Add("alert")

        For i = 0 To listXSS.Count - 1
            If SYAINNOVALUE.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & SYAINNOVALUE & "]")
                SYAINNOVALUE = ""
            End If
        Next

        '自分のデータの時は、社員番号をreadonlyにする
        Dim strReadonly As String = ""
        ' When EditMyDataOnly is "ON" and the competence is 0, 1 or 4, the employee number becomes
        ' the login's own and the field is marked readonly. This replaces any value from the
        ' request.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditMyDataOnly).Equals("ON") Then
            If _dc_loginADM(iCompetence).Equals("0") _
               Or _dc_loginADM(iCompetence).Equals("1") _
            Or _dc_loginADM(iCompetence).Equals("4") Then
                SYAINNOVALUE = _dc_loginADM(sSyainNo)
                strReadonly = "readonly"
            End If
        End If
        setReplace_Value("%SYAINNOVALUE%", HttpUtility.HtmlEncode(SYAINNOVALUE))
        setReplace_Value("%NAMESEIVALUE%", HttpUtility.HtmlEncode(NAMESEIVALUE))
        setReplace_Value("%NAMEMEIVALUE%", HttpUtility.HtmlEncode(NAMEMEIVALUE))
        setReplace_Value("%COMPETENCEVALUE%", HttpUtility.HtmlEncode(COMPETENCEVALUE))
        setReplace_Value("%EMAILVALUE%", HttpUtility.HtmlEncode(EMAILVALUE))
        setReplace_Value("%BUSHOVALUE%", HttpUtility.HtmlEncode(BUSHOVALUE))
        setReplace_Value("%KANRIIDVALUE%", HttpUtility.HtmlEncode(KANRIIDVALUE))
        setReplace_Value("%HIKANRIIDVALUE%", HttpUtility.HtmlEncode(HIKANRIIDVALUE))
        setReplace_Value("%READONLY%", strReadonly)

        'コピーして新規登録の初期データセット
        Dim copy_sOrgaID As String = ""
        Dim copy_sSyainNo As String = ""
        Dim copy_sMeishiNo As String = ""
        Dim copy_lPrintSide As String = ""
        Dim copy_lKigawari As String = ""

        ' Same condition as on the list page: the EditFormCopyNew setting is "ON" and the
        ' organization flag is "1". Otherwise all five copy values are empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormCopyNew).Equals("ON") AndAlso _dc_loginOGM(OGM.iMSDListCopyNew) = "1" Then
            copy_sOrgaID = Me("Copy_sOrgaID")
            copy_sSyainNo = Me("Copy_sSyainNo")
            copy_sMeishiNo = Me("Copy_sMeishiNo")
            copy_lPrintSide = Me("Copy_lPrintSide")
            copy_lKigawari = Me("Copy_lKigawari")
        End If

        ' These placeholder names differ from the list page's (%COPY_ORGAID% here, %Copy_sOrgaID%
        ' there), so each template must use its own page's names.
        setReplace_Value("%COPY_ORGAID%", HttpUtility.HtmlEncode(copy_sOrgaID))
        setReplace_Value("%COPY_SYAINO%", HttpUtility.HtmlEncode(copy_sSyainNo))
        setReplace_Value("%COPY_MEISHINO%", HttpUtility.HtmlEncode(copy_sMeishiNo))
        setReplace_Value("%COPY_PRINTSIDE%", HttpUtility.HtmlEncode(copy_lPrintSide))
        setReplace_Value("%COPY_KIGAWARI%", HttpUtility.HtmlEncode(copy_lKigawari))
    End Sub

End Class
