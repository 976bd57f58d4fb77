' Builds browser-side input checks, a department search hook and default field values for the card
' edit page, all from configuration and database rows. checkCodeScriptMake reads the input-form
' rows into dbMakeInputForm, which it loads once and keeps on the page. It emits one
' InputCheckInstr call per checked field and substitutes the result into the page template through
' setReplace_Value, the same path set_BushoMasterSearch uses. TGS_UramenBusho_SetDataRow and
' set_UraSei write into a card DataRow passed by reference. set_UraSei also depends on dcMSDKey,
' which is shared page state set outside this file.
Partial Public Class Edit
    Inherits Master_PageBase

    Public Structure GNKQuotation
        Public sType As String
        Public level As String
        Public lID As String
    End Structure


    Protected Enum EbackMode
        edit
        list
        search
        login
    End Enum

    Protected Sub checkCodeScriptMake(ByRef dbmsd As clsMSDTable, ByRef row As DataRow)
        Dim data As New DataCheck_MSD
        data.Proc_init(dc_loginADM, dc_loginOGM, browserData)
        Dim dc As Dictionary(Of String, String) = dbmsd.getRow2dc(row)

        ' The form rows are fetched only on the first call and keyed by the print side of dbmsd's
        ' first row, so later calls reuse those rows even if a different side is passed. Rows are
        ' sorted by print side, then sort order.
        If IsNothing(dbMakeInputForm) Then
            dbMakeInputForm = New clsDataTable(MakeInputForm.tableName, DBConnection)
            Dim dcKey As New Dictionary(Of String, String)
            dcKey.Add(MakeInputForm.sOrgaID, Me(MSD.sOrgaID))
            dcKey.Add(MakeInputForm.lPrintSide, dbmsd.TableValue.Rows(0)(MSD.lPrintSide))
            dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(dcKey, False, True), MakeInputForm.lPrintSide & "," & MakeInputForm.lSort)
        End If

        ' The layout (.lof) files are looked up under cgi\patternstd\ in the logged-in
        ' organization's folder, and the path ends with a backslash.
        Dim sRiyouPath As String = clsWebCommon.getBaseDirectory & "cgi\patternstd\" & _dc_loginADM(ADM.sOrgaID) & "\"

        Dim sReturnValue As String = ""
        Dim sCodeCheck As String = ""
        Dim sLofName As String = ""
        Dim sInputCheckCode As String = ""

        sLofName = clsCommon.getLOF(sRiyouPath, dc)

        ' With no layout name, nothing is generated and the placeholder is not replaced at all,
        ' unlike the empty-string replacement made when no row qualifies.
        If Not sLofName = "" Then
            Dim lofItemList As List(Of String)
            lofItemList = clsLofCommon.getLofItemList(sRiyouPath & sLofName & ".lof")
            Dim i As Long = 0
            For i = 0 To dbMakeInputForm.TableValue.Rows.Count - 1
                If Not dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.codeCheck).ToString.Equals("0") Then

                    Dim cnt As Long = 0
                    Dim sName As String = ""
                    ' Busho and Biko are chosen without consulting the layout, and only for the
                    ' front side (lPrintSide "0") when the row's isHidden is "0". Name and Rubi
                    ' qualify if either their surname or given-name field is in the layout. Any
                    ' other column must appear in the layout by its exact name.
                    Select Case dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sColumn).ToString
                        Case MSD.sBusho
                            If dbmsd.TableValue.Rows(0)(MSD.lPrintSide).ToString.Equals("0") And dbMakeInputForm.TableValue.Rows(i).Item("isHidden").ToString.Equals("0") Then
                                sName = MSD.sBusho
                            End If
                        Case MSD.sBiko
                            If dbmsd.TableValue.Rows(0)(MSD.lPrintSide).ToString.Equals("0") And dbMakeInputForm.TableValue.Rows(i).Item("isHidden").ToString.Equals("0") Then
                                sName = MSD.sBiko
                            End If
                        Case "Rubi"
                            For cnt = 0 To lofItemList.Count - 1
                                If MSD.sRubiSei = lofItemList(cnt) Then
                                    sName = "Rubi"
                                    Exit For
                                ElseIf MSD.sRubiMei = lofItemList(cnt) Then
                                    sName = "Rubi"
                                    Exit For
                                End If
                            Next
                        Case "Name"
                            For cnt = 0 To lofItemList.Count - 1
                                If MSD.sNameSei = lofItemList(cnt) Then
                                    sName = "Name"
                                    Exit For
                                ElseIf MSD.sNameMei = lofItemList(cnt) Then
                                    sName = "Name"
                                    Exit For
                                End If
                            Next
                        Case Else
                            For cnt = 0 To lofItemList.Count - 1
                                If dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sColumn) = lofItemList(cnt) Then
                                    sName = dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sColumn)
                                    Exit For
                                End If

                            Next
                    End Select
                    clsLog.Debug(dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sColumn).ToString & "=" & sName)

                    ' An empty sName means the column is not on this layout, so no script is
                    ' written for it.
                    If sName.Length > 0 Then
                        Dim sInputCheckScript As String = ""
                        Dim sCodeInput As String = ""
                        ' codeCheck 1, 2 and 3 select ZenAlp, ZenMark and Hankana, and any other
                        ' non-zero value, such as 4, falls to ZenNum.
                        Select Case dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.codeCheck)
                            Case 1
                                sCodeInput = "ZenAlp"
                            Case 2
                                sCodeInput = "ZenMark"
                            Case 3
                                sCodeInput = "Hankana"
                            Case Else
                                sCodeInput = "ZenNum"
                        End Select

                        ' The message is the group name, then a full-width colon only when both
                        ' parts are non-empty, then the view name. For example, group "Address"
                        ' and view "Line1" give "Address：Line1", while an empty group gives just
                        ' "Line1".
                        Dim sMess As String = ""
                        sMess = dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sGroupName)
                        If dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sGroupName).ToString.Length > 0 And dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sViewName).ToString.Length > 0 Then
                            sMess = sMess & "："
                        End If
                        sMess = sMess & dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sViewName)

                        ' Name checks two fields and Rubi checks ten fields when the
                        ' organization's iModeOfRubi is "1", otherwise two. Every other column
                        ' checks the single field named by sName. Each emitted line returns false
                        ' at the first failing field, so the order of the form rows sets the order
                        ' of the checks.
                        Select Case dbMakeInputForm.TableValue.Rows(i)(MakeInputForm.sColumn).ToString
                            Case "Name"
                                sInputCheckScript = "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sNameSei & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sNameMei & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                            Case "Rubi"
                                If _dc_loginOGM(OGM.iModeOfRubi).ToString.Equals("1") Then
                                    sInputCheckScript = "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi1 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi2 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi3 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi4 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi5 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi6 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi7 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi8 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi9 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubi10 & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                Else
                                    '16.4.14
                                    sInputCheckScript = "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubiSei & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf
                                    sInputCheckScript = sInputCheckScript & "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & MSD.sRubiMei & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf

                                End If
                            Case Else
                                sInputCheckScript = "bRtn= InputCheckInstr(""" & sMess & """,document.frm." & sName & ",""" & sCodeInput & """,true); if(bRtn== false){ return false;}" & vbCrLf

                        End Select
                        ' The extra line break leaves a blank line between the blocks of different
                        ' form rows.
                        sInputCheckCode = sInputCheckCode & sInputCheckScript & vbCrLf
                    End If
                End If
            Next
            setReplace_Value("@INPUTCHECKCODE_PROC@", sInputCheckCode)
        End If

    End Sub

    ''' <summary>
    ''' Three gates must all pass before anything is injected: the BushoMaster setting is "1", the
    ''' side is not the front, and the organization's iBushoMaster is "1". Both the target and
    ''' search strings must also be non-empty. The target text in the page is then replaced by the
    ''' search script.
    ''' </summary>
    Protected Sub set_BushoMasterSearch(ByVal sPrintSide As String)
        ' 部署マスタを検索allowSyain
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") = False Then
            Exit Sub
        End If

        ' 表の場合検索しない
        clsLog.Debug("sPrintSide=" & sPrintSide)
        ' The string is compared numerically, so "1" and "01" both exit here.
        If sPrintSide = 1 Then Exit Sub

        ' 許可されていない場合検索しない
        clsLog.Debug("dc_loginOGM(OGM.iBushoMaster)=" & dc_loginOGM(OGM.iBushoMaster))
        If dc_loginOGM(OGM.iBushoMaster).ToString <> "1" Then Exit Sub

        Dim sTargetStr As String = clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Edit_SearchTargetStr)
        Dim sSearchStr As String = clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Edit_SearchStr)

        clsLog.Debug("sTargetStr=" & sTargetStr)
        clsLog.Debug("sSearchStr=" & sSearchStr)

        If sTargetStr.Length > 0 And sSearchStr.Length > 0 Then
            ' The mode is fixed to "E" for this edit page.
            sSearchStr = sSearchStr.Replace("%MODE%", "E")
            ' %Token% becomes the literal text +document.frm.Token.value, so the configured script
            ' must put the placeholder where a JavaScript string concatenation can take it and
            ' read the token when the script runs.
            Dim sTokenStr As String = "+" & "document.frm.Token.value"
            sSearchStr = sSearchStr.Replace("%Token%", sTokenStr)

            setReplace_Value(sTargetStr, sSearchStr)
        End If
    End Sub


    ''' <summary>
    ''' Looks up the department by organization and code and copies its five back-side data values
    ''' into the card row. When no department matches, the row is left unchanged. Only the first
    ''' matching row is used.
    ''' </summary>
    Protected Sub TGS_UramenBusho_SetDataRow(ByRef rowMSD As DataRow, sBushoCode As String)

        Dim dbBusyo As New clsDataTable(tblBushoMaster.tablename)
        Dim dcKey As New Dictionary(Of String, String)
        dcKey.Add(tblBushoMaster.sOrgaID, rowMSD(MSD.sOrgaID))
        dcKey.Add(tblBushoMaster.sID, sBushoCode)
        Dim iRtn As Integer = dbBusyo.DBSelectCount(dbBusyo.createWhere(dcKey))
        clsLog.Debug("iRtn=" & iRtn)
        If iRtn = 0 Then
            Exit Sub
        End If

        dbBusyo.DBSelect(dbBusyo.createWhere(dcKey))

        ' Indexes run from 0 to 5, and slot 0 stays empty so that slot n holds sUraDatan.
        Dim sUraData(5) As String
        sUraData(1) = dbBusyo.TableValue.Rows(0)(tblBushoMaster.sUraData1)
        sUraData(2) = dbBusyo.TableValue.Rows(0)(tblBushoMaster.sUraData2)
        sUraData(3) = dbBusyo.TableValue.Rows(0)(tblBushoMaster.sUraData3)
        sUraData(4) = dbBusyo.TableValue.Rows(0)(tblBushoMaster.sUraData4)
        sUraData(5) = dbBusyo.TableValue.Rows(0)(tblBushoMaster.sUraData5)

        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Column).Length > 0 Then
            ' BushoMaster_Column is a list of "x,column" entries separated by "|". Only the part
            ' after the comma is used, and the i-th entry receives sUraData(i+1). For example,
            ' "a,sTel|b,sFax" sets sTel from sUraData1 and sFax from sUraData2, so at most five
            ' entries fit.
            Dim sColumn() As String = Split(clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Column), "|")
            Dim i As Long = -1
            For i = 0 To sColumn.Count - 1
                Dim sStr() As String = Split(sColumn(i), ",")
                rowMSD(sStr(1)) = sUraData(i + 1)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills default names or address text from the logged-in administrator only when ADM_UraName
    ''' is "1" and no card record exists yet under dcMSDKey. Existing records are never overwritten
    ''' here.
    ''' </summary>
    Protected Sub set_UraSei(dbMSD As clsMSDTable, ByRef rowMSD As DataRow)

        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_UraName).Equals("1") Then
            ' For the back side, the surname always comes from sUraSei. The given name comes from
            ' sUraMei unless ADM_UraNameNotUraSei is "1", in which case the empty branch keeps the
            ' row's current given name.
            If rowMSD(MSD.lPrintSide) = "1" Then
                '7.10
                Dim msdCount As Integer = dbMSD.DBSelectCount(dbMSD.createWhere(dcMSDKey))
                clsLog.Debug("msdCount : " & msdCount.ToString())
                If msdCount = 0 Then
                    rowMSD(MSD.sNameSei) = dc_loginADM(ADM.sUraSei)
                    ' 11.9
                    If clsSettingXML._dcXMLValue(ConfigKeys.ADM_UraNameNotUraSei).Equals("1") Then

                    Else
                        clsLog.Debug("rowMSD(MSD.sNameMei)=" & rowMSD(MSD.sNameMei))
                        rowMSD(MSD.sNameMei) = dc_loginADM(ADM.sUraMei)
                        clsLog.Debug("rowMSD(MSD.sNameMei)=" & rowMSD(MSD.sNameMei))
                    End If


                End If
            End If

            clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.ADM_UraNameSetOmtAddNm3)=" & clsSettingXML._dcXMLValue(ConfigKeys.ADM_UraNameSetOmtAddNm3))
            ' For the front side with ADM_UraNameSetOmtAddNm3 "1", sAddressNm3 takes the
            ' administrator's sUraMei under the same no-record condition.
            If clsSettingXML._dcXMLValue(ConfigKeys.ADM_UraNameSetOmtAddNm3).Equals("1") Then
                If rowMSD(MSD.lPrintSide) = "0" Then
                    '7.10
                    Dim msdCount As Integer = dbMSD.DBSelectCount(dbMSD.createWhere(dcMSDKey))
                    clsLog.Debug("msdCount : " & msdCount.ToString())
                    If msdCount = 0 Then
                        clsLog.Debug("rowMSD(MSD.sAddressNm3)=" & rowMSD(MSD.sAddressNm3))
                        rowMSD(MSD.sAddressNm3) = dc_loginADM(ADM.sUraMei)
                        clsLog.Debug("rowMSD(MSD.sAddressNm3)=" & rowMSD(MSD.sAddressNm3))
                    End If

                End If
            End If
        End If

    End Sub

End Class
