Imports System.Web

Public Class MSD_Search
    Inherits MasterSearch_pageBase

    Public Overrides Sub mainProc()

        '下層のメイン頁にてOverride方法を変える
        Me.HTMLFileName = "MSD_Search.html"

        ' On mobile only mobileError() is called, and none of the placeholder setters below run.
        If isMobile() Then
            'mobileエラー
            mobileError()
        Else

            Dim bError As Boolean = False
            ' アクセス権限
            Try
                ' 0:ライトユーザー　1:マスター担当者 2:ユーザー管理者 3:承認管理者 4:代理入力者 5:現像管理者
                Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                    Case 0
                        bError = True
                    Case 1
                        '1:管理者のみ許可する
                        If Not (_dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")) Then bError = True
                    Case 2, 5
                        If Not _dc_loginOGM(OGM.iGenkoFlg).Equals("1") Then bError = True
                    Case 4
                    Case Else
                        '含まれていないuseridはすべて無視.
                End Select
            Catch ex As Exception
                bError = True

            End Try

            ' The search placeholders below are still filled after notCompetenceError() is called.
            If bError Then Me.notCompetenceError()

            ' %S_COLUMN_SET% %S_COLUMN_VALUE0%
            Me.set_SearchDataMSD()

            ' ImportExportボタンの表示有無
            Me.set_isImEx()

            '社員NOとmaster拠点サーチテキストセット
            Me.set_sSyainNo()
            Me.set_sMeishiNo()

            ''BCPExportボタン表示有無 %EXP_BCP%
            Me.set_BCPExport()

            '文字列挿入
            Me.OrgaID_Set()

            'Onload setFocus
            Me.Focus_OnloadSet()
            ' This runs last because it sets %ORGAID_S%/_E%, %SYAINNO_S%/_E% and
            ' %IMP_EXP_ONOFF_S%/_E% to empty strings again, after the earlier setters have filled
            ' them.
            Me.set_DisalbeSearch()
        End If
    End Sub

    ''' <summary>
    ''' Import/Export の表示有無設定
    ''' </summary>
    ''' <remarks>
    ''' [2018.05.08] 現在の表示ルール<br/>
    ''' iCompetence & iGenkoImportFlg or ShoninCheck_MSD or not<br/>
    ''' [1.管理者] ShoninCheck_MSD=2ビジネスカード差出人承認者(顔あり)のみ<br/>
    ''' [2.所属拠点管理者] or [5.現像管理者] and iGenkoImportFlg='1'<br/>
    ''' [3.承認管理者] 常に表示
    ''' </remarks>
    Protected Sub set_isImEx()
        ' This stays False unless a Case assigns it. That covers code 4, any unlisted code, and a
        ' parse failure swallowed by the empty Catch.
        Dim isImportDisp As Boolean
        Dim ImExOut_S As String = ""
        Dim ImExOut_E As String = ""
        clsLog.Debug("OGM ShoninCheck_MSD : " & dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1"), Nothing)
        clsLog.Debug("OGM iGenkoImportFlg : " & dc_loginOGM(OGM.iGenkoImportFlg).Equals("1"), Nothing)
        clsLog.Debug("ADM iCompetence : " & dc_loginADM(ADM.iCompetence), Nothing)
        Dim SubTitle03 As String

        ' アクセス権限
        Try
            ' 0:ライトユーザー　1:マスター担当者 2:ユーザー管理者 3:承認管理者 4:代理入力者 5:現像管理者
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    isImportDisp = False
                Case 1
                    ' Code 1 shows the buttons only for ShoninCheck_MSD "2". For example, "1"
                    ' passes the access check in mainProc but still hides Import/Export here.
                    isImportDisp = _dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")
                Case 2, 5
                    isImportDisp = dc_loginOGM(OGM.iGenkoImportFlg).Equals("1")
                Case 4
                Case 3
                    isImportDisp = True
            End Select
        Catch ex As Exception
        End Try

        clsLog.Debug("isImportDisp : " & isImportDisp, Nothing)
        ' Hiding works by wrapping the template block in an HTML comment between %IMP_EXP_ONOFF_S%
        ' and %IMP_EXP_ONOFF_E%, not by removing it.
        If isImportDisp = False Then
            ImExOut_S = "<!-- "
            ImExOut_E = " -->"
        End If
        setReplace_Value("%IMP_EXP_ONOFF_S%", ImExOut_S)
        setReplace_Value("%IMP_EXP_ONOFF_E%", ImExOut_E)
        SubTitle03 = getMessage("MSD_Search_SubTitle03")
        If isImportDisp = True Then
            ' When the buttons are shown, the text of MSD_Search_SubTitle03_1 is appended to the
            ' base subtitle.
            SubTitle03 = SubTitle03 & getMessage("MSD_Search_SubTitle03_1")
        End If
        setReplace_Value("%Search_SubTitle01%", SubTitle03)
    End Sub

    ''' <summary>
    ''' 文字列挿入 User_Master Search画面
    ''' </summary>
    Protected Sub set_sSyainNo()
        Dim SyainNO_len As String = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)

        ' The request value is HTML-encoded before it is echoed back into the search box.
        Dim SyainNoValue As String = System.Web.HttpUtility.HtmlEncode(Me("sSyainNo"))
        setReplace_Value("%SYAINNO_LENGTH%", SyainNO_len)
        setReplace_Value("%SYAINNOVALUE%", SyainNoValue)

        Dim S As String = ""
        Dim E As String = ""
        Dim H As String = ""

        ' All of these must hold: the setting is "ON", competence "1", lApproval "1" and
        ' lMultiApproval "1". The visible employee-number field is then commented out, and a
        ' hidden input posts the login user's own number, so the search stays on that user.
        If clsSettingXML._dcXMLValue(ConfigKeys.Lorsara_ShoninSyainLevel1_MSDSearchMyselfOnly).Equals("ON") Then
            '検索結果をログインユーザーの社員NOに絞る
            '単一承認者であること
            '管理者権限を持っていること
            '単一承認者である場合、ログインの社員NOは管理者権限所持なので、
            '普通にdc_loginADMの社員NOを設定する.
            If _dc_loginADM(ADM.iCompetence) = "1" _
                And _dc_loginADM(ADM.lApproval) = "1" _
                And dc_loginOGM(OGM.lMultiApproval) = "1" Then
                S = "<!--"
                E = "-->"
                H = "<input type=""hidden"" name=""sSyainNo"" value=""" & _dc_loginADM(ADM.sSyainNo) & """>"
            End If
        End If

        setReplace_Value("%SYAINNO_S%", S)
        setReplace_Value("%SYAINNO_E%", E)
        setReplace_Value("%SYAINNO_HIDDEN%", H)
    End Sub

    Protected Sub set_sMeishiNo()
        ' The business-card number is echoed back HTML-encoded, in the same way as sSyainNo.
        Dim SyainNoValue As String = System.Web.HttpUtility.HtmlEncode(Me("sMeishiNo"))
        setReplace_Value("%MEISHINOVALUE%", SyainNoValue)
    End Sub

    Protected Sub set_BCPExport()
        Dim BCPExport As String = ""
        ' When the setting is "ON", the button calls SearchProc(2). Otherwise %EXP_BCP% becomes
        ' empty and no button appears.
        If clsSettingXML._dcXMLValue(ConfigKeys.MSDExportForPro).Equals("ON") Then
            BCPExport = "<input id=""btnExportBCP"" class=""btn btn-primary btn-main"" type=""button"" value=""BizCardPro用エクスポート"" name=""op"" OnClick=""JavaScript:SearchProc(2);"" />"

        End If
        setReplace_Value("%EXP_BCP%", BCPExport)
    End Sub

    Protected Sub OrgaID_Set()
        ' The organisation-ID field starts commented out. It is uncommented only when
        ' MakeSideMSDMente is "ON" and the login user's sOrgaID is "0".
        Dim S As String = "<!--"
        Dim E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            S = ""
            E = ""
        End If
        setReplace_Value("%ORGAID_S%", S)
        setReplace_Value("%ORGAID_E%", E)
        setReplace_Value("%COMPANYIDVALUE%", HttpUtility.HtmlEncode(Me("SearchOrgaID")))
    End Sub

    ''' <summary>
    ''' put focus on load
    ''' </summary>
    Private Sub Focus_OnloadSet()
        Dim Focus As String = "sSyainNo"
        ' This is the same condition as in OrgaID_Set, so focus moves to SearchOrgaID exactly when
        ' that field is visible.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            Focus = "SearchOrgaID"
        End If
        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", Focus)
    End Sub

    ''' <summary>
    ''' MSDDairiOnly用の承認者以外の検索ボタンの無効処理
    ''' </summary>
    Protected Sub set_DisalbeSearch()

        Dim S As String = ""
        Dim E As String = ""
        '検索ボタンそのものを取り消す
        If clsSettingXML._dcXMLValue(ConfigKeys.MSDKanri_DairiImportOnly).Equals("1") Then
            If (_dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")) Then
                If _dc_loginADM(ADM.iCompetence).Equals("4") Then
                    S = "<!--"
                    E = "-->"

                    setReplace_Value("%ORGAID_S%", "")
                    setReplace_Value("%ORGAID_E%", "")
                    setReplace_Value("%SYAINNO_S%", "")
                    setReplace_Value("%SYAINNO_E%", "")
                    setReplace_Value("%IMP_EXP_ONOFF_S%", "")
                    setReplace_Value("%IMP_EXP_ONOFF_E%", "")
                End If
            End If
        End If

        setReplace_Value("%SEARCH_ONOFF_S%", S)
        setReplace_Value("%SEARCH_ONOFF_E%", E)

    End Sub

End Class
