' Renders the search form for ADM application records from the ApplyADM_Search.html template, or
' posts straight on to ApplyADM_List.aspx when exactly one record matches. mainProc first compares
' the posted Token with the session copy. bJumpToList may then switch the template and end the
' page early. Otherwise the helper methods fill the template placeholders through
' setReplace_Value. The next approval level is chosen in both setApprovalLevel and bJumpToList.
' Both use CheckUpperApprovalLevelSyainExist and the login's lApproval, so the two should be
' changed together.
Imports System.Web
Imports BizCardWEB.DataCheck

Public Class ApplyADM_Search
    Inherits MasterSearch_pageBase

#Region "変数定義"
    ''' <summary>
    ''' Filled by Length_Set from the XML settings and also written into the template as maximum
    ''' input lengths.
    ''' </summary>
    Protected SYAINNO_LENGTH As Integer        '社員番号長
    Protected NAME_MAXLEN As Integer        '氏名長
    Protected EMAIL_LENGTH As Integer        'email長
#End Region


#Region "初期処理"
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()

        HTMLFileName = "ApplyADM_Search.html"

        '二重送信チェック
        Dim blnTokenChkResult As Boolean = False 'トークンチェック用
        ' The session Token must exist and equal the posted one. A missing key counts as a
        ' mismatch, so a replayed or stale form never reaches the search logic.
        If DBsessionData.ContainsKey("Token") Then
            If DBsessionData("Token").Equals(Me.Item("Token")) Then
                blnTokenChkResult = True
            End If
        End If
        If blnTokenChkResult = False Then
            ' Response.Redirect with a single argument ends the response, so the steps below do
            ' not run after a failed token check.
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "", Nothing, Nothing, "", ""))
        End If

        ' When bJumpToList returns True, it has already switched HTMLFileName to the jump page and
        ' set that page's placeholders. Filling the search-form placeholders afterwards would be
        ' pointless.
        If bJumpToList() Then
            Exit Sub
        End If

        '画面の値設定
        Value_Set()
        '文字数初期処理
        Length_Set()

        'Competence取得
        setCOMPETENCE()
        'ApprovalLevel取得
        setApprovalLevel()
        '管理ID非表示
        setKanriID()
        '特例申請
        setTokurei()

    End Sub

#Region "画面ID設定"
    ''' <summary>
    ''' 画面ID設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Value_Set()

        Dim sSyainNo As String = ""         '社員番号
        Dim sNameSei As String = ""         '氏名（姓）
        Dim sNameMei As String = ""         '氏名（名）
        Dim iCompetence As String = ""        '権限
        Dim sEMail As String = ""           'メールアドレス
        Dim sOrgaID As String = ""         '事業所
        Dim sMeishiSyainNo As String = ""        '名刺発注者社員番号


        ' These are the posted search conditions. Writing them back HTML-encoded lets the form
        ' show the user's last input again.
        sSyainNo = Me.Item(ADM.sSyainNo)        '社員番号は画面より取得
        sNameSei = Me.Item(ADM.sNameSei)        '氏名（姓）は画面より取得
        sNameMei = Me.Item(ADM.sNameMei)        '氏名（名）は画面より取得
        iCompetence = Me.Item(ADM.iCompetence)      '権限
        sEMail = Me.Item(ADM.sEMail)        'メールアドレス 
        sOrgaID = Me.Item(ADM.sBusho)         '事業所
        sMeishiSyainNo = Me.Item("sMeishiSyainNo")        '名刺発注者社員番号


        setReplace_Value("%SYAINNOVALUE%", HttpUtility.HtmlEncode(sSyainNo))
        setReplace_Value("%NAMESEIVALUE%", HttpUtility.HtmlEncode(sNameSei))
        setReplace_Value("%NAMEMEIVALUE%", HttpUtility.HtmlEncode(sNameMei))
        setReplace_Value("%COMPETENCEVALUE%", HttpUtility.HtmlEncode(iCompetence))
        setReplace_Value("%EMAILVALUE%", HttpUtility.HtmlEncode(sEMail))
        setReplace_Value("%BUSHOVALUE%", HttpUtility.HtmlEncode(sOrgaID))
        setReplace_Value("%MEISHISYAINNOVALUE%", HttpUtility.HtmlEncode(sMeishiSyainNo))

        ' The organisation comes from the login's own ADM record, not from the request. The search
        ' is therefore tied to the user's organisation.
        setReplace_Value("%ORGAIDVALUE%", _dc_loginADM(ADM.sOrgaID))
        setReplace_Value("%loginSyainNo%", HttpUtility.HtmlEncode(Me.Item("loginSyainNo")))

        setReplace_Value("%MODE%", HttpUtility.HtmlEncode(Me.Item("sMode")))
        ' The value is fixed at "SelectApply", the same WhereMode that bJumpToList sets before it
        ' counts records.
        setReplace_Value("%WHEREMODE%", "SelectApply")
        setReplace_Value("%TOKEN%", HttpUtility.HtmlEncode(Me.Item("Token")))
        setReplace_Value("%APPROVAL%", HttpUtility.HtmlEncode(Me.Item("approval")))
    End Sub
#End Region

#Region "文字数初期処理"
    ''' <summary>
    ''' Integer.Parse throws if a setting is missing or not numeric. Each limit must therefore be
    ''' configured as a whole number.
    ''' </summary>
    Private Sub Length_Set()
        ' 社員番号設定
        SYAINNO_LENGTH = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH))
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)

        ' 氏名長設定
        NAME_MAXLEN = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        setReplace_Value("%NAME_MAXLEN%", NAME_MAXLEN)

        'email長設定
        EMAIL_LENGTH = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.CHANGE_EMAILSIZE))
        setReplace_Value("%EMAIL_LENGTH%", EMAIL_LENGTH)
    End Sub
#End Region

    Private Sub setCOMPETENCE()

        Dim sSelectedCompetence As String = ""
        Dim strCOMPETENCE As String = ""
        Dim DataClass As New clsDataTable(ADM.tableName, DBConnection)

        Dim iCompetence As Integer = 0
        Dim count As Integer = 0
        Dim value As Integer
        ' ログインユーザの権限取得　add 20190325
        iCompetence = Integer.Parse(dc_loginADM(ADM.iCompetence).ToString())

        ' sSelectedCompetence is still empty here, so the blank first option is the one marked
        ' SELECTED, and no numbered option matches it in the loop.
        strCOMPETENCE = clsCommon.gTab(6) + "<option value=""""" + " " & IIf(sSelectedCompetence.Equals(""), "SELECTED", "") & ">" & "</option>" & vbCrLf

        '▼▼2022年度要件で修正 20190313
        Dim CompetenceList As List(Of Integer) = clsCommon.getOperatableCompList(iCompetence)
        '▲▲2022年度要件で修正 20190313

        ' リスト設定
        For Each value In CompetenceList
            strCOMPETENCE &= clsCommon.gTab(6) + "<option value=""" + value.ToString() + """" + " " & IIf(sSelectedCompetence.Equals(value.ToString()), "SELECTED", "") & ">" & clsCommon.getCompName(value) & "</option>" & vbCrLf
        Next

        sSelectedCompetence = strCOMPETENCE
        setReplace_Value("%COMPETENCE%", sSelectedCompetence)
    End Sub

    ''' <summary>
    ''' setApprovalLevel - セット ApprovalLevel
    ''' mod 2018/01/18
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub setApprovalLevel()
        Dim strApproval As String = ""
        '▼▼多段階承認外の場合はhiddenにセットしない　：　ADD 20180116
        If _dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
            ' By default, lApproval is the login's level plus one. For example, a login at level 1
            ' posts 2, so the search targets records for the next approver.
            strApproval = "<input type=""hidden"" name=""lApproval"" value=""" + (Integer.Parse(_dc_loginADM(ADM.lApproval)) + 1).ToString() + """ />"

            '▼▼緊急対応 * 対象社員を申請者と同じ最終承認レベルにする
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_ShoninSyainShinseiSameLevel).Equals("ON") Then
                ' With this setting ON, users whose competence is 1 or 4 post their own level
                ' instead of level plus one. This does not apply when the request's approval flag
                ' is "1".
                If Not Me.Item("approval").Equals("1") Then
                    If _dc_loginADM(ADM.iCompetence).Equals("1") Or _dc_loginADM(ADM.iCompetence).Equals("4") Then
                        strApproval = "<input type=""hidden"" name=""lApproval"" value=""" + Integer.Parse(_dc_loginADM(ADM.lApproval)).ToString() + """ />"
                    End If
                End If
            End If
            ' At the organisation's top level (lMultiApprovalLvl) there is no higher level, so no
            ' hidden field is emitted. For example, with a top level of 3 and a login at 3, the
            ' field is left out.
            If _dc_loginOGM(OGM.lMultiApprovalLvl) = _dc_loginADM(ADM.lApproval) Then
                strApproval = ""
            Else
                If Not Me.Item("approval").Equals("1") Then
                    ' If no approver at a higher level exists in the organisation, the hidden
                    ' field is dropped altogether.
                    If Not CheckUpperApprovalLevelSyainExist() Then
                        strApproval = ""
                    End If
                End If
            End If
            '▲▲緊急対応 * 対象社員を申請者と同じ最終承認レベルにする
        End If
        '▲▲多段階承認外の場合はhiddenにセットしない　：　ADD 20180116
        setReplace_Value("%ApprovalLevel%", strApproval)

    End Sub

    Protected Sub setKanriID()
        Dim strKanriID As String = ""
        ' 非管理IDを使わない設定の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
            ' 管理IDを使う
            strKanriID = _dc_loginADM(ADM.sKanriID)

        Else
            ' 非管理IDを使う
            strKanriID = _dc_loginADM(ADM.sHiKanriID)

        End If

        '管理IDのhiddenタグ生成
        strKanriID = Me.Item(ADM.sKanriID)
        setReplace_Value("%KANRIIDVALUE%", HttpUtility.HtmlEncode(strKanriID))
    End Sub

    Protected Function bJumpToList()
        Dim ret As Boolean = False
        ' The check runs only when DirectJumpToApplayADMList is ON. Otherwise it returns False and
        ' the normal search form is drawn.
        If clsSettingXML._dcXMLValue(ConfigKeys.DirectJumpToApplayADMList).Equals("ON") Then

            Dim DataClass As New clsDataTable(ADM.tableName, DBConnection)
            Dim DataCheck As DataCheck_base = DataCheck_base.GetInstance(ADM.tableName)


            Dim WhereText As String
            Dim MaxCount As Integer


            Dim iApproval As Boolean = True
            '確認データを取得
            With browserData
                ' browserData is given the same WhereMode and sKanriID that the jump page posts.
                ' createPageWhere then counts exactly what the list page would show.
                If Not browserData.ContainsKey("WhereMode") Then
                    browserData.Add("WhereMode", "SelectApply")
                Else
                    browserData("WhereMode") = "SelectApply"
                End If
                If Not browserData.ContainsKey("sKanriID") Then
                    browserData.Add("sKanriID", Me.Item(ADM.sKanriID))
                Else
                    browserData("sKanriID") = Me.Item(ADM.sKanriID)
                End If
            End With

            '多段階承認なら
            If (_dc_loginOGM(OGM.lMultiApproval).Equals("1")) Then
                If _dc_loginOGM(OGM.lMultiApprovalLvl) = _dc_loginADM(ADM.lApproval) Then
                Else
                    If Not browserData.ContainsKey("lApproval") Then
                        ' The approval level follows the same rule as setApprovalLevel: level plus
                        ' one, falling back to the login's own level when
                        ' CheckUpperApprovalLevelSyainExist finds no higher approver. iApproval
                        ' records which of the two was used.
                        browserData.Add("lApproval", (Integer.Parse(_dc_loginADM(ADM.lApproval)) + 1).ToString())
                    Else
                        browserData("lApproval") = (Integer.Parse(_dc_loginADM(ADM.lApproval)) + 1).ToString()
                    End If

                    If Not CheckUpperApprovalLevelSyainExist() Then
                        iApproval = False
                        browserData("lApproval") = Integer.Parse(_dc_loginADM(ADM.lApproval)).ToString()
                    End If
                End If
            End If

            DataCheck.Proc_init(dc_loginADM, dc_loginOGM, browserData)
            WhereText = DataCheck.createPageWhere(DataClass)

            MaxCount = DataClass.DBSelectCount(WhereText, True)
            ' Only a count of exactly one leads to the jump. Zero or several matches fall through
            ' to the normal search form.
            If MaxCount = 1 Then
                '1件だったら(絶対下書きしか無いはず…) 一覧にPOSTで送る[確認画面では先に進めない]
                Dim SendInput As String = ""

                SendInput = SendInput + "<Input type=""hidden"" name=""sSyainNo"" value="""">"
                SendInput = SendInput + "<Input type=""hidden"" name=""sNameSei"" value="""">"
                SendInput = SendInput + "<Input type=""hidden"" name=""sNameMei"" value="""">"
                SendInput = SendInput + "<Input type=""hidden"" name=""sEMail"" value="""">"
                SendInput = SendInput + "<Input type=""hidden"" name=""sBusho"" value="""">"
                ' The hidden fields mirror what the search form would post. Name, e-mail and
                ' department are sent empty, and the organisation comes from the login record.
                ' isDirect=1 marks the request as a direct jump.
                SendInput = SendInput + "<Input type=""hidden"" name=""sOrgaID"" value=""" + _dc_loginADM(ADM.sOrgaID) + """>"
                SendInput = SendInput + "<Input type=""hidden"" name=""sKanriID"" value=""" + HttpUtility.HtmlEncode(Me.Item(ADM.sKanriID)) + """>"
                SendInput = SendInput + "<Input type=""hidden"" name=""sMode"" value=""" + HttpUtility.HtmlEncode(Me.Item("sMODE")) + """>"
                SendInput = SendInput + "<Input type=""hidden"" name=""WhereMode"" value=""SelectApply"">"
                SendInput = SendInput + "<Input type=""hidden"" name=""txtEDIOrgaID"" value="""">"
                SendInput = SendInput + "<input type=""hidden"" name=""Search"" value=""" + appName + """ />"
                SendInput = SendInput + "<Input type=""hidden"" name=""Token"" value=""" + HttpUtility.HtmlEncode(Me.Item("Token")) + """>"
                SendInput = SendInput + "<Input type=""hidden"" name=""isDirect"" value=""1"">"
                SendInput = SendInput + "<Input type=""hidden"" name=""approval"" value=""" + HttpUtility.HtmlEncode(Me.Item("approval")) + """>"

                '多段階承認なら
                If (_dc_loginOGM(OGM.lMultiApproval).Equals("1")) Then
                    If _dc_loginOGM(OGM.lMultiApprovalLvl) = _dc_loginADM(ADM.lApproval) Then
                    Else
                        '最上位に合わせるのではなく申請者と同じにする。
                        If Not iApproval Then
                            SendInput = SendInput + "<input type=""hidden"" name=""lApproval"" value=""" + Integer.Parse(_dc_loginADM(ADM.lApproval)).ToString() + """ />"
                        Else
                            SendInput = SendInput + "<input type=""hidden"" name=""lApproval"" value=""" + (Integer.Parse(_dc_loginADM(ADM.lApproval)) + 1).ToString() + """ />"

                        End If
                    End If
                End If
                ' Changing HTMLFileName here replaces the search template with an auto-posting
                ' page aimed at ApplyADM_List.aspx.
                HTMLFileName = "JumpPagePost.html"
                setReplace_Value("%URL%", "ApplyADM_List.aspx")
                setReplace_Value("%SINPUT%", SendInput)
                setReplace_Value("%JumpPage_Title%", "リダイレクト")
                Return True
            End If
        End If
        Return False
    End Function

    Protected Sub setTokurei()
        '特例申請
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            ' Tokurei is echoed into the template only when the BELNEZA_TokureiShinsei setting is
            ' "1".
            setReplace_Value("%TokureiValue%", HttpUtility.HtmlEncode(browserData("Tokurei")))

        End If

    End Sub

    Protected Function CheckUpperApprovalLevelSyainExist() As Boolean
        Dim whereText As String = ""
        Dim iApproval As Boolean
        Dim orderText As String = "lApproval desc"
        Dim DataClass As New clsDataTable(ADM.tableName, DBConnection)
        iApproval = True
        ' The filter covers the same organisation, iCompetence 2 users, and iCompetence 1 users
        ' sharing the login's sHikanriID, all at the login's level or above. Quotes in the string
        ' values are doubled before they are concatenated into the condition.
        whereText = whereText + "sOrgaID = '" + Replace(dc_loginADM("sOrgaID"), "'", "''") + "'"
        whereText = whereText + " and (iCompetence=2 or (iCompetence=1 and sHikanriID='" + Replace(dc_loginADM(ADM.sHiKanriID), "'", "''") + "'))"
        whereText = whereText + " and lApproval >=" + dc_loginADM(ADM.lApproval)
        ' Rows are sorted by lApproval in descending order, so row 0 holds the highest level
        ' found.
        DataClass.DBSelect(whereText, orderText, "", Nothing, 0, True)
        If DataClass.TableValue.Rows.Count > 0 Then
            ' The result is True only if that highest level is above the login's. For example, a
            ' login at 2 with rows at 3 and 2 gives True, but rows only at 2 give False. No rows
            ' at all also gives False.
            If dc_loginADM(ADM.lApproval) >= DataClass.TableValue.Rows(0)(ADM.lApproval) Then
                iApproval = False
            End If
        Else
            iApproval = False
        End If

        Return iApproval
    End Function

#End Region


End Class
