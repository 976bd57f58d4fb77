' Builds the export files for the RRK_EX table and returns HTML links to them. ExportLink_set
' drives the work: it loads column labels from a header file, adjusts them for organisation
' settings, converts the rows with createDataTable_ExportRRK, chooses the excluded columns, and
' writes either an xlsx file or a CSV with a quantity total line. Depending on settings and the
' logged-in administrator's rights, it then writes up to three invoice files from the same table,
' built by createDataTable_ExportMYSeikyu, createDataTable_ExportMelrevanSeikyu and
' createDataTable_ExportSeikyuExp. The instance field RRKExclusionList is shared state:
' ExportLink_set sets it and calcTotalMoskmNumCsv reads it.
Option Explicit On

Imports System.Web
Imports BizCardWEB.EXPORT_DEFINE

Imports System.Collections.Generic
Imports System.Text
Imports ClosedXML.Excel
Imports ClosedXML
Imports System.IO

''' <summary>
''' Export page for the RRK_EX table. The two small overrides configure the page and the table name,
''' and ExportLink_set writes the files and builds the links.
''' </summary>
Public Class RRK_Export
    Inherits Export_PageBase

    '2017/10/06 リリース日更新 Add S ----------------------------------------------------
    Private Const DATE_INT As String = "1899/12/30 00:00:00"
    ''' <summary>
    ''' createDataTable_ExportRRK formats a date column as yyyy/MM/dd HH:mm:ss and writes an empty
    ''' cell when the result equals this text or the constant above. The match is a plain string
    ''' comparison, so a stored value with any non-zero time part never matches.
    ''' </summary>
    Private Const DATE_INT2 As String = "1900/01/01 00:00:00"
    '2017/10/06 リリース日更新 Add E ----------------------------------------------------

    Private RRKExclusionList As List(Of String) = New List(Of String) From {
    RRK_EX.nRowNo, RRK_EX.lOrderStatus, "ura_sYomiSei", "ura_sYomiMei",
    RRK_EX.sMoskmKaisyaNm, RRK_EX.sMoskmKaisyaBusyo, _
     RRK_EX.sMoskmNameSei, RRK_EX.sMoskmNameMei, RRK_EX.iDelivered, RRK_EX.iMailSend,
        RRK_EX.iAcceptance, RRK_EX.sAcceptanceSyainNo, RRK_EX.dAcceptanceDate,
        RRK_EX.iCancelAcceptance, RRK_EX.dCancelAcceptanceDate,
        RRK_EX.sPTorderNo, RRK_EX.sPTorderSEQ, RRK_EX.iPTOrderNum, RRK_EX.dPTOrderTanka, RRK_EX.iPTOrderPrice
        }
    Public Sub New()

    End Sub

    Public Overrides Sub result_initProc()
        ' Registers RRK_Search.aspx and the master title key, written in percent signs, with the
        ' base page; the two empty strings fill the remaining arguments.
        Me.set_PageDataProc("RRK_Search.aspx", "", "%RRK_Master_Title%", "")
        Me.setTitle("%RRK_Export_Title%")

    End Sub

    Public Overrides Sub setTableName()
        ' tableName is the inherited field that becomes the prefix of the main export file name in
        ' ExportLink_set, except in an acceptance export, which uses the ACCEPT_ prefix instead.
        tableName = RRK_EX.tableName
    End Sub

    ''' <summary>
    ''' Writes the export files and returns one anchor per written file, each ending in CRLF, with
    ''' later anchors preceded by a BR tag. Files go to the Export folder under the parent of the
    ''' current request's path, resolved with Server.MapPath. Links use getDownLoadBaseURL followed
    ''' by Export\. The steps run in a fixed order: labels, row conversion, extension, file name,
    ''' exclusion list, main file, then the optional invoice files.
    ''' </summary>
    Public Overrides Function ExportLink_set(db As BizCardWEB.clsDataTable) As String
        Dim retStr As String
        ' now_time is read only once, so every file written by this call carries the same
        ' yyMMdd_HHmm stamp.
        Dim now_time As DateTime = DateTime.Now

        Dim exportCSV As String = ""
        ' Keys are column names and values are their printed labels, read from the configured
        ' header file. When the setting is blank or the file cannot be read, an empty dictionary
        ' comes back, and createDataTable_ExportRRK then keeps every column.
        Dim sortKeys As Dictionary(Of String, String) = LoadRrkExHeaderInfo()
        Dim dcDBData_ExportRRK As List(Of Dictionary(Of String, String))

        Dim exportEx As String
        Dim FilePath As String
        Dim FileName As String
        Dim downPath As String
        Dim MakeLink As String
        Dim chkFlag As Boolean

        ' Labels are rewritten only when both DratatiaFuto and OGMGaikinAdd are ON and the login
        ' organisation's iGaikinFlg is 4.
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") _
            And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("4") Then
                ' Copies every entry into a new dictionary with 名刺 replaced by 封筒 in the label, so
                ' a label such as 名刺枚数 becomes 封筒枚数. The keys stay the same.
                Dim sortKeys2 = New Dictionary(Of String, String)
                For Each kvp As KeyValuePair(Of String, String) In sortKeys
                    Dim val As String = kvp.Value
                    Dim key As String = kvp.Key
                    val = Replace(val, "名刺", "封筒")
                    sortKeys2.Add(key, val)
                Next
                sortKeys = sortKeys2
            End If
        End If
        '2020/10/30 ADD 名刺なしの場合sSyainNo⇒アカウントコードに表示変更する S ---------------------------------------------------
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
                ' For Gaikin flags 1 and 2, the sSyainNo label is replaced. The indexer also adds
                ' the key when the header file lacked it, which lets that column pass the key
                ' filter in createDataTable_ExportRRK.
                sortKeys(RRK_EX.sSyainNo) = "募集人コード"
            End If
        End If
        '2020/10/30 ADD 名刺なしの場合sSyainNo⇒アカウントコードに表示変更する E ---------------------------------------------------

        'exportCSV作成
        dcDBData_ExportRRK = createDataTable_ExportRRK(db, sortKeys)

        '拡張子を設定ファイルから取得（CSV or XLSX）
        exportEx = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)
        'RRK専用の拡張子確認
        If clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionRRK) <> "" Then
            ' A non-empty RRK-specific extension overrides the general one. The value is matched
            ' case-insensitively later, and anything other than xlsx takes the CSV path.
            exportEx = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionRRK)
        End If

        'ExportファイルパスMappingから取得
        FilePath = System.Web.HttpContext.Current.Server.MapPath("../") & "Export\"

        'ファイル名
        FileName = tableName & "_" & now_time.ToString("yyMMdd_HHmm") & System.Guid.NewGuid.ToString.Substring(0, 4) & "." & exportEx
        '2017/09/01 Start ----------------------------------------------------------------
        'エクスポート画面からのダウンロードの場合、aregより受領区分名を取得する
        If browserData.ContainsKey("exportAcceptance") AndAlso browserData.Item("exportAcceptance").Equals("1") Then
            ' An acceptance export, marked by exportAcceptance = 1 in browserData, uses the
            ' ACCEPT_ prefix instead of tableName. Both names are the yyMMdd_HHmm stamp followed
            ' directly by the first four characters of a new GUID and then the extension, with no
            ' separator before the GUID part.
            FileName = "ACCEPT_" & now_time.ToString("yyMMdd_HHmm") & System.Guid.NewGuid.ToString.Substring(0, 4) & "." & exportEx
        End If
        clsLog.Debug("exportEx" & exportEx)
        clsLog.Debug("FilePath" & FilePath)
        clsLog.Debug("FileName" & FileName)
        '2017/09/01 End ------------------------------------------------------------------
        '2019/12/04 No.305 改修 Start ---------------------------------------------------
        If browserData.ContainsKey("exportAcceptance") AndAlso browserData.Item("exportAcceptance").Equals("1") Then
            ' RRKExclusionList must be set here before anything reads
            ' it. calcTotalMoskmNumCsv reads the same field later, so this step has to stay ahead
            ' of the CSV total. An acceptance export swaps in a new list that keeps only the
            ' acceptance columns.
            RRKExclusionList = getExclusionList_Acceptance()
        Else
            '2019/11/25 ADD 共通設定66の設定によって出力する項目を変更する S ---------------------------------------------------
            '姓,名,姓(ふりがな),名(ふりがな),発送先・請求先企業名,発送先・請求先部課名,名刺注文担当者名字,名刺注文担当者名前以外を出力する
            RRKExclusionList.Clear()

            ' This clears whatever list the field holds now and refills it with the same
            ' default columns as the field initializer. Columns added by an earlier call's
            ' VALLAREN or price settings therefore do not carry over into this export.
            RRKExclusionList.AddRange(New String() {
            RRK_EX.nRowNo, RRK_EX.lOrderStatus, "ura_sYomiSei", "ura_sYomiMei",
            RRK_EX.sMoskmKaisyaNm, RRK_EX.sMoskmKaisyaBusyo, _
             RRK_EX.sMoskmNameSei, RRK_EX.sMoskmNameMei, RRK_EX.iDelivered, RRK_EX.iMailSend,
                RRK_EX.iAcceptance, RRK_EX.sAcceptanceSyainNo, RRK_EX.dAcceptanceDate,
                RRK_EX.iCancelAcceptance, RRK_EX.dCancelAcceptanceDate,
                RRK_EX.sPTorderNo, RRK_EX.sPTorderSEQ, RRK_EX.iPTOrderNum, RRK_EX.dPTOrderTanka, RRK_EX.iPTOrderPrice
            })

            ' With RirekiForJR ON, a further fixed set of columns is added to the defaults
            ' restored above. The same setting also adds extra CSV header columns below and
            ' switches the CSV to code page 932.
            If clsSettingXML._dcXMLValue(ConfigKeys.RirekiForJR).Equals("ON") Then
                RRKExclusionList.AddRange(New String() {
                     RRK_EX.dLastPrintDate,
                     RRK_EX.dSCDAY,
                     RRK_EX.dHasoDate,
                     RRK_EX.sPartsKoyu,
                     RRK_EX.ura_sRubiSei,
                     RRK_EX.ura_sRubiMei,
                     RRK_EX.ura_sGaiji,
                     RRK_EX.ura_sJidori,
                     RRK_EX.ura_sPartsKoyu,
                     RRK_EX.sShinseiSyainNo,
                     RRK_EX.lPrice,
                     RRK_EX.sSeikyuCode,
                     RRK_EX.sSeikyuName,
                     RRK_EX.lState,
                     RRK_EX.sUketsukeNameSei,
                     RRK_EX.sUketsukeNameMei,
                     RRK_EX.lKigawari,
                     RRK_EX.sHaisoCode,
                     RRK_EX.sHaisoName,
                     RRK_EX.sHaisoSendName,
                     RRK_EX.sHaisoYubin,
                     RRK_EX.sHaisoAdd1,
                     RRK_EX.sHaisoAdd2,
                     RRK_EX.sHaisoAdd3,
                     RRK_EX.sHaisoContact,
                     RRK_EX.lHaisoType
                    })

            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_NotShowPrice).Equals("ON") Then
                ' lPrice may already be in the list from the RirekiForJR set; the Contains test
                ' keeps it from being added twice.
                If Not RRKExclusionList.Contains(RRK_EX.lPrice) Then
                    RRKExclusionList.Add(RRK_EX.lPrice)
                End If
            End If
            '2019/11/25 ADD 共通設定66の設定によって出力する項目を変更する E ----------------------------------------------------

        End If
        '2019/12/04 No.305 改修 End ---------------------------------------------------
        Select Case exportEx.ToLower
            ' The xlsx path writes the rows with only the exclusion list and the label map. It
            ' appends no quantity total and takes no extra header list.
            Case "xlsx"
                clsAboutCSV.ListDictionary2xlsx(dcDBData_ExportRRK, FilePath & FileName, RRKExclusionList, sortKeys)
            Case Else

                ' 2016/12/15 修正 Start -------------------------------------------------------
                If browserData.ContainsKey("exportAcceptance") AndAlso browserData.Item("exportAcceptance").Equals("1") Then
                    ' Acceptance exports name iPTOrderNum, dPTOrderTanka, iPTOrderPrice and
                    ' iAcceptance as extra headers. All four are among the columns that
                    ' getExclusionList_Acceptance leaves off its exclusion list.
                    Dim addHeaderList As List(Of String) = New List(Of String) From {
                    RRK_EX.iPTOrderNum, RRK_EX.dPTOrderTanka, RRK_EX.iPTOrderPrice, RRK_EX.iAcceptance
                    }

                    ' Both CSV calls pass the configured separator, the exclusion list chosen
                    ' above, the label map, the table tag RRK_EX and the login organisation's
                    ' data.
                    exportCSV = clsAboutCSV.ListDictionary2ExportCSV(dcDBData_ExportRRK,
                                                                 clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR),
                                                                 RRKExclusionList,
                                                                 sortKeys,
                                                            addHeaderList,
                                                             "RRK_EX", Me.dc_loginOGM)
                Else
                    ' 2016/12/15 修正 End ---------------------------------------------------------
                    Dim AddHeaderList As List(Of String) = New List(Of String)
                    ' The extra header list stays empty unless RirekiForJR is ON. In that case it
                    ' names dMoskmDate, lMoskmNum and the two pattern ID columns.
                    If clsSettingXML._dcXMLValue(ConfigKeys.RirekiForJR).Equals("ON") Then
                        AddHeaderList.AddRange(New String() {
                                           RRK_EX.dMoskmDate,
                                           RRK_EX.lMoskmNum,
                                           RRK_EX.lPatternID,
                                           RRK_EX.ura_lPatternID
                        })
                    End If
                    exportCSV = clsAboutCSV.ListDictionary2ExportCSV(dcDBData_ExportRRK,
                                                                clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR),
                                                                RRKExclusionList,
                                                                sortKeys,
                                                                AddHeaderList,
                                                               "RRK_EX", Me.dc_loginOGM)
                End If
                ' Only non-acceptance CSV exports get the quantity total line, which is
                ' concatenated directly onto the CSV text.
                If browserData.ContainsKey("exportAcceptance") AndAlso browserData.Item("exportAcceptance").Equals("1") Then
                Else

                    exportCSV += calcTotalMoskmNumCsv(dcDBData_ExportRRK)

                End If


                ' Code page 932 is the Windows Japanese Shift_JIS encoding; the other exports are
                ' written as UTF-8. AppendAllText creates the file when it does not exist.
                If clsSettingXML._dcXMLValue(ConfigKeys.RirekiForJR).Equals("ON") Then
                    '専用処理
                    IO.File.AppendAllText(FilePath & FileName, exportCSV, System.Text.Encoding.GetEncoding(932))
                Else

                    '通常処理

                    IO.File.AppendAllText(FilePath & FileName, exportCSV, System.Text.Encoding.GetEncoding("utf-8"))
                End If
        End Select

        '作成済みファイルのダウンロードパス
        downPath = getDownLoadBaseURL() & "Export\"
        'MakeLinkタグの生成
        MakeLink = "<A HREF=""" & downPath & FileName & """>" & FileName & "</A>" & vbCrLf

        ' The MY_SEIKYU CSV is written only when MYPlusSeikyuCSV is ON and the administrator's
        ' iCompetence is 2 or 3; the dictionary's text value is compared numerically with those
        ' integers. It reuses FilePath and downPath but gets its own file name, separator and
        ' encoding.
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSeikyuCSV).Equals("ON") Then
            chkFlag = False
            Select Case Me.dc_loginADM.Item(ADM.iCompetence)
                Case 2
                    chkFlag = True
                Case 3
                    chkFlag = True
                Case Else : '担当者以外は請求書を出力させない
            End Select
            If chkFlag = True Then
                ' MYプラス取込請求書用処理（ファイルに出力「MY_SEIKYU_***」）
                FileName = "MY_SEIKYU_" & now_time.ToString("yyMMdd_HHmm") & System.Guid.NewGuid.ToString.Substring(0, 4) & ".csv"

                ' -- CSV 出力 ------------------------------
                dcDBData_ExportRRK = createDataTable_ExportMYSeikyu(db)
                ' These invoice rows are written with a literal comma rather than SEPARATE_STR,
                ' and with no exclusion list or label map.
                exportCSV = clsAboutCSV.ListDictionary2ExportCSV(dcDBData_ExportRRK, _
                                                                 ",")
                ' UTF-8 is the default. Only the value shift-jis, compared in lower case, switches
                ' to code page 932; any other non-empty value keeps UTF-8.
                Dim str_enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSeikyuCSVCharCode) <> "" Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSeikyuCSVCharCode).ToLower = "shift-jis" Then
                        str_enc = System.Text.Encoding.GetEncoding(932)
                    End If
                End If
                System.IO.File.AppendAllText(FilePath & FileName, exportCSV, str_enc)
                ' Each extra file's link is appended after the main export's link, separated by a
                ' BR tag.
                MakeLink = MakeLink & "<BR><A HREF=""" & downPath & FileName & """>" & FileName & "</A>" & vbCrLf
            End If
        End If

        ' The Melrevan invoice workbook is written only for an administrator whose sOrgaID is 0,
        ' the case the comment below calls SuperAdmin. Nothing is passed as the exclusion list.
        If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanSeikyuExport).Equals("ON") Then
            ' SuperAdmin
            If Me.dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                FileName = "SEIKYU_" & now_time.ToString("yyMMdd_HHmm") & System.Guid.NewGuid.ToString.Substring(0, 4) & ".xlsx"
                dcDBData_ExportRRK = createDataTable_ExportMelrevanSeikyu(db)
                clsAboutCSV.ListDictionary2xlsx(dcDBData_ExportRRK, FilePath & FileName, Nothing, sortKeys)
                MakeLink = MakeLink & "<BR><A HREF=""" & downPath & FileName & """>" & FileName & "</A>" & vbCrLf
            End If
        End If

        '20170420 請求書作成メニューを追加 -------------------------------start
        If clsSettingXML._dcXMLValue(ConfigKeys.SeikyuExp).Equals("ON") Then
            ' SuperAdmin
            '2017/11/05 共通管理者修正 Start -----------------------------------------------------
            If Me.dc_loginOGM.Item(OGM.iSeikyuExp).Equals("1") _
                Or Me.dc_loginOGM.Item(OGM.sOrgaID).Equals("0") Then
                '2017/11/05 共通管理者修正 End -------------------------------------------------------
                '共通管理者の場合の処理
                If Me.dc_loginADM.Item(ADM.iCompetence).Equals("3") Then
                    ' This SEIKYU_ workbook needs SeikyuExp ON, an organisation that has
                    ' iSeikyuExp 1 or sOrgaID 0, and administrator competence 3. When the Melrevan
                    ' file was also written, both names start with SEIKYU_ and share the time
                    ' stamp, differing only in the GUID part.
                    FileName = "SEIKYU_" & now_time.ToString("yyMMdd_HHmm") & System.Guid.NewGuid.ToString.Substring(0, 4) & ".xlsx"
                    dcDBData_ExportRRK = createDataTable_ExportSeikyuExp(db)
                    clsAboutCSV.ListDictionary2xlsx(dcDBData_ExportRRK, FilePath & FileName, Nothing, sortKeys)
                    MakeLink = MakeLink & "<BR><A HREF=""" & downPath & FileName & """>" & FileName & "</A>" & vbCrLf
                End If

            End If
        End If
        ' The main export is always written and each optional file adds one more link, so the
        ' result holds from one to four anchors.
        retStr = MakeLink
        clsLog.Debug("ファイル保存場所 FilePath : " & FilePath)
        clsLog.Debug("ファイルダウンロードパス downPath : " & downPath)
        ExportLink_set = retStr
    End Function

    '2017/12/28 デフォルトコード対応 ---------------------------------
#Region "2018/12/28 Add Start"
    ''' <summary>
    ''' Converts a DataTable to text with clsAboutCSV.DataTable2ExportCSV. It uses the separator
    ''' from settings, no exclusion or label data, and True as the last argument.
    ''' </summary>
    Function DataTable2ProImportCSV(dt As DataTable, Optional separate_str As String = ",") As String
        Return clsAboutCSV.DataTable2ExportCSV(dt, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), Nothing, Nothing, True)
    End Function
#End Region

    ''' <summary>
    ''' Converts every row of befDB into a dictionary of display strings for the main export. For
    ''' each row it removes internal columns and turns codes for competence, print side, state,
    ''' delivery type and cost bearer into message texts. It then blanks placeholder dates, applies
    ''' the Welbetor billing split, keeps only the keys of sortData in their order, and optionally
    ''' overlays office-code address data. The list holds one dictionary per row, in table order.
    ''' </summary>
    Public Function createDataTable_ExportRRK(befDB As clsDataTable, ByRef sortData As Dictionary(Of String, String)) As List(Of Dictionary(Of String, String))
        'ヘッダー行
        Dim outRow As New List(Of String)
        outRow.Add("")

        Dim dt As DataTable = befDB.TableValue
        Dim rec As Dictionary(Of String, String)

        Dim dcDBData_ExportRRK As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
        Dim row As Object

        'ハッシュテーブルに変換
        ' 権限によってはlKigawari列を削除
        Dim intCompetence As Integer = Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
        ' Competence 0, 1 and 4 lose the lKigawari column. The column is removed from befDB's own
        ' DataTable, so the MY, Melrevan and SeikyuExp builders that later read the same db also
        ' lack it. DataColumnCollection.Remove throws for a column that is already gone, so this
        ' method may run only once per table. Integer.Parse throws if the competence value is
        ' empty or non-numeric.
        If intCompetence <> 0 AndAlso intCompetence <> 1 AndAlso intCompetence <> 4 Then
        Else
            dt.Columns.Remove(RRK_EX.lKigawari)
        End If

        For Each row In dt.Rows

            ' rec is built from the DataRow, but the sentinel-date checks further down read the
            ' raw row, so they see the stored date value rather than rec's text.
            rec = befDB.getRow2dc(row)

            ' The NOHIKANRIIDMODE removals and the fixed removals share one Try, so an exception
            ' logs once and skips the removals that follow it in this row.
            Try
                ' 2016/02/04 業務連絡対応 STA ===========================================
                If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                    ' 2016/02/04 業務連絡対応 END ===========================================
                    rec.Remove(RRK_EX.sApp_HiKanriID)
                    rec.Remove(RRK_EX.sOwn_HiKanriID)
                End If
                '2018/08/29 管理機能とRRKを連動 Start -----------------------------------------
                rec.Remove(RRK_EX.lOrderStatus)
                '2018/08/29 管理機能とRRKを連動 End -------------------------------------------
                rec.Remove(RRK_EX.sApp_OrgaID)
                rec.Remove(RRK_EX.sBikoSeisaku)
                rec.Remove(RRK_EX.lTantoID)
                rec.Remove("lSeiOut")
                rec.Remove("lMeiOut")
                rec.Remove("ura_lSeiOut")
                rec.Remove("ura_lMeiOut")
            Catch ex As Exception
                clsLog.Debug("存在しない項目をremoveしようとした")
            End Try


            ' Integer.Parse sits outside any Try, so an empty or non-numeric competence aborts the
            ' whole export. Values outside the listed iCompetence members are left unchanged.
            Select Case Integer.Parse(rec(RRK_EX.iApp_Competence))
                ' The clsCommon.iCompetence members select the message keys CompetenceName0 to
                ' CompetenceName5 in the order listed.
                Case clsCommon.iCompetence.ippan
                    rec(RRK_EX.iApp_Competence) = getMessage("RRK_str_CompetenceName0")
                Case clsCommon.iCompetence.shonin
                    rec(RRK_EX.iApp_Competence) = getMessage("RRK_str_CompetenceName1")
                Case clsCommon.iCompetence.kanri
                    rec(RRK_EX.iApp_Competence) = getMessage("RRK_str_CompetenceName2")
                Case clsCommon.iCompetence.seisaku
                    rec(RRK_EX.iApp_Competence) = getMessage("RRK_str_CompetenceName3")
                Case clsCommon.iCompetence.dairiShinsei
                    rec(RRK_EX.iApp_Competence) = getMessage("RRK_str_CompetenceName4")
                Case clsCommon.iCompetence.dairiKanri
                    rec(RRK_EX.iApp_Competence) = getMessage("RRK_str_CompetenceName5")
            End Select
            ' iOwn_Competence is text compared against integer literals, so VB compares it
            ' numerically: 1 and 01 both map to CompetenceName1. Values outside 0 to 5 stay as
            ' stored.
            Select Case rec(RRK_EX.iOwn_Competence)
                Case 0
                    rec(RRK_EX.iOwn_Competence) = getMessage("RRK_str_CompetenceName0")
                Case 1
                    rec(RRK_EX.iOwn_Competence) = getMessage("RRK_str_CompetenceName1")
                Case 2
                    rec(RRK_EX.iOwn_Competence) = getMessage("RRK_str_CompetenceName2")
                Case 3
                    rec(RRK_EX.iOwn_Competence) = getMessage("RRK_str_CompetenceName3")
                Case 4
                    rec(RRK_EX.iOwn_Competence) = getMessage("RRK_str_CompetenceName4")
                Case 5
                    rec(RRK_EX.iOwn_Competence) = getMessage("RRK_str_CompetenceName5")
            End Select
            ' Only print-side values 0 and 1 have texts; any other value passes through unchanged.
            Select Case rec(RRK_EX.lPAPR_MODE)
                Case "0"
                    rec(RRK_EX.lPAPR_MODE) = getMessage("RRK_str_PrintSide0")
                Case "1"
                    rec(RRK_EX.lPAPR_MODE) = getMessage("RRK_str_PrintSide1")
            End Select

            ' Codes above 2 shift down by one: 3 gives State2, 4 gives State3, and so on up to 6,
            ' which gives State5. Code 2, any unlisted code and an empty value all fall to Else
            ' and print State0, the same text as code 0.
            Select Case rec(RRK_EX.lState)
                Case "0"
                    rec(RRK_EX.lState) = getMessage("RRK_str_State0")
                Case "1"
                    rec(RRK_EX.lState) = getMessage("RRK_str_State1")

                Case "3"
                    rec(RRK_EX.lState) = getMessage("RRK_str_State2")
                Case "4"
                    rec(RRK_EX.lState) = getMessage("RRK_str_State3")
                Case "5"
                    rec(RRK_EX.lState) = getMessage("RRK_str_State4")
                Case "6"
                    rec(RRK_EX.lState) = getMessage("RRK_str_State5")
                Case Else
                    rec(RRK_EX.lState) = getMessage("RRK_str_State0")
            End Select
            ' With OGMGaikinAdd ON, the delivery type gets fixed Japanese labels that depend on
            ' the organisation's Gaikin flag. Flag 0 maps only code 0, flags 1 to 3 map codes 0
            ' and 1, and any other flag leaves the code as stored. The message lookups and the
            ' HaisoTypeStr list apply only when the setting is OFF.
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                If _dc_loginOGM(OGM.iGaikinFlg).Equals("0") Then
                    Select Case rec(RRK_EX.lHaisoType)
                        Case "0"
                            rec(RRK_EX.lHaisoType) = "通常"
                    End Select
                End If

                If _dc_loginOGM(OGM.iGaikinFlg).Equals("1") _
                    Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2") _
                    Or _dc_loginOGM(OGM.iGaikinFlg).Equals("3") _
                    Then
                    Select Case rec(RRK_EX.lHaisoType)
                        Case "0"
                            rec(RRK_EX.lHaisoType) = "通常"
                        Case "1"
                            rec(RRK_EX.lHaisoType) = "点字"
                    End Select
                End If
            Else
                Dim strHaisoTypeStrList As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr)
                ' Without HaisoTypeStr, codes 0, 1 and 2 take the DeliveryNormal, DeliveryUrgent
                ' and DeliveryExpress messages, and other codes pass through.
                If strHaisoTypeStrList.Equals("") Then
                    Select Case rec(RRK_EX.lHaisoType)
                        Case "0"
                            rec(RRK_EX.lHaisoType) = getMessage("RRK_str_DeliveryNormal")
                        Case "1"
                            rec(RRK_EX.lHaisoType) = getMessage("RRK_str_DeliveryUrgent")
                        Case "2"
                            rec(RRK_EX.lHaisoType) = getMessage("RRK_str_DeliveryExpress")
                    End Select
                Else
                    ' HaisoTypeStr is a comma-separated label list indexed by the stored code:
                    ' with A,B,C, code 2 prints C. Labels are not trimmed. An empty or non-numeric
                    ' code makes Integer.Parse throw, and a code at or beyond the label count
                    ' throws IndexOutOfRangeException; either exception ends the export.
                    Dim strHaisoTypeList As String() = strHaisoTypeStrList.Split(","c)
                    rec(RRK_EX.lHaisoType) = strHaisoTypeList(Integer.Parse(rec(RRK_EX.lHaisoType)))
                End If
            End If

            '2017/10/06 リリース日更新 Add S ----------------------------------------------------
            '発送予定日
            If CBool(Format(row(RRK_EX.dMoskmDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT) Or CBool(Format(row(RRK_EX.dMoskmDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT2) Then
                ' dMoskmDate is blanked when it formats to either sentinel; otherwise rec keeps
                ' the text that getRow2dc produced.
                rec(RRK_EX.dMoskmDate) = ""
            End If
            '2017/10/06 リリース日更新 Add E ----------------------------------------------------

            '2017/09/04 Add S ----------------------------------------------------
            If CBool(Format(row(RRK_EX.dHasoDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT) Or CBool(Format(row(RRK_EX.dHasoDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT2) Then
                ' dHasoDate is either blanked or reformatted to yyyy/MM/dd, so its time part never
                ' reaches this export.
                rec(RRK_EX.dHasoDate) = ""
            Else
                rec(RRK_EX.dHasoDate) = Format(row(RRK_EX.dHasoDate), "yyyy/MM/dd")
            End If
            '2017/09/04 Add E ----------------------------------------------------

            '2017/12/29 Add S ----------------------------------------------------
            If Not IsDBNull(row(RRK_EX.dLastPrintDate)) Then
                ' dLastPrintDate is checked for DBNull before formatting. Null and sentinel values
                ' both become empty; any other value keeps rec's text.
                If CBool(Format(row(RRK_EX.dLastPrintDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT) Or CBool(Format(row(RRK_EX.dLastPrintDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT2) Then
                    rec(RRK_EX.dLastPrintDate) = ""
                End If
            Else
                rec(RRK_EX.dLastPrintDate) = ""
            End If

            '2017/12/29 Add E ----------------------------------------------------

            ' 2016/12/15 追加 Start -----------------------------------------------------------
            If browserData.ContainsKey("exportAcceptance") AndAlso browserData.Item("exportAcceptance").Equals("1") Then
                ' Every row of an acceptance export is marked with acceptance value 2, whatever
                ' the table holds.
                rec(RRK_EX.iAcceptance) = "2"
            End If
            ' 2016/12/15 追加 End -------------------------------------------------------------
            If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                ' With Welbetor_SelectShonin set to 1, sSeikyuName holds a code and a name
                ' separated by a tab, and is split into the code and name columns. For 12, a tab,
                ' then Head Office, the code becomes 12 and the name Head Office; a code of -1
                ' prints その他. Without a tab, the code column receives the whole text, then reading
                ' the second part throws, the exception is swallowed, and the name stays
                ' unchanged.
                Dim seikyu_list As String() = Nothing
                seikyu_list = Split(rec(RRK_EX.sSeikyuName), vbTab)
                Try
                    rec(RRK_EX.sSeikyuCode) = IIf(seikyu_list(0) = "-1", "その他", seikyu_list(0))
                    rec(RRK_EX.sSeikyuName) = seikyu_list(1)
                Catch ex As Exception

                End Try
            End If
            ' 2016/04/06 OUTPUT Add Start ===========================================
            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                ' Cost-bearer codes 1 and 2 map to the HiyoFutan0 and HiyoFutan1 messages; other
                ' values stay as stored.
                Select Case rec(RRK_EX.lHiyoFutan)
                    Case "1"
                        rec(RRK_EX.lHiyoFutan) = getMessage("RRK_str_HiyoFutan0")
                    Case "2"
                        rec(RRK_EX.lHiyoFutan) = getMessage("RRK_str_HiyoFutan1")
                End Select
            End If
            ' 2016/04/06 OUTPUT Add End =============================================

            '2020/02/05 速達区分Exp対応 Start ----------------------------------------------------
            If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("1") Then
                ' dHasoLimitDate is cleaned the same way as dLastPrintDate, but only when
                ' Haiso_HaisoTypeExpAndExtraExp is 1.
                If Not IsDBNull(row(RRK_EX.dHasoLimitDate)) Then
                    If CBool(Format(row(RRK_EX.dHasoLimitDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT) Or CBool(Format(row(RRK_EX.dHasoLimitDate), "yyyy/MM/dd HH:mm:ss") = DATE_INT2) Then
                        rec(RRK_EX.dHasoLimitDate) = ""
                    End If
                Else
                    rec(RRK_EX.dHasoLimitDate) = ""
                End If
            End If
            '2020/02/05 速達区分Exp対応 End ----------------------------------------------------

            ' 2016/12/15 修正 Start -------------------------------------------------------------
            'エクスポートカラム名の並び順にハッシュテーブル作成
            Dim outDic As New Dictionary(Of String, String)
            ' An empty sortData, as when the header file is missing, passes rec through with all
            ' its remaining columns. Otherwise only keys present in both are kept, in sortData
            ' order. A sortData key that rec lacks produces no column, and a rec key that sortData
            ' lacks is dropped.
            If sortData.Count = 0 Then
                outDic = rec
            Else
                For Each str As String In sortData.Keys
                    If rec.ContainsKey(str) Then
                        outDic.Add(str, rec(str))
                    End If
                Next
            End If
            ' 2017/10/10 オフィスコード連動改修 START
            If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
                ' Office-code data is added after the sortData filter, so the address columns it
                ' writes appear even when the header file does not list them. It reads sOrgaID
                ' from outDic, so that key must survive the filter.
                getOfficeCodeValues(befDB, outDic, row)
            End If
            ' 2017/10/10 オフィスコード連動改修 END
            dcDBData_ExportRRK.Add(outDic)
            ' 2016/12/15 修正 End -------------------------------------------------------------
        Next

        Return dcDBData_ExportRRK

    End Function

    ''' <summary>
    ''' 数量のTotalカラムをカラム区切り文字（CSV上のカンマなど）を出力する
    ''' </summary>
    ''' <param name="dcDBData">RRKから出力した対象データ</param>
    ''' <returns>数量カラムの左にあるべき区切り文字の数分の文字列「,」「,,」, or "" </returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Private Function calcTotalMoskmNumCsv(ByVal dcDBData As List(Of Dictionary(Of String, String))) As String
        ' Builds the quantity total line: the Total message, then one separator for each
        ' non-excluded column before lMoskmNum, then the summed quantity, so the number lands
        ' under the quantity column. The column order comes from the first row only. Example:
        ' first-row keys A, B, C and lMoskmNum with B excluded and a comma separator, and rows
        ' with quantities 2 and 5, give the label, two commas and 7.
        Dim retCsv As String = ""
        Dim moskmTotalColumnStr As New System.Text.StringBuilder
        Dim separate_str As String = clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR)

        ' An empty export returns an empty string, so no total line is appended.
        If dcDBData.Count = 0 Then
            Return retCsv
        End If

        For Each colName As String In dcDBData(0).Keys()
            Dim keyName As String = colName.ToString
            If RRKExclusionList.Contains(keyName) Then
                Continue For  '出力しないカラム的なリストなので除外する
            End If
            ' If lMoskmNum is not a key, the loop runs to the end and adds a separator for every
            ' non-excluded column.
            If RRK_EX.lMoskmNum.Equals(keyName) Then
                Exit For
            End If

            moskmTotalColumnStr.Append(separate_str)
        Next

        '数量のTotal
        Dim columnTotal As Integer = 0

        For Each dicrow As Dictionary(Of String, String) In dcDBData
            ' Every row must hold a parseable integer quantity; an empty or missing value throws
            ' and ends the export. The sum is an Integer, so a total above Integer.MaxValue
            ' overflows.
            columnTotal += Integer.Parse(dicrow(RRK_EX.lMoskmNum))
        Next

        ' The Total label takes the place of the first column's cell.
        retCsv = getMessage("RRK_str_Total") & _
                 moskmTotalColumnStr.ToString & _
                 CStr(columnTotal)

        Return retCsv
    End Function


    ''' <summary>
    ''' ファイルよりRRKエクスポートのヘッダ情報を読み込む。
    ''' </summary>
    ''' <returns>設定ファイルにファイル名なし・ファイル読み込みがエラーの時、空ハッシュを返す。</returns>
    ''' <remarks></remarks>
    Public Shared Function LoadRrkExHeaderInfo() As Dictionary(Of String, String)
        ' Reads the header file named by RRK_HEADERINFO_FILEPATH, relative to the base directory.
        ' Each line is key,label. The text is split on carriage returns, and Trim then removes the
        ' line feed that starts each following line, as well as spaces around both parts. Lines
        ' with fewer than two comma-separated parts are skipped, and parts after the second are
        ' ignored. Being Shared, it uses no page state.
        Dim headerFilePath As String = clsSettingXML._dcXMLValue(ConfigKeys.RRK_HEADERINFO_FILEPATH)
        Dim ex As Exception = Nothing
        If headerFilePath.Equals("") Then
            clsLog.Debug("RRKエクスポート用ヘッダファイルが設定ファイルに未定義です。[Option.RrkExportHeaderInfoFilePath]")
            Return New Dictionary(Of String, String)
        End If

        Dim headerInfo As String = clsCommon.OpenFile_getString(clsCommon.getBaseDirectory() & headerFilePath, _
                                                                FileShare.Read, _
                                                                ex)
        Dim retDic As New Dictionary(Of String, String)
        ' The code treats a non-Nothing ex as a failed read: it logs it and returns the empty
        ' dictionary.
        If ex Is Nothing Then
            Dim spRet() As String
            Dim spConma() As String
            spRet = headerInfo.Split(vbCr)
            For Each rowstring As String In spRet
                spConma = rowstring.Split(CChar(","))
                If spConma.Length < 2 Then
                    Continue For
                End If

                ' A repeated key makes Dictionary.Add throw, and nothing here catches that
                ' exception.
                retDic.Add(spConma(0).Trim, spConma(1).Trim)
            Next rowstring
        Else
            clsLog.Debug("RRKエクスポート用ヘッダファイルの読み込みに失敗しました。", ex)
        End If

        Return retDic
    End Function

    ''' <summary>
    ''' RRK受取除外リストをリストを作成する。
    ''' </summary>
    ''' <returns>RRK受取除外リスト</returns>
    ''' <remarks></remarks>
    Private Function getExclusionList_Acceptance() As List(Of String)
        ' Builds the exclusion list for acceptance exports: every column of the RRK_EX table
        ' except sOrderNo and the six columns after it in AcceptanceHeaderInfo, so among the
        ' table's columns only those seven can be output. Nine sTelFax names are then added
        ' whether or not they are table columns.
        Dim retList As New List(Of String)

        ' The table object is opened only to list its columns through GetColumns, and DBClose
        ' closes it before returning.
        Dim master As New clsDataTable(RRK_EX.tableName, Nothing)
        Dim AcceptanceHeaderInfo() As String = New String() { _
                                               RRK_EX.sOrderNo, _
                                               RRK_EX.sPTorderNo, _
                                               RRK_EX.sPTorderSEQ, _
                                               RRK_EX.iPTOrderNum, _
                                               RRK_EX.dPTOrderTanka, _
                                               RRK_EX.iPTOrderPrice, _
                                               RRK_EX.iAcceptance}
        For Each column In master.GetColumns()
            If Array.IndexOf(AcceptanceHeaderInfo, column) >= 0 Then
                Continue For
            End If

            retList.Add(column)
        Next column

        '2016/06/27 セキュリティ対応 Start ↓↓↓----------------------------------------------
        retList.Add("sTelFaxA1")
        retList.Add("sTelFaxA2")
        retList.Add("sTelFaxA3")
        retList.Add("sTelFaxB1")
        retList.Add("sTelFaxB2")
        retList.Add("sTelFaxB3")
        retList.Add("sTelFaxC1")
        retList.Add("sTelFaxC2")
        retList.Add("sTelFaxC3")
        '2016/06/27 セキュリティ対応 End ↑↑↑------------------------------------------------

        master.DBClose()

        Return retList
    End Function

#Region "オフィスコード連動処理"

    ''' <summary>
    ''' オフィスコードからの住所情報取得処理
    ''' </summary>
    ''' <param name='dbRRK'>RRKデータテーブル</param>
    ''' <param name='dcOfficeCodeMasterRRK'>オフィスコードのマスタ紐付け内容</param>
    ''' <remarks></remarks>
    ''' <history></history>
    Protected Sub getOfficeCodeValues(dbRRK As clsDataTable, ByRef dcOfficeCodeMasterRRK As Dictionary(Of String, String), ByVal row As DataRow)
        ' Overwrites the address and contact columns of one export row, dcOfficeCodeMasterRRK,
        ' with values from tblADMlinkADR chosen by the row's organisation and office code. It
        ' returns without change when the organisation's lADMNewADDLink is not 1. Each call runs
        ' its own queries, so the number of lookups grows with the number of rows.
        Dim tableString As String = String.Empty
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            ' A KeyNotFoundException is thrown here when the header map filtered sOrgaID out of
            ' the row.
            Dim orgaID As String = dcOfficeCodeMasterRRK(RRK_EX.sOrgaID)
            '対象の企業のオフィスコード機能が開放されているか確認
            Dim isUseOfficeCodeForMenu As String
            Dim orgaSearchDB As clsDataTable = New clsDataTable(OGM.tableName, DBConnection)
            Dim orgaSearchDic As New Dictionary(Of String, String)
            orgaSearchDic.Add(OGM.sOrgaID, orgaID)
            orgaSearchDB.DBSelect(orgaSearchDB.createWhere(orgaSearchDic, False), "", "")
            ' Rows(0) expects the organisation to exist in OGM; an unknown sOrgaID throws here.
            isUseOfficeCodeForMenu = orgaSearchDB.TableValue().Rows(0)(OGM.lADMNewADDLink).ToString()
            clsLog.Debug("[企業ID：" & orgaID & " ,lADMNewADDLink：" & isUseOfficeCodeForMenu & "]")

            '機能開放されていない場合はオフィスコードによる連携なし。すでに登録されている住所を利用
            If isUseOfficeCodeForMenu <> "1" Then
                Return
            End If

            clsLog.Debug("オフィスコードから住所情報を取得")
            Dim OfficeCodeValue As String = String.Empty

            'RRK取得のユーザ情報を取得

            Dim dcRRKSQLData As Dictionary(Of String, String) = dbRRK.getRow2dc(row)
            'add start 20190515 オフィスコード無しの登録処理
            'セッションにオフィスコードがある場合
            If browserData.ContainsKey(tblADMlinkADR.sOfficeCode) Then
                ' An office code in browserData is used for every row of the export, whichever
                ' employee the row belongs to.
                OfficeCodeValue = browserData(tblADMlinkADR.sOfficeCode)
            Else
                'セッションにオフィスコードが無い場合
                Dim Admin_Db As New clsDataTable(ADM.tableName, Nothing)
                Dim AdminRRK_List As New Dictionary(Of String, String)
                Dim TheOfficeData As New Dictionary(Of String, String)
                '運用企業と社員番号が一致するユーザ情報を引き当てる
                TheOfficeData.Add(ADM.sOrgaID, dcRRKSQLData(RRK_EX.sOrgaID))
                TheOfficeData.Add(ADM.sSyainNo, dcRRKSQLData(RRK_EX.sSyainNo))

                Admin_Db.DBSelect(Admin_Db.createWhere(TheOfficeData, False), "", "")
                AdminRRK_List = Admin_Db.getRow2dc(Nothing)

                ' Without an office code in browserData, the administrator record that matches the
                ' row's organisation and employee number supplies it; an empty result leaves the
                ' office code empty.
                If AdminRRK_List.Count > 0 Then
                    'RRKの情報内から該当する情報が取得できた
                    OfficeCodeValue = AdminRRK_List(ADM.sOfficeCode)
                Else
                    'RRKの情報内から該当する情報が取得できなかった
                    OfficeCodeValue = ""
                End If
            End If
            'add end 20190515 オフィスコード無しの登録処理

            'tblADMlinkADRのレコードを全件取得
            Dim dbADMlinkADR As New clsDataTable(tblADMlinkADR.tableName, Nothing)
            Dim AddressMasterTemp As New Dictionary(Of String, String)


            'オフィスコードが一致したレコードを対象のレコードとして抽出
            Dim tblADMlinkADRkey As New Dictionary(Of String, String)
            Dim ADMlinkADRWhere As String
            tblADMlinkADRkey.Add(tblADMlinkADR.sOrgaID, dcRRKSQLData(MSD.sOrgaID))
            tblADMlinkADRkey.Add(tblADMlinkADR.sOfficeCode, OfficeCodeValue)
            ADMlinkADRWhere = dbADMlinkADR.createWhere(tblADMlinkADRkey, False, True, True, True)

            ' The count runs before the select, so a missing address row leads to a warning and to
            ' the blanking branch below.
            If dbADMlinkADR.DBSelectCount(ADMlinkADRWhere, True) > 0 Then
                dbADMlinkADR.DBSelect(ADMlinkADRWhere, "", "")
                AddressMasterTemp = dbADMlinkADR.getRow2dc(Nothing)
            Else
                clsLog.Warn("[sOrgaID：" & dcRRKSQLData(ADM.sOrgaID) & " sSyainNo：" & dcRRKSQLData(ADM.sSyainNo) & "]　オフィスコードに対応するデータがtblADMlinkADRに存在しない")
            End If

            Dim ColumnName As String = String.Empty
            ' Maps the sU_ columns of tblADMlinkADR to the RRK_EX ura_ column names; columns
            ' without sU_ are copied under their own names. A column containing sU_ that is
            ' missing from this map throws KeyNotFoundException.
            Dim upper_Dic As New Dictionary(Of String, String) From {{tblADMlinkADR.sU_AddressA1, RRK_EX.ura_sAddressA1},
                                                                     {tblADMlinkADR.sU_AddressB1, RRK_EX.ura_sAddressB1},
                                                                     {tblADMlinkADR.sU_AddressC1, RRK_EX.ura_sAddressC1},
                                                                     {tblADMlinkADR.sU_AddressNm1, RRK_EX.ura_sAddressNm1},
                                                                     {tblADMlinkADR.sU_TelA1, RRK_EX.ura_sTelA1},
                                                                     {tblADMlinkADR.sU_TelB1, RRK_EX.ura_sTelB1},
                                                                     {tblADMlinkADR.sU_Yubin1, RRK_EX.ura_sYubin1},
                                                                     {tblADMlinkADR.sU_AddressA2, RRK_EX.ura_sAddressA2},
                                                                     {tblADMlinkADR.sU_AddressB2, RRK_EX.ura_sAddressB2},
                                                                     {tblADMlinkADR.sU_AddressC2, RRK_EX.ura_sAddressC2},
                                                                     {tblADMlinkADR.sU_AddressA3, RRK_EX.ura_sAddressA3},
                                                                     {tblADMlinkADR.sU_AddressB3, RRK_EX.ura_sAddressB3},
                                                                     {tblADMlinkADR.sU_AddressNm2, RRK_EX.ura_sAddressNm2},
                                                                     {tblADMlinkADR.sU_AddressNm3, RRK_EX.ura_sAddressNm3},
                                                                     {tblADMlinkADR.sU_Fax1, RRK_EX.ura_sFax1},
                                                                     {tblADMlinkADR.sU_Fax2, RRK_EX.ura_sFax2},
                                                                     {tblADMlinkADR.sU_Fax3, RRK_EX.ura_sFax3},
                                                                     {tblADMlinkADR.sU_TelA2, RRK_EX.ura_sTelA2},
                                                                     {tblADMlinkADR.sU_TelA3, RRK_EX.ura_sTelA3},
                                                                     {tblADMlinkADR.sU_TelB2, RRK_EX.ura_sTelB2},
                                                                     {tblADMlinkADR.sU_TelB3, RRK_EX.ura_sTelB3},
                                                                     {tblADMlinkADR.sU_TelFaxD1, RRK_EX.ura_sTelFaxD1},
                                                                     {tblADMlinkADR.sU_TelFaxD2, RRK_EX.ura_sTelFaxD2},
                                                                     {tblADMlinkADR.sU_TelFaxD3, RRK_EX.ura_sTelFaxD3},
                                                                     {tblADMlinkADR.sU_TelFaxE1, RRK_EX.ura_sTelFaxE1},
                                                                     {tblADMlinkADR.sU_TelFaxE2, RRK_EX.ura_sTelFaxE2},
                                                                     {tblADMlinkADR.sU_TelFaxE3, RRK_EX.ura_sTelFaxE3},
                                                                     {tblADMlinkADR.sU_TelFaxF1, RRK_EX.ura_sTelFaxF1},
                                                                     {tblADMlinkADR.sU_TelFaxF2, RRK_EX.ura_sTelFaxF2},
                                                                     {tblADMlinkADR.sU_TelFaxF3, RRK_EX.ura_sTelFaxF3},
                                                                     {tblADMlinkADR.sU_Yubin2, RRK_EX.ura_sYubin2},
                                                                     {tblADMlinkADR.sU_Yubin3, RRK_EX.ura_sYubin3},
                                                                     {tblADMlinkADR.sU_AddressC3, RRK_EX.ura_sAddressC3}}

            clsLog.Debug("sOfficeCode：" & OfficeCodeValue)

            'ある場合、検索した情報を利用
            If AddressMasterTemp.Count > 0 Then
                '該当する情報が取得できたものは上書き
                For Each column As String In dbADMlinkADR.GetColumns
                    ' lPrintSide and the two key columns are never copied, so the row keeps its
                    ' own organisation and office values.
                    Select Case column
                        Case tblADMlinkADR.lPrintSide,
                            tblADMlinkADR.sOfficeCode,
                            tblADMlinkADR.sOrgaID
                            Continue For

                    End Select
                    If column.Contains("sU_") Then
                        ColumnName = upper_Dic(column)
                    Else
                        ColumnName = column
                    End If

                    ' Existing keys are overwritten and new ones are added, which can add address
                    ' columns that the header map excluded.
                    If dcOfficeCodeMasterRRK.ContainsKey(ColumnName) Then
                        dcOfficeCodeMasterRRK(ColumnName) = AddressMasterTemp(column)
                    Else
                        dcOfficeCodeMasterRRK.Add(ColumnName, AddressMasterTemp(column))
                    End If
                    clsLog.Debug(column & "：" & AddressMasterTemp(column))
                Next
            Else
                '該当する情報が取得できなかったものはから文字で初期化
                For Each column As String In dbADMlinkADR.GetColumns
                    ' With no matching address row, every copied column is set to empty, so
                    ' address values already in the row are cleared.
                    Select Case column
                        Case tblADMlinkADR.lPrintSide,
                            tblADMlinkADR.sOfficeCode,
                            tblADMlinkADR.sOrgaID
                            Continue For

                    End Select
                    If column.Contains("sU_") Then
                        ColumnName = upper_Dic(column)
                    Else
                        ColumnName = column
                    End If
                    If dcOfficeCodeMasterRRK.ContainsKey(ColumnName) Then
                        dcOfficeCodeMasterRRK(ColumnName) = ""
                    Else
                        dcOfficeCodeMasterRRK.Add(ColumnName, "")
                    End If
                    clsLog.Debug(column & "：")
                Next
            End If
        End If
    End Sub

#End Region


#Region "MYプラス出力用処理"
    ' MYプラス請求書CSV用 登録処理
    Public Function createDataTable_ExportMYSeikyu(befDB As clsDataTable) As List(Of Dictionary(Of String, String))
        ' Builds the MY_SEIKYU CSV rows, one per table row, with fixed English keys as the
        ' headers. ORDER_CODE and ORDER_NAME depend on who bears the cost, and CARRIAGE is always
        ' 0.
        Dim dt As DataTable = befDB.TableValue
        Dim rec As Dictionary(Of String, String)
        Dim tmpStr As String
        Dim row As Object

        Dim dcDBData_Export As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))
        Dim seikyu_app_id As String = ""
        Dim app_name As String = ""

        For Each row In dt.Rows
            ' Any exception inside the Try is logged and rethrown, so no partially filled row
            ' is added below.
            rec = befDB.getRow2dc(row)
            Dim retDic As New Dictionary(Of String, String)

            With retDic
                Try
                    seikyu_app_id = ""
                    app_name = ""
                    '発注年月日
                    tmpStr = Format(CDate(rec(RRK_EX.dMoskmDate)), "yyyyMMdd")
                    ' dMoskmDate is parsed with CDate into yyyyMMdd here and HHmmss below; an
                    ' empty or unparseable value throws and stops the whole export.
                    retDic.Add("ORDER_DATE", tmpStr)
                    '発注時刻
                    tmpStr = Format(CDate(rec(RRK_EX.dMoskmDate)), "HHmmss")
                    retDic.Add("ORDER_TIME", tmpStr)
                    '基準コード
                    tmpStr = rec(RRK_EX.sKyotenCode)
                    retDic.Add("ORDER_BASE_CODE", tmpStr)
                    '支店名
                    tmpStr = rec(RRK_EX.sKyotenName)
                    retDic.Add("ORDER_BRANCH_NAME", tmpStr)
                    ' 費用負担が本人であれば社員IDを出力し、それ以外は00000を出力
                    Select Case rec(RRK_EX.lHiyoFutan)
                        ' Only cost-bearer code 1 reports the employee number and the applicant's
                        ' family and given names joined without a space. Every other code, empty
                        ' included, reports 00000 and the fixed label 経営資金購入.
                        Case "1"
                            seikyu_app_id = rec(RRK_EX.sSyainNo)
                            app_name = rec(RRK_EX.sApp_NameSei) & rec(RRK_EX.sApp_NameMei)
                        Case Else
                            seikyu_app_id = "00000"
                            app_name = "経営資金購入"
                    End Select
                    '発注者コード
                    retDic.Add("ORDER_CODE", seikyu_app_id)

                    '発注者名
                    retDic.Add("ORDER_NAME", app_name)

                    '商品№
                    tmpStr = rec(RRK_EX.sProductCode)
                    retDic.Add("ITEM_CODE", tmpStr)

                    '数量
                    tmpStr = rec(RRK_EX.lMoskmNum)
                    retDic.Add("ORDER_COUNT", tmpStr)

                    '単価
                    tmpStr = rec(RRK_EX.lPrice)
                    retDic.Add("ITEM_PRICE", tmpStr)
                    ' The shipping charge is the constant 0 on every row.
                    retDic.Add("CARRIAGE", "0")

                    tmpStr = rec(RRK_EX.sOrderNo)
                    retDic.Add("ORDER_NO", tmpStr)
                Catch ex As Exception
                    clsLog.Debug("請求書用データの作成に失敗しました。", ex)
                    Throw
                End Try
            End With
            dcDBData_Export.Add(retDic)
        Next

        Return dcDBData_Export
    End Function
#End Region

#Region "請求書CSV用処理"
    ' 請求書CSV用 登録処理
    Public Function createDataTable_ExportMelrevanSeikyu(befDB As clsDataTable) As List(Of Dictionary(Of String, String))
        ' Builds the Melrevan invoice rows, one per table row, keyed by Japanese header names.
        ' Organisations whose iHiyoCode is 1 get the configured account code, and all others get
        ' an empty one.
        Dim dt As DataTable = befDB.TableValue
        Dim rec As Dictionary(Of String, String)
        Dim tmpStr As String
        Dim row As Object

        Dim dcDBData_Export As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))

        '★Add Start 2017/06/05
        ' 費用負担をユーザー負担にしている企業
        ' OGM.iHiyoCodeが1(費用負担)の企業
        Dim orgaSearchDB As clsDataTable = New clsDataTable(OGM.tableName, Nothing)
        ' The organisations are loaded once, before the row loop, and sOrgaID 0 is left out of the
        ' query.
        orgaSearchDB.DBSelect("sOrgaID <> '0'", "", "")

        Dim drOGM As DataRow
        Dim list_OGMkeys As New List(Of String)
        For Each drOGM In orgaSearchDB.TableValue.Rows
            ' drOGM.Item returns Object, so this comparison is late-bound; a numeric 1 and the
            ' text 1 both match.
            If drOGM.Item(OGM.iHiyoCode) = "1" Then
                list_OGMkeys.Add(drOGM.Item(OGM.sOrgaID))
            End If
        Next
        '★Add End 2017/06/05

        For Each row In dt.Rows
            rec = befDB.getRow2dc(row)
            Dim retDic As New Dictionary(Of String, String)

            With retDic
                Try
                    '注文番号
                    tmpStr = rec(RRK_EX.sOrderNo)
                    retDic.Add("注文番号", tmpStr)
                    'データNo　→　空白
                    retDic.Add("データNo", "")
                    '企業ID
                    tmpStr = rec(RRK_EX.sOrgaID)
                    retDic.Add("企業ID", tmpStr)
                    '企業名
                    tmpStr = rec(RRK_EX.sOrgaName)
                    retDic.Add("企業名", tmpStr)
                    '請求コード
                    tmpStr = rec(RRK_EX.sSeikyuCode)
                    retDic.Add("請求コード", tmpStr)
                    '請求先名
                    tmpStr = rec(RRK_EX.sSeikyuName)
                    retDic.Add("請求先名", tmpStr)
                    '部門コード
                    tmpStr = rec(RRK_EX.sBumonCode)
                    retDic.Add("部門コード", tmpStr)
                    '勘定費目・細目コード
                    Dim tmpDataItemCode As String = ""
                    ' 費用負担ユーザー負担◆Add Start 2017/06/05
                    '本人の場合、設定値をセット(なければ空白)
                    If list_OGMkeys.Contains(rec(RRK_EX.sOrgaID)) Then
                        ' Organisations on the list get MelrevanKanjoKamokuCode from settings. IDs
                        ' are matched exactly here, unlike the lower-cased match in
                        ' createDataTable_ExportSeikyuExp.
                        tmpDataItemCode = clsSettingXML._dcXMLValue(ConfigKeys.MelrevanKanjoKamokuCode)
                    End If
                    ' 勘定費目・細目コード◆Add End 2017/06/05
                    retDic.Add("勘定費目・細目コード", tmpDataItemCode)
                    '担当者No.
                    tmpStr = rec(RRK_EX.sTantouNo)
                    retDic.Add("担当者No", tmpStr)
                    '管理コード
                    tmpStr = rec(RRK_EX.sKanriCode)
                    retDic.Add("管理コード", tmpStr)
                    '係コード
                    tmpStr = rec(RRK_EX.sKakariCode)
                    retDic.Add("係コード", tmpStr)
                    '印面
                    Dim strShirui As String = ""
                    ' Print side 1 gives 両面 and anything else gives 片面. A front pattern name
                    ' containing EcoPet appends E, giving for example 両面E; the Contains test is
                    ' case-sensitive.
                    If rec(RRK_EX.lPAPR_MODE) = "1" Then
                        strShirui = "両面"
                    Else
                        strShirui = "片面"
                    End If
                    If rec(RRK_EX.sPatternName).Contains("EcoPet") Then
                        strShirui = strShirui & "E"
                    End If
                    tmpStr = strShirui
                    retDic.Add("印面", tmpStr)
                    '印字面　→　空白
                    tmpStr = ""
                    retDic.Add("印字面", tmpStr)
                    '表パターン
                    tmpStr = rec(RRK_EX.sPatternName)
                    retDic.Add("表パターン", tmpStr)
                    '裏パターン
                    tmpStr = rec(RRK_EX.ura_sPatternName)
                    retDic.Add("裏パターン", tmpStr)
                    '注文数
                    tmpStr = rec(RRK_EX.lMoskmNum)
                    retDic.Add("注文数", tmpStr)
                    '発送予定日
                    tmpStr = Format(CDate(rec(RRK_EX.dHasoDate)), "yyyy/MM/dd")
                    ' dHasoDate supplies both the shipping date column and, as HH:mm, the print
                    ' time column.
                    retDic.Add("発送予定日", tmpStr)
                    '印刷時刻
                    tmpStr = Format(CDate(rec(RRK_EX.dHasoDate)), "HH:mm")
                    retDic.Add("印刷時刻", tmpStr)
                    '部署名
                    tmpStr = rec(RRK_EX.sBusyoNm1)
                    retDic.Add("部署名", tmpStr)
                    '氏名
                    tmpStr = rec(RRK_EX.sNameSei) & rec(RRK_EX.sNameMei)
                    retDic.Add("氏名", tmpStr)
                    '注文担当
                    tmpStr = rec(RRK_EX.sMoskmNameSei) & rec(RRK_EX.sMoskmNameMei)
                    retDic.Add("注文担当", tmpStr)
                    '配送先コード
                    tmpStr = rec(RRK_EX.sHaisoCode)
                    retDic.Add("配送先コード", tmpStr)
                    '配送種別　→　空白
                    tmpStr = ""
                    retDic.Add("配送種別", tmpStr)
                    '配送先名
                    tmpStr = rec(RRK_EX.sHaisoName)
                    retDic.Add("配送先名", tmpStr)
                    '宛先
                    tmpStr = rec(RRK_EX.sHaisoSendName)
                    retDic.Add("宛先", tmpStr)
                    '郵便番号
                    tmpStr = rec(RRK_EX.sHaisoYubin)
                    retDic.Add("郵便番号", tmpStr)
                    '住所１
                    tmpStr = rec(RRK_EX.sHaisoAdd1)
                    retDic.Add("住所１", tmpStr)
                    '住所２
                    tmpStr = rec(RRK_EX.sHaisoAdd2)
                    retDic.Add("住所２", tmpStr)
                    '住所３
                    tmpStr = rec(RRK_EX.sHaisoAdd3)
                    retDic.Add("住所３", tmpStr)
                    '電話番号
                    tmpStr = rec(RRK_EX.sHaisoContact)
                    retDic.Add("電話番号", tmpStr)
                    '注文備考
                    tmpStr = rec(RRK_EX.sBikoHacchu)
                    retDic.Add("注文備考", tmpStr)
                    '承認担当者名
                    tmpStr = rec(RRK_EX.sApp_NameSei) & rec(RRK_EX.sApp_NameMei)
                    retDic.Add("承認担当者名", tmpStr)
                    '承認担当者メールアドレス
                    tmpStr = rec(RRK_EX.sApp_EMail)
                    retDic.Add("承認担当者メールアドレス", tmpStr)
                Catch ex As Exception
                    clsLog.Debug("請求書用データの作成に失敗しました。", ex)
                    Throw
                End Try
            End With
            dcDBData_Export.Add(retDic)
        Next

        Return dcDBData_Export
    End Function
#End Region

#Region "請求書エクスポート"
    ' 請求書エクスポート用 登録処理
    Public Function createDataTable_ExportSeikyuExp(befDB As clsDataTable) As List(Of Dictionary(Of String, String))
        ' Builds the SeikyuExp invoice sheet: one line per row whose organisation has iSeikyuExp
        ' 1, then four summary lines for the box count, the goods total, the tax and the grand
        ' total. The price per box comes from settings according to print side, and the printed
        ' quantity is the ordered count times 100.
        Dim dt As DataTable = befDB.TableValue
        Dim rec As Dictionary(Of String, String)
        Dim row As Object

        Dim dcDBData_Export As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))

        Dim orgaSearchDB As clsDataTable = New clsDataTable(OGM.tableName, Nothing)
        Dim list_OGMkeys As New List(Of String)
        Dim ProductNum1 As Long
        Dim BoxTotal As Long = 0    '箱計
        Dim ProductKei1 As Long
        Dim ProductTotal As Long = 0  '品代計
        Dim BoxNum As Long  '箱
        Dim strShainId As String

        Dim strSearch As String
        Dim strMemo As String
        Dim strShushi As String

        Dim retDic As Dictionary(Of String, String)
        ' Order and shipping dates on or before this midnight print as empty; any later moment,
        ' even on the same day, prints.
        Dim moskmDateDefault As DateTime = New Date(2000, 1, 1)

        '★Add Start 2017/06/05
        ' OGM.iSeikyuExpが1の企業ID一覧
        orgaSearchDB.DBSelect("sOrgaID <> '0'", "", "")

        Dim drOGM As DataRow

        For Each drOGM In orgaSearchDB.TableValue.Rows
            If drOGM.Item(OGM.iSeikyuExp) = "1" Then
                ' IDs are stored in lower case and the row's ID is lower-cased before Contains, so
                ' the match ignores case.
                list_OGMkeys.Add(drOGM.Item(OGM.sOrgaID).ToString.ToLower)
            End If
        Next
        '★Add End 2017/06/05

        For Each row In dt.Rows
            rec = befDB.getRow2dc(row)
            ' Rows from organisations not on the list produce no line and add nothing to the
            ' totals.
            If list_OGMkeys.Contains(rec.Item(OGM.sOrgaID).ToLower) Then
                retDic = New Dictionary(Of String, String)

                With retDic
                    Try
                        'レイアウトを設定する。 String
                        strSearch = rec.Item(RRK_EX.sPatternName)
                        strSearch += " "
                        ' The layout text is the front pattern, a space and the print side: for
                        ' side 0 with no back pattern, pattern P gives P 片面, and for any other
                        ' side with back pattern Q it gives P 両面 ＋ Q. Side 0 uses
                        ' SeikyuExpPriceKatamen and any other side uses SeikyuExpPriceRyomen; CLng
                        ' throws on an empty or non-numeric setting.
                        If rec.Item(RRK_EX.lPAPR_MODE) = "0" Then
                            strSearch += "片面"
                            ProductNum1 = CLng(clsSettingXML._dcXMLValue(ConfigKeys.SeikyuExpPriceKatamen))
                        Else
                            strSearch += "両面 ＋ "
                            ProductNum1 = CLng(clsSettingXML._dcXMLValue(ConfigKeys.SeikyuExpPriceRyomen))
                        End If
                        If rec.Item(RRK_EX.ura_sPatternName) <> "" Then
                            strSearch += rec.Item(RRK_EX.ura_sPatternName)
                        End If
                        '箱…注文数値
                        BoxNum = CLng(rec.Item(RRK_EX.lMoskmNum))
                        ' The amount is the unit price times the boxes: with price 500 and
                        ' lMoskmNum 3, the line shows 数量 300, 箱 3, 単価 500 and 金額 1500.
                        ProductKei1 = ProductNum1 * BoxNum
                        .Add("所属", rec.Item(RRK_EX.sBusyoNm1))

                        strShainId = rec.Item(RRK_EX.sNameSei)

                        If rec.Item(RRK_EX.sNameMei) <> "" Then
                            ' The given name is joined with a space only when it is non-empty, so
                            ' a family name alone has no trailing space.
                            strShainId = strShainId & " " & rec.Item(RRK_EX.sNameMei)
                        End If
                        .Add("氏名", strShainId)
                        .Add("レイアウト", strSearch)

                        '数量を設定
                        .Add("数量", CStr(BoxNum * 100))

                        '箱を設定
                        .Add("箱", CStr(BoxNum))

                        '注文番号を設定
                        .Add("注文番号", rec.Item(RRK_EX.sOrderNo))

                        '社員IDを設定
                        .Add("社員ID", rec.Item(RRK_EX.sSyainNo))

                        '単価を設定
                        .Add("単価", CStr(ProductNum1))

                        '単価の計（円）を設定
                        .Add("金額", CStr(ProductKei1))

                        '発注日を設定
                        strMemo = ""
                        If CDate(rec.Item(RRK_EX.dMoskmDate)) > moskmDateDefault.Date Then
                            strMemo = Format(CDate(rec.Item(RRK_EX.dMoskmDate)), "yyyy/MM/dd HH:mm:ss")
                        End If
                        .Add("発注日", strMemo)

                        '出荷日を設定
                        strShushi = ""
                        If CDate(rec.Item(RRK_EX.dHasoDate)) > moskmDateDefault.Date Then
                            strShushi = Format(CDate(rec.Item(RRK_EX.dHasoDate)), "yyyy/MM/dd")
                        End If
                        .Add("出荷日", strShushi)

                        '請求書作成用備考を設定 
                        .Add("メモ", rec.Item(RRK_EX.sBikoHacchu))

                        '請求用コードを設定
                        .Add("請求用コード", rec.Item(RRK_EX.sBusho))
                        '箱の合計
                        BoxTotal = BoxTotal + BoxNum


                        'トータルの単価を設定
                        ProductTotal = ProductTotal + ProductKei1

                    Catch ex As Exception
                        clsLog.Debug("請求書用データの作成に失敗しました。", ex)
                        Throw
                    End Try
                End With
                dcDBData_Export.Add(retDic)
            End If
        Next

        ' The summary lines are appended even when no row matched; the totals are then zero. This
        ' first line puts the box total under 箱 with the label 箱 beside it in 注文番号, and the goods
        ' total after the label 商品代.
        retDic = New Dictionary(Of String, String)
        retDic.Add("所属", "")
        retDic.Add("氏名", "")
        retDic.Add("レイアウト", "")
        retDic.Add("数量", "")
        retDic.Add("箱", CStr(BoxTotal))
        retDic.Add("注文番号", "箱")
        retDic.Add("社員ID", "")
        retDic.Add("単価", "商品代")
        retDic.Add("金額", CStr(ProductTotal))
        retDic.Add("発注日", "")
        retDic.Add("出荷日", "")
        retDic.Add("メモ", "")
        retDic.Add("請求用コード", "")

        dcDBData_Export.Add(retDic)
        retDic = New Dictionary(Of String, String)
        retDic.Add("所属", "")
        retDic.Add("氏名", "")
        retDic.Add("レイアウト", "")
        retDic.Add("数量", "")
        retDic.Add("箱", "")
        retDic.Add("注文番号", "")
        retDic.Add("社員ID", "")
        ' The second summary line repeats the goods total under the label 品代計, with 円 in the 発注日
        ' column as a unit label.
        retDic.Add("単価", "品代計")
        retDic.Add("金額", CStr(ProductTotal))
        retDic.Add("発注日", "円")
        retDic.Add("出荷日", "")
        retDic.Add("メモ", "")
        retDic.Add("請求用コード", "")
        dcDBData_Export.Add(retDic)
        '　消費税計の計算と追加
        Dim tax_num As Double
        ' Tax is ProductTotal times the configured Tax percentage, truncated toward zero by Fix:
        ' 12345 at 10 gives 1234.5, written as 1234, and the grand total line then shows 13579. A
        ' non-numeric Tax setting makes CDbl throw.
        tax_num = Fix(ProductTotal * CDbl(clsSettingXML._dcXMLValue(ConfigKeys.Tax)) / 100)
        retDic = New Dictionary(Of String, String)
        retDic.Add("所属", "")
        retDic.Add("氏名", "")
        retDic.Add("レイアウト", "")
        retDic.Add("数量", "")
        retDic.Add("箱", "")
        retDic.Add("注文番号", "")
        retDic.Add("社員ID", "")
        retDic.Add("単価", clsSettingXML._dcXMLValue(ConfigKeys.Tax) & "%")
        retDic.Add("金額", CStr(tax_num))
        retDic.Add("発注日", "円")
        retDic.Add("出荷日", "")
        retDic.Add("メモ", "")
        retDic.Add("請求用コード", "")
        dcDBData_Export.Add(retDic)
        '　請求金額＋消費税計
        retDic = New Dictionary(Of String, String)
        retDic.Add("所属", "")
        retDic.Add("氏名", "")
        retDic.Add("レイアウト", "")
        retDic.Add("数量", "")
        retDic.Add("箱", "")
        retDic.Add("注文番号", "")
        retDic.Add("社員ID", "")
        retDic.Add("単価", "総合計")
        ' The grand total adds the truncated tax to ProductTotal, so it stays a whole number.
        retDic.Add("金額", CStr(ProductTotal + tax_num))
        retDic.Add("発注日", "円")
        retDic.Add("出荷日", "")
        retDic.Add("メモ", "")
        retDic.Add("請求用コード", "")
        dcDBData_Export.Add(retDic)
        Return dcDBData_Export

    End Function
#End Region

End Class
