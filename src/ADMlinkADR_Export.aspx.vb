Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsDataTable
Imports BizCardWEB.clsAboutCSV
Imports BizCardWEB.tblADMlinkADR
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ADMlinkADR_Export
    Inherits BizCardWEB.Export_PageBase
#Region "プロパティ"
#End Region

#Region "Page_Init"
    ''' <summary>
    ''' Fills ExclusionList, then applies the mobile and permission checks before the page data and
    ''' title are set.
    ''' </summary>
    Public Overrides Sub result_initProc()

        ' ExportLink_set passes this list to both the xlsx writer and the CSV writer, so every
        ' column named here is left out of the file in either format. Entries mix column constants
        ' with literal column names.
        ExclusionList = New List(Of String)(
                New String() {
                lPrintSide,
                sAddressA2,
                sAddressA3,
                sAddressB2,
                sAddressB3,
                sAddressC1,
                sAddressC2,
                sAddressC3,
                sAddressNm2,
                sAddressNm3,
                sFax1,
                sFax2,
                sFax3,
                sTelA2,
                sTelA3,
                sTelB2,
                sTelB3,
                "sTelFaxC1",
                "sTelFaxC2",
                "sTelFaxC3",
                sYubin2,
                "sTelFaxA2",
                "sTelFaxB2",
                "sTelFaxC2",
               sYubin3,
                "sTelFaxA3",
                "sTelFaxB3",
                "sTelFaxC3",
                sTelFaxD1,
                sTelFaxD2,
                sTelFaxD3,
                sTelFaxE1,
                sTelFaxE2,
                sTelFaxE3,
                sTelFaxF1,
                sTelFaxF2,
                sTelFaxF3,
                sU_AddressA2,
                sU_AddressA3,
                sU_AddressB2,
                sU_AddressB3,
                sU_AddressC1,
                sU_AddressC2,
                sU_AddressC3,
                sU_AddressNm2,
                sU_AddressNm3,
                sU_Fax1,
                sU_Fax2,
                sU_Fax3,
                sU_TelA2,
                sU_TelA3,
                sU_TelB2,
                sU_TelB3,
                sU_TelFaxD1,
                sU_TelFaxD2,
                sU_TelFaxD3,
                sU_TelFaxE1,
                sU_TelFaxE2,
                sU_TelFaxE3,
                sU_TelFaxF1,
                sU_TelFaxF2,
                sU_TelFaxF3,
                sU_Yubin2,
                sU_Yubin3
                    })

        If isMobile() Then
            mobileError()
        Else

            '権限チェック　アクセス不許可の人
            Dim competence As Boolean = False
            ' If the stored competence value cannot be parsed as an integer, the Catch refuses it
            ' like a disallowed role.
            Try
                ' competence True means access is denied. Visual Basic Select Case does not fall
                ' through, so the empty kanri branch leaves competence False. Only that role, and
                ' any value that matches no branch, gets past the check.
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        competence = True
                    Case clsCommon.iCompetence.shonin
                        competence = True
                    Case clsCommon.iCompetence.kanri
                    Case clsCommon.iCompetence.dairiKanri
                        competence = True
                    Case clsCommon.iCompetence.dairiShinsei
                        competence = True
                End Select
            Catch ex As Exception
                competence = True
            End Try
            If competence = True Then
                Call notCompetenceError()
            End If
            ' This runs even after notCompetenceError has been called.
            Call set_PageDataProc("ADMlinkADR_Search.aspx",
                          "ADMlinkADR_List.aspx",
                          "%ADMlinkADR_Master_Title%",
                          "")

            Call setTitle("%ADMlinkADR_Export_Title%")
        End If
    End Sub
#End Region

#Region "setTableName"
    Public Overrides Sub setTableName()
        tableName = tblADMlinkADR.tableName
    End Sub
#End Region

#Region "ExportLink_set"
    ''' <summary>
    ''' DL用のリンクを表示する場合、作成する
    ''' </summary>
    ''' <param name="db"></param>
    ''' <returns>ExportLink</returns>
    ''' <remarks></remarks>
    Public Overrides Function ExportLink_set(db As clsDataTable) As String
        clsLog.Debug("ExportLink_set start", Nothing)
        Dim RtnExportLink As String
        Dim dt As Date = DateTime.Now
        ' The default extension is the general export extension. For the master tables listed
        ' below, a non-empty master extension replaces it; an empty one keeps the general value.
        Dim exportEx As String = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)
        Dim FilePath As String
        Dim FileName As String

        ' テーブル名により拡張子を設定
        Select Case tableName
            Case "ADM", "QuotationTable", "tblAddMaster", "tblGaiji", "tblHaiso", "tblProduct", "tblSeikyu", "PTM", "tblProductPTM", "tblPriceTable"
                If clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionMaster) <> "" Then
                    exportEx = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionMaster)
                End If
        End Select

        ' Files are written to an Export folder under the physical directory one level above the
        ' current request path.
        FilePath = HttpContext.Current.Server.MapPath("../") & "Export\"
        ' The file name is the table name, an underscore, the time as yyMMdd_HHmm, then a new GUID
        ' with no separator, then the extension. Two exports in the same minute therefore still
        ' get distinct names.
        FileName = tableName & "_" & dt.ToString("yyMMdd_HHmm") & System.Guid.NewGuid.ToString & "." & exportEx

        clsLog.Debug("exportEx" & exportEx, Nothing)
        clsLog.Debug("FilePath" & FilePath, Nothing)
        clsLog.Debug("FileName" & FileName, Nothing)

        ' ADMListのカラム名を関数で使用する名称に置き換え
        Dim dictRename As New Dictionary(Of String, String)
        ' The sTelFaxA1 and sTelFaxB1 table columns are written under the names held in sTelA1 and
        ' sTelB1.
        dictRename.Add("sTelFaxA1", sTelA1)
        dictRename.Add("sTelFaxB1", sTelB1)

        Dim dictEndColumnName As New Dictionary(Of String, String)
        dictEndColumnName.Add("END", "END")

        ' Only an extension of xlsx, in any letter case, goes to the Excel writer with the END
        ' column marker. Every other extension gets the CSV text from DataTable2ExportCSV, written
        ' as UTF-8.
        Select Case exportEx.ToLower()
            Case "xlsx"
                Call DataTable2xlsx_End(db.TableValue, FilePath & FileName, dictEndColumnName, ExclusionList, dictRename)
            Case Else
                System.IO.File.AppendAllText(FilePath & FileName, DataTable2ExportCSV(db.TableValue, "", ExclusionList, dictRename), System.Text.Encoding.GetEncoding("utf-8"))
        End Select

        Dim downPath As String = Page.Request.Url.Scheme & "://" & Request.Url.Authority

        ' iniファイルから送信先パス取得
        If clsSettingXML._dcXMLValue(ConfigKeys.ExportURL) <> "" Then
            downPath = clsSettingXML._dcXMLValue(ConfigKeys.ExportURL)
        End If

        ' 送信先サーバーのパスはcgi・Webの同列に作成する為、ローカルパスは不要
        Dim uriList As New List(Of String)
        uriList.AddRange(Request.Url.LocalPath.Split("/"c))


        For Each uriStr In uriList
            If uriStr.Contains("cgi") Then
                Exit For
            Else
                downPath &= uriStr & "\"
            End If
        Next

        ' WEB用のリンクの為Webディレクトリ(Export)を追加
        downPath &= "Export\"


        ' WEB側で表示するLink文章
        RtnExportLink = "<A HREF=""" & downPath & FileName & """>" & FileName & "</A>" & vbCrLf

        clsLog.Debug("ファイル保存場所 FilePath : " & FilePath, Nothing)
        clsLog.Debug("ファイルダウンロードパス downPath : " & downPath, Nothing)

        ' The returned HTML anchor points at downPath plus the file name and uses the file name as
        ' its text.
        ExportLink_set = RtnExportLink

        clsLog.Debug("ExportLink_set exit", Nothing)
    End Function
#End Region


End Class
