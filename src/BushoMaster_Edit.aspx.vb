' Renders the busho master edit form, in insert mode or edit mode, by filling placeholders in
' BushoMaster_Edit.html. mainProc turns away mobile clients and disqualified competence levels,
' then calls set_FocusOnload, set_sID and setValue in turn. One rule shapes how the organization
' is handled. When the MakeSideBushoMasterMente setting is "ON" and the login's organization ID is
' "0", the organization is an entered or displayed field and the template's organization block is
' shown; otherwise the record is tied to the login's own organization. setValue takes its values
' from the request when sessionFlg is set, uses blanks in insert mode, or reads them from the
' database in edit mode.
Option Strict On

Imports BizCardWEB.clsCommon

Public Class BushoMaster_Edit
    Inherits BizCardWEB.Edit_PageBase

    ''' <summary>
    ''' Maps column names to values for the record being shown; it is rebuilt on each setValue call.
    ''' </summary>
    Dim dc_EditBushoMaster As Dictionary(Of String, String)
    ''' <summary>
    ''' Holds what goes into %sOrgaID%: an input box, the encoded value with a hidden field, or the
    ''' login's organization ID as text.
    ''' </summary>
    Protected ORGAID As String = String.Empty
    ''' <summary>
    ''' Holds the client-side script for %ORGAIDCHECK%; it stays empty except when the
    ''' organization-managing user is inserting.
    ''' </summary>
    Protected ORGAID_CHECK As String = String.Empty
    ''' <summary>
    ''' ORGAID_S/ORGAID_E and HIDEORGAID_S/HIDEORGAID_E wrap template blocks in HTML comment
    ''' markers, so only one of the two organization blocks is rendered.
    ''' </summary>
    Protected ORGAID_S As String = String.Empty
    Protected ORGAID_E As String = String.Empty
    Protected HIDEORGAID_S As String = String.Empty
    Protected HIDEORGAID_E As String = String.Empty
    ''' <summary>
    ''' Holds the organization list text from makeOrgaList; it is filled only for the
    ''' organization-managing user.
    ''' </summary>
    Protected sCheckOrgaIDStr As String = String.Empty

    Public Overrides Sub mainProc()
        HTMLFileName = "BushoMaster_Edit.html"

        ' accParam 3.6
        If Me.isMobile Then
            Me.mobileError()
            Exit Sub
        End If
        '//権限チェック
        Dim bolCompetenceFlg As Boolean = False
        Try
            Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case 0
                    ' 表示
                    bolCompetenceFlg = True
                Case 2, 5
                    ' データチェック
                    If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        bolCompetenceFlg = True
                    End If
                Case 1
                    '表示不可
                    bolCompetenceFlg = True
                Case 4
                    '閲覧のみ（物理削除出来ず）
                    bolCompetenceFlg = True
            End Select

        Catch ex As Exception
            bolCompetenceFlg = True
        End Try

        If bolCompetenceFlg Then
            Me.notCompetenceError()
        End If

        set_FocusOnload()
        set_sID()

        setValue()

    End Sub

    Protected Sub set_FocusOnload()

        If Me.isMode_I Then
            ' Only the organization-managing user in insert mode gets focus on the organization
            ' field, because only that user types it.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblBushoMaster.sOrgaID)
            Else
                setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblBushoMaster.sID)
            End If
        Else
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblBushoMaster.sID)
        End If

    End Sub
    Private Sub set_sID()

        Dim Text As String = ""
        Dim ReadOnly_Class As String = ""

        If Me.isMode_I Then
            '新規モードの場合

            Text += "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""16"" SIZE=""12"" NAME=""sID"" VALUE=""%sID_VALUE%"">" & vbCrLf
        Else
            ' Outside insert mode the key is shown as text and posted back through a hidden field,
            ' so it is not editable in the form.
            Text += "%sID_VALUE%" & _
                "<INPUT TYPE=""hidden"" NAME=""sID"" VALUE=""%sID_VALUE%"">" & vbCrLf

            ReadOnly_Class = " read-only"

        End If

        setReplace_Value("%READONLY_CLASS%", ReadOnly_Class)
        setReplace_Value("%sID%", Text)

    End Sub

    Protected Sub setValue()

        dc_EditBushoMaster = New Dictionary(Of String, String)

        Dim dTableDB As New clsDataTable(tblBushoMaster.tablename, DBConnection)

        ' On a return trip every table column is refilled from the request, so entered values are
        ' redisplayed.
        If sessionFlg Then

            For Each sColName In dTableDB.GetColumns

                dc_EditBushoMaster.Add(sColName, Me(sColName))

            Next
            ORGAID = dc_loginADM(ADM.sOrgaID)

        Else

            If Me.isMode_I Then
                '新規モードの場合

                dc_EditBushoMaster.Add(tblBushoMaster.sID, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sOmoteData1, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sOmoteData2, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sOmoteData3, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sOmoteData4, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sUraData1, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sUraData2, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sUraData3, "")
                dc_EditBushoMaster.Add(tblBushoMaster.sUraData4, "")

                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    ORGAID = "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""16"" SIZE=""12"" NAME=""sOrgaID"" VALUE="""">" & vbCrLf
                Else
                    ORGAID = dc_loginADM("sOrgaID")
                End If

            Else
                '編集モードの場合

                Dim sKey As New Dictionary(Of String, String)

                ' The organization-managing user locates the row by every table key from the
                ' request; other users are pinned to their own organization ID, so only rows of
                ' that organization are read.
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    For Each sPKname In dTableDB.GetTableKey
                        sKey.Add(sPKname, Me(sPKname))
                    Next
                Else
                    sKey.Add(tblBushoMaster.sOrgaID, dc_loginOGM(OGM.sOrgaID))
                    sKey.Add(tblBushoMaster.sID, Me(tblBushoMaster.sID))
                End If

                dTableDB.DBSelect(dTableDB.createWhere(sKey, False, True, True, False), "", "", Nothing, 0, True)

                ' The selected row becomes the dictionary that the placeholders below read from.
                dc_EditBushoMaster = dTableDB.getRow2dc(Nothing)

                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    ORGAID = Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sOrgaID).ToString) & _
                                        "<INPUT TYPE=""hidden"" NAME=""sOrgaID"" VALUE=""" & Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sOrgaID).ToString) & """>" & vbCrLf
                Else
                    ORGAID = dc_loginADM(ADM.sOrgaID)
                End If

            End If
        End If

        setReplace_Value("%sOrgaID%", ORGAID)
        ' Every field value is HTML-encoded before it is placed in the page.
        setReplace_Value("%sID_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sID)))
        setReplace_Value("%sOmoteData1_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sOmoteData1)))
        setReplace_Value("%sOmoteData2_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sOmoteData2)))
        setReplace_Value("%sOmoteData3_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sOmoteData3)))
        setReplace_Value("%sOmoteData4_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sOmoteData4)))
        setReplace_Value("%sUraData1_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sUraData1)))
        setReplace_Value("%sUraData2_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sUraData2)))
        setReplace_Value("%sUraData3_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sUraData3)))
        setReplace_Value("%sUraData4_VALUE%", Web.HttpUtility.HtmlEncode(dc_EditBushoMaster(tblBushoMaster.sUraData4)))



        setReplace_Value("%Edit_Mode%", Me("Edit_Mode"))


        ' By default the organization block is commented out and the other block is shown; the
        ' branch below swaps the two.
        ORGAID_S = "<!--"
        ORGAID_E = "--> "

        HIDEORGAID_S = ""
        HIDEORGAID_E = ""

        ORGAID_CHECK = ""
        sCheckOrgaIDStr = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            ORGAID_S = ""
            ORGAID_E = ""

            HIDEORGAID_S = "<!--"
            HIDEORGAID_E = "-->"

            If Me.isMode_I Then
                ' The injected script refuses organization ID "0" and then hands the value to
                ' OrgaIDCheck.
                ORGAID_CHECK = "if (rtn){if ( document.frm.sOrgaID.value== '0'){alert('%PTM_Msg_alert001%');rtn=false;}}"
                ORGAID_CHECK += vbCrLf & "if (rtn){rtn = OrgaIDCheck(document.frm.sOrgaID.value);}"
            End If
            sCheckOrgaIDStr = clsWebCommon.makeOrgaList(False, "", DBConnection, 1)
        End If

        setReplace_Value("%ORGAID_S%", ORGAID_S)
        setReplace_Value("%ORGAID_E%", ORGAID_E)
        setReplace_Value("%HIDE_ORGAID_S%", HIDEORGAID_S)
        setReplace_Value("%HIDE_ORGAID_E%", HIDEORGAID_E)
        setReplace_Value("%ORGAIDCHECK%", ORGAID_CHECK)
        setReplace_Value("%CheckOrgaIDStr%", sCheckOrgaIDStr)

    End Sub

End Class
