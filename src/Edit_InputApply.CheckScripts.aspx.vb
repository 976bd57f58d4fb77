' Builds client-side JavaScript validation fragments for the apply-input page and writes each one
' into a template placeholder through setReplace_Value. There are three generators: extra delivery
' fields (order number, deadline, optional toll number), delivery-address checks with
' required-column checks, and billing checks. Each generator reads switches from
' clsSettingXML._dcXMLValue and from the login organisation data in _dc_loginOGM. It concatenates
' script text indented with clsCommon.gTab, then replaces its placeholder exactly once. The
' emitted script relies on names it does not declare: arrFlg, chkCnt, i, sErrMsg, errMSG,
' document.frm fields and check_Haiso, check_Haiso_K and check_Seikyu. It also carries further %…%
' tokens such as %Common_Msg_alert005%, which stay unresolved here.
Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

    ''' <summary>
    ''' 配送チェックスクリプト作成 (Script)
    ''' </summary>
    Protected Sub make_FennevanCheckScript()

        ' Accumulates the emitted script and stays empty when the feature is off.
        Dim line As String = ""
        ' The toll, order-number and deadline checks are emitted only for approval mode with
        ' FennevanProduct ON; otherwise the placeholder becomes empty.
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct) = "ON" And _browserData("mode") = "approval" Then

            ' Set only for the organisation named in brimelixEditInput. It gates the declaration,
            ' the read and the check of tollno together, so the script never touches tollno unless
            ' it was declared.
            Dim btel As Boolean = False
            ' brimelixEditInput holds an organisation ID. Only a logged-in organisation equal to
            ' it gets the toll-number field read and checked.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
                btel = True
            End If

            If btel Then
                line &= clsCommon.gTab(2) & "var tollno = """";" & vbCrLf
            End If
            ' Declarations are indented two tabs and reads three; the indentation only affects how
            ' the page source looks.
            line &= clsCommon.gTab(2) & "var orderno = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var noki = """";" & vbCrLf
            If btel Then
                line &= clsCommon.gTab(3) & "tollno = document.frm.sTollNo_text.value;" & vbCrLf
            End If
            line &= clsCommon.gTab(3) & "orderno = document.frm.sOrderNo_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "noki = document.frm.sNoki_text.value;" & vbCrLf

            If btel Then
                ' bMulti is False for all three checks, so their messages carry no row number. For
                ' tollno the output is: if (tollno.length<=0){ sErrMsg +=  "トール番号は必須項目です。" + "\n";
                ' }.
                line &= make_FennevanCheckScript_ErrorLine("tollno", "トール番号", False)
            End If
            line &= make_FennevanCheckScript_ErrorLine("orderno", "注文書No", False)
            line &= make_FennevanCheckScript_ErrorLine("noki", "納期", False)
        End If
        ' The placeholder is always replaced, with an empty string when disabled, so no raw
        ' %FENNEVANCHECK% token reaches the page.
        setReplace_Value("%FENNEVANCHECK%", line)
    End Sub

    ''' <summary>
    ''' 配送チェックエラーライン
    ''' </summary>
    ''' <param name="sCol">列名</param>
    ''' <param name="sJName">表示項目名</param>
    ''' <param name="bMulti">複数行</param>
    Protected Function make_FennevanCheckScript_ErrorLine(sCol As String, sJName As String, bMulti As Boolean) As String
        ' Returns one JavaScript if-block that appends "<sJName>は必須項目です。" plus a newline to
        ' sErrMsg when the script variable named by sCol has zero length. A value of only spaces
        ' has non-zero length and passes.
        Dim iLine As String = ""

        iLine &= clsCommon.gTab(4) & "if (" & sCol & ".length<=0){" & vbCrLf
        iLine &= clsCommon.gTab(5) & "sErrMsg += "
        ' In multi-row mode the message is prefixed with a newline, the row number (i+1) and the
        ' %Common_Msg_alert005% token. This requires a loop variable i in scope where the block is
        ' placed. Row i=0 is shown as 1.
        If bMulti Then
            iLine &= """\n"" + (i+1) + ""%Common_Msg_alert005%"" + ""\n"" + "
        End If
        iLine &= " """ & sJName & "は必須項目です。"" + ""\n"";" & vbCrLf
        iLine &= clsCommon.gTab(4) & "}" & vbCrLf

        Return iLine
    End Function

    ''' <summary>
    ''' 配送チェックスクリプト作成 (Script)
    ''' </summary>
    Protected Sub make_HaisoCheckScript()
        ' Produces three kinds of output. The per-row address check goes to %HAISOCHECKSCRIPT%.
        ' The required-column checks go to %haisoRequiredCheck%. Three comment-toggle placeholders
        ' that switch template lines on or off complete the set.
        Dim line As String = ""
        Dim blnHaisoName As Boolean = False
        ' blnHaisoName decides whether haisoName is declared, read and passed to the check
        ' functions. Further down it can also be cleared when the display column list omits the
        ' name.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
            blnHaisoName = True
        End If
        clsLog.Debug("_dc_loginOGM(iHaiso) : " & _dc_loginOGM(OGM.iHaiso), Nothing)
        ' The address script is emitted only when the login organisation's iHaiso value is "1";
        ' otherwise %HAISOCHECKSCRIPT% becomes empty at the replacement below.
        If _dc_loginOGM("iHaiso").Equals("1") Then

            line &= clsCommon.gTab(2) & "var haisoCode = """";" & vbCrLf
            If blnHaisoName Then
                line &= clsCommon.gTab(2) & "var haisoName = """";" & vbCrLf
            End If

            line &= clsCommon.gTab(2) & "var sendName = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var yubin = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var address1 = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var address2 = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var address3 = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var tel = """";" & vbCrLf

            line &= clsCommon.gTab(2) & "var obj = document.getElementById(""selHaiso"");" & vbCrLf
            line &= clsCommon.gTab(2) & "var result = obj.value;" & vbCrLf
            ' arrFlg selects the multi-row form, where each field is an array indexed by i and
            ' chkCnt.length gives the row count. The else branch reads the same fields as single
            ' elements.
            line &= clsCommon.gTab(2) & "if (arrFlg) {" & vbCrLf
            line &= clsCommon.gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            line &= clsCommon.gTab(4) & "haisoCode = document.frm.sHaisoCode[i].value;" & vbCrLf

            If blnHaisoName Then
                ' Copies the visible name text into the sHaisoName field before validating, so the
                ' value checked is the one that will be posted.
                line &= clsCommon.gTab(4) & "document.frm.sHaisoName[i].value = document.frm.sHaisoName_text[i].value;" & vbCrLf
                line &= clsCommon.gTab(4) & "haisoName = document.frm.sHaisoName_text[i].value;" & vbCrLf
            End If

            line &= clsCommon.gTab(4) & "sendName = document.frm.sHaisoSendName_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "yubin = document.frm.sHaisoYubin_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "address1 = document.frm.sHaisoAdd1_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "address2 = document.frm.sHaisoAdd2_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "address3 = document.frm.sHaisoAdd3_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "tel = document.frm.sHaisoContact_text[i].value;" & vbCrLf

            ' check_Haiso_K always takes nine arguments. When the name is off, '' fills the name
            ' slot. The row index i is passed last here, while the single-row branch passes ''.
            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                line &= clsCommon.gTab(4) & "var errHaiso = check_Haiso_K(haisoCode," & IIf(blnHaisoName, "haisoName,", "'',") & "sendName,yubin,address1,address2,address3,tel,i);" & vbCrLf
            Else
                If blnHaisoName Then
                    ' check_Haiso is called with eight arguments when the name is enabled and
                    ' seven without it. The argument lists must match whatever signature the
                    ' page's check_Haiso expects.
                    line &= clsCommon.gTab(4) & "var errHaiso = check_Haiso(haisoCode,haisoName,sendName,yubin,address1,address2,address3,tel);" & vbCrLf
                Else
                    line &= clsCommon.gTab(4) & "var errHaiso = check_Haiso(haisoCode,sendName,yubin,address1,address2,address3,tel);" & vbCrLf
                End If
            End If

            line &= clsCommon.gTab(4) & "//もしエラーが存在するなら該当の行数を表示する" & vbCrLf
            ' A non-empty result is prefixed with a newline, the one-based row number and the
            ' %Common_Msg_alert005% token before being appended to sErrMsg.
            line &= clsCommon.gTab(4) & "if (errHaiso != """"){" & vbCrLf
            line &= clsCommon.gTab(5) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + errHaiso;" & vbCrLf
            line &= clsCommon.gTab(4) & "}"

            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(2) & "}else{" & vbCrLf
            ' In the single-row form, errors are appended to sErrMsg directly with no row prefix.
            line &= clsCommon.gTab(3) & "haisoCode = document.frm.sHaisoCode.value;" & vbCrLf

            If blnHaisoName Then
                line &= clsCommon.gTab(4) & "document.frm.sHaisoName.value = document.frm.sHaisoName_text.value;" & vbCrLf
                line &= clsCommon.gTab(4) & "haisoName = document.frm.sHaisoName_text.value;" & vbCrLf
            End If

            line &= clsCommon.gTab(3) & "sendName = document.frm.sHaisoSendName_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "yubin = document.frm.sHaisoYubin_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "address1 = document.frm.sHaisoAdd1_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "address2 = document.frm.sHaisoAdd2_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "address3 = document.frm.sHaisoAdd3_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "tel = document.frm.sHaisoContact_text.value;" & vbCrLf

            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                line &= clsCommon.gTab(4) & "sErrMsg += check_Haiso_K(haisoCode," & IIf(blnHaisoName, "haisoName,", "'',") & "sendName,yubin,address1,address2,address3,tel,'');" & vbCrLf
            Else
                If blnHaisoName Then
                    line &= clsCommon.gTab(3) & "sErrMsg += check_Haiso(haisoCode,haisoName,sendName,yubin,address1,address2,address3,tel);" & vbCrLf
                Else
                    line &= clsCommon.gTab(3) & "sErrMsg += check_Haiso(haisoCode,sendName,yubin,address1,address2,address3,tel);" & vbCrLf
                End If
            End If

            line &= clsCommon.gTab(2) & "}" & vbCrLf

            ' For the organisation named in brimelixEditInput, everything built above is thrown
            ' away and replaced by a name-only check, so the code, address and phone checks never
            ' run for that organisation.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
                line = ""
                line &= clsCommon.gTab(2) & "if (arrFlg) {" & vbCrLf
                line &= clsCommon.gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
                line &= clsCommon.gTab(4) & "document.frm.sHaisoName[i].value = document.frm.sHaisoName_text[i].value;" & vbCrLf
                ' Passes a single space as the code and empty strings for the remaining fields,
                ' using the eight-argument form that includes the name.
                line &= clsCommon.gTab(4) & "var errHaiso = check_Haiso(' ',document.frm.sHaisoName[i].value,'','','','','','');" & vbCrLf
                line &= clsCommon.gTab(4) & "//もしエラーが存在するなら該当の行数を表示する" & vbCrLf
                line &= clsCommon.gTab(4) & "if (errHaiso != """"){" & vbCrLf
                line &= clsCommon.gTab(5) & "sErrMsg += ""\n"" +(i+1) + ""%Common_Msg_alert005%"" + ""\n"" + errHaiso;" & vbCrLf
                line &= clsCommon.gTab(4) & "}"
                line &= clsCommon.gTab(3) & "}" & vbCrLf
                line &= clsCommon.gTab(2) & "}else{" & vbCrLf
                line &= clsCommon.gTab(3) & "document.frm.sHaisoName.value = document.frm.sHaisoName_text.value;" & vbCrLf
                line &= clsCommon.gTab(3) & "sErrMsg += check_Haiso(' ',document.frm.sHaisoName.value,'','','','','','');" & vbCrLf
                line &= clsCommon.gTab(2) & "}" & vbCrLf
            End If

        End If
        ' Replaced whether or not iHaiso is "1", so the placeholder is never left raw.
        setReplace_Value("%HAISOCHECKSCRIPT%", line)

        ''必須配送先カラム
        Dim sHaisoRequired As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoRequired_Column)
        ' For the brimelixEditInput organisation the configured list is ignored and only the name
        ' is required, matching the name-only script built above.
        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
            sHaisoRequired = "sHaisoName"
        End If

        ''配送先表示項目
        Dim sCol As String = clsSettingXML._dcXMLValue(ConfigKeys.Haisodisp_Column)
        ''カラム名定義
        Dim sHaisoColumn As String
        Dim sHaisoColumnPer As String
        Dim blnDispHaisoName As Boolean = True, blnDispHaisoSendName As Boolean = True, blnDispHaisoYubin As Boolean = True
        Dim blnDispHaisoAdd1 As Boolean = True, blnDispHaisoAdd2 As Boolean = True, blnDispHaisoAdd3 As Boolean = True
        Dim blnDispHaisoTel As Boolean = True

        ' An empty Haisodisp_Column leaves every display flag True, which treats all columns as
        ' shown. Any column missing from a non-empty list suppresses its required check.
        If sCol <> "" Then
            ' A hidden name column clears blnHaisoName itself, which also flips the three toggle
            ' placeholders at the end. blnDispHaisoName stays True throughout.
            If sCol.Contains(tblHaiso.sHaisoName) = False Then
                blnHaisoName = False
            End If
            If sCol.Contains(tblHaiso.sSendName) = False Then
                blnDispHaisoSendName = False
            End If
            If sCol.Contains(tblHaiso.sYubin) = False Then
                blnDispHaisoYubin = False
            End If
            If sCol.Contains(tblHaiso.sAdd1) = False Then
                blnDispHaisoAdd1 = False
            End If
            If sCol.Contains(tblHaiso.sAdd2) = False Then
                blnDispHaisoAdd2 = False
            End If
            If sCol.Contains(tblHaiso.sAdd3) = False Then
                blnDispHaisoAdd3 = False
            End If
            If sCol.Contains(tblHaiso.sTel) = False Then
                blnDispHaisoTel = False
            End If
        End If

        clsLog.Debug("必須配送先カラム : " & sHaisoRequired, Nothing)
        Dim sbHaisoRequiredCheck As New System.Text.StringBuilder
        ' The name check needs all three: DispHaisoName ON, the name column displayed, and
        ' sHaisoName in the required list.
        If blnHaisoName Then
            If sHaisoRequired.Contains("sHaisoName") And blnDispHaisoName Then
                sHaisoColumn = "haisoName"
                sHaisoColumnPer = "%haisoName%"
                AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
            End If
        End If

        ' Each check needs its key in the required list and its column displayed. sHaisoColumn is
        ' the script variable tested and sHaisoColumnPer is the label token placed in the message.
        If sHaisoRequired.Contains("sHaisoSendName") And blnDispHaisoSendName Then
            sHaisoColumn = "sendName"
            sHaisoColumnPer = "%sendName%"
            AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
        End If

        If sHaisoRequired.Contains("sYubin") And blnDispHaisoYubin Then
            sHaisoColumn = "yubin"
            sHaisoColumnPer = "%Yubin%"
            AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
        End If

        If sHaisoRequired.Contains("sAdd1") And blnDispHaisoAdd1 Then
            sHaisoColumn = "address1"
            sHaisoColumnPer = "%address1%"
            AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
        End If

        If sHaisoRequired.Contains("sAdd2") And blnDispHaisoAdd2 Then
            sHaisoColumn = "address2"
            sHaisoColumnPer = "%address2%"
            AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
        End If

        If sHaisoRequired.Contains("sAdd3") And blnDispHaisoAdd3 Then
            sHaisoColumn = "address3"
            sHaisoColumnPer = "%address3%"
            AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
        End If

        If sHaisoRequired.Contains("sTel") And blnDispHaisoTel Then
            sHaisoColumn = "tel"
            sHaisoColumnPer = "%tel%"
            AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
        End If

        ' These extra keys reuse the ordinary checks. If a list names both sHaisoName and
        ' sBELNEZAHaisoName, the same check is emitted twice and its message appears twice.
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
            ' The BELNEZA keys count only when BushoMaster_BushoMaster is "1". In that mode,
            ' AppendLineHaisoRequiredCheck turns any haisoName request into a department check
            ' rather than a name-length check.
            If sHaisoRequired.Contains("sBELNEZAHaisoName") Then
                sHaisoColumn = "haisoName"
                sHaisoColumnPer = "%haisoName%"
                AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
            End If
            If sHaisoRequired.Contains("sBELNEZAYubin") Then
                sHaisoColumn = "yubin"
                sHaisoColumnPer = "%Yubin%"
                AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
            End If
            If sHaisoRequired.Contains("sBELNEZAHaisoSendName") Then
                sHaisoColumn = "sendName"
                sHaisoColumnPer = "%sendName%"
                AppendLineHaisoRequiredCheck(sbHaisoRequiredCheck, sHaisoColumn, sHaisoColumnPer)
            End If
        End If

        ' Empty when no column qualified, so the template receives no required checks.
        setReplace_Value("%haisoRequiredCheck%", sbHaisoRequiredCheck.ToString)
        ' "//" comments out the template line that follows the token. Exactly one of
        ' %checkHaiso_normal% and %checkHaiso_haisoname% is commented out. With blnHaisoName True,
        ' %checkHaiso_normal% becomes "//" and the haisoname variant stays live.
        setReplace_Value("%HAISONAME_DISABLED%", IIf(blnHaisoName, "", "//"))
        setReplace_Value("%checkHaiso_normal%", IIf(blnHaisoName, "//", ""))
        setReplace_Value("%checkHaiso_haisoname%", IIf(blnHaisoName, "", "//"))

    End Sub

    ''' <summary>
    ''' Appends one required-field block to the shared builder. Blocks accumulate in call order and
    ''' are separated by blank lines. They append to errMSG, a different script variable from the
    ''' sErrMsg used by the other fragments.
    ''' </summary>
    Private Sub AppendLineHaisoRequiredCheck(ByRef haisoRequiredCheck As System.Text.StringBuilder, sHaisoColumn As String, sHaisoColumnPer As String)
        Dim spaceCut As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoRequiredSpaceCut)
        ' With HaisoRequiredSpaceCut ON, "tel" becomes "tel.trim()", so input made only of spaces
        ' counts as empty.
        If spaceCut = "ON" Then
            sHaisoColumn &= ".trim()"
        End If
        ' StartsWith is used because the column may already carry ".trim()". In department mode
        ' the name check is replaced by a test that contact and addresses 1 to 3 together are
        ' empty. Those fields are read without an index, so only the single-row form is checked.
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") And sHaisoColumn.StartsWith("haisoName") Then
            clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster)=" & clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster), Nothing)
            haisoRequiredCheck.AppendLine("")
            ' Using var lets this block appear twice, as with sHaisoName plus sBELNEZAHaisoName,
            ' without a redeclaration error.
            haisoRequiredCheck.AppendLine("        var sHaisoText="""";")
            haisoRequiredCheck.AppendLine("        sHaisoText=document.frm.sHaisoContact_text.value+document.frm.sHaisoAdd1_text.value+document.frm.sHaisoAdd2_text.value+document.frm.sHaisoAdd3_text.value;")
            haisoRequiredCheck.AppendLine("        if( sHaisoText.length <= 0){")
            haisoRequiredCheck.AppendLine("            errMSG += ""「納品先部署１～４」は部署検索を行って設定してください。\n\n"";")
            haisoRequiredCheck.AppendLine("        }")
        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") And sHaisoColumn = "yubin" Then
            haisoRequiredCheck.AppendLine("")
            haisoRequiredCheck.AppendLine("        if( " & sHaisoColumn & ".length <= 0){")
            haisoRequiredCheck.AppendLine("            errMSG += """ & "「" & sHaisoColumnPer & "」%Edit_InputApply_Msg_alert002%" & "\n"";")
            haisoRequiredCheck.AppendLine("        }")
        Else
            haisoRequiredCheck.AppendLine("")
            ' For column "tel" the block is: if( tel.length <= 0){ errMSG +=
            ' "「%tel%」%Edit_InputApply_Msg_alert002%\n"; }. It refers to script variables with the
            ' names declared in the %HAISOCHECKSCRIPT% fragment.
            haisoRequiredCheck.AppendLine("        if( " & sHaisoColumn & ".length <= 0){")
            haisoRequiredCheck.AppendLine("            errMSG += """ & "「" & sHaisoColumnPer & "」%Edit_InputApply_Msg_alert002%" & "\n"";")
            haisoRequiredCheck.AppendLine("        }")
        End If

    End Sub

    ''' <summary>
    ''' 請求チェックスクリプト作成 (Script)
    ''' </summary>
    Protected Sub make_SeikyuCheckScript()
        ' Builds the billing check. The base version depends on iSeikyu and SAPUserSelectMode. The
        ' brimelixEditInput organisation gets no check. NorrarixSeikyu ON replaces everything with
        ' a fixed five-field check.
        Dim line As String = ""
        clsLog.Debug("_dc_loginOGM(iSeikyu) : " & _dc_loginOGM("iSeikyu"), Nothing)
        ' Nothing is emitted unless the login organisation's iSeikyu value is "1".
        If _dc_loginOGM("iSeikyu").Equals("1") Then
            line &= clsCommon.gTab(2) & "var seikyu = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "if (arrFlg) {" & vbCrLf
            line &= clsCommon.gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            ' （新規発行用請求先コード）
            line &= clsCommon.gTab(4) & "seikyu = document.frm.sSeikyuCode[i].value;" & vbCrLf
            ' check_Seikyu's result starts the row's error text, and the cost-code and person
            ' checks below add to it.
            line &= clsCommon.gTab(4) & "var errSeikyu = check_Seikyu(seikyu);" & vbCrLf
            If dc_loginOGM(OGM.iSeikyu).Equals("1") Then
                ' These extra checks run only in SAPUserSelectMode. They need sGenkaCode,
                ' txtGenkaCodeMax and sSelectSeikyu fields on each row.
                If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                    line &= clsCommon.gTab(4) & "var genkacode = document.frm.sGenkaCode[i].value;" & vbCrLf
                    line &= clsCommon.gTab(4) & "if(genkacode == """"){" & vbCrLf
                    line &= clsCommon.gTab(5) & "errSeikyu += '\n「原価コード」は必須項目です。\n';" & vbCrLf
                    line &= clsCommon.gTab(4) & "}" & vbCrLf
                    ' Length must equal txtGenkaCodeMax exactly. With a maximum of "8", the input
                    ' "1234" gives 「原価コード」は半角8文字で入力してください。. An empty code fails both this test and
                    ' the one above. This message goes straight to sErrMsg without the row prefix.
                    line &= clsCommon.gTab(4) & "if (genkacode.length != parseInt(document.frm.txtGenkaCodeMax[i].value,10) ) {" & vbCrLf
                    line &= clsCommon.gTab(4) & vbTab & "sErrMsg = sErrMsg + ""\n「原価コード」は半角"" + parseInt(document.frm.txtGenkaCodeMax[i].value,10) + ""文字で入力してください。\n"";" & vbCrLf
                    line &= clsCommon.gTab(4) & "}" & vbCrLf
                    ' Removing all commas means a value made only of commas counts as no person
                    ' selected.
                    line &= clsCommon.gTab(4) & "var seikyuSyainNo = document.frm.sSelectSeikyu[i].value.split("","").join("""");" & vbCrLf
                    line &= clsCommon.gTab(4) & "if(seikyuSyainNo == """"){" & vbCrLf
                    line &= clsCommon.gTab(5) & "errSeikyu += '\n請求担当者は必ず指定してください。\n';" & vbCrLf
                    line &= clsCommon.gTab(4) & "}" & vbCrLf
                End If
            End If
            line &= clsCommon.gTab(4) & "//もしエラーが存在するなら該当の行数を表示する" & vbCrLf
            line &= clsCommon.gTab(4) & "if (errSeikyu != """"){" & vbCrLf

            ' Row errors get a newline, the one-based row number and %Common_Msg_alert005% in
            ' front, the same layout as the address checks.
            line &= clsCommon.gTab(5) & "sErrMsg += ""\n"" + (i+1) + ""%Common_Msg_alert005%"" + ""\n"" + errSeikyu;" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf

            line &= clsCommon.gTab(2) & "}else{" & vbCrLf
            ' In the single-row form the check_Seikyu result and every extra message go straight
            ' into sErrMsg.
            line &= clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuCode.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "sErrMsg += check_Seikyu(seikyu)" & vbCrLf
            If dc_loginOGM(OGM.iSeikyu).Equals("1") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                    line &= clsCommon.gTab(4) & "var genkacode = document.frm.sGenkaCode.value;" & vbCrLf
                    line &= clsCommon.gTab(4) & "if(genkacode == """"){" & vbCrLf
                    line &= clsCommon.gTab(5) & "sErrMsg += '\n「原価コード」は必須項目です。\n';" & vbCrLf
                    line &= clsCommon.gTab(4) & "}" & vbCrLf
                    line &= clsCommon.gTab(4) & "if (genkacode.length != parseInt(document.frm.txtGenkaCodeMax.value,10) ) {" & vbCrLf
                    line &= clsCommon.gTab(4) & vbTab & "sErrMsg = sErrMsg + ""\n「原価コード」は半角"" + parseInt(document.frm.txtGenkaCodeMax.value,10) + ""文字で入力してください。\n"";" & vbCrLf
                    line &= clsCommon.gTab(4) & "}" & vbCrLf
                    line &= clsCommon.gTab(4) & "var seikyuSyainNo = document.frm.sSelectSeikyu.value.split("","").join("""");" & vbCrLf
                    line &= clsCommon.gTab(4) & "if(seikyuSyainNo == """"){" & vbCrLf
                    line &= clsCommon.gTab(5) & "sErrMsg += '\n請求担当者は必ず指定してください。\n';" & vbCrLf
                    line &= clsCommon.gTab(4) & "}" & vbCrLf
                End If
            End If
            line &= clsCommon.gTab(2) & "}" & vbCrLf

            ' For the organisation in brimelixEditInput, no billing check is emitted at all.
            If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = _dc_loginOGM(OGM.sOrgaID) Then
                line = ""
            End If
        End If

        ' With NorrarixSeikyu ON, this script replaces whatever was built above, regardless of
        ' iSeikyu or the organisation, and requires five fields on every row.
        If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixSeikyu).Equals("ON") Then
            ' Discards the iSeikyu-based script and the brimelixEditInput blanking alike.
            line = ""
            line &= clsCommon.gTab(2) & "var seikyu = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "var errSeikyu = """";" & vbCrLf
            line &= clsCommon.gTab(2) & "if (arrFlg) {" & vbCrLf
            line &= clsCommon.gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
            ' Five fields are checked in a fixed order: name 1, name 2, code K, name 3 and
            ' contact. Each empty one adds a message whose label is a %Seikyu_Norrarix_…% token.
            line &= clsCommon.gTab(4) & "seikyu = document.frm.sSeikyuName1_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(5) & "errSeikyu += '\n「%Seikyu_Norrarix_SeikyuName1%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(4) & "seikyu = document.frm.sSeikyuName2_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(5) & "errSeikyu += '\n「%Seikyu_Norrarix_SeikyuName2%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(4) & "seikyu = document.frm.sSeikyuCodeK_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(5) & "errSeikyu += '\n「%Seikyu_Norrarix_SeikyuCodeK%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(4) & "seikyu = document.frm.sSeikyuName3_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(5) & "errSeikyu += '\n「%Seikyu_Norrarix_SeikyuName3%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(4) & "seikyu = document.frm.sSeikyuContact_text[i].value;" & vbCrLf
            line &= clsCommon.gTab(4) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(5) & "errSeikyu += '\n「%Seikyu_Norrarix_SeikyuContact%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(4) & "//もしエラーが存在するなら該当の行数を表示する" & vbCrLf
            line &= clsCommon.gTab(4) & "if (errSeikyu != """"){" & vbCrLf
            ' A row with any empty field reports all of its messages under one row-number prefix.
            line &= clsCommon.gTab(5) & "sErrMsg += ""\n"" + (i+1) + ""%Common_Msg_alert005%"" + ""\n"" + errSeikyu;" & vbCrLf
            line &= clsCommon.gTab(4) & "}" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(2) & "}else{" & vbCrLf
            ' The single-row form appends each missing-field message to sErrMsg directly.
            line &= clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuName1_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(4) & "sErrMsg += '\n「%Seikyu_Norrarix_SeikyuName1%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuName2_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(4) & "sErrMsg += '\n「%Seikyu_Norrarix_SeikyuName2%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuCodeK_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(4) & "sErrMsg += '\n「%Seikyu_Norrarix_SeikyuCodeK%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuName3_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(4) & "sErrMsg += '\n「%Seikyu_Norrarix_SeikyuName3%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuContact_text.value;" & vbCrLf
            line &= clsCommon.gTab(3) & "if(seikyu == """"){" & vbCrLf
            line &= clsCommon.gTab(4) & "sErrMsg += '\n「%Seikyu_Norrarix_SeikyuContact%」は必須項目です。\n';" & vbCrLf
            line &= clsCommon.gTab(3) & "}" & vbCrLf
            line &= clsCommon.gTab(2) & "}" & vbCrLf
        End If

        ' Always replaced; the value is empty when neither iSeikyu nor NorrarixSeikyu produced a
        ' script.
        setReplace_Value("%SEIKYU_CHECK%", line)

    End Sub

End Class
