Option Strict On
Option Explicit On
Option Infer Off

Public Class Edit_SearchRefMSD
    Inherits MasterSearch_pageBase

#Region "public"

    ''' <summary>
    ''' Sends the user to the error page, with a MenuOrderSystem.aspx link, only when hiddenApplyFlg
    ''' and backPage_search are both empty. Otherwise it fills the search form and passes both
    ''' values through, encoded.
    ''' </summary>
    Public Overrides Sub mainProc()
        'Link付きのTitle生成
        setBackURL()

        HTMLFileName = "Edit_SearchRefMSD.html"

        If Me("hiddenApplyFlg").Equals("") And Me("backPage_search").Equals("") Then
            clsLog.Debug("名刺編集画面からの呼び出しではない", Nothing)
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If

        set_SearchDataMSD()

        '検索条件初期値　社員番号
        set_sSyainNo()

        '検索条件初期値　名刺番号
        set_sMeishiNo()

        setReplace_Value("%hiddenApplyFlg%", System.Web.HttpUtility.HtmlEncode(Me("hiddenApplyFlg")))
        setReplace_Value("%backPage_search%", System.Web.HttpUtility.HtmlEncode(Me("backPage_search")))

    End Sub

#End Region

#Region " 【検索条件】初期値 "

    ''' <summary>
    ''' Prefills the employee number from the request only when flgList is non-empty. A login
    ''' competence of "0" overrides it with the user's own number and makes the field readonly.
    ''' DBsessionData must hold edit_lPrintSide, which fills %SIDE%.
    ''' </summary>
    Protected Sub set_sSyainNo()
        Dim SyainnoLen As String = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        Dim sSyainNo As String = ""
        Dim inputAttr As String = ""

        If (Not Me("flgList").Equals("")) Then
            sSyainNo = System.Web.HttpUtility.HtmlEncode(Me(ADM.sSyainNo))
        End If

        '参照のときは社員番号を表示
        If (_dc_loginADM(ADM.iCompetence).Equals("0")) Then
            sSyainNo = System.Web.HttpUtility.HtmlEncode(_dc_loginADM(ADM.sSyainNo))
            inputAttr = "readonly"
        End If

        setReplace_Value("%SIDE%", DBsessionData("edit_lPrintSide"))
        setReplace_Value("%SYAINNO_LENGTH%", SyainnoLen)
        setReplace_Value("%SYAINNOVALUE%", sSyainNo)
        setReplace_Value("%SYAINREADONLY%", inputAttr)
    End Sub

    ''' <summary>
    ''' Prefills the card number from the request only when flgList is non-empty, and otherwise
    ''' leaves it blank.
    ''' </summary>
    Protected Sub set_sMeishiNo()
        Dim sMeishiNo As String = ""

        If Not Me("flgList").Equals("") Then
            sMeishiNo = System.Web.HttpUtility.HtmlEncode(Me(MSD.sMeishiNo))
        End If

        setReplace_Value("%MEISHINOVALUE%", sMeishiNo)
    End Sub

#End Region

End Class
