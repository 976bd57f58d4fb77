Option Strict Off
Option Explicit On
Imports System
Imports System.Web.HttpUtility
Imports System.Diagnostics
Imports System.Math

'------------------------------------------------------------------------------------------------------------------------
'機能：                  問い合わせ
'------------------------------------------------------------------------------------------------------------------------
Public Class Edit_SearchMSD
    Inherits MasterSearch_pageBase

    '/********************************************************************************************************************/
    '/*                                      メインルーチン(Main)                                                       */
    '/********************************************************************************************************************/
    Public Overrides Sub mainProc()

        ' The template name is set first; each call after it adds placeholder values for this
        ' template, and setNewIppanInfo also swaps the new-card JavaScript handler for individual
        ' logins.
        HTMLFileName = "Edit_SearchMSD.html"

        '---- 検索処理でここの設定を行う
        Call set_SearchDataMSD()
        Call set_sSyainNo()
        Call set_sMeishiNo()
        Call setNewIppanInfo()
        Call set_Reference()

        '****************************************************
        ' 登録制限の対応
        Dim NEW_s As String = ""
        Dim NEW_e As String = ""
        ' The input restriction applies only when InputRestrictNoEdit is exactly "ON". Competence
        ' 0 with the organisation's iInputRestrictIppan at 2, or competence 1 with
        ' iInputRestrictShonin at 2, wraps the new-entry block in an HTML comment. Example:
        ' competence 1 with iInputRestrictShonin 2 gives "<!--" and "-->". Any other combination
        ' leaves both markers empty, so the block shows.
        If (clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON")) Then
            If _dc_loginADM(ADM.iCompetence) = 0 And _dc_loginOGM(OGM.iInputRestrictIppan) = 2 Then
                ' 個人ログインで制限あり
                NEW_s = "<!--"
                NEW_e = "-->"
            End If
            If _dc_loginADM(ADM.iCompetence) = 1 And _dc_loginOGM(OGM.iInputRestrictShonin) = 2 Then
                ' 承認ログインで制限あり
                NEW_s = "<!--"
                NEW_e = "-->"
            End If
        End If
        ' Both markers are always replaced, so an unrestricted page gets empty strings instead of
        ' leftover %NEW_S%/%NEW_E% tokens.
        setReplace_Value("%NEW_S%", NEW_s)
        setReplace_Value("%NEW_E%", NEW_e)
    End Sub

    '/********************************************************************************************************************/
    '/*                                      社員番号の設定(set_sSyainNo)                                                 */
    '/********************************************************************************************************************/
    Protected Sub set_sSyainNo()

        ' The configured length is passed to the template unchanged.
        Dim sSyainNoLength As String = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        Dim sSyainNoValue As String = ""
        Dim sSyainRo As String = ""

        ' There are three cases. An individual login (competence "0") gets its own employee
        ' number, locked with readonly. Otherwise, if AutoInputSyainNoOnEdit_SearchMSD is "ON",
        ' the logged-in user's number is prefilled and can be edited. Otherwise the number
        ' submitted with the request is echoed back.
        If _dc_loginADM(ADM.iCompetence).Equals("0") Then
            '個人ログイン
            sSyainNoValue = HtmlEncode(_dc_loginADM(ADM.sSyainNo))
            ' The surrounding spaces let the attribute drop into the input tag without merging
            ' with its neighbours.
            sSyainRo = " readonly "
        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.AutoInputSyainNoOnEdit_SearchMSD).Equals("ON") Then
            'ログインユーザの社員番号を表示
            sSyainNoValue = HtmlEncode(_dc_loginADM(ADM.sSyainNo))
            sSyainRo = ""
        Else
            ' Every branch HTML-encodes the value because it lands inside a value attribute.
            sSyainNoValue = HtmlEncode(Me(ADM.sSyainNo))
            sSyainRo = ""
        End If

        setReplace_Value("%SYAINNO_LENGTH%", sSyainNoLength)
        setReplace_Value("%SYAINNOVALUE%", sSyainNoValue)
        setReplace_Value("%SYAINRO%", sSyainRo)
    End Sub

    '/********************************************************************************************************************/
    '/*                                      名刺Noの設定(set_sMeishiNo)                                                 */
    '/********************************************************************************************************************/
    Protected Sub set_sMeishiNo()

        ' The card number from the request is echoed back encoded, so an earlier search value
        ' survives the redisplay.
        Dim sMeishiNo As String = HtmlEncode(Me(MSD.sMeishiNo))
        setReplace_Value("%MEISHINOVALUE%", sMeishiNo)
    End Sub

    '/********************************************************************************************************************/
    '/*                                      社員：名刺の複写によるの設定(set_Reference)                           */
    '/********************************************************************************************************************/
    Protected Sub set_Reference()

        ' Empty markers mean the copy/reference block is visible by default.
        Dim SYAIN_REFERENCE_S As String = ""
        Dim SYAIN_REFERENCE_E As String = ""
        '****************************************************
        ' 追加情報リスト対応 2006/12/05 START
        clsLog.Debug("_dc_loginADM(""iCompetence"") = " & _dc_loginADM(ADM.iCompetence))
        ' Integer.Parse throws on an empty or non-numeric competence value. Only competence 3
        ' keeps the block visible past this check.
        If Not (Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(3)) Then
            'システム管理者でない場合
            SYAIN_REFERENCE_S = "<!-- "
            SYAIN_REFERENCE_E = " --> "
        End If
        '****************************************************
        ' 仕様№9C１２対応                  2007/06/08  START
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormCopyNew).Equals("ON") Then
            ' This check can hide the block but never reshow it. With EditFormCopyNew "ON" and
            ' iMSDListCopyNew "1", even competence 3 gets "<!-- " and " --> ".
            If (_dc_loginOGM(OGM.iMSDListCopyNew) = "1") Then
                SYAIN_REFERENCE_S = "<!-- "
                SYAIN_REFERENCE_E = " --> "
            End If
        End If
        ' 仕様№9C１２対応                  2007/06/08  END
        '****************************************************

        setReplace_Value("%SYAINREFERENCE_S%", SYAIN_REFERENCE_S)
        setReplace_Value("%SYAINREFERENCE_E%", SYAIN_REFERENCE_E)

    End Sub

    '/********************************************************************************************************************/
    '/*                                      ゲストの新規名刺作成設定      *個人ログイン用の処理(setNewIppanInfo)                              */
    '/********************************************************************************************************************/
    Protected Sub setNewIppanInfo()
        'ログインされている管理者が個人ログインでない場合
        If Not _dc_loginADM(ADM.iCompetence).Equals("0") Then
            ' Logins that are not individual get empty values for every IppanNew placeholder. Exit
            ' Sub then skips the handler swap at the end, so the default NewCreateMSD link stays.
            setReplace_Value("%IppanNew_sOrgaID%", "")
            setReplace_Value("%IppanNew_sSyainNo%", "")
            setReplace_Value("%IppanNew_sMeishiNo%", "")
            setReplace_Value("%IppanNew_lPrintSide%", "")
            setReplace_Value("%IppanNew_lKigawari%", "")

            setReplace_Value("%IppanNew_BACK_URL%", "Edit_SearchMSD.aspx")
            Exit Sub
        End If

        Dim tblMSD As New clsMSDTable("", DBConnection)

        Dim dc_value As Dictionary(Of String, String) = New Dictionary(Of String, String)
        dc_value.Add(MSD.sOrgaID, _dc_loginADM(ADM.sOrgaID))
        dc_value.Add(MSD.sSyainNo, _dc_loginADM(ADM.sSyainNo))
        dc_value.Add(MSD.lPrintSide, "0")
        dc_value.Add(MSD.lKigawari, "0")

        Dim sMSDID As String

        sMSDID = ""

        ' The organisation ID, the employee number and the two flag values "0" are encrypted with
        ' cKey and URI-escaped so they can be carried in a link. The card number stays empty
        ' because a new card has none yet.
        setReplace_Value("%IppanNew_sOrgaID%", Uri.EscapeUriString(cKey.EncryptString(_dc_loginADM(ADM.sOrgaID))))
        setReplace_Value("%IppanNew_sSyainNo%", Uri.EscapeUriString(cKey.EncryptString(_dc_loginADM(ADM.sSyainNo))))
        setReplace_Value("%IppanNew_sMeishiNo%", "")
        setReplace_Value("%IppanNew_lPrintSide%", Uri.EscapeUriString(cKey.EncryptString("0")))
        setReplace_Value("%IppanNew_lKigawari%", Uri.EscapeUriString(cKey.EncryptString("0")))

        ' Both branches return to this same search page.
        setReplace_Value("%IppanNew_BACK_URL%", "Edit_SearchMSD.aspx")

        '----  複写BOXの設定で、操作を変える
        setReplace_Value("JavaScript:NewCreateMSD();", "JavaScript:NewCreateMSDForIppan();")
    End Sub

End Class
