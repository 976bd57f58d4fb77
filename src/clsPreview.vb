' Builds card preview files and the URL or HTML that shows them. Each side record gets a cache
' file name in the work folder, and its timestamps are checked against the cached file and the
' pattern. When the cache is stale it is rebuilt in this order: numeric and ruby rewriting of the
' record, optional rule-driven font edits to a copy of the LOF layout, image and QR path
' substitution, a pipe-delimited data text, native UTF generation under a shared lock, then
' UTF-to-PDF conversion. The protected field sConvertedLofFilePath carries the LOF path of the
' last side processed, and _lockObj serialises the native layout calls across every instance in
' the process. A shared routine also writes one tab-separated line per order history row, with
' freshly generated preview paths, and hands the file to an external executable.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Web
Imports System.Drawing

Imports log4net
Imports System.Threading
Public Class clsPreview
    ''' <summary>
    ''' Set in makePreview to the uniquely named LOF copy under base\work, and on a cache hit in
    ''' getPreviewPagePath to the pattern-folder LOF. After a multi-side call it therefore holds the
    ''' path for the last side handled.
    ''' </summary>
    Protected sConvertedLofFilePath As String
    ''' <summary>
    ''' Shared by all instances. It is taken only in makeUTF, so SetTableVersion,
    ''' SetPrinterPreviewMode and DllAutoMain4 run as one unit per request, with no other thread's
    ''' native call between them.
    ''' </summary>
    Private Shared _lockObj As New Object

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Wraps the path from getPreviewPagePath in an iframe when Mode_PDF is "ON", or in an img tag
    ''' otherwise, and also hands the raw path back through previewPath. The path is inserted into
    ''' the src attribute exactly as returned, with no HTML escaping.
    ''' </summary>
    Public Function setPreviewHtml(dcMSD_omote As Dictionary(Of String, String), dcMSD_ura As Dictionary(Of String, String), dc_loginADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), notCheckMakePreviewFlg As Boolean, ByRef previewPath As String, ByRef DBConnection As clsDBConnection, sSessionID As String, Optional index As Integer = -1) As String
        previewPath = getPreviewPagePath(dcMSD_omote, dcMSD_ura, dc_loginADM, dc_loginOGM, notCheckMakePreviewFlg, DBConnection, sSessionID, index:=index)
        clsLog.Debug("previewPath = " & previewPath)
        Dim rtn_str As String = ""
        ' Equals is an ordinal, case-sensitive test, so only the exact value "ON" selects the
        ' iframe; "on" or an empty value gives the img tag. The "#zoom=page-fit" fragment is added
        ' only in the iframe branch.
        If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then
            rtn_str &= " <iframe id=""iframe"" frameborder=""0"" src="""
            rtn_str &= previewPath
            rtn_str &= "#zoom=page-fit"""
            rtn_str &= "></iframe>" & vbNewLine
        Else
            rtn_str &= "<img src="""
            rtn_str &= previewPath
            rtn_str &= """>" & vbNewLine
        End If
        Return rtn_str
    End Function

    ''' <summary>
    ''' Returns one viewer URL (or physical path) per side, concatenated with no separator, so with
    ''' both dictionaries the two parts simply follow each other. If any generation fails, it
    ''' returns "PreviewErrPage.html" at once and drops whatever was built for earlier sides.
    ''' bNoPatternFileCheck turns a missing pattern file into a quiet stop. bRtnPathFilePath returns
    ''' the cache file path instead of a URL, but only while PreviewPDFHide is not "ON".
    ''' </summary>
    Public Function getPreviewPagePath(dcMSD_omote As Dictionary(Of String, String), dcMSD_ura As Dictionary(Of String, String), dc_loginADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), notCheckMakePreviewFlg As Boolean, ByRef DBConnection As clsDBConnection, sSessionID As String, Optional bWaterMark As Boolean = True, Optional bNoPatternFileCheck As Boolean = False, Optional bRtnPathFilePath As Boolean = False, Optional index As Integer = -1) As String
        Dim sReturn As String = ""
        Dim preview_dcMSD As New List(Of Dictionary(Of String, String))
        ' The New Dictionary constructor copies the entries. makePreview rewrites values in place
        ' (number conversion, list-name mapping, ruby markup), so the caller's dictionaries stay
        ' unchanged.
        preview_dcMSD.Add(New Dictionary(Of String, String)(dcMSD_omote))  '値渡し
        If (Not IsNothing(dcMSD_ura)) Then
            preview_dcMSD.Add(New Dictionary(Of String, String)(dcMSD_ura))  '値渡し
        End If
        ' The ".jpeg" start value is always replaced by the If below: ".pdf" when Mode_PDF is
        ' "ON", ".jpg" otherwise.
        Dim previewExt As String = ".jpeg"

        If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then
            previewExt = ".pdf"
        Else
            previewExt = ".jpg"
        End If

        Dim iMode As String = dc_loginOGM("iModeOfRubi")

        Dim lstPreviewFile As New List(Of String)
        Dim lstPatternPath As New List(Of String)

        'Add edit 20150326
        '使用する可能性のあるパターンを全て取得する
        Dim dbPTMs As New clsDataTable("PTM", DBConnection)
        ' Loads every PTM row for the organisation once, before the side loop, so
        ' changePatternName can choose from them for each side. Single quotes in sOrgaID are
        ' doubled to keep the SQL literal closed.
        dbPTMs.DBSelect("sOrgaID='" & Replace(dc_loginOGM("sOrgaID"), "'", "''") & "'")

        Dim dbMSDTemp As New clsMSDTable("", DBConnection)

        For Each drMSD_detail As Dictionary(Of String, String) In preview_dcMSD

            Dim dcPTM As New Dictionary(Of String, String)
            ' dcPTM starts empty, yet later lines read its dUpdate, lPatternType and F entries by
            ' indexer. This call must therefore fill it, or those reads throw.
            Dim patternFname As String = changePatternName(drMSD_detail.Item(MSD.lPatternID), drMSD_detail.Item(MSD.lPrintSide), dbPTMs, dcPTM)
            clsLog.Debug("パターンファイル名 : " & patternFname)
            ' Pattern files live under base\cgi\patternstd\<sOrgaID>\. The cache-hit LOF path and
            ' makePreview's LOF path are built from the same folder.
            Dim patternPath As String = getBaseDirectory() & "cgi\patternstd\" & drMSD_detail.Item("sOrgaID") & "\" & patternFname
            ' With bNoPatternFileCheck, Exit For abandons this side and every later one, and the
            ' method returns what sReturn holds so far (empty if this is the first side).
            ' Otherwise the exception text carries the %...% message placeholders and the pattern
            ' file name.
            If Not File.Exists(patternPath) Then
                If bNoPatternFileCheck Then
                    Exit For
                Else
                    Throw New Exception("%clsPreview_Msg_Err001%" & "\n" + vbNewLine + "%clsPreview_Msg_Err002% : " + patternFname)
                End If
            End If
            lstPatternPath.Add(patternPath)


            ' Cache key: org_syain_meishi_printside_kigawari_ followed by the first five
            ' characters of the session ID, e.g. "A01_123_7_0_0_abcde". A session ID shorter than
            ' five characters makes Substring throw. Two sessions whose IDs share the first five
            ' characters map to the same file.
            Dim cachePreviewName As String = drMSD_detail(MSD.sOrgaID) & "_" & _
                    drMSD_detail(MSD.sSyainNo) & "_" & _
                    drMSD_detail(MSD.sMeishiNo) & "_" & _
                    drMSD_detail(MSD.lPrintSide) & "_" & _
                    drMSD_detail(MSD.lKigawari) & "_" & _
                    sSessionID.Substring(0, 5)
            ' MapPath("../") resolves against the current request, so this needs a live
            ' HttpContext. The work folder here is the one above the request path, which is the
            ' same folder makePreview writes its .txt and PDF output to.
            Dim cachePath As String = HttpContext.Current.Server.MapPath("../") &
                    "work\" & cachePreviewName & previewExt
            lstPreviewFile.Add(cachePath)

            clsLog.Debug("プレビューファイル生成キャッシュ確認")
            clsLog.Debug("プレビューファイルパス : " & cachePath)
            clsLog.Debug("プレビューファイルの存在有無 : " & File.Exists(cachePath))
            clsLog.Debug("名刺データ更新日(dSCDAY) : " & drMSD_detail.Item("dSCDAY"))
            clsLog.Debug("名刺データ注文日(dMoskmDate) : " & drMSD_detail.Item("dMoskmDate"))
            clsLog.Debug("パターンファイル更新日 GetLastWriteTime(patternPath) : " & File.GetLastWriteTime(patternPath))
            clsLog.Debug("パターンマスタ更新日(dUpdate) : " & dcPTM.Item("dUpdate"))

            clsLog.Debug("プレビュー生成フラグ : " & notCheckMakePreviewFlg.ToString())

            ' If any of the three timestamps is empty, staleness cannot be judged by parsing, so
            ' regeneration is forced. Or does not short-circuit, so all three keys must exist in
            ' their dictionaries or the indexer throws.
            If drMSD_detail.Item("dSCDAY").Equals("") Or drMSD_detail.Item("dMoskmDate").Equals("") Or dcPTM.Item("dUpdate").Equals("") Then
                notCheckMakePreviewFlg = True
                clsLog.Debug("プレビュー生成フラグを強制的にON")
            End If
            ' Regenerate when forced (by the caller or by the rule above) or when no cached file
            ' exists yet; otherwise fall through to the timestamp comparison.
            If notCheckMakePreviewFlg Or Not (File.Exists(cachePath)) Then
                clsLog.Debug("プレビュー生成フラグがONまたはプレビュー画像が存在しない")

                If makePreview(drMSD_detail, patternPath, dcPTM, cachePreviewName, dc_loginADM, dc_loginOGM, DBConnection, bWaterMark:=bWaterMark) Then
                    clsLog.Debug("プレビュー生成に成功")
                Else
                    clsLog.Err("プレビュー生成に失敗")
                    Return "PreviewErrPage.html"
                End If
            Else
                ' DateTime.Parse uses the current thread culture, so stored date strings must be
                ' in a form that culture accepts, or the parse throws out of this method.
                Dim dtSCDAY As DateTime = DateTime.Parse(drMSD_detail("dSCDAY"))
                Dim dtMoskmDate As DateTime = DateTime.Parse(drMSD_detail("dMoskmDate"))
                Dim dtUpdate As DateTime = DateTime.Parse(dcPTM.Item("dUpdate"))

                Try
                    clsLog.Debug("プレビューファイル更新日 : " & File.GetLastWriteTime(cachePath))
                Catch ex As Exception
                End Try
                ' The cache is rebuilt when dSCDAY is later than dMoskmDate, earlier than the
                ' pattern master dUpdate, earlier than the pattern file's write time, or later
                ' than the cached file's write time. Example: dSCDAY 10:00 with the cache written
                ' at 09:00 gives a positive last comparison, so the preview is regenerated.
                If DateTime.Compare(dtSCDAY, dtMoskmDate) > 0 _
                    Or DateTime.Compare(dtSCDAY, dtUpdate) < 0 _
                    Or DateTime.Compare(dtSCDAY, File.GetLastWriteTime(patternPath)) < 0 _
                    Or DateTime.Compare(dtSCDAY, File.GetLastWriteTime(cachePath)) > 0 _
                    Then

                    clsLog.Debug("生成済のプレビューが古い、または名刺データ、パターンデータが更新されている")

                    If makePreview(drMSD_detail, patternPath, dcPTM, cachePreviewName, dc_loginADM, dc_loginOGM, DBConnection, bWaterMark:=bWaterMark) Then
                        clsLog.Debug("プレビュー生成に成功")
                    Else
                        clsLog.Err("プレビュー生成に失敗")

                        Return "PreviewErrPage.html"
                    End If
                Else
                    clsLog.Debug("既にプレビューが存在する為、プレビューの生成を行いませんでした。")

                    ' On a cache hit no preview is built, but the LOF name is still resolved the
                    ' same way makePreview does: lPatternType "2" asks clsAutoPS for a name based
                    ' on the record's data, and any other type uses column F.
                    Dim isJTF As Boolean = dcPTM.Item("lPatternType").Equals("2")
                    clsLog.Debug("isJTF = " & isJTF.ToString())
                    Dim lofNm As String
                    If isJTF Then
                        Dim autoPSTemp As New clsAutoPS(patternPath)
                        lofNm = autoPSTemp.GetPatternFromJTF(drMSD_detail, drMSD_detail(MSD.lPrintSide))
                    Else
                        lofNm = dcPTM.Item("F")
                    End If
                    ' On this path the field points at the pattern-folder LOF itself, not a work
                    ' copy, because no rule rewriting or copying happened.
                    sConvertedLofFilePath = getBaseDirectory() & "cgi\patternstd\" & drMSD_detail.Item("sOrgaID") & "\" & lofNm & ".lof"
                    clsLog.Debug("sConvertedLofFilePath = " & sConvertedLofFilePath)
                End If
            End If

            ' In this mode the file name is not placed in the URL. It is stored in the session
            ' table under PrevOmote or PrevUra (plus the index), and the viewer loads
            ' ZoomPreview.aspx with only the encoded query.
            If clsSettingXML._dcXMLValue(ConfigKeys.PreviewPDFHide).Equals("ON") Then
                Dim side As String = "PrevOmote"
                Dim query As String = ""

                ' The whole query, including "?", is URL-encoded, so it becomes part of the
                ' viewer's file parameter value. Example: lPrintSide "1" with index 2 gives side
                ' "PrevUra2" and query "%3fPrintSide%3d1%26index%3d2".
                If drMSD_detail(MSD.lPrintSide) = "1" Then
                    side = "PrevUra"
                    query = HttpUtility.UrlEncode("?PrintSide=1")
                End If
                ' Any index other than the default -1 is appended to the session key, and to the
                ' query as "?index=" or "&index=" depending on whether a PrintSide part is already
                ' present.
                If Not index = -1 Then
                    '今の所index招待は２面分を１レコードで持ってるパターンの為。index指定の場合は表のみ(lPrintSide=0)にのみ対応済
                    side &= index
                    If query <> "" Then
                        query += HttpUtility.UrlEncode("&index=" & index)
                    Else
                        query = HttpUtility.UrlEncode("?index=" & index)
                    End If
                End If
                ' Writes the cache file name, without folder, to the session table. The viewer URL
                ' is appended after this call has committed or rolled back.
                set_PreviewSession(sSessionID, side, cachePreviewName & previewExt, DBConnection)
                sReturn &= "../pdf_js/web/viewer.html?file=../../cgi/ZoomPreview.aspx" + query
            Else
                ' bRtnPathFilePath returns the absolute cache path. RRK2SupplyBilling relies on
                ' this to pass a real file to its image conversion.
                If bRtnPathFilePath Then
                    sReturn &= cachePath
                Else
                    clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.System_PreviewPathEncode) = " + clsSettingXML._dcXMLValue(ConfigKeys.System_PreviewPathEncode))
                    ' With System_PreviewPathEncode "1", the whole "../../work/<name>" string is
                    ' encoded, slashes included, as one parameter value; otherwise it is appended
                    ' raw.
                    If clsSettingXML._dcXMLValue(ConfigKeys.System_PreviewPathEncode).Equals("1") Then
                        sReturn &= "../pdf_js/web/viewer.html?file=" & HttpUtility.UrlEncode("../../work/" & System.IO.Path.GetFileName(cachePath))
                    Else
                        sReturn &= "../pdf_js/web/viewer.html?file=../../work/" & System.IO.Path.GetFileName(cachePath)
                    End If
                End If
            End If

        Next

        Return sReturn
    End Function

    ''' <summary>
    ''' Builds one session row (session ID, key, value, current time) and upserts it inside a
    ''' transaction. If DBUpsert reports False, the transaction is rolled back and nothing is
    ''' stored; no error reaches the caller.
    ''' </summary>
    Protected Sub set_PreviewSession(sSessionID As String, sKey As String, sValue As String, ByRef DBConnection As clsDBConnection)
        'Session情報を登録する
        Dim dbSes As New clsDataTable(tableNameList.tblSession, DBConnection)
        Dim dtSes As DataTable = dbSes.TableValue
        Dim drSes As DataRow = dtSes.NewRow
        drSes = dtSes.NewRow
        drSes(tblSession.sSessionID) = sSessionID.ToString
        drSes(tblSession.sKey) = sKey
        drSes(tblSession.sValue) = sValue
        drSes(tblSession.LastDate) = Now
        dtSes.Rows.Add(drSes)
        dbSes.TableValue = dtSes
        dbSes.DBBeginTransaction()
        If dbSes.DBUpsert() Then
            dbSes.DBCommit()
        Else
            dbSes.DBRollBack()
        End If
    End Sub

    'Add 20170628
    Protected Function makePreview(dcMSD As Dictionary(Of String, String), PTMFilePath As String, dcPTM As Dictionary(Of String, String), baseFileName As String, dc_loginADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), ByRef DBConnection As clsDBConnection, Optional bWaterMark As Boolean = True) As Boolean
        Dim rtnBool As Boolean = False
        Dim workPath As String = HttpContext.Current.Server.MapPath("../") & "work\"
        Dim utfPath As String = getBaseDirectory() & "cgi\utf\"
        Dim autoPSPath As String = getBaseDirectory() & "cgi\pattern\"


        '初期設定
        clsLog.Debug("clsDllAuto.AutoSetFilePath呼び出し")
        ' Registers the folder set with the native library before any other native call in this
        ' pipeline.
        Dim ret As Long = AutoSetFilePath(autoPSPath, autoPSPath, utfPath, autoPSPath, workPath, autoPSPath)

        '数字変換
        Dim lDefNumChgMode As Integer = Integer.Parse(dcPTM("lDefNumChgMode"))
        ' lDefNumChgMode 0 means no numeric conversion. Integer.Parse on the line above throws if
        ' the PTM value is empty or not numeric.
        If lDefNumChgMode <> 0 Then
            ' Keys are enumerated from a copy because assigning dcMSD(key) while enumerating
            ' dcMSD.Keys itself would invalidate the enumerator and throw.
            For Each key In New Dictionary(Of String, String)(dcMSD).Keys
                If isNum2StringColumn(key, lDefNumChgMode) Then
                    dcMSD(key) = msdNum2String(dcMSD(key), lDefNumChgMode)
                End If
            Next
        End If

        'リスト名振替項目へ変換する
        If Not clsSettingXML._dcXMLValue(ConfigKeys.ListNameFurikaeColumn).Equals("") Then
            ' List-name mapping runs after numeric conversion and before the dcMSD_bak snapshot,
            ' so both the printed data and the QR data see its result.
            clsWebCommon.furikaeName2Column(dcMSD)
        End If

        ' The PTM string is converted implicitly to Long, so a non-numeric value throws here. The
        ' value only feeds the non-JTF rule file name.
        Dim lKojiKin As Long = dcPTM("lIDSeisaku")
        Dim lAutofilename As String = ""
        ' The same lPatternType "2" test is used in getPreviewPagePath; the two places must agree
        ' so that the cache-hit branch and this method pick the same LOF.
        Dim isJTF As Boolean = dcPTM.Item("lPatternType").Equals("2")
        clsLog.Debug("パターンマスタの条件分岐フラグ：" & isJTF.ToString())
        If isJTF Then
            Dim autoPSTemp As New clsAutoPS(PTMFilePath)
            lAutofilename = autoPSTemp.GetPatternFromJTF(dcMSD, dcMSD("lPrintSide"), True)
            clsLog.Debug("パターン選択条件定義よりLofFile = " & lAutofilename)
        Else
            'ファイル指定の場合は複数パターンに対応する為パターンマスタのファイル名(ex.:kokunai_hor.lof)で固定
            lAutofilename = dcPTM.Item("F")
            clsLog.Debug("パターンファイル　lofName = " & lAutofilename)
        End If

        ' Path of the untouched pattern LOF. It may be swapped for a rule-rewritten copy below,
        ' and is always copied before any edit.
        Dim PrevLofPath As String = getBaseDirectory() & "cgi\patternstd\" & dcMSD("sOrgaID") & "\" & lAutofilename & ".lof"
        ' The snapshot is taken before rubiConvert, so QR codes built in lof_Replace receive plain
        ' names and ruby values rather than the "{char!ruby}" markup.
        Dim dcMSD_bak As New Dictionary(Of String, String)(dcMSD)

        ' rubiConvert rewrites name and ruby values in dcMSD. Every later step (data text,
        ' double-line, character replacement) works on the converted values.
        rubiConvert(dcMSD, dc_loginOGM)

        Dim ruleExt As String = ".rle"
        Dim ruleFilePath As String = ""
        ' Rule folder is per organisation, taken from the login OGM's sOrgaID rather than the
        ' record's.
        Dim ruleFolderPath As String = getBaseDirectory() & "cgi\rule\" & dc_loginOGM("sOrgaID") & "\"
        ' JTF patterns search the folder for the first file, in GetFiles order, whose path
        ' contains "_<side>_<lofname>.rle" (case-sensitive); a missing folder leaves no rule.
        ' Other patterns use the fixed name "<lIDSeisaku>_<side>_<lofname>.rle", e.g. 12, 0 and
        ' kokunai_hor give "12_0_kokunai_hor.rle".
        If isJTF Then
            Dim ruleList As New List(Of String)
            If IO.Directory.Exists(ruleFolderPath) Then
                Dim ruleFiles() As String = IO.Directory.GetFiles(ruleFolderPath, "*" & ruleExt)
                ruleList.AddRange(ruleFiles)
                For Each ruleFile As String In ruleList
                    If (InStr(ruleFile, "_" & dcMSD("lPrintSide") & "_" & lAutofilename & ruleExt, CompareMethod.Binary) <> 0) Then
                        ruleFilePath = ruleFile
                        Exit For
                    End If
                Next
            End If
        Else
            ruleFilePath = ruleFolderPath & lKojiKin.ToString + "_" + dcMSD("lPrintSide") + "_" + lAutofilename + ruleExt
        End If
        clsLog.Debug("ruleファイル：" + ruleFilePath)
        If ruleFilePath.Equals("") Then
            'ルールファイルの指定がない場合は処理しない
        Else
            ' A named rule file that does not exist is ignored, and the preview is built from the
            ' plain pattern LOF.
            If File.Exists(ruleFilePath) Then
                'LOFファイルの書き換えを行う
                PrevLofPath = lof_FontRule(PrevLofPath, ruleFilePath, dcMSD)
                clsLog.Debug("ルール適用LOFファイルを作成")
            Else
                'ルールファイルが見つからない場合はルールなしで作成
            End If
        End If
        ' Unique temporary LOF in base\work: the LOF name plus the tick count with its sign bit
        ' cleared, so it is never negative. Example: a TickCount of -5 masks to 2147483643, giving
        ' "kokunai_hor2147483643.LOF".
        sConvertedLofFilePath = getBaseDirectory() & "work\" & lAutofilename & (System.Environment.TickCount And Integer.MaxValue).ToString() & ".LOF"

        ' Overwrite is allowed. All later edits (lof_Replace, the native call) touch only this
        ' copy, never the pattern or rule-output LOF.
        File.Copy(PrevLofPath, sConvertedLofFilePath, True)

        ' The double-line conversion runs only when DoubleLine is "ON" and the login OGM has
        ' iGaikinFlg "1" or "2"; a missing key or any other value skips it.
        If clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
            If dc_loginOGM.ContainsKey(OGM.iGaikinFlg) Then
                Select Case dc_loginOGM(OGM.iGaikinFlg)
                    Case "1", "2"
                        clsDratatia.Dratatia_ShikakuDoubleLine(dcMSD)
                    Case Else

                End Select
            End If
        End If
        '文字列変換
        If clsSettingXML._dcXMLValue(ConfigKeys.StringCharReplace) <> "" Then
            ' Character replacement runs last of the value rewrites, after ruby markup, so its
            ' rules also apply to the generated markup.
            clsWebCommon.StringCharReplace(clsSettingXML._dcXMLValue(ConfigKeys.StringCharReplace), dcMSD, False)
        End If
        Dim sDataTextFname As String = baseFileName & ""
        ' The data text is built before lof_Replace runs. Its d_allcolor field therefore reads
        ' COLOR= from the copied LOF as it stands now.
        Dim epsTxt As String = makeDataText(sDataTextFname, dcMSD, dc_loginOGM, sConvertedLofFilePath, DBConnection)
        Dim textEncode As String = clsSettingXML._dcXMLValue(ConfigKeys.AutoFileEncode)
        ' An empty AutoFileEncode setting falls back to shift_jis for the data text file. The LOF
        ' files written elsewhere in this class are UTF-8.
        If textEncode.Equals("") Then textEncode = "shift_jis"
        sDataTextFname = workPath & sDataTextFname & ".txt"

        clsLog.Debug("sDataTextFname = " & sDataTextFname)
        clsLog.Debug("epsTxt = " & epsTxt)
        ' Writes the data text to <request work folder>\<baseFileName>.txt. Both the external tool
        ' and makeUTF read it by this path.
        OpenFile_writeString(sDataTextFname, epsTxt, textEncode)

        ' On failure the method returns False before any UTF or PDF work, and getPreviewPagePath
        ' then returns the error page.
        If lof_Replace(sConvertedLofFilePath, dcMSD, dcMSD_bak, baseFileName) Then
            clsLog.Debug("LOFファイルの書き換え成功")
        Else
            'ログ出力、エラーページ表示
            clsLog.Debug("LOFファイルの書き換え失敗")
            Return rtnBool
        End If

        'utfファイルのパスを取得
        Dim mapFilePath As String = workPath & baseFileName & ".map"
        Dim sFontCode As Integer = 0
        ' External mode hands the whole UTF and PDF build to MakeUTFandPDF.exe and waits for it to
        ' exit. The result is True whenever Start and WaitForExit return without throwing; the
        ' process exit code is not inspected.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeUTFandPDF_ExternMode).Equals("ON") Then
            Try
                Dim p As New Process
                p.StartInfo.ErrorDialog = True
                p.StartInfo.FileName = HttpContext.Current.Server.MapPath("../") & "MakeUTFandPDF.exe" 'パス名はそれぞれの環境に合わせたものにする。
                p.StartInfo.CreateNoWindow = True
                p.StartInfo.UseShellExecute = False
                ' Only the LOF path is wrapped in quotes; the data text path is passed bare as the
                ' first argument.
                p.StartInfo.Arguments = sDataTextFname & " " & """" & sConvertedLofFilePath & """"
                clsLog.Debug("p.StartInfo.Arguments=" & p.StartInfo.Arguments)
                clsLog.Debug("p.StartInfo.FileName =" & p.StartInfo.FileName)
                ' A missing executable is only logged here. p.Start then throws, the empty Catch
                ' swallows it, and rtnBool stays False.
                If Not IO.File.Exists(p.StartInfo.FileName) Then
                    clsLog.Debug("Error UTF,PDF MakeTool not found.")
                End If
                Dim bStarted = p.Start() '実行

                p.WaitForExit() '終了まで待機する
                rtnBool = True
            Catch ex As Exception
            End Try
        Else

            'プレビュー処理時間を計測する場合
            Dim fontType As Long = 1L
            Dim startDate As DateTime = Now
            If makeUTF(sConvertedLofFilePath, sDataTextFname, mapFilePath, fontType, sFontCode) Then
                Dim utfuName As String = utfPath & baseFileName & ".utf"
                ' Online deployments that hide the watermark build both PDFs. And (not AndAlso)
                ' makes both conversions run even if the first fails, and the result is True only
                ' if both return 1.
                If clsSettingXML._dcXMLValue(ConfigKeys.Online).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OnlinePreviewHideWatermark).Equals("ON") Then
                    'オンライン版でウォーターマーク無しでのプレビュー生成を行う場合にオンラインPDFを併用作成
                    'オンラインPDFのファイル名 [%sDataTextFname%]_online.pdf
                    Dim rtn_pdfboolean As Boolean = Me.makePreviewPDF(utfuName, sDataTextFname.Replace(".txt", "")) And Me.makeOnlineCardPDF(utfuName, sDataTextFname.Replace(".txt", ""))
                    rtnBool = rtn_pdfboolean
                Else
                    Dim makePreivewRes As Boolean
                    ' bWaterMark True uses makePreviewPDF, whose watermark depends on the
                    ' Watermark setting. False uses makeOnlineCardPDF, which never adds one and
                    ' writes the _online.pdf name.
                    If bWaterMark Then
                        makePreivewRes = Me.makePreviewPDF(utfuName, sDataTextFname.Replace(".txt", ""))
                    Else
                        makePreivewRes = Me.makeOnlineCardPDF(utfuName, sDataTextFname.Replace(".txt", ""))
                    End If

                    Dim endDate As DateTime = Now
                    Dim ts As TimeSpan = endDate.Subtract(startDate)
                    clsLog.Debug("プレビュー処理時間(" & CStr(startDate) & "～" & CStr(endDate) & ")：" & ts.ToString)
                    rtnBool = makePreivewRes
                End If

            Else
                rtnBool = False
            End If
        End If

        Return rtnBool
    End Function

    'MSDからのデータの置換文字を元に戻す
    Protected Function msdString2String(ByVal msdStr As String, ByVal changeMode As Long) As String
        'MSDからのデータはスペースがメソッドの都合上" ^ "に置き換えられている為置換を行う
        msdStr = msdStr.Replace(" ^ ", " ")
        'MSDからのデータはシングルクォートがメソッドの都合上^に置き換えられている為置換を行う
        msdStr = msdStr.Replace("^", "'")
        Return msdStr
    End Function

    ''' <summary>
    ''' First undoes the stored substitutions: " ^ " becomes a space, then any remaining "^" becomes
    ''' an apostrophe. The order matters, since the reverse order would turn " ^ " into " ' ".
    ''' Example: "A ^ B^s" → "A B's". After that the value is widened, narrowed or turned into kanji
    ''' numerals according to changeMode.
    ''' </summary>
    Protected Function msdNum2String(ByVal msdStr As String, ByVal changeMode As Long) As String
        ' Runs for every mode, so the "^" restoration happens even when changeMode matches none of
        ' the cases below.
        msdStr = msdString2String(msdStr, changeMode)
        'modeに合わせて変換をする
        Select Case changeMode
            ' NUMTOKANJI and NUMTOKANJI_NOTYUBIN convert identically here. They differ only in
            ' isNum2StringColumn, which keeps postal code columns out of the NOTYUBIN mode.
            Case NumChangeMode.NUMTOKANJI
                '全角化後漢数字化
                msdStr = StrConv(msdStr, VbStrConv.Wide, 0)
                msdStr = clsCommon.string2japaneseNum(msdStr)
            Case NumChangeMode.NUMTOBIGNUM
                '全角化
                msdStr = StrConv(msdStr, VbStrConv.Wide, 0)
            Case NumChangeMode.NUMTOKANJI_NOTYUBIN
                '全角化後漢数字化
                msdStr = StrConv(msdStr, VbStrConv.Wide, 0)
                msdStr = clsCommon.string2japaneseNum(msdStr)
            ' BIGNUMTOSML is the only narrowing mode, and isNum2StringColumn applies it to every
            ' key in the record.
            Case NumChangeMode.BIGNUMTOSML
                '半角化
                msdStr = StrConv(msdStr, VbStrConv.Narrow, 0)
            ' KURAIADD skips the widening step and passes True to string2japaneseNum, unlike the
            ' other kanji modes.
            Case NumChangeMode.KURAIADD
                '位付きで漢数字化
                msdStr = clsCommon.string2japaneseNum(msdStr, True)
        End Select
        Return msdStr
    End Function

    'Add 20150326
    Protected Function isNum2StringColumn(key As String, changeMode As NumChangeMode) As Boolean
        ' Decides which MSD keys msdNum2String touches. For the kanji and wide modes, only the
        ' listed mobile, address, phone and fax columns, plus postal columns except under
        ' NUMTOKANJI_NOTYUBIN. For BIGNUMTOSML, every key. Any other mode value returns False.
        Dim retBool As Boolean = False
        '共通: 半角化
        'full, small 半角化、全角化
        'formal, small 漢数字化
        'formal, small, narrow 半角化後漢数字化
        Select Case changeMode
            Case NumChangeMode.NUMTOKANJI, NumChangeMode.NUMTOBIGNUM, NumChangeMode.NUMTOKANJI_NOTYUBIN, NumChangeMode.KURAIADD
                Select Case key
                    Case "sKeitai", "sKeitai2", "sKeitai3", _
                         "sAddressA1", "sAddressB1", "sAddressC1", _
                         "sAddressA2", "sAddressB2", "sAddressC2", _
                         "sAddressA3", "sAddressB3", "sAddressC3", _
                         "sTelA1", "sTelB1", "sFax1", "sTelFaxD1", "sTelFaxE1", "sTelFaxF1", _
                         "sTelA2", "sTelB2", "sFax2", "sTelFaxD2", "sTelFaxE2", "sTelFaxF2", _
                         "sTelA3", "sTelB3", "sFax3", "sTelFaxD3", "sTelFaxE3", "sTelFaxF3"
                        retBool = True
                    Case "sYubin1", "sYubin2", "sYubin3"
                        'formal, narrowの場合に一部カラムは漢数字化を行わない
                        If (Not changeMode.Equals(NumChangeMode.NUMTOKANJI_NOTYUBIN)) Then
                            retBool = True
                        Else
                            retBool = False
                        End If
                    Case Else
                        retBool = False
                End Select
            Case NumChangeMode.BIGNUMTOSML
                retBool = True
            ' Mode values outside the enum leave retBool at False, so no column is converted.
            Case Else
        End Select
        Return retBool
    End Function

    ''' <summary>
    ''' Only iModeOfRubi "1" builds ruby markup. "3" leaves the record untouched. Every other value
    ''' only unformats ruby when sJidori is "1". The dictionary is changed in place.
    ''' </summary>
    Protected Sub rubiConvert(ByRef dcMSD As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String))
        Dim sRubiSei As String = ""
        Dim sRubiMei As String = ""
        Dim iMode As String = dc_loginOGM("iModeOfRubi")
        ''ルビの処理
        If iMode = CStr(1) Then
            sRubiSei = dcMSD("sNameSei")
            sRubiMei = dcMSD("sNameMei")
            'Add 20150417 [ジョルダン]で名前が2行にならない。
            'UPD 2005.05.19
            clsLog.Debug("sRubiSei : " & dcMSD("sRubiSei"))
            clsLog.Debug("sRubiMei : " & dcMSD("sRubiMei"))

            ' Working copies of the ruby strings are handed to unFormatRubi, and their lengths,
            ' not the dictionary values, decide below whether any ruby exists.
            Dim sRubiSeiFmt As String = dcMSD("sRubiSei")
            Dim sRubiMeiFmt As String = dcMSD("sRubiMei")
            unFormatRubi(True, sRubiSeiFmt, sRubiMeiFmt, dcMSD)

            ' ルビの文字数カウント
            clsLog.Debug("ルビ文字数カウント : " & CStr(sRubiSeiFmt.Length + sRubiMeiFmt.Length))
            ' With no ruby characters at all, both ruby fields are cleared, leaving the names as
            ' plain text.
            If (sRubiSeiFmt.Length + sRubiMeiFmt.Length) > 0 Then
                ' sJidori "1" only unformats the ruby in place; the per-character markup below is
                ' built only for other values.
                If dcMSD("sJidori").Equals("1") Then
                    unFormatRubi(True, dcMSD("sRubiSei"), dcMSD("sRubiMei"), dcMSD)
                Else
                    Dim tmpRubi As New List(Of String)
                    ' Pairs each text element of the surname with one comma-separated ruby item,
                    ' after removing "@\". Example: sNameSei "山田" with sRubiSei "やま,だ" gives
                    ' "{山!やま}{田!だ}"; with only "やま", the second becomes "{田!}".
                    tmpRubi.AddRange(dcMSD("sRubiSei").Replace("@\", "").Split(","))
                    Dim tmpRubiSei As String = ""
                    Dim bRubi As Boolean = True
                    ' StringInfo counts text elements, so a surrogate pair or combined character
                    ' takes one ruby slot instead of two.
                    Dim nameSei As New StringInfo(dcMSD(MSD.sNameSei))
                    For i As Integer = 0 To nameSei.LengthInTextElements - 1
                        Dim nameSeiChar As String = nameSei.SubstringByTextElements(i, 1)
                        ' Once the ruby list runs out, bRubi stays False, so every remaining
                        ' character gets empty ruby.
                        If tmpRubi.Count <= i Then
                            bRubi = False
                        End If
                        If bRubi Then
                            tmpRubiSei &= "{" & nameSeiChar & "!" & tmpRubi(i) & "}"
                        Else
                            tmpRubiSei &= "{" & nameSeiChar & "!" & "}"
                        End If
                    Next

                    Dim tmpRubi2 As New List(Of String)
                    ' The given-name pass repeats the surname logic independently, with its own
                    ' ruby list and its own bRubi flag.
                    tmpRubi2.AddRange(dcMSD("sRubiMei").Replace("@\", "").Split(",")) '@\のせいで ﾃﾞｽｶで印字される現象を回避
                    Dim tmpRubiMei As String = ""
                    bRubi = True
                    Dim nameMei As New StringInfo(dcMSD(MSD.sNameMei))
                    For i As Integer = 0 To nameMei.LengthInTextElements - 1
                        Dim nameMeiChar As String = nameMei.SubstringByTextElements(i, 1)
                        If tmpRubi2.Count <= i Then
                            bRubi = False
                        End If

                        If bRubi Then
                            tmpRubiMei &= "{" & nameMeiChar & "!" & tmpRubi2(i) & "}"
                        Else
                            tmpRubiMei &= "{" & nameMeiChar & "!" & "}"
                        End If
                    Next

                    Dim bName As Boolean = True
                    ' When ListNameFurikaeLength is set and the surname is empty, the markup is
                    ' written into the ruby fields and the name fields stay as they are.
                    If Not clsSettingXML._dcXMLValue(ConfigKeys.ListNameFurikaeLength).Equals("") Then

                        If dcMSD("sNameSei").Equals("") Then
                            bName = False
                        End If
                    End If

                    clsLog.Debug("tmpRubiSei : " & tmpRubiSei)
                    clsLog.Debug("tmpRubiMei : " & tmpRubiMei)
                    clsLog.Debug("bName      : " & bName)

                    ' Normally the markup replaces the name fields, and the ruby fields are set to
                    ' a single full-width space rather than emptied.
                    If bName Then
                        dcMSD("sNameSei") = tmpRubiSei
                        dcMSD("sNameMei") = tmpRubiMei
                        dcMSD("sRubiSei") = "　"
                        dcMSD("sRubiMei") = "　"
                    Else
                        dcMSD("sRubiSei") = tmpRubiSei
                        dcMSD("sRubiMei") = tmpRubiMei
                    End If
                End If
            Else
                dcMSD("sRubiSei") = ""
                dcMSD("sRubiMei") = ""
            End If
            ''ルビあり全角カナルビの処理
        ElseIf iMode = CStr(3) Then
            'ルビなしの処理
        Else
            ' For modes other than "1" and "3", only sJidori "1" triggers unFormatRubi, passing
            ' False as its first argument.
            If dcMSD("sJidori").Equals("1") Then
                Dim i1 As Integer = dc_loginOGM("iSizeOfRubi")
                Dim i2 As Integer = dc_loginOGM("iSizeOfRubi")
                unFormatRubi(False, dcMSD("sRubiSei"), dcMSD("sRubiMei"), dcMSD)
            End If
        End If

    End Sub

    ''' <summary>文字置換後のlofファイルから必要部品のついた完成パターンのlofファイルを生成する
    ''' </summary>
    Protected Function lof_FontRule(lofFilePath As String, ruleFilePath As String, dcMSD As Dictionary(Of String, String)) As String
        ' Starts as the input path so that any exception while writing falls back to the
        ' unrewritten LOF. Two passes over the rule CSV first total the byte length of each rule's
        ' columns, then turn rules whose total reaches their threshold into font settings. Those
        ' settings are written over the matching LOF items.
        Dim rtnLofFilePath As String = lofFilePath
        Dim lofCheckByte As New Dictionary(Of String, Integer)
        Dim lofCheck As New Dictionary(Of String, Integer)
        Dim ruleConfig As New List(Of String)
        ' Double quotes are removed from the whole file before splitting on CRLF, so quoted CSV
        ' values lose their quotes and a quoted comma still splits.
        ruleConfig.AddRange(Split(clsCommon.OpenFile_getString(ruleFilePath).Replace("""", ""), vbCrLf))

        '文字数制限を計算し辞書化
        For Each ruleRow In ruleConfig
            ' Blank lines, including the one after a trailing CRLF, are skipped in both passes.
            If ruleRow.Equals("") Then
                Continue For
            End If
            Dim arruleData As New List(Of String)
            arruleData.AddRange(ruleRow.Split(","))
            ' Rows sharing a rule number pool their byte counts, and the last row's checkByte
            ' becomes the threshold. Example: rule 202 with sJyusyo1 at 20 bytes and sJyusyo2 at
            ' 10 bytes, threshold 27: total 30 ≥ 27, so the rule fires.
            If lofCheckByte.Keys.Contains(arruleData(ruleColumn.ruleNo)) Then
                lofCheckByte(arruleData(ruleColumn.ruleNo)) = Integer.Parse(arruleData(ruleColumn.checkByte))
            Else
                lofCheckByte.Add(arruleData(ruleColumn.ruleNo), Integer.Parse(arruleData(ruleColumn.checkByte)))
            End If

            ' The column value is looked up in the record through lofColumn2MSDValue and measured
            ' by gf_GetByte_Length.
            Dim setbyte As Integer = clsCommon.gf_GetByte_Length(clsWebCommon.lofColumn2MSDValue(arruleData(ruleColumn.lofColumn), dcMSD))
            If lofCheck.Keys.Contains(arruleData(ruleColumn.ruleNo)) Then
                lofCheck(arruleData(ruleColumn.ruleNo)) += setbyte
            Else
                lofCheck.Add(arruleData(ruleColumn.ruleNo), setbyte)
            End If

        Next

        ' Block membership lets a rule on one part also restyle every other part of the same LOF
        ' block.
        Dim dcLofBlock As Dictionary(Of String, lofBlock) = getBlock(lofFilePath)

        Dim rule As New Dictionary(Of String, fontRule)
        For Each ruleRow In ruleConfig
            Dim arruleData As New List(Of String)
            arruleData.AddRange(ruleRow.Split(","))

            If ruleRow.Equals("") Then
                Continue For
            End If
            ' A rule applies when its total byte length is equal to or greater than its threshold.
            ' Its rows are all skipped otherwise.
            If lofCheckByte(arruleData(ruleColumn.ruleNo)) <= lofCheck(arruleData(ruleColumn.ruleNo)) Then
                ' ルール追加
                If rule.ContainsKey(arruleData(ruleColumn.ruleNo)) Then
                    ' Later rows of an active rule only add their column name; their font values
                    ' are ignored.
                    If Not rule(arruleData(ruleColumn.ruleNo)).lstName.Contains(arruleData(ruleColumn.lofColumn)) Then
                        rule(arruleData(ruleColumn.ruleNo)).lstName.Add(arruleData(ruleColumn.lofColumn))
                    End If
                Else
                    ' The first qualifying row of a rule number supplies every font parameter of
                    ' that rule.
                    Dim ruleItem = New fontRule
                    Dim listname As New List(Of String)
                    listname.Add(arruleData(ruleColumn.lofColumn))
                    ruleItem.lstName = listname
                    ' Each argument is picked by ruleColumn name, so the CSV's alternating size
                    ' and baseline layout is mapped correctly onto setRule's sizes-then-baselines
                    ' order. Parse errors throw out of lof_FontRule.
                    ruleItem.setRule(Long.Parse(arruleData(ruleColumn.ruleNo)), _
                                             listname, _
                                             Long.Parse(arruleData(ruleColumn.checkByte)), _
                                             Double.Parse(arruleData(ruleColumn.Font_InterVal)), _
                                             Double.Parse(arruleData(ruleColumn.FontJ_Size)), _
                                             Double.Parse(arruleData(ruleColumn.FontE_Size)), _
                                             Double.Parse(arruleData(ruleColumn.FontN_Size)), _
                                             Double.Parse(arruleData(ruleColumn.FontJ_Base)), _
                                             Double.Parse(arruleData(ruleColumn.FontE_Base)), _
                                             Double.Parse(arruleData(ruleColumn.FontN_Base)), _
                                             arruleData(ruleColumn.henkei), _
                                             arruleData(ruleColumn.henkeiparsec))
                    rule(arruleData(ruleColumn.ruleNo)) = ruleItem
                End If
                ' If the column is a part of any block, all of that block's parts join the rule's
                ' name list, without duplicates.
                For Each partsItem As lofBlock In dcLofBlock.Values
                    If partsItem.partsNameList.Contains(arruleData(ruleColumn.lofColumn)) Then
                        For Each partsItemName As String In partsItem.partsNameList
                            If Not rule(arruleData(ruleColumn.ruleNo)).lstName.Contains(partsItemName) Then
                                rule(arruleData(ruleColumn.ruleNo)).lstName.Add(partsItemName)
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Dim lofFileArr As String = clsCommon.OpenFile_getString(lofFilePath)
        Dim lofConfig As New List(Of String)
        lofConfig.AddRange(Split(lofFileArr, vbCrLf))

        ' For each rule and each item name, a line equal to "NAME=<item>" (tabs ignored) opens the
        ' item. Following lines are rewritten until one containing "ITEMDEF" ends it.
        For Each keyitem In rule.Keys
            For Each ruleName In rule(keyitem).lstName
                Dim bName As Boolean = False
                Dim rowItemCount As Integer = 0
                ' The copy is enumerated because lofConfig(rowItemCount) is assigned inside the
                ' loop; assigning into the list being enumerated would throw. rowItemCount tracks
                ' the matching index.
                For Each rowItem In New List(Of String)(lofConfig)
                    If rowItem.Replace(vbTab, "").Equals("NAME=" & ruleName) Then
                        bName = True
                    End If

                    If bName Then
                        ' Select Case True takes the first Contains that matches, so order
                        ' matters. The trailing spaces in "CSIZE " and "BASELINE " keep them from
                        ' matching CSIZEE/CSIZEN or BASELINEE/BASELINEN lines.
                        Select Case True
                            Case rowItem.Contains("ITEMDEF")
                                bName = False
                                Exit For
                            Case rowItem.Contains("CH")
                                If Not rule(keyitem).sHenkei.Equals("") Then
                                    ' Written only when henkei was not "0". The scale is (100 −
                                    ' HenkeiParsec) × 0.01, so HenkeiParsec 10 gives "CH    = H,
                                    ' 0.9, 0.1, 0.01" when henkei is neither "0" nor "1".
                                    lofConfig(rowItemCount) = gTab(1) & "CH    = " & rule(keyitem).sHenkei & ", " & ((100 - rule(keyitem).lHenkeiParsec) * 0.01) & ", 0.1, 0.01"
                                End If
                            Case rowItem.Contains("CP")
                                ' "0.00" formatting uses the current culture; 2 becomes "2.00".
                                ' Baseline lines below are written with gTab(0) and the character
                                ' lines with gTab(1).
                                lofConfig(rowItemCount) = gTab(1) & "CP    = " & rule(keyitem).lMojiSpace.ToString("0.00")
                            Case rowItem.Contains("CSIZE ")
                                lofConfig(rowItemCount) = gTab(1) & "CSIZE  = " & rule(keyitem).lFontSize.ToString("0.00")
                            Case rowItem.Contains("CSIZEE")
                                lofConfig(rowItemCount) = gTab(1) & "CSIZEE = " & rule(keyitem).lFontSizeObun.ToString("0.00")
                            Case rowItem.Contains("CSIZEN")
                                lofConfig(rowItemCount) = gTab(1) & "CSIZEN = " & rule(keyitem).lFontSizeSuji.ToString("0.00")
                            Case rowItem.Contains("BASELINE ")
                                lofConfig(rowItemCount) = gTab(0) & "BASELINE  = " & rule(keyitem).lBaseWabun.ToString("0.00")
                            Case rowItem.Contains("BASELINEE")
                                lofConfig(rowItemCount) = gTab(0) & "BASELINEE = " & rule(keyitem).lBaseObun.ToString("0.00")
                            Case rowItem.Contains("BASELINEN")
                                lofConfig(rowItemCount) = gTab(0) & "BASELINEN = " & rule(keyitem).lBaseSuji.ToString("0.00")
                        End Select
                    End If
                    rowItemCount += 1
                Next
            Next
        Next

        ' Rejoined with CRLF, matching the split above, so untouched lines keep their original
        ' content.
        lofFileArr = String.Join(vbCrLf, lofConfig)

        Try
            ' The whole path is lowercased, then the organisation's pattern folder is swapped for
            ' "work\". Example: base\cgi\patternstd\A01\kokunai_hor.lof →
            ' base\work\kokunai_hor.lof@ (lowercase). If the folder text is not found, the file is
            ' written beside the original.
            rtnLofFilePath = lofFilePath.ToLower.Replace("cgi\patternstd\" & dcMSD("sOrgaID").ToLower & "\", "work\")

            rtnLofFilePath &= "@"
            OpenFile_writeString(rtnLofFilePath, lofFileArr, "utf-8")
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' A write failure returns the original path, so the preview is built without the
            ' rule's font changes.
            rtnLofFilePath = lofFilePath
        End Try

        Return rtnLofFilePath
    End Function

    ''' <summary>
    ''' Edits the LOF copy in place. sJidori "1" switches TYPE=NAME items to TYPE=D_STANDARD, fixed
    ''' image FNAME lines are repointed to the organisation's Parts folder, and, when enabled, QR
    ''' code images are generated from dcQRMSD and linked. Returns False on exception, and also when
    ''' a PDF image is used without PDFinIMAGE, in which case nothing is written.
    ''' </summary>
    Protected Function lof_Replace(sConvertedLofFilePath As String, dcMSD As Dictionary(Of String, String), dcQRMSD As Dictionary(Of String, String), sBaseFileName As String) As Boolean
        Dim rtnBool As Boolean = False
        Try
            '文字取消し
            Dim lofText As String = clsCommon.OpenFile_getString(sConvertedLofFilePath)
            Dim isNotJidori As Boolean = dcMSD("sJidori").Equals("1")
            clsLog.Debug("字取り無効フラグ：" & isNotJidori)
            If isNotJidori Then
                lofText = lofText.Replace("TYPE=NAME", "TYPE=D_STANDARD")
            End If

            'write固有:　logo change等での固有イメージのパス変更
            Dim changeLogoPath As String = getBaseDirectory() & "cgi\Parts\" & dcMSD("sOrgaID") & "\"

            Dim arLofConfig As New List(Of String)
            ' Splitting on CR alone leaves the LF at the start of each piece. That whole piece, LF
            ' included, is what the Replace below searches for in lofText.
            arLofConfig.AddRange(lofText.Split(vbCr))
            Dim bSetfixed As Boolean = False

            For Each rowItem As String In arLofConfig
                ' Lines with FNAME= but not INCLUDE are treated as fixed images.
                If rowItem.Contains("FNAME=") And Not rowItem.Contains("INCLUDE") Then

                    ' Only the text after the last backslash is kept, and it still holds the
                    ' closing quote. Example: FNAME="C:\x\logo.jpg" → logo.jpg" →
                    ' <Parts>\<org>\logo.jpg". Prefixing FNAME=" below restores a fully quoted
                    ' value.
                    Dim imgPath As String = changeLogoPath & rowItem.Split("\")(rowItem.Split("\").Count - 1)
                    ' The whole path is lowercased before ".pdf" becomes ".png", so the referenced
                    ' PNG name is lowercase. Without PDFinIMAGE, Exit Function returns False and
                    ' the LOF stays unwritten.
                    If imgPath.ToLower.Contains(".pdf") Then
                        If clsSettingXML._dcXMLValue(ConfigKeys.PDFinIMAGE).Equals("ON") Then
                            imgPath = imgPath.ToLower.Replace(".pdf", ".png")
                        Else
                            clsLog.Err("PDFinIMAGEがONではない為pdfを固定画像に利用できません。")
                            Exit Function
                        End If
                    ElseIf rowItem.ToLower.Contains("qrcode.bmp") Then

                    End If
                    ' The trailing quote is trimmed only for the existence check. A missing image
                    ' becomes a lone quote, so the line reads FNAME="" and the item prints empty.
                    If Not File.Exists(imgPath.TrimEnd("""")) Then
                        clsLog.Debug("固定画像が指定のPathにないため、表示できません。path:" & imgPath)
                        imgPath = """"
                    End If
                    ' String.Replace changes every identical line in lofText, so duplicate FNAME
                    ' lines are all repointed at once.
                    lofText = lofText.Replace(rowItem, vbCrLf & vbTab & "FNAME=""" & imgPath)
                    bSetfixed = False
                Else
                    'write Part: QRCODE 
                    'pass
                End If
            Next

            'write QRCODE
            If clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode).Equals("1") Then
                ' The lines are re-split from the updated lofText so that the QR pass sees the
                ' repointed image lines.
                arLofConfig.Clear()
                arLofConfig.AddRange(lofText.Split(vbCr))

                '指定されたQRCODEの記述のFNAMEにQRコード画像のパスを設定する
                Dim qrImgPath As String
                Dim i As Long = 0
                For i = 0 To arLofConfig.Count - 1
                    qrImgPath = ""
                    ' The tests run on the uppercased line. Each QRCODE1/2/3 item produces a
                    ' separate image named <base>_1, _2 or _3 from the pre-ruby snapshot.
                    If arLofConfig(i).ToUpper.Contains(vbTab + "NAME=QRCODE1") Then
                        qrImgPath = clsQRCode.makeQRCode(dcQRMSD, sBaseFileName & "_1", 1)
                    End If
                    If arLofConfig(i).ToUpper.Contains(vbTab + "NAME=QRCODE2") Then
                        qrImgPath = clsQRCode.makeQRCode(dcQRMSD, sBaseFileName & "_2", 2)
                    End If
                    If arLofConfig(i).ToUpper.Contains(vbTab + "NAME=QRCODE3") Then
                        qrImgPath = clsQRCode.makeQRCode(dcQRMSD, sBaseFileName & "_3", 3)
                    End If

                    If arLofConfig(i).ToUpper.Contains(vbTab + "NAME=QRCODE1") Or
                       arLofConfig(i).ToUpper.Contains(vbTab + "NAME=QRCODE2") Or
                       arLofConfig(i).ToUpper.Contains(vbTab + "NAME=QRCODE3") Then

                        'ImagePath Write
                        Dim j As Long = 0
                        ' Scans forward from the QR item to its first FNAME line and replaces it.
                        ' An empty QR path leaves every FNAME untouched, so the template's own
                        ' image stays.
                        For j = i + 1 To arLofConfig.Count - 1
                            If arLofConfig(j).ToUpper.Contains("FNAME=") And qrImgPath.Length > 0 Then
                                ' The replacement carries its own leading CRLF, unlike the
                                ' original pieces, which keep only their leading LF.
                                arLofConfig(j) = vbCrLf & vbTab & "FNAME=""" & qrImgPath & """"
                                Exit For
                            End If
                        Next
                    End If

                Next

                lofText = ""
                ' Pieces are concatenated with nothing between them. The CR characters removed by
                ' the split are not restored, so unchanged lines end up separated by their LF
                ' alone.
                For i = 0 To arLofConfig.Count - 1
                    lofText = lofText & arLofConfig(i)
                Next
            End If
            ' The file is always written as UTF-8, whatever encoding the pattern LOF used.
            OpenFile_writeString(sConvertedLofFilePath, lofText, "utf-8")

            rtnBool = True

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
        End Try
        Return rtnBool
    End Function

    ''' <summary>
    ''' One TYPE=BLOCK item of a LOF: the name that preceded it and the INAME parts listed before
    ''' its ITEMDEF line.
    ''' </summary>
    Protected Structure lofBlock
        Dim blockName As String
        Dim partsNameList As List(Of String)
        Dim useFlg As Boolean
        Dim rule As fontRule
    End Structure

    ''' <summary>
    ''' Maps block name to block parts by reading the LOF line by line.
    ''' </summary>
    Protected Function getBlock(lofFilePath As String) As Dictionary(Of String, lofBlock)
        Dim rtnBlock As New Dictionary(Of String, lofBlock)

        Dim lofRowData As New List(Of String)
        lofRowData.AddRange(Split(clsCommon.OpenFile_getString(lofFilePath), vbCrLf))

        Dim bBlock As Boolean = False
        Dim blockName As String = ""
        Dim lstPartsName As New List(Of String)

        Dim block As New lofBlock

        For Each rowItem As String In lofRowData
            ' Any line with NAME= other than INAME= (FNAME= lines included) becomes the current
            ' name, even inside a block. The block is stored under whatever name is current when
            ' its ITEMDEF arrives.
            If rowItem.Contains("NAME=") And Not rowItem.Contains("INAME=") Then
                blockName = rowItem.Split("=")(rowItem.Split("=").Length - 1)
                Continue For
            End If

            ' A second TYPE=BLOCK before ITEMDEF is ignored, because bBlock is already True.
            If rowItem.Contains("TYPE=BLOCK") And Not bBlock Then
                bBlock = True
                block = New lofBlock
                lstPartsName = New List(Of String)
                block.blockName = blockName
            ElseIf bBlock Then
                If rowItem.Contains("INAME=") Then
                    lstPartsName.Add(rowItem.Split("=")(rowItem.Split("=").Length - 1))
                ElseIf rowItem.Contains("ITEMDEF") Then
                    bBlock = False
                    block.partsNameList = New List(Of String)(lstPartsName)
                    ' Dictionary.Add throws on a repeated block name, which aborts lof_FontRule.
                    rtnBlock.Add(blockName, block)
                Else

                End If
            Else

            End If
        Next

        Return rtnBlock
    End Function

    ''' <summary>
    ''' Builds one "|"-delimited line whose fields follow setTextKeys exactly, and ends it with a
    ''' trailing "|". A field that throws is left empty, because the Catch sits inside the loop.
    ''' </summary>
    Protected Function makeDataText(txtName As String, dcMSD As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), LofFilePath As String, ByRef DBConnection As clsDBConnection) As String
        Dim dbPTM As New clsDataTable(tableNameList.PTM, DBConnection)
        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(PTM.sOrgaID, dcMSD(MSD.sOrgaID))
        dcWhere.Add(PTM.lID, dcMSD(MSD.lPatternID))
        dcWhere.Add(PTM.iSide, dcMSD(MSD.lPrintSide))
        ' Fetches the PTM row for this organisation, pattern and side. Its iKoyu and iSentaku
        ' flags gate the image fields below.
        dbPTM.DBSelect(dbPTM.createWhere(dcWhere))
        Dim dcPTM As Dictionary(Of String, String) = dbPTM.getRow2dc()
        Dim sDelimiter As String = "|"
        Dim lstKeys As List(Of String) = setTextKeys()
        Dim sbText As New StringBuilder

        For Each sKey As String In lstKeys
            ' A delimiter is added only once sbText has content. The first field is txtName, so a
            ' non-empty base name guarantees one "|" before every later field.
            If Not sbText.ToString.Equals("") Then
                sbText.Append(sDelimiter)
            End If
            Try
                Select Case sKey
                    Case "d_mno"
                        sbText.Append(txtName)
                    ' A font value of "0" produces an empty field rather than "0".
                    Case "d_shotai", "d_shotai2", "d_rubifnt", "d_kaishafnt"
                        Dim sValue As String = clsWebCommon.lofColumn2MSDValue(sKey, dcMSD)
                        If sValue.Equals("0") Then
                        Else
                            sbText.Append(sValue)
                        End If
                    Case "d_mencode"
                        sbText.Append("NON")
                    ' These fields are always written empty.
                    Case "d_cno", "d_nouki", "d_uketen", "d_uketantou", "d_mousikomi", "d_mousitel", "d_backclr", "d_backitem"

                    ' Reads only the first COLOR= line of the LOF. Four or more comma parts give
                    ' an empty field, fewer give "RGB"; e.g. "COLOR=0,0,0,100" → empty,
                    ' "COLOR=255,0,0" → "RGB".
                    Case "d_allcolor"
                        Dim lstLofRow As New List(Of String)
                        lstLofRow.AddRange(clsCommon.OpenFile_getString(LofFilePath).Split(vbCr))
                        For Each lofRow As String In lstLofRow
                            If lofRow.Contains("COLOR=") Then
                                Dim sColor As String = lofRow.Split("=")(lofRow.Split("=").Count - 1)
                                Dim iColorCount As Integer = sColor.Split(",").Count
                                If iColorCount > 3 Then
                                Else
                                    sbText.Append("RGB")
                                End If
                                Exit For
                            End If
                        Next
                    ' An employee-specific image, used only when PTM iKoyu is "1". Extensions from
                    ' IMAGE_EXTENSION are tried in order, and the first existing file wins.
                    ' Without PDFinIMAGE a PDF candidate is replaced by a fixed relative name
                    ' instead of the PDF path.
                    Case "d_filekoyu"
                        Dim koyuBasePath As String = getBaseDirectory() & "cgi\Parts\" & dcMSD("sOrgaID") & "\Koyu\" & dcMSD("sSyainNo") & "."
                        Dim bKoyu As Boolean = False
                        clsLog.Debug("パターンマスタの固有イメージフラグ : " & dcPTM(PTM.iKoyu))
                        If dcPTM(PTM.iKoyu).Equals("1") Then
                            For Each sExt As String In clsSettingXML._dcXMLValue(ConfigKeys.IMAGE_EXTENSION).Split("|")
                                Dim koyuPath As String = koyuBasePath & sExt
                                If sExt.ToLower.Equals(".pdf") Then
                                    If clsSettingXML._dcXMLValue(ConfigKeys.PDFinIMAGE).Equals("ON") Then
                                        koyuPath = koyuPath.ToLower.Replace(".pdf", ".png")
                                    Else
                                        clsLog.Debug("PDFの固有イメージが選択されそうになりましたがPDFinIMAGEがOFFの為適用されませんでした。")
                                        koyuPath = "存在なし.pdf"
                                    End If
                                End If
                                If File.Exists(koyuPath) Then
                                    clsLog.Debug("固有イメージのパスを追加 " & koyuPath)
                                    sbText.Append(koyuPath)
                                    bKoyu = True
                                    Exit For
                                End If
                            Next
                        End If
                        clsLog.Debug("固有イメージの存在可否 : " & bKoyu)
                    ' A missing iSentakuN column counts as enabled; only a present value other
                    ' than "1" disables the slot. Path: Parts\<org>\<lPatternID>\<last key
                    ' char>\<value>, e.g. d_filesentaku2 with "a.png" → Parts\A01\5\2\a.png.
                    Case "d_filesentaku1", "d_filesentaku2", "d_filesentaku3", "d_filesentaku4"
                        Dim sSentakuKey As String = ""
                        Dim bSentaku As Boolean = True
                        Select Case sKey
                            Case "d_filesentaku1"
                                sSentakuKey = PTM.iSentaku1
                            Case "d_filesentaku2"
                                sSentakuKey = PTM.iSentaku2
                            Case "d_filesentaku3"
                                sSentakuKey = PTM.iSentaku3
                            Case "d_filesentaku4"
                                sSentakuKey = PTM.iSentaku4
                        End Select
                        If dcPTM.Keys.Contains(sSentakuKey) Then
                            If Not dcPTM(sSentakuKey).Equals("1") Then
                                bSentaku = False
                            End If
                        End If
                        Dim sSentakuPath As String = ""
                        Dim bLogoAdd As Boolean = False
                        If bSentaku Then
                            Dim sValue As String = clsWebCommon.lofColumn2MSDValue(sKey, dcMSD)
                            If Not sValue.Equals("") Then
                                sSentakuPath = getBaseDirectory() & "cgi\Parts\" & dcMSD("sOrgaID") & "\" & dcMSD("lPatternID") & "\" & sKey(sKey.Length - 1) & "\" & sValue
                            End If
                            ' With LogoAdd "ON", slot 1 always appends a path: getLogoAddPath's
                            ' result, or the plain selection path, without checking that the file
                            ' exists. bLogoAdd then skips the normal append below.
                            If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then
                                If sSentakuKey = PTM.iSentaku1 Then
                                    Dim dcOmoteMSD As New Dictionary(Of String, String)
                                    ' On the back side (lPrintSide "1"), the matching front record
                                    ' is loaded by org, employee, kigawari, meishi number and side
                                    ' "0", so logo rules can read front-side text.
                                    If dcMSD(MSD.lPrintSide) = "1" Then
                                        Dim dbOmoteMSD As New clsMSDTable("", DBConnection)
                                        Dim dcOmoteWhere As New Dictionary(Of String, String)
                                        dcOmoteWhere.Add(MSD.sOrgaID, dcMSD(MSD.sOrgaID))
                                        dcOmoteWhere.Add(MSD.sSyainNo, dcMSD(MSD.sSyainNo))
                                        dcOmoteWhere.Add(MSD.lKigawari, dcMSD(MSD.lKigawari))
                                        dcOmoteWhere.Add(MSD.sMeishiNo, dcMSD(MSD.sMeishiNo))
                                        dcOmoteWhere.Add(MSD.lPrintSide, "0")
                                        dbOmoteMSD.DBSelect(dbOmoteMSD.createWhere(dcOmoteWhere))
                                        dcOmoteMSD = dbOmoteMSD.getRow2dc()
                                    End If
                                    Dim sLogoAddPath As String = getLogoAddPath(sSentakuPath, dcPTM, dcMSD, dcOmoteMSD)
                                    If sLogoAddPath.Length > 0 Then
                                        sSentakuPath = sLogoAddPath
                                    End If
                                    sbText.Append(sSentakuPath)
                                    bLogoAdd = True
                                End If
                            End If
                            ' The normal path is appended only when the file exists and LogoAdd
                            ' did not already append one.
                            If File.Exists(sSentakuPath) And Not bLogoAdd Then
                                clsLog.Debug("選択イメージのパスを追加 " & sSentakuPath)
                                If sSentakuPath.ToLower.Contains(".pdf") Then
                                    If clsSettingXML._dcXMLValue(ConfigKeys.PDFinIMAGE).Equals("ON") Then
                                        sSentakuPath = sSentakuPath.ToLower.Replace(".pdf", ".png")
                                    Else
                                        clsLog.Err("PDFinIMAGEがONではない為pdfを選択画像に利用できません。")
                                        ' Without PDFinIMAGE a PDF selection leaves this field
                                        ' empty instead of appending it.
                                        Exit Select
                                    End If
                                End If
                                sbText.Append(sSentakuPath)
                            Else
                            End If
                        Else
                            ' A disabled slot 1 still gets a logo path under LogoAdd, starting
                            ' from an empty selection path.
                            If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then
                                If sSentakuKey = PTM.iSentaku1 Then
                                    Dim dcOmoteMSD As New Dictionary(Of String, String)
                                    If dcMSD(MSD.lPrintSide) = "1" Then
                                        Dim dbOmoteMSD As New clsMSDTable("", DBConnection)
                                        Dim dcOmoteWhere As New Dictionary(Of String, String)
                                        dcOmoteWhere.Add(MSD.sOrgaID, dcMSD(MSD.sOrgaID))
                                        dcOmoteWhere.Add(MSD.sSyainNo, dcMSD(MSD.sSyainNo))
                                        dcOmoteWhere.Add(MSD.lKigawari, dcMSD(MSD.lKigawari))
                                        dcOmoteWhere.Add(MSD.sMeishiNo, dcMSD(MSD.sMeishiNo))
                                        dcOmoteWhere.Add(MSD.lPrintSide, "0")
                                        dbOmoteMSD.DBSelect(dbOmoteMSD.createWhere(dcOmoteWhere))
                                        dcOmoteMSD = dbOmoteMSD.getRow2dc()
                                    End If
                                    Dim sLogoAddPath As String = getLogoAddPath(sSentakuPath, dcPTM, dcMSD, dcOmoteMSD)
                                    If sLogoAddPath.Length > 0 Then
                                        sSentakuPath = sLogoAddPath
                                    End If
                                    sbText.Append(sSentakuPath)
                                    bLogoAdd = True
                                End If
                            End If
                        End If
                    Case "d_file1", "d_file2", "d_file3", "d_file4", "d_file5", "d_file6", "d_file7", "d_file8", "d_file9", "d_file10"
                        ' Fixed part images: Parts\<org>\logo_<N>_<org>_<side>_<pattern>.JPG, e.g.
                        ' d_file3 for A01, side 0, pattern 5 → logo_3_A01_0_5.JPG. Only existing
                        ' files are appended.
                        Dim sPartsPath As String = getBaseDirectory() & "cgi\Parts\" & dcMSD("sOrgaID") & "\" & "logo_" & sKey.Replace("d_file", "") & "_" & dcMSD(MSD.sOrgaID) & "_" & dcMSD(MSD.lPrintSide) & "_" & dcMSD(MSD.lPatternID) & ".JPG"
                        If File.Exists(sPartsPath) Then
                            clsLog.Debug("部品ファイル名 : " & sPartsPath & "表示")
                            sbText.Append(sPartsPath)
                        Else
                        End If
                    Case "d_rub1", "d_rub2"
                        Dim sRubiSeiFmt As String = dcMSD("sRubiSei")
                        Dim sRubiMeiFmt As String = dcMSD("sRubiMei")
                        ' The ruby field is left empty when both unformatted ruby strings are
                        ' empty. The mode comparison converts the OGM string to a number.
                        unFormatRubi(IIf(dc_loginOGM("iModeOfRubi") = 1, True, False), sRubiSeiFmt, sRubiMeiFmt, dcMSD)
                        If sRubiSeiFmt = "" And sRubiMeiFmt = "" Then
                            sbText.Append("")
                        Else
                            sbText.Append(clsWebCommon.lofColumn2MSDValue(sKey, dcMSD))
                        End If
                    Case Else
                        sbText.Append(clsWebCommon.lofColumn2MSDValue(sKey, dcMSD))
                End Select
            Catch ex As Exception
            End Try
        Next

        ' The closing "|" is always added, even after an empty last field.
        sbText.Append(sDelimiter)
        Return sbText.ToString
    End Function

    ''' <summary>
    ''' The fields are positional: adding, removing or reordering a key shifts every later field of
    ''' the data text produced by makeDataText.
    ''' </summary>
    Protected Function setTextKeys() As List(Of String)
        Dim lstKeys As New List(Of String)
        lstKeys.Add("d_mno")
        lstKeys.Add("d_men")
        lstKeys.Add("d_pno")
        lstKeys.Add("d_cno")
        lstKeys.Add("d_kaisha")
        lstKeys.Add("d_jusho-m")
        lstKeys.Add("d_yubin")
        lstKeys.Add("d_jusho1")
        lstKeys.Add("d_jusho2")
        lstKeys.Add("d_jusho3")
        lstKeys.Add("d_busho1")
        lstKeys.Add("d_busho2")
        lstKeys.Add("d_busho3")
        lstKeys.Add("d_yakushoku1")
        lstKeys.Add("d_yakushoku2")
        lstKeys.Add("d_shikaku1")
        lstKeys.Add("d_shikaku2")
        lstKeys.Add("d_sei")
        lstKeys.Add("d_mei")
        lstKeys.Add("d_rub1")
        lstKeys.Add("d_rub2")
        lstKeys.Add("d_tel1")
        lstKeys.Add("d_tel2")
        lstKeys.Add("d_fax")
        lstKeys.Add("d_keitai")
        lstKeys.Add("d_paso")
        lstKeys.Add("d_e_mail")
        lstKeys.Add("d_v_mail")
        lstKeys.Add("d_teigi1")
        lstKeys.Add("d_teigi2")
        lstKeys.Add("d_teigi3")
        lstKeys.Add("d_file1")
        lstKeys.Add("d_file2")
        lstKeys.Add("d_file3")
        lstKeys.Add("d_file4")
        lstKeys.Add("d_shotai")
        lstKeys.Add("d_mencode")
        lstKeys.Add("d_nouki")
        lstKeys.Add("d_uketen")
        lstKeys.Add("d_uketantou")
        lstKeys.Add("d_mousikomi")
        lstKeys.Add("d_mousitel")
        lstKeys.Add("d_shotai2")
        lstKeys.Add("d_backclr")
        lstKeys.Add("d_allcolor")
        lstKeys.Add("d_backitem")
        lstKeys.Add("d_rubifnt")
        lstKeys.Add("d_kaishafnt")
        lstKeys.Add("d_sosiki")
        lstKeys.Add("d_URL")
        lstKeys.Add("d_jushoB-m")
        lstKeys.Add("d_yubinB")
        lstKeys.Add("d_jushoB1")
        lstKeys.Add("d_jushoB2")
        lstKeys.Add("d_jushoB3")
        lstKeys.Add("d_telB1")
        lstKeys.Add("d_telB2")
        lstKeys.Add("d_faxB")
        lstKeys.Add("d_jushoC-m")
        lstKeys.Add("d_yubinC")
        lstKeys.Add("d_jushoC1")
        lstKeys.Add("d_jushoC2")
        lstKeys.Add("d_jushoC3")
        lstKeys.Add("d_telC1")
        lstKeys.Add("d_telC2")
        lstKeys.Add("d_faxC")
        lstKeys.Add("d_id")
        lstKeys.Add("d_k2")
        lstKeys.Add("d_k3")
        lstKeys.Add("d_m2")
        lstKeys.Add("d_m3")
        lstKeys.Add("d_j4")
        lstKeys.Add("d_j5")
        lstKeys.Add("d_j6")
        lstKeys.Add("d_j7")
        lstKeys.Add("d_j8")
        lstKeys.Add("d_j9")
        lstKeys.Add("d_j10")
        lstKeys.Add("d_ta3")
        lstKeys.Add("d_ta4")
        lstKeys.Add("d_ta5")
        lstKeys.Add("d_tb3")
        lstKeys.Add("d_tb4")
        lstKeys.Add("d_tb5")
        lstKeys.Add("d_tc3")
        lstKeys.Add("d_tc4")
        lstKeys.Add("d_tc5")
        lstKeys.Add("d_file5")
        lstKeys.Add("d_file6")
        lstKeys.Add("d_file7")
        lstKeys.Add("d_file8")
        lstKeys.Add("d_file9")
        lstKeys.Add("d_file10")
        lstKeys.Add("d_filekoyu")
        lstKeys.Add("d_filesentaku1")
        lstKeys.Add("d_filesentaku2")
        lstKeys.Add("d_filesentaku3")
        lstKeys.Add("d_filesentaku4")
        lstKeys.Add("d_zip_po1")
        lstKeys.Add("d_zip_twn1")
        lstKeys.Add("d_zip_po2")
        lstKeys.Add("d_zip_twn2")
        lstKeys.Add("d_zip_po3")
        lstKeys.Add("d_zip_twn3")
        Return lstKeys
    End Function

    ''' <summary>
    ''' Settings from one rule row as applied by lof_FontRule. lMaxSize holds checkByte and lstName
    ''' collects every LOF item the rule restyles.
    ''' </summary>
    Protected Structure fontRule
        Public lID As Long
        Public lstName As List(Of String)
        Public lMaxSize As Long
        Public lHenkeiParsec As Long
        Public lMojiSpace As Double
        Public lFontSize As Double
        Public lFontSizeObun As Double
        Public lFontSizeSuji As Double
        Public lBaseWabun As Double
        Public lBaseObun As Double
        Public lBaseSuji As Double
        Public sHenkei As String

        Public Sub setRule( _
                            id As Long, _
                            name As List(Of String), _
                            size As Long, _
                            mojiSpace As Double, _
                            fontsize As Double, _
                            fontsizeE As Double, _
                            fontsizeN As Double, _
                            baseJ As Double, _
                            baseE As Double, _
                            baseN As Double, _
                            Henkei As String, _
                            HenkeiParsec As Long)
            lID = id
            lstName = name
            lMaxSize = size
            lMojiSpace = mojiSpace
            lFontSize = fontsize
            lFontSizeObun = fontsizeE
            lFontSizeSuji = fontsizeN
            lBaseWabun = baseJ
            lBaseObun = baseE
            lBaseSuji = baseN
            ' HenkeiParsec is already a Long; it is converted to text and parsed back, so the
            ' stored value is unchanged.
            lHenkeiParsec = Long.Parse(HenkeiParsec)

            ' Only "0" clears the CH rewrite and only "1" gives "C"; every other value, including
            ' an empty one, gives "H".
            Select Case Henkei
                Case "0"
                    sHenkei = ""
                Case "1"
                    sHenkei = "C"
                Case Else
                    sHenkei = "H"
            End Select
        End Sub

    End Structure

    'write　HenkeiParsec追加 20170109
    '         <item_def>
    '            <id="200">*ルールナンバー
    '            <column>"sJyusyo1"*LOFのカラムに存在する項目名と一致している事
    '            <checkbyte>*この項目が最大何バイトになったらこのパラメーターを適用するか(全角カウント数,長さが同じならOK)
    '            <henkei="0">*0:変形度0% 1:変形度100%
    '            <HenkeiParsec>変形度の100%をどのくらいの割合にするかを設定するパラメーター(変形度90%=90) 省略可能
    '            <Font_InterVal>*フォントの字間を変える場合は設定
    '            <FontJ_Size>*和文フォントサイズ
    '            <FontE_Size>*欧文フォントサイズ
    '            <FontN_Size>*数字フォントサイズ
    '            <FontJ_Base>*和文ベースライン
    '            <FontE_Base>*欧文ベースライン
    '            <FontN_Base>*数字ベースライン
    '        </item_def>
    '    </item_defs>
    'CH = ADATA_S_STD_1
    '*202,sJyusyo1,27,0,2.000000,0.270000,0.180000,0.270000,0.180000,0.040000,0.180000
    'positionY,Font,
    Protected Enum ruleColumn As Integer
        ''' <summary>
        ''' Column positions in a rule CSV row. Sizes and baselines alternate per script (J size, J
        ''' base, E size, E base, N size, N base). lof_FontRule reads position 11, so a row needs
        ''' twelve comma-separated fields.
        ''' </summary>
        ruleNo = 0
        lofColumn = 1
        checkByte = 2
        henkei = 3
        henkeiparsec = 4
        Font_InterVal = 5
        FontJ_Size = 6
        FontJ_Base = 7
        FontE_Size = 8
        FontE_Base = 9
        FontN_Size = 10
        FontN_Base = 11
    End Enum

    ''' <summary>
    ''' Runs the native layout engine on the LOF and data text, using the font table chosen by
    ''' FTFGaijiPathChange. It returns True only when DllAutoMain4 returns 0. Any other result or
    ''' any exception is logged, and the function ends with its default False.
    ''' </summary>
    Protected Function makeUTF(lofPath As String, txtFilePath As String, linkFilePath As String, fontType As Long, HDC As Long) As Boolean
        Dim ftfFile As String = getBaseDirectory() & "cgi\ftf\NameCard_TT.ftf"
        ' Passed ByRef, so ftfFile may be swapped for the rewritten font table before the native
        ' call.
        FTFGaijiPathChange(ftfFile)
        Try
            isOpenFile(lofPath)
            isOpenFile(txtFilePath)
            isOpenFile(ftfFile)

            Dim sbLofPath As New StringBuilder
            sbLofPath.Append(lofPath)
            Dim sbTxtFilePath As New StringBuilder
            sbTxtFilePath.Append(txtFilePath)
            Dim sbLinkFilePath As New StringBuilder
            ' The native call receives the cgi folder as its link path.
            sbLinkFilePath.Append(HttpContext.Current.Server.MapPath("../") & "cgi\")
            Dim sLinkFilePath As String = HttpContext.Current.Server.MapPath("../") & "cgi\"

            Dim sbFtfFile As New StringBuilder
            sbFtfFile.Append(ftfFile)
            clsLog.Debug("DllAutoMain4呼び出し、下記受け渡し値")
            clsLog.Debug("sbLofPath : " & sbLofPath.ToString)
            clsLog.Debug("sbTxtFilePath : " & sbTxtFilePath.ToString)

            Dim dllAutoMain4_ret As Integer = -999
            ' The two setter calls and the main call share one lock, so another request cannot
            ' change the table version or preview mode between them.
            SyncLock _lockObj
                Dim dllRet_main As Long = 2
                clsDllAuto.SetTableVersion(dllRet_main)
                Dim dllRet_msg As Long = 1
                clsDllAuto.SetPrinterPreviewMode(dllRet_msg)

                'Byte Pointingで書式もバイトになる為lofもSHIFT_JISに統一
                dllAutoMain4_ret = DllAutoMain4(lofPath, txtFilePath, "", 1, 0, sLinkFilePath, ftfFile)

            End SyncLock
            clsLog.Debug("dllAutoMain4_ret = " & dllAutoMain4_ret)

            If dllAutoMain4_ret.Equals(0) Then
                clsLog.Debug("DllAuto 成功")
                Return True
            Else
                ' Non-zero results are turned into an exception only so that the Catch below logs
                ' them and the function returns False.
                Throw New Exception("DllAuto 失敗")
            End If

        Catch ex As Exception
            clsLog.Debug(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reports False when the file's text is empty; makeUTF calls it on the LOF, text and font
    ''' files before the native call.
    ''' </summary>
    Protected Function isOpenFile(filePath As String) As Boolean
        Dim fileText As String = OpenFile_getString(filePath)
        If fileText.Equals("") Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' A 500×500 bitmap supplies a device context for the native converter. ReleaseHdc must come
    ''' before Dispose, since a Graphics with an outstanding HDC cannot be used or disposed
    ''' normally.
    ''' </summary>
    Protected Function makePreviewPDF(utfName As String, sDataTextFname As String) As Boolean
        Dim ret As Integer

        Dim hdc As Integer = 0
        Dim bitmap1 As New Bitmap(500, 500, Imaging.PixelFormat.Format32bppPArgb)     '生成するグラフィック
        Dim g1 As Graphics = Graphics.FromImage(bitmap1)
        g1.Clear(Color.White)
        hdc = g1.GetHdc()


        Dim sFTFFile As String = getBaseDirectory() & "cgi\ftf\NameCard_TT.ftf"
        clsLog.Debug("FTFファイル：" & sFTFFile)

        'FtfファイルのCHの設定判定
        FTFGaijiPathChange(sFTFFile)

        clsLog.Debug("変換後　FTFファイル：" & sFTFFile)
        Dim sPDFName As String = sDataTextFname & ".pdf"
        ' SetCurrentDirectory changes the current directory of the whole process, not just this
        ' request's thread.
        Directory.SetCurrentDirectory(HttpContext.Current.Server.MapPath("../") & "work\")

        clsLog.Debug("ウォーターマークを表示するかどうか : " & clsSettingXML._dcXMLValue(ConfigKeys.Watermark))

        ' Watermark "ON" selects Preview_utf_8; any other value gives plain utf_8.
        Dim fontType As utf_fontType = IIf(clsSettingXML._dcXMLValue(ConfigKeys.Watermark).Equals("ON"), utf_fontType.Preview_utf_8, utf_fontType.utf_8)
        clsLog.Debug("UtfFileToPdfの実行")
        ret = gUtfFileToPdf(hdc, sPDFName, utfName, sFTFFile, fontType)
        g1.ReleaseHdc()
        g1.Dispose()
        bitmap1.Dispose()
        clsLog.Debug("gUtfFileToPdfからの返り値 : " & ret)

        ' gUtfFileToPdf signals success with 1, unlike DllAutoMain4, which uses 0.
        Return ret.Equals(1)

    End Function

    ''' <summary>
    ''' Same steps as makePreviewPDF, except that the output name ends in "_online.pdf" and the font
    ''' type is always utf_8, so this file never carries a watermark.
    ''' </summary>
    Protected Function makeOnlineCardPDF(utfName As String, sDataTextFname As String) As Boolean
        Dim ret As Integer

        Dim hdc As Integer = 0
        Dim bitmap1 As New Bitmap(500, 500, Imaging.PixelFormat.Format32bppPArgb)     '生成するグラフィック
        Dim g1 As Graphics = Graphics.FromImage(bitmap1)
        g1.Clear(Color.White)
        hdc = g1.GetHdc()


        Dim sFTFFile As String = getBaseDirectory() & "cgi\ftf\NameCard_TT.ftf"
        clsLog.Debug("FTFファイル：" & sFTFFile)

        'FtfファイルのCHの設定判定
        FTFGaijiPathChange(sFTFFile)

        clsLog.Debug("変換後　FTFファイル：" & sFTFFile)
        Dim sPDFName As String = sDataTextFname & "_online.pdf"
        Directory.SetCurrentDirectory(HttpContext.Current.Server.MapPath("../") & "work\")

        clsLog.Debug("ウォーターマーク無しのpdfを生成する")

        '常にウォーターマーク無しでオンライン版を作成する
        Dim fontType As utf_fontType = utf_fontType.utf_8
        clsLog.Debug("UtfFileToPdfの実行")
        ret = gUtfFileToPdf(hdc, sPDFName, utfName, sFTFFile, fontType)
        g1.ReleaseHdc()
        g1.Dispose()
        bitmap1.Dispose()
        clsLog.Debug("gUtfFileToPdfからの返り値 : " & ret)

        Return ret.Equals(1)


    End Function


    ''' <summary>
    ''' Picks the font table for native calls and may rebuild it. NameCard_TT_ChangeGaijiPath.ftf
    ''' holds a copy with repaired external-character font paths. An empty NoGaiji.txt records that
    ''' the last scan found nothing to repair, so the base file is not rescanned until it changes.
    ''' </summary>
    Protected Sub FTFGaijiPathChange(ByRef sFTFFile As String)
        Dim sFTFFile_ChangeGaijiPath As String = getBaseDirectory() & "cgi\ftf\NameCard_TT_ChangeGaijiPath.ftf"
        Dim sFTFFile_NoGaiji As String = getBaseDirectory() & "cgi\ftf\NoGaiji.txt"

        If File.Exists(sFTFFile_ChangeGaijiPath) Then
            ' A rewritten copy newer than the base file is used without rescanning.
            If DateTime.Compare(File.GetLastWriteTime(sFTFFile_ChangeGaijiPath), File.GetLastWriteTime(sFTFFile)) > 0 Then
                sFTFFile = sFTFFile_ChangeGaijiPath
            Else
                ''ChangeGaijiPathの方が古かったら
                If CheckFTFGaijiExist(sFTFFile, sFTFFile_ChangeGaijiPath, sFTFFile_NoGaiji) Then
                    sFTFFile = sFTFFile_ChangeGaijiPath
                End If
            End If
        Else
            If File.Exists(sFTFFile_NoGaiji) Then
                ' With only the NoGaiji marker present, a rescan happens only if the base file was
                ' modified after the marker; otherwise the base file is used.
                If DateTime.Compare(File.GetLastWriteTime(sFTFFile), File.GetLastWriteTime(sFTFFile_NoGaiji)) > 0 Then
                    '↑こっちの方が新しい
                    If CheckFTFGaijiExist(sFTFFile, sFTFFile_ChangeGaijiPath, sFTFFile_NoGaiji) Then
                        sFTFFile = sFTFFile_ChangeGaijiPath
                    End If
                Else
                    ''前に作った空のNoGaijiより古い
                End If
            Else
                ' With neither file present, the base file is scanned once, and one of the two
                ' files is created as a result.
                If CheckFTFGaijiExist(sFTFFile, sFTFFile_ChangeGaijiPath, sFTFFile_NoGaiji) Then
                    sFTFFile = sFTFFile_ChangeGaijiPath
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the font table as UTF-8 without BOM. From the first FONTJLIST line on, field 4 of each
    ''' line is checked as a font path. Paths that don't exist are moved to GaijiFolder, or to
    ''' cgi\ftf when that setting is empty. Returns whether any line changed.
    ''' </summary>
    Private Function CheckFTFGaijiExist(sFTFFile As String, sFTFFile_ChangeGaijiPath As String, sFTFFile_NoGaiji As String) As Boolean
        Dim listTxtFtf As New List(Of String)
        Dim sTxtFtf As String
        Dim SplitStr() As String
        Dim sPath As String
        Dim sFname As String
        Dim sFullPath As String
        Dim encode = New System.Text.UTF8Encoding(False)
        CheckFTFGaijiExist = False

        Dim sr As New System.IO.StreamReader(sFTFFile, encode)
        clsLog.Debug("ファイル読込：" & sFTFFile)

        Dim bChange As Boolean = False
        Dim bJListkHiton As Boolean = False

        While sr.Peek() > 0
            sTxtFtf = sr.ReadLine
            If bJListkHiton = False Then
                If sTxtFtf.Contains("FONTJLIST") Then
                    bJListkHiton = True
                End If
            End If
            If bJListkHiton Then
                SplitStr = sTxtFtf.Split(",")
                ' Only comma lines after FONTJLIST with at least five fields are checked.
                If SplitStr.Count > 4 Then
                    ' Quotes and spaces are stripped from field 4. Replace then swaps only that
                    ' inner path, so the surrounding quotes in the line stay.
                    sPath = SplitStr(4)
                    sPath = sPath.Replace("""", "").Trim
                    If sPath <> "" Then
                        clsLog.Debug("外字パス指定あり")
                        clsLog.Debug(sPath)
                        If File.Exists(sPath) Then
                            '''Nothing

                        Else
                            ' A "|" suffix is kept. Example: D:\old\gaiji.tte|1 → gaiji.tte|1 →
                            ' <GaijiFolder>\gaiji.tte|1.
                            If sPath.Contains("|") Then
                                Dim sTmp() As String = sPath.Split("|")
                                sFname = Path.GetFileName(sTmp(0))
                                sFname = sFname & "|" & sTmp(1)
                            Else
                                sFname = Path.GetFileName(sPath)
                            End If

                            '''
                            If clsSettingXML._dcXMLValue(ConfigKeys.GaijiFolder) <> "" Then
                                sFullPath = clsSettingXML._dcXMLValue(ConfigKeys.GaijiFolder) & "\" & sFname
                            Else
                                sFullPath = getBaseDirectory() & "cgi\ftf\" & sFname
                            End If
                            '''

                            sTxtFtf = sTxtFtf.Replace(sPath, sFullPath)
                            bChange = True
                        End If
                    End If
                End If
            End If
            listTxtFtf.Add(sTxtFtf)
        End While
        sr.Close()

        Dim sFilePath As String
        Dim sRmvFilePath As String

        ' Changes write the rewritten lines to the ChangeGaijiPath file and delete NoGaiji. No
        ' changes write an empty NoGaiji file and delete the rewritten copy.
        If bChange Then
            sFilePath = sFTFFile_ChangeGaijiPath
            sRmvFilePath = sFTFFile_NoGaiji
        Else
            sFilePath = sFTFFile_NoGaiji
            sRmvFilePath = sFTFFile_ChangeGaijiPath
            listTxtFtf.Clear()
        End If
        ' Write or delete errors are swallowed; the function still returns bChange, so the caller
        ' may select a file that was not written.
        Try
            Dim sw As New System.IO.StreamWriter(sFilePath, False, encode)
            For iCnt As Integer = 0 To listTxtFtf.Count - 1
                sw.WriteLine(listTxtFtf(iCnt))
            Next
            sw.Close()

            If File.Exists(sRmvFilePath) Then System.IO.File.Delete(sRmvFilePath)
        Catch ex As Exception


        End Try
        CheckFTFGaijiExist = bChange
    End Function

    ''' <summary>
    ''' Builds a logo_change image path for selection slot 1 by matching the record's text columns
    ''' against QuotationTable rows. With no match and no selected file, it returns sBefPath
    ''' unchanged.
    ''' </summary>
    Protected Function getLogoAddPath(sBefPath As String, dcPTM As Dictionary(Of String, String), dcMSD As Dictionary(Of String, String), dcOmoteMSD As Dictionary(Of String, String)) As String
        getLogoAddPath = sBefPath
        Dim LogoAddPath As String = getBaseDirectory() & "cgi\Parts\" & dcMSD.Item("sOrgaID") & "\logo_change\"
        Dim imageFname As String = ""
        Dim imgPatternID As String = ""
        Dim afterExtension As String = ".tif"

        Dim templateData As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' On the back side, the front record supplies the pattern ID for row matching.
        templateData = IIf(dcMSD(MSD.lPrintSide) = CStr(1), dcOmoteMSD, dcMSD)

        Dim filePts() As String
        Dim filesIn() As String
        Dim sentaku1 = dcMSD(MSD.sPartsSentaku1)
        If Not sentaku1 = "" Then
            ' Splits the selected file name at its last dot. Example: "logo.v2.png" → imageFname
            ' "logo.v2", afterExtension ".png". With no selection the extension stays ".tif".
            filePts = sentaku1.Split(".")
            Dim fileCnt As Integer = filePts.Length - 1
            For i As Integer = 0 To fileCnt - 1
                If Not i = 0 Then
                    imageFname &= "."
                End If
                imageFname &= filePts(i)
            Next
            afterExtension = "." & filePts(fileCnt)
        End If
        clsLog.Debug(imageFname)

        ' logoファイル選択挿入
        Dim cMsdTable As New clsDataTable(QuotationTable.tableName)
        Dim setDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim setDictLike As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim sWhere As String

        Dim sColumn As String = ""
        Dim sText() = New String(3) {}
        sText(0) = MSD.sSikakuNm1
        sText(1) = MSD.sSikakuNm2
        sText(2) = MSD.sYakuNm1
        sText(3) = MSD.sYakuNm2

        ' LogoAddColumn replaces the four default column names only when it holds exactly four
        ' "|"-separated entries.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.LogoAddColumn) = "" Then
            'Column指定があればそれを利用する
            Dim arrResAddCol As String() = Split(clsSettingXML._dcXMLValue(ConfigKeys.LogoAddColumn), "|")
            If arrResAddCol.Length = 4 Then
                sText(0) = arrResAddCol(0)
                sText(1) = arrResAddCol(1)
                sText(2) = arrResAddCol(2)
                sText(3) = arrResAddCol(3)
            End If
        End If

        Dim iCallNo As Integer = 1
        For Each st_col In sText

            If sColumn <> "" Then
                sColumn = sColumn & ","
            End If
            ' Builds "CASE sType WHEN '<col>' THEN n ELSE 5 END" for n = 1 to 4, comma-joined, and
            ' passes it as DBSelect's second argument.
            sColumn = sColumn & "CASE sType WHEN '" & st_col & "' THEN " & iCallNo.ToString & " ELSE 5 END"
            iCallNo = iCallNo + 1

        Next
        setDict.Add(QuotationTable.sOrgaID, dcPTM(PTM.sOrgaID))
        setDict.Add(QuotationTable.iSide, "0")

        sWhere = cMsdTable.createWhere(setDict)

        If Not sWhere = "" Then sWhere = sWhere & " AND "
        ' Rows are limited to side "0" and to those whose logo column for the current side
        ' (sULogoFileAdd on the back, sLogoFileAdd otherwise) is non-empty.
        If dcMSD(MSD.lPrintSide) = CStr(1) Then
            sWhere = sWhere & "sULogoFileAdd <> ''"
        Else
            sWhere = sWhere & "sLogoFileAdd <> ''"
        End If

        cMsdTable.DBSelect(sWhere, sColumn)

        Dim sType As String = ""
        Dim sText_Temp As String = ""
        Dim sLogoFileAdd As String = ""
        Dim sPattern_isHit As Boolean
        Dim bFileListed As Boolean = False
        Dim icntLofF As Integer = 0
        Dim sPatternID As String = ""
        Dim sfNm As String = ""
        Dim sPtId As String = ""


        For Each dr As DataRow In cMsdTable.TableValue.Rows

            sType = dr(QuotationTable.sType).ToString
            sText_Temp = ""

            Select Case sType

                ' 異なる対応 = 追加
                Case "sYakuNm1", "sYakuNm2", "sSikakuNm1", "sSikakuNm2", "sBusyoNm1", "sBusyoNm2", "sBusyoNm3", _
                     "sKaisyaNm", "sSosikiNm", "sFree1", "sFree2", "sFree3", "sFree4", "sFree5", "sFree6", "sFree7", "sFree8", "sFree9", "sFree10"
                    ' Text is read from the front record on the back side, and from the current
                    ' record otherwise. A missing key compares as empty.
                    If dcMSD(MSD.lPrintSide) = CStr(1) Then
                        sText_Temp = IIf(dcOmoteMSD.ContainsKey(sType), dcOmoteMSD.Item(sType), "")
                    Else
                        sText_Temp = IIf(dcMSD.ContainsKey(sType), dcMSD.Item(sType), "")
                    End If

                ' sSentakuFile1 rows leave sText_Temp empty, so they never pass the match test
                ' below.
                Case "sSentakuFile1"
                    sfNm = dcMSD.Item(sType)

                Case Else

            End Select

            'データが含まられていたか
            sPattern_isHit = False

            ' An empty sPatternID matches every pattern; otherwise it is a "|"-separated list that
            ' must contain the template's lPatternID.
            If dr(QuotationTable.sPatternID) <> "" Then
                filePts = dr(QuotationTable.sPatternID).ToString.Split("|")
            Else
                sPattern_isHit = True
            End If

            'パターンがヒットしているかを確認する
            If Not sPattern_isHit Then
                For Each filePt In filePts
                    If filePt = templateData(MSD.lPatternID) Then
                        sPattern_isHit = True
                        Exit For
                    End If
                Next
            End If
            ''パターンが一致していれかつ選択文字列に一致している場合
            If sPattern_isHit And Not sText_Temp = "" Then
                clsLog.Debug(sPattern_isHit.ToString)
                ' The record's text must equal the row's sText exactly, case and spacing included.
                If sText_Temp = dr(QuotationTable.sText).ToString Then
                    '' ファイル累計の配列に含まれていた場合それはいれない。

                    sLogoFileAdd = dr(QuotationTable.sLogoFileAdd).ToString
                    If dcMSD(MSD.lPrintSide) = CStr(1) Then
                        sLogoFileAdd = dr(QuotationTable.sULogoFileAdd).ToString
                    End If

                    clsLog.Debug(sLogoFileAdd)

                    ' filesIn collects logo names already used. icntLofF bounds the loop, so the
                    ' array is read only after ReDim Preserve has created it.
                    bFileListed = False
                    For idx As Integer = 0 To icntLofF - 1
                        If filesIn(idx) = sLogoFileAdd Then
                            sLogoFileAdd = ""
                            bFileListed = True
                            Exit For
                        End If
                    Next
                    If bFileListed = False Then
                        ReDim Preserve filesIn(icntLofF)
                        filesIn(icntLofF) = sLogoFileAdd
                        icntLofF += 1
                    End If

                    ' Each new logo name is joined with "_"; e.g. matches "A" then "B" give "A_B".
                    If sLogoFileAdd <> "" Then
                        If imgPatternID <> "" Then
                            imgPatternID &= "_"
                        End If
                        imgPatternID &= sLogoFileAdd
                    End If


                End If
            End If
        Next

        ' On the back side only the back logo column values are appended to the name.
        If Not imgPatternID = "" Then
            ' A selected file name wins over the joined logo names. With no selection, rows "A"
            ' and "B" give logo_change\A_B.tif.
            If Not imageFname = "" Then
                LogoAddPath &= imageFname & afterExtension
            Else
                LogoAddPath &= imgPatternID & afterExtension
            End If
            getLogoAddPath = LogoAddPath
        Else
            ' With no match, only the local path is extended; the function keeps returning
            ' sBefPath.
            If Not imageFname = "" Then
                LogoAddPath &= imageFname & afterExtension
            End If
        End If

        clsLog.Debug("sentakuImagePath=" & getLogoAddPath)

    End Function

#Region "Webで印字するための処理"
    ''' <summary>
    ''' For each history row it builds one tab-separated line with order fields and front and back
    ''' preview image paths, writes the lines to a uniquely named UTF-8 text file, and runs the
    ''' billing executable on it. It returns the expected .zip path whether or not that file was
    ''' produced.
    ''' </summary>
    Public Shared Function RRK2SupplyBilling(
                            dbRRK As clsDataTable,
                            sSaveFilePath As String,
                            sSessionID As String,
                            dcLoginADM As Dictionary(Of String, String)) As String
        Dim DBConnection As New clsDBConnection()
        Dim preview As New clsPreview

        Dim timestamp As DateTime = Now
        Dim path_work As String = getBaseDirectory() & "work\"
        ' yyMMdd plus a new GUID keeps the file name unique across concurrent calls.
        Dim sDataFname As String = "Dratatia_SupplyBilling_" & Format(timestamp, "yyMMdd_") & Guid.NewGuid().ToString & ".txt"

        ' Encoding.UTF8 writes a byte order mark at the start of the file.
        Dim writeStream As New IO.StreamWriter(path_work & sDataFname, False, System.Text.Encoding.UTF8)

        Try
        For Each drRRK As DataRow In dbRRK.TableValue.Rows
            Dim dcRRK As Dictionary(Of String, String) = dbRRK.getRow2dc(drRRK)

            Dim dcMSD_omote As New Dictionary(Of String, String)
            Dim dcMSD_ura As New Dictionary(Of String, String)
            clsWebCommon.dcRRK2dcMSD(dcRRK, dcMSD_omote, dcMSD_ura)

            Dim dbOGM As New clsDataTable(OGM.tableName, DBConnection)
            ' Single quotes in the org ID are doubled to keep the SQL literal closed.
            Dim OGMWhere As String = "sOrgaID='" & Replace(dcRRK(RRK_EX.sOrgaID), "'", "''") & "'"
            Dim recordcnt As Integer = dbOGM.DBSelectCount(OGMWhere, True)
            dbOGM.DBSelect(OGMWhere, , , )
            Dim dc_logoinOGM As New Dictionary(Of String, String)
            ' With no OGM record, a minimal login dictionary holds only sOrgaID and a ruby mode,
            ' "1" or "0", derived from the front record.
            If recordcnt = 0 Then
                dc_logoinOGM.Add(OGM.sOrgaID, dcRRK(RRK_EX.sOrgaID))
                Dim ruby As String = ""
                If clsCommon.isFormatMonoRubi(dcMSD_omote, ruby) Then
                    dc_logoinOGM.Add(OGM.iModeOfRubi, "1")
                Else
                    dc_logoinOGM.Add(OGM.iModeOfRubi, "0")
                End If
            Else
                dc_logoinOGM = dbOGM.getRow2dc
            End If

            Dim sOnelineText As String = ""
            ' AndAlso makes Rows(0) readable only when a record exists; an iGaikinFlg of 4 selects
            ' the first of the two fixed labels.
            If recordcnt > 0 AndAlso dbOGM.TableValue.Rows(0)(OGM.iGaikinFlg) = 4 Then
                sOnelineText = "封筒"
            Else
                sOnelineText = "名刺"
            End If
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sOrgaID)
            ' An unparseable order date still adds a tab, so later columns keep their positions.
            Try
                sOnelineText = sOnelineText & vbTab & Format(CDate(dcRRK(RRK_EX.dMoskmDate)), "yyyy/MM/dd hh:mm:ss")
            Catch ex As Exception
                sOnelineText &= vbTab
            End Try
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sOrderNo)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sOrgaName)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sAddressNm3)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sAddressA3)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sTelFaxD3)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sTelA3)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sTelB3)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sFax3)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sFree7)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sFree8)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sFree9)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sSyainNo)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.lMoskmNum)
            sOnelineText = sOnelineText & vbTab & Format(timestamp, "yyyy/MM/dd hh:mm:ss")
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sOrgaName)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sAddressC3)
            ' The back pattern name is appended after "/" only when lPAPR_MODE is 1.
            sOnelineText = sOnelineText & (vbTab & dcRRK(RRK_EX.sPatternName) & IIf(dcRRK(RRK_EX.lPAPR_MODE) = 1, "/" & dcRRK(RRK_EX.ura_sPatternName), ""))
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.sVmail)
            sOnelineText = sOnelineText & vbTab & dcRRK(RRK_EX.lHaisoType)

            Dim sPreviewPath As String = ""
            ' Forces regeneration, skips missing pattern files quietly, and asks for the physical
            ' cache path (a URL is still returned when PreviewPDFHide is "ON"). That path is then
            ' passed through libPDFtoJPG.
            sPreviewPath = preview.getPreviewPagePath(dcMSD_omote, Nothing, dcLoginADM, dc_logoinOGM, True, DBConnection, sSessionID, , True, True)
            sPreviewPath = clsWebCommon.libPDFtoJPG(sPreviewPath)
            sOnelineText = sOnelineText & vbTab & sPreviewPath
            If Not IsNothing(dcMSD_ura) Then
                sPreviewPath = preview.getPreviewPagePath(dcMSD_ura, Nothing, dcLoginADM, dc_logoinOGM, True, DBConnection, sSessionID, , True, True)
                sPreviewPath = clsWebCommon.libPDFtoJPG(sPreviewPath)
            Else
                sPreviewPath = ""
            End If
            sOnelineText = sOnelineText & vbTab & sPreviewPath

            writeStream.WriteLine(sOnelineText)
        Next
        Finally
            ' Finally closes the writer even if a row throws, so the file handle is released
            ' before the exception leaves the method.
            writeStream.Close()
        End Try

        Dim strExeFile As String = HttpContext.Current.Server.MapPath("../") & "Dratatia_SupplyBilling.exe"   '呼び出すファイル(フルパス)
        Dim strDatFile As String = path_work & sDataFname                 '第1引数

        ' The whole path is lowercased and ".txt" replaced with ".zip" to name the expected
        ' output.
        Dim res_path As String = strDatFile.ToLower.Replace(".txt", ".zip")

        '実行.
        Const RETRY_COUNT As Integer = 5
        Const RETRY_INTERVAL As Integer = 100
        ' Up to five runs, each followed by a check for the zip and a 100 ms pause when it is
        ' absent. The loop stops at the first run after which the zip exists.
        For retry As Integer = 1 To RETRY_COUNT
            clsWebCommon.libStart_Shell(strExeFile, strDatFile, HttpContext.Current.Server.MapPath("../"))

            If File.Exists(res_path) Then
                Exit For
            Else
                System.Threading.Thread.Sleep(RETRY_INTERVAL)
            End If
        Next

        Return res_path
    End Function


#End Region
    ''' <summary>
    ''' 数値変換モード
    ''' </summary>
    Protected Enum NumChangeMode As Long
        ''' <summary>
        ''' Values start at 1 because makePreview treats lDefNumChgMode 0 as "no conversion". Values
        ''' above 5 reach neither msdNum2String's cases nor isNum2StringColumn's.
        ''' </summary>
        NUMTOKANJI = 1
        NUMTOBIGNUM
        NUMTOKANJI_NOTYUBIN
        BIGNUMTOSML
        KURAIADD
    End Enum

End Class
