' Builds the pattern master edit form for insert or update mode by replacing placeholder tokens of
' PTM_Edit.html through setReplace_Value. mainProc rejects mobile clients, checks the login
' competence and then calls the set_ methods in a fixed order. setValue fills dc_EditPTM from
' defaults, from posted values or from a database row, and every later method reads that
' dictionary, so setValue must run before them. Optional blocks are shown or hidden by turning
' start/end tokens into empty strings or HTML comment markers, and JavaScript checks are switched
' off with a leading "//", each under a clsSettingXML flag. Organisation-ID markup is chosen once
' in setValue and kept in the ORGAID fields.
Imports System.Web

Public Class PTM_Edit
    Inherits BizCardWEB.Edit_PageBase


#Region "Property"
    ''' <summary>
    ''' Maps column names to string values for the pattern being edited. setValue creates it and
    ''' every later set_ method reads it, so a key that setValue does not add makes those reads
    ''' throw.
    ''' </summary>
    Private dc_EditPTM As Dictionary(Of String, String)
    ''' <summary>
    ''' Markup for %sOrgaID%. In admin-organisation mode it is an editable text box, or encoded text
    ''' plus a hidden input in update mode; otherwise it is the login organisation ID as plain text.
    ''' </summary>
    Protected ORGAID As String = String.Empty
    ''' <summary>
    ''' JavaScript inserted at %ORGAIDCHECK%. It is non-empty only in insert mode while the
    ''' admin-organisation mode is active.
    ''' </summary>
    Protected ORGAID_CHECK As String = String.Empty
    ''' <summary>
    ''' ORGAID_S/ORGAID_E wrap the organisation-ID rows and HIDEORGAID_S/HIDEORGAID_E wrap the rows
    ''' shown in their place. setValue turns exactly one pair into HTML comment markers, so the two
    ''' groups are never both visible.
    ''' </summary>
    Protected ORGAID_S As String = String.Empty
    Protected ORGAID_E As String = String.Empty
    Protected HIDEORGAID_S As String = String.Empty
    Protected HIDEORGAID_E As String = String.Empty
    ''' <summary>
    ''' Organisation list from clsWebCommon.makeOrgaList for %CheckOrgaIDStr%, built only in
    ''' admin-organisation mode.
    ''' </summary>
    Protected sCheckOrgaIDStr As String = String.Empty
#End Region

#Region "mainProc"
    ''' <summary>
    ''' The template name is set first. Then the method either shows the mobile error or runs the
    ''' whole setup; the branches exclude each other, so no form placeholder is filled for mobile
    ''' clients.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "PTM_Edit.html"

        If isMobile() Then
            mobileError()
        Else
            'パラメータチェック
            Dim bError As Boolean = False

            Try
                ' Among the listed cases, only competence 2 or 5 together with OGM.iPatternFlg "1"
                ' leaves bError False, while 0, 1 and 4 always set it. A value outside the Select,
                ' such as 3, matches no case and also leaves bError False. A missing or
                ' non-numeric value makes Integer.Parse throw, and the Catch sets bError.
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case 0  '0 : 照会
                        bError = True
                    Case 2, 5  '2 : 照会＆更新, 5 : オペレータモード
                        ' Example: competence "2" with iPatternFlg "0" sets bError, while
                        ' competence "5" with iPatternFlg "1" passes.
                        If Not _dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                            bError = True
                        End If
                    Case 1 '1 : 照会＆更新＆削除
                        bError = True
                    Case 4 '4 : 管理者モード
                        bError = True
                End Select
            Catch ex As Exception
                bError = True
            End Try

            If bError Then
                notCompetenceError()
            End If

            set_FocusOnload()

            ' set_lID emits markup containing %IDVALUE%, which is the same token that setValue
            ' fills with the encoded ID.
            set_lID()
            ' setValue creates dc_EditPTM, which every call below reads, so it must stay ahead of
            ' them.
            setValue()

            set_DisabledGenkoColumn_RequiredGenkoColumn()

            set_DratatiaFlg()
            set_PtnBunrui()
            set_QRCode()    'QRcode対応
            set_SentakuSearch()
            set_Tokurei()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Picks the field that gets focus on load. Insert mode uses the organisation box in
    ''' admin-organisation mode and lID otherwise; update mode uses lIDSeisaku because lID is
    ''' rendered read-only there.
    ''' </summary>
    Protected Sub set_FocusOnload()
        If isMode_I Then
            ' VB's And evaluates both operands, so dc_loginADM is read even when the setting is
            ' off. This two-part test recurs throughout the class and selects the
            ' admin-organisation mode.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", PTM.sOrgaID)
            Else
                setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", PTM.lID)
            End If
        Else
            '更新モードの場合
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", PTM.lIDSeisaku)
        End If
    End Sub

#Region "ID関連設定"
    Private Sub set_lID()
        Dim sOut_ID As String = ""
        Dim sROCSS_CLASS As String = ""

        ' Insert mode renders an empty text box limited to 9 characters. Update mode shows the ID
        ' as text with a hidden lID input, so the key is posted back unchanged, and adds the
        ' read-only CSS class.
        If isMode_I Then
            '登録モード・・・手入力
            sOut_ID &= "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""9"" SIZE=""12"" NAME=""lID"" VALUE="""">" & vbNewLine
        Else
            sOut_ID &= "%IDVALUE%<INPUT TYPE=""hidden"" NAME=""lID"" VALUE=""%IDVALUE%"">" & vbNewLine
            sROCSS_CLASS = " read-only"
        End If

        setReplace_Value("%READONLY_CLASS%", sROCSS_CLASS)
        setReplace_Value("%ID%", sOut_ID)
    End Sub
#End Region

#Region "Value"
    ''' <summary>
    ''' Fills dc_EditPTM from one of three sources, then replaces the shared placeholders. Returning
    ''' from the confirmation screen (sessionFlg) copies every table column from the request, insert
    ''' mode adds fixed defaults, and update mode reads one row of the PTM table.
    ''' </summary>
    Protected Sub setValue()
        dc_EditPTM = New Dictionary(Of String, String)

        Dim tb As New clsDataTable(PTM.tableName, DBConnection)

        If sessionFlg = True Then
            '確認画面から←ボタンで戻ってきた時
            For Each sColumn As String In tb.GetColumns
                ' Each table column is read from the request with Me.Item, so posted values are
                ' used instead of database values. Add throws if GetColumns lists a name twice.
                dc_EditPTM.Add(sColumn, Me.Item(sColumn))
            Next
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                ' The posted organisation ID is HTML-encoded before it is put back into the text
                ' box.
                ORGAID = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""16"" SIZE=""12"" NAME=""sOrgaID"" VALUE=""" & HttpUtility.HtmlEncode(Me.Item("sOrgaID")) & """>" & vbNewLine
            Else
                ' Outside admin-organisation mode no organisation input is rendered; the login
                ' organisation ID is shown as text.
                ORGAID = dc_loginADM.Item("sOrgaID")
            End If
        Else
            ' Every key added here is read later, and the checkbox and radio values are passed to
            ' Integer.Parse. Each optional key is added under the same config flag that guards its
            ' reader, so a key added or removed here must keep its flag in step with
            ' set_DratatiaFlg, set_PtnBunrui, set_QRCode, set_SentakuSearch or set_Tokurei.
            If isMode_I Then
                '登録モード
                dc_EditPTM.Add(PTM.lID, "")
                ' Defaults are strings because dc_EditPTM holds only strings. The radio-backed
                ' ones must parse as integers for the set_checked calls further down.
                dc_EditPTM.Add(PTM.iSide, "0")          'デフォルトでおもてを選択ON
                dc_EditPTM.Add(PTM.lIDSeisaku, "")
                dc_EditPTM.Add(PTM.lDefNumChgMode, "0")
                dc_EditPTM.Add(PTM.lSort, "1") '次の登録順にセットにセット
                dc_EditPTM.Add(PTM.T, "")
                dc_EditPTM.Add(PTM.F, "")
                dc_EditPTM.Add(PTM.lPatternType, "1")
                dc_EditPTM.Add(PTM.iKoyu, "0")
                dc_EditPTM.Add(PTM.iSentaku1, "1")
                dc_EditPTM.Add(PTM.iSentaku2, "1")
                dc_EditPTM.Add(PTM.iSentaku3, "1")
                dc_EditPTM.Add(PTM.iSentaku4, "1")
                'Jpeg搬送
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                    ORGAID = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""16"" SIZE=""12"" NAME=""sOrgaID"" VALUE="""">" & vbNewLine
                Else
                    ORGAID = dc_loginADM.Item("sOrgaID")
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.FennevanPTM).Equals("ON") Then
                    dc_EditPTM.Add(PTM.sHinmeiCode, "")
                    dc_EditPTM.Add(PTM.lColor, "4")
                    dc_EditPTM.Add(PTM.lLanguage, "0")
                End If
                'パターン区分(MDRT）・・・ﾃﾞﾌｫﾙﾄ  0:対象外
                If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
                    dc_EditPTM.Add(PTM.lPatternMDRT, "0")
                End If

                'W500
                If clsSettingXML._dcXMLValue(ConfigKeys.W500).Equals("ON") Then
                    dc_EditPTM.Add(PTM.lW500, "0")
                    dc_EditPTM.Add(PTM.lW500ShikakuMax, "0")
                End If

                'パターン分類
                If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
                    dc_EditPTM.Add(PTM.sPtnBunrui, "")
                End If

                'QRcode対応
                If clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode).Equals("1") Then
                    dc_EditPTM.Add(PTM.sQR1, "")
                    dc_EditPTM.Add(PTM.sQR2, "")
                    dc_EditPTM.Add(PTM.sQR3, "")
                    dc_EditPTM.Add(PTM.sQRColumn1, "")
                    dc_EditPTM.Add(PTM.sQRColumn2, "")
                    dc_EditPTM.Add(PTM.sQRColumn3, "")
                    dc_EditPTM.Add(PTM.sQRMemo1, "")
                    dc_EditPTM.Add(PTM.sQRMemo2, "")
                    dc_EditPTM.Add(PTM.sQRMemo3, "")
                    dc_EditPTM.Add(PTM.sQRColor1, "")
                    dc_EditPTM.Add(PTM.sQRColor2, "")
                    dc_EditPTM.Add(PTM.sQRColor3, "")
                End If

                'Pattern選択検索 登録時は全てデフォルト0
                If clsSettingXML._dcXMLValue(ConfigKeys.PatternMaster_SentakuSearch).Equals("1") Then
                    dc_EditPTM.Add(PTM.iSentaku1Search, "0")
                    dc_EditPTM.Add(PTM.iSentaku2Search, "0")
                    dc_EditPTM.Add(PTM.iSentaku3Search, "0")
                    dc_EditPTM.Add(PTM.iSentaku4Search, "0")
                End If

                '特例 iTokureiShinsei
                If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                    dc_EditPTM.Add(PTM.iTokureiShinsei, "0")
                End If
            Else
                Dim dc_Where_Key As New Dictionary(Of String, String)
                ' In admin-organisation mode the row is located by every key column of the table,
                ' each taken from the request, so the organisation ID also comes from the form.
                ' Otherwise the organisation is fixed to the login OGM organisation and only lID
                ' comes from the request.
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                    '//組織ID設定があり、ADMの組織IDが '0' : 共通データの場合、OGMのWhereは指定しない

                    For Each sKeys As String In tb.GetTableKey
                        dc_Where_Key.Add(sKeys, Me.Item(sKeys))
                    Next
                Else
                    dc_Where_Key.Add(PTM.sOrgaID, dc_loginOGM.Item(OGM.sOrgaID))
                    dc_Where_Key.Add(PTM.lID, Me.Item(PTM.lID))
                End If

                tb.DBSelect(tb.createWhere(dc_Where_Key, False, True, True, False), "", "", Nothing, 0, True)
                ' getRow2dc replaces the empty dictionary created at the top, so in update mode
                ' dc_EditPTM holds exactly what the selected row provides.
                dc_EditPTM = tb.getRow2dc(Nothing)
                'Jpeg搬送
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                    ' The stored organisation ID is shown as encoded text and posted back through
                    ' a hidden sOrgaID input, so update mode offers no box for changing it.
                    ORGAID = HttpUtility.HtmlEncode(dc_EditPTM("sOrgaID").ToString) & "<INPUT TYPE=""hidden"" NAME=""sOrgaID"" VALUE=""" & HttpUtility.HtmlEncode(dc_EditPTM("sOrgaID").ToString) & """>" & vbNewLine
                Else
                    ORGAID = dc_loginADM.Item("sOrgaID")
                End If

            End If
        End If

        ' ORGAID is inserted as given, because in admin-organisation mode it carries input tags.
        setReplace_Value("%sOrgaID%", ORGAID)

        '管理ID
        setReplace_Value("%IDVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.lID)))

        '面（チェック状態）
        Dim asSide() As String = {"", ""}  '0=omote 1=ura
        ' Integer.Parse throws on an empty or non-numeric iSide, so the exception leaves page
        ' setup here. Otherwise set_checked receives the index and the two-slot array, whose
        ' elements then fill the omote and ura radio placeholders.
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iSide)), asSide)
        setReplace_Value("%sidevalue_0%", asSide(0))
        setReplace_Value("%sidevalue_1%", asSide(1))

        '制作管理番号
        setReplace_Value("%IDSEISAKUVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.lIDSeisaku)))

        '番号変更モード（チェック状態）
        Dim asDefNumChgMode() As String = {"", "", "", ""}  '0=対象外 1=平名 2=平名・会社名 3=旧字体
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.lDefNumChgMode)), asDefNumChgMode)
        setReplace_Value("%defnumchgmodevalue_0%", asDefNumChgMode(0))
        setReplace_Value("%defnumchgmodevalue_1%", asDefNumChgMode(1))
        setReplace_Value("%defnumchgmodevalue_2%", asDefNumChgMode(2))
        setReplace_Value("%defnumchgmodevalue_3%", asDefNumChgMode(3))

        'Ｓｏｒｔ値
        setReplace_Value("%SORTIDVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.lSort)))

        'T
        setReplace_Value("%TVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.T)))

        'F
        setReplace_Value("%FVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.F)))

        'パターン種別
        Dim asPatternType() As String = {"", "", ""} '0=その他 1=Aタイプ 2=Bタイプ
        ' Only slots 1 and 2 are placed in the template; slot 0 has no placeholder, so its content
        ' is never emitted.
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.lPatternType)), asPatternType)
        setReplace_Value("%lpatterntype1%", asPatternType(1))
        setReplace_Value("%lpatterntype2%", asPatternType(2))

        '固有項目使用
        Dim asKoyu() As String = {"", ""}
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iKoyu)), asKoyu)
        setReplace_Value("%koyuvalue_0%", asKoyu(0))
        setReplace_Value("%koyuvalue_1%", asKoyu(1))

        '選択機能使用１
        Dim asSelect1() As String = {"", ""}
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iSentaku1)), asSelect1)
        setReplace_Value("%sentaku1value_0%", asSelect1(0))
        setReplace_Value("%sentaku1value_1%", asSelect1(1))

        '選択機能使用２
        Dim asSelect2() As String = {"", ""}
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iSentaku2)), asSelect2)
        setReplace_Value("%sentaku2value_0%", asSelect2(0))
        setReplace_Value("%sentaku2value_1%", asSelect2(1))

        '選択機能使用３
        Dim asSelect3() As String = {"", ""}
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iSentaku3)), asSelect3)
        setReplace_Value("%sentaku3value_0%", asSelect3(0))
        setReplace_Value("%sentaku3value_1%", asSelect3(1))

        '選択機能使用４
        Dim asSelect4() As String = {"", ""}
        clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iSentaku4)), asSelect4)
        setReplace_Value("%sentaku4value_0%", asSelect4(0))
        setReplace_Value("%sentaku4value_1%", asSelect4(1))

        ' Edit_Mode is echoed back from the request in encoded form, so the posted mode survives
        ' the round trip.
        setReplace_Value("%Edit_Mode%", HttpUtility.HtmlEncode(Me.Item("Edit_Mode")))

        'Jpeg搬送
        ORGAID_S = "<!--"
        ORGAID_E = "--> "
        HIDEORGAID_S = ""
        HIDEORGAID_E = ""
        ORGAID_CHECK = ""
        sCheckOrgaIDStr = ""
        ' In admin-organisation mode the comment markers swap, opening the organisation rows and
        ' commenting out the HIDE rows. Example: setting ON with ADM sOrgaID "0" gives ORGAID_S ""
        ' and HIDEORGAID_S "<!--"; any other combination gives the reverse.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            ORGAID_S = ""
            ORGAID_E = ""
            HIDEORGAID_S = "<!--"
            HIDEORGAID_E = "-->"
            If isMode_I Then
                'ハイフンでの登録を不可とする
                ORGAID_CHECK = "if (rtn){if ( document.frm.sOrgaID.value== '0'){alert('%PTM_Msg_alert001%');rtn=false;}}"
                ORGAID_CHECK &= vbNewLine & "if (rtn){rtn = OrgaIDCheck(document.frm.sOrgaID.value);}"
            End If
            ' The organisation list is built in both insert and update modes under this flag,
            ' while the client check above is added only in insert mode.
            sCheckOrgaIDStr = clsWebCommon.makeOrgaList(False, "", DBConnection, 1)
        End If
        setReplace_Value("%ORGAID_S%", ORGAID_S)
        setReplace_Value("%ORGAID_E%", ORGAID_E)
        setReplace_Value("%HIDE_ORGAID_S%", HIDEORGAID_S)
        setReplace_Value("%HIDE_ORGAID_E%", HIDEORGAID_E)
        setReplace_Value("%ORGAIDCHECK%", ORGAID_CHECK)
        setReplace_Value("%CheckOrgaIDStr%", sCheckOrgaIDStr)

        ' The Fennevan inputs stay inside an HTML comment unless FennevanPTM is ON. Their value
        ' placeholders are replaced only in that case.
        Dim sFENNEVAN_S As String = "<!--"
        Dim sFENNEVAN_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanPTM).Equals("ON") Then
            sFENNEVAN_S = ""
            sFENNEVAN_E = ""
            setReplace_Value("%HINMEICODEVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.sHinmeiCode)))
            Dim asColor() As String = {"", ""}  '0=BLACK 1=FULL    
            clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.lColor)), asColor)
            ' asColor(0) feeds %colorvalue_4% and asColor(1) feeds %colorvalue_1%, while the
            ' insert default for lColor is "4".
            setReplace_Value("%colorvalue_4%", asColor(0))
            setReplace_Value("%colorvalue_1%", asColor(1))
            Dim asLanguage() As String = {"", ""}  '0=JPN(漢字) 1=ENG(英字)
            clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.lLanguage)), asLanguage)
            setReplace_Value("%languagevalue_0%", asLanguage(0))
            setReplace_Value("%languagevalue_1%", asLanguage(1))
        End If
        setReplace_Value("%FENNEVAN_S%", sFENNEVAN_S)
        setReplace_Value("%FENNEVAN_E%", sFENNEVAN_E)
    End Sub
#End Region

    ''' <summary>
    ''' Shows the disabled-column and required-column selectors, each under its own flag. When
    ''' either is on, the side radios are wired to ShowGenkoColumn so the client shows the list for
    ''' the chosen side. Reads dc_EditPTM, so it runs after setValue.
    ''' </summary>
    Protected Sub set_DisabledGenkoColumn_RequiredGenkoColumn()
        Dim bDisabledGenkoColumn As Boolean = False
        Dim bRequiredGenkoColumn As Boolean = False

        '入力不可項目指定
        Dim sDisabledGenkoColumn_S As String = "<!--"
        Dim sDisabledGenkoColumn_E As String = "-->"
        ' The "//" prefix comments out a JavaScript line in the template, and an empty string
        ' activates it.
        Dim sDisabledGenkoColumn_SideChange As String = "//"
        If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Then
            bDisabledGenkoColumn = True     '入力不可項目指定機能使用中
            sDisabledGenkoColumn_S = ""
            sDisabledGenkoColumn_E = ""
            sDisabledGenkoColumn_SideChange = ""
        End If
        setReplace_Value("%DisabledGenkoColumn_S%", sDisabledGenkoColumn_S)
        setReplace_Value("%DisabledGenkoColumn_E%", sDisabledGenkoColumn_E)
        setReplace_Value("%DisabledGenkoColumn_SideChange%", sDisabledGenkoColumn_SideChange)

        '入力必須項目指定
        Dim sRequiredGenkoColumn_S As String = "<!--"
        Dim sRequiredGenkoColumn_E As String = "-->"
        Dim sRequiredGenkoColumn_SideChange As String = "//"
        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
            bRequiredGenkoColumn = True     '入力必須項目指定機能使用中
            sRequiredGenkoColumn_S = ""
            sRequiredGenkoColumn_E = ""
            sRequiredGenkoColumn_SideChange = ""
        End If
        setReplace_Value("%RequiredGenkoColumn_S%", sRequiredGenkoColumn_S)
        setReplace_Value("%RequiredGenkoColumn_E%", sRequiredGenkoColumn_E)
        setReplace_Value("%RequiredGenkoColumn_SideChange%", sRequiredGenkoColumn_SideChange)

        'おもて／うら入力項目切り替え
        Dim sOnClickSide0 As String = ""            'おもて切り替え
        Dim sOnClickSide1 As String = ""            'うら切り替え
        Dim sOnLoadProcSideChange As String = ""    '画面ロード時処理
        If bDisabledGenkoColumn Or bRequiredGenkoColumn Then
            '入力不可指定・入力必須指定機能使用中、初期表示名称
            Dim bOmote As Boolean = True 'True:おもて,False:うら
            ' bOmote is True only when iSide is exactly "0"; any other string, including "1" or
            ' empty, means ura. Example: iSide "1" gives bOmote False and the onload script
            ' ShowGenkoColumn(1);.
            If dc_EditPTM.Item(PTM.iSide) = "0" Then
            Else
                bOmote = False
            End If
            sOnClickSide0 = "onClick='javascript:ShowGenkoColumn(0);'"
            sOnClickSide1 = "onClick='javascript:ShowGenkoColumn(1);'"
            If dc_EditPTM.Item(PTM.iSide) = "0" Then
                sOnLoadProcSideChange = "ShowGenkoColumn(0);"
            Else
                sOnLoadProcSideChange = "ShowGenkoColumn(1);"
            End If

            '入力不可項目指定機能使用中
            If bDisabledGenkoColumn Then
                ' Type 0 is the disabled-column list and type 1 the required-column list.
                ' set_GenkoColumn uses this number as lType when it looks up saved selections.
                set_GenkoColumn(0, bOmote, "%DisabledGenkoColumn_List_Option_Omote%", "%DisabledGenkoColumn_List_Option_Ura%")
            End If

            '入力必須項目指定機能使用中
            If bRequiredGenkoColumn Then
                set_GenkoColumn(1, bOmote, "%RequiredGenkoColumn_List_Option_Omote%", "%RequiredGenkoColumn_List_Option_Ura%")
            End If
        End If
        setReplace_Value("%onclick_side0%", sOnClickSide0)
        setReplace_Value("%onclick_side1%", sOnClickSide1)
        setReplace_Value("%onloadproc_sidechange%", sOnLoadProcSideChange)
    End Sub

    ''' <summary>
    ''' Builds the omote and ura option lists for one selector type. Insert mode has no saved
    ''' selections, so the list stays empty; update mode loads the columns saved for this
    ''' organisation, pattern ID and type.
    ''' </summary>
    Protected Sub set_GenkoColumn(ByVal iType As Integer, ByVal bOmote As Boolean, ByVal sListOmote As String, ByVal sListUra As String)
        Dim lstColumn As New List(Of String)
        If isMode_I Then
            '登録モードは引数リストは空
        Else
            '表示中のパターンで登録されている項目名を取得
            Dim tb As New clsDataTable(tblPTMEnableGenkoColumn.tablename, DBConnection)

            Dim dc As New Dictionary(Of String, String)
            dc.Add(tblPTMEnableGenkoColumn.sOrgaID, dc_loginOGM.Item(OGM.sOrgaID))
            ' The pattern ID comes from the request rather than from dc_EditPTM, and the
            ' organisation comes from the login OGM.
            dc.Add(tblPTMEnableGenkoColumn.lID, Me.Item(PTM.lID))
            dc.Add(tblPTMEnableGenkoColumn.lType, CStr(iType))

            tb.DBSelect(tb.createWhere(dc, False, True, True, False), "", "", Nothing, 0, True)

            For Each r As DataRow In tb.TableValue.Rows
                lstColumn.Add(CStr(r.Item(tblPTMEnableGenkoColumn.sColumn)))
            Next
        End If

        ' Both dictionaries come from the login organisation, side 0 for omote and side 1 for ura.
        ' Their keys become option values and their values the visible text.
        Dim dcFGFviewOmote As Dictionary(Of String, String) = clsWebCommon.getFGFviewDictionary(dc_loginOGM.Item("sOrgaID"), 0, DBConnection)
        Dim dcFGFviewUra As Dictionary(Of String, String) = clsWebCommon.getFGFviewDictionary(dc_loginOGM.Item("sOrgaID"), 1, DBConnection)

        'pid,外字はすり替えを不可する項目のため除外
        If dcFGFviewOmote.ContainsKey("lPatternID") Then dcFGFviewOmote.Remove("lPatternID")
        If dcFGFviewOmote.ContainsKey("sGaiji") Then dcFGFviewOmote.Remove("sGaiji")
        If dcFGFviewUra.ContainsKey("lPatternID") Then dcFGFviewUra.Remove("lPatternID")
        If dcFGFviewUra.ContainsKey("sGaiji") Then dcFGFviewUra.Remove("sGaiji")

        ' Only the list for the current side gets preselection, and the other side is rendered
        ' with nothing selected. Example: bOmote False leaves the omote list unselected and marks
        ' saved columns in the ura list.
        setReplace_Value(sListOmote, set_option(dcFGFviewOmote, lstColumn, IIf(bOmote, True, False)))   'おもて一覧
        setReplace_Value(sListUra, set_option(dcFGFviewUra, lstColumn, IIf(Not bOmote, True, False)))   'うら一覧
    End Sub

#Region "入力不可項目指定、入力必須項目指定"
    ''' <summary>
    ''' Builds one option per dictionary entry in enumeration order. With bCheck True, an entry
    ''' whose key is in lstColumn (exact, case-sensitive match) gets selected; an empty dictionary
    ''' yields an empty string.
    ''' </summary>
    Protected Function set_option(ByRef dc_FGFview As Dictionary(Of String, String), ByRef lstColumn As List(Of String), ByVal bCheck As Boolean) As String
        Dim sResult As String = ""
        For Each col As String In dc_FGFview.Keys
            Dim sselect As String = ""
            If bCheck = True Then
                '各フィールド項目名が件数有り＝選択状態の情報がある場合、選択状態にする
                If lstColumn.Contains(col) Then
                    sselect = "selected"
                End If
            End If

            sResult &= "<option value=""" & col & """ " & sselect & ">" & dc_FGFview(col) & "</option>" & vbNewLine
        Next

        Return sResult
    End Function
#End Region

    ''' <summary>
    ''' When PatternMDRT is ON, shows one of three pattern-category blocks chosen by the login
    ''' OGM.iGaikinFlg. When W500 is ON, it also shows the W500 block and its JavaScript check.
    ''' Otherwise each block stays inside HTML comments.
    ''' </summary>
    Protected Sub set_DratatiaFlg()

        '▼外勤オプション　START
        Dim sOptionGaiken_S As String = "<!--"
        Dim sOptionGaiken_E As String = "-->"
        Dim sOptionMDRT_S As String = "<!--"
        Dim sOptionMDRT_E As String = "-->"
        Dim sOptionOther_S As String = "<!--"
        Dim sOptionOther_E As String = "-->"

        'パターン区分(MDRT）
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then
            Select Case _dc_loginOGM(OGM.iGaikinFlg)
                Case "1"        '外勤

                    sOptionGaiken_S = ""
                    sOptionGaiken_E = ""
                    Dim iDevivalue As Integer = Integer.Parse(dc_EditPTM.Item(PTM.lPatternMDRT))
                    ' This branch offers only choices 2 to 4, so a stored 0 is shown as 2.
                    ' Example: lPatternMDRT "0" parses to 0 and becomes 2, and slot 2 of the array
                    ' feeds %patternmdrtvalue_2%.
                    If iDevivalue = 0 Then
                        iDevivalue = 2
                    End If
                    '外勤用を表示
                    Dim asPatternMDRT() As String = {"", "", "", "", ""}
                    clsWebCommon.set_checked(iDevivalue, asPatternMDRT)
                    setReplace_Value("%patternmdrtvalue_2%", asPatternMDRT(2))
                    setReplace_Value("%patternmdrtvalue_3%", asPatternMDRT(3))
                    setReplace_Value("%patternmdrtvalue_4%", asPatternMDRT(4))
                Case "2"        'MDRT

                    sOptionMDRT_S = ""
                    sOptionMDRT_E = ""

                    Dim iDevivalue As Integer = Integer.Parse(dc_EditPTM.Item(PTM.lPatternMDRT))

                    ' This branch has only slots 0 and 1, so its radios cover the values 0 and 1.
                    Dim asPatternMDRT() As String = {"", ""}
                    clsWebCommon.set_checked(iDevivalue, asPatternMDRT)
                    setReplace_Value("%patternmdrtvalue_0%", asPatternMDRT(0))
                    setReplace_Value("%patternmdrtvalue_1%", asPatternMDRT(1))
                ' Any other flag, including empty, opens the OTHER block without filling any radio
                ' placeholder.
                Case Else                                    'そのた
                    sOptionOther_S = ""
                    sOptionOther_E = ""
            End Select
        End If

        setReplace_Value("%PatternType_Gaikin_S%", sOptionGaiken_S)
        setReplace_Value("%PatternType_Gaikin_E%", sOptionGaiken_E)
        setReplace_Value("%PatternType_MDRT_S%", sOptionMDRT_S)
        setReplace_Value("%PatternType_MDRT_E%", sOptionMDRT_E)
        setReplace_Value("%PatternType_OTHER_S%", sOptionOther_S)
        setReplace_Value("%PatternType_OTHER_E%", sOptionOther_E)
        '▲外勤オプション　END

        'W500
        Dim sW500_S As String = "<!--"
        Dim sW500_E As String = "-->"
        Dim sShikakuMaxCheck As String = "//"
        If clsSettingXML._dcXMLValue(ConfigKeys.W500).Equals("ON") Then
            sW500_S = ""
            sW500_E = ""
            ' Clearing the "//" turns on the template's client check for the W500 maximum.
            sShikakuMaxCheck = ""

            ' lW500 must parse as an integer, while lW500ShikakuMax is only encoded and displayed,
            ' so it may be any string.
            Dim iDevivalue As Integer = Integer.Parse(dc_EditPTM.Item(PTM.lW500))

            Dim asPatternW500() As String = {"", ""}
            clsWebCommon.set_checked(iDevivalue, asPatternW500)
            setReplace_Value("%w500value_0%", asPatternW500(0))
            setReplace_Value("%w500value_1%", asPatternW500(1))

            setReplace_Value("%W500SHIKAKUMAXVALUE%", HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.lW500ShikakuMax)))
        End If
        setReplace_Value("%W500_S%", sW500_S)
        setReplace_Value("%W500_E%", sW500_E)

        setReplace_Value("%check_W500ShikakuMax%", sShikakuMaxCheck)
    End Sub

    Protected Sub set_PtnBunrui()
        'パターン分類
        Dim sPtnBunrui_S As String = "<!--"
        Dim sPtnBunrui_E As String = "-->"
        Dim sCheckPtnBunrui As String = "//"
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternBunrui).Equals("ON") Then
            ' Both the PatternBunrui setting and OGM.lPtnBunrui "1" are needed. Otherwise the
            ' block and its check stay off, and %PTNBUNRUIVALUE% is not replaced here.
            If _dc_loginOGM(OGM.lPtnBunrui).Equals("1") Then
                'OGM.lPtnBunruiが1ならパターン分類をON
                sPtnBunrui_S = ""
                sPtnBunrui_E = ""
                sCheckPtnBunrui = ""
                ' The indexer needs the key to exist; insert mode adds it under the same
                ' PatternBunrui flag.
                setReplace_Value("%PTNBUNRUIVALUE%", HttpUtility.HtmlEncode(dc_EditPTM(PTM.sPtnBunrui)))
            End If
        End If
        setReplace_Value("%check_PtnBunrui%", sCheckPtnBunrui)
        setReplace_Value("%PatternBunrui_S%", sPtnBunrui_S)
        setReplace_Value("%PatternBunrui_E%", sPtnBunrui_E)
    End Sub

    ''' <summary>
    ''' When Option_QRCode is "1", renders three QR rows (before, middle, after). Each row has a
    ''' type list, a column list, a colour and a memo taken from dc_EditPTM, plus script that
    ''' disables the column list for certain types.
    ''' </summary>
    Protected Sub set_QRCode()
        Dim sCheckQRcode As String = ""
        Dim sQRCode_S As String = "<!--"
        Dim sQRCode_E As String = "-->"
        'QRcode1項目　種類を選択
        Dim aQRcode1 As String() = {"-------", "連絡先", "URL", "メモ", "LINE", "vCard"}
        Dim aQRcode1Disp As String() = {"", "連絡先", "URL", "メモ", "LINE", "vCard"}

        'QRcode2,QRcode3項目　種類を選択
        Dim aQRcode2 As String() = {"-------", "社員番号", "会社名", "組織名", "部署名１", "部署名２", "部署名３", "役職名１", "役職名２", "資格名１", "資格名２", "Email1", "Email2", "Email3", "URL", "携帯番号１", "携帯番号２", "携帯番号３", "自由定義１", "自由定義２", "自由定義３", "自由定義４", "自由定義５", "自由定義６", "自由定義７", "自由定義８", "自由定義９", "自由定義１０"}
        ' aQRcode2 labels pair by index with the column names in aQRcode2Disp, which become the
        ' option values. For example, index 11 shows Email1 and posts sEmail.
        Dim aQRcode2Disp As String() = {"", "sSyainNo", "sKaisyaNm", "sSosikiNm", "sBusyoNm1", "sBusyoNm2", "sBusyoNm3", "sYakuNm1", "sYakuNm2", "sSikakuNm1", "sSikakuNm2", "sEmail", "sEmail2", "sEmail3", "sURL", "sKeitai", "sKeitai2", "sKeitai3", "sFree1", "sFree2", "sFree3", "sFree4", "sFree5", "sFree6", "sFree7", "sFree8", "sFree9", "sFree10"}

        'その他項目の編集
        'QRコード1行目　前段要素
        Dim QRCODE1_TYPE_LINE_mae_Selected As String = ""
        Dim QRCODE1_TYPE_COLUMN_mae_Selected As String = ""
        Dim QRCODE1_COLOR_mae_Selected As String = ""
        Dim QRCODE1_TEXT_mae_Selected As String = ""

        'QRコード1行目　中段要素
        Dim QRCODE1_TYPE_LINE_naka_Selected As String = ""
        Dim QRCODE1_TYPE_COLUMN_naka_Selected As String = ""
        Dim QRCODE1_COLOR_naka_Selected As String = ""
        Dim QRCODE1_TEXT_naka_Selected As String = ""

        'QRコード1行目　後段要素
        Dim QRCODE1_TYPE_LINE_ato_Selected As String = ""
        Dim QRCODE1_TYPE_COLUMN_ato_Selected As String = ""
        Dim QRCODE1_COLOR_ato_Selected As String = ""
        Dim QRCODE1_TEXT_ato_Selected As String = ""

        'QR対応
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode)=" & clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode), Nothing)
        If clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode).Equals("1") Then
            'QR対応ONならQRコード欄を解放
            sQRCode_S = ""
            sQRCode_E = ""

            Dim d As Long = 0

            'QRコード欄の取得
            For d = 0 To aQRcode1.Length - 1
                ' Selection compares the label, not the value, with sQR1. Slot 0's label is
                ' "-------" while its value is empty, so a stored empty sQR1 selects no option.
                QRCODE1_TYPE_LINE_mae_Selected &= "<option value=""" & aQRcode1Disp(d) & """ " & IIf(aQRcode1(d) = dc_EditPTM.Item(PTM.sQR1), "selected", "") & ">" & aQRcode1(d) & "</option>" & vbNewLine
            Next

            '選択要素の取得
            For d = 0 To aQRcode2.Length - 1
                ' Here the value is compared with sQRColumn1, so an empty stored column selects
                ' the "-------" slot, whose value is also empty.
                QRCODE1_TYPE_COLUMN_mae_Selected &= "<option value=""" & aQRcode2Disp(d) & """ " & IIf(aQRcode2Disp(d) = dc_EditPTM.Item(PTM.sQRColumn1), "selected", "") & ">" & aQRcode2(d) & "</option>" & vbNewLine
            Next

            '連絡先選択以外の場合は選択項目を無効化
            If dc_EditPTM.Item(PTM.sQR1) = "連絡先" Or dc_EditPTM.Item(PTM.sQR1) = "vCard" Then
                sCheckQRcode &= "document.frm.sQRColumn1.disabled=true;" & vbNewLine
            End If

            '色
            Dim iR As Integer = 0
            Dim iG As Integer = 0
            Dim iB As Integer = 0

            Dim sR As String = ""
            Dim sG As String = ""
            Dim sB As String = ""

            ' LngColorToRGB splits the stored colour into red, green and blue, and each part is
            ' written as two hex digits because Hex drops leading zeros. Example: 5, 200 and 16
            ' give "5", "C8" and "10", padded to "#05C810".
            clsQRCode.LngColorToRGB(dc_EditPTM.Item(PTM.sQRColor1).ToString, iR, iG, iB)
            sR = If(Hex(iR).ToString.Length = 1, "0" & Hex(iR), Hex(iR))
            sG = If(Hex(iG).ToString.Length = 1, "0" & Hex(iG), Hex(iG))
            sB = If(Hex(iB).ToString.Length = 1, "0" & Hex(iB), Hex(iB))
            QRCODE1_COLOR_mae_Selected = "#" & sR & sG & sB

            'メモ
            QRCODE1_TEXT_mae_Selected = HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.sQRMemo1).ToString)

            'QRコード1行目　中段要素

            'QRコード欄の取得
            For d = 0 To aQRcode1.Length - 1
                ' The middle and after rows repeat the same steps with the suffix-2 and suffix-3
                ' keys. iR, iG and iB are reused from the first row and passed again to
                ' LngColorToRGB.
                QRCODE1_TYPE_LINE_naka_Selected &= "<option value=""" & aQRcode1Disp(d) & """ " & IIf(aQRcode1(d) = dc_EditPTM.Item(PTM.sQR2), "selected", "") & ">" & aQRcode1(d) & "</option>" & vbNewLine
            Next

            '選択要素の取得
            For d = 0 To aQRcode2.Length - 1
                QRCODE1_TYPE_COLUMN_naka_Selected &= "<option value=""" & aQRcode2Disp(d) & """ " & IIf(aQRcode2Disp(d) = dc_EditPTM.Item(PTM.sQRColumn2), "selected", "") & ">" & aQRcode2(d) & "</option>" & vbNewLine
            Next

            '連絡先選択以外の場合は選択項目を無効化
            If dc_EditPTM.Item(PTM.sQR2) = "連絡先" Or dc_EditPTM.Item(PTM.sQR2) = "vCard" Then
                sCheckQRcode &= "document.frm.sQRColumn2.disabled=true;" & vbNewLine
            End If

            '色
            clsQRCode.LngColorToRGB(dc_EditPTM.Item(PTM.sQRColor2).ToString, iR, iG, iB)
            sR = If(Hex(iR).ToString.Length = 1, "0" & Hex(iR), Hex(iR))
            sG = If(Hex(iG).ToString.Length = 1, "0" & Hex(iG), Hex(iG))
            sB = If(Hex(iB).ToString.Length = 1, "0" & Hex(iB), Hex(iB))
            QRCODE1_COLOR_naka_Selected = "#" & sR & sG & sB

            'メモ
            QRCODE1_TEXT_naka_Selected = HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.sQRMemo2).ToString)

            'QRコード1行目　後段要素

            'QRコード欄の取得
            For d = 0 To aQRcode1.Length - 1
                QRCODE1_TYPE_LINE_ato_Selected &= "<option value=""" & aQRcode1Disp(d) & """ " & IIf(aQRcode1(d) = dc_EditPTM.Item(PTM.sQR3), "selected", "") & ">" & aQRcode1(d) & "</option>" & vbNewLine
            Next

            '選択要素の取得
            For d = 0 To aQRcode2.Length - 1
                QRCODE1_TYPE_COLUMN_ato_Selected &= "<option value=""" & aQRcode2Disp(d) & """ " & IIf(aQRcode2Disp(d) = dc_EditPTM.Item(PTM.sQRColumn3), "selected", "") & ">" & aQRcode2(d) & "</option>" & vbNewLine

            Next

            '連絡先選択以外の場合は選択項目を無効化
            If dc_EditPTM.Item(PTM.sQR3) = "連絡先" Or dc_EditPTM.Item(PTM.sQR3) = "vCard" Then
                sCheckQRcode &= "document.frm.sQRColumn3.disabled=true;" & vbNewLine
            End If

            '色
            clsQRCode.LngColorToRGB(dc_EditPTM.Item(PTM.sQRColor3).ToString, iR, iG, iB)
            sR = If(Hex(iR).ToString.Length = 1, "0" & Hex(iR), Hex(iR))
            sG = If(Hex(iG).ToString.Length = 1, "0" & Hex(iG), Hex(iG))
            sB = If(Hex(iB).ToString.Length = 1, "0" & Hex(iB), Hex(iB))
            QRCODE1_COLOR_ato_Selected = "#" & sR & sG & sB

            'メモ
            QRCODE1_TEXT_ato_Selected = HttpUtility.HtmlEncode(dc_EditPTM.Item(PTM.sQRMemo3).ToString)

        End If

        ' The token includes the leading "//", so the whole commented line in the template is
        ' replaced by the disable script, or by nothing when no row needs it.
        setReplace_Value("//%QRCODE_LOAD%", sCheckQRcode)
        setReplace_Value("%QRCode_S%", sQRCode_S)
        setReplace_Value("%QRCode_E%", sQRCode_E)
        ' With the setting off, every list, colour and memo is empty and the QR block stays inside
        ' HTML comments.
        setReplace_Value("%QRCODE1_LiSTTYPE%", QRCODE1_TYPE_LINE_mae_Selected)             'QRコード1行目　前段要素
        setReplace_Value("%QRCODE1_LISTCOLUMN%", QRCODE1_TYPE_COLUMN_mae_Selected)         'QRコード1行目　前段選択コラム
        setReplace_Value("%QRCODE1_COLOR%", QRCODE1_COLOR_mae_Selected)                    'QRコード1行目　前段色
        setReplace_Value("%QRCODE1_TEXT%", QRCODE1_TEXT_mae_Selected)                      'QRコード1行目　前段文字
        setReplace_Value("%QRCODE2_LiSTTYPE%", QRCODE1_TYPE_LINE_naka_Selected)            'QRコード1行目　中段要素
        setReplace_Value("%QRCODE2_LISTCOLUMN%", QRCODE1_TYPE_COLUMN_naka_Selected)        'QRコード1行目　中段選択コラム
        setReplace_Value("%QRCODE2_COLOR%", QRCODE1_COLOR_naka_Selected)                   'QRコード1行目　中段色
        setReplace_Value("%QRCODE2_TEXT%", QRCODE1_TEXT_naka_Selected)                     'QRコード1行目　中段文字
        setReplace_Value("%QRCODE3_LiSTTYPE%", QRCODE1_TYPE_LINE_ato_Selected)             'QRコード1行目　後段要素
        setReplace_Value("%QRCODE3_LISTCOLUMN%", QRCODE1_TYPE_COLUMN_ato_Selected)         'QRコード1行目　後段選択コラム
        setReplace_Value("%QRCODE3_COLOR%", QRCODE1_COLOR_ato_Selected)                    'QRコード1行目　後段色
        setReplace_Value("%QRCODE3_TEXT%", QRCODE1_TEXT_ato_Selected)                      'QRコード1行目　後段文字

    End Sub

    ''' <summary>
    ''' When PatternMaster_SentakuSearch is "1", adds a search checkbox after each of the four
    ''' choice fields; otherwise the four tokens become empty.
    ''' </summary>
    Protected Sub set_SentakuSearch()
        'Pattern選択検索
        Dim sSentakuSearch1 As String = ""
        Dim sSentakuSearch2 As String = ""
        Dim sSentakuSearch3 As String = ""
        Dim sSentakuSearch4 As String = ""
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.PatternMaster_SentakuSearch)=" & clsSettingXML._dcXMLValue(ConfigKeys.PatternMaster_SentakuSearch), Nothing)
        If clsSettingXML._dcXMLValue(ConfigKeys.PatternMaster_SentakuSearch).Equals("1") Then
            ' Replacing %NO% first turns %SentakuSearch%NO%Value% into, for example,
            ' %SentakuSearch1Value% and sets the id to chkSentaku1Search. The next step replaces
            ' that token with checked or nothing, and %PTM_str_SentakuSearch% is left in as a
            ' token.
            sSentakuSearch1 = "<label class=""label-check"" for=""chkSentaku%NO%Search""><input type=""checkbox"" name=""iSentaku%NO%Search"" id=""chkSentaku%NO%Search"" %SentakuSearch%NO%Value%>%PTM_str_SentakuSearch% </label>".Replace("%NO%", "1")
            sSentakuSearch2 = "<label class=""label-check"" for=""chkSentaku%NO%Search""><input type=""checkbox"" name=""iSentaku%NO%Search"" id=""chkSentaku%NO%Search"" %SentakuSearch%NO%Value%>%PTM_str_SentakuSearch% </label>".Replace("%NO%", "2")
            sSentakuSearch3 = "<label class=""label-check"" for=""chkSentaku%NO%Search""><input type=""checkbox"" name=""iSentaku%NO%Search"" id=""chkSentaku%NO%Search"" %SentakuSearch%NO%Value%>%PTM_str_SentakuSearch% </label>".Replace("%NO%", "3")
            sSentakuSearch4 = "<label class=""label-check"" for=""chkSentaku%NO%Search""><input type=""checkbox"" name=""iSentaku%NO%Search"" id=""chkSentaku%NO%Search"" %SentakuSearch%NO%Value%>%PTM_str_SentakuSearch% </label>".Replace("%NO%", "4")
            ' A stored value equal to 1 renders checked, and the insert default "0" leaves the box
            ' unchecked.
            sSentakuSearch1 = sSentakuSearch1.Replace("%SentakuSearch1Value%", IIf(dc_EditPTM.Item(PTM.iSentaku1Search) = 1, "checked", ""))
            sSentakuSearch2 = sSentakuSearch2.Replace("%SentakuSearch2Value%", IIf(dc_EditPTM.Item(PTM.iSentaku2Search) = 1, "checked", ""))
            sSentakuSearch3 = sSentakuSearch3.Replace("%SentakuSearch3Value%", IIf(dc_EditPTM.Item(PTM.iSentaku3Search) = 1, "checked", ""))
            sSentakuSearch4 = sSentakuSearch4.Replace("%SentakuSearch4Value%", IIf(dc_EditPTM.Item(PTM.iSentaku4Search) = 1, "checked", ""))
        End If
        setReplace_Value("%SentakuSearch1%", sSentakuSearch1)
        setReplace_Value("%SentakuSearch2%", sSentakuSearch2)
        setReplace_Value("%SentakuSearch3%", sSentakuSearch3)
        setReplace_Value("%SentakuSearch4%", sSentakuSearch4)
    End Sub

    ''' <summary>
    ''' The 特例 radio values stay empty and the block stays commented out unless
    ''' BELNEZA_TokureiShinsei is "1".
    ''' </summary>
    Protected Sub set_Tokurei()
        '特例カードDB取込有無
        Dim sSS As String = "<!--"
        Dim sSE As String = "-->"
        Dim sACW As String = ""
        Dim sCTE As String = ""
        Dim aTokureiShinsei() As String = {"", ""}
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei)=" & clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei), Nothing)
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            sSS = ""
            sSE = ""
            ' iTokureiShinsei must parse as an integer; insert mode adds it as "0" under the same
            ' flag.
            clsWebCommon.set_checked(Integer.Parse(dc_EditPTM.Item(PTM.iTokureiShinsei)), aTokureiShinsei)
        End If
        ' These placeholders are replaced whether or not the setting is on.
        setReplace_Value("%tokureivalue_0%", aTokureiShinsei(0))
        setReplace_Value("%tokureivalue_1%", aTokureiShinsei(1))
        setReplace_Value("%TokureiShinsei_S%", sSS)
        setReplace_Value("%TokureiShinsei_E%", sSE)

    End Sub
End Class
