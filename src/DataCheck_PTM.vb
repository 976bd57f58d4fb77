' Validates pattern master (PTM) rows and builds list queries for the DataCheck_base pipeline:
' paging WHERE and ORDER BY text for list screens, checks on rows to be deleted, and checks on
' rows to be registered. Rows arrive as lists of column-name-to-string dictionaries. The check
' methods loop over copies and write conversions, timestamps and removals back into the caller's
' list. Errors build up in the ByRef ErrMSG as %Name% placeholder tokens. A recurring branch
' treats the login as system-wide when the MakeSidePTMMente setting is ON and the logged-in ADM
' organisation ID is "0"; otherwise rows and filters are tied to the login organisation.
Imports System.Web

Public Class DataCheck_PTM
    Inherits DataCheck_base

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' ページング時の抽出条件作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(dbList As clsDataTable) As String

        ' Starts empty, and that empty text is what callers get when the web login data is missing
        ' and only an error is logged.
        createPageWhere = ""

        If IsNothing(dc_loginADM) Then
            'WEB前提の時のみ実行
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else

            '抽出処理
            Dim wDic As New Dictionary(Of String, String)

            ' Keys come from browserData, but their values are read through Me.Item, so
            ' browserData decides which columns take part in the filter.
            If Not IsNothing(browserData) Then

                For Each key In browserData.Keys

                    Select Case key

                        ' "-1" for side or default-number-change mode means no filter on that
                        ' column; for example, choosing "-1" for iSide leaves the side
                        ' unrestricted.
                        Case PTM.iSide, PTM.lDefNumChgMode
                            If Me.Item(key).Equals("-1") Then
                                Continue For

                            End If
                            wDic.Add(key, Me.Item(key))

                        Case Else
                            wDic.Add(key, Me.Item(key))
                    End Select

                Next
            End If

            ' In system-wide mode the generic organisation filter is dropped here, so the
            ' organisation condition can come only from the separate SearchOrgaID field below.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then

                wDic.Remove("sOrgaID")

            End If
            ' The remaining filters become the first part of the WHERE text; the organisation part
            ' is built separately from the reused, cleared wDic and joined with AND.
            Dim searchStr As String = dbList.createWhere(wDic, True, True, True, False)
            wDic.Clear()

            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then

                ' In system-wide mode the organisation condition comes only from SearchOrgaID, and
                ' only when that field is non-empty.
                If browserData("SearchOrgaID").Length > 0 Then

                    wDic.Add(ADM.sOrgaID, browserData("SearchOrgaID"))

                End If

                ' AND is added only when the first part produced text, so the result never starts
                ' with a dangling AND when no other filter was set.
                If Not searchStr.Equals("") Then

                    searchStr = searchStr & " AND "

                End If

                createPageWhere = searchStr & dbList.createWhere(wDic, True, True, True, False)

            Else

                ' Every other login is restricted to its own organisation, whatever the browser
                ' sent.
                wDic.Add(PTM.sOrgaID, dc_loginADM(ADM.sOrgaID))

                If Not searchStr.Equals("") Then

                    searchStr = searchStr & " AND "

                End If
                createPageWhere = searchStr & dbList.createWhere(wDic, False, True, True, False)

            End If

            clsLog.Debug("createPageWhere = " & createPageWhere, Nothing)

        End If
    End Function

    Public Overrides Function createPageOrderBy(dblist As clsDataTable) As String
        ' Sorts by organisation, then side, then sort order, with the ID last so rows with equal
        ' sort values still come in a fixed order across pages.
        Return PTM.sOrgaID & "," & PTM.iSide & "," & PTM.lSort & "," & PTM.lID
    End Function

    ''' <summary>
    ''' CSVでのMASTERデータのImportを行う。
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean

        ' True only when every row passes. In the row loop ErrMSG is appended to rather than
        ' reset, so text already in it on entry also makes the result False.
        Dim rValue As Boolean = True
        Dim importLogger As clsImportLog = clsImportLog.GetInstance

        '-- 取り込みログを作成
        importLogger.importLog("%ImportLog_msg_DataCheck001%", 0, False)

        clsLog.Debug("deleteDataChek開始", Nothing)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            ' An empty list is rejected with its own message before any database access.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                rValue = False
                Exit Try
            End If

            Dim errDetail As String = ""
            Dim rowErrMSG As String = ""

            Dim row As Integer = 0
            Dim chkTable As New clsDataTable(PTM.tableName, DBConnection)
            Dim chkTableMSD As clsDataTable
            Dim whereDic As New Dictionary(Of String, String)

            ' Rows are checked on copies, so the later RemoveAt calls on dbList cannot disturb
            ' this loop.
            Dim _dbList As New List(Of Dictionary(Of String, String))
            For Each dic In dbList

                _dbList.Add(New Dictionary(Of String, String)(dic))

            Next

            Dim errList As New List(Of Dictionary(Of String, String))
            Dim delList As New List(Of Integer)

            chkTableMSD = New clsDataTable(MSD.tableName, DBConnection)

            For Each ima In _dbList

                row = row + 1
                rowErrMSG = ""
                whereDic.Clear()

                ' Builds the lookup condition from the table's key columns. It also flags any key
                ' value that changes under narrow (half-width) conversion, meaning it contains
                ' full-width characters.
                For Each col In chkTable.GetTableKey
                    whereDic.Add(col, ima(col))

                    If Not StrConv(ima(col), VbStrConv.Narrow).Equals(ima(col)) Then

                        rowErrMSG = rowErrMSG & "%DataCheck_Msg_Err002_0%" & col & "%DataCheck_Msg_Err002_1%"

                    End If

                Next

                Dim searchStr As String = chkTable.createWhere(whereDic, False, True, True, False)

                'Logical Nameの存在チェック
                If chkTable.DBSelectCount(searchStr, True) > 0 Then
                Else
                    ' The row must match an existing PTM record by its key; zero matches means
                    ' there is nothing to delete.
                    rowErrMSG = rowErrMSG & "%DataCheck_Msg_Err003%" & vbCrLf
                End If

                ' Each column is then checked in turn; problems found for one column are gathered
                ' in errDetail and reported under that column's name.
                For Each col In ima.Keys

                    errDetail = ""

                    'セミコロンの混入チェック
                    If clsCommon.isInStr_Semicolon(ima(col).ToString()) Then

                        errDetail = errDetail & clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf

                    End If

                    Select Case col
                        Case PTM.sOrgaID

                            'ADMINISTRATOR以外は別の組織に所属しない。
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                            Else

                                ' Outside system-wide mode the row's organisation must equal the
                                ' login organisation, compared case-insensitively.
                                If Not ima(col).ToLower.Equals(dc_loginADM(col).ToLower) Then
                                    errDetail = errDetail & clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                                End If

                            End If

                        Case PTM.lID
                            'マスタに紐づくデータの有り無しを探す。
                            whereDic.Clear()
                            ' whereDic is reused after its key condition was already used above.
                            ' Any MSD row within the same organisation whose pattern ID equals
                            ' this ID blocks the deletion.
                            whereDic.Add(MSD.sOrgaID, ima(PTM.sOrgaID))
                            whereDic.Add(MSD.lPatternID, ima(col))

                            If chkTableMSD.DBSelectCount(chkTableMSD.createWhere(whereDic, False, True, True, False), True) > 0 Then

                                errDetail = errDetail & clsCommon.gTab(1) & "%DataCheck_Msg_Err064%" & vbCrLf

                            End If

                        Case Else
                    End Select

                    If Not errDetail.Equals("") Then

                        rowErrMSG = rowErrMSG & vbCrLf _
                                 & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & col & vbCrLf _
                                 & errDetail

                    End If

                Next

                ' A failing row is reported with its 1-based row number, copied into errList for
                ' the error CSV, and its 0-based index is recorded for removal.
                If rowErrMSG.Length > 0 Then
                    ErrMSG = ErrMSG & row.ToString & "%DataCheck_str_RowNum%" & rowErrMSG

                    errList.Add(New Dictionary(Of String, String)(ima))
                    delList.Add(row - 1)

                End If
            Next

            If ErrMSG.Length > 0 Then

                rValue = False

                ' Indexes are removed from highest to lowest so earlier removals do not shift
                ' later ones. For failing indexes 0 and 2, removing 2 first keeps index 0 valid;
                ' removing 0 first would move the old row 2 to index 1.
                delList.Sort()
                delList.Reverse()

                For Each rowNum In delList
                    dbList.RemoveAt(rowNum)
                Next

                ' ErrCsv holds only the failing rows, while dbList keeps only the rows that
                ' passed.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(errList, ",", Nothing, Nothing, Nothing, "", Nothing)

                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            ' Any exception, such as a row lacking a key column, replaces ErrMSG with the
            ' exception message and yields False.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            rValue = False
        End Try


        Return rValue

    End Function

    ''' <summary>
    ''' CSVでのMASTERデータのImportを行う。
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean

        ' False when any row fails. Like deleteDataCheck it appends to ErrMSG, but failing rows
        ' are not removed from dbList.
        Dim rValue As Boolean = True

        Dim importLogger As clsImportLog = clsImportLog.GetInstance

        '処理開始時間
        Dim importTime = Now.ToString("yyyy/MM/dd HH:mm:ss")

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try

            Dim errDetail As String = ""
            Dim rowErrMSG As String = ""

            Dim chkTable As New clsDataTable(PTM.tableName, DBConnection)

            Dim row As Integer = 0

            Dim whereDic As New Dictionary(Of String, String)

            Dim _dbList As New List(Of Dictionary(Of String, String))

            Dim dicPatternGenkoLowerCase As Dictionary(Of String, String)

            For Each dic In dbList

                ' With this setting at "1", the checkbox value "on" becomes "1" in the four
                ' Sentaku search flags. This change is made on the caller's dictionaries before
                ' copying, so both dbList and the copies see it.
                If clsSettingXML._dcXMLValue(ConfigKeys.PatternMaster_SentakuSearch).Equals("1") Then

                    If dic(PTM.iSentaku1Search) = "on" Then

                        dic(PTM.iSentaku1Search) = "1"

                    End If
                    If dic(PTM.iSentaku2Search) = "on" Then

                        dic(PTM.iSentaku2Search) = "1"

                    End If
                    If dic(PTM.iSentaku3Search) = "on" Then

                        dic(PTM.iSentaku3Search) = "1"

                    End If
                    If dic(PTM.iSentaku4Search) = "on" Then

                        dic(PTM.iSentaku4Search) = "1"

                    End If

                End If

                ' Checks run on copies; writes meant for the caller go through dbList(row - 1),
                ' which lines up with the copy because both lists keep the same order.
                _dbList.Add(New Dictionary(Of String, String)(dic))

            Next

            For Each ima In _dbList

                row = row + 1
                errDetail = ""

                whereDic.Clear()

                '★GENKO項目の値をDisable、必須チェック用のリストに追加する。
                If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then

                    ' When either Genko setting is on and the row names disable or required
                    ' columns, the valid column names are loaded for the row's organisation and
                    ' side.
                    Dim dCol As String = ""
                    Dim nCol As String = ""

                    If ima.ContainsKey(PTM.sDisableCol) Then
                        dCol = ima.Item(PTM.sDisableCol)
                    End If

                    If ima.ContainsKey(PTM.sNeedCol) Then
                        nCol = ima.Item(PTM.sNeedCol)
                    End If

                    If dCol <> "" Or nCol <> "" Then

                        ' CInt throws on a non-numeric iSide, and the outer Catch ends the check.
                        ' lPatternID and sGaiji are removed so they cannot be named as disable or
                        ' required columns.
                        dicPatternGenkoLowerCase = clsWebCommon.getFGFviewDictionary(ima(PTM.sOrgaID), CInt(ima(PTM.iSide)), DBConnection)

                        If dicPatternGenkoLowerCase.ContainsKey("lPatternID") Then

                            dicPatternGenkoLowerCase.Remove("lPatternID")

                        End If

                        If dicPatternGenkoLowerCase.ContainsKey("sGaiji") Then

                            dicPatternGenkoLowerCase.Remove("sGaiji")

                        End If

                    End If
                End If

                For Each col In ima.Keys

                    rowErrMSG = ""

                    ' checkDataCommon runs on every column first. The column-specific checks below
                    ' assign rowErrMSG, so their message replaces the common one for that column
                    ' instead of adding to it.
                    rowErrMSG = checkDataCommon(ima(col), col, chkTable)

                    Select Case col

                        Case PTM.sOrgaID

                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then

                                ' In system-wide mode the four numbered part folders are created
                                ' under the row's own organisation during checking, before the
                                ' other columns are looked at. For example, sOrgaID "A" and lID
                                ' "7" give Parts\A\7\1 through Parts\A\7\4.
                                Dim partsDir As String = clsCommon.getBaseDirectory & "cgi\Parts\"

                                Dim parentDir As String = partsDir & ima("sOrgaID") & "\"

                                Dim dir As String = ima("lID")

                                For i As Integer = 1 To 4

                                    Dim targetDir As String = parentDir & dir & "\" & CStr(i)

                                    ' Both containment tests must pass, so a value such as ".."
                                    ' that resolves outside the Parts tree creates nothing;
                                    ' folders that already exist are left as they are.
                                    If isInsideFolder(partsDir, parentDir) AndAlso isInsideFolder(parentDir, targetDir) AndAlso Not System.IO.Directory.Exists(targetDir) Then

                                        System.IO.Directory.CreateDirectory(targetDir)

                                    End If
                                Next

                            End If

                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                            Else

                                'ADMINISTRATOR以外は別の組織に所属しない。
                                If Not ima(col).ToLower.Equals(dc_loginADM(col).ToLower) Then
                                    rowErrMSG = "%DataCheck_Msg_Err005%(" & dc_loginADM(col) & ")"
                                Else
                                    ' When the organisation matches, setOrgaIDFromDatabaseValue is
                                    ' applied to the caller's row at the same index.
                                    setOrgaIDFromDatabaseValue(dbList, row - 1, col)
                                End If

                            End If

                        Case PTM.lID
                            'テキストボックスにて処理するので、値省略OKとする。
                            If ima(col).Equals("") Then

                                'std型だった場合にセットする処理を入れる。
                                'これはcreatStdQuery実行後に、呼び出し元で行う

                            Else

                                ' A non-numeric ID gets no further check here; only a numeric
                                ' value below 1, such as "0", is rejected.
                                If Not IsNumeric(ima(col)) Then
                                Else
                                    If Integer.Parse(ima(col)) < 1 Then
                                        rowErrMSG = "%DataCheck_Msg_Err024%"
                                    End If
                                End If
                            End If

                        Case PTM.iSide
                            ' Side must be 0 or 1; the string value is compared with the numeric
                            ' cases through conversion.
                            Select Case clsCommon.DBNull2String(ima(col))
                                Case 0
                                Case 1
                                Case Else
                                    rowErrMSG = "%DataCheck_Msg_Err111%"
                            End Select

                        Case PTM.lIDSeisaku
                            'テキストボックスにて処理するので、値省略OKとする。

                        Case PTM.lDefNumChgMode
                            ' Empty is allowed; any other value must be 0 to 3.
                            If ima(col).Equals("") Then

                            Else
                                Select Case clsCommon.DBNull2String(ima(col))
                                    Case 0
                                    Case 1
                                    Case 2
                                    Case 3
                                    Case Else
                                        rowErrMSG = "%DataCheck_Msg_Err112%"
                                End Select

                            End If

                        Case PTM.lSort
                            'テキストボックスにて処理するので、値省略OKとする。

                        Case PTM.T
                            ' T and F are required; an empty value yields the required-field
                            ' message.
                            If ima(col).Equals("") Then

                                rowErrMSG = "%DataCheck_Msg_Err006%"

                            End If

                        Case PTM.F
                            ' After the check, F's extension is stripped in the caller's row:
                            ' passing the dictionary item ByRef writes the result back, while ima
                            ' keeps the original value for this pass.
                            If ima(col).Equals("") Then

                                rowErrMSG = "%DataCheck_Msg_Err006%"

                            End If

                            '19-05-19 拡張子を消す
                            patternExtensionDeletion(dbList(row - 1).Item(col))

                        Case PTM.lPatternType

                            ' Pattern type is required and must be 0, 1 or 2.
                            If ima(col).Equals("") Then

                                rowErrMSG = "%DataCheck_Msg_Err006%"

                            Else

                                Select Case clsCommon.DBNull2String(ima(col))
                                    Case 0
                                    Case 1
                                    Case 2
                                    Case Else
                                        rowErrMSG = "%DataCheck_Msg_Err113%"
                                End Select

                            End If

                        Case PTM.iKoyu, PTM.iSentaku1, PTM.iSentaku2, PTM.iSentaku3, PTM.iSentaku4

                            ' These flags are required and must be 0 or 1.
                            If ima(col).Equals("") Then

                                rowErrMSG = "%DataCheck_Msg_Err006%"

                            Else

                                Select Case clsCommon.DBNull2String(ima(col))
                                    Case 0
                                    Case 1
                                    Case Else
                                        rowErrMSG = "%DataCheck_Msg_Err114%"
                                End Select

                            End If
                        Case PTM.sDisableCol, PTM.sNeedCol 'disablecol, needcol

                            ' Each entry in the pipe-separated list must be a loaded column name;
                            ' for example, "a|b" fails if b is not in the dictionary. The
                            ' dictionary is read only when the value is non-empty and a Genko
                            ' setting is on, which is exactly when it was loaded for this row
                            ' above.
                            If Not ima(col) = "" And (clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Or clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON")) Then

                                Dim arrayStr() As String = ima(col).Split("|"c)

                                For Each genko In arrayStr

                                    If Not dicPatternGenkoLowerCase.ContainsKey(genko) Then
                                        rowErrMSG = "%DataCheck_Msg_Err133%"
                                    End If

                                Next

                            End If

                        Case PTM.lPatternMDRT

                            ' The allowed values depend on the login organisation's iGaikinFlg:
                            ' "1" allows 2 to 4, "2" allows 0 or 1, and any other flag allows only
                            ' 0.
                            If clsSettingXML._dcXMLValue(ConfigKeys.PatternMDRT).Equals("ON") Then

                                Select Case dc_loginOGM(OGM.iGaikinFlg)
                                    Case "1"
                                        Select Case clsCommon.DBNull2String(ima(col))
                                            Case 2, 3, 4
                                            Case Else
                                                rowErrMSG = "%DataCheck_Msg_Err134%"
                                        End Select

                                    Case "2"

                                        Select Case clsCommon.DBNull2String(ima(col))
                                            Case 0, 1
                                            Case Else
                                                rowErrMSG = "%DataCheck_Msg_Err135%"
                                        End Select

                                    Case Else
                                        Select Case clsCommon.DBNull2String(ima(col))
                                            Case 0
                                            Case Else
                                                rowErrMSG = "%DataCheck_Msg_Err136%"
                                        End Select

                                End Select

                            End If


                        ' lW500 and lW500ShikakuMax, like unlisted columns, get only the common
                        ' check.
                        Case PTM.lW500
                        Case PTM.lW500ShikakuMax
                        Case Else

                    End Select

                    If Not rowErrMSG.Equals("") Then

                        ' Each failing column adds its message, physical name, logical name and
                        ' HTML-encoded value, with commas passed through convertCommaToHtmlString.
                        errDetail = errDetail & vbCrLf _
                                             & clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(rowErrMSG) & vbCrLf _
                                             & clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & col & vbCrLf _
                                             & clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("PTM", col) & vbCrLf _
                                             & clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(ima(col))) & vbCrLf

                    End If

                Next

                ' A row with errors only adds to ErrMSG. A clean row is logged and, outside
                ' system-wide mode, gets its part folders under the login organisation taken from
                ' dc_loginOGM.
                If errDetail.Length > 0 Then
                    ErrMSG = ErrMSG & row.ToString & "%DataCheck_str_RowNum%" & errDetail
                    rValue = False
                Else

                    importLogger.importLog("%ImportLog_msg_DataCheck002%", 0, True)

                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)

                    Dim partsDir As String = clsCommon.getBaseDirectory & "cgi\Parts\"

                    Dim parentDir As String = partsDir & dc_loginOGM("sOrgaID") & "\"

                    Dim dir As String = ima("lID")

                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                    Else

                        For i As Integer = 1 To 4

                            Dim targetDir As String = parentDir & dir & "\" & CStr(i)

                            If isInsideFolder(partsDir, parentDir) AndAlso isInsideFolder(parentDir, targetDir) AndAlso Not System.IO.Directory.Exists(targetDir) Then

                                System.IO.Directory.CreateDirectory(targetDir)

                            End If
                        Next

                    End If

                End If

                ' dUpdate is added to the caller's row whenever the row lacks it, including rows
                ' that failed the checks.
                If Not ima.Keys.Contains(PTM.dUpdate) Then
                    dbList(row - 1).Add(PTM.dUpdate, importTime)
                End If

            Next

            ' Count on a String counts its characters, so this is the same as a non-empty ErrMSG,
            ' including text the caller passed in.
            If ErrMSG.Count > 0 Then

                rValue = False

                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Exit Try
            End If

        Catch ex As Exception
            ' An exception stops the loop, so rows after the failing one are neither checked nor
            ' given dUpdate.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            rValue = False
        End Try

        Return rValue

    End Function

    Private Shared Function isInsideFolder(baseDir As String, targetDir As String) As Boolean

        ' Both paths are resolved to full form first, so segments such as ".." are collapsed
        ' before they are compared.
        Dim basePath As String = System.IO.Path.GetFullPath(baseDir)

        ' The trailing separator keeps out a sibling with the same prefix: a base of Parts\a would
        ' otherwise match Parts\ab.
        If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            basePath = basePath & System.IO.Path.DirectorySeparatorChar
        End If

        Dim targetPath As String = System.IO.Path.GetFullPath(targetDir)

        ' Case is ignored, as with Windows paths. A target equal to the base without its trailing
        ' separator does not count as inside.
        Return targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)

    End Function

    ''' <summary>
    ''' Changes the caller's variable in place through ByRef; registerDataChecklist uses it on the F
    ''' column.
    ''' </summary>
    Public Sub patternExtensionDeletion(ByRef patternName As String)

        Dim extension As String

        ' The extension is the text after the last dot, lower-cased. With no dot it is the whole
        ' name, which the Contains test below rejects, so a name such as "lof" stays unchanged.
        extension = patternName.Split("."c)(patternName.Split("."c).Length - 1).ToLower

        '19-05-19 歴代のR関連のpattern名に対して拡張子が重複して登録してしまっているため削除する処理
        If patternName.Contains(".") And (extension.Equals("lof") Or extension.Equals("jtf") Or extension.Equals("dtf")) Then

            ' Removes exactly four characters, the dot and the three-letter extension: "abc.Lof"
            ' becomes "abc", while "a.lof.lof" loses only one extension.
            patternName = patternName.Remove(patternName.Length - 4)

        End If


    End Sub

End Class
