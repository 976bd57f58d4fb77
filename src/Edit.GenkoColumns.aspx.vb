' Generates JavaScript fragments for the Edit page form and prepares new MSD rows.
' makeHTML_GenkoColumn reads the enabled-column settings for the row's organization, pattern and
' type. It emits either statements that clear and disable those fields, or checks that append a
' field's view name to the client variable sNeedMsg when the field is empty; the back-colour
' helpers also register the %Required_BackColor% replacement. makeHTML_W500 emits checks that
' alert and return false. insertMSDValue builds a fresh row from dcMSDKey and dcmsdADM, copying
' from the front-side record when editing the back side. setRowMSD2dcMSDForReference blanks
' selection-image names whose files are gone before copying a dictionary into the row.
Imports System.IO
Imports ClosedXML.Excel
Imports System.Net.Mail


Partial Public Class Edit
    Inherits Master_PageBase


    ''' <summary>
    ''' When sType is "0" the result clears and disables fields; any other sType produces
    ''' required-value checks. The result is JavaScript text indented with gTab(3)/gTab(4), built up
    ''' in sScript and returned.
    ''' </summary>
    Private Function makeHTML_GenkoColumn(ByRef rowMSD As DataRow, ByVal sType As String) As String
        Dim sHtml As String = ""

        Dim dbPTMEnableGeannkoColumn As New clsDataTable(tblPTMEnableGenkoColumn.tablename, DBConnection)
        Dim dbMakeInputForm As New clsDataTable(MakeInputForm.tableName, DBConnection)

        Dim dcRec As New Dictionary(Of String, String)
        Dim dcKey As New Dictionary(Of String, String)
        Dim sColumn As String
        Dim sColName As String
        Dim sScript As String = ""
        dcKey.Clear()
        ' Selects the enabled-column rows for the row's organization and pattern, filtered by
        ' sType.
        dcKey.Add(tblPTMEnableGenkoColumn.sOrgaID, rowMSD(MSD.sOrgaID))
        dcKey.Add(tblPTMEnableGenkoColumn.lID, rowMSD(MSD.lPatternID))
        dcKey.Add(tblPTMEnableGenkoColumn.lType, sType)
        dbPTMEnableGeannkoColumn.DBSelect(dbPTMEnableGeannkoColumn.createWhere(dcKey, False, True, True, False), "", "", Nothing, 0, True)

        dcKey.Clear()
        ' MakeInputForm rows for the organization and print side supply the display names
        ' (sViewName) used in the required-field messages.
        dcKey.Add(MakeInputForm.sOrgaID, rowMSD(MSD.sOrgaID))
        dcKey.Add(MakeInputForm.lPrintSide, rowMSD(MSD.lPrintSide))
        dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(dcKey, False, True, True, False), "", "", Nothing, 0, True)

        For Each rowPTMEnableGenko As DataRow In dbPTMEnableGeannkoColumn.TableValue.Rows
            sColumn = rowPTMEnableGenko(tblPTMEnableGenkoColumn.sColumn)
            sColName = sColumn
            ' Every disabling statement is wrapped in try/catch, so a field that is absent from
            ' the form does not stop the rest of the script.
            If sType = "0" Then
                If sColumn = "Name" Then
                    sScript = sScript & gTab(3) & "try{document.frm.sNameSei.value = """";}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm.sNameSei.disabled = true;}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm.sNameMei.value = """";}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm.sNameMei.disabled = true;}catch(e){}" & vbCrLf
                ElseIf sColumn = "Rubi" Then
                    ' With iModeOfRubi "1", Rubi is the ten fields Rubi1 to Rubi10; otherwise it
                    ' is the two fields sRubiSei and sRubiMei.
                    If _dc_loginOGM(OGM.iModeOfRubi) = "1" Then
                        For i As Integer = 1 To 10
                            sScript = sScript & gTab(3) & "try{document.frm.Rubi" & i & ".value = """";}catch(e){}" & vbCrLf
                            sScript = sScript & gTab(3) & "try{document.frm.Rubi" & i & ".disabled = true;}catch(e){}" & vbCrLf
                        Next
                    Else
                        sScript = sScript & gTab(3) & "try{document.frm.sRubiSei.value = """";}catch(e){}" & vbCrLf
                        sScript = sScript & gTab(3) & "try{document.frm.sRubiSei.disabled = true;}catch(e){}" & vbCrLf
                        sScript = sScript & gTab(3) & "try{document.frm.sRubiMei.value = """";}catch(e){}" & vbCrLf
                        sScript = sScript & gTab(3) & "try{document.frm.sRubiMei.disabled = true;}catch(e){}" & vbCrLf
                    End If

                ElseIf sColumn = "sPartsSentaku1" OrElse
                        sColumn = "sPartsSentaku2" OrElse
                        sColumn = "sPartsSentaku3" OrElse
                        sColumn = "sPartsSentaku4" Then

                    ' Takes the last character as the suffix, e.g. "sPartsSentaku3" gives
                    ' "SelectPartsSentaku3".
                    Dim sPartsColm As String="SelectPartsSentaku" & sColumn.Substring(sColumn.Length - 1, 1)
                    sScript = sScript & gTab(3) & "try{document.frm." & sPartsColm & ".value = """";}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm." & sPartsColm & ".disabled = true;}catch(e){}" & vbCrLf

                Else
                    ' Any other column may appear as the base field, as _00/_01 variants or as a
                    ' combo_<col>_1 select. All of them are cleared and disabled, and the combo is
                    ' reset to its first option.
                    sScript = sScript & gTab(3) & "try{document.frm." & sColumn & ".value = """";}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm." & sColumn & "_00.value = """";}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm." & sColumn & "_01.value = """";}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm." & sColumn & ".disabled = true;}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm." & sColumn & "_00.disabled = true;}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm." & sColumn & "_01.disabled = true;}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm.combo_" & sColumn & "_1.value = document.querySelector(""select[name='combo_" & sColumn & "_1'] option:first-child"").value;}catch(e){}" & vbCrLf
                    sScript = sScript & gTab(3) & "try{document.frm.combo_" & sColumn & "_1.disabled = true;}catch(e){}" & vbCrLf
                End If
            Else
                ' sColName starts as the raw column name and is replaced by the first
                ' MakeInputForm row whose sColumn matches. If none matches, the message shows the
                ' column name itself.
                For Each rowMIF As DataRow In dbMakeInputForm.TableValue.Rows
                    If sColumn = rowMIF("sColumn") Then
                        sColName = rowMIF("sViewName")
                        Exit For
                    End If
                Next

                If sColumn = "Name" Then
                    ' Name counts as missing only when both the surname and given-name fields are
                    ' empty.
                    sScript = sScript & gTab(3) & "if (document.frm.sNameSei.value == """" && document.frm.sNameMei.value == """"){" & vbCrLf
                    sScript = sScript & gTab(4) & "sNeedMsg = sNeedMsg + '" & sColName & "\n';" & vbCrLf
                    sScript = sScript & gTab(3) & "}" & vbCrLf
                ElseIf sColumn = "Rubi" Then
                    If _dc_loginOGM(OGM.iModeOfRubi) = "1" Then
                        ' Builds one condition joining the ten Rubi fields with &&, so the check
                        ' fires only when all ten are empty.
                        sScript = sScript & gTab(3) & "if ( "
                        For i As Integer = 1 To 10
                            If i <> 1 Then
                                sScript = sScript & " && "
                            End If
                            sScript = sScript & "document.frm.Rubi" & i & ".value == """""
                        Next
                        sScript = sScript & gTab(3) & "){" & vbCrLf
                        ' When a required back colour is configured, the check calls
                        ' NeedValueBackColorSetMonoRubi and appends its return value to sNeedMsg.
                        ' Otherwise the view name is appended directly.
                        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumnBackColor).Length > 0 Then
                            sScript = sScript & gTab(4) & RequiredMonoRubiBackColor(0) & vbCrLf
                        Else
                            sScript = sScript & gTab(4) & "sNeedMsg = sNeedMsg + '" & sColName & "\n';" & vbCrLf
                        End If
                        sScript = sScript & gTab(3) & "}" & vbCrLf
                    Else
                        sScript = sScript & gTab(3) & "if (document.frm.sRubiSei.value == """" && document.frm.sRubiMei.value == """"){" & vbCrLf
                        sScript = sScript & gTab(4) & "sNeedMsg = sNeedMsg + '" & sColName & "\n';" & vbCrLf
                        sScript = sScript & gTab(3) & "}" & vbCrLf
                    End If
                Else
                    ' The generic check reads only the base field's value, without try/catch.
                    sScript = sScript & gTab(3) & "if (document.frm." & sColumn & ".value == """"){" & vbCrLf
                    If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumnBackColor).Length > 0 Then
                        sScript = sScript & gTab(4) & RequiredBackColor(sColumn, sColName) & vbCrLf
                    Else
                        sScript = sScript & gTab(4) & "sNeedMsg = sNeedMsg + '" & sColName & "\n';" & vbCrLf
                    End If
                    sScript = sScript & gTab(3) & "}" & vbCrLf
                End If
            End If
        Next

        makeHTML_GenkoColumn = sScript

    End Function

    ''' <summary>
    ''' Returns a statement passing the field, its combo_&lt;col&gt;_1 select and a Select field to
    ''' NeedValueBackColorSet. Mid is 1-based, so the first character is dropped, e.g. "sBusho"
    ''' gives "document.frm.SelectBusho". Each call also sets the %Required_BackColor% replacement
    ''' as a side effect.
    ''' </summary>
    Private Function RequiredBackColor(ByVal sColumn As String, ByVal sColumnName As String)
        Dim sScript As String = ""

        Dim sObject As String = "document.frm." & sColumn
        Dim sComboObject As String = "document.frm.combo_" & sColumn & "_1"
        Dim sSelectObject As String = "document.frm.Select" & Mid(sColumn, 2)

        sScript = "sNeedMsg = sNeedMsg  + NeedValueBackColorSet(" & sObject & "," & sComboObject & "," & sSelectObject & ",'" & sColumnName & "');"

        ' In this file both helpers are called only when the setting is non-empty, so the #FFFFFF
        ' default is not reached from here.
        Dim sGenkoColumnBackColor As String = "#FFFFFF"
        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumnBackColor).Length > 0 Then
            sGenkoColumnBackColor = clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumnBackColor)
        End If

        setReplace_Value("%Required_BackColor%", sGenkoColumnBackColor)

        Return sScript
    End Function

    Private Function RequiredMonoRubiBackColor(ByVal iMode As Integer)
        Dim sScript As String = ""

        ' The mode is emitted as a quoted string; makeHTML_GenkoColumn passes 0, giving
        ' NeedValueBackColorSetMonoRubi('0').
        sScript = "sNeedMsg = sNeedMsg  + NeedValueBackColorSetMonoRubi('" & iMode & "');"

        Dim sGenkoColumnBackColor As String = "#FFFFFF"
        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumnBackColor).Length > 0 Then
            sGenkoColumnBackColor = clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumnBackColor)
        End If

        setReplace_Value("%Required_BackColor%", sGenkoColumnBackColor)

        Return sScript
    End Function

    ''' <summary>
    ''' Emits checks only when the current pattern's lW500 is "1". The first check limits how many
    ''' listed columns may be filled while the W500 column has a value. The second refuses a W500
    ''' value if the other print side's record already uses a W500 pattern with that column filled.
    ''' </summary>
    Private Function makeHTML_W500(ByRef rowMSD As DataRow) As String
        Dim sHtml As String = ""

        If dcPTM(PTM.lW500) = "1" Then
            Dim sW500Colm As String = clsSettingXML._dcXMLValue(ConfigKeys.W500SentakuImage)
            Dim lShikakuMax As Integer = dcPTM(PTM.lW500ShikakuMax)

            ' A maximum below 0 turns the count check off; 0 forbids any listed column.
            If lShikakuMax > -1 Then
                Dim sShikakuColm = clsSettingXML._dcXMLValue(ConfigKeys.W500DefColumn)

                Dim lstShikakuColm As New List(Of String)
                ' The default column list comes from the comma-separated W500DefColumn setting.
                lstShikakuColm.AddRange(sShikakuColm.Split(",").ToArray())
                sShikakuColm = clsSettingXML._dcXMLValue(ConfigKeys.DoubleLinePTMColumn)

                Dim sShikakuRec As String()
                ' DoubleLinePTMColumn is "org,pattern,col,col|..." entries. The first entry
                ' matching this row's organization and pattern replaces the default list with its
                ' columns from index 2 on. For example, "A,5,c1,c2" with org A and pattern 5
                ' yields [c1, c2].
                Dim sShikaku As String() = sShikakuColm.Split("|")
                For Each sRec As String In sShikaku
                    sShikakuRec = sRec.Split(",")
                    If sShikakuRec.Length > 1 AndAlso sShikakuRec(0) = rowMSD(MSD.sOrgaID) AndAlso sShikakuRec(1) = rowMSD(MSD.lPatternID) Then
                        lstShikakuColm.Clear()
                        For i As Integer = 2 To sShikakuRec.Count - 1
                            lstShikakuColm.Add(sShikakuRec(i))
                        Next

                        Exit For
                    End If
                Next

                sHtml = sHtml & gTab(1) & "var lShikaku = 0;" & vbCrLf


                Dim sErrMsg As String

                sHtml = sHtml & gTab(1) & "var sW500Image = """";" & vbCrLf
                ' If the W500 column is absent, sW500Image stays empty and the count check is
                ' skipped.
                sHtml = sHtml & gTab(1) & "try { sW500Image = document.frm." & sW500Colm & ".value; } catch(e){}" & vbCrLf
                sHtml = sHtml & gTab(1) & "if ( sW500Image != """" ) { " & vbCrLf
                For Each itm As String In lstShikakuColm
                    sHtml = sHtml & gTab(2) & "try { if ( document.frm." & itm & ".value != """" ) { lShikaku = lShikaku + 1;   } } catch( e ) { }" & vbCrLf
                Next

                ' For example, with a maximum of 2 and three listed columns filled, 3 > 2 raises
                ' the alert. The alert text differs when the maximum is 0.
                sHtml = sHtml & gTab(2) & "if ( lShikaku > " & lShikakuMax & "){" & vbCrLf

                If lShikakuMax = 0 Then
                    sErrMsg = "ホワイト500を使用する場合、資格名は入力出来ません。"
                Else
                    sErrMsg = "ホワイト500を使用する場合、資格名は最大" & lShikakuMax & "行まで入力可能です。"
                End If

                sHtml = sHtml & gTab(3) & "alert('" & sErrMsg & "');" & vbCrLf
                sHtml = sHtml & gTab(3) & "return false;" & vbCrLf
                sHtml = sHtml & gTab(2) & "}" & vbCrLf

                sHtml = sHtml & gTab(1) & "}" & vbCrLf
            End If


            ' Looks up the record with the same key on the opposite side: print side "0" queries
            ' "1", and any other value queries "0".
            Dim dc As New Dictionary(Of String, String)
            Dim dbMSD As New clsMSDTable("", DBConnection)
            dc.Add(MSD.sOrgaID, dcMSDKey(MSD.sOrgaID))
            dc.Add(MSD.sSyainNo, dcMSDKey(MSD.sSyainNo))
            dc.Add(MSD.sMeishiNo, dcMSDKey(MSD.sMeishiNo))
            dc.Add(MSD.lKigawari, dcMSDKey(MSD.lKigawari))
            dc.Add(MSD.lPrintSide, IIf(rowMSD(MSD.lPrintSide) = "0", "1", "0"))

            dbMSD.DBSelect(dbMSD.createWhere(dc, False, True, True, False), "", "", Nothing, 0, True)
            If dbMSD.TableValue.Rows.Count > 0 Then
                If dbMSD.TableValue.Rows(0)(sW500Colm).Trim() <> "" Then
                    Dim sPTMID As String = dbMSD.TableValue.Rows(0)(MSD.lPatternID)
                    Dim dcKey As New Dictionary(Of String, String)
                    Dim dbPTM As New clsDataTable(PTM.tableName, DBConnection)
                    dcKey.Add(PTM.sOrgaID, dcMSDKey(MSD.sOrgaID))
                    dcKey.Add(PTM.lID, sPTMID)
                    dbPTM.DBSelect(dbPTM.createWhere(dcKey, False, True, True, False), "", "", Nothing, 0, True)
                    If dbPTM.TableValue.Rows.Count > 0 Then
                        ' Only when the other side's own pattern also has lW500 "1" does this side
                        ' refuse a W500 value. The alert text comes from the W500ErrMsg setting.
                        If dbPTM.TableValue.Rows(0)(PTM.lW500) = "1" Then
                            sHtml = sHtml & gTab(1) & "if ( document.frm." & sW500Colm & ".value != """" ){" & vbCrLf
                            sHtml = sHtml & gTab(2) & "alert(""" & clsSettingXML._dcXMLValue(ConfigKeys.W500ErrMsg) & """);" & vbCrLf
                            sHtml = sHtml & gTab(2) & "return false;" & vbCrLf
                            sHtml = sHtml & gTab(1) & "}" & vbCrLf
                        End If
                    End If
                End If
            End If
        End If
        makeHTML_W500 = sHtml
    End Function

    ''' <summary>
    ''' Clears dbMSD's rows and replaces the caller's rowMSD (ByRef) with a new row. The new row
    ''' starts with every dcMSDKey value.
    ''' </summary>
    Protected Sub insertMSDValue(ByRef dbMSD As clsMSDTable, ByRef rowMSD As DataRow)
        dbMSD.TableValue.Rows.Clear()
        rowMSD = dbMSD.TableValue.NewRow()

        '■KeyをMSDにコピー
        For Each sKey As String In dcMSDKey.Keys
            rowMSD(sKey) = dcMSDKey(sKey)
        Next

        '表裏
        Dim sPrintSide As String = dcMSDKey(MSD.lPrintSide)
        clsLog.Debug("printSide=" & sPrintSide, Nothing)

        ' With iEditNewEmailRefFromADM = 1 the email comes from ADM. With DelAtMark = 1 only the
        ' part before the first "@" is kept: "a@b" gives "a", and text without "@" is kept whole.
        If _dc_loginOGM(OGM.iEditNewEmailRefFromADM) = 1 Then
            If _dc_loginOGM(OGM.DelAtMark) = 1 Then
                Dim m() As String = dcmsdADM(ADM.sEMail).Split("@")
                If m.Length > 0 Then
                    rowMSD(MSD.sEmail) = m(0)
                Else
                    rowMSD(MSD.sEmail) = dcmsdADM(ADM.sEMail)
                End If
            Else
                rowMSD(MSD.sEmail) = dcmsdADM(ADM.sEMail)
            End If
        Else
            rowMSD(MSD.sEmail) = ""
        End If

        ' The front side takes names from ADM and uses paper mode "0".
        If sPrintSide.Equals("0") = True Then
            rowMSD(MSD.sNameSei) = dcmsdADM(ADM.sNameSei)
            rowMSD(MSD.sNameMei) = dcmsdADM(ADM.sNameMei)
            rowMSD(MSD.lPAPR_MODE) = "0"
        Else

            '裏面の場合、最新の名刺プリント表面データからコピーする
            '■KeyをMSDにコピー
            dcMSDKey(MSD.lPrintSide) = "0"
            ' dcMSDKey's print side is switched to "0" here, and back to "1" afterwards, to read
            ' the front-side MSK record with the same key. dcMSDKey is shared page state, so the
            ' restore must follow.
            Dim dbMSDKey As New clsDataTable(tableNameList.MSK, DBConnection)
            dbMSDKey.DBSelect(dbMSDKey.createWhere(dcMSDKey, False, True, True, False), "", "", Nothing, 0, True)

            Dim rowMSDKey As DataRow
            Dim dcKey As Dictionary(Of String, String) = dbMSDKey.getRow2dc(rowMSDKey)
            For Each sKey As String In dcKey.Keys
                ' Only keys that are also columns of the MSD table are copied, so extra MSK
                ' columns are ignored.
                If dbMSD.GetColumns.Contains(sKey) Then
                    rowMSD(sKey) = dcKey(sKey)
                End If
            Next

            '■
            dcMSDKey(MSD.lPrintSide) = "1"

            rowMSD(MSD.lPAPR_MODE) = "1"
            rowMSD(MSD.lPrintSide) = "1"

            ' The back-side department is set only when both BushoMaster settings and the OGM flag
            ' are "1" and the copied sBusho is non-empty. Because And is not short-circuiting,
            ' dcKey(MSK.sBusho) is read even when the Uramen setting is off.
            If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
                If _dc_loginOGM(OGM.iBushoMaster).Equals("1") Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Uramen).Equals("1") And dcKey(MSK.sBusho).Length>0 Then
                        TGS_UramenBusho_SetDataRow(rowMSD, dcKey(MSK.sBusho))
                    End If
                End If
            End If
        End If

        ' Every new row starts with both name-output flags set to "1".
        rowMSD(MSD.lSeiOut) = "1"
        rowMSD(MSD.lMeiOut) = "1"

        '■初期レコードを作る
        Dim dbPTM As New clsDataTable(tableNameList.PTM, DBConnection)
        Dim dcKeyPTM As New Dictionary(Of String, String)
        dcKeyPTM.Add(PTM.iSide, dcMSDKey(MSD.lPrintSide))
        dcKeyPTM.Add(PTM.sOrgaID, dcMSDKey(MSD.sOrgaID))
        Dim sOrder As String = PTM.lSort
        ' Patterns for this side and organization are sorted by lSort, and the first one becomes
        ' the row's pattern. If there are none, the error page for %Edit_Msg_Error006% is
        ' requested.
        dbPTM.DBSelect(dbPTM.createWhere(dcKeyPTM, False, True, True, False), sOrder, "", Nothing, 0, True)

        If dbPTM.TableValue.Rows.Count = 0 Then
            Edit_SendErrPage("%Edit_Msg_Error006%", 2)
        End If

        Dim rowPTM As DataRow
        Dim dcPTM As Dictionary(Of String, String) = dbPTM.getRow2dc(rowPTM)
        'PTM ID

        rowMSD(MSD.lPatternID) = dcPTM(PTM.lID)

        ' A non-empty DefaultPatternUra or DefaultPatternOmote setting overrides the first-sorted
        ' pattern for its side.
        If sPrintSide.Equals("1") Then
            '■でふぉ裏面
            If clsSettingXML._dcXMLValue(ConfigKeys.DefaultPatternUra) <> "" Then
                rowMSD(MSD.lPatternID) = clsSettingXML._dcXMLValue(ConfigKeys.DefaultPatternUra)
            End If
        Else
            '■でふぉ表面
            If clsSettingXML._dcXMLValue(ConfigKeys.DefaultPatternOmote) <> "" Then
                rowMSD(MSD.lPatternID) = clsSettingXML._dcXMLValue(ConfigKeys.DefaultPatternOmote)
            End If
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormInitValue) <> "" Then
            '■
            Dim sFromInitValue = clsSettingXML._dcXMLValue(ConfigKeys.EditFormInitValue)
            ' EditFormInitValue is "column,value,side|..." entries. An entry applies only when its
            ' side equals sPrintSide; e.g. "sTitle,X,0" sets sTitle to "X" on the front only. Each
            ' entry needs all three parts.
            Dim sInitValue() As String = sFromInitValue.Split("|")
            For i As Integer = 0 To sInitValue.Count - 1
                Dim sCol1() As String = sInitValue(i).Split(",")

                If sPrintSide.Equals(sCol1(2)) = True Then
                    rowMSD(sCol1(0)) = sCol1(1)
                End If
            Next
        End If
        ' Only the front side gets an initial order status of "0".
        If sPrintSide.Equals("0") Then
            rowMSD(MSD.lOrderStatus) = "0"
        End If

        ' The row is attached to dbMSD before dbMSD is handed to AutoInsertProc.
        dbMSD.TableValue.Rows.Add(rowMSD)

        ' Auto insert runs only on the back side, and only when the AutoInsert setting is "ON" and
        ' the OGM flag is "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsert).Equals("ON") Then
            If _dc_loginOGM(OGM.iAutoInsertFlg) = "1" Then
                If sPrintSide.Equals("1") Then
                    AutoInsertProc(dbMSD, False)
                End If
            End If
        End If

        ' The mobile number and LINE ID are copied from ADM only when their settings are "ON".
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusMobile).Equals("ON") Then
            rowMSD(MSD.sKeitai) = dcmsdADM(ADM.sKeitai)
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusLINEID).Equals("ON") Then
            rowMSD(MSD.sEmail3) = dcmsdADM(ADM.sLineID)
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.EditForm_InitValueSet_OmoteBushoNm1).Equals("ON") Then
            If sPrintSide.Equals("0") Then
                rowMSD(MSD.sBusyoNm1) = dcmsdADM(ADM.sBusho)
            End If
        End If

        'AutoInsertProcしてから呼ばないとデータクリアされてしまう

        clsSolnero.ADMtoMSD(dcmsdADM, sPrintSide, rowMSD, "", "")


        ' A non-empty Solnero_ReturnBusyo setting is a length limit. Front-side department names
        ' longer than it are split into two lines.
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ReturnBusyo).Equals("") = False Then
            If sPrintSide = "0" Then
                initProc_ReturnBusyo(rowMSD)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans backward from index lLength for a half-width or full-width space. The text before the
    ''' space goes to sBusyoNm1 and the text after it to sBusyoNm2, with the space dropped. For
    ''' example, limit 5 and "ABC DEFGH" finds the space at index 3, giving "ABC" and "DEFGH". With
    ''' no space, the name is left unchanged.
    ''' </summary>
    Protected Sub initProc_ReturnBusyo(ByRef rowMSD As DataRow)
        Dim lLength = clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ReturnBusyo)
        Dim sBusyo1 As String = rowMSD(MSD.sBusyoNm1)
        Dim sBusyo2 As String = ""
        If sBusyo1.Length > CInt(lLength) Then
            For i As Integer = lLength To 0 Step -1
                If sBusyo1.Chars(i) = " " Or sBusyo1.Chars(i) = "　" Then
                    sBusyo2 = sBusyo1.Substring(i + 1)
                    sBusyo1 = sBusyo1.Substring(0, i)
                    rowMSD(MSD.sBusyoNm1) = sBusyo1
                    rowMSD(MSD.sBusyoNm2) = sBusyo2
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies each dictionary entry into the row. For string columns an empty value is copied too;
    ''' for other column types an empty value is skipped, leaving the row's value as is. dbMSD is
    ''' created on first need only to read column types, so every key must be a column of that
    ''' table.
    ''' </summary>
    Protected Sub setRowMSD2dcMSD(ByRef rowMSD As DataRow, ByVal dcMSD As Dictionary(Of String, String), Optional ByVal dbMSD As clsMSDTable = Nothing)
        For Each sKey As String In dcMSD.Keys
            If IsNothing(dbMSD) Then
                dbMSD = New clsMSDTable("", DBConnection)
            End If

            If dbMSD.TableValue.Columns(sKey).DataType = Type.GetType("System.String") Then
                rowMSD(sKey) = dcMSD(sKey)
            Else
                If dcMSD(sKey).Equals("") = False Then
                    rowMSD(sKey) = dcMSD(sKey)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Selection-image names are checked and blanked first, so the general copy that follows writes
    ''' the blanked values.
    ''' </summary>
    Protected Sub setRowMSD2dcMSDForReference(ByRef rowMSD As DataRow, ByVal dcMSD As Dictionary(Of String, String), Optional ByVal dbMSD As clsMSDTable = Nothing)
        SentakuImgExistCheck(rowMSD, dcMSD, 1, MSD.sPartsSentaku1)
        SentakuImgExistCheck(rowMSD, dcMSD, 2, MSD.sPartsSentaku2)
        SentakuImgExistCheck(rowMSD, dcMSD, 3, MSD.sPartsSentaku3)
        SentakuImgExistCheck(rowMSD, dcMSD, 4, MSD.sPartsSentaku4)

        setRowMSD2dcMSD(rowMSD, dcMSD, dbMSD)
    End Sub

    Private Sub SentakuImgExistCheck(ByRef rowMSD As DataRow, ByRef dcMSD As Dictionary(Of String, String), lType As Integer, sColumn As String)
        If dcMSD(sColumn) <> "" Then
            Dim sFile As String = clsWebCommon.getBaseDirectory() & "cgi\" & "Parts\" & _dc_loginOGM(OGM.sOrgaID) & "\" & dcMSD(MSD.lPatternID) & "\" & lType & "\" & dcMSD(sColumn)
            Try
                If Not IO.File.Exists(sFile) Then
                    clsLog.Debug("選択イメージなし:" & sFile, Nothing)
                    dcMSD(sColumn) = ""
                End If
            Catch ex As Exception
                clsLog.Debug(ex.Message, Nothing)
            End Try
            ' The row receives the value whether or not it was blanked.
            rowMSD(sColumn) = dcMSD(sColumn)
        End If
    End Sub

End Class
