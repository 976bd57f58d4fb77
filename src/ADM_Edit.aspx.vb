''' <summary>
''' Builds the administrator-account edit page in insert ("I") or update ("U") mode by filling %…%
''' placeholders of ADM_Edit.html through setReplace_Value. mainProc first decides from the login's
''' competence level and organization flags whether to refuse the page, reads length limits from
''' settings and fixes Edit_Mode. Value_Set then fills the shared field values from one of three
''' sources: the posted form when sessionFlg is set, defaults for a new record, or the stored ADM
''' row matched by the table key. The *_set builders called afterwards read those fields and
''' settings to emit HTML fragments and client-side JavaScript checks, so they must run after
''' Value_Set. Most sections are switched by setting values "ON" or "1" and are hidden by wrapping
''' template parts in comment markers.
''' </summary>
Public Class ADM_Edit
    Inherits Edit_PageBase

    ''' <summary>
    ''' Maximum length of the employee-number box, kept as text. mainProc stores the parsed setting
    ''' here before Value_Set builds the input that embeds it, so the parsing must come first.
    ''' </summary>
    Protected SYAINNO_LENGTH As String = String.Empty

    ''' <summary>
    ''' Given-name and family-name limits both come from the single NAMEMAXLEN setting. A missing or
    ''' non-numeric setting becomes "0".
    ''' </summary>
    Protected NAMESEI_MAXLEN As String = String.Empty
    Protected NAMEMEI_MAXLEN As String = String.Empty
    Protected EMAIL_LENGTH As String = String.Empty
    ''' <summary>
    ''' Name of the control focused when the page loads. It stays empty when Edit_Mode is neither
    ''' "I" nor "U".
    ''' </summary>
    Protected OBJECT_SETFOCUS_ONLOAD As String = String.Empty

    ''' <summary>
    ''' Table accessor for ADM, created at the start of Value_Set. BrowserData2Value reads its
    ''' column list, so it may only run after Value_Set has created this object.
    ''' </summary>
    Private EditADM As clsDataTable

    ''' <summary>
    ''' Holds rendered HTML rather than a bare value: an editable input, encoded text, or text
    ''' followed by a hidden input, depending on mode and on the maker-side setting.
    ''' </summary>
    Protected ORGAID As String = String.Empty
    ''' <summary>
    ''' Same idea as ORGAID for the employee number: an editable box on insert, otherwise encoded
    ''' text plus a hidden sSyainNo input.
    ''' </summary>
    Protected SYAINNO As String = String.Empty
    ''' <summary>
    ''' Encoded employee number of the stored record. It is set only when the record is loaded from
    ''' the database, and setCOMPETENCE compares it with the login's own number.
    ''' </summary>
    Protected SYAINNOVALUE As String = String.Empty
    ''' <summary>
    ''' Competence value written to %LOAD_COMP%. It is -1 on a fresh insert and 0 when a posted
    ''' value is blank or not numeric.
    ''' </summary>
    Protected LOAD_COMP As Integer
    Protected NAMESEIVALUE As String = String.Empty
    Protected NAMEMEIVALUE As String = String.Empty
    Protected BUSHOVALUE As String = String.Empty
    Protected RECVAPLYMAILVALUE As String = String.Empty
    Protected EMAILVALUE As String = String.Empty
    Protected KANRIIDVALUE As String = String.Empty
    Protected HIKANRIIDVALUE As String = String.Empty
    Protected COMPETENCEVALUE As String = String.Empty
    Protected APPROVALVALUE As String = String.Empty
    Protected CHANGEPASSVALUE As String = String.Empty
    Protected NOTLOGINVALUE As String = String.Empty
    Protected CHANGENOTLOGIN As String = String.Empty
    Protected LASTLOGINDATE As String = String.Empty
    ''' <summary>
    ''' "I" or "U" taken from the request, defaulting to "I". Nearly every builder branches on it,
    ''' so it is fixed before any of them run.
    ''' </summary>
    Protected Edit_Mode As String = String.Empty
    Protected CONTACTVALUE As String = String.Empty
    Protected WINDOWSIDVALUE As String = String.Empty
    ''' <summary>
    ''' Client script inserted at %ORGAIDCHECK%. It is non-empty only for a new account in
    ''' maker-side mode.
    ''' </summary>
    Protected ORGAID_CHECK As String = String.Empty

    ''' <summary>
    ''' Comment markers around the organization-ID section. By default they hide it; maker-side
    ''' maintenance clears them. HIDEORGAID_S/E below work the opposite way, so exactly one of the
    ''' two sections is visible.
    ''' </summary>
    Protected ORGAID_S As String = String.Empty
    Protected ORGAID_E As String = String.Empty

    Protected HIDEORGAID_S As String = String.Empty
    Protected HIDEORGAID_E As String = String.Empty
    ''' <summary>
    ''' Organization list from makeOrgaList, used by the client-side organization check. It is
    ''' filled only in maker-side mode.
    ''' </summary>
    Protected sCheckOrgaIDStr As String = String.Empty

    Protected sYosanCodeValue As String = String.Empty
    Protected KyotenCodeValue As String = String.Empty
    Protected KeitaiValue As String = String.Empty
    Protected LineIDValue As String = String.Empty
    Protected OFFICECODEVALUE As String = String.Empty

    ''' <summary>
    ''' QR code text, filled by both loaders and written into the box built by QRCode_set.
    ''' </summary>
    Protected QRCODE_VALUE As String = String.Empty

    Protected sFirstName_Value As String = String.Empty
    Protected sLastName_Value As String = String.Empty
    Protected sJigyosho_Value As String = String.Empty
    Protected sBiko_Value As String = String.Empty
    Protected sSoshiki2_Value As String = String.Empty
    Protected sSoshiki4_Value As String = String.Empty
    Protected sYakushoku_Value As String = String.Empty
    Protected sKeitai_Value As String = String.Empty
    Protected sTel_Value As String = String.Empty
    Protected sFax_Value As String = String.Empty
    Protected sDialIn_Value As String = String.Empty
    Protected sYubin_Value As String = String.Empty
    Protected sAddress1_Value As String = String.Empty
    Protected sAddress2_Value As String = String.Empty
    Protected sJyochoSyainNo_Value As String = String.Empty
    Protected sUraSei_Value As String = String.Empty
    Protected sUraMei_Value As String = String.Empty

    ''' <summary>
    ''' Class suffix for the employee-number display. It becomes " read-only" only when a stored
    ''' record is loaded.
    ''' </summary>
    Private readOnlyClass As String = ""

    Protected SET_KANRIID As String = String.Empty

    Protected KANRIID_CHECK As String = String.Empty
    Protected KANRIID As String = String.Empty

    Protected YOSANCODE_CHECK As String = String.Empty
    Protected YOSANCODE As String = String.Empty

    ''' <summary>
    ''' Client password-check script. PasswordCheck_set resets it on every call, so repeated calls
    ''' do not stack.
    ''' </summary>
    Protected PASSWORD_SCRIPT As String = String.Empty

    ''' <summary>
    ''' Option tags for the competence select, built by setCOMPETENCE from the levels the login may
    ''' assign.
    ''' </summary>
    Protected COMPETENCE As String = String.Empty

    ''' <summary>
    ''' Approval-level markup. Approval_set appends to it, so it relies on starting empty for each
    ''' request.
    ''' </summary>
    Protected APPROVAL As String = String.Empty

    Protected CHANGEPASS As String = String.Empty
    ''' <summary>
    ''' Two CHECKED slots for the password-change radios: index 0 is for value "0" and index 1 for
    ''' value "1". changePass_set appends the slots, so it expects to run once per request.
    ''' </summary>
    Protected SELECT_CHANGEPASSVALUE As New List(Of String)

    Protected NOT_LOGIN As String = String.Empty
    ''' <summary>
    ''' CHECKED slots for the login-restriction radios, index 0 for "0" (OFF) and index 1 for ON,
    ''' filled by notLogin_set.
    ''' </summary>
    Protected SELECT_NOT_LOGIN As New List(Of String)

    ''' <summary>
    ''' Script statement that the IPPAN_REQUIRED setting turns into an OR with true or false.
    ''' </summary>
    Protected REQUIREDCHECK As String = String.Empty

    ''' <summary>
    ''' Link target for leaving the page. It is either ADM_Search.aspx or a backPage value that
    ''' IsLocalBackPage accepted.
    ''' </summary>
    Protected BACK_URL As String = String.Empty

    ''' <summary>
    ''' CHECKED slots for the notification-mail radios, index 0 for "0" and index 1 for "1", filled
    ''' by iRecvAplyMail_set.
    ''' </summary>
    Protected SELECT_IRECVAPLYMAILVALUE As New List(Of String)


    ''' <summary>
    ''' Entry point. It settles permission, setting-based lengths and Edit_Mode, then calls the
    ''' builders in an order where Value_Set fills every field value that the later builders read.
    ''' </summary>
    Public Overrides Sub mainProc()
        htmlFileName = "ADM_Edit.html"


        ' Requests from mobile devices are passed to mobileError. The code after the If has no
        ' Else, so any further effect depends on that method.
        If isMobile() = True Then
            mobileError()
        End If

        ' Permission follows the login's competence. Level 0 is refused. Level 1 passes only if
        ' the login organization's ShoninCheck_ADM is "1" or "2". Levels 2 and 5 pass only if
        ' iSyainFlg is "1". Level 4 needs ADM_DairiShinseiSyainMaster ON plus the same
        ' ShoninCheck_ADM rule. Other levels, such as 3, are not refused here. For example, level
        ' 1 with ShoninCheck_ADM "0" is refused.
        Dim notCompetenceFlg As Boolean = False
        Select Case CInt(dc_loginADM(ADM.iCompetence))
            Case 0
                notCompetenceFlg = True
            Case 1
                If _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                    ' 2018.03.19 一般承認者を編集可能と見做す
                Else
                    notCompetenceFlg = True
                End If
            Case 2, 5
                If Not (_dc_loginOGM(OGM.iSyainFlg).Equals("1")) Then notCompetenceFlg = True
            Case 4
                If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                    If _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                        ' 2018.03.19 代理店承認者を編集可能と見做す
                    Else
                        notCompetenceFlg = True
                    End If
                Else
                    notCompetenceFlg = True
                End If
        End Select

        ' ログインユーザ変更可能の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
            notCompetenceFlg = False
        End If

        ' notCompetenceError is called when the login is refused. Nothing here returns afterwards,
        ' so whether the rest of mainProc runs depends on that method.
        If notCompetenceFlg = True Then
            'メニューに対する権限が付与されていない場合のエラー
            notCompetenceError()
        End If

        ' Int32.TryParse sets iLength to 0 when a setting is missing or not a number, so a
        ' SYAINNO_LENGTH of "abc" becomes the maxlength "0". The same variable is reused, and each
        ' call overwrites it.
        Dim iLength As Integer
        Int32.TryParse(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH), iLength)
        SYAINNO_LENGTH = CStr(iLength)
        Int32.TryParse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN), iLength)
        NAMESEI_MAXLEN = CStr(iLength)
        NAMEMEI_MAXLEN = NAMESEI_MAXLEN
        ' Limit for the e-mail box, published later by Length_Set as %EMAIL_LENGTH%.
        Int32.TryParse(clsSettingXML._dcXMLValue(ConfigKeys.CHANGE_EMAILSIZE), iLength)
        EMAIL_LENGTH = CStr(iLength)

        'Editモード判断
        Edit_Mode = IIf(Me.Item("Edit_Mode").Equals(""), "I", Me.Item("Edit_Mode"))

        ' Edit_Mode has just been set from the posted Edit_Mode value, falling back to "I" when
        ' that value is blank. Focus_OnloadSet and every later builder branch on it, so it must be
        ' fixed before this call.
        Call Focus_OnloadSet()


        ''Browserからのデータの場合に値をセット
        Value_Set()

        ' Only publishes the lengths parsed above. The maxlength inside SYAINNO was already built
        ' by Value_Set from the same SYAINNO_LENGTH field.
        Length_Set()

        ' The change-password date does not depend on the record, so its position in the sequence
        ' does not matter.
        setChangePassDate()

        BACKURL_set()

        ' Emits the IPPAN_REQUIRED flag statement. It is independent of the loaded record.
        ippan_Required()

        ' Value_Set has already called this once. Both runs build the same script from Edit_Mode
        ' and settings, because PASSWORD_SCRIPT is reset at the start of each run.
        PasswordCheck_set()

        ' OfficeCode_set, YosanCode_Set, QRCode_set, ADMExpansion_set and UraSei_set all read
        ' field values that Value_Set fills, so they must stay after it.
        OfficeCode_set()

        YosanCode_Set()

        QRCode_set()

        ADMExpansion_set()

        UraSei_set()

        Return

    End Sub

    ''' <summary>
    ''' Picks the control to focus. On insert it is the organization-ID box when the login belongs
    ''' to organization "0" and MakeSideADMMente is ON, the only case where Value_Set renders that
    ''' box; otherwise it is the employee-number box. On update it is the password box, because the
    ''' key fields are shown read-only there.
    ''' </summary>
    Private Sub Focus_OnloadSet()
        Select Case Edit_Mode
            Case "I"
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    OBJECT_SETFOCUS_ONLOAD = ADM.sOrgaID
                Else
                    OBJECT_SETFOCUS_ONLOAD = ADM.sSyainNo
                End If
            Case "U"
                OBJECT_SETFOCUS_ONLOAD = ADM.sPassword
        End Select
        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", OBJECT_SETFOCUS_ONLOAD)
    End Sub

    ''' <summary> ポストデータからEditADMへコピー</summary>
    Private Sub BrowserData2Value(ByRef dcEditADM As Dictionary(Of String, String))
        ' Copies every ADM column from the posted form into dcEditADM, so that ApplyFlow_set sees
        ' the posted values when the form is redisplayed. Dictionary.Add throws if GetColumns
        ' lists a name twice. Columns missing from the Select Case are only copied into the
        ' dictionary.
        For Each strColumn In EditADM.GetColumns
            dcEditADM.Add(strColumn, Me.Item(strColumn))
            Select Case strColumn
                Case ADM.sOrgaID
                    ' On a redisplay the organization ID becomes encoded text with no input
                    ' element, unlike the maker-side insert branch in Value_Set.
                    ORGAID = Web.HttpUtility.HtmlEncode(Me.Item(strColumn))
                Case ADM.sSyainNo
                    ' Insert mode keeps the employee number editable and refills the posted value.
                    ' Otherwise it is shown as encoded text and resent through a hidden input, so
                    ' the key cannot be altered on redisplay.
                    If isMode_I Then
                        SYAINNO = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""" & SYAINNO_LENGTH & """ SIZE=""12"" NAME=""sSyainNo"" VALUE=""" & Web.HttpUtility.HtmlEncode(Me.Item(strColumn)) & """>" & vbCrLf
                    Else
                        SYAINNO = Web.HttpUtility.HtmlEncode(Me.Item(strColumn).ToString()) & "<INPUT TYPE=""hidden"" NAME=""sSyainNo"" VALUE=""" & Web.HttpUtility.HtmlEncode(Me.Item(strColumn).ToString()) & """>" & vbCrLf
                    End If
                ' The posted password is deliberately not copied into any page field.
                Case ADM.sPassword

                Case ADM.iCompetence
                    COMPETENCEVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                    ' TryParse leaves LOAD_COMP at 0 for a blank or non-numeric posted competence,
                    ' while COMPETENCEVALUE keeps the raw text.
                    Int32.TryParse(COMPETENCEVALUE, LOAD_COMP)
                Case ADM.sBusho
                    BUSHOVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sNameSei
                    NAMESEIVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sNameMei
                    NAMEMEIVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sEMail
                    EMAILVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sHiKanriID
                    HIKANRIIDVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sKanriID
                    KANRIIDVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.iRecvAplyMail
                    RECVAPLYMAILVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.lApproval
                    APPROVALVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.changePass
                    CHANGEPASSVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sContact
                    CONTACTVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sWindowsID
                    WINDOWSIDVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.notLogin
                    NOTLOGINVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.lastLoginDate
                    LASTLOGINDATE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sKyotenCode
                    KyotenCodeValue = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sKeitai
                    KeitaiValue = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sLineID
                    LineIDValue = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sYosanCode
                    sYosanCodeValue = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sOfficeCode
                    OFFICECODEVALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sQRCode
                    QRCODE_VALUE = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sFirstName
                    sFirstName_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sLastName
                    sLastName_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sJigyosho
                    sJigyosho_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sBiko
                    sBiko_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sSoshiki2
                    sSoshiki2_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sSoshiki4
                    sSoshiki4_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sYakushoku
                    sYakushoku_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sTel
                    sTel_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sFax
                    sFax_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sDialIn
                    sDialIn_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sYubin
                    sYubin_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sAddress1
                    sAddress1_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sAddress2
                    sAddress2_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sJyochoSyainNo
                    sJyochoSyainNo_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sUraSei
                    sUraSei_Value = clsCommon.DBNull2String(Me.Item(strColumn))
                Case ADM.sUraMei
                    sUraMei_Value = clsCommon.DBNull2String(Me.Item(strColumn))
            End Select
        Next
    End Sub
    Private Sub Value_Set()
        ' The table object must exist before BrowserData2Value, which iterates its columns.
        EditADM = New clsDataTable(ADM.tableName, DBConnection)
        Dim dcEditADM As New Dictionary(Of String, String)

        If sessionFlg Then
            '既に定義している分を変換
            BrowserData2Value(dcEditADM)
        Else
            Select Case Edit_Mode
                Case "I"
                    LOAD_COMP = -1 'セレクトは未選択とする
                    ' A new record gets an empty, editable employee-number box limited by
                    ' SYAINNO_LENGTH, which mainProc parsed before calling this method.
                    SYAINNO = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""" & SYAINNO_LENGTH & """ SIZE=""12"" NAME=""sSyainNo"" VALUE="""">" & vbCrLf

                    '管理ID用セット
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                        ' Only a maker-side login (MakeSideADMMente ON and own organization "0")
                        ' types the new account's organization, in a box of at most 16 characters.
                        ' All other logins create accounts in their own organization, shown as
                        ' encoded text.
                        ORGAID = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""16"" SIZE=""12"" NAME=""sOrgaID"" VALUE="""">" & vbCrLf
                    Else
                        ORGAID = Web.HttpUtility.HtmlEncode(dc_loginADM("sOrgaID"))
                    End If
                    ' The new account's managed ID is prefilled with the login's own sKanriID.
                    HIKANRIIDVALUE = dc_loginADM("sKanriID")

                    '承認区分/パス変更区分
                    APPROVALVALUE = "0"
                    CHANGEPASSVALUE = "0"
                Case "U"
                    '編集できない項目をWhere条件にして選択
                    Dim strWhere As String
                    Dim dcWhere As New Dictionary(Of String, String)
                    ' The WHERE filter is built only from the table's key columns as posted, so
                    ' non-key values in the request do not affect which row is loaded.
                    For Each strKeyColumn In EditADM.GetTableKey
                        dcWhere.Add(strKeyColumn, Me.Item(strKeyColumn))
                    Next

                    strWhere = EditADM.createWhere(dcWhere)

                    EditADM.DBSelect(strWhere)
                    ' getRow2dc returns the selected row as a dictionary. The loop below reads
                    ' field values from it, while the hidden key inputs take their values straight
                    ' from each DataRow.
                    dcEditADM = EditADM.getRow2dc()

                    ' 2017.09.25 リンクアドレスTOP追加
                    If (clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") AndAlso _dc_loginOGM(OGM.lADMNewADDLink).Equals("1")) Or (clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") AndAlso _dc_loginOGM(OGM.lApplyKanriID).Equals("1")) Then

                        ' The office code is loaded only when the login organization has the
                        ' new-address link or the apply-managed-ID feature switched on.
                        ' OfficeCode_set tests the same condition to decide whether the box
                        ' appears. A missing column is logged and leaves the value empty.
                        If dcEditADM.ContainsKey(ADM.sOfficeCode) Then
                            OFFICECODEVALUE = dcEditADM(ADM.sOfficeCode)
                        Else
                            clsLog.Err("ADMに列『sOfficeCode』が存在しない")
                        End If
                    End If
            End Select

            ''登録済みデータを画面項目に格納
            If isMode_I = False Then
                ' Runs once per loaded row. With no matching row every field keeps its empty
                ' default. With several rows the same dictionary values are assigned again, and
                ' the hidden key inputs end up with the last row's values.
                For Each dr As DataRow In EditADM.TableValue.Rows
                    For Each strColumn In EditADM.GetColumns
                        Select Case strColumn
                            Case ADM.sOrgaID
                                ' In maker-side maintenance the organization ID is shown and also
                                ' resent in a hidden sOrgaID input, because the page carries an
                                ' sOrgaID field in that mode. Other logins see text only.
                                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                                    ORGAID = Web.HttpUtility.HtmlEncode(dcEditADM(strColumn).ToString()) & "<INPUT TYPE=""hidden"" NAME=""sOrgaID"" VALUE=""" & Web.HttpUtility.HtmlEncode(dr(strColumn).ToString()) & """>" & vbCrLf
                                Else
                                    ORGAID = Web.HttpUtility.HtmlEncode(dcEditADM(strColumn).ToString())
                                End If
                            Case ADM.sSyainNo
                                SYAINNO = Web.HttpUtility.HtmlEncode(dcEditADM(strColumn).ToString()) & "<INPUT TYPE=""hidden"" NAME=""sSyainNo"" VALUE=""" & Web.HttpUtility.HtmlEncode(dr(strColumn).ToString()) & """>" & vbCrLf
                                ' This copy without markup feeds the self-edit comparison in
                                ' setCOMPETENCE.
                                SYAINNOVALUE = Web.HttpUtility.HtmlEncode(dcEditADM(strColumn).ToString())
                                ' Marks the employee-number display read-only. Only this
                                ' stored-record path sets the suffix, so inserts and postbacks
                                ' keep it empty.
                                readOnlyClass = " read-only"
                            Case ADM.sPassword

                            Case ADM.iCompetence
                                COMPETENCEVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                                LOAD_COMP = CInt(COMPETENCEVALUE)
                            Case ADM.sBusho
                                BUSHOVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sNameSei
                                NAMESEIVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sNameMei
                                NAMEMEIVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sEMail
                                EMAILVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sHiKanriID
                                HIKANRIIDVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sKanriID
                                KANRIIDVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.iRecvAplyMail
                                RECVAPLYMAILVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.lApproval
                                APPROVALVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.changePass
                                CHANGEPASSVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sContact
                                CONTACTVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sWindowsID
                                WINDOWSIDVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.notLogin
                                NOTLOGINVALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.lastLoginDate
                                LASTLOGINDATE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sYosanCode
                                sYosanCodeValue = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sKyotenCode
                                KyotenCodeValue = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sKeitai
                                KeitaiValue = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sLineID
                                LineIDValue = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sQRCode
                                QRCODE_VALUE = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sFirstName
                                sFirstName_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sLastName
                                sLastName_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sJigyosho
                                sJigyosho_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sBiko
                                sBiko_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sSoshiki2
                                sSoshiki2_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sSoshiki4
                                sSoshiki4_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sYakushoku
                                sYakushoku_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sTel
                                sTel_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sFax
                                sFax_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sDialIn
                                sDialIn_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sYubin
                                sYubin_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sAddress1
                                sAddress1_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sAddress2
                                sAddress2_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sJyochoSyainNo
                                sJyochoSyainNo_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sUraSei
                                sUraSei_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                            Case ADM.sUraMei
                                sUraMei_Value = clsCommon.DBNull2String(dcEditADM(strColumn))
                        End Select
                    Next
                Next
            End If
        End If

        '管理ID用セット
        setReplace_Value("%OrgaID%", ORGAID)

        'リードオンリークラスのセット
        setReplace_Value("%READONLY_CLASS%", readOnlyClass)

        setReplace_Value("%SYAINNO%", SYAINNO)
        ' Each free-text value is HTML-encoded as it is written. ORGAID and SYAINNO above are
        ' passed as they are, because they already contain encoded markup.
        setReplace_Value("%LOAD_COMP%", Web.HttpUtility.HtmlEncode(LOAD_COMP))
        setReplace_Value("%NAMESEIVALUE%", Web.HttpUtility.HtmlEncode(NAMESEIVALUE))
        setReplace_Value("%NAMEMEIVALUE%", Web.HttpUtility.HtmlEncode(NAMEMEIVALUE))
        setReplace_Value("%BUSHOVALUE%", Web.HttpUtility.HtmlEncode(BUSHOVALUE))
        setReplace_Value("%RECVAPLYMAILVALUE%", Web.HttpUtility.HtmlEncode(RECVAPLYMAILVALUE))
        setReplace_Value("%EMAILVALUE%", Web.HttpUtility.HtmlEncode(EMAILVALUE))
        setReplace_Value("%KANRIIDVALUE%", Web.HttpUtility.HtmlEncode(KANRIIDVALUE))
        setReplace_Value("%HIKANRIIDVALUE%", Web.HttpUtility.HtmlEncode(HIKANRIIDVALUE))
        setReplace_Value("%COMPETENCEVALUE%", Web.HttpUtility.HtmlEncode(COMPETENCEVALUE))
        setReplace_Value("%APPROVALVALUE%", Web.HttpUtility.HtmlEncode(APPROVALVALUE))
        setReplace_Value("%CHANGEPASSVALUE%", Web.HttpUtility.HtmlEncode(CHANGEPASSVALUE))
        setReplace_Value("%CONTACTVALUE%", Web.HttpUtility.HtmlEncode(CONTACTVALUE))
        setReplace_Value("%WINDOWSIDVALUE%", Web.HttpUtility.HtmlEncode(WINDOWSIDVALUE))
        setReplace_Value("%Edit_Mode%", Web.HttpUtility.HtmlEncode(Edit_Mode))

        ' The default layout hides the organization-ID section inside an HTML comment and leaves
        ' the alternative section visible. The maker-side branch below swaps them.
        ORGAID_S = "<!--"
        ORGAID_E = "--> "

        HIDEORGAID_S = ""
        HIDEORGAID_E = ""

        ORGAID_CHECK = ""


        sCheckOrgaIDStr = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            ORGAID_S = ""
            ORGAID_E = ""

            HIDEORGAID_S = "<!--"
            HIDEORGAID_E = "-->"

            If isMode_I Then
                ' For a new account in maker-side mode, the client script refuses organization "0"
                ' and then has OrgaIDCheck validate the typed ID. Each step runs only while rtn is
                ' still true.
                ORGAID_CHECK = "if (rtn){if ( document.frm.sOrgaID.value== '0'){alert('%ADM_Msg_alert003%');rtn=false;}}"
                ORGAID_CHECK &= vbCrLf & "if (rtn){rtn = OrgaIDCheck(document.frm.sOrgaID.value);}"
            End If
            ' makeOrgaList supplies the organization list used by the client check. It is queried
            ' only in maker-side mode.
            sCheckOrgaIDStr = clsWebCommon.makeOrgaList(False, "", DBConnection)
        End If

        setReplace_Value("%ORGAID_S%", ORGAID_S)
        setReplace_Value("%ORGAID_E%", ORGAID_E)

        setReplace_Value("%HIDE_ORGAID_S%", HIDEORGAID_S)
        setReplace_Value("%HIDE_ORGAID_E%", HIDEORGAID_E)

        setReplace_Value("%ORGAIDCHECK%", ORGAID_CHECK)

        setReplace_Value("%CheckOrgaIDStr%", sCheckOrgaIDStr)
        'パス変更区分の制御
        changePass_set()

        ''通知メール受信可否を表示する制御(現在切り分けの為CLOSE)
        Dim _RecvAplyMail_S As String, _RecvAplyMail_E As String
        Dim _RECVAPLYMAIL As String

        ' The notification-mail choice is visible by default. The two blocks below may hide it and
        ' substitute a hidden input.
        _RecvAplyMail_S = ""
        _RecvAplyMail_E = ""
        _RECVAPLYMAIL = ""

        ' When HiddenApplyMailRecv is exactly ON, the choice is hidden for everyone and the
        ' account posts iRecvAplyMail 0. Any other value is passed with the login organization to
        ' gf_FlagCheck, which can hide the choice for that organization in the same way.
        If clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv).Equals("ON") Then

            _RecvAplyMail_S = "<!--"
            _RecvAplyMail_E = "-->"
            _RECVAPLYMAIL = "<input type=""hidden"" name=""iRecvAplyMail"" value=""0"">"

        Else
            If clsWebCommon.gf_FlagCheck(clsSettingXML._dcXMLValue(ConfigKeys.HiddenApplyMailRecv), Me.dc_loginOGM(OGM.sOrgaID)) Then
                _RecvAplyMail_S = "<!--"
                _RecvAplyMail_E = "-->"
                _RECVAPLYMAIL = "<input type=""hidden"" name=""iRecvAplyMail"" value=""0"">"
            End If
        End If

        ' When logins may edit accounts and a record is being updated, levels 0, 1 and 4 cannot
        ' change the mail choice or the password-change flag. Both are hidden and resent with
        ' their current values. Levels 2 and 3 keep the visible controls.
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
            If Edit_Mode = "U" Then
                Select Case CInt(dc_loginADM(ADM.iCompetence))
                    Case 0, 1, 4
                        _RecvAplyMail_S = "<!--"
                        _RecvAplyMail_E = "-->"
                        _RECVAPLYMAIL = "<input type=""hidden"" name=""iRecvAplyMail"" value=""" & Web.HttpUtility.HtmlEncode(RECVAPLYMAILVALUE) & """>"
                        ' Writes the same %CHANGEPASS% placeholder that changePass_set filled just
                        ' before with visible radios.
                        setReplace_Value("%CHANGEPASS%", "<input type=""hidden"" name=""changePass"" value=""" & Web.HttpUtility.HtmlEncode(CHANGEPASSVALUE) & """>")
                    Case 2, 3
                End Select
            End If
        End If

        ' The builders called after these replacements read fields set earlier in this method,
        ' such as COMPETENCEVALUE, APPROVALVALUE, NOTLOGINVALUE and dcEditADM, so they must follow
        ' the loading above.
        setReplace_Value("%RecvAplyMail_S%", _RecvAplyMail_S)
        setReplace_Value("%RecvAplyMail_E%", _RecvAplyMail_E)
        setReplace_Value("%RECVAPLYMAIL%", _RECVAPLYMAIL)

        'パスワードチェック判定
        PasswordCheck_set()

        'カンリID処理
        KanriID_Set()
        '通知メール受信可否の選択判定
        iRecvAplyMail_set()
        '承認区分制御
        Approval_set()
        ' 連絡先制御
        Contact_set()
        ' WindowsID制御
        WindowsID_set()
        'LOGIN 制限制御
        notLogin_set()

        ' 共通拡張：拠点コード
        KyotenCode_set()
        '共通拡張：携帯
        Keitai_set()
        ' LineID
        LineID_set()
        '共通拡張:承認フロー
        ApplyFlow_set(dcEditADM)
        'コンピテンス　作成
        setCOMPETENCE()

    End Sub
    ''' <summary>
    ''' Publishes the four length limits parsed in mainProc. All are text, and "0" means the setting
    ''' could not be parsed.
    ''' </summary>
    Private Sub Length_Set()
        ''Lengthをセット
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)
        setReplace_Value("%NAMESEI_MAXLEN%", NAMESEI_MAXLEN)
        setReplace_Value("%NAMEMEI_MAXLEN%", NAMEMEI_MAXLEN)
        setReplace_Value("%EMAIL_LENGTH%", EMAIL_LENGTH)

    End Sub

    ''' <summary>
    ''' Builds the managed-ID inputs and their client checks in one of three layouts. Level-1 logins
    ''' without Shonin_KanriIDEdit get hidden fields. NOHIKANRIIDMODE ON gives a single box.
    ''' Otherwise two boxes are shown.
    ''' </summary>
    Private Sub KanriID_Set()
        Dim bKanriIDHidden As Boolean = False
        KANRIID_CHECK = ""
        KANRIID = ""

        '管理ID長の取得 デフォルトは50
        Dim _iCheckSize As Integer = 50
        ' Val reads the leading number of the setting, so "30" and "30x" both give 30 and a
        ' non-numeric value gives 0. The result sets both the maxlength attributes and the limits
        ' passed to the client checks.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_MultiKanriIDSize) <> "" Then
            _iCheckSize = Val(clsSettingXML._dcXMLValue(ConfigKeys.ADM_MultiKanriIDSize))
        End If

        clsLog.Debug("dc_loginADM(ADM.iCompetence)=" & dc_loginADM(ADM.iCompetence))
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Shonin_KanriIDEdit)=" & clsSettingXML._dcXMLValue(ConfigKeys.Shonin_KanriIDEdit))

        ' A level-1 login cannot edit managed IDs unless Shonin_KanriIDEdit is ON.
        If CInt(dc_loginADM(ADM.iCompetence)) = 1 And clsSettingXML._dcXMLValue(ConfigKeys.Shonin_KanriIDEdit) <> "ON" Then
            bKanriIDHidden = True
        End If

        clsLog.Debug("bKanriIDHidden=" & bKanriIDHidden)

        If bKanriIDHidden = True Then
            ' These hidden inputs carry the logged-in administrator's own sHiKanriID and sKanriID,
            ' not the edited record's, so the submitted account receives the login's IDs.
            KANRIID &= clsCommon.gTab(9) & "<input type=""hidden"" NAME=""sHiKanriID"" VALUE=""" & Web.HttpUtility.HtmlEncode(_dc_loginADM(ADM.sHiKanriID)) & """>" & vbCrLf
            KANRIID &= clsCommon.gTab(9) & "<input type=""hidden"" NAME=""sKanriID"" VALUE=""" & Web.HttpUtility.HtmlEncode(_dc_loginADM(ADM.sKanriID)) & """>" & vbCrLf

        Else

            clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE)=" & clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE))

            If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                ' 仕入ID 開発要望_No.354 対応-----------------------------
                KANRIID &= clsCommon.gTab(9) & "<div class=""form-group"">" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_ManageID%</label>" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf

                ' In single-box mode the box is named sKanriID but prefilled from HIKANRIIDVALUE,
                ' the value that Value_Set fills from the sHiKanriID column.
                KANRIID &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control""  MAXLENGTH=""" _
                    & _iCheckSize & """ SIZE=""12"" NAME=""sKanriID"" VALUE=""" _
                    & Web.HttpUtility.HtmlEncode(HIKANRIIDVALUE) & """>" & vbCrLf

                KANRIID &= clsCommon.gTab(10) & "</div>" & vbCrLf
                KANRIID &= clsCommon.gTab(9) & "</div>" & vbCrLf

                ' Each generated check is wrapped in if(rtn), so validation stops at the first
                ' failure. InputCheck and InputStrAlNumChk both receive _iCheckSize, for example
                ' 50 when the setting is empty.
                KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                ' Here the script checks use _iCheckSize, as do those in the two-box layout below.
                KANRIID_CHECK &= clsCommon.gTab(2) & "rtn = InputCheck( document.frm.sKanriID, ""%ADM_str_ManageID%"", " & _iCheckSize & ");" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf
                '管理ID付加制限チェック　開発要望_No.436 対応-----------------------------
                KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(2) & "rtn = InputStrAlNumChk( document.frm.sKanriID, ""%ADM_str_ManageID%"", " & _iCheckSize & ");" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf

                clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID)=" & clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID))

                ' With IppanDisableMultiKanriID ON, if the selected competence option has value 0
                ' the box may not contain '|'. The client shows the Err119 message and sets rtn
                ' false.
                If clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID).Equals("ON") Then
                    KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(2) & "if( document.frm.iCompetence.options[document.frm.iCompetence.selectedIndex].value == 0 ){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(3) & "if( document.frm.sKanriID.value.indexOf('|') !== -1 ){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(4) & "alert('%DataCheck_Msg_Err119%');" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(4) & "rtn = false;" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(3) & "}" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(2) & "}" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf
                End If

            Else
                ' The two-box layout edits sHiKanriID (from HIKANRIIDVALUE) and sKanriID (from
                ' KANRIIDVALUE) separately, both with the same size limit.
                KANRIID &= clsCommon.gTab(9) & "<div class=""form-group"">" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_ManagedID%</label>" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf

                KANRIID &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control"" MAXLENGTH=""" & _iCheckSize & """ SIZE=""12"" NAME=""sHiKanriID"" VALUE=""" & Web.HttpUtility.HtmlEncode(HIKANRIIDVALUE) & """>" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "</div>" & vbCrLf
                KANRIID &= clsCommon.gTab(9) & "</div>" & vbCrLf

                KANRIID &= clsCommon.gTab(9) & "<div class=""form-group"">" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_ManageID%</label>" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf

                KANRIID &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control"" MAXLENGTH=""" & _iCheckSize & """ SIZE=""12"" NAME=""sKanriID"" VALUE=""" & Web.HttpUtility.HtmlEncode(KANRIIDVALUE) & """>" & vbCrLf
                KANRIID &= clsCommon.gTab(10) & "</div>" & vbCrLf
                KANRIID &= clsCommon.gTab(9) & "</div>" & vbCrLf

                KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(2) & "rtn = InputCheck( document.frm.sHiKanriID, ""%ADM_str_ManagedID%"", " & _iCheckSize & ");" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(2) & "rtn = InputStrAlNumChk( document.frm.sHiKanriID, ""%ADM_str_ManagedID%"", " & _iCheckSize & ");" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf


                ' The second box gets the same required and alphanumeric checks, run after the
                ' first box has passed.
                KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(2) & "rtn = InputCheck( document.frm.sKanriID, ""%ADM_str_ManageID%"", " & _iCheckSize & ");" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(2) & "rtn = InputStrAlNumChk( document.frm.sKanriID, ""%ADM_str_ManageID%"", " & _iCheckSize & ");" & vbCrLf
                KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf

                clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID)=" & clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID))

                ' In the two-box layout the '|' rule for competence value 0 is applied to each box
                ' in turn.
                If clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID).Equals("ON") Then
                    KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(2) & "if( document.frm.iCompetence.options[document.frm.iCompetence.selectedIndex].value == 0 ){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(3) & "if( document.frm.sHiKanriID.value.indexOf('|') !== -1 ){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(4) & "alert('%DataCheck_Msg_Err119%');" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(4) & "rtn = false;" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(3) & "}" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(2) & "}" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf

                    KANRIID_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(2) & "if( document.frm.iCompetence.options[document.frm.iCompetence.selectedIndex].value == 0 ){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(3) & "if( document.frm.sKanriID.value.indexOf('|') !== -1 ){" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(4) & "alert('%DataCheck_Msg_Err119%');" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(4) & "rtn = false;" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(3) & "}" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(2) & "}" & vbCrLf
                    KANRIID_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf

                End If
            End If
        End If

        setReplace_Value("%SET_KANRIID%", SET_KANRIID)
        setReplace_Value("%KANRIID_CHECK%", KANRIID_CHECK)
        setReplace_Value("%KANRIID%", KANRIID)

    End Sub

    ''' <summary>
    ''' Builds the client password check. On insert a password is required. On update all checks sit
    ''' inside a block that runs only when the password box is not empty, so a blank box skips
    ''' validation.
    ''' </summary>
    Private Sub PasswordCheck_set()
        PASSWORD_SCRIPT = ""

        If Edit_Mode.Equals("I") Then
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "//パスワード必須チェック" & vbCrLf
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "if ( rtn ){" & vbCrLf
            ' Required check for new accounts, run only while earlier checks have passed.
            PASSWORD_SCRIPT &= clsCommon.gTab(2) & "rtn = InputCheck(document.frm.sPassword, ""%ADM_str_Password%"");"
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "}" & vbCrLf
        Else
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "//パスワード入力チェック" & vbCrLf
            ' This brace is closed at the end of the method when the mode is not insert. Both
            ' places test the same Edit_Mode, so the generated braces stay balanced.
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "if ( document.frm.sPassword.value != '' ){" & vbCrLf
        End If
        ' Marks the start of the combined check in the generated script.
        PASSWORD_SCRIPT &= "//総合的なパスワードチェック" & vbCrLf
        ' 特定代理店の場合は吐き出さない
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            ' pass
        Else
            ' Skipped when DratatiaAgency is ON. PasswordSecureCheck receives the password, e-mail
            ' and employee number plus the login organization's minimum and maximum lengths and
            ' three input-type settings, inserted as raw text. A non-empty message is shown, and
            ' the enclosing script function returns.
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "var ErrMessage = PasswordSecureCheck(document.frm.sPassword.value ,document.frm.sEMail.value ,document.frm.sSyainNo.value ," & dc_loginOGM("Password_Length_min") & "," & dc_loginOGM("Password_Length_max") & "," & dc_loginOGM("Password_inputType_Num") & "," & dc_loginOGM("Password_inputType_EStr") & "," & dc_loginOGM("Password_inputType_sym") & ");" & vbCrLf
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "if(ErrMessage.length > 0 ){" & vbCrLf
            PASSWORD_SCRIPT &= clsCommon.gTab(2) & "alert(ErrMessage);" & vbCrLf
            PASSWORD_SCRIPT &= clsCommon.gTab(2) & "return;" & vbCrLf
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "}"

        End If
        ' Closes the update-mode block opened above.
        If Edit_Mode.Equals("I") = False Then
            PASSWORD_SCRIPT &= clsCommon.gTab(1) & "}" & vbCrLf
        End If

        setReplace_Value("%PASSWORD_SCRIPT%", PASSWORD_SCRIPT)
    End Sub
    ''' <summary>
    ''' Builds the competence options from the levels that getOperatableCompList allows for the
    ''' login's own level.
    ''' </summary>
    Private Sub setCOMPETENCE()

        Dim buf As String = ""
        Dim iComp As Integer = 0
        Dim i As Integer = 0

        ' A non-numeric login competence parses to 0 here.
        Int32.TryParse(dc_loginADM(ADM.iCompetence).ToString, iComp)
        Dim lCompetences As List(Of Integer) = clsCommon.getOperatableCompList(iComp)

        ' ログインユーザ変更可能の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
            ' With LoginUserEdit ON, levels 0, 1 and 4 see only their own level, so they cannot
            ' assign any other level.
            Select Case iComp
                Case 0, 1, 4
                    lCompetences.Clear()
                    lCompetences.Add(iComp)
                Case Else
            End Select

        End If
        ' An empty value becomes "0" through implicit conversion, so option 0 is preselected when
        ' it is offered, for example on a new record.
        If COMPETENCEVALUE.Equals("") Then COMPETENCEVALUE = 0

        ' When the edited record is the login's own (the employee numbers match), every option
        ' except the current one is disabled, so administrators cannot change their own level.
        ' SYAINNOVALUE is filled only by the stored-record load, so on inserts and postbacks the
        ' comparison is against an empty string.
        If _dc_loginADM(ADM.sSyainNo).Equals(SYAINNOVALUE) Then
            For Each i In lCompetences
                ' For example, with levels {1, 2} and a current value of "1", option 1 is SELECTED
                ' and option 2 is rendered disabled.
                buf &= clsCommon.gTab(12) & "<OPTION VALUE=""" & i.ToString() & """ " &
                    IIf(COMPETENCEVALUE.Equals(i.ToString()) = True, "SELECTED", "disabled = """"") &
                    ">" & clsCommon.getCompName(i) & "</OPTION>" & vbCrLf
            Next
        Else
            For Each i In lCompetences
                ' For someone else's record every option stays selectable, and only the current
                ' value is marked SELECTED.
                buf &= clsCommon.gTab(12) & "<OPTION VALUE=""" & i.ToString() & """ " &
                    IIf(COMPETENCEVALUE.Equals(i.ToString()) = True, "SELECTED", "") &
                    ">" & clsCommon.getCompName(i) & "</OPTION>" & vbCrLf
            Next
        End If

        COMPETENCE = buf


        ' The list markers are cleared, so the competence select is always shown.
        setReplace_Value("%COMPETENCE_LIST_S%", "")
        setReplace_Value("%COMPETENCE_LIST_E%", "")

        setReplace_Value("%COMPETENCE%", COMPETENCE)

    End Sub

    ''' <summary>
    ''' When the login organization's lMultiApproval is "1", an approval-level select offers levels
    ''' 1 up to lMultiApprovalLvl. Otherwise a hidden lApproval of 0 is posted.
    ''' </summary>
    Private Sub Approval_set()

        If dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
            '一般社員制御コメント解除
            Dim i As Integer
            Dim iApprovalLvl As Integer

            APPROVAL &= clsCommon.gTab(9) & "<div class=""form-group"" id=""tr_approval"">" & vbCrLf
            APPROVAL &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_ApprovalLevelWithColon%</label>" & vbCrLf             '承認区分
            APPROVAL &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            APPROVAL &= clsCommon.gTab(11) & "<select id=""radius"" name=""lApproval"" class=""form-control"">" & vbCrLf
            ' Int32.Parse throws on a missing or non-numeric level. For example, level 3 gives
            ' options 1, 2 and 3, and an APPROVALVALUE of "2" marks option 2 selected. The insert
            ' default "0" matches no option, so the browser shows the first one.
            iApprovalLvl = Int32.Parse(dc_loginOGM("lMultiApprovalLvl"))
            For i = 1 To iApprovalLvl
                APPROVAL &= clsCommon.gTab(12) & "<option value=""" & i & """" _
                    & IIf(APPROVALVALUE.Equals(i.ToString()) = True, " selected", "") & ">" & i & "</option>" & vbCrLf
            Next
            APPROVAL &= clsCommon.gTab(11) & "</select>" & vbCrLf
            APPROVAL &= clsCommon.gTab(10) & "</div>" & vbCrLf
            APPROVAL &= clsCommon.gTab(9) & "</div>" & vbCrLf
        Else
            APPROVAL &= clsCommon.gTab(9) & "<INPUT TYPE=""hidden"" NAME=""lApproval"" value = 0>" & vbCrLf
        End If

        setReplace_Value("%APPROVAL%", APPROVAL)

    End Sub

    ''' <summary>
    ''' With ADM_Contact ON, adds a contact box of at most 100 characters and client checks that it
    ''' is filled and no longer than 100. Otherwise both placeholders receive empty text.
    ''' </summary>
    Private Sub Contact_set()

        Dim buf_Contact As String = String.Empty
        Dim buf_check As String = String.Empty

        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_Contact).Equals("ON") Then

            buf_Contact &= clsCommon.gTab(9) & "<div class=""form-group"" id=""tr_contact"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_Contact%</label>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control""  MAXLENGTH=""100"" SIZE=""50"" NAME=""sContact"" VALUE=""" & Web.HttpUtility.HtmlEncode(CONTACTVALUE) & """>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "</div>" & vbCrLf
            buf_Contact &= clsCommon.gTab(9) & "</div>" & vbCrLf

            ' 連絡先必須チェック
            buf_check &= clsCommon.gTab(4) & "//連絡先必須チェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if (rtn) {" & vbCrLf
            ' Required check, then the length check below, each gated on rtn so only the first
            ' failure is reported.
            buf_check &= clsCommon.gTab(5) & "rtn = InputCheck(document.frm.sContact, ""%ADM_str_Contact%"");" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf

            ' 連絡先桁数チェック
            buf_check &= clsCommon.gTab(4) & "//連絡先桁数チェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if (rtn) {" & vbCrLf
            buf_check &= clsCommon.gTab(5) & "rtn = InputStrLengthChk(document.frm.sContact, ""%ADM_str_Contact%"", 100);" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf

        End If

        setReplace_Value("%CONTACT%", buf_Contact)
        setReplace_Value("%CONTACT_CHECK%", buf_check)

    End Sub

    ''' <summary>
    ''' Same pattern for the Windows ID with a 30-character limit. Only the length is checked, so
    ''' the field may stay blank.
    ''' </summary>
    Private Sub WindowsID_set()

        Dim buf_Contact As String = String.Empty
        Dim buf_check As String = String.Empty

        If clsSettingXML._dcXMLValue(ConfigKeys.WindowsID).Equals("ON") Then

            buf_Contact &= clsCommon.gTab(9) & "<div class=""form-group"" id=""tr_windowsid"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_WindowsID%</label>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control""  MAXLENGTH=""30"" SIZE=""50"" NAME=""sWindowsID"" VALUE=""" & Web.HttpUtility.HtmlEncode(WINDOWSIDVALUE) & """>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "</div>" & vbCrLf
            buf_Contact &= clsCommon.gTab(9) & "</div>" & vbCrLf

            ' WindowsID桁数チェック
            buf_check &= clsCommon.gTab(4) & "//WindowsID桁数チェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if (rtn) {" & vbCrLf
            buf_check &= clsCommon.gTab(5) & "rtn = InputStrLengthChk(document.frm.sWindowsID, ""%ADM_str_WindowsID%"", 30);" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf

        End If

        setReplace_Value("%WINDOWSID%", buf_Contact)
        setReplace_Value("%WINDOWSID_CHECK%", buf_check)
    End Sub

    ''' <summary>
    ''' With MYPlusKyotenMaster ON, adds a required base-code box of at most 50 characters with
    ''' matching client checks.
    ''' </summary>
    Private Sub KyotenCode_set()

        Dim buf_Contact As String = ""
        Dim buf_check As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then

            buf_Contact &= clsCommon.gTab(9) & "<div class=""form-group"" id=""tr_windowsid"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_KyotenCode%</label>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control""  MAXLENGTH=""50"" SIZE=""50"" NAME=""sKyotenCode"" VALUE=""" & Web.HttpUtility.HtmlEncode(KyotenCodeValue) & """>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "</div>" & vbCrLf
            buf_Contact &= clsCommon.gTab(9) & "</div>" & vbCrLf

            ' KyotenCode必須チェック
            buf_check &= clsCommon.gTab(4) & "if (rtn) {" & vbCrLf
            buf_check &= clsCommon.gTab(5) & "rtn = InputCheck(document.frm.sKyotenCode, ""%ADM_str_KyotenCode%"");" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf

            ' KyotenCode桁数チェック
            buf_check &= clsCommon.gTab(4) & "if (rtn) {" & vbCrLf
            buf_check &= clsCommon.gTab(5) & "rtn = InputStrLengthChk(document.frm.sKyotenCode, ""%ADM_str_KyotenCode%"", 50);" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf


        End If
        setReplace_Value("%KyotenCode%", buf_Contact)
        setReplace_Value("%KyotenCode_CHECK%", buf_check)
    End Sub
    ''' <summary>
    ''' With MYPlusMobile ON, adds a mobile-number box of at most 50 characters without any client
    ''' check.
    ''' </summary>
    Private Sub Keitai_set()

        Dim buf_Contact As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusMobile).Equals("ON") Then

            buf_Contact &= clsCommon.gTab(9) & "<div class=""form-group"" id=""tr_mobile"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_Keitai%</label>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control""  MAXLENGTH=""50"" SIZE=""50"" NAME=""sKeitai"" VALUE=""" & Web.HttpUtility.HtmlEncode(KeitaiValue) & """>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "</div>" & vbCrLf
            buf_Contact &= clsCommon.gTab(9) & "</div>" & vbCrLf

        End If
        setReplace_Value("%Keitai%", buf_Contact)
    End Sub

    ''' <summary>
    ''' The LINE ID box appears when either MYPlusLINEID or BI_LINEID is ON. It allows 100
    ''' characters and has no client check.
    ''' </summary>
    Private Sub LineID_set()

        Dim buf_Contact As String = ""
        Dim flagShow As Boolean = False

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusLINEID).Equals("ON") Then
            flagShow = True
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.BI_LINEID).Equals("ON") Then
            flagShow = True
        End If

        If flagShow Then

            buf_Contact &= clsCommon.gTab(9) & "<div class=""form-group"" id=""tr_lineid"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_LineID%</label>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            buf_Contact &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control""  MAXLENGTH=""100"" SIZE=""50"" NAME=""sLineID"" VALUE=""" & Web.HttpUtility.HtmlEncode(LineIDValue) & """>" & vbCrLf
            buf_Contact &= clsCommon.gTab(10) & "</div>" & vbCrLf
            buf_Contact &= clsCommon.gTab(9) & "</div>" & vbCrLf

        End If
        setReplace_Value("%LineID%", buf_Contact)
    End Sub


    ''' <summary>
    ''' Renders the next-login password-change radios from CHANGEPASSVALUE.
    ''' </summary>
    Private Sub changePass_set()

        SELECT_CHANGEPASSVALUE.AddRange(New String() {"", ""})

        ' Only "0" checks the no-update radio. Any other value, including a blank on a postback,
        ' checks the update radio. New records start at "0" from Value_Set.
        If CHANGEPASSVALUE.Equals("0") Then
            SELECT_CHANGEPASSVALUE(0) = "CHECKED"
        Else
            SELECT_CHANGEPASSVALUE(1) = "CHECKED"
        End If

        CHANGEPASS &= clsCommon.gTab(9) & " <div class=""form-group"">" & vbCrLf     'パス変更区分の表示
        CHANGEPASS &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_NextLoginChangePassword%</label>" & vbCrLf
        CHANGEPASS &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
        CHANGEPASS &= clsCommon.gTab(11) & "<div class=""formbox-radio-inline"">" & vbCrLf
        ' The radio with id rdoChangePass0 posts 1 and rdoChangePass1 posts 0. The slot indices
        ' follow the posted value, not the id.
        CHANGEPASS &= clsCommon.gTab(12) & "<label class=""label-radio"" for=""rdoChangePass0""><input type=""radio"" name=""changePass"" id=""rdoChangePass0"" value=""1"" " & SELECT_CHANGEPASSVALUE(1) & ">%ADM_str_Update%</label>" & vbCrLf
        CHANGEPASS &= clsCommon.gTab(12) & "<label class=""label-radio"" for=""rdoChangePass1""><input type=""radio"" name=""changePass"" id=""rdoChangePass1"" value=""0"" " & SELECT_CHANGEPASSVALUE(0) & ">%ADM_str_NoUpdate%</label>" & vbCrLf
        CHANGEPASS &= clsCommon.gTab(11) & "</div>" & vbCrLf
        CHANGEPASS &= clsCommon.gTab(10) & "</div>" & vbCrLf
        CHANGEPASS &= clsCommon.gTab(9) & "</div>" & vbCrLf

        setReplace_Value("%CHANGEPASS%", CHANGEPASS)

    End Sub

    ''' <summary>
    ''' Renders the login-restriction control and its related script, depending on
    ''' NotLoginRestriction, the login's level and Edit_Mode.
    ''' </summary>
    Private Sub notLogin_set()

        SELECT_NOT_LOGIN.AddRange(New String() {"", ""})

        ' Only "0" selects the OFF slot. A blank value selects ON, but insert mode below ignores
        ' these slots and checks OFF.
        If NOTLOGINVALUE.Equals("0") Then
            SELECT_NOT_LOGIN(0) = "CHECKED"
        Else
            SELECT_NOT_LOGIN(1) = "CHECKED"
        End If

        ' Without NotLoginRestriction ON, no notLogin or lastLoginDate field is produced at all.
        If clsSettingXML._dcXMLValue(ConfigKeys.NotLoginRestriction).Equals("ON") Then
            '権限
            Dim iComp As Integer = CInt(dc_loginADM(ADM.iCompetence))

            ' Levels 2 and 3 get visible radios. Update mode carries the current choice and the
            ' last login date. Insert mode disables ON, checks OFF and posts an empty last login
            ' date.
            Select Case iComp
                Case 2, 3     'コーポレートの場合
                    NOT_LOGIN &= clsCommon.gTab(9) & " <div class=""form-group"">" & vbCrLf
                    NOT_LOGIN &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_Restriction%</label>" & vbCrLf
                    NOT_LOGIN &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
                    NOT_LOGIN &= clsCommon.gTab(11) & "<div class=""formbox-radio-inline"">" & vbCrLf
                    '操作
                    Select Case Edit_Mode
                        Case "U"          'Update
                            NOT_LOGIN &= clsCommon.gTab(12) & "<label class=""label-radio""><input type=""radio"" name=""notLogin"" id=""notLogin1"" value=""1"" " & SELECT_NOT_LOGIN(1) & ">%ADM_str_NotLoginON%</label>" & vbCrLf
                            NOT_LOGIN &= clsCommon.gTab(12) & "<label class=""label-radio""><input type=""radio"" name=""notLogin"" id=""notLogin0"" value=""0"" " & SELECT_NOT_LOGIN(0) & ">%ADM_str_NotLoginOFF%</label>" & vbCrLf
                            NOT_LOGIN &= clsCommon.gTab(12) & "<input type=""hidden"" name=""lastLoginDate"" value=""" & Web.HttpUtility.HtmlEncode(LASTLOGINDATE) & """>"
                        Case "I"
                            NOT_LOGIN &= clsCommon.gTab(12) & "<label class=""label-radio""><input type=""radio"" name=""notLogin"" id=""notLogin1"" value=""1"" disabled=""true"">%ADM_str_NotLoginON%</label>" & vbCrLf
                            NOT_LOGIN &= clsCommon.gTab(12) & "<label class=""label-radio""><input type=""radio"" name=""notLogin"" id=""notLogin0"" value=""0"" CHECKED>%ADM_str_NotLoginOFF%</label>" & vbCrLf
                            NOT_LOGIN &= clsCommon.gTab(12) & "<input type=""hidden"" name=""lastLoginDate"" value="""">"
                    End Select
                    NOT_LOGIN &= clsCommon.gTab(11) & "</div>" & vbCrLf
                    NOT_LOGIN &= clsCommon.gTab(10) & "</div>" & vbCrLf
                    NOT_LOGIN &= clsCommon.gTab(9) & "</div>" & vbCrLf
                ' Other levels cannot change the restriction. Update resends the stored notLogin
                ' value and last login date in hidden inputs; insert posts 0 and an empty date.
                Case Else           '代理店管理者・サービスセンタの場合
                    'Updateの場合は現在の設定項目を作成
                    Select Case Edit_Mode
                        Case "U"          'Update
                            NOT_LOGIN &= clsCommon.gTab(9) & "<input type=""hidden"" name=""notLogin"" id=""notLogin0"" value=""" & Web.HttpUtility.HtmlEncode(NOTLOGINVALUE) & """>"
                            NOT_LOGIN &= clsCommon.gTab(9) & "<input type=""hidden"" name=""lastLoginDate"" value=""" & Web.HttpUtility.HtmlEncode(LASTLOGINDATE) & """>"
                        Case "I"
                            NOT_LOGIN &= clsCommon.gTab(9) & "<input type=""hidden"" name=""notLogin"" id=""notLogin0"" value=""0"">"
                            NOT_LOGIN &= clsCommon.gTab(9) & "<input type=""hidden"" name=""lastLoginDate"" value="""">"
                    End Select

            End Select
        End If

        ' For level 2 and 3 logins in update mode, a script fragment reacts to the competence
        ' select. Selected index 2 or 3 forces OFF and disables ON; any other index re-enables ON
        ' and clears OFF. It tests the option position, so it depends on the order produced by
        ' setCOMPETENCE and on the notLogin0/notLogin1 elements being present.
        Select Case CInt(dc_loginADM(ADM.iCompetence))
            Case 2, 3
                'javascript制御部
                Select Case Edit_Mode
                    Case "U"          'Update
                        CHANGENOTLOGIN &= "var sCompetence" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(3) & "var iSelectNum" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(3) & "sCompetence = document.frm.iCompetence;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(3) & "iSelectNum = sCompetence.selectedIndex;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(3) & "switch(iSelectNum){" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(4) & "case 2:" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(4) & "case 3:" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(5) & "document.getElementById('notLogin0').checked = true;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(5) & "document.getElementById('notLogin1').disabled = true;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(5) & "break;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(4) & "default:" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(5) & "document.getElementById('notLogin0').checked = false;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(5) & "document.getElementById('notLogin1').disabled = false;" & vbCrLf
                        CHANGENOTLOGIN &= clsCommon.gTab(3) & "}" & vbCrLf
                    Case "I"
                End Select
        End Select

        setReplace_Value("%CHANGENOTLOGIN%", CHANGENOTLOGIN)

        setReplace_Value("%NOT_LOGIN%", NOT_LOGIN)

    End Sub

    ''' <summary>
    ''' Emits a statement that ORs requiredCheck with true when IPPAN_REQUIRED is ON. This can only
    ''' turn the flag on, never clear it.
    ''' </summary>
    Private Sub ippan_Required()


        If clsSettingXML._dcXMLValue(ConfigKeys.IPPAN_REQUIRED).Equals("ON") Then
            REQUIREDCHECK = "requiredCheck = requiredCheck || true"
        Else
            REQUIREDCHECK = "requiredCheck = requiredCheck || false"
        End If


        setReplace_Value("%REQUIREDCHECK%", REQUIREDCHECK)
    End Sub

    ''' <summary>
    ''' Apply-flow radios, shown when EnableApplyFlow allows it for the login organization's values.
    ''' Multiple approval is checked by default.
    ''' </summary>
    Private Sub ApplyFlow_set(ByRef dcEditADM As Dictionary(Of String, String))
        Dim strADM_ApplyFlow As String = ""
        If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) = True Then
            '一般社員制御コメント解除

            Dim iChecked As String() = {"checked", ""}
            ' Direct order is preselected only when the data has competence "0" and iApplyFlow
            ' "1". On a new record dcEditADM is empty, so the multiple-approval radio stays
            ' checked. On a postback the posted values decide.
            If dcEditADM.ContainsKey(ADM.iCompetence) AndAlso dcEditADM.ContainsKey(ADM.iApplyFlow) Then
                If dcEditADM(ADM.iCompetence) = "0" And dcEditADM(ADM.iApplyFlow) = "1" Then
                    iChecked(0) = ""
                    iChecked(1) = "checked"
                End If
            End If
            strADM_ApplyFlow &= "<div class=""form-group"" id=""tr_applyflow"">" & vbCrLf

            strADM_ApplyFlow &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">承認フロー<BR>（一般社員のみ有効）</label>" & vbCrLf
            strADM_ApplyFlow &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            strADM_ApplyFlow &= clsCommon.gTab(11) & "<div class=""formbox-radio-inline"">" & vbCrLf

            strADM_ApplyFlow &= clsCommon.gTab(12) & "<label class=""label-radio"" for=""rdoApplyFlow0""><input type=""radio"" name=""iApplyFlow"" id=""rdoApplyFlow0"" value=""0"" " & iChecked(0) & ">多重承認</label>" & vbCrLf
            strADM_ApplyFlow &= clsCommon.gTab(12) & "<label class=""label-radio"" for=""rdoApplyFlow1""><input type=""radio"" name=""iApplyFlow"" id=""rdoApplyFlow1"" value=""1"" " & iChecked(1) & ">直接発注</label>" & vbCrLf

            strADM_ApplyFlow &= clsCommon.gTab(11) & "</div>" & vbCrLf
            strADM_ApplyFlow &= clsCommon.gTab(10) & "</div>" & vbCrLf
            strADM_ApplyFlow &= clsCommon.gTab(9) & "</div>" & vbCrLf
        End If

        setReplace_Value("%ApplyFlow%", strADM_ApplyFlow)

    End Sub

    ''' <summary>
    ''' Insert and update apply the same rule. Any other mode always returns to ADM_Search.aspx.
    ''' </summary>
    Private Sub BACKURL_set()

        Select Case Edit_Mode
            Case "I"
                ' An empty or non-local backPage returns to ADM_Search.aspx. Any other value is
                ' used as given, HTML-encoded when written out.
                If Me.Item("backPage").Equals("") OrElse Not IsLocalBackPage(Me.Item("backPage")) Then
                    BACK_URL = "ADM_Search.aspx"
                Else
                    ' The untrimmed request value is kept, while IsLocalBackPage judged its
                    ' trimmed form.
                    BACK_URL = Me.Item("backPage")
                End If

            Case "U"

                If Me.Item("backPage").Equals("") OrElse Not IsLocalBackPage(Me.Item("backPage")) Then
                    BACK_URL = "ADM_Search.aspx"
                Else
                    BACK_URL = Me.Item("backPage")
                End If

            Case Else
                BACK_URL = "ADM_Search.aspx"
        End Select

        ' Encoded on output, because BACK_URL may hold request text.
        setReplace_Value("%BACK_URL%", Web.HttpUtility.HtmlEncode(BACK_URL))

    End Sub

    Private Function IsLocalBackPage(ByVal sUrl As String) As Boolean
        ' Trim removes surrounding whitespace first, so " //host" is refused in the same way as
        ' "//host".
        Dim s As String = sUrl.Trim()
        For Each c As Char In s
            ' Any control character, such as a tab or newline inside the text, refuses the value
            ' outright.
            If Char.IsControl(c) Then Return False
        Next
        ' A leading "//", "/\" or "\" could be read as a host reference, so these forms are
        ' refused before the scheme test.
        If s.StartsWith("//") OrElse s.StartsWith("/\") OrElse s.StartsWith("\") Then Return False
        Dim iEnd As Integer = s.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        Dim sHead As String = If(iEnd >= 0, s.Substring(0, iEnd), s)
        Return Not sHead.Contains(":")
    End Function

    ''' <summary>
    ''' Slot 0 is checked for "0" and for any unexpected value; slot 1 only for "1". For example, a
    ''' blank value on a new record checks slot 0.
    ''' </summary>
    Private Sub iRecvAplyMail_set()
        SELECT_IRECVAPLYMAILVALUE.AddRange(New String() {"", ""})
        Select Case RECVAPLYMAILVALUE
            Case "0"
                SELECT_IRECVAPLYMAILVALUE(0) = "CHECKED"
            Case "1"
                SELECT_IRECVAPLYMAILVALUE(1) = "CHECKED"
            Case Else
                SELECT_IRECVAPLYMAILVALUE(0) = "CHECKED"
        End Select

        setReplace_Value("%select_irecvaplymailvalue(0)%", SELECT_IRECVAPLYMAILVALUE(0))
        setReplace_Value("%select_irecvaplymailvalue(1)%", SELECT_IRECVAPLYMAILVALUE(1))


    End Sub

    ''' <summary>
    ''' Writes the server's current date in the current culture's short format.
    ''' </summary>
    Protected Sub setChangePassDate()

        'パスワード変更画面から遷移した時の日付を格納
        setReplace_Value("%changePassDate%", DateTime.Now.ToShortDateString())


    End Sub

    Protected Sub OfficeCode_set()
        Dim buf_OfficeCode As String = String.Empty
        Dim buf_check As String = String.Empty

        ' Must match the condition in Value_Set that loads OFFICECODEVALUE from a stored record.
        ' On a postback the value comes from the request.
        If (clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") AndAlso _dc_loginOGM(OGM.lADMNewADDLink).Equals("1")) Or (clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") AndAlso _dc_loginOGM(OGM.lApplyKanriID).Equals("1")) Then
            buf_OfficeCode &= clsCommon.gTab(4) & "<div class=""form-group"">" & vbCrLf
            buf_OfficeCode &= clsCommon.gTab(4) & "<label class=""col-md-3 control-label"">オフィスコード</label>" & vbCrLf             'オフィスコード
            buf_OfficeCode &= clsCommon.gTab(4) & "<div class=""col-md-9"">" & vbCrLf
            buf_OfficeCode &= clsCommon.gTab(4) & "<input type=""text"" class=""ime_on form-control "" maxlength=""50"" size=""50"" name=""sOfficeCode"" value=""" & Web.HttpUtility.HtmlEncode(OFFICECODEVALUE) & """><br>" & vbCrLf
            buf_OfficeCode &= clsCommon.gTab(4) & "</div>" & vbCrLf
            buf_OfficeCode &= clsCommon.gTab(4) & "</div>" & vbCrLf

            ' Client checks: the field is required, alphanumeric within 50 characters and free of
            ' semicolons, each gated on rtn.
            buf_check &= clsCommon.gTab(4) & "//オフィスコード必須チェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if ( rtn )" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "{" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "rtn = InputCheck( document.frm.sOfficeCode, ""%ADMlinkADR_str_OfficeCode%"");" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf

            buf_check &= clsCommon.gTab(4) & "//オフィスコードアルファニューメリックチェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if ( rtn )" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "{" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "rtn = InputStrAlNumChk( document.frm.sOfficeCode, ""%ADMlinkADR_str_OfficeCode%"", 50);" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf

            buf_check &= clsCommon.gTab(4) & "//オフィスコードセミコロン含有チェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if ( rtn )" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "{" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "rtn = InputStrNotSemiCoronChk( document.frm.sOfficeCode, ""%ADMlinkADR_str_OfficeCode%"");" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf
        End If

        setReplace_Value("%OFFICECODE%", buf_OfficeCode)
        setReplace_Value("%OFFICECODE_CHECK%", buf_check)

    End Sub

    ''' <summary>
    ''' Enabled by the value "1", not "ON" like most switches in this page.
    ''' </summary>
    Private Sub YosanCode_Set()

        YOSANCODE = ""
        YOSANCODE_CHECK = ""
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.ADM_YosanCode)=" & clsSettingXML._dcXMLValue(ConfigKeys.ADM_YosanCode))
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_YosanCode) = "1" Then

            YOSANCODE &= clsCommon.gTab(9) & "<div class=""form-group"">" & vbCrLf
            YOSANCODE &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"" for=""radius"">%ADM_str_YosanCode%</label>" & vbCrLf
            YOSANCODE &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            ' The box allows 100 characters, and the checks below require it and limit it to
            ' alphanumerics within 100.
            YOSANCODE &= clsCommon.gTab(11) & "<input type=""text"" class=""form-control"" MAXLENGTH=""100"" SIZE=""12"" NAME=""sYosanCode"" VALUE=""" & Web.HttpUtility.HtmlEncode(sYosanCodeValue) & """>" & vbCrLf
            YOSANCODE &= clsCommon.gTab(10) & "</div>" & vbCrLf
            YOSANCODE &= clsCommon.gTab(9) & "</div>" & vbCrLf

            'チェック処理
            YOSANCODE_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
            YOSANCODE_CHECK &= clsCommon.gTab(2) & "rtn = InputCheck( document.frm.sYosanCode, ""%ADM_str_YosanCode%"", 100);" & vbCrLf
            YOSANCODE_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf

            '予算コード付加制限チェック　開発要望_No.436 対応-----------------------------
            YOSANCODE_CHECK &= clsCommon.gTab(1) & "if(rtn){" & vbCrLf
            YOSANCODE_CHECK &= clsCommon.gTab(2) & "rtn = InputStrAlNumChk( document.frm.sYosanCode, ""%ADM_str_YosanCode%"", 100);" & vbCrLf
            YOSANCODE_CHECK &= clsCommon.gTab(1) & "}" & vbCrLf

        End If
        setReplace_Value("%YOSANCODE_CHECK%", YOSANCODE_CHECK)
        setReplace_Value("%YOSANCODE%", YOSANCODE)

    End Sub

    Protected Sub QRCode_set()
        Dim buf_QRCode As String = ""
        Dim buf_check As String = ""

        ' Enabled by ADM_QRCode "1". The box allows 50 characters.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCode).Equals("1") Then
            buf_QRCode &= clsCommon.gTab(4) & "<div class=""form-group"">" & vbCrLf
            buf_QRCode &= clsCommon.gTab(4) & "<label class=""col-md-3 control-label"">QRコード</label>" & vbCrLf
            buf_QRCode &= clsCommon.gTab(4) & "<div class=""col-md-9"">" & vbCrLf
            buf_QRCode &= clsCommon.gTab(4) & "<input type=""text"" class=""ime_on form-control "" maxlength=""50"" size=""50"" name=""sQRCode"" value=""" & Web.HttpUtility.HtmlEncode(QRCODE_VALUE) & """><br>" & vbCrLf
            buf_QRCode &= clsCommon.gTab(4) & "</div>" & vbCrLf
            buf_QRCode &= clsCommon.gTab(4) & "</div>" & vbCrLf

            buf_check &= clsCommon.gTab(4) & "//QRコード桁数チェック" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "if ( rtn )" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "{" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "rtn = InputStrLengthChk( document.frm.sQRCode, ""%ADM_str_QRCode%"");" & vbCrLf
            buf_check &= clsCommon.gTab(4) & "}" & vbCrLf
        End If
        ' The replaced tokens include their surrounding HTML comment and '//' script-comment
        ' markers. When disabled the token disappears entirely; when enabled the box and its check
        ' replace the whole comment.
        setReplace_Value("<!-- %QRCODE% -->", buf_QRCode)
        setReplace_Value("//%QRCODE_CHECK%", buf_check)
    End Sub

    Protected Sub ADMExpansion_set()
        Dim _s As String = "<!--"
        Dim _e As String = "-->"
        Dim _s_ps As String = "/*"
        Dim _e_ps As String = "*/"

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion))
        ' Value placeholders are replaced only when the section is enabled. When it is disabled
        ' they remain inside the commented-out part.
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion).Equals("1") Then
            _s = ""
            _e = ""
            _s_ps = ""
            _e_ps = ""

            setReplace_Value("%sFirstName_Value%", Web.HttpUtility.HtmlEncode(sFirstName_Value))
            setReplace_Value("%sLastName_Value%", Web.HttpUtility.HtmlEncode(sLastName_Value))
            setReplace_Value("%sJigyosho_Value%", Web.HttpUtility.HtmlEncode(sJigyosho_Value))
            setReplace_Value("%sBiko_Value%", Web.HttpUtility.HtmlEncode(sBiko_Value))
            setReplace_Value("%sSoshiki2_Value%", Web.HttpUtility.HtmlEncode(sSoshiki2_Value))
            setReplace_Value("%sSoshiki4_Value%", Web.HttpUtility.HtmlEncode(sSoshiki4_Value))
            setReplace_Value("%sYakushoku_Value%", Web.HttpUtility.HtmlEncode(sYakushoku_Value))
            ' The mobile value comes from KeitaiValue, which both loaders fill from the sKeitai
            ' column.
            setReplace_Value("%sKeitai_Value%", Web.HttpUtility.HtmlEncode(KeitaiValue))
            setReplace_Value("%sTel_Value%", Web.HttpUtility.HtmlEncode(sTel_Value))
            setReplace_Value("%sFax_Value%", Web.HttpUtility.HtmlEncode(sFax_Value))
            setReplace_Value("%sDialIn_Value%", Web.HttpUtility.HtmlEncode(sDialIn_Value))
            setReplace_Value("%sYubin_Value%", Web.HttpUtility.HtmlEncode(sYubin_Value))
            setReplace_Value("%sAddress1_Value%", Web.HttpUtility.HtmlEncode(sAddress1_Value))
            setReplace_Value("%sAddress2_Value%", Web.HttpUtility.HtmlEncode(sAddress2_Value))
            setReplace_Value("%sJyochoSyainNo_Value%", Web.HttpUtility.HtmlEncode(sJyochoSyainNo_Value))

        End If
        setReplace_Value("%SOLNERO_ADMExpansionS%", _s)
        setReplace_Value("%SOLNERO_ADMExpansionE%", _e)

        setReplace_Value("%SOLNERO_ADMExpansionScS%", _s_ps)
        setReplace_Value("%SOLNERO_ADMExpansionScE%", _e_ps)

    End Sub

    ''' <summary>
    ''' With ADM_UraName "1", inserts a pair of 50-character boxes for sUraSei and sUraMei in place
    ''' of the commented %URA_NAME% token.
    ''' </summary>
    Protected Sub UraSei_set()
        Dim buf_UraSei As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_UraName).Equals("1") Then

            buf_UraSei &= clsCommon.gTab(9) & "<div class=""form-group"">" & vbCrLf
            buf_UraSei &= clsCommon.gTab(10) & "<label class=""col-md-3 control-label"">%ADM_str_UraName%</label>" & vbCrLf
            buf_UraSei &= clsCommon.gTab(10) & "<div class=""col-md-9"">" & vbCrLf
            buf_UraSei &= clsCommon.gTab(11) & "<div class=""input-pair-group"">" & vbCrLf                   '入力欄２つセット
            buf_UraSei &= clsCommon.gTab(12) & "<div class=""col-md-6"">" & vbCrLf
            ' The block carries %sUraSei_Value% and %sUraMei_Value% tokens instead of values. The
            ' two replacements at the end of this method supply the encoded values.
            buf_UraSei &= clsCommon.gTab(13) & "<input type=""text"" class=""ime_off form-control"" maxlength=""50"" size=""50"" name=""sUraSei"" value=""%sUraSei_Value%"" id="""" placeholder=""%ADM_str_UraSei%"">" & vbCrLf     '名前　姓
            buf_UraSei &= clsCommon.gTab(12) & "</div>" & vbCrLf
            buf_UraSei &= clsCommon.gTab(12) & "<div class=""col-md-6"">" & vbCrLf
            buf_UraSei &= clsCommon.gTab(13) & "<input type=""text"" class=""ime_off form-control"" maxlength=""50"" size=""50"" name=""sUraMei"" value=""%sUraMei_Value%"" id="""" placeholder=""%ADM_str_UraMei%"">" & vbCrLf     '名前　名
            buf_UraSei &= clsCommon.gTab(12) & "</div>" & vbCrLf
            buf_UraSei &= clsCommon.gTab(11) & "</div>" & vbCrLf
            buf_UraSei &= clsCommon.gTab(10) & "</div>" & vbCrLf
            buf_UraSei &= clsCommon.gTab(9) & "</div>" & vbCrLf

        End If

        setReplace_Value("<!-- %URA_NAME% -->", buf_UraSei)
        ' These value replacements are registered whether or not the block was added.
        setReplace_Value("%sUraSei_Value%", Web.HttpUtility.HtmlEncode(sUraSei_Value))
        setReplace_Value("%sUraMei_Value%", Web.HttpUtility.HtmlEncode(sUraMei_Value))
    End Sub
End Class
