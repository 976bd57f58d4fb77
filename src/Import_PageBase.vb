Imports System.IO
Imports System.Web
''' <summary>
''' Import page that refreshes itself. The first request saves the upload and starts importDos.exe.
''' Later requests with isSecond=true read that program's log to show status and progress, until
''' isEnd becomes "True".
''' </summary>
Public MustInherit Class Import_PageBase
	Inherits Result_PageBase
	''' <summary>
	''' Holds the name of the saved upload. It is also the stem of the log file name that
	''' ImportEndCheck reads.
	''' </summary>
	Protected sFILENAME As String = String.Empty
	Protected TIME As String = String.Empty
	''' <summary>
	''' Holds "True" or "False" as text, or stays empty while a run is still in progress. Any value
	''' other than "True" makes the page show progress.
	''' </summary>
	Protected isEnd As String = String.Empty
	''' <summary>
	''' The last field of the most recent log line, as text such as "45.6".
	''' </summary>
	Protected progress As String = String.Empty


	''' <summary>
	''' ファイルが存在するかチェックする 
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected MustOverride Function checkFile() As Boolean

	''' <summary>
	''' ページのメインの処理
	''' 実際の処理
	''' </summary>
	Public Overrides Sub mainProc()
		''メッセージを表示
		setMSG("%Import_PageBase_Msg_Info001%")

		Try
			result_initProc()

			'テーブル名を設定
			setTableName()

			'リフレッシュタイムをページにセット
			setRefreshTime()

			'取込対象のcsvファイル名をページにセットする
			setImportFileName()

			'ページのテンプレートをセット
			'＊＊＊＊＊マスター毎で異なる HTMLファイル名
			HTMLFileName = "Import_Result.html"
			'外務員マスターから　追加の場合は　クッキーに相関情報をセットする
			Dim isImportDRATATIA_CCoop As Boolean = False

			'ページの実行が　１回目かどうか？（すでに、cgiからimporcssが実行されているかどうか） 
			If Me("isSecond").Equals("true") Then
				''''２回目〜　リフレッシュ中の場合

				'クエリーセット
				TIME = Me("StartTime")
				clsLog.Debug("取込開始時間:" & TIME)
				sFILENAME = Me("fileName")
				clsLog.Debug("取込ファイル名：" & sFILENAME)

				'取込プロセス判定用ファイルからデータの読み込み
				Dim endcheck As Integer
				' Status codes: 0 means no log line yet or the log could not be read, 1 means
				' finished, 2 means error. Any other value means the import is still running.
				endcheck = ImportEndCheck()

				Select Case endcheck
					Case 0 'データなし
                        clsLog.Debug("Status：0")
                        isEnd = "False"
						setReplace_Value("%HelpMessage%", "")

					Case 1 '終了
						isEnd = "True"
						'完了時処理
						completeProc()
						'"%HelpMessage%"を作成
						setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")

						' The agency script hook runs only after a successful finish and only when
						' OGMGaikinAdd or DratatiaAgency is ON.
						isImportDRATATIA_CCoop = clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON")
					Case 2 'エラー
						isEnd = "True"
						'"%HelpMessage%"を作成
						setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
					Case Else '処理継続（まだインポートCGIが起動中）


						setReplace_Value("%HelpMessage%", "")




				End Select

			Else
				'１回目の実行の場合

				Dim chechFILE As Boolean
				' On the first request, the import process is started only if the subclass's file
				' check passes. Otherwise the run ends at once.
				chechFILE = checkFile()
				clsLog.Debug("チェック結果：" & chechFILE)

				If chechFILE Then

					''''１回目の実行時 ファイルあり

					isEnd = "False"
					'start時
					'インポートセクションのトランザクションを第二トランザクションとする
					Start_Shell(tableName)

				Else

					''''１回目の実行時　ファイルなし
					'cgi起動処理 cgiの起動
					'importメニューを開く
					'インポートページから起動はしない
					isEnd = "True"
					Debug.Print(appName)
					If appName = "Product_Import.aspx" Then
						setMSG("%ImportLog_msg_Error011%")
					End If

				End If

				setReplace_Value("%HelpMessage%", "")

			End If

			'　追加処理
			If isImportDRATATIA_CCoop Then
				makeDratatiaAgencyJS()

			End If

		Catch ex As Exception
			' Any exception ends the run, and the exception text is shown inside a pre block.
			setMSG("%Import_PageBase_Msg_Error001%" & vbCrLf & "<pre>" & ex.Message & "</pre>")
			'取込を終了します。<br><br>取込中にエラーが発生しました。
			'インポート終了　エラー有り
			setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
			clsLog.Err(ex.Message, ex)
			isEnd = "True"

		End Try

		setReplace_Value("%isEnd%", isEnd)
		setReplace_Value("%TIME%", TIME)
		' The file name is HTML-encoded because it comes back from the request on later refreshes.
		setReplace_Value("%sFILENAME%", System.Web.HttpUtility.HtmlEncode(sFILENAME))
		Dim S_progress As String = String.Empty

		If (Not isEnd.Equals("True")) Then
			' Only the integer part is shown, so "45.6" is displayed as "45%". An empty progress
			' value shows nothing.
			Dim progressArry() As String = progress.Split(".")
			If progressArry.Length > 0 Then
				If Not progressArry(0).Equals("") Then
					S_progress = progressArry(0) & "%"
				End If
			End If
		End If
		setReplace_Value("%progress%", S_progress)
	End Sub


	''' <summary>
	''' 追加機能
	''' 取込み時に追加した代理店をクッキーに追加する
	''' </summary>
	''' 
	''' <remarks></remarks>
	Public Overridable Sub makeDratatiaAgencyJS()

	End Sub

	''' <summary>
	''' Shell起動　 
	''' </summary>
	''' <remarks></remarks>
	Protected Sub Start_Shell(importMaster As String)

		Dim filePath As String
		filePath = Web.HttpContext.Current.Server.MapPath("../")
		Dim importBaceDire As String
		importBaceDire = clsCommon.getBaseDirectory()

		''***処理準備
		Dim dosFile As String = filePath & "importDos.exe"


		Try
			Using p As New Process()
			p.StartInfo.ErrorDialog = True
			p.StartInfo.FileName = dosFile
			p.StartInfo.CreateNoWindow = True
			p.StartInfo.UseShellExecute = False

			'クエリをセットする
			Dim objHtmlFile As HttpPostedFile = Request.Files("userfile")
            Dim fullFilePath As String
			Dim filename As String = ""
			fullFilePath = importBaceDire & "Import\"

			filename = importMaster
			filename = filename & "_" & Session.SessionID.ToString

			filename = filename & "_" & Guid.NewGuid.ToString() & "_import.csv"


			objHtmlFile.SaveAs(fullFilePath & filename)

			'プロセスに渡す
			sFILENAME = filename
			'従来　インポートcsのファイル名にOrder_idを加えていたが　ファイル名が長いためNG
			p.StartInfo.Arguments = filename

			Dim boolStart As Boolean = p.Start()
			clsLog.Debug("startProcess:" & boolStart.ToString)
			Dim dtmIn As DateTime = DateTime.Now
			' The start time is recorded after the launch and goes into the %TIME% placeholder.
			TIME = dtmIn.ToString
			End Using


		Catch ex As Exception

			clsLog.Err(ex.Message, ex)
			setMSG(ex.Message)
			isEnd = "True"
		End Try
		setReplace_Value("%TIME%", TIME)

	End Sub

	''' <summary>
	''' 第二段階（取込プロセス）の終了判定
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Function ImportEndCheck() As Integer

		Dim filePath As String
		Dim importBaceDire As String
		importBaceDire = clsCommon.getBaseDirectory()
		Dim logFileData As String
		filePath = importBaceDire & "work\"

		Dim ERR_exitcode As Integer
		Try
			Dim workPath As String = Path.GetFullPath(filePath)
			If Not workPath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
				workPath = workPath & Path.DirectorySeparatorChar
			End If
			Dim logPath As String = Path.GetFullPath(filePath + sFILENAME & ".log")
			If Not logPath.StartsWith(workPath, StringComparison.OrdinalIgnoreCase) Then
				Throw New UnauthorizedAccessException()
			End If
			logFileData = clsCommon.OpenFile_getString(logPath, FileShare.ReadWrite)
		Catch ex As Exception
			'ファイルの読み込みに失敗
			setMSG("%Import_PageBase_Msg_Info002%")
			' ERR_exitcode is never assigned, so a read failure returns 0 and the page keeps
			' polling.
			Return ERR_exitcode
		End Try

		Dim resultLineArray As New List(Of String)
		resultLineArray.AddRange(Split(logFileData, vbCrLf))
		Dim importProgressInfo As New List(Of String)

		' The second-to-last element is used because the log ends with a line break, which leaves
		' the last element empty. For example, "1,done,detail,100" followed by CRLF splits into
		' that line and "". The fields are status, message, detail and progress, and %newline% in
		' the detail becomes separate paragraphs.
		If resultLineArray.Count > 1 Then
			Dim resultLine As String = Replace(resultLineArray(resultLineArray.Count - 2), "%newline%", vbCrLf)
			resultLine = clsCommon.convertStringToResources(resultLine, stringResources)
				Dim str As String
				importProgressInfo.AddRange(resultLine.Split(","c))
				clsLog.Debug("Import状況：" & importProgressInfo(0) & ":" & importProgressInfo(1) & importProgressInfo(2) & importProgressInfo(3))

				'処理詳細
				str = importProgressInfo(2)
				str = "<p>" + str + "</p>"
				str = str.Replace(vbCrLf, "</p>" & vbCrLf & "<p>")
			' The message is HTML-encoded. The detail is inserted as built, inside its paragraph
			' tags.
			setMSG(System.Web.HttpUtility.HtmlEncode(importProgressInfo(1)) & str)

				progress = importProgressInfo(3)

				Return Integer.Parse(importProgressInfo(0))


		Else
			Return 0
		End If

	End Function


	''' <summary>
	''' ページをリロードする間隔を決定してページにセット
	''' </summary>
	''' <remarks></remarks>
	Protected Sub setRefreshTime()

		Dim refreshTime As Integer = 10
		' 10 seconds is converted to 10000 ms for the page's refresh placeholder.
		refreshTime = refreshTime * 1000
		setReplace_Value("%refresh%", refreshTime)

	End Sub


	Protected Sub setImportFileName()
		' The page name and table name are put into the page so that each refresh calls the same
		' page for the same table.
		setReplace_Value("%callImport%", appName)
		setReplace_Value("%tableName%", tableName)
	End Sub

	''' <summary>
	''' 取込完了時処理
	''' </summary>
	''' <remarks></remarks>
	Public Overridable Sub completeProc()
		setMSG("%Import_PageBase_Msg_Info003%")

	End Sub


	''' <summary>
	''' 戻るボタン　リクエストを送るJS
	''' </summary>
	''' <returns></returns>
	Protected Overrides Function setBackFunction() As String
        ' The back button runs the client-side ReturnProc() function.
        Return "ReturnProc()"
	End Function


End Class
