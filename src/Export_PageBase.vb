Imports System.IO
''' <summary>
''' mainProc drives each export request. Subclasses first supply links and titles (result_initProc)
''' and the table name (setTableName). The base then counts the matching rows and stops on zero rows
''' or on rows above the configured maximum. Otherwise it selects the rows, adds the PTM manuscript
''' columns if enabled, and writes the file through ExportLink_set.
''' </summary>
Public MustInherit Class Export_PageBase
	Inherits Result_PageBase
	''' <summary>
	''' Passed to both clsAboutCSV writers in ExportLink_set. It stays Nothing unless a subclass
	''' assigns it.
	''' </summary>
	Protected ExclusionList As List(Of String) = Nothing

	''' <summary>
	''' DBに保存されているセッション情報（getDBsessionDataで取得済み）から値を返す
	''' </summary>
	Protected Function getSesseionValue(ByVal key As String) As String
		Return DBsessionData(key)
	End Function

	''' <summary>
	''' An empty hiddenValue means the hidden value is generated by makeHiddenValue. Any other value
	''' is stored as given.
	''' </summary>
	Public Overrides Sub set_PageDataProc(ByVal backUrlSearch As String, ByVal backUrlList As String, ByVal menuIndex As String, Optional ByVal hiddenValue As String = "")

		clsLog.Debug("backUrlSearch : " & backUrlSearch)
		clsLog.Debug("backUrlList : " & backUrlList)
		clsLog.Debug("menuIndex : " & menuIndex)

		setReplace_Value("%backPage_search%", backUrlSearch)
		setReplace_Value("%back_URL_List%", backUrlList)
		setReplace_Value("%MENU_TITLE%", menuIndex)
		setOrgaID(getSesseionValue("sOrgaID"))
		If hiddenValue.Equals("") Then
			sethiddenValue(makeHiddenValue())
		Else
			sethiddenValue(hiddenValue)
		End If

	End Sub

	Protected Overrides Sub startProc()
		MyBase.startProc()
		' The request is accepted only if this page already has session keys or the browser data
		' carries "Search". In every other case the user is redirected to the error page with a
		' link back to the menu.
		If Not SessionKeys_Contains(appName) Then
			If Not browserData.Keys.Contains("Search") Then
				'不正なアクセス  検索画面以外からの遷移で、検索条件の情報なし
				clsLog.Debug("検索画面以外からの遷移で、検索条件の情報なし")

				Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "MenuOrderSystem.aspx"))
			End If
		End If
		' Session values are copied into the browser data first, and the merged browser data is
		' then written back to the session.
		setSession2BrowserData(False)
		setBrowserData2Session()

	End Sub
	''' <summary>
	''' ページ　メインプロセス
	''' </summary>
	Public Overrides Sub mainProc()

		'ページのテンプレートをセット
		HTMLFileName = "Export_Result.html"

		clsLog.Debug("mainProc(" & tableName & ")")

		result_initProc()
		setTableName()
		Dim db As clsDataTable
		' MSD and MSD1Row have their own table classes. Every other name uses the generic
		' clsDataTable for that table.
		If tableName.Equals("MSD") Then
			db = New clsMSDTable("", DBConnection)
		ElseIf tableName.Equals("MSD1Row") Then
			db = New clsMSD1RowTable("", DBConnection)
		Else
			db = New clsDataTable(tableName, DBConnection)
		End If

		'データチェック＆ ページの条件をセットする
		Dim cls As DataCheck_base = DataCheck_base.GetInstance(tableName)
		'マスターの種類によりデータチェッククラスが異なる

		cls.Proc_init(dc_loginADM, dc_loginOGM, browserData)
		Dim strWhere As String
		Dim sCount As String = ""
		strWhere = ""
		' For MSD and MSD1Row, the count runs over a derived table CNT_TABLE that joins ADM with
		' the generated condition. Other tables are counted by DBSelectCount with the plain WHERE
		' text.
		If tableName.Equals("MSD") Then
			'(取込様式もメーカ)の場合、
			strWhere = cls.createPageWhereMSD(db)
			Dim sSQL As String = "(SELECT MSD.* from MSD, ADM ".ToString
			sSQL += " where "
			sSQL += strWhere
			sSQL += ")CNT_TABLE"
			sCount = db.DBSelectCountMSD(sSQL)
		ElseIf tableName.Equals("MSD1Row") Then
			'(取込様式もメーカ)の場合、
			strWhere = cls.createPageWhere(db)

			Dim sSQL As String = "(SELECT MSD1Row.* from MSD1Row, ADM ".ToString
			sSQL += " where "
			sSQL += strWhere
			sSQL += ")CNT_TABLE"
			sCount = db.DBSelectCountMSD(sSQL)
		Else

			strWhere = cls.createPageWhere(db)

			' When Acceptance is ON, RRK_EX rows in state 1 are excluded. For example, "a=1"
			' becomes "a=1 AND lState <> 1", and an empty condition becomes just "lState <> 1".
			If tableName.ToLower.Equals("rrk_ex") Then
				If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
					'エクスポートは受付中のデータ以外を表示する
                    If Not strWhere = "" Then
                        strWhere = strWhere & " AND "
                    End If
                    strWhere = strWhere & "lState <> " & CStr(1L)

				End If
			End If

			sCount = db.DBSelectCount(strWhere)
		End If
		setReplace_Value("%DATACNT%", sCount)
		' sCount is a string compared through VB's implicit numeric conversion. A count of "0"
		' ends the request with the no-data message.
		If sCount <= 0 Then
			clsLog.Debug("<p>該当するデータはありませんでした。</p>")
			setMSG("%Export_PageBase_Msg_Error001%")
			Exit Sub
		End If

		' maxCount stays 0 when the setting is missing or not numeric, and 0 means no limit. With
		' a maximum of 1000 and a count of 1500, the error message shows 1000 and no file is
		' written.
		Dim maxCount As Integer = 0
		Try
			maxCount = Int(clsSettingXML._dcXMLValue(ConfigKeys.ExportMaxCount))
		Catch ex As Exception

		End Try
		clsLog.Debug("maxCount:" & maxCount)

		If (maxCount > 0) And (maxCount < sCount) Then
			'エクセルの上限行数を超えました。
			setMSG(getMessage("Export_PageBase_Msg_Error002", {CStr(maxCount)}))
			Exit Sub
		End If

		' The select below reuses strWhere, so the fetched rows match the counted rows, including
		' the lState filter.
		Dim setOrderBy As String = cls.createPageOrderBy(db)

		'クエリを実行
		db.DBSelect(strWhere, setOrderBy)

		'利用していない画面項目を消す
		If tableName.Equals("PTM") Then
			If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn) _
				.Equals("ON") Then
				' For PTM only, columns listing the disabled (type "0") and required (type "1")
				' manuscript fields are added when their settings are ON.
				Export_AddGenkoColumn(db, PTM.sDisableCol, "0")
			End If

			If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn) _
				.Equals("ON") Then
				Export_AddGenkoColumn(db, PTM.sNeedCol, "1")
			End If


		End If

		' The returned anchor tag is wrapped in the exportData paragraph and shown as the page
		' message.
		Dim link As String = ExportLink_set(db)
		Dim msgExport As String = "<p id=""exportData"" class=""text17"">" & link & "</p>"

		setMSG(msgExport)

	End Sub


	''' <summary>
	''' 原稿フラグを追加
	''' </summary>
	''' <param name="dbValue"></param>
	''' <param name="sColumn"></param>
	''' <remarks></remarks>
	Protected Sub Export_AddGenkoColumn(ByRef dbValue As clsDataTable, ByVal sColumn As String, ByVal sType As String)

		'列追加
		dbValue.TableValue.Columns.Add(sColumn)
		Dim sKanji As String
		'原稿データ参照
		Dim db As New clsDataTable(tblPTMEnableGenkoColumn.tablename, DBConnection)
		Dim cols As New Dictionary(Of String, String)
		cols.Add(tblPTMEnableGenkoColumn.sOrgaID, dc_loginOGM("sOrgaID"))
		cols.Add(tblPTMEnableGenkoColumn.lType, sType)
		db.DBSelect(db.createWhere(cols))
		'値編集
		For Each dr As DataRow In dbValue.TableValue.Rows
			sKanji = ""

			' lID is written into the filter expression without quotes, so it is compared as a
			' number.
			For Each drOrg As DataRow In db.TableValue.Select("lID=" & dr("lID"))
				If sKanji <> "" Then
					sKanji = sKanji & "|"
				End If
				sKanji = sKanji & drOrg("sColumn")
			Next
			dr(sColumn) = sKanji
		Next

	End Sub

	''' <summary>
	''' Writes the rows to a file in the Export folder one level above the page and returns a link
	''' to that file. The file name is the table name, "_", the current time in yyMMdd_HHmm, a new
	''' GUID, and the extension.
	''' </summary>
	Public Overridable Function ExportLink_set(db As clsDataTable) As String

		clsLog.Debug("ExportLink_set start")

		Dim linkTag As String
		'リンクのフルパス
		Dim Link As String
		'日時のフォルダを作る
		Const DATE_FORMAT = "yyMMdd_HHmm"
        Dim dtNow As DateTime = DateTime.Now
		'***エクセルファイル
		Dim ExportExtension As String = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)	' 設定ファイルから情報を取得する
		Dim exportFolder As String

		Dim exportFileName As String
		Dim HyperLink As String

        '新規作成分は作成前に挿入
        Select Case tableName
            ' These master tables use ExportExtensionMaster when it is set. All other tables keep
            ' ExportExtension.
            Case "PTM", "QuotationTable", "tblProduct", "tblPriceTable", "tblProductPTM", "tblGaiji", "tblHaiso", "tblSeikyu", "tblAddMaster", "ADM"
            If Not clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionMaster).Equals("") Then
                ExportExtension = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtensionMaster)
            End If
        End Select

        exportFolder = Web.HttpContext.Current.Server.MapPath("../") & "Export\"
        exportFileName = tableName & "_" & dtNow.ToString(DATE_FORMAT) & Guid.NewGuid.ToString() & "." & ExportExtension.ToString
		clsLog.Debug("exportEx" & ExportExtension)
        clsLog.Debug("FilePath" & exportFolder)
        clsLog.Debug("FileName" & exportFileName)

        '***拡張子で分岐
        Dim FileExtension As String = ExportExtension.ToLower
		' "xlsx" in any letter case produces an Excel file, and every other extension produces
		' UTF-8 CSV text. The GUID in the name means AppendAllText creates a new file.
		Select Case FileExtension
			Case "xlsx"
                clsAboutCSV.DataTable2xlsx(db.TableValue, exportFolder & exportFileName, ExclusionList)
            Case Else
                Dim expExportCSV As String = clsAboutCSV.DataTable2ExportCSV(db.TableValue, "", ExclusionList)
                File.AppendAllText(exportFolder & exportFileName, expExportCSV, System.Text.Encoding.GetEncoding("utf-8"))
        End Select


        '***ファイルのダウンロードパスを設定
        Link = Page.Request.Url.Scheme & "://" & Request.Url.Authority	'生成
        If Not clsSettingXML._dcXMLValue(ConfigKeys.ExportURL).Equals("") Then
            Link = clsSettingXML._dcXMLValue(ConfigKeys.ExportURL)
        End If
		'現在のディレクトリパスを調べる
		For Each PathItem As String In Request.Url.LocalPath.Split("/"c)

			'CGIディレクトリ名などが直接含まれることを避ける
			If PathItem.Contains("cgi") <> True Then
				Link = Link & PathItem & "\"
			Else
				'cgiディレクトリ名を含んだら、以降は無視 処理抜け
				Exit For
			End If

		Next
		Link = Link & "Export\"

        HyperLink = "<A HREF=""" & Link & exportFileName & """>" & exportFileName & "</A>" & vbCrLf
		linkTag = HyperLink

        clsLog.Debug("ファイル保存場所 FilePath : " & exportFolder)
        clsLog.Debug("ファイルダウンロードパス downPath : " & Link)
        clsLog.Debug("ExportLink_set exit")

		Return linkTag

	End Function

	''' <summary>
	''' 戻るボタン　リクエストを送るJS
	''' </summary>
	''' <returns></returns>
	Protected Overrides Function setBackFunction() As String
        ' The back button runs the client-side ReturnProc() function.
        Return "ReturnProc()"
	End Function

End Class
