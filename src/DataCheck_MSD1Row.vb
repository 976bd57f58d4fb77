''' <summary>
''' 最初の受付TBLのデータチェッククラス
''' </summary>
Public Class DataCheck_MSD1Row
    Inherits DataCheck_base
    ''' <summary>
    ''' WEB画面検索用WHERE条件生成
    ''' </summary>
    ''' <param name="dbList">データチェッククラス？</param>
    ''' <returns>検索用WHERE文字列</returns>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        'WEB画面に個々作り上げていたWHERE条件をこちらで生成
        Dim MSDRowTable = New clsMSD1RowTable("", dbList.dbconnect) With {
            .TableValue = dbList.TableValue
        }
        ' Holds the print-side text-search fragment first, and later the whole clause that is
        ' built up and returned.
        Dim sWHERE As String = ""
        ' Every later step reads the login dictionaries, so without web initialization the method
        ' logs the problem and returns an empty clause, which leaves the search unfiltered.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Return ""
        End If
        ' dcWhere gathers plain column = value conditions from the posted form; dcMsdWhere
        ' gathers, per column, a list of values that create_msdWhere later turns into OR-ed LIKE
        ' tests.
        Dim dcWhere As New Dictionary(Of String, String)
        Dim sMSDkey As String = ""
        Dim dcMsdWhere As New Dictionary(Of String, List(Of String))
        ' The approver number and the management ID are set aside here because each needs its own
        ' SQL form instead of the equality that createWhere builds.
        Dim sOrgaID_Seisaku As String = String.Empty
        Dim sKanriID As String = String.Empty
        '通常のWHERE文生成(postされてきたデータを対象とする)
        If Not IsNothing(browserData) Then
            ' One cipher object is initialised and shared by all five search pairs, so that
            ' set_msdWhere can encrypt values for columns that are stored encrypted.
            Dim cDacording As New clsCipher_Decording
            cDacording.ini()
            For Each Key In browserData.Keys
                Dim Work As String = Key
                Select Case Work
                    ' The txtMSDn keys do nothing on their own; their text is read directly by
                    ' name when the matching selMSDn key is handled, so the order of keys in
                    ' browserData does not matter.
                    Case "txtMSD1" '条件文用に印刷面テキストボックスを直接格納せず、対応文字選択リストで使用するための一時的な格納庫として代用している。
                    Case "selMSD1"
                        ' Me(Key) is the column chosen in the select list and Me("txtMSD1") is the
                        ' typed text; set_msdWhere drops the pair if either one is empty.
                        set_msdWhere(dcMsdWhere, Me(Key), Me("txtMSD1"), cDacording)
                    Case "txtMSD2" '条件文用に印刷面テキストボックスを直接格納せず、対応文字選択リストで使用するための一時的な格納庫として代用している。
                    Case "selMSD2"
                        set_msdWhere(dcMsdWhere, Me(Key), Me("txtMSD2"), cDacording)
                    Case "txtMSD3" '条件文用に印刷面テキストボックスを直接格納せず、対応文字選択リストで使用するための一時的な格納庫として代用している。
                    Case "selMSD3"
                        set_msdWhere(dcMsdWhere, Me(Key), Me("txtMSD3"), cDacording)
                    Case "txtMSD4" '条件文用に印刷面テキストボックスを直接格納せず、対応文字選択リストで使用するための一時的な格納庫として代用している。
                    Case "selMSD4"
                        set_msdWhere(dcMsdWhere, Me(Key), Me("txtMSD4"), cDacording)
                    Case "txtMSD5" '条件文用に印刷面テキストボックスを直接格納せず、対応文字選択リストで使用するための一時的な格納庫として代用している。
                    Case "selMSD5"
                        set_msdWhere(dcMsdWhere, Me(Key), Me("txtMSD5"), cDacording)
                    ' The approver employee number is kept out of dcWhere so that it can be added
                    ' later only for users whose competence is not dairiKanri.
                    Case MSD.sShoninSyainNo
                        sOrgaID_Seisaku = Me(Key)
                    ' The management ID is matched as a substring of ADM.sHiKanriID later, not as
                    ' an equality on the MSD table.
                    Case ADM.sKanriID
                        sKanriID = Me(Key)
                    Case Else
                        ' These two posted keys come from page controls and are not table columns,
                        ' so they never become conditions.
                        If Key.Equals("Search") _
                        Or Key.Equals("rdoOrderStatus") Then
                            Continue For
                        End If
                        ' Blank form fields are skipped so that they do not narrow the search;
                        ' browserData keys are unique, so Add cannot meet a duplicate here.
                        If Not Me(Key).Equals("") Then dcWhere.Add(Key, Me(Key))
                End Select
            Next
        End If
        ' A lKigawari value of "-1" means no restriction and is removed; when the key was not
        ' posted, Item throws and the empty Catch lets the method go on.
        Try
            If dcWhere.Item(MSD.lKigawari) = "-1" Then
                dcWhere.Remove(MSD.lKigawari)
            End If
        Catch ex As Exception
        End Try
        ' Under the maker-side maintenance setting, a login from organisation "0" has the posted
        ' sOrgaID dropped, because the organisation filter is added again from SearchOrgaID at
        ' 149.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            dcWhere.Remove("sOrgaID")
        End If
        '-----------------------------------------------------------------------------
        '     '   【　現在自分が承認している受付だけ表示する　】
        '-----------------------------------------------------------------------------
        Dim Sure2ICID As Boolean = False
        ''拡張承認履歴テーブル
        If dc_loginOGM.Item(OGM.lMultiApproval).Equals("1") Then
            ''lOrderStatus面倒なので条件は残しておく
            If browserData.ContainsKey(MSD.lOrderStatus) Then
                ' With multi-approval on, an empty posted lOrderStatus together with a non-empty
                ' lApproval switches to the combined status/approval condition built at 136, so
                ' the plain lApproval equality is removed from dcWhere.
                If Me(MSD.lOrderStatus) = "" Then
                    If browserData.ContainsKey(MSD.lApproval) Then
                        If Not Me(MSD.lApproval) = "" Then
                            Sure2ICID = True
                            If dcWhere.ContainsKey(MSD.lApproval) Then
                                dcWhere.Remove(MSD.lApproval)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Builds the base clause from whatever equality conditions remain in dcWhere.
        Dim where1 = MSDRowTable.createWhere(dcWhere, True)
        ' Returns an empty string when no search pair gave a value, which is why the join below
        ' checks both lengths.
        sWHERE = create_msdWhere(dcMsdWhere, MSDRowTable)

        ' " AND " is inserted only when both parts exist, so no clause begins or ends with a
        ' dangling operator; the same pattern is used for every addition below.
        If sWHERE.Length > 0 Then
            If where1.Length > 0 Then where1 &= " AND "
            where1 &= sWHERE
        End If

        '手動承認機能時、印刷代行画面での検索では、「対象者の社員No.」に「上記にて選択された承認者の社員No.」が設定されたものを表示する。
        If Not sOrgaID_Seisaku = "" Then
            ' Users with dairiKanri competence do not get the approver filter, even when an
            ' approver was selected.
            If Not Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.dairiKanri) Then
                If where1.Length > 0 Then where1 &= " AND "
                ' GetColumnSQL renders the posted approver number as an SQL literal suited to that
                ' column's type.
                where1 &= "MSD1Row." & MSD.sShoninSyainNo & " = " & MSDRowTable.GetColumnSQL(MSD.sShoninSyainNo, sOrgaID_Seisaku, False, True)
            End If
        End If

        '管理者ID管理機能 OEMのIDも検索対象にする
        If Not sKanriID = "" Then
            If where1.Length > 0 Then where1 &= " AND "
            ' Single quotes are doubled so the value stays inside the N'...' literal; for example
            ' ab'c becomes ab''c and the test reads like N'%ab''c%'.
            where1 &= "ADM." & ADM.sHiKanriID & " like N'%" & sKanriID.Replace("'", "''") & "%'"
        End If
        '【承認時】
        '[クリア条件]
        '自分の申請分のみ表示は、 全ての社員が承認権限を行使する場合、内容を確認した上で
        ' 承認を行わなくてはならないため検索結果を真とする(clsSettingXML.ApprovalOnlyOwnShinsei)
        ''承認者のみ実行（何故かオペレータやシステムも変更できるようなコードが入っていた）
        If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") _
        AndAlso browserData.ContainsKey("lOrderStatus") _
        AndAlso dc_loginOGM.Item(OGM.iApprovalOnlyOwnShinsei).Equals("1") _
        AndAlso dc_loginADM.Item(ADM.iCompetence).Equals("1") Then
            ' Reached only when the setting, the posted lOrderStatus key, the organisation flag
            ' and competence "1" all hold; "1" limits the search to the login's own applications,
            ' "0" adds nothing, and an empty value adds the mixed condition.
            Select Case Me("lOrderStatus")
                Case "1"
                    ''承認時(申請中を求める)
                    If where1.Length > 0 Then where1 &= " AND "
                    ' The login's employee number is compared with the applicant number, so only
                    ' rows this user applied for are returned.
                    where1 &= MSD.sShinseiSyainNo & "='" & dc_loginADM.Item(ADM.sSyainNo) & "'"
                Case "0"
                    ''ユーザー認証(未申請を求める)
                Case ""
                    If where1.Length > 0 Then where1 &= " AND "
                    ' AND binds tighter than OR in SQL, so this reads as (status 1 and applied by
                    ' me) or status 0; the outer parentheses keep the OR from escaping the
                    ' surrounding AND chain.
                    where1 &= "(MSD1Row.lOrderStatus = 1 and MSD1Row.sShinseiSyainNo='" & dc_loginADM.Item(ADM.sSyainNo) & "' or MSD1Row.lOrderStatus=0)"
            End Select
        End If
        ' Set at 82 only in the multi-approval case; it replaces the lApproval equality that was
        ' removed from dcWhere.
        If Sure2ICID Then
            If where1.Length > 0 Then where1 &= " AND "
            ' Val turns the posted approval level into a number, so "3" gives 3 and text that is
            ' not numeric gives 0, which keeps the value a plain number inside the SQL.
            where1 &= "(MSD1Row.lOrderStatus = 1 and MSD1Row.lApproval=" & Val(Me(MSD.lApproval)) & " or MSD1Row.lOrderStatus=0)"
        End If

        '印刷面の退避
        'この分岐が無いと「すべて」の検索要素から検索が失敗する。
        Dim lPrintSide As String = String.Empty
        ' The print side is saved before dcWhere is cleared because the reference-row branch at
        ' 179 still needs it.
        If dcWhere.ContainsKey(MSD.lPrintSide) Then
            lPrintSide = dcWhere.Item(MSD.lPrintSide)
        End If

        ' dcWhere is reused for a second createWhere pass that holds only the organisation and
        ' lKigawari conditions.
        dcWhere.Clear()
        ''自組織以外の検索は不可だそうです
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            ' Under the maintenance setting, organisation "0" searches whichever organisation the
            ' page posted in SearchOrgaID.
            dcWhere.Add(MSD.sOrgaID, Me("SearchOrgaID"))
        Else
            ' Every other login is held to its own organisation.
            dcWhere.Add(MSD.sOrgaID, dc_loginADM.Item(MSD.sOrgaID))
        End If
        'WHERE条件の先頭につけるANDを制御する
        If Not where1.Equals("") Then where1 &= " AND "
        '毎回通常データの不備経由は不要な為　category によっては分岐します
        Try
            ' Competences 0, 1 and 4 see only lKigawari = 0 rows; other competences get no
            ' lKigawari filter. A competence that cannot be parsed is logged and also gets no
            ' filter.
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case 0, 1, 4
                    dcWhere.Add(MSD.lKigawari, "0")
                Case Else
            End Select
        Catch ex As Exception
            clsLog.Err(ex.Message)
        End Try
        ' Uses the same condition as 68 and 148 to choose the createWhere mode for the
        ' organisation/lKigawari pass.
        Dim useAllWhere As Boolean = False
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            useAllWhere = True
        End If
        ' Joins the earlier conditions with the organisation and lKigawari conditions into a
        ' single clause.
        sWHERE = where1 & MSDRowTable.createWhere(dcWhere, useAllWhere)
        '管理権限にあった条件を追加する
        Dim where2 = admWhere()
        ' admWhere always returns at least "(...)", so where2 is never empty and this separator is
        ' always appended.
        If Not sWHERE.Equals("") Or Not where2.Equals("") Then sWHERE &= " AND "
        sWHERE &= where2

        '待受一覧画面用条件。選択している検索対象者と一致している場合、処理中の印刷面で受付のあるものを参照条件に加える
        If Me("WhereMode").Equals("selectRefarence") Then
            ' Because AND binds tighter than OR, everything built so far forms one alternative;
            ' this group admits, as the other, reference rows of the login organisation that match
            ' their ADM row.
            sWHERE &= " OR ( MSD1Row." & MSD.sOrgaID & " = ADM." & ADM.sOrgaID & " AND MSD1Row." & MSD.sSyainNo & " = ADM." & ADM.sSyainNo & " AND MSD1Row." & MSD.sOrgaID & " = '" & dc_loginADM.Item(ADM.sOrgaID) & "' AND MSD1Row." & MSD.sSyainNo & " like 'reference' "
            If Not lPrintSide.Equals("") Then
                ' The saved print side narrows the reference rows to one side; Val keeps the value
                ' numeric, and no filter is added when the side was not posted.
                sWHERE &= " AND MSD1Row." & MSD.lPrintSide & " = " & Val(lPrintSide)
            End If
            sWHERE &= ")"
        End If

        ' The finished clause is logged at debug level so the generated search can be inspected.
        clsLog.Debug("createPageWhere = " & sWHERE)

        Return sWHERE
    End Function

    ''' <summary>
    ''' No delete checks are made for this table.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)),
                                    ByRef ErrMSG As String,
                                    ByRef ErrCsv As String,
                                    ByRef DBConnection As clsDBConnection) As Boolean
        ' Deletion is always allowed; ErrMSG and ErrCsv are left untouched.
        Return True
    End Function

    ''' <summary>
    ''' 新規データをテーブルに登録前にクラス内でデフォルト値を設定が必要なときに使う
    ''' </summary>
    ''' <param name="columnName">初期値を設定したい項目名を指定</param>
    ''' <returns>設定する初期値を返すだけ</returns>
    Public Overrides Function setDefaultValue(ByVal columnName As String) As String
        ' New rows get "0" for lOrderStatus and lKigawari; an empty string for any other column
        ' means no default.
        Select Case columnName
            Case MSD.lOrderStatus
                Return "0"
            Case MSD.lKigawari
                Return "0"
            Case Else
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' データをテーブルに登録して良い状態かチェックする。
    ''' </summary>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="ErrMSG">チェックエラーの内容</param>
    ''' <param name="DBConnection">select実行にDB名称が必要</param>
    ''' <returns>チェック結果="True・False"</returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)),
                                       ByRef ErrMSG As String,
                                       ByRef DBConnection As clsDBConnection,
                                       ByRef cKey As clsCipher_Decording) As Boolean
        ' Starts true and is cleared by any row error, by a non-empty ErrMSG after the loop, or by
        ' an exception.
        Dim isSuccess As Boolean = True
        ' The import log is fetched once and used at 428 to record each row that passes.
        Dim frmImportLog As clsImportLog = BizCardWEB.clsImportLog.GetInstance
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        '色々と宣言
        Dim dbMSD = New clsDataTable("MSD1Row", DBConnection)
        ' Every row gets lKigawari "0" when the column is missing, before the DataTable copy is
        ' made, so the duplicate search in checkPrintSide and the checks that read lKigawari
        ' always find the key; this changes the caller's list.
        For i = 0 To dbList.Count - 1
            Dim row = dbList.Item(i)
            If Not row.Keys.Contains(MSD.lKigawari) Then
                dbList.Item(i).Add(MSD.lKigawari, "0")
            End If
        Next
        ' DataTableMSD is an in-memory table of the whole batch that checkPrintSide searches to
        ' find duplicate keys within the same import.
        Dim DataTableMSD = clsCommon.listDictionary2clsDataTable(dbList, dbMSD, True).TableValue
        Try
            Dim tempMSG As String = ""
            Dim tempColumnMSG As String = ""
            Dim rowcount As Integer = 0
            Dim JidorikONcount As Integer = 0
            Dim dcClearVerifiKeys As New Dictionary(Of String, String)
            '---------------------------------------------------------------------------------------------------------
            ''2020.05.26 シーケンシャル自動印刷依頼機能
            ''拡張にする
            Dim StagingTableMSD As New List(Of Dictionary(Of String, String))
            ' Each row is copied into StagingTableMSD so the loop can walk a row's keys while the
            ' checks write their changes into dbList(rowcount), a separate dictionary; editing the
            ' dictionary being enumerated would throw.
            For Each row In dbList
                StagingTableMSD.Add(New Dictionary(Of String, String)(row))
            Next
            ' The maximum card number from the settings; it becomes the upper bound in
            ' checkMeishiNo.
            Dim Loopcnt As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MaxNumOfMeishi))
            '-------------------------------------------------------------------------------
            '箱Noリストと入力フォーム定義を取得する
            Dim listHakoNum As List(Of String) = getHakoNumList(dc_loginOGM(OGM.sOrgaID), DBConnection)
            ' The input-form definitions for the login organisation are loaded once here;
            ' dataCheckFGF then filters them in memory for each column.
            Dim dbMakeInputForm As New clsDataTable(MakeInputForm.tableName, DBConnection)
            Dim dcDefinedDefine As New Dictionary(Of String, String)
            dcDefinedDefine.Add(MakeInputForm.sOrgaID, dc_loginOGM.Item(OGM.sOrgaID))
            dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(dcDefinedDefine)) '取得してるDataTable 列 sOrgaid
            tempColumnMSG = "" '''列定義の不足(ヘッダーデータも含め)
            ' The header check runs only when there is at least one row, and the first row's keys
            ' stand in for the CSV header.
            Select Case True
                Case dbList.Count > 0
                    ''CSVのヘッダー
                    checkPrimaryColumn(tempColumnMSG, dbList(0))
            End Select
            ' Missing required header columns stop all row checks; only the header errors are
            ' reported.
            If tempColumnMSG.Length > 0 Then
                ErrMSG &= tempColumnMSG
            Else
                ' Rows are walked through their staged copies; rowcount keeps the index of the
                ' matching dictionary in dbList.
                For Each row As Dictionary(Of String, String) In StagingTableMSD   '登録行の数だけループを回す
                    If Not row.Keys.Contains(MSD.sShoninSyainNo) Then
                        ' The missing approver column is added only to the dbList row, so the
                        ' staged copy has no such key and the approver check is not run for this
                        ' row.
                        dbList(rowcount).Add(MSD.sShoninSyainNo, "")
                    End If
                    tempColumnMSG = ""
                    dcClearVerifiKeys.Clear()
                    '---------------------------------------------------------------------------------------------------------
                    '対象のプライマリキーの行を検索する
                    Dim defaultKanri = New clsDataTable(ADM.tableName, DBConnection)
                    Dim dictwhere = New Dictionary(Of String, String)
                    dictwhere.Add(ADM.sOrgaID, row.Item(MSD.sOrgaID))
                    dictwhere.Add(ADM.sSyainNo, row.Item(MSD.sSyainNo))
                    Dim where As String = defaultKanri.createWhere(dictwhere)
                    Dim defaultKanriDC As New Dictionary(Of String, String)
                    Dim isExistKanri As Boolean = defaultKanri.DBSelectCount(where) > 0
                    If isExistKanri Then
                        defaultKanri.DBSelect(where, "", "", Nothing, 0, False)
                        defaultKanriDC = defaultKanri.getRow2dc()
                    End If
                    ' Falls back to "0" when the column is absent; the value is used only to find
                    ' logical column names for error messages.
                    Dim lPrintSide As String = IIf(row.Keys.Contains(MSD.lPrintSide), row(MSD.lPrintSide), "0")
                    'パターンチェック
                    '------------------------
                    Dim lofOmoteitemList As New List(Of String)
                    Dim lofUraitemList As New List(Of String)
                    ' Pattern definition files live in a per-organisation folder under
                    ' cgi\patternstd of the web base directory.
                    Dim patternPath As String = clsWebCommon.getBaseDirectory() & "cgi\patternstd\" & row(MSD.sOrgaID) & "\"
                    Dim lofFile As String
                    Dim omotePatternCode As String = ""
                    Dim uraPatternCode As String = ""
                    Dim omoteRow As New Dictionary(Of String, String)
                    Dim uraRow As New Dictionary(Of String, String)
                    ' The front pattern is given either directly (checked against PTM by lID) or
                    ' as a production pattern ID, which checkSeisakuPatternID resolves and writes
                    ' back into the row as omote_lPatternID.
                    If row.Keys.Contains("omote_lPatternID") Then
                        ''単票
                        checkPatternID(omotePatternCode, row, "omote_lPatternID", DBConnection)
                    ElseIf row.Keys.Contains("omote_lSeisakuPatternID") Then
                        ''シーケンシャル
                        checkSeisakuPatternID(omotePatternCode, dbList, row, "omote_lSeisakuPatternID", rowcount)
                    End If
                    ' Only a row whose front pattern passed is turned into a one-sided view and
                    ' matched to its LOF file; the file's item list decides which omote_ columns
                    ' get the form-definition checks.
                    If omotePatternCode = "" Then
                        CopyDataRowFrom1MSDTo2MSD(row, omoteRow, clsCommon.PrintSide.Omote)
                        lofFile = clsCommon.getLOF(patternPath, omoteRow)
                        If lofFile.Length = 0 Then
                            ' A missing LOF file for the pattern is reported with the side and the
                            ' pattern ID.
                            tempColumnMSG = tempColumnMSG & vbNewLine & "%DataCheck_Msg_Err130%" & vbNewLine & "刷り面:" & clsCommon.PrintSide.Omote & " パターンID:" & omoteRow(MSD.lPatternID)
                            '対象のパターンIDがLOF配下に存在しない
                            ErrMSG &= tempColumnMSG
                            ' Exit For leaves the whole row loop, so the rows after this one are
                            ' not checked; the non-empty ErrMSG later makes the result false.
                            Exit For
                        End If
                        lofOmoteitemList = clsLofCommon.getLofItemList(patternPath & lofFile & ".lof")
                    End If
                    ' The back side is resolved only for rows whose print side is "1".
                    If row("lPrintSide") = "1" Then
                        If row.Keys.Contains("ura_lPatternID") Then
                            '単票処理
                            checkPatternID(uraPatternCode, row, "ura_lPatternID", DBConnection)
                        ElseIf row.Keys.Contains("ura_lSeisakuPatternID") Then
                            'シーケンシャル
                            checkSeisakuPatternID(uraPatternCode, dbList, row, "ura_lSeisakuPatternID", rowcount)
                        End If
                        If uraPatternCode = "" Then
                            CopyDataRowFrom1MSDTo2MSD(row, uraRow, clsCommon.PrintSide.Ura)
                            lofFile = clsCommon.getLOF(patternPath, uraRow)
                            If lofFile.Length = 0 Then
                                tempColumnMSG = tempColumnMSG & vbNewLine & "%DataCheck_Msg_Err130%" & vbNewLine & "刷り面:" & clsCommon.PrintSide.Ura & " パターンID:" & uraRow(MSD.lPatternID)
                                '対象のパターンIDがLOF配下に存在しない
                                ErrMSG &= tempColumnMSG
                                ' As on the front, a missing back LOF ends checking for all
                                ' remaining rows.
                                Exit For
                            End If
                            lofUraitemList = clsLofCommon.getLofItemList(patternPath & lofFile & ".lof")
                        End If
                    End If
                    '------------------------
                    '------------------------
                    For Each key In row.Keys
                        '共通チェック
                        tempMSG = checkDataCommon(row(key), key, dbMSD)
                        ' Lower-casing lets the four columns that are allowed to hold "|" match
                        ' whatever case the key has.
                        Select Case key.ToLower
                            Case "omote_sgaiji", "ura_sgaiji", "squotation", "ura_squotation"
                            Case Else
                                '外字・引用以外ではパイプ(|)が認められていない為
                                If row.Item(key).Contains("|") Then
                                    ' For any other column a "|" adds the message token straight
                                    ' to the row's errors, separately from tempMSG.
                                    tempColumnMSG &= "%Common_Msg_alert013%"
                                End If
                        End Select
                        ' Each column-specific check writes into tempMSG only on failure, so a
                        ' message from checkDataCommon survives unless the check replaces it.
                        Select Case key
                            Case MSD.sOrgaID
                                '組織IDのチェック
                                checkOrgaID(tempMSG, dbList, row, key, rowcount)
                            Case MSD.sSyainNo
                                '社員番号のチェック
                                checkSyainNo(tempMSG, row, key, isExistKanri, defaultKanriDC)
                            Case MSD.sMeishiNo
                                '名刺番号のチェック
                                checkMeishiNo(tempMSG, row, key, Loopcnt)
                            Case MSD.lPrintSide
                                '印刷面
                                checkPrintSide(tempMSG, row, key, dbMSD, DataTableMSD)
                            ' The pattern result computed before the key loop is reported here, so
                            ' a pattern error appears under its own column; this overwrites any
                            ' common-check message.
                            Case "omote_lPatternID", "omote_lSeisakuPatternID"
                                tempMSG = omotePatternCode
                            Case "ura_lPatternID", "ura_lSeisakuPatternID"
                                tempMSG = uraPatternCode
                            Case MSD.lOrderStatus
                                '発注状態
                                checkOrderStatus(tempMSG, row, key, listHakoNum, DBConnection)
                            Case "omote_sJidori", "ura_sJidori"
                                '地撮り処理
                                checkJidori(tempMSG, dbList, row, key, rowcount)
                            Case "omote_sGaiji", "ura_sGaiji"
                                '外字のチェック
                                checkGaiji(tempMSG, dbList, row, key, rowcount, DBConnection)
                            Case MSD.sShoninSyainNo
                                '承認者
                                checkShoninSyainNo(tempMSG, row, key, isExistKanri, defaultKanriDC, DBConnection)
                            Case MSD.sHaisoCode
                                '配送ヘッダー
                                checkHaiso(tempMSG, dbList, row, key, rowcount, DBConnection)
                            Case MSD.sHaisoName, MSD.sHaisoSendName, MSD.sHaisoYubin, MSD.sHaisoAdd1, MSD.sHaisoAdd2, MSD.sHaisoAdd3, MSD.sHaisoContact
                                '配送の表示リスト
                                checkHaisoValues(tempMSG, row, key)
                            Case MSD.sSeikyuCode
                                '請求ヘッダー
                                checkSeikyu(tempMSG, dbList, row, key, rowcount, DBConnection)
                            Case MSD.lKigawari
                                '忌み枠
                                checkKigawari(tempMSG, row, key)
                            Case MSD.lMoskmNum
                                '新規で不整合な受付を生成しないかチェックするものではなく、正しい受付のみを受付に転記する制約を追加
                                checkMoskmNum(tempMSG, row, key, listHakoNum)
                            Case "omote_sPartsSeisaku1", "omote_sPartsSeisaku2", "omote_sPartsSeisaku3", "omote_sPartsSeisaku4",
                                 "ura_sPartsSeisaku1", "ura_sPartsSeisaku2", "ura_sPartsSeisaku3", "ura_sPartsSeisaku4"
                                '制作部品
                                checkImage(tempMSG, row, key)
                        End Select
                        ' Form-definition checks run only when the column has no error yet and its
                        ' name without the side prefix is listed in that side's LOF; for example
                        ' omote_sBusho is checked only if the LOF lists sBusho.
                        If tempMSG.Equals("") Then
                            If key.Contains("omote_") Then
                                ''LOF配下のパターンコードに一致するものがあれば属性チェックを実行
                                If lofOmoteitemList.Contains(key.Replace("omote_", "")) Then
                                    tempMSG = dataCheckFGF(row, key, dbMakeInputForm)
                                End If
                            ElseIf key.Contains("ura_") Then
                                If lofUraitemList.Contains(key.Replace("ura_", "")) Then
                                    tempMSG = dataCheckFGF(row, key, dbMakeInputForm)
                                End If
                            End If
                        End If
                        ' Each failing column adds a block with the message, the physical column
                        ' name, the logical name and the value; commas in the message and value
                        ' are converted for HTML display.
                        If Not tempMSG.Equals("") Then
                            tempColumnMSG &= vbNewLine
                            tempColumnMSG &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(tempMSG) & vbNewLine
                            tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbNewLine
                            ' The logical name is looked up by the column name with its side
                            ' prefix removed and by the row's print side.
                            tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalNameMSD(key.Replace("omote_", "").Replace("ura_", ""), lPrintSide, dbMakeInputForm) & vbNewLine
                            tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(row(key)) & vbNewLine
                        End If
                    Next
                    '共通処理の棲み分け
                    '組織によっては1種類の比率が多い場合があるため、独自設定
                    settingRubi(dbList, omoteRow, clsCommon.PrintSide.Omote, rowcount)
                    If row("lPrintSide") = "1" Then
                        settingRubi(dbList, uraRow, clsCommon.PrintSide.Ura, rowcount)
                    End If
                    ' Incremented before the error check so the message shows a 1-based row number
                    ' and the index stays aligned with dbList for the next row.
                    rowcount += 1
                    If tempColumnMSG.Length > 0 Then
                        ErrMSG &= rowcount.ToString & "%DataCheck_str_RowNum%" & tempColumnMSG
                        isSuccess = False
                        ' A row with errors skips the success log entry; checking goes on with the
                        ' next row.
                        Continue For
                    End If
                    frmImportLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                Next
            End If
            ' ErrMSG is logged even when it is empty.
            clsLog.Err(ErrMSG)
            ' Count on a string counts its characters, so any accumulated text, including the
            ' header errors from 264, marks the whole check as failed.
            If ErrMSG.Count > 0 Then
                isSuccess = False
                clsLog.Err("ErrMSG = " & ErrMSG)
            End If
        Catch ex As Exception
            ' Any exception replaces all collected messages with the exception text and fails the
            ' check.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            isSuccess = False
        End Try
        '---------------------------------------------------------------------------------------------------------
        Return isSuccess
    End Function
    ''' <summary>
    ''' シーケンシャル依頼拡張時の複数行を条件付きでnewRowに単一の受付データを作る
    ''' </summary>
    ''' <param name="srcrow">元データ</param>
    ''' <param name="row">表裏1つのデータを作る用のDictionaryよべだコピーする前にインスタンスが作られている必要がある</param>
    ''' <param name="iPrintSide">表裏を指定する</param>
    Protected Sub CopyDataRowFrom1MSDTo2MSD(ByRef srcrow As Dictionary(Of String, String), ByRef row As Dictionary(Of String, String), ByVal iPrintSide As Integer)
        ''フラグの処理
        Dim CopyKeyName As String
        ' For the front side, keys that contain "ura_" are skipped and "omote_" is removed from
        ' the rest; for the back side the roles swap. Columns with neither prefix are copied
        ' unchanged.
        Dim IgnoreStr As String
        If iPrintSide = clsCommon.PrintSide.Omote Then
            CopyKeyName = "ura_"
            IgnoreStr = "omote_"
        Else
            CopyKeyName = "omote_"
            IgnoreStr = "ura_"
        End If
        Dim NewKeyStr As String
        ' For example, on the front omote_sNameSei becomes sNameSei, ura_sNameSei is skipped and
        ' sOrgaID is copied as it is.
        For Each key In srcrow.Keys
            If key.Contains(CopyKeyName) Then Continue For
            NewKeyStr = key.Replace(IgnoreStr, "")
            ' When a prefixed and an unprefixed key map to the same name, the one that comes later
            ' in the key enumeration wins.
            If Not row.ContainsKey(NewKeyStr) Then
                row.Add(NewKeyStr, srcrow(key))
            Else
                row(NewKeyStr) = srcrow(key)
            End If
        Next
        ' The side number is stored as the row's print side, turned into a string by the
        ' dictionary's value type, so each one-sided view carries its own side.
        If row.ContainsKey("lPrintSide") Then
            row("lPrintSide") = iPrintSide
        End If
    End Sub
    ''' <summary>
    ''' MSD用のコレクション要素をSQLのWHERE文句に変換する。
    ''' </summary>
    ''' <param name="dcMsdWhere">コレクション要素(メソッドset_msdWhereで作成できる)</param>
    ''' <param name="dbMSD">MSD用テーブル</param>
    ''' <returns>one of Create MSD WHERE Stryng</returns>
    Function create_msdWhere(dcMsdWhere As Dictionary(Of String, List(Of String)), dbMSD As clsMSD1RowTable) As String
        ' Each column's values are OR-ed and each column group is wrapped in parentheses and
        ' AND-ed with the others.
        Dim Work As String = ""
        Dim Result As String = ""
        For Each Key In dcMsdWhere.Keys
            Work = ""
            ' A column whose list is empty adds nothing, which happens when set_msdWhere dropped a
            ' value that was not numeric.
            If dcMsdWhere.Item(Key).Count > 0 Then
                For Each ListValue In dcMsdWhere.Item(Key)
                    If Work.Length > 0 Then
                        Work &= " Or "
                    End If
                    ' Doubling "]" keeps the column name inside its bracketed identifier;
                    ' GetColumnSQL renders the value as a literal for the LIKE test.
                    Work &= "MSD1Row.[" & Key.Replace("]", "]]") & "] LIKE " & dbMSD.GetColumnSQL(Key, ListValue, True, True)
                Next
            End If

            If Work.Length > 0 Then
                If Result.Length > 0 Then Result &= " AND "
                ' For example {omote_sBusho: [a, b], sSyainNo: [c]} gives "(MSD1Row.[omote_sBusho]
                ' LIKE a' Or MSD1Row.[omote_sBusho] LIKE b') AND (MSD1Row.[sSyainNo] LIKE c')",
                ' where a', b' and c' are the literals from GetColumnSQL.
                Result &= "(" + Work + ")"
            End If

        Next
        Return Result
    End Function
    ''' <summary>
    ''' MSD用のキーのリストに値のリストを追加する。
    ''' </summary>
    ''' <param name="dcMsdWhere">>コレクション要素(キーはMSDのフィールド、値はMSDデータのリスト)</param>
    ''' <param name="key">MSDのフィールド</param>
    ''' <param name="value">MSDデータ</param>
    ''' <param name="cKey">BrowserからInput TagでPostされたkey()value()の複合リスト</param>
    Sub set_msdWhere(ByRef dcMsdWhere As Dictionary(Of String, List(Of String)), key As String, value As String, ByRef cKey As clsCipher_Decording)

        ' An empty column or value adds nothing.
        If key.Equals("") Or value.Equals("") Then
            Exit Sub
        End If

        ' Both the value and the column name pass through sqlStrFilter before any other test.
        value = clsCommon.sqlStrFilter(value, False)
        key = clsCommon.sqlStrFilter(key, False)
        'SQLコマンドとして認識される文字列填補
        Dim filterList As New List(Of String)
        filterList.Add("all")
        filterList.Add("and")
        filterList.Add("any")
        filterList.Add("between")
        filterList.Add("exists")
        filterList.Add("in")
        filterList.Add("like")
        filterList.Add("not")
        filterList.Add("or")
        filterList.Add("some")
        filterList.Add("waitfor")

        For pointer As Integer = 0 To filterList.Count - 1
            If key.ToLower.Contains(filterList(pointer)) Then
                ' A name is rejected only when it contains a keyword and also a half-width or
                ' full-width space; "sNote" contains "not" but has no space, so it is kept.
                If key.Contains(" ") Or key.Contains("　") Then
                    clsLog.Debug("SQLインジェクションの可能性があるため処理をしない [" + key + "]")
                    Exit Sub
                End If
            End If
        Next

        ' sBusho and sBiko are searched in their front-side columns.
        Select Case key.ToLower
            Case "sbusho", "sbiko"
                key = "omote_" & key
        End Select

        ' The list is created the first time a column is seen; later values for the same column
        ' are appended and end up OR-ed.
        If Not dcMsdWhere.Keys.Contains(key) Then
            dcMsdWhere.Item(key) = New List(Of String)
        End If

        Select Case key.ToLower
            Case "omote_semail", "omote_semail2", "omote_semail3",
                "omote_skeitai", "omote_skeitai2", "omote_skeitai3",
                "omote_snamesei",
                "omote_snamemei"
                ' For these columns, when CheckEncryptDecrypt reports that the column is
                ' encrypted, the encrypted form of the value is stored so the LIKE test compares
                ' it with the stored encrypted data.
                If clsCommon.CheckEncryptDecrypt(RRK_EX.tableName, key) Then
                    dcMsdWhere.Item(key).Add(cKey.EncryptString(value, ""))
                Else
                    dcMsdWhere.Item(key).Add(value)
                End If
            Case "omote_lpatternid"
                ' A pattern ID that is not numeric is dropped without a message.
                If IsNumeric(value) Then
                    dcMsdWhere.Item(key).Add(value)
                End If
            Case Else
                dcMsdWhere.Item(key).Add(value)
        End Select
    End Sub
    ''' <summary>
    ''' WEB専用のOderbyを生成する
    ''' </summary>
    ''' <param name="dblist">データテーブル</param>
    ''' <returns>生成済み文字列</returns>
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' A fixed sort on the row key columns, whatever table is passed in.
        Return "MSD1Row.sOrgaID , MSD1Row.sSyainNo , MSD1Row.sMeishiNo , MSD1Row.lPrintSide "
    End Function

    ''' <summary>
    ''' 箱Noリストを取得する
    ''' </summary>
    ''' <param name="sOrgaID">組織ID</param>
    ''' <param name="DBConnection">Select実行に必要</param>
    ''' <returns>箱Noをリスト化したもの</returns>
    Public Function getHakoNumList(ByVal sOrgaID As String, ByRef DBConnection As clsDBConnection) As List(Of String)
        'テーブルの実態作成
        Dim KGMTable As New clsDataTable(KGM.tableName, DBConnection)
        'where句の条件作成
        Dim dictWhere As New Dictionary(Of String, String)
        ' Only box rows of the given organisation are selected.
        dictWhere.Add(KGM.sOrgaID, sOrgaID)
        'データのSELECT
        KGMTable.DBSelect(KGMTable.createWhere(dictWhere))
        'Datatableを辞書形式に変換
        Dim HakoList As List(Of Dictionary(Of String, String)) = clsCommon.DataTable2listDictionary(KGMTable.TableValue)
        'すでに作成済みの辞書をリストに格納
        Dim result As New List(Of String)
        For Each row As Dictionary(Of String, String) In HakoList
            ' An organisation without box rows yields an empty list, and checkMoskmNum then
            ' rejects every order.
            result.Add(row.Item(KGM.lHakoNum))
        Next
        Return result
    End Function
    ''' <summary>
    ''' WEB画面用　管理権限にあった条件を作成する
    ''' </summary>
    ''' <returns>where条件</returns>
    Public Function admWhere() As String
        ' The group always starts with the MSD1Row-to-ADM join on organisation and employee
        ' number, then adds a condition for the login's competence.
        Dim tempWhere As String
        tempWhere = "(MSD1Row.sOrgaID = ADM.sOrgaID AND MSD1Row.sSyainNo = ADM.sSyainNo "
        Try
            ' An unknown competence, or one that cannot be parsed, leaves only the join; the empty
            ' Catch hides the parse failure.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.dairiKanri
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                        ' The group starts "(join AND join OR (...)", so because AND binds
                        ' tighter, reference rows are admitted beside the joined rows;
                        ' organisation "0" under the maintenance setting sees reference rows of
                        ' any organisation.
                        tempWhere &= " OR( MSD1Row.sSyainNo like 'reference' )"
                    Else
                        ' Any other dairiKanri login sees only its own organisation's reference
                        ' rows.
                        tempWhere &= " OR( MSD1Row.sOrgaID = '" & dc_loginADM(ADM.sOrgaID) &
                        "' AND MSD1Row.sSyainNo like 'reference' )"
                    End If
                Case clsCommon.iCompetence.ippan '送信教師は自身のみ
                    ' For example, employee 123 gives "(MSD1Row.sOrgaID = ADM.sOrgaID AND
                    ' MSD1Row.sSyainNo = ADM.sSyainNo  AND MSD1Row.sSyainNo = '123')".
                    tempWhere &= " AND MSD1Row.sSyainNo = '" & dc_loginADM.Item(ADM.sSyainNo) & "'"
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.seisaku '組織全体
                    'admin用
                    tempWhere &= " AND " & makeMultiKanriIDWhere("ADM.sHiKanriID", dc_loginADM.Item(ADM.sKanriID))
                    ' They see only rows owned by competences 0, 1 and 4, and only lKigawari 0.
                    tempWhere &= " AND ADM.iCompetence in (0,1,4) "
                    'ユーザー端末では 表示制限の対象となる忌み枠が選択できない
                    '通常忌み枠を新規登録は出来ないが　設定忌み枠の印刷画面で使用する
                    tempWhere &= " AND  (lKigawari = 0) " ''設定忌み枠で表示
                Case clsCommon.iCompetence.dairiShinsei  '全組織
                    ' dairiShinsei and shonin logins are limited only by the competence of the
                    ' row's owner.
                    tempWhere &= " AND ADM.iCompetence in (0,1,2,4,5) "
                Case clsCommon.iCompetence.shonin
                    tempWhere &= " AND ADM.iCompetence in (0,1,4,5) "
            End Select
        Catch ex As Exception
        End Try
        ' The closing parenthesis is always added, so the result is one balanced group that
        ' createPageWhere can join with AND.
        tempWhere &= ")"
        clsLog.Debug("admWhere : " & tempWhere)
        Return tempWhere
    End Function

    ''' <summary>
    ''' 文字列の長さをチェック
    ''' </summary>
    ''' <param name="StrCount">チェックする文字数</param>
    ''' <param name="checkCount">この文字数より大きいと文字数オーバー</param>
    ''' <returns>エラーメッセージ</returns>
    Protected Function checkSize(ByVal StrCount As Integer, ByVal checkCount As Integer) As String
        ' A length equal to the limit passes; for example, a limit of 100 rejects a 101-character
        ' value with a message that includes "100".
        Dim tempMSG = ""
        If StrCount > checkCount Then
            tempMSG = "%DataCheck_Msg_Err075%"
            tempMSG &= checkCount.ToString & "%DataCheck_Msg_Err076%"
        End If
        Return tempMSG
    End Function

    ''' <summary>
    ''' Checks every column of the row with the per-column overload and returns the first message,
    ''' or "" when all pass.
    ''' </summary>
    Public Function dataCheckFGF(ByVal row As Dictionary(Of String, String), ByVal dbMakeInputForm As clsDataTable) As String
        Dim resultMsg As String = ""
        For Each c As String In row.Keys
            resultMsg = dataCheckFGF(row, c, dbMakeInputForm)
            If Not resultMsg.Equals("") Then Exit For
        Next
        Return resultMsg
    End Function
    ''' <summary>
    ''' フィールドの種類によって状況に応じた文字チェックを行う
    ''' </summary>
    ''' <param name="row">行情報</param>
    ''' <param name="column">対象フィールド</param>
    ''' <param name="dbMakeInputForm">系操作クラス</param>
    ''' <returns></returns>
    Public Function dataCheckFGF(ByVal row As Dictionary(Of String, String), ByVal column As String, ByVal dbMakeInputForm As clsDataTable) As String
        Dim resultMsg As String = ""
        Dim tempMsg As String = ""
        ' The side is taken from the column prefix: ura_ means back, anything else front.
        Dim iPrintSide As Integer = clsCommon.PrintSide.Omote
        If column.Contains("ura_") Then
            iPrintSide = clsCommon.PrintSide.Ura
        End If
        Dim columnName As String = column
        columnName = columnName.Replace("omote_", "")
        columnName = columnName.Replace("ura_", "")
        Dim where As New Dictionary(Of String, String)
        where.Add(MSD.lPrintSide, iPrintSide)
        ' sNameSei and sRubiSei are looked up under the definition names "Name" and "Rubi"; other
        ' columns use their name without the prefix.
        If column.Equals("omote_sNameSei") Or column.Equals("ura_sNameSei") Then
            columnName = "Name"
        End If
        If column.Equals("omote_sRubiSei") Or column.Equals("ura_sRubiSei") Then
            columnName = "Rubi"
        End If

        '振り面を除去したフィールド名に対して処理を行う
        where.Add("sColumn", columnName)
        ' The in-memory definitions loaded in registerDataChecklist are filtered by side and
        ' column; a column with no definition passes.
        Dim drs() As DataRow = dbMakeInputForm.TableValue.Select(dbMakeInputForm.createWhere(where, False, True, False))
        If drs.Length <= 0 Then
            Return resultMsg
        End If

        Dim row2dc As Dictionary(Of String, String) = dbMakeInputForm.getRow2dc(drs(0))
        tempMsg = ""
        ' Hidden fields are not checked.
        If row2dc("isHidden").Equals("1") Then
            Return resultMsg
        End If
        Dim verifiStr As String = String.Empty
        verifiStr = row(column).ToString

        '---------------------------------------------
        Dim MaxLen As Integer
        ' Name columns take their maximum length from the NAMEMAXLEN setting; all other columns
        ' take it from the definition's display size.
        If column.Equals("omote_sNameSei") _
            Or column.Equals("omote_sNameMei") _
            Or column.Equals("ura_sNameSei") _
            Or column.Equals("ura_sNameMei") Then
            MaxLen = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        Else
            MaxLen = Integer.Parse(row2dc(MakeInputForm.dispSize))
        End If
        Dim MinLen As Integer = Integer.Parse(row2dc(MakeInputForm.minStrCount))

        If column.Equals("omote_sRubiSei") _
            Or column.Equals("omote_sRubiMei") _
            Or column.Equals("ura_sRubiSei") _
            Or column.Equals("ura_sRubiMei") Then
            ' Ruby values are unformatted before measuring, so the formatting characters are not
            ' counted in the length.
            verifiStr = clsCommon.unFormatRubi(clsCommon.isMonoRubi(verifiStr), verifiStr)
        End If

        ' The checks are exclusive: required-but-empty first, then length, then half-width only,
        ' then full-width only.
        If row2dc(MakeInputForm.iNeed).Equals("1") And verifiStr.Length <= 0 Then
            tempMsg = row2dc.Item(MakeInputForm.sViewName) & "：%DataCheck_Msg_Err006%"
        ElseIf verifiStr.Length > 0 And (MaxLen < verifiStr.Length _
        Or MinLen > verifiStr.Length) And MaxLen > 0 Then
            tempMsg = row2dc.Item(MakeInputForm.sViewName) & "：" & MinLen & "%DataCheck_Msg_Err078%" & MaxLen & "%DataCheck_Msg_Err079%"
        ElseIf row2dc.Item(MakeInputForm.inputHan).Equals("1") Then
            ' The half-width test reads the raw column value rather than the unformatted ruby
            ' string.
            If Not row(column).Equals("") Then
                If Not clsCommon.isString_Hankaku(row(column)) Then
                    tempMsg = row2dc.Item(MakeInputForm.sViewName) & "：%DataCheck_Msg_Err016%"

                End If
            End If
        ElseIf row2dc.Item(MakeInputForm.inputZen).Equals("1") Then
            If Not clsCommon.isString_WideOnly(verifiStr) Then
                tempMsg = row2dc.Item(MakeInputForm.sViewName) & "：%DataCheck_Msg_Err086%"
            End If
        End If
        ' When this setting is on, the half-width character check runs after the others and can
        ' overwrite an earlier message.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") Then
            If row2dc.Item(MakeInputForm.HankakuCheck).Equals("1") Then
                If Not clsCommon.isString_HankakuStringCheck(row(column)) Then
                    tempMsg = row2dc.Item(MakeInputForm.sViewName) & "：%DataCheck_Msg_Err142%"
                End If
            End If

        End If

        resultMsg = tempMsg
        Return resultMsg
    End Function
#Region "共通チェック関数"
    ''' <summary>
    ''' 組織IDのチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="rowCount">行数　エラーメッセージに使用</param>
    Protected Sub checkOrgaID(ByRef tempMSG As String,
                        ByRef dbList As List(Of Dictionary(Of String, String)),
                        ByVal row As Dictionary(Of String, String),
                        ByVal column As String, ByVal rowCount As Integer)
        ' An empty organisation ID passes.
        If row.Item(column).Equals("") Then
        Else
            ' The comparison ignores case; a mismatch is allowed only for organisation "0" under
            ' the maintenance setting.
            If Not row.Item(column).ToUpper.Equals(dc_loginADM.Item(column).ToUpper) Then
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                Else
                    tempMSG = "%DataCheck_Msg_Err005%(" & dc_loginADM.Item(column) & ")"
                End If
            Else
                ' On a match, the stored value is rewritten with the login's exact form, so "abc"
                ' against a login of "ABC" is saved as "ABC".
                dbList(rowCount)(column) = dc_loginADM.Item(column)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 社員番号のチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="CheckADMFlg">管理者の存在確認結果</param>
    ''' <param name="dcCheckADM">チェック実行者以外の管理者データ</param>
    Protected Sub checkSyainNo(ByRef tempMSG As String,
                         ByVal row As Dictionary(Of String, String),
                         ByVal column As String,
                         ByVal CheckADMFlg As Boolean,
                         ByVal dcCheckADM As Dictionary(Of String, String))
        ' When the employee already exists, the login's competence must allow operating on that
        ' employee's competence, as listed by getOperatableCompList; otherwise the remaining
        ' checks are skipped.
        If CheckADMFlg Then
            If Not clsCommon.getOperatableCompList(Integer.Parse(dc_loginADM.Item(ADM.iCompetence))).Contains(CInt(dcCheckADM.Item(ADM.iCompetence))) Then
                tempMSG = "%DataCheck_Msg_Err089%"
                Exit Sub
            End If
        End If
        ' An empty employee number passes; a value with a comma is rejected; otherwise the length
        ' is compared with SYAINNO_LENGTH.
        If row.Item(column).Equals("") Then
        ElseIf clsCommon.isInStr_Comma(row.Item(column)) Then
            tempMSG = "%DataCheck_Msg_Err104%"
        Else
            If row.Item(column).Length > CInt(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)) Then
                ' For example, with a setting of 10, an 11-character number fails with a message
                ' that starts with "10".
                tempMSG = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) & "%DataCheck_Msg_Err107%"
            End If
        End If
    End Sub
    ''' <summary>
    ''' 名刺番号のチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="maxMeishiNo">現在の設定上名刺番号の限界値</param>
    Protected Sub checkMeishiNo(ByRef tempMSG As String,
                              ByVal row As Dictionary(Of String, String),
                              ByVal column As String,
                              ByVal maxMeishiNo As Integer)
        ' An empty card number passes.
        If row.Item(column).Equals("") Then
        ElseIf Not IsNumeric(row.Item(column)) Then
            tempMSG = "%DataCheck_Msg_Err092%"
        ElseIf row.Item(column).Contains(".") Or row.Item(column).Contains(" ") Then
            tempMSG = "%DataCheck_Msg_Err093%"
        ElseIf Not ((CInt(row(column)) <= maxMeishiNo) And (0 < CInt(row(column)))) Then
            tempMSG = "%DataCheck_Msg_Err095%" & maxMeishiNo.ToString() & "%DataCheck_Msg_Err096%"
        End If
    End Sub
    ''' <summary>
    ''' 印刷面のチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="dbMSD">使用する忌み枠区分</param>
    ''' <param name="DataTableMSD"></param>
    Protected Sub checkPrintSide(ByRef tempMSG As String,
                           ByVal row As Dictionary(Of String, String),
                           ByVal column As String,
                           ByVal dbMSD As clsDataTable,
                           ByVal DataTableMSD As DataTable)
        ' An empty print side passes without checks.
        If row.Item(column).Equals("") Then
            Exit Sub
        End If
        ''印刷面
        Select Case clsCommon.DBNull2String(row(column))
            ''同じ受付がある場合エラー
            Case clsCommon.PrintSide.Omote, clsCommon.PrintSide.Ura
                Dim wheredc As New Dictionary(Of String, String)
                wheredc.Add(MSD.sOrgaID, row.Item(MSD.sOrgaID))
                wheredc.Add(MSD.sSyainNo, row.Item(MSD.sSyainNo))
                wheredc.Add(MSD.sMeishiNo, row.Item(MSD.sMeishiNo))
                wheredc.Add(MSD.lKigawari, row.Item(MSD.lKigawari))
                Dim where As String = dbMSD.createWhere(wheredc, False, True, False)
                ' The batch table also holds this row, so a count above 1 means another imported
                ' row has the same organisation, employee, card number and lKigawari; the print
                ' side is not part of the key.
                If DataTableMSD.Select(where).Count > 1 Then
                    tempMSG = "%DataCheck_Msg_Err034%" & "%DataCheck_Msg_Err035%"
                End If
            Case Else
                ' Any value other than the front or back side is rejected.
                tempMSG = "%DataCheck_Msg_Err099%"
        End Select
    End Sub
    ''' <summary>
    ''' パターンIDのコードチェックのみを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">対象列</param>
    Protected Sub checkPatternID(ByRef tempMSG As String,
                          ByVal row As Dictionary(Of String, String),
                          ByVal column As String,
                          ByRef DBConnection As clsDBConnection)
        ' A pattern ID of "0" or "" is an error for the front side, and for the back side only
        ' when the row's print side is "1".
        If row.Item(column).Equals("0") Then
            If column = "omote_lPatternID" Then
                tempMSG = "%DataCheck_Msg_Err100%"
            Else
                If row("lPrintSide") = "1" Then
                    tempMSG = "%DataCheck_Msg_Err100%"
                End If
            End If
        ElseIf row.Item(column).Equals("") Then
            If column = "omote_lPatternID" Then
                tempMSG = "%DataCheck_Msg_Err101%"
            Else
                If row("lPrintSide") = "1" Then
                    tempMSG = "%DataCheck_Msg_Err101%"
                End If
            End If
        Else
            Dim iside As Integer = clsCommon.PrintSide.Omote
            If column = "ura_lPatternID" Then iside = clsCommon.PrintSide.Ura
            Dim wheredc As New Dictionary(Of String, String)
            wheredc.Add(PTM.sOrgaID, row(MSD.sOrgaID))
            wheredc.Add(PTM.lID, row(column))
            wheredc.Add(PTM.iSide, iside)
            Dim dbPTM As New clsDataTable(PTM.tableName, DBConnection)
            ' Exactly one PTM row must match the organisation, ID and side; none or several both
            ' fail.
            If Not dbPTM.DBSelectCount(dbPTM.createWhere(wheredc)) = 1 Then
                tempMSG = "%DataCheck_Msg_Err062%"
            End If
        End If
    End Sub
    ''' <summary>
    ''' 制作パターンIDのチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">対象列</param>
    ''' <param name="dbList">列が大量にあった時にメモリの負荷を軽減する為に参照型での利用を行う</param>
    Protected Sub checkSeisakuPatternID(ByRef tempMSG As String,
                                 ByRef dbList As List(Of Dictionary(Of String, String)),
                                 ByVal row As Dictionary(Of String, String),
                                 ByVal column As String, ByVal rowcount As Integer)
        ' Clears any earlier message, so only this check's result remains.
        tempMSG = ""
        If row(column).Equals("") Then
            tempMSG = "%DataCheck_Msg_Err006%"
        ElseIf Not IsNumeric(row(column)) Or row.Item(column).Contains(".") Then
            tempMSG = "%DataCheck_Msg_Err009%"
        ElseIf row(column).Equals("0") Then
            tempMSG = "%DataCheck_Msg_Err024%"
        Else
            Dim iSide As Integer = clsCommon.PrintSide.Omote
            '表面の指定であればはiSide＝0で初期化済みなので　裏面の時だけ数値を変更する
            If column = "ura_lSeisakuPatternID" Then
                iSide = clsCommon.PrintSide.Ura
            End If
            Dim wheredc As New Dictionary(Of String, String)
            wheredc.Add(PTM.sOrgaID, row(MSD.sOrgaID))
            wheredc.Add(PTM.iSide, iSide)
            wheredc.Add(PTM.lIDSeisaku, row(column))
            Dim PTMTable As New clsDataTable(PTM.tableName, Nothing)
            ' The production ID must map to exactly one PTM row of the organisation and side; none
            ' gives one message and several give another.
            Dim DBCnt = PTMTable.DBSelectCount(PTMTable.createWhere(wheredc))
            Select Case True
                Case DBCnt <= 0
                    tempMSG = "%DataCheck_Msg_Err025%"
                Case DBCnt > 1
                    tempMSG = "%DataCheck_Msg_Err027%"
                Case Else
                    PTMTable.DBSelect(PTMTable.createWhere(wheredc, False, True, False))
                    Dim row2dc = PTMTable.getRow2dc()
                    ''対角の面に入るのは 表に入ってれば裏もいるからだよ
                    If column = "omote_lSeisakuPatternID" Then
                        ' The resolved pattern ID is added to both the dbList row and the staged
                        ' copy; Add would throw if the key were present, and the caller runs this
                        ' only when omote_lPatternID is absent.
                        dbList(rowcount).Add("omote_lPatternID", row2dc.Item(PTM.lID))
                        row.Add("omote_lPatternID", row2dc.Item(PTM.lID))
                    End If
                    If column = "ura_lSeisakuPatternID" Then
                        dbList(rowcount).Add("ura_lPatternID", row2dc.Item(PTM.lID))
                        row.Add("ura_lPatternID", row2dc.Item(PTM.lID))
                    End If
                    ' The production ID column is removed from the dbList row only, so the staged
                    ' copy still carries it for the key loop.
                    dbList(rowcount).Remove(column)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 発注状態のチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="listHakoNum">　箱Noリスト</param>
    Protected Sub checkOrderStatus(ByRef tempMSG As String,
                            ByVal row As Dictionary(Of String, String),
                            ByVal column As String, ByVal listHakoNum As List(Of String), ByRef DBConnection As clsDBConnection)
        ' Double quotes are removed before the emptiness test, so a value made only of quotes
        ' counts as empty.
        If row(column).Replace("""", "").Equals("") Then
            tempMSG = "%DataCheck_Msg_Err006%"
            Exit Sub
        End If
        Select Case clsCommon.DBNull2String(row(column))
            Case clsCommon.lOrderStatus.copy
                '受け付け
                Dim msdtable As New clsMSD1RowTable("", DBConnection)
                Dim orgid = row(MSD.sOrgaID)
                Dim sysno = row(MSD.sSyainNo)
                Dim meisino = row(MSD.sMeishiNo)
                Dim kigawari = row(MSD.lKigawari)
                Dim wheredc As New Dictionary(Of String, String)

                ' When the card number or lKigawari is not numeric, the existing row cannot be
                ' found, so no check is made.
                If Not IsNumeric(meisino) Or Not IsNumeric(kigawari) Then
                    '名刺番号と忌み枠が答えられないものはもうわからない。エラーチェックの誤認事故回避
                Else
                    '受け付け
                    wheredc.Add(MSD.sOrgaID, orgid)
                    wheredc.Add(MSD.sSyainNo, sysno)
                    wheredc.Add(MSD.sMeishiNo, meisino)
                    wheredc.Add(MSD.lKigawari, kigawari)
                    ' Only the existing front-side row is used to judge the stored status.
                    wheredc.Add(MSD.lPrintSide, "0") '表の受付で判断する条件追加

                    'データが存在する場合に受付未の状態から受付の状態へ変更は許可しない。
                    msdtable.DBSelect(msdtable.createWhere(wheredc), "", "", Nothing, 0, False)
                    If msdtable.TableValue.Rows.Count > 0 Then
                        ' An existing row already in order status may not be set back to copy
                        ' status.
                        If msdtable.TableValue.Rows(0)(MSD.lOrderStatus) = CInt(clsCommon.lOrderStatus.order) Then
                            tempMSG = "%DataCheck_Msg_Err071%"
                        End If
                    End If
                End If
            Case clsCommon.lOrderStatus.order
                '発注
                If Not row.Keys.Contains(MSD.lMoskmNum) Then
                    ' For an order, the first missing requirement in this chain is reported: box
                    ' number, then approver, delivery code, billing code and approval, each
                    ' depending on its organisation flag.
                    tempMSG = "%DataCheck_Msg_Err029_0%"
                ElseIf dc_loginOGM.Item(OGM.iSelectShonin).Equals("1") And
                Not row.Keys.Contains(MSD.sShoninSyainNo) Then
                    '選択承認がONだったら
                    tempMSG = "%DataCheck_Msg_Err029_1%" '承認者は必須です。
                ElseIf dc_loginOGM.Item(OGM.iHaiso).Equals("1") And
                Not row.Keys.Contains(MSD.sHaisoCode) Then
                    tempMSG = "%DataCheck_Msg_Err029_2%" '配送ヘッダーは必須です。
                ElseIf dc_loginOGM.Item(OGM.iSeikyu).Equals("1") And
                Not row.Keys.Contains(MSD.sSeikyuCode) Then
                    tempMSG = "%DataCheck_Msg_Err029_3%" '請求ヘッダーは必須です。
                ElseIf dc_loginOGM.Item(OGM.lMultiApproval).Equals("1") Then
                    If Not row.Keys.Contains(MSD.lApproval) Then
                        tempMSG = "%DataCheck_Msg_Err029_5%" '承認情報は必須です。2in1データは承認情報が使用されなくなりました。
                    ElseIf Integer.Parse(row.Item(MSD.lApproval)) > dc_loginADM.Item(ADM.lApproval) Then
                        tempMSG = "%DataCheck_Msg_Err029_6%" '承認情報が自身の承認権限を超えています。
                    End If
                End If
            Case Else
                ' Any status other than copy or order is rejected.
                tempMSG = "%DataCheck_Msg_Err007%"
                tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err031%]" '列"&column&"にある必須入力項目です。
        End Select

    End Sub
    ''' <summary>
    ''' 箱番号チェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="listHakoNum">　箱Noリスト</param>
    Protected Sub checkMoskmNum(ByRef tempMSG As String,
                         ByVal row As Dictionary(Of String, String),
                         ByVal column As String, ByVal listHakoNum As List(Of String))
        '発注と分割指定
        If row.Item(MSD.lOrderStatus).Equals("1") Then
            ' Only ordered rows are checked; the box number must be one of the organisation's
            ' numbers.
            If Not listHakoNum.Contains(row.Item(MSD.lMoskmNum)) Then
                tempMSG = "%DataCheck_Msg_Err029_4%" '存在するIDを選択してください。
                tempMSG &= "%DataCheck_Msg_Err030%"
                ' The allowed numbers are appended to the message, so a list of 1 and 2 gives
                ' "...[1][2]".
                For Each s As String In listHakoNum
                    tempMSG &= "[" & s & "]"
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 地どりの処理を行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="rowcount">チェックバイナリのリストの格納タイミングを計測する</param>

    Protected Sub checkJidori(ByRef tempMSG As String,
                        ByRef dbList As List(Of Dictionary(Of String, String)),
                        ByVal row As Dictionary(Of String, String),
                        ByVal column As String,
                        ByVal rowcount As Integer)
        ' When the organisation's iJidori is "0", any non-empty value is cleared in dbList rather
        ' than reported.
        If dc_loginOGM.Item(OGM.iJidori).Equals("0") Then
            Select Case clsCommon.DBNull2String(row(column))
                Case ""
                Case Else
                    dbList(rowcount)(column) = ""
                    '地とり指定がない時はフィールドに地とり値を持たせない
            End Select
        Else
            Select Case clsCommon.DBNull2String(row(column))
                ' "1" and "" are accepted, "0" is cleared to empty, and any other value is an
                ' error.
                Case "1", ""
                '0の場合(ONの場合通常1が入る)無効値としてこのフィールドの値を空にする。
                Case "0"
                    dbList(rowcount)(column) = ""
                Case Else
                    tempMSG = "%DataCheck_Msg_Err007%"
                    tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err044%]" '列"&column&"にある必須入力項目です。
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 外字処理を行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="rowcount">チェックバイナリのリストの格納タイミングを計測する</param>
    ''' <param name="DBConnection">DB呼び出し用</param>
    Protected Sub checkGaiji(ByRef tempMSG As String,
                       ByVal dbList As List(Of Dictionary(Of String, String)),
                       ByVal row As Dictionary(Of String, String),
                       ByVal column As String,
                       rowcount As Integer,
                       ByRef DBConnection As clsDBConnection)
        Dim listFont As List(Of String)
        Try
            ' A value that is empty once double quotes are removed has nothing to check.
            If row(column).Replace("""", "") = "" Then Exit Sub
            If dbList(rowcount)(column).Count > 0 Then
                listFont = New List(Of String)
                ' Each "|" entry is read as column,position,font-code; for example
                ' "sNameSei,2,XXXX" on a front column checks position 2 of omote_sNameSei and font
                ' code XXXX.
                listFont.AddRange(clsCommon.DBNull2String(row(column)).Split("|"))
                For Each font As String In listFont
                    Dim lst As New List(Of String)
                    lst.AddRange(font.Split(","))
                    ''オモテ裏面文字主要のINDEX番号分岐
                    If column.Contains("omote_") Then lst(0) = "omote_" & lst(0)
                    ' The side prefix is added to the column part so the position is measured
                    ' against the same side's value.
                    If column.Contains("ura_") Then lst(0) = "ura_" & lst(0)
                    ' Reading a column that does not exist throws, and the Catch reports it with
                    ' the same message as a missing font code.
                    Dim kikoku As Integer = clsCommon.DBNull2String(row(lst(0))).Count  ''対象項目の文字数を取得
                    ''外字位置が文字数内かチェック
                    If kikoku < lst(1) Then
                        tempMSG = "%DataCheck_Msg_Err046%" & clsCommon.getLogicalName(MSD.tableName, lst(0)) & "%DataCheck_Msg_Err047%" & kikoku.ToString & "%DataCheck_Msg_Err048%"
                        Exit Sub
                    Else ''文字数OKだったら変換フォントコードのチェック
                        Dim where As String = ""
                        Dim dbGaiji As New clsDataTable(tblGaiji.tableName, DBConnection)
                        If Not lst(2).Equals("") Then
                            Dim wheredc = New Dictionary(Of String, String)
                            ' The font code must exist for the organisation's iGaijiFontType.
                            wheredc.Add(tblGaiji.lGaijiType, dc_loginOGM(OGM.iGaijiFontType))
                            wheredc.Add(tblGaiji.sConvFontCode, lst(2))
                            where = dbGaiji.createWhere(wheredc)
                            If Not dbGaiji.DBSelectCount(where) > 0 Then
                                tempMSG = "%DataCheck_Msg_Err049%"
                                Exit Sub
                            End If
                        Else
                            tempMSG = "%DataCheck_Msg_Err050%"
                            Exit Sub
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any exception, such as an entry with fewer than three parts or a position that is
            ' not numeric, gives the same message.
            tempMSG = "%DataCheck_Msg_Err050%"
        End Try
    End Sub
    ''' <summary>
    ''' 承認者のチェックを行う
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="CheckADMFlg">管理者の存在確認結果</param>
    ''' <param name="dcCheckADM">チェック実行者以外の管理者データ</param>
    ''' <param name="DBConnection">DB呼び出し(列定義を同一化)</param>
    Protected Sub checkShoninSyainNo(ByRef tempMSG As String,
                              ByVal row As Dictionary(Of String, String),
                              ByVal column As String,
                              ByVal CheckADMFlg As Boolean,
                              ByVal dcCheckADM As Dictionary(Of String, String),
                              ByRef DBConnection As clsDBConnection)
        '承認ONかつ受付の状態だったら
        If dc_loginOGM.Item(OGM.iSelectShonin).Equals("1") And
        clsCommon.DBNull2String(row(MSD.lOrderStatus)).Equals("1") Then
            ' The approver is checked only when the organisation's iSelectShonin is "1" and the
            ' row is being ordered.
            If row(column).Equals("") Then
                tempMSG = "%DataCheck_Msg_Err051%"
            Else
                '入力があった場合、対象の社員が存在しなかったらエラーだよう
                Dim dbADM = New clsDataTable(ADM.tableName, DBConnection)
                Dim wheredc = New Dictionary(Of String, String)
                ' The approver must be an employee of the login organisation.
                wheredc.Add(ADM.sOrgaID, dc_loginADM.Item(ADM.sOrgaID))
                wheredc.Add(ADM.sSyainNo, row.Item(column))
                Dim where = dbADM.createWhere(wheredc)
                '社員が存在しない場合エラーだよう
                If dbADM.DBSelectCount(where) < 1 Then
                    tempMSG = "%DataCheck_Msg_Err052%"
                Else
                    '社員が存在する場合、オペレーターだったらエラーだよう
                    dbADM.DBSelect(where)
                    Dim rowADM As Dictionary(Of String, String) = dbADM.getRow2dc()

                    ''オペレーターだと不具合考慮で対策されていた　選択OPRからセレクトに変更
                    If Not CheckADMFlg Then
                        ' When the row's employee has no ADM row, seisaku competence is assumed
                        ' for them; Add is safe here because the dictionary is empty in that case.
                        dcCheckADM.Add(ADM.iCompetence, clsCommon.iCompetence.seisaku)
                    End If
                    ' The approver's competence must allow operating on the employee's competence,
                    ' as listed by getOperatableCompList.
                    If Not clsCommon.getOperatableCompList(CInt(rowADM.Item(ADM.iCompetence))).Contains(CInt(dcCheckADM.Item(ADM.iCompetence))) Then
                        tempMSG = "%DataCheck_Msg_Err053%"
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 配送ヘッダーをチェックする
    ''' </summary>
    ''' <param name="tempMSG">エラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行う項目</param>
    ''' <param name="rowcount">チェックバイナリのリストの格納タイミングを計測する</param>
    ''' <param name="DBConnection"><列定義を同一化></param>
    Protected Sub checkHaiso(ByRef tempMSG As String,
                      ByVal dbList As List(Of Dictionary(Of String, String)),
                      ByVal row As Dictionary(Of String, String),
                      ByVal column As String,
                      ByVal rowcount As Integer,
                      ByRef DBConnection As clsDBConnection)
        ' With delivery enabled, an empty delivery code is an error only for ordered rows; a
        ' non-empty code must exist for the row's organisation.
        If dc_loginOGM.Item(OGM.iHaiso).Equals("1") Then '配送設定がONなら
            If row(MSD.sHaisoCode).Equals("") Then '配送先が入力されていなければ
                If row(MSD.lOrderStatus).Equals("1") Then
                    tempMSG = "%DataCheck_Msg_Err072%" '発注する場合入力できません
                End If
            Else
                Dim wheredc = New Dictionary(Of String, String)
                wheredc.Add(tblHaiso.sOrgaID, row.Item(MSD.sOrgaID))
                wheredc.Add(tblHaiso.sHaisoCode, row.Item(MSD.sHaisoCode))
                Dim dbHAISO = New clsDataTable(tblHaiso.tableName, DBConnection)
                If dbHAISO.DBSelectCount(dbHAISO.createWhere(wheredc), True) < 1 Then
                    tempMSG = "%DataCheck_Msg_Err054%"
                End If
            End If
        Else
            ' With delivery disabled, the value is cleared in dbList instead of being checked.
            dbList(rowcount)(column) = "" '配送設定がOFFなら値を格納しない
        End If
    End Sub
    ''' <summary>
    ''' IPメッセージ:配送情報の文字列をチェック
    ''' </summary>
    ''' <param name="tempMSG">エラーメッセージ</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行うフィールド名</param>
    Protected Sub checkHaisoValues(ByRef tempMSG As String,
                              ByVal row As Dictionary(Of String, String),
                              ByVal column As String)
        Dim listMAXNUMInput As New List(Of String)
        ' HaisoInputMax is a "|"-separated list whose positions are given by
        ' clsCommon.iHaisoMaxInput; the limit starts at 100 and is replaced by the entry for the
        ' column.
        listMAXNUMInput.AddRange(clsSettingXML._dcXMLValue(ConfigKeys.HaisoInputMax).Split("|"))
        Dim LenLimit As Integer = 100
        Select Case column
            Case MSD.sHaisoName
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoName))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoName)))
                End If
            Case MSD.sHaisoSendName
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoSendName))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoSendName)))
                End If
            Case MSD.sHaisoYubin
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoYubin))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoYubin)))
                End If
            Case MSD.sHaisoAdd1
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoAdd1))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoAdd1)))
                End If
            Case MSD.sHaisoAdd2
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoAdd2))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoAdd2)))
                End If
            Case MSD.sHaisoAdd3
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoAdd3))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoAdd3)))
                End If
            Case MSD.sHaisoContact
                If Not IsNothing(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoContact))) Then
                    LenLimit = CInt(listMAXNUMInput.Item(CInt(clsCommon.iHaisoMaxInput.iHaisoContact)))
                End If
        End Select
        ' For example, if the entry for this column is "40", a 41-character value fails through
        ' checkSize.
        tempMSG = checkSize(clsCommon.DBNull2String(row.Item(column)).Length, LenLimit)
    End Sub
    ''' <summary>
    ''' 請求ヘッダーをチェック
    ''' </summary>
    ''' <param name="tempMSG">エラーメッセージにあてるための文字列参照</param>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行うセル</param>
    ''' <param name="rowcount">行数　エラーメッセージに使用</param>
    ''' <param name="DBConnection">列情報を一定に保つ</param>
    ''' <remarks>
    ''' 請求そのものを行うわけではないのでこの引数名で間違いはないです。
    ''' </remarks>
    Protected Sub checkSeikyu(ByRef tempMSG As String,
                     ByVal dbList As List(Of Dictionary(Of String, String)),
                     ByVal row As Dictionary(Of String, String),
                     ByVal column As String,
                     ByVal rowcount As Integer,
                     ByRef DBConnection As clsDBConnection)
        ' Same rules as checkHaiso: with billing enabled, an empty code fails only for ordered
        ' rows and a non-empty code must exist; with billing off, the value is cleared.
        If dc_loginOGM.Item(OGM.iSeikyu).Equals("1") Then
            If row(MSD.sSeikyuCode).Equals("") Then
                If row(MSD.lOrderStatus).Equals("1") Then
                    tempMSG = "%DataCheck_Msg_Err073%" '発注する場合入力できません
                End If
            Else
                Dim wheredc = New Dictionary(Of String, String)
                wheredc.Add(tblSeikyu.sOrgaID, row.Item(MSD.sOrgaID))
                wheredc.Add(tblSeikyu.sSeikyuCode, row.Item(MSD.sSeikyuCode))
                Dim dbSeikyu = New clsDataTable(tblSeikyu.tableName, DBConnection)
                If dbSeikyu.DBSelectCount(dbSeikyu.createWhere(wheredc), True) < 1 Then
                    tempMSG = "%DataCheck_Msg_Err055%"
                End If
            End If
        Else
            dbList(rowcount)(column) = ""
        End If
    End Sub
    ''' <summary>
    ''' 忌み名を単純にチェックする
    ''' </summary>
    ''' <param name="tempMSG">エラーメッセージ</param>
    ''' <param name="row">チェックを行う行のデータ</param>
    ''' <param name="column">チェックを行うフィールド名</param>
    Protected Sub checkKigawari(ByRef tempMSG As String,
                             ByVal row As Dictionary(Of String, String),
                             ByVal column As String)
        ' A competence that cannot be parsed throws into the empty Catch, leaving tempMSG
        ' unchanged.
        Try
            If Not (Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.kanri) Or
                Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.seisaku) Or
                Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.dairiKanri)) Then
                ' Logins other than kanri, seisaku and dairiKanri may send only "0" or "".
                If Not row(column).Equals("0") And Not row(column).Equals("") Then
                    tempMSG = "%DataCheck_Msg_Err056%" '入力できません。
                End If
            Else
                ' Those three competences must send "0" or "1"; an empty value and any other value
                ' each give their own message.
                Select Case row(column)
                    Case "0"
                    Case "1"
                    Case ""
                        tempMSG = "%DataCheck_Msg_Err006%" '値がない
                    Case Else
                        tempMSG = "%DataCheck_Msg_Err007%"                                      '不正な値が入力されています。
                        tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err057%]" '列"&column&"にある必須入力項目です。
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' ルビ自動変換を行う
    ''' </summary>
    ''' <param name="dbList">受付の行データ(1面分)が行数分Row(1つ)の配列に格納してある</param>
    ''' <param name="row">処理を行うMSD行データ</param>
    ''' <param name="iPrintSide">
    ''' 対象の地区部分
    ''' </param>
    Protected Sub settingRubi(ByRef dbList As List(Of Dictionary(Of String, String)),
                           ByVal row As Dictionary(Of String, String),
                           ByVal iPrintSide As Integer,
                           ByVal rowCount As Integer)
        ''単一比率間隔
        Dim iModeOfRubi As Integer = Integer.Parse(dc_loginOGM.Item(OGM.iModeOfRubi))
        ''分割間隔サイズ
        Dim iSizeOfRubi As Integer = Integer.Parse(dc_loginOGM.Item(OGM.iSizeOfRubi))
        ' The ruby mode and the split size come from the organisation settings.
        Dim srubi As String = ""
        Dim ismono As Boolean = False
        Dim sColloSei As String
        Dim sColloMei As String
        ' The ruby columns to rewrite are chosen by side, while row itself is a one-sided view
        ' with unprefixed names.
        If iPrintSide = clsCommon.PrintSide.Omote Then
            sColloSei = "omote_sRubiSei"
            sColloMei = "omote_sRubiMei"
        Else
            sColloSei = "ura_sRubiSei"
            sColloMei = "ura_sRubiMei"
        End If
        ''単一かどうか
        If isFormatMonoRubi(row, srubi) Then ismono = True

        ''通常比率式の場合
        If iModeOfRubi = 1 Then
            ' In mode 1, ruby that is not in the comma form is cleared from both ruby columns in
            ' dbList; ruby in the comma form is left as it is.
            Select Case ismono
                Case True '単一比率は分割間隔は1より大きいので何もしない
                Case Else
                    dbList(rowCount)(sColloSei) = ""
                    'clearcolmnがBLANKの時は比率を分割と判断している。
                    dbList(rowCount)(sColloMei) = ""
            End Select
        Else
            ' In any other mode, the ruby is first unformatted and then formatted again with the
            ' organisation's mode and split size.
            clsCommon.unFormatRubi(ismono, dbList(rowCount)(sColloSei), dbList(rowCount)(sColloMei), row)
            clsCommon.formatRubiString(iModeOfRubi, dbList(rowCount)(sColloSei), dbList(rowCount)(sColloMei), row, iSizeOfRubi)
        End If
    End Sub
    ''' <summary>
    ''' ルビが単一であればtrue単一でなければfalseを返す
    ''' </summary>
    ''' <param name="msdRow">msd行データ行</param>
    ''' <param name="sMonoRubiCSV">結果となる文字列の参照変数</param>
    ''' <returns>処理の結果</returns>
    Shared Function isFormatMonoRubi(ByVal msdRow As Dictionary(Of String, String), ByRef sMonoRubiCSV As String) As Boolean
        ' Reads the unprefixed ruby columns of a one-sided view; missing columns count as empty.
        Dim isMono As Boolean = False
        Dim sTmpRubiSei As String = ""
        Dim sTmpRubiMei As String = ""
        Dim sDelimiter As String = ","
        If msdRow.ContainsKey("sRubiSei") Then
            sTmpRubiSei = msdRow.Item("sRubiSei")
        End If
        If msdRow.ContainsKey("sRubiMei") Then
            sTmpRubiMei = msdRow.Item("sRubiMei")
        End If
        ' The two parts are joined with no separator, so the last entry of the family-name ruby
        ' merges with the first of the given-name ruby.
        Dim sAllRubi As String = sTmpRubiSei & sTmpRubiMei
        Dim lstAllRubi As New List(Of String)
        Dim iTmpMonoLen As Integer

        iTmpMonoLen = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NumOfMonoRubi))
        If Not sAllRubi = "" Then
            ' Only ruby that contains a comma counts as the comma form; otherwise the method
            ' returns false and leaves sMonoRubiCSV as it was.
            If sAllRubi.Contains(sDelimiter) Then
                lstAllRubi.AddRange(sAllRubi.Split(sDelimiter))
                If iTmpMonoLen < lstAllRubi.Count Then
                    ' The entries are cut down to NumOfMonoRubi; for example, "a,b" and "c,d" give
                    ' a, bc and d, and with a setting of 2 the output is "a,bc".
                    lstAllRubi.RemoveRange(iTmpMonoLen, lstAllRubi.Count - iTmpMonoLen)
                End If

                sMonoRubiCSV = String.Join(sDelimiter, lstAllRubi.ToArray)
                isMono = True
            End If
        End If
        Return isMono
    End Function
    ''' <summary>
    ''' プライマリキー列の存在をチェックする
    ''' </summary>
    ''' <param name="tempColumnMSG">ヘッダーデータにエラーがあった場合に代入するメッセージ変数</param>
    ''' <param name="row">チェックを行うMSD行データ</param>
    Public Sub checkPrimaryColumn(ByRef tempColumnMSG As String,
                                  ByRef row As Dictionary(Of String, String))
        'プライマリキーのヘッダー〜
        Dim PrimaryColumns As String() =
        {
            MSD.sOrgaID,
            MSD.sSyainNo,
            MSD.sMeishiNo,
            MSD.lKigawari,
            MSD.lPrintSide,
            "omote_lPatternID",
            "ura_lPatternID",
            MSD.lOrderStatus
        }
        ' Reset for each missing column, so one pass by a production-pattern alternative does not
        ' carry over to the next column.
        Dim bPassCondition As Boolean
        For Each column_name As String In PrimaryColumns
            If Not row.Keys.Contains(column_name) Then
                bPassCondition = False
                ''パターンIDを持っていれば無視
                If column_name = "omote_lPatternID" Then
                    ' A missing pattern ID column is accepted when the matching production pattern
                    ' ID column is present, because checkSeisakuPatternID supplies the pattern ID
                    ' later.
                    If row.Keys.Contains("omote_lSeisakuPatternID") Then

                        bPassCondition = True
                    End If
                End If
                ''パターンIDを持っていれば無視
                If column_name = "ura_lPatternID" Then
                    If row.Keys.Contains("ura_lSeisakuPatternID") Then

                        bPassCondition = True
                    End If
                End If

                If Not bPassCondition Then
                    ' Each missing column adds a header error block with its physical and logical
                    ' names.
                    tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_Header%" & vbNewLine
                    tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_Msg_Err117%" & vbNewLine
                    tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & column_name & vbNewLine
                    tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(MSD.tableName, column_name) & vbNewLine
                End If
            End If 'データが存在しない場合
        Next
    End Sub
    ''' <summary>
    ''' Used as a statement; the result comes through tempMSG, and an empty value passes.
    ''' </summary>
    Private Function checkImage(ByRef tempMSG As String,
                              ByVal row As Dictionary(Of String, String),
                              ByVal column As String)
        If Not row(column) = "" Then
            Dim listImage As New List(Of String)
            Dim isImage As Boolean = False
            listImage.AddRange(clsSettingXML._dcXMLValue(ConfigKeys.IMAGE_EXTENSION).Split("|"))
            For Each image As String In listImage
                ' The value passes if it contains any of the configured extensions anywhere in the
                ' text, not only at the end.
                If row(column).Contains(image) Then
                    isImage = True
                    Exit For
                End If
            Next
            If Not isImage Then
                tempMSG = "拡張子が見つからないか指定できない拡張子が入力されています。"
                ' The message lists the allowed extensions with "|" replaced by commas.
                tempMSG &= "入力可能な拡張子[" & clsSettingXML._dcXMLValue(ConfigKeys.IMAGE_EXTENSION).Replace("|", ",") & "]"
            End If
        End If
    End Function
End Class
