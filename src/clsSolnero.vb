Public Class clsSolnero
    ''' <summary>
    ''' Copies extended employee master values into the card row and builds matching JavaScript. It
    ''' returns False, leaving both ByRef outputs untouched, unless expansion is "1", the print side
    ''' is "0", a mapping script is configured and the employee's values are found.
    ''' </summary>
    Public Shared Function ADMtoMSD(dcmsdADM As Dictionary(Of String, String), printSide As String, ByRef rowMSD As DataRow, Optional ByRef sDefADMtoMSD As String = "", Optional ByRef sJSADMtoMSD As String = "") As Boolean
        Dim bRtn As Boolean = False
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion))
        If Not clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ADMExpansion) = "1" Then
            Return bRtn
        End If

        clsLog.Debug("printSide=" & printSide)
        If Not printSide = "0" Then Return False
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD))
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD).Length = 0 Then Return False

        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD_NullOverWrite)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD_NullOverWrite))
        ' With no values passed in, the values are loaded by organization and employee number. With
        ' no matching row, it returns False.
        If IsNothing(dcmsdADM) OrElse dcmsdADM.Count = 0 Then
            Dim dbADM As New clsDataTable(ADM.tableName)
            Dim dcADMkey As New Dictionary(Of String, String)
            dcADMkey.Add(ADM.sOrgaID, rowMSD(MSD.sOrgaID))
            dcADMkey.Add(ADM.sSyainNo, rowMSD(MSD.sSyainNo))
            dbADM.DBSelect(dbADM.createWhere(dcADMkey, False, True, False))
            If dbADM.TableValue.Rows.Count = 0 Then Return False
            dcmsdADM = RowToDic(dbADM.TableValue.Rows(0))
        End If

        Dim sScript As String = clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD)

        ' Placeholders are filled before the split on tab and "=", so both characters are masked
        ' in the ADM values here and restored after the split.
        Dim dcMasked As New Dictionary(Of String, String)(dcmsdADM.Comparer)
        For Each kv In dcmsdADM
            dcMasked.Add(kv.Key, MaskSep(kv.Value))
        Next
        dcmsdADM = dcMasked
        sScript = sScript.Replace("%sBusho%", dcmsdADM(ADM.sBusho))
        sScript = sScript.Replace("%sFirstName%", dcmsdADM(ADM.sFirstName))
        sScript = sScript.Replace("%sLastName%", dcmsdADM(ADM.sLastName))
        sScript = sScript.Replace("%sJigyosho%", dcmsdADM(ADM.sJigyosho))
        sScript = sScript.Replace("%sBiko%", dcmsdADM(ADM.sBiko))

        sScript = sScript.Replace("%sSoshiki2%", dcmsdADM(ADM.sSoshiki2))
        sScript = sScript.Replace("%sSoshiki4%", dcmsdADM(ADM.sSoshiki4))
        sScript = sScript.Replace("%sYakushoku%", dcmsdADM(ADM.sYakushoku))

        sScript = sScript.Replace("%sKeitai%", dcmsdADM(ADM.sKeitai))
        sScript = sScript.Replace("%sTel%", dcmsdADM(ADM.sTel))
        sScript = sScript.Replace("%sFax%", dcmsdADM(ADM.sFax))
        sScript = sScript.Replace("%sDialIn%", dcmsdADM(ADM.sDialIn))

        sScript = sScript.Replace("%sYubin%", dcmsdADM(ADM.sYubin))
        sScript = sScript.Replace("%sAddress1%", dcmsdADM(ADM.sAddress1))
        sScript = sScript.Replace("%sAddress2%", dcmsdADM(ADM.sAddress2))
        
        sScript = sScript.Replace("%sJyochoSyainNo%", dcmsdADM(ADM.sJyochoSyainNo))

        Dim sDef As New Text.StringBuilder()
        sDef.AppendLine("//社員マスタ拡張情報")
        Dim sJS As New Text.StringBuilder()
        sJS.AppendLine("//社員マスタ拡張設定スクリプト")

        Dim sArray() As String = Split(sScript, vbTab)
        For i = 0 To sArray.Count - 1
            ' Each entry is "column=value", and anything after a second "=" of the script is
            ' dropped. An entry with no "=", or a column the row lacks, throws and is skipped.
            Dim sValues() As String = Split(sArray(i), "=")
            Try
                sValues(1) = sValues(1).Replace(ChrW(&HE000), vbTab).Replace(ChrW(&HE001), "=")

                Dim b As Boolean = False
                ' The empty test runs before Trim, so a value of " " still counts as set and is
                ' written as "".
                If sValues(1).Length = 0 Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_SetADMtoMSD_NullOverWrite).Equals("1") Then
                        b = True
                    End If
                Else
                    b = True
                End If
                If b Then
                    ' The row is written first, so script lines appear only for columns the row
                    ' accepted.
                    rowMSD(sValues(0)) = sValues(1).Trim
                    sDef.AppendLine("var adm_" & sValues(0) & " = """ & clsWebCommon.escapeJavascriptString(sValues(1).Trim) & """;")
                    sJS.AppendLine("document.frm." & sValues(0) & ".value = " & "adm_" & sValues(0) + ";")
                End If

            Catch ex As Exception

            End Try
        Next
        sDefADMtoMSD = sDef.ToString
        sJSADMtoMSD = sJS.ToString
        bRtn = True
        Return bRtn
    End Function

    Private Shared Function MaskSep(s As String) As String
        If s Is Nothing Then Return s
        Return s.Replace(vbTab, ChrW(&HE000)).Replace("=", ChrW(&HE001))
    End Function

    Private Shared Function RowToDic(ByRef drRow As DataRow) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each column In drRow.Table.Columns
            d.Add(column.ToString(), clsCommon.DBNull2String(drRow(column)))
        Next
        Return d
    End Function

End Class
