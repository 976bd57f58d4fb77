' Builds the add/edit form for one address-master row by filling template placeholders. mainProc
' gates access by authority level, then calls set_OfficeID, set_FocusOnload, setValue and
' AddType_Set in turn, each pushing values through setReplace_Value. setValue takes the field
' values from the posted form after a failed input check, from defaults for a new row, or from the
' database for an existing row, and HTML-encodes them. Company-wide users (MakeSideADDMente ON and
' login organisation "0") get a visible organisation ID, its client-side check script and an
' organisation list; for other users those blocks are commented out.
Imports BizCardWEB.clsDataTable
Imports ClosedXML.Excel

Public Class ADD_Edit
    Inherits Edit_PageBase

    ''' <summary>
    ''' ORGAID holds raw markup or text for %sOrgaID%: an empty input box, the encoded ID with a
    ''' hidden field, or the login organisation ID.
    ''' </summary>
    Protected ORGAID As String = String.Empty                                          'ORGAID
    Protected ORGAID_CHECK As String = String.Empty                                    '組織ID用の入力チェック
    ''' <summary>
    ''' Each _S/_E pair is either empty or a pair of HTML comment markers, which shows or hides a
    ''' template block; ORGAID_CHECK and sCheckOrgaIDStr carry script only for company-wide users.
    ''' </summary>
    Protected ORGAID_S As String = String.Empty
    Protected ORGAID_E As String = String.Empty
    Protected HIDEORGAID_S As String = String.Empty
    Protected HIDEORGAID_E As String = String.Empty
    Protected sCheckOrgaIDStr As String = String.Empty
    '-----------------------------------------------------------
    'メイン処理
    '-----------------------------------------------------------
    Public Overrides Sub mainProc()
        '登録・編集するhtml
        HTMLFileName = "ADD_Edit.html"

        'スマホチェック
        If isMobile() Then
            mobileError()
        End If
        ' Access is refused for general, approver and proxy-applicant users, for administrators
        ' whose organisation has an iAddMasterFlg other than "1", and when the authority value is
        ' not an integer.
        Dim bcheck As Boolean = False
        Try
            Select Case Integer.Parse(_dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    bcheck = True
                Case clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei
                    bcheck = True
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    If (Not _dc_loginOGM(OGM.iAddMasterFlg).Equals("1")) Then
                        bcheck = True
                    End If
            End Select
        Catch ex As Exception
            bcheck = True
        End Try
        If bcheck = True Then
            notCompetenceError()
        End If
        'オフィスID設定
        set_OfficeID()
        '初期表示にフォーカス設定
        set_FocusOnload()

        'セット処理
        setValue()
        '------------ADDタイプ設定-----------------------
        AddType_Set()
    End Sub

    ''' <summary>
    ''' 新規時のフォーカス設定
    ''' </summary>
    Protected Sub set_FocusOnload()
        ' Only a new entry by a company-wide user puts the initial focus on the organisation ID
        ' box; every other case focuses the office name.
        If isMode_I Then
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblAddMaster.sOrgaID)
            Else
                setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblAddMaster.sOfficeName)
            End If
        Else
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblAddMaster.sOfficeName)
        End If
    End Sub

    '----------------------------------------------------------
    'セット処理
    '----------------------------------------------------------
    Protected Sub setValue()
        Dim dictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim cTable As New clsDataTable(tblAddMaster.tableName, DBConnection)
        ' sessionFlg marks a return after a failed input check: every table column is refilled
        ' from the posted values, so the user's entries survive.
        If sessionFlg Then
            '入力チェックエラー時（値を保持する）
            For Each col As String In cTable.GetColumns()
                dictionary.Add(col, Me(col))
            Next
        Else
            If isMode_I Then
                '新規時（初期値を設定する）
                dictionary.Add(tblAddMaster.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                'ADDOn且つ全社ADDユーザならセレクト表示にする
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    ' A company-wide user types the organisation ID into an empty box; other users
                    ' see their login organisation ID.
                    ORGAID = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""16"" SIZE=""12"" NAME=""sOrgaID"" VALUE="""">" & vbCrLf
                Else
                    ORGAID = dc_loginADM("sOrgaID")
                End If
                dictionary.Add(tblAddMaster.sOfficeID, "")
                dictionary.Add(tblAddMaster.sOfficeName, "")
                dictionary.Add(tblAddMaster.lPrintSide, "0")
                ' The type defaults to 1. With AddMasterSelectUseType ON, the checks run for 3,
                ' then 2, then 1, so the lowest enabled type wins: types 2 and 3 enabled and 1 not
                ' gives "2", and none enabled keeps "1".
                dictionary.Add(tblAddMaster.lType, "1") '利用タイプ
                If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") = True Then
                    If (_dc_loginOGM(OGM.iUseAddType3) = "1") Then
                        dictionary.Item(tblAddMaster.lType) = "3"
                    End If
                    If (_dc_loginOGM(OGM.iUseAddType2) = "1") Then
                        dictionary.Item(tblAddMaster.lType) = "2"
                    End If
                    If (_dc_loginOGM(OGM.iUseAddType1) = "1") Then
                        dictionary.Item(tblAddMaster.lType) = "1"
                    End If
                End If
                dictionary.Add(tblAddMaster.lSort, "0")
                dictionary.Add(tblAddMaster.sAddressNm1, "")
                dictionary.Add(tblAddMaster.sYubin1, "")
                dictionary.Add(tblAddMaster.sAddressA1, "")
                dictionary.Add(tblAddMaster.sAddressB1, "")
                dictionary.Add(tblAddMaster.sAddressC1, "")
                dictionary.Add(tblAddMaster.sTelA1, "")
                dictionary.Add(tblAddMaster.sTelB1, "")
                dictionary.Add(tblAddMaster.sFax1, "")
                dictionary.Add(tblAddMaster.sTelFaxD1, "")
                dictionary.Add(tblAddMaster.sTelFaxE1, "")
                dictionary.Add(tblAddMaster.sTelFaxF1, "")
            Else
                'アップデート時
                Dim cTable2 As New Dictionary(Of String, String)
                ' DBの主キーからデータ取得
                ' 主キー意外の値でも取得できる毎に注意(Trimとか大文字に変換の場合)

                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    ' A company-wide user looks up by every table key in the request. Other users
                    ' always take the organisation part from _dc_loginOGM(OGM.sOrgaID), so only the office
                    ' ID comes from the posted row.
                    For Each col As String In cTable.GetTableKey()
                        cTable2.Add(col, Me(col))
                    Next
                Else
                    cTable2.Add(tblAddMaster.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    cTable2.Add(tblAddMaster.sOfficeID, Me(tblAddMaster.sOfficeID))
                End If

                ' The key condition selects the stored row, and getRow2dc replaces the dictionary
                ' with its column values, so every placeholder below reads the stored data.
                cTable.DBSelect(cTable.createWhere(cTable2), "", "", Nothing, 0, True)
                dictionary = cTable.getRow2dc()
                'ADDOn且つ全社ADDユーザならセレクト表示にする
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    ' In edit mode the organisation ID is shown encoded, with a hidden field so
                    ' the same key is posted back.
                    ORGAID = System.Web.HttpUtility.HtmlEncode(dictionary.Item("sOrgaID").ToString()) + "<INPUT TYPE=""hidden"" NAME=""sOrgaID"" VALUE=""" + System.Web.HttpUtility.HtmlEncode(dictionary.Item("sOrgaID").ToString()) + """>" & vbCrLf
                Else
                    ORGAID = dc_loginADM("sOrgaID")

                End If
            End If
        End If
        ' Every free-text value is HTML-encoded before it goes into the template; ORGAID on the
        ' next line is inserted as it stands because it holds markup.
        setReplace_Value("%ORGAIDVALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sOrgaID)))
        setReplace_Value("%sOrgaID%", ORGAID)
        setReplace_Value("%OFFICEIDVALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sOfficeID)))
        setReplace_Value("%OFFICENAMEVALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sOfficeName)))
        Dim side() As String = {"", ""}
        ' lPrintSide and lType are parsed as integers, which throws on non-numeric values, and
        ' clsWebCommon.set_checked fills the array from that index. Only slots 1 to 3 of the type
        ' array are used, since types run from 1 to 3.
        clsWebCommon.set_checked(Integer.Parse(dictionary(tblAddMaster.lPrintSide)), side)
        setReplace_Value("%sidevalue_0%", side(0))
        setReplace_Value("%sidevalue_1%", side(1))
        Dim type() As String = {"", "", "", ""}
        clsWebCommon.set_checked(Integer.Parse(dictionary(tblAddMaster.lType)), type)
        setReplace_Value("%typevalue_1%", type(1))
        setReplace_Value("%typevalue_2%", type(2))
        setReplace_Value("%typevalue_3%", type(3))

        setReplace_Value("%SORTVALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.lSort)))
        setReplace_Value("%ADDNAMEVALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sAddressNm1)))
        setReplace_Value("%YUBINVALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sYubin1)))
        setReplace_Value("%ADD1VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sAddressA1)))
        setReplace_Value("%ADD2VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sAddressB1)))
        setReplace_Value("%ADD3VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sAddressC1)))
        setReplace_Value("%TEL1VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sTelA1)))
        setReplace_Value("%TEL2VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sTelB1)))
        setReplace_Value("%TEL3VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sFax1)))
        setReplace_Value("%TEL4VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sTelFaxD1)))
        setReplace_Value("%TEL5VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sTelFaxE1)))
        setReplace_Value("%TEL6VALUE%", System.Web.HttpUtility.HtmlEncode(dictionary(tblAddMaster.sTelFaxF1)))

        ' Edit_Mode is echoed from the request unencoded, so the posted form keeps the mode.
        setReplace_Value("%Edit_Mode%", Me("Edit_Mode"))

        ' By default the organisation-ID block is wrapped in HTML comment markers and the
        ' hidden-ID block is shown; company-wide users get the reverse.
        ORGAID_S = "<!--"
        ORGAID_E = "--> "
        HIDEORGAID_S = ""
        HIDEORGAID_E = ""
        ORGAID_CHECK = ""
        sCheckOrgaIDStr = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            ORGAID_S = ""
            ORGAID_E = ""
            HIDEORGAID_S = "<!--"
            HIDEORGAID_E = "-->"

            If (isMode_I = True) Then
                ' For new rows only, the client-side check rejects organisation ID "0" with an
                ' alert and then calls OrgaIDCheck; each step runs only while rtn is still true.
                ORGAID_CHECK = "if (rtn){if ( document.frm.sOrgaID.value== '0'){alert('%PTM_Msg_alert001%');rtn=false;}}"
                ORGAID_CHECK += vbCrLf & "if (rtn){rtn = OrgaIDCheck(document.frm.sOrgaID.value);}"
            End If

            '全社ADD使用したチェックの時
            sCheckOrgaIDStr = clsWebCommon.makeOrgaList(False, "", DBConnection, 1)
        End If
        '組織IDが表示なら以下の値で上書き
        setReplace_Value("%ORGAID_S%", ORGAID_S)
        setReplace_Value("%ORGAID_E%", ORGAID_E)
        setReplace_Value("%HIDE_ORGAID_S%", HIDEORGAID_S)
        setReplace_Value("%HIDE_ORGAID_E%", HIDEORGAID_E)
        setReplace_Value("%ORGAIDCHECK%", ORGAID_CHECK)
        setReplace_Value("%CheckOrgaIDStr%", sCheckOrgaIDStr)
    End Sub
    Private Sub set_OfficeID()
        Dim val As String = ""
        Dim readonly_class As String = ""
        ' A new row gets an editable office ID box. An existing row shows the ID with a hidden
        ' field and the read-only class, because setValue looks the row up by the posted office
        ' ID.
        If isMode_I Then
            val &= "<input type=""text"" class=""ime_off form-control""  MAXLENGTH=""50"" SIZE=""12"" NAME=""sOfficeID"" VALUE=""%OFFICEIDVALUE%"" >" & vbCrLf
        Else
            val &= "%OFFICEIDVALUE%<INPUT TYPE=""hidden"" NAME=""sOfficeID"" VALUE=""%OFFICEIDVALUE%"">" & vbCrLf
            readonly_class = " read-only"
        End If
        setReplace_Value("%READONLY_CLASS%", readonly_class)
        setReplace_Value("%OFFICEID%", val)
    End Sub

    '----------------------------------------------------------
    'ADDタイプ設定
    '----------------------------------------------------------
    Protected Sub AddType_Set()
        Dim AddType1_S = ""
        Dim AddType2_S = ""
        Dim AddType3_S = ""
        Dim AddType1_E = ""
        Dim AddType2_E = ""
        Dim AddType3_E = ""
        ' With AddMasterSelectUseType ON, each type whose organisation flag is "0" is hidden
        ' inside HTML comment markers; any other flag value, or the setting OFF, leaves that type
        ' shown.
        If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") = True Then
            If (_dc_loginOGM(OGM.iUseAddType1) = "0") Then
                AddType1_S = "<!--"
                AddType1_E = "-->"
            End If
            If (_dc_loginOGM(OGM.iUseAddType2) = "0") Then
                AddType2_S = "<!--"
                AddType2_E = "-->"
            End If
            If (_dc_loginOGM(OGM.iUseAddType3) = "0") Then
                AddType3_S = "<!--"
                AddType3_E = "-->"
            End If
        End If

        '利用タイプが表示なら以下の値で上書き
        setReplace_Value("%AddType1_S%", AddType1_S)
        setReplace_Value("%AddType2_S%", AddType2_S)
        setReplace_Value("%AddType3_S%", AddType3_S)
        setReplace_Value("%AddType1_E%", AddType1_E)
        setReplace_Value("%AddType2_E%", AddType2_E)
        setReplace_Value("%AddType3_E%", AddType3_E)
    End Sub
End Class
