''' <summary>
''' Builds the search form from the template by registering placeholder-to-text pairs through
''' setReplace_Value. Mobile clients get mobileError. Otherwise mainProc checks the login's
''' iCompetence value, then runs a fixed sequence of setters. Value_Set must run first, because it
''' HTML-encodes the values read through the page indexer into the *VALUE fields, and later setters
''' paste those fields into generated markup or use them to preselect options. Optional sections are
''' hidden by replacing paired start/end placeholders with "&lt;!--" and "--&gt;", so the template
''' wraps them in an HTML comment.
''' </summary>
Public Class ADM_Search : Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Filled by Length_Set from settings and written to the template as maxlength limits.
    ''' </summary>
    Protected SYAINNO_LENGTH As Integer
    Protected NAME_MAXLEN As Integer
    Protected EMAIL_LENGTH As Integer

    ''' <summary>
    ''' KANRIID_CHECK holds a script fragment and COMPETENCE holds option markup; both are rebuilt
    ''' on every request by their setters.
    ''' </summary>
    Protected KANRIID_CHECK As String = String.Empty
    Protected COMPETENCE As String = String.Empty        '権限
    Protected KANRIID As String = String.Empty        '管理ID

    ''' <summary>
    ''' These fields are filled with HTML-encoded text by Value_Set and pasted into value
    ''' attributes, so any setter that reads them must run after Value_Set.
    ''' </summary>
    Protected SYAINNOVALUE As String = String.Empty
    Protected NAMESEIVALUE As String = String.Empty
    Protected NAMEMEIVALUE As String = String.Empty
    Protected EMAILVALUE As String = String.Empty
    Protected BUSHOVALUE As String = String.Empty
    Protected COMPETENCEVALUE As String = String.Empty
    Protected KANRIIDVALUE As String = String.Empty
    Protected HIKANRIIDVALUE As String = String.Empty
    Protected IRECVAPLYMAILVALUE As String = String.Empty
    ''' <summary>
    ''' One slot per radio option, filled by set_iRecvAplyMail with "" or "CHECKED".
    ''' </summary>
    Protected SELECT_IRECVAPLYMAILVALUE As New List(Of String)
    Protected CONTACTVALUE As String = String.Empty
    Protected WINDOWSIDVALUE As String = String.Empty
    Protected COMPANYIDVALUE As String = String.Empty
    Protected QRCODE_VALUE As String = String.Empty


    ''' <summary>
    ''' インデクサ(SELECT_IRECVAPLYMAILVALUE用)非共有
    ''' </summary>
    Public ReadOnly Property _SELECT_IRECVAPLYMAILVALUE(ByVal Num As Integer) As String
        Get
            ' Any index at or past Count yields "". Before set_iRecvAplyMail has filled the list,
            ' Count is 0, so every non-negative Num returns "".
            If SELECT_IRECVAPLYMAILVALUE.Count > Num Then
                Return SELECT_IRECVAPLYMAILVALUE(Num)
            Else
                Return ""

            End If

        End Get
    End Property

    Overrides Sub mainProc()

        HTMLFileName = "ADM_Search.html"

        '携帯からの操作は無効
        If isMobile Then
            mobileError()
        Else

            '2020.02.11 権限チェック：ADM成り済み対策（代理処理）-Start
            Dim bErr As Boolean = False
            ' Integer.Parse throws on a non-numeric value. Value 0 is always rejected. Value 1
            ' needs ShoninCheck_ADM "1" or "2". Values 2 and 5 need iSyainFlg "1". Value 4 needs
            ' the setting "ON" plus ShoninCheck_ADM "1" or "2". Value 3 and any unlisted value
            ' leave bErr False.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0 ' システム管理者
                    bErr = True
                Case 1  ' 代理処理非承認者
                    If (Not (dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2"))) Then
                        bErr = True
                    End If
                Case 2, 5 '管理者
                    If (Not (dc_loginOGM(OGM.iSyainFlg).Equals("1"))) Then
                        bErr = True
                    End If
                Case 4 ' 代理処理実施者
                    ' When the setting is anything other than exactly "ON", value 4 is rejected
                    ' regardless of the approval flag.
                    If (clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON")) Then
                        If (Not (dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2"))) Then
                            bErr = True
                        End If
                    Else
                        bErr = True
                    End If
            End Select
            ' bErr only decides whether notCompetenceError is called.
            If bErr = True Then
                notCompetenceError()
            End If
            '2020.02.11 権限チェック：ADM成り済み対策（代理処理）-End

            '----- Add 2016/11/14 IoTクラウドチャレンジ開発
            Value_Set()

            '入力最大長設定処理
            Length_Set()

            ' This and the following setters read fields filled by Value_Set, so that call has to
            ' stay ahead of them.
            KanriID_Set()

            set_isImEx()

            ' setCOMPETENCE relies on COMPETENCEVALUE, set in Value_Set, to mark the selected
            ' option.
            setCOMPETENCE()

            Contact_Set()

            WindowsID_Set()

            OrgaID_Set()

            QRCode_Set()

            Dim bginDef As String = ""
            Dim endDef As String = ""
            ' When the setting is exactly "ON", the mail-receive section is always hidden.
            ' Otherwise gf_FlagCheck, given the same setting text and the login's organisation ID,
            ' decides.
            If clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv).Equals("ON") Then
                bginDef = "<!--"
                endDef = "-->"
            Else
                '機能制限フラグチェック
                If clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv), dc_loginOGM(OGM.sOrgaID)) Then
                    bginDef = "<!--"
                    endDef = "-->"
                End If
            End If

            ' Both placeholders are always replaced, with either comment markers or "", so they
            ' never reach the output literally.
            setReplace_Value("%RecvAplyMail_S%", bginDef)
            setReplace_Value("%RecvAplyMail_E%", endDef)

            '2020/09/16 介護BizCard-XXX 開始
            ExpImport_set()
            '2020/09/16 介護BizCard-XXX 終了

            Focus_OnloadSet()

        End If

    End Sub

    Private Sub Value_Set()

        ' HtmlEncode turns quotes and angle brackets into entities, so a value such as a"b becomes
        ' a&quot;b and cannot close the value="..." attribute it is pasted into.
        SYAINNOVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sSyainNo))
        NAMESEIVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sNameSei))
        NAMEMEIVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sNameMei))
        COMPETENCEVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.iCompetence))
        EMAILVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sEMail))
        BUSHOVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sBusho))
        KANRIIDVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sKanriID))
        HIKANRIIDVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sHiKanriID))
        IRECVAPLYMAILVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.iRecvAplyMail))
        CONTACTVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sContact))
        WINDOWSIDVALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sWindowsID))
        '[検索]押下で全データへの権限を持とうとする場合に、会社IDに入力した値を再描画してから検索を実行します
        COMPANYIDVALUE = System.Web.HttpUtility.HtmlEncode(Me("SearchOrgaID"))
        'QRコード
        QRCODE_VALUE = System.Web.HttpUtility.HtmlEncode(Me(ADM.sQRCode))

        ' CONTACTVALUE, WINDOWSIDVALUE and QRCODE_VALUE are not replaced here; their own setters
        ' embed them inside generated input markup.
        setReplace_Value("%SYAINNOVALUE%", SYAINNOVALUE)
        setReplace_Value("%NAMESEIVALUE%", NAMESEIVALUE)
        setReplace_Value("%NAMEMEIVALUE%", NAMEMEIVALUE)
        setReplace_Value("%COMPETENCEVALUE%", COMPETENCEVALUE)
        setReplace_Value("%EMAILVALUE%", EMAILVALUE)
        setReplace_Value("%BUSHOVALUE%", BUSHOVALUE)
        setReplace_Value("%KANRIIDVALUE%", KANRIIDVALUE)
        setReplace_Value("%HIKANRIIDVALUE%", HIKANRIIDVALUE)
        setReplace_Value("%IRECVAPLYMAILVALUE%", IRECVAPLYMAILVALUE)
        setReplace_Value("%COMPANYIDVALUE%", COMPANYIDVALUE)

        ' Must follow the IRECVAPLYMAILVALUE assignment above, since the radio choice is derived
        ' from it.
        set_iRecvAplyMail()

    End Sub


    ''' <summary>
    ''' 入力最大長設定処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub Length_Set()

        '社員No桁数取得
        SYAINNO_LENGTH = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH))
        ' A missing or non-numeric setting makes Integer.Parse throw before this replacement
        ' happens.
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)

        NAME_MAXLEN = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        setReplace_Value("%NAME_MAXLEN%", NAME_MAXLEN)

        '在職中メールアドレス長さ
        EMAIL_LENGTH = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.CHANGE_EMAILSIZE))
        setReplace_Value("%EMAIL_LENGTH%", EMAIL_LENGTH)

    End Sub

    ''' <summary>
    ''' KanriID設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub KanriID_Set()

        ' Both strings are reset before building. Competence 0, 1 and 4 get only two hidden inputs
        ' and an empty KANRIID_CHECK, so no client check is emitted. Other competence values get
        ' visible fields chosen by the setting below.
        KANRIID_CHECK = ""
        KANRIID = ""

        '全てのマスタ情報にアクセス
        If dc_loginADM(ADM.iCompetence).Equals("0") Or dc_loginADM(ADM.iCompetence).Equals("1") Or dc_loginADM(ADM.iCompetence).Equals("4") Then
            '2020/11/05 介護BizCard-516 開始

            '管理ID
            KANRIID &= gTab(6) & "<input class=""text ime_off form-control"" type=""hidden"" maxlength=""16"" size=""12"" name=""sHiKanriID""  > " & vbCrLf

            '管理ID
            KANRIID &= gTab(6) & "<input class=""text ime_off form-control"" type=""hidden"" maxlength=""16"" size=""12"" name=""sKanriID"" >" & vbCrLf

            '2020/11/05 介護BizCard-516 終了
        Else

            ' In "ON" mode a single visible field is shown; it posts as sHiKanriID but carries the
            ' %ADM_str_ManageID% label, and no sKanriID input is rendered at all.
            If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                '管理ID表示名が管理/非管理IDの場合での表示切替
                '管理ID
                KANRIID &= gTab(4) & "<div class=""form-group"">" & vbCrLf
                KANRIID &= gTab(5) & "<label class=""col-md-3 control-label"">%ADM_str_ManageID%</label>" & vbCrLf
                KANRIID &= gTab(5) & "<div class=""col-md-9"">" & vbCrLf
                KANRIID &= gTab(6) & "<input type=""text"" class=""form-control ime_off"" maxlength=""16"" size=""12"" name=""sHiKanriID"" value=""" & HIKANRIIDVALUE & """>" & vbCrLf
                KANRIID &= gTab(5) & "</div>" & vbCrLf
                KANRIID &= gTab(4) & "</div>" & vbCrLf

                ' Each generated check runs only while rtn is still true, so the first failing
                ' check stops later ones. The 16 passed matches the input's maxlength.
                KANRIID_CHECK &= gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= gTab(2) & "rtn = InputStrAlNumChk( document.frm.sHiKanriID, ""%ADM_str_ManageID%"", 16);" & vbCrLf
                KANRIID_CHECK &= gTab(1) & "}" & vbCrLf

            Else
                '非管理ID
                KANRIID &= gTab(4) & "<div class=""form-group"">" & vbCrLf
                KANRIID &= gTab(5) & "<label class=""col-md-3 control-label"">%ADM_str_ManagedID%</label>" & vbCrLf
                KANRIID &= gTab(5) & "<div class=""col-md-9"">" & vbCrLf
                KANRIID &= gTab(6) & "<input type=""text"" class=""form-control ime_off"" maxlength=""16"" size=""12"" name=""sHiKanriID"" value=""" & HIKANRIIDVALUE & """>" & vbCrLf
                KANRIID &= gTab(5) & "</div>" & vbCrLf
                KANRIID &= gTab(4) & "</div>" & vbCrLf
                '管理ID
                KANRIID &= gTab(4) & "<div class=""form-group"">" & vbCrLf
                KANRIID &= gTab(5) & "<label class=""col-md-3 control-label"">%ADM_str_ManageID%</label>" & vbCrLf
                KANRIID &= gTab(5) & "<div class=""col-md-9"">" & vbCrLf
                KANRIID &= gTab(6) & "<input type=""text"" class=""form-control ime_off"" maxlength=""16"" size=""12"" name=""sKanriID"" value=""" & KANRIIDVALUE & """>" & vbCrLf
                KANRIID &= gTab(5) & "</div>" & vbCrLf
                KANRIID &= gTab(4) & "</div>" & vbCrLf

                ' In two-field mode sHiKanriID is checked before sKanriID, in the same order as
                ' the fields appear on the form.
                KANRIID_CHECK &= gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= gTab(2) & "rtn = InputStrAlNumChk( document.frm.sHiKanriID, ""%ADM_str_ManagedID%"", 16);" & vbCrLf
                KANRIID_CHECK &= gTab(1) & "}" & vbCrLf

                KANRIID_CHECK &= gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= gTab(2) & "rtn = InputStrAlNumChk( document.frm.sKanriID, ""%ADM_str_ManageID%"", 16);" & vbCrLf
                KANRIID_CHECK &= gTab(1) & "}" & vbCrLf

            End If

        End If

        ' Always replaced, even when empty, so a role without visible fields gets no leftover
        ' placeholder text.
        setReplace_Value("%KANRIID_CHECK%", KANRIID_CHECK)
        setReplace_Value("%KANRIID%", KANRIID)

    End Sub

    Protected Sub Contact_Set()

        Dim contact As String = ""

        ' The section appears only for the exact value "ON"; any other value replaces %CONTACT%
        ' with "". CONTACTVALUE is already encoded by Value_Set.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_Contact).Equals("ON") Then
            contact &= gTab(4) & "<div class=""form-group"">" & vbCrLf
            contact &= gTab(5) & "<label class=""col-md-3 control-label"">%ADM_str_Contact%</label>" & vbCrLf
            contact &= gTab(5) & "<div class=""col-md-9"">" & vbCrLf
            contact &= gTab(6) & "<input type=""text"" class=""form-control ime_off"" maxlength=""100"" size=""50"" name=""sContact"" value=""" & CONTACTVALUE & """>" & vbCrLf
            contact &= gTab(5) & "</div>" & vbCrLf
            contact &= gTab(4) & "</div>" & vbCrLf
        End If

        setReplace_Value("%CONTACT%", contact)


    End Sub

    Protected Sub WindowsID_Set()

        Dim windowsid As String = ""

        ' Same pattern as Contact_Set: the markup is built only when the setting is exactly "ON",
        ' with a 30-character input limit.
        If clsSettingXML._dcXMLValue(ConfigKeys.WindowsID).Equals("ON") Then
            windowsid &= gTab(4) & "<div class=""form-group"">" & vbCrLf
            windowsid &= gTab(5) & "<label class=""col-md-3 control-label"">%ADM_str_WindowsID%</label>" & vbCrLf
            windowsid &= gTab(5) & "<div class=""col-md-9"">" & vbCrLf
            windowsid &= gTab(6) & "<input type=""text"" class=""form-control ime_off"" maxlength=""30"" size=""50"" name=""sWindowsID"" value=""" & WINDOWSIDVALUE & """>" & vbCrLf
            windowsid &= gTab(5) & "</div>" & vbCrLf
            windowsid &= gTab(4) & "</div>" & vbCrLf
        End If

        setReplace_Value("%WINDOWSID%", windowsid)

    End Sub

    Protected Sub OrgaID_Set()

        ' Hidden by default, unlike the other sections. It is shown only when MakeSideADMMente is
        ' "ON" and the login's sOrgaID is "0".
        Dim bgIn As String = "<!--"
        Dim edIn As String = "-->"
        ' Focus_OnloadSet uses this same condition, so the onload focus target SearchOrgaID only
        ' exists when this section is shown.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            bgIn = ""
            edIn = ""
        End If

        setReplace_Value("%ORGAID_S%", bgIn)
        setReplace_Value("%ORGAID_E%", edIn)

    End Sub

    Protected Sub setCOMPETENCE()
        Dim COMP As String = ""
        Dim clsDT As New clsDataTable(ADM.tableName, DBConnection)
        Dim loginID As Integer = 0
        Dim getCompNo As Integer = 0

        ' Integer.Parse throws if the login's iCompetence is not numeric.
        loginID = Integer.Parse(dc_loginADM(ADM.iCompetence).ToString)

        ' The leading empty option is selected when COMPETENCEVALUE is "", letting the form submit
        ' an empty value.
        COMP &= gTab(6) & "<option value=""" & "" & """ " & IIf(COMPETENCEVALUE.Equals(""), "SELECTED", "") & ">" & "</option>" & vbCrLf
        ' One option per value returned by getOperatableCompList for the login's competence. An
        ' option is marked SELECTED when its string equals COMPETENCEVALUE, e.g. "3" selects
        ' option 3.
        For Each getCompNo In clsCommon.getOperatableCompList(loginID)
            COMP &= gTab(6) & "<option value=""" & getCompNo.ToString & """ " & IIf(COMPETENCEVALUE.Equals(getCompNo.ToString), "SELECTED", "") & ">" & clsCommon.getCompName(getCompNo) & "</option>" & vbCrLf
        Next

        COMPETENCE = COMP

        setReplace_Value("%COMPETENCE%", COMPETENCE)

    End Sub

    Private Sub set_iRecvAplyMail()
        ' Creates exactly three slots, so the fixed indexes 0 to 2 below are valid.
        SELECT_IRECVAPLYMAILVALUE.AddRange(New String() {"", "", ""})


        ' "0" checks slot 1 and "1" checks slot 2. Anything else, including "", checks slot 0. For
        ' example, "1" yields "", "" and "CHECKED" for placeholders 0, 1 and 2.
        Select Case IRECVAPLYMAILVALUE
            Case "0"
                SELECT_IRECVAPLYMAILVALUE(1) = "CHECKED"
            Case "1"
                SELECT_IRECVAPLYMAILVALUE(2) = "CHECKED"
            Case Else
                SELECT_IRECVAPLYMAILVALUE(0) = "CHECKED"
        End Select

        setReplace_Value("%select_irecvaplymailvalue_0%", SELECT_IRECVAPLYMAILVALUE(0))
        setReplace_Value("%select_irecvaplymailvalue_1%", SELECT_IRECVAPLYMAILVALUE(1))
        setReplace_Value("%select_irecvaplymailvalue_2%", SELECT_IRECVAPLYMAILVALUE(2))

    End Sub

    Protected Sub set_isImEx()
        Dim bImport As Boolean = False
        Dim bDeleteImport As Boolean = False
        Dim commentS As String = ""
        Dim commentE As String = ""

        Dim title As String
        Dim commentS_AND_E As String
        Dim title_AddTitle As String

        Try
            ' Competence 1 imports when ShoninCheck_ADM is "2". Values 2 and 5 use two separate
            ' import flags. Value 3 gets both. Value 4 imports only when the setting is "ON" and
            ' approval is "2". Value 0 gets neither. A parse failure is caught, leaving both flags
            ' False.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 1  '代理処理非承認者
                    bImport = dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2")
                Case 2, 5 ' 管理者

                    bImport = dc_loginOGM(OGM.iSyainImportFlg).Equals("1")
                    bDeleteImport = dc_loginOGM(OGM.iDelSyainImportFlg).Equals("1")

                Case 3 ' 一般
                    bImport = True
                    bDeleteImport = True

                Case 4 ' 代理処理実施者
                    If (clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON")) Then
                        bImport = dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2")
                    End If

            End Select

        Catch ex As Exception
        End Try

        ' Without import rights, the import/export section is wrapped in an HTML comment.
        If Not (bImport) Then
            commentS = "<!-- "
            commentE = " -->"
        End If
        setReplace_Value("%IMP_EXP_ONOFF_S%", commentS)
        setReplace_Value("%IMP_EXP_ONOFF_E%", commentE)

        ' The second subtitle gets the _2 suffix only when import is allowed.
        title = getMessage("ADM_Search_SubTitle02")

        If bImport Then
            title &= getMessage("ADM_Search_SubTitle02_2")
        End If

        setReplace_Value("%Search_SubTitle02%", title)

        ' Reset before reuse, so the delete-import section is judged only by bDeleteImport.
        commentS = ""
        commentE = ""
        If Not (bDeleteImport) Then
            commentS = "<!-- "
            commentE = " -->"
        End If

        setReplace_Value("%DELIMP_ONOFF_S%", commentS)
        setReplace_Value("%DELIMP_ONOFF_E%", commentE)

        commentS_AND_E = ""
        ' Suffixes are appended per right. Competence 3 gets SubTitle01 + _2 + _3, while 2 or 5
        ' with only the delete flag get SubTitle01 + _3.
        title_AddTitle = getMessage("ADM_Search_SubTitle01")

        If bImport Then
            title_AddTitle &= getMessage("ADM_Search_SubTitle01_2")
        End If

        If bDeleteImport Then

            title_AddTitle &= getMessage("ADM_Search_SubTitle01_3")

        End If


        setReplace_Value("%Search_SubTitle01%", title_AddTitle)
    End Sub


    Private Sub Focus_OnloadSet()
        ' Focus defaults to sSyainNo and moves to SearchOrgaID only under the condition that makes
        ' OrgaID_Set show that field.
        Dim Object_Setfocus_Onload As String = "sSyainNo"

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            Object_Setfocus_Onload = "SearchOrgaID"
        End If

        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", Object_Setfocus_Onload)

    End Sub

    Protected Sub QRCode_Set()

        Dim qrcode As String = ""

        ' This setting is compared with "1", not "ON" as the other section switches are.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCode).Equals("1") Then
            qrcode &= gTab(4) & "<div class=""form-group"">" & vbCrLf
            qrcode &= gTab(5) & "<label class=""col-md-3 control-label"">%ADM_str_QRCode%</label>" & vbCrLf
            qrcode &= gTab(5) & "<div class=""col-md-9"">" & vbCrLf
            qrcode &= gTab(6) & "<input type=""text"" class=""form-control ime_off"" maxlength=""100"" size=""50"" name=""sQRCode"" value=""" & QRCODE_VALUE & """>" & vbCrLf
            qrcode &= gTab(5) & "</div>" & vbCrLf
            qrcode &= gTab(4) & "</div>" & vbCrLf
        End If

        ' The key includes the surrounding comment markers, so the whole token is replaced, and it
        ' disappears entirely when the setting is off.
        setReplace_Value("<!-- %QRCODE% -->", qrcode)

    End Sub


    ''' <summary>
    ''' 拡張項目・拡張項目(複数行)欄を表示する
    ''' </summary>
    ''' <remarks>2020/09/16 介護BizCard-XXX</remarks>
    Protected Sub ExpImport_set()
        ' Default設定では「非表示」
        Dim bginDef As String = "<!--"
        Dim endDef As String = "-->"

        ' Shown only when the setting is exactly "1"; any other value keeps both comment markers.
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion).Equals("1") Then
            '表示
            bginDef = ""
            endDef = ""
        End If

        setReplace_Value("%ADMEXP_IMP_S%", bginDef)
        setReplace_Value("%ADMEXP_IMP_E%", endDef)

    End Sub

End Class
