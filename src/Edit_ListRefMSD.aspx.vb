Option Strict On
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient

''' <summary>
''' Shows a reference list of MSD records, with the columns chosen from configuration settings and
''' the login user's flags. It passes the search inputs, return URLs and the edit page's token
''' through to the template.
''' </summary>
Public Class Edit_ListRefMSD
    Inherits ListMSD_PageBase

#Region "protected"

    ''' <summary>
    ''' Runs once per page instance, guarded by isStartProc. A request that has neither the appName
    ''' session key nor a "reference" entry in browserData is sent to the error page, with a
    ''' MenuOrderSystem.aspx link, before any data is loaded.
    ''' </summary>
    Protected Overrides Sub startProc()
        If Me.isStartProc Then Return

        'まず、Sessionが生きてるか見る
        If (Not SessionKeys_Contains(appName)) Then
            'なければ、次にBrowserDataに参照していた情報が入ってるか見る　（データはすでにBrowserにあるのはわかっているため、検索条件で判定）
            If (Not browserData.Keys.Contains("reference")) Then
                '検索画面以外からの遷移
                clsLog.Debug("検索画面以外からの遷移で、検索条件の情報なし", Nothing)
                Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
            End If
        End If

        ' Must run before mainProc, which reads the token from DBsessionData.
        getDBsessionData()
        'セッションからデータを取得
        setSideBar()

        Me.isStartProc = True
    End Sub

    Public Overrides Sub mainProc()

        HTMLFileName = "Edit_ListRefMSD.html"

        reURL()

        'valueに値を入れ
        setBackValue()

        '一覧のヘッダーのパラメータをセット
        Dim listhead As New List(Of String)
        ' Each column is a four-item list: field key, heading, display flag and alignment.
        ' listhead is cleared and copied into a new List for each column, so the entries in
        ' listheadALL never share one list.
        Dim listheadALL As New List(Of List(Of String))
        'リストを色々追加(出す内容を作成できる値をセット)
        listhead.Clear()
        listhead.AddRange({MSD.sSyainNo, "社員番号", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listheadALL.Add(New List(Of String)(listhead))

        ' The sMeishiNo column is dropped only when the OGMGaikinAdd setting is "ON" and the login
        ' OGM's iGaikinFlg is "1" or "2". Any other flag, including "3", keeps the column.
        Dim tmpGaikin As Boolean = True
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                tmpGaikin = False
            End If
        End If
        If tmpGaikin Then
            listhead.Clear()
            listhead.AddRange({MSD.sMeishiNo, "名刺番号", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
            listheadALL.Add(New List(Of String)(listhead))
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            '代理店の場合、募集人コードをリストに追加
            If CDbl(dc_loginOGM(OGM.iGaikinFlg)) = 3 Then
                listhead.Clear()
                listhead.AddRange({MSD.sFree4, "%Edit_ListMSD_str_BoshuniCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
                listheadALL.Add(New List(Of String)(listhead))
            End If
        End If


        listhead.Clear()
        Dim iskigawari As Boolean

        ' Competence "3" always adds the lKigawari column. Competence "2" or "5" adds it only when
        ' iKigawariFlg is "1", and any other competence never adds it.
        iskigawari = (dc_loginOGM(OGM.iKigawariFlg).Equals("1") And (dc_loginADM(ADM.iCompetence).Equals("2") Or dc_loginADM(ADM.iCompetence).Equals("5"))) Or dc_loginADM(ADM.iCompetence).Equals("3")
        clsLog.Debug("isKigawari : " & iskigawari.ToString, Nothing)

        If iskigawari Then
            listhead.AddRange({MSD.lKigawari, "期替わり", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            listheadALL.Add(New List(Of String)(listhead))

            ' Clearing here means listhead is empty before the name column is added, whether or
            ' not lKigawari was added.
            listhead.Clear()
        End If

        listhead.AddRange({MSD.sNameSei, "氏名", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listheadALL.Add(New List(Of String)(listhead))

        listhead.Clear()
        listhead.AddRange({MSD.sBusyoNm1, "部署1", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        listheadALL.Add(New List(Of String)(listhead))

        listhead.Clear()
        listhead.AddRange({MSD.sBusyoNm2, "部署2", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        listheadALL.Add(New List(Of String)(listhead))

        '---------------------------
        '結果一覧作成
        '---------------------------
        browserData.Add("WhereMode", "selectRefarence")
        ' Columns appear in the order added: sSyainNo, optional sMeishiNo, optional sFree4,
        ' optional lKigawari, sNameSei, sBusyoNm1 and sBusyoNm2.
        Make_ListHTML(tableNameList.MSD, listheadALL, Nothing, 1, 0)

        setReplace_Value("%hiddenApplyFlg%", System.Web.HttpUtility.HtmlEncode(Me("hiddenApplyFlg")))
        setReplace_Value("%backPage_Edit%", System.Web.HttpUtility.HtmlEncode(Me("backPage_search")))
        ' backPage_search fills both %backPage_Edit% and %BACK_URL%, so both point to the same
        ' return page.
        setReplace_Value("%BACK_URL%", System.Web.HttpUtility.HtmlEncode(Me("backPage_search")))

        setReplace_Value("%lPrintSide%", System.Web.HttpUtility.HtmlEncode(Me("lPrintSide")))
        '編集画面が発行したトークンを参照後編集(Edit_Mode=14)へ渡す
        setReplace_Value("%TOKEN%", System.Web.HttpUtility.HtmlEncode(If(DBsessionData.ContainsKey("Token"), DBsessionData("Token"), "")))
    End Sub

#End Region

#Region "private"

    ''' <summary>
    ''' Writes the employee and card numbers and the five selMSD/txtMSD pairs, HTML-encoded, each
    ''' into its own placeholder.
    ''' </summary>
    Protected Overrides Sub setBackValue()

        Dim sSyainNo As String = System.Web.HttpUtility.HtmlEncode(Me(MSD.sSyainNo))
        Dim sMeishiNo As String = System.Web.HttpUtility.HtmlEncode(Me(MSD.sMeishiNo))
        Dim selMSD1Value As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD1"))
        Dim selMSD2Value As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD2"))
        Dim selMSD3Value As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD3"))
        Dim selMSD4Value As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD4"))
        Dim selMSD5Value As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD5"))
        Dim txtMSD1Value As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD1"))
        Dim txtMSD2Value As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD2"))
        Dim txtMSD3Value As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD3"))
        Dim txtMSD4Value As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD4"))
        Dim txtMSD5Value As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD5"))

        setReplace_Value("%sSyainNo%", sSyainNo)
        setReplace_Value("%sMeishiNo%", sMeishiNo)
        setReplace_Value("%SELMSD1Value%", selMSD1Value)
        setReplace_Value("%SELMSD2Value%", selMSD2Value)
        setReplace_Value("%SELMSD3Value%", selMSD3Value)
        setReplace_Value("%SELMSD4Value%", selMSD4Value)
        setReplace_Value("%SELMSD5Value%", selMSD5Value)
        setReplace_Value("%TXTMSD1Value%", txtMSD1Value)
        setReplace_Value("%TXTMSD2Value%", txtMSD2Value)
        setReplace_Value("%TXTMSD3Value%", txtMSD3Value)
        setReplace_Value("%TXTMSD4Value%", txtMSD4Value)
        setReplace_Value("%TXTMSD5Value%", txtMSD5Value)
    End Sub

#End Region
End Class
