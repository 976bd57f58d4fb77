''' <summary>
''' Builds the address master search page: it blocks mobile access, checks the login's competence,
''' then fills the ADD_Search.html template by replacing %...% placeholders through
''' setReplace_Value. Request values are HTML-encoded before substitution, and radio states become
''' "checked" strings. Optional blocks are shown or hidden by setting their start and end markers to
''' "&lt;!--" and "--&gt;" or to empty strings. OrgaID_Set and Focus_OnloadSet test the same pair of
''' conditions (MakeSideADDMente "ON" and login organisation ID "0"), so the company ID input and
''' the initial focus stay in step. mainProc sets HTMLFileName before any of these fill-in steps
''' run.
''' </summary>
Public Class ADD_Search
    Inherits MasterSearch_pageBase

    Public Overrides Sub mainProc()
        'モバイルのアクセスを制限する。
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim isCompetenceErr As Boolean = False
        ' Integer.Parse throws on a missing or non-numeric competence, and the Catch treats that
        ' as no permission. Competence 0, 1 and 4 are always denied, 2 and 5 pass only when OGM
        ' iAddMasterFlg is "1", and any other number passes.
        Try
            Select Case Integer.Parse(_dc_loginADM(ADM.iCompetence))
                Case 0
                    isCompetenceErr = True
                Case 1, 4
                    isCompetenceErr = True

                Case 2, 5
                    'XML設定より営業所側追加モード以外で、営業所側で本メニューを実行した場合等、
                    '権限が無ければ権限外の表示を行う
                    If (Not _dc_loginOGM(OGM.iAddMasterFlg).Equals("1")) Then
                        isCompetenceErr = True
                    End If

                Case Else
            End Select
        Catch ex As Exception
            isCompetenceErr = True

        End Try

        ' The error is raised once, after the whole check, so a parse failure and a role denial
        ' take the same path.
        If (isCompetenceErr = True) Then
            notCompetenceError()
        End If

        Me.HTMLFileName = "ADD_Search.html"
        setValue()
        'MakeSideADDMenteがONの場合、法人コードの入力欄を作る
        OrgaID_Set()

        '追加4種の追加を行うかどうかの設定
        AddType_Set()

        'フォーカスセットをONLoadにて行うかの処理
        Focus_OnloadSet()
    End Sub
    ''' <summary>
    ''' 初期値設定処理(表示内容を設定)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub setValue()
        ' Each value is HTML-encoded before substitution, so characters such as < or & typed into
        ' a field show as text instead of being read as markup.
        setReplace_Value("%OFFICEIDVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sOfficeID)))
        setReplace_Value("%OFFICENAMEVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sOfficeName)))
        set_iSide()
        set_Type()
        setReplace_Value("%ADDNAMEVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sAddressNm1)))
        setReplace_Value("%YUBINVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sYubin1)))
        setReplace_Value("%ADD1VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sAddressA1)))
        setReplace_Value("%ADD2VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sAddressB1)))
        setReplace_Value("%ADD3VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sAddressC1)))
        setReplace_Value("%TEL1VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sTelA1)))
        setReplace_Value("%TEL2VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sTelB1)))
        setReplace_Value("%TEL3VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sFax1)))
        setReplace_Value("%TEL4VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sTelFaxD1)))
        setReplace_Value("%TEL5VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sTelFaxE1)))
        setReplace_Value("%TEL6VALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(tblAddMaster.sTelFaxF1)))
        ' SearchOrgaID is read by its literal request key, not by a tblAddMaster column, and it
        ' fills the company ID input that OrgaID_Set may reveal.
        Dim companyIdValue As String = System.Web.HttpUtility.HtmlEncode(Me.Item("SearchOrgaID"))
        clsLog.Debug("COMPANYIDVALUE = " & companyIdValue, Nothing)
        setReplace_Value("%COMPANYIDVALUE%", companyIdValue)
    End Sub
    ''' <summary>
    ''' iSide用タグ変換メソッド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub set_iSide()
        ' Slot 0 feeds %sidevalue_-1%, slot 1 feeds %sidevalue_0% and slot 2 feeds %sidevalue_1%.
        ' For example, lPrintSide 1 checks slot 2, and any value other than 0 or 1 checks the -1
        ' option.
        Dim side(2) As String
        side(0) = ""
        side(1) = ""
        side(2) = ""
        Select Case Me.Item(tblAddMaster.lPrintSide)
            Case 0
                side(1) = "checked"
            Case 1
                side(2) = "checked"
            Case Else
                side(0) = "checked"
        End Select
        setReplace_Value("%sidevalue_-1%", side(0))
        setReplace_Value("%sidevalue_0%", side(1))
        setReplace_Value("%sidevalue_1%", side(2))
    End Sub

    ''' <summary>
    ''' 4種の使用に関して
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub set_Type()
        Dim Type(3) As String
        Type(0) = ""
        Type(1) = ""
        Type(2) = ""
        Type(3) = ""
        ' The type value goes through string2int and back through CStr, so set_checked gets it in
        ' integer form. The four slots are read back by index after the call.
        clsWebCommon.set_checked(CStr(clsWebCommon.string2int(Me.Item(tblAddMaster.lType))), Type)
        setReplace_Value("%typevalue_0%", Type(0))
        setReplace_Value("%typevalue_1%", Type(1))
        setReplace_Value("%typevalue_2%", Type(2))
        setReplace_Value("%typevalue_3%", Type(3))
    End Sub

    ''' <summary>
    ''' MakeSideADDMenteがONの場合、法人コードの入力欄を生成する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OrgaID_Set()
        ' By default the company ID block is wrapped in an HTML comment, so it is hidden. Clearing
        ' both markers reveals it, only when MakeSideADDMente is "ON" and the login organisation
        ' ID is "0".
        Dim ORGAID_S As String = "<!--"
        Dim ORGAID_E As String = "-->"
        '営業所側のログイン以外で、法人コードを入力できるようにするiniファイルのON OFF
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") _
                    And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            '法人コードの入力を生成する
            ORGAID_S = ""
            ORGAID_E = ""
        End If
        setReplace_Value("%ORGAID_S%", ORGAID_S)
        setReplace_Value("%ORGAID_E%", ORGAID_E)
    End Sub
    ''' <summary>
    ''' 4種の使用に関して
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddType_Set()
        '追加種別のHTML要素設定
        Dim AddType1_S As String = ""
        Dim AddType2_S As String = ""
        Dim AddType3_S As String = ""

        Dim AddType1_E As String = ""
        Dim AddType2_E As String = ""
        Dim AddType3_E As String = ""


        ' Every add type is shown unless AddMasterSelectUseType is "ON". In that case a type whose
        ' OGM flag is "0" is commented out; for example, iUseAddType2 "0" turns %AddType2_S% and
        ' %AddType2_E% into "<!--" and "-->".
        If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectUseType).Equals("ON") Then
            If (_dc_loginOGM(OGM.iUseAddType1).Equals("0")) Then
                AddType1_S = "<!--"
                AddType1_E = "-->"
            End If
            If (_dc_loginOGM(OGM.iUseAddType2).Equals("0")) Then
                AddType2_S = "<!--"
                AddType2_E = "-->"
            End If
            If (_dc_loginOGM(OGM.iUseAddType3).Equals("0")) Then
                AddType3_S = "<!--"
                AddType3_E = "-->"
            End If

        End If

        setReplace_Value("%AddType1_S%", AddType1_S)
        setReplace_Value("%AddType2_S%", AddType2_S)
        setReplace_Value("%AddType3_S%", AddType3_S)

        setReplace_Value("%AddType1_E%", AddType1_E)
        setReplace_Value("%AddType2_E%", AddType2_E)
        setReplace_Value("%AddType3_E%", AddType3_E)
    End Sub
    Private Sub Focus_OnloadSet()
        ' The condition below matches OrgaID_Set, so SearchOrgaID becomes the focus target only
        ' when its input is uncommented. Otherwise focus goes to sOfficeID.
        Dim focusOnloadValue As String = "sOfficeID"

        'MakeSideADDMenteがONの場合、法人コードの入力欄を作る
        '営業所側のログイン以外で、法人コードを入力できるようにするiniファイルのON OFF
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") _
                    And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            '法人コードの入力を生成する
            focusOnloadValue = "SearchOrgaID"
        End If

        'フォーカスセット先の設定
        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", focusOnloadValue)
    End Sub
End Class
