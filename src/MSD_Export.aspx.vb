' Exports the MSD data to a file in the server's Export folder and returns an HTML link to it.
' result_initProc applies the permission rules for exporting and, when a delivery column list is
' configured, marks the delivery fields missing from it for exclusion. setTableName picks the
' table name, which ExportLink_set also uses as the file name prefix. ExportLink_set writes either
' an xlsx workbook or UTF-8 delimited text, choosing the text layout from the ExpBCP request value
' and two settings.
Imports System.IO
Imports System.Web

Public Class MSD_Export
    Inherits Export_PageBase
    ''' <summary>
    ''' クエリー処理後実行
    ''' </summary>
    Public Overrides Sub result_initProc()

        If isMobile() Then mobileError()

        Dim isError As Boolean = False
        Try
            '権限種別によって分岐
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    'do nothing
                Case clsCommon.iCompetence.shonin
                    ' Exporting is stricter than listing for shonin logins: only the value "2" is
                    ' accepted.
                    If Not dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2") Then
                        isError = True
                    End If

                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    '現調フラグチェック
                    If Not dc_loginOGM(OGM.iGenkoFlg).Equals("1") Then
                        isError = True
                    End If

                    ' Manager types must have both iGenkoFlg and iGenkoImportFlg equal to "1";
                    ' either one failing refuses the export.
                    If Not dc_loginOGM(OGM.iGenkoImportFlg).Equals("1") Then
                        isError = True
                    End If

                Case clsCommon.iCompetence.dairiShinsei
                    'なにもしない
                Case Else
            End Select

        Catch ex As Exception
            isError = True

        End Try

        If isError Then notCompetenceError()

        ' When the setting is empty, ExclusionList is left as it was. Otherwise each delivery
        ' field whose tblHaiso name is absent from the setting is excluded. Contains matches
        ' substrings, so a name that appears inside a longer configured name counts as present.
        Dim cnfg_HaisoColumnList As String = clsSettingXML._dcXMLValue(ConfigKeys.Haisodisp_Column)
        If Not cnfg_HaisoColumnList = "" Then
            ExclusionList = New List(Of String)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sHaisoName) = False Then ExclusionList.Add(MSD.sHaisoName)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sSendName) = False Then ExclusionList.Add(MSD.sHaisoSendName)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sYubin) = False Then ExclusionList.Add(MSD.sHaisoYubin)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sAdd1) = False Then ExclusionList.Add(MSD.sHaisoAdd1)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sAdd2) = False Then ExclusionList.Add(MSD.sHaisoAdd2)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sAdd3) = False Then ExclusionList.Add(MSD.sHaisoAdd3)
            If cnfg_HaisoColumnList.Contains(tblHaiso.sTel) = False Then ExclusionList.Add(MSD.sHaisoContact)

        End If
        Call set_PageDataProc("MSD_Search.aspx", "", "%MSD_Master_Title%", "")
        setTitle("%MSD_Export_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = MSD.tableName
        ' With the one-row CSV setting ON, the name becomes MSD1Row. This also changes the
        ' exported file's name prefix, and ExportLink_set then always uses the Pro text layout.
        If clsSettingXML._dcXMLValue(ConfigKeys.GenkoCSV1Row).Equals("ON") Then
            tableName = "MSD1Row"
        End If

    End Sub


    ''' <summary>
    ''' ファイルに書き出し
    ''' </summary>
    Public Overrides Function ExportLink_set(db As clsDataTable) As String
        clsLog.Debug_Trace()
        ''出力対象日時
        Dim strNow As Date = DateTime.Now
        '結果出力文字列
        Dim strDataSet As String = ""
        '拡張子
        Dim exportEx As String = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)
        ' A non-empty MSD-specific extension overrides the general export extension.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionMSD).Equals("") Then
            exportEx = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionMSD)
        End If
        'ファイルパス
        Dim strFilePath As String = HttpContext.Current.Server.MapPath("../") & "Export\"
        'ファイル名
        Dim strFileName As String = tableName & "_" & strNow.ToString("yyMMdd_HHmm") & Guid.NewGuid().ToString & "." & exportEx

        ' The file name joins the table name, an underscore, the time in yyMMdd_HHmm form and a
        ' new GUID, so two exports in the same minute still get different files.
        clsLog.Debug("exportEx" & exportEx, Nothing)
        clsLog.Debug("FilePath" & strFilePath, Nothing)
        clsLog.Debug("FileName" & strFileName, Nothing)

        ' Only the extension xlsx, in any letter case, produces a workbook; every other extension
        ' is written as delimited text.
        Select Case exportEx.ToLower
            Case "xlsx"
                Dim exportdt As DataTable = clsAboutCSV.createDataTable_ExportMSD(db.TableValue, dc_loginOGM, dc_loginADM)
                ' The xlsx writer is given ExclusionList. The text branches below pass Nothing in
                ' those parameter positions instead.
                clsAboutCSV.DataTable2xlsx(exportdt, strFilePath & strFileName, ExclusionList, Nothing)
            Case Else
                ' And binds tighter than Or, so the Pro layout is used when ExpBCP is "1" with
                ' MSDExportForPro ON, or whenever GenkoCSV1Row is ON regardless of ExpBCP.
                If Me("ExpBCP").Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.MSDExportForPro).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.GenkoCSV1Row).Equals("ON") Then
                    strDataSet = DataTable2ProImportCSV(db.TableValue, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR))
                Else
                    ' The standard layout is first reshaped with the login's OGM and ADM data
                    ' before conversion to text.
                    Dim exportdt As DataTable = clsAboutCSV.createDataTable_ExportMSD(db.TableValue, dc_loginOGM, dc_loginADM)
                    strDataSet = clsAboutCSV.DataTable2ExportCSV(exportdt, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), Nothing, Nothing, True)
                End If
                ' AppendAllText creates the file when it does not exist yet; the GUID in the name
                ' keeps the text from joining an earlier export.
                File.AppendAllText(strFilePath & strFileName, strDataSet, System.Text.Encoding.GetEncoding("utf-8"))
        End Select

        ' The link points at the Export folder under the download base URL, the same folder name
        ' the file was saved in on the server.
        Dim down_path As String = getDownLoadBaseURL() & "Export\"
        Dim message As String = "<A HREF=""" & down_path & strFileName & """>" & strFileName & "</A>" & vbCrLf
        '結果出力（表示されるもの）
        ExportLink_set = message

        clsLog.Debug("ファイル保存場所 FilePath : " & strFilePath, Nothing)
        clsLog.Debug("ファイルダウンロードパス downPath : " & down_path, Nothing)
    End Function

    ''' <summary>
    ''' データテーブルをPro取込用ファイルへ変換する
    ''' </summary>
    Function DataTable2ProImportCSV(dt As DataTable, Optional separate_str As String = ",") As String
        ' The Pro layout converts the selected table as is, without the createDataTable_ExportMSD
        ' reshaping, using the configured separator.
        DataTable2ProImportCSV = clsAboutCSV.DataTable2ExportCSV(dt, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), Nothing, Nothing, True)
    End Function


End Class
