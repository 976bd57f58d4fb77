Imports System.Web
Imports System.XML

Public Class Edit_ChangeSyainStart
    Inherits MasterSearch_pageBase
    ''' <summary>
    ''' Access checks run first, and any failure ends the page by redirecting to the common error
    ''' page with a return to the order menu. Because Response.Redirect with only a URL ends the
    ''' response, later checks and the placeholder filling run only when every earlier check passes.
    ''' </summary>
    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Edit_ChangeSyainStart.html"

        ' The feature switch must read exactly "ON". The comparison is case-sensitive, so "on"
        ' also disables the page.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        If Not _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        ' The login's flag must be "1" or "2". Both sides of the non-short-circuit And are
        ' evaluated, but the result only depends on the two string comparisons.
        If Not _dc_loginOGM(OGM.iGaikinFlg).Equals("1") And Not _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If

        Dim notCompetenceF As Boolean = False
        ' Integer.Parse throws on a non-numeric competence value. Levels 1 through 4 pass, while
        ' 0, 5 and any other number are refused through notCompetenceError.
        Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
            Case 0
                '担当
                notCompetenceF = True
            Case 1
                '所属長
            Case 2
                '申請者
            Case 4
                '承認者
            Case 3
                '管理者
                '機能利用先が管理者では機能制限なし
            Case 5
                'システム
                notCompetenceF = True
            Case Else
                '上記に該当なし（無いはず）。念のため、機能利用不可にしておく
                notCompetenceF = True
        End Select
        If notCompetenceF = True Then
            '機能にアクセスする権限がない場合
            Me.notCompetenceError()
        End If

        Me.set_SearchDataMSD()

        Call set_sSyainNo()
        Call set_sMeishiNo()

    End Sub

    Protected Sub set_sSyainNo()
        Dim str_SYAINNO_LENGTH As String = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        Dim str_SYAINNOVALUE As String = ""
        Dim str_SYAINRO As String = ""

        ' The request value is HTML-encoded before it is substituted into the template, so markup
        ' typed into the field is displayed as text.
        str_SYAINNOVALUE = HttpUtility.HtmlEncode(Me.Item(ADM.sSyainNo))
        str_SYAINRO = ""

        Me.setReplace_Value("%SYAINNO_LENGTH%", str_SYAINNO_LENGTH)
        Me.setReplace_Value("%SYAINNOVALUE%", str_SYAINNOVALUE)
        ' %SYAINRO% is always replaced with an empty string here.
        Me.setReplace_Value("%SYAINRO%", str_SYAINRO)
    End Sub

    Protected Sub set_sMeishiNo()
        Dim str_MEISHINOVALUE As String = ""

        str_MEISHINOVALUE = HttpUtility.HtmlEncode(Me.Item(MSD.sMeishiNo))

        Me.setReplace_Value("%MEISHINOVALUE%", str_MEISHINOVALUE)

    End Sub

End Class
