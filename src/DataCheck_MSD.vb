''' <summary>
''' Builds SQL condition and ORDER BY text for MSD list pages, and validates imported MSD rows
''' before they are registered or deleted. createPageWhereMSD wraps createPageWhere: it unions the
''' rows that pass the page filters with lPrintSide=1 rows joined to them on the card key.
''' createPageWhere itself merges equality filters, LIKE groups from set_msdWhere and
''' create_msdWhere, approver and managed-ID terms, and admWhere. registerDataChecklist walks a copy
''' of each row and hands every column to a check method; these write into a ByRef message and
''' sometimes correct dbList in place. deleteDataCheck drops the failing rows from dbList. All of
''' this reads the inherited dc_loginADM, dc_loginOGM and browserData, which must be filled before
''' any of it is called.
''' </summary>
Public Class DataCheck_MSD
    Inherits DataCheck_base


    ''' <summary>
    ''' Does no setup of its own; all login, browser and setting state comes from DataCheck_base.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' MSD各対象者用WHERE句作成
    ''' </summary>
    ''' <param name="dbList">前段で作成された初期処理自分の印刷面WHERE句作成</param>
    ''' <returns></returns>
    Public Overrides Function createPageWhereMSD(ByVal dbList As clsDataTable) As String
        ' The page condition is used twice: once as the first union branch and again inside the
        ' OMOTE subquery. Any condition it carries, including the default lPrintSide 0, therefore
        ' applies to both branches.
        Dim wherepageSql As String = createPageWhere(dbList)
        Dim whereSql As New System.Text.StringBuilder

        whereSql.Append(wherepageSql)
        ' The returned text begins with a bare condition and then continues with "union ALL
        ' select". It only forms a valid query once it is placed after a WHERE keyword whose
        ' select list matches URA.*.
        whereSql.Append(" union ALL ")

        ' The cross-organisation branch needs both MakeSideADDMente = "ON" and a login sOrgaID of
        ' "0". Because the two tests are joined with And, both are always evaluated.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM("sOrgaID") = "0" Then
            ' An empty SearchOrgaID leaves the URA subquery unfiltered by organisation, so every
            ' lPrintSide=1 row is a candidate, limited only by the join below.
            If browserData("SearchOrgaID").Length = 0 Then
                '企業ID未指定
                whereSql.Append(" select URA.* from ( SELECT * FROM MSD WHERE lPrintSide=1")
            Else
                ' Single quotes are doubled so that the search text stays inside the N'...'
                ' literal. The % on both sides makes it a contains match: "AB" matches "XABY".
                whereSql.Append(" select URA.* from ( SELECT * FROM MSD WHERE sOrgaID like N'%" & browserData("SearchOrgaID").Replace("'", "''") & "%' AND lPrintSide=1")
            End If
        Else
            ' Every other login sees only lPrintSide=1 rows of its own organisation, taken from
            ' the dc_loginADM value.
            whereSql.Append(" select URA.* from ( SELECT * FROM MSD WHERE sOrgaID = '" & dc_loginADM(ADM.sOrgaID) & "' AND lPrintSide=1")
        End If

        ' OMOTE holds lPrintSide=0 rows that pass the same page condition. ADM sits in its FROM
        ' list because that condition and admWhere refer to ADM columns.
        whereSql.Append(")URA inner join ( SELECT MSD.* FROM MSD,ADM where MSD.lPrintSide = 0 AND ")
        whereSql.Append(wherepageSql)
        ' A back row is returned only when a front row with the same sOrgaID, sSyainNo, sMeishiNo
        ' and lKigawari passed the filters. For example, the URA row (O1, S1, 2, 0) appears only
        ' if OMOTE contains (O1, S1, 2, 0).
        whereSql.Append(" )OMOTE ON URA.sOrgaID= OMOTE.sORGAID and URA.sSyainNo=OMOTE.sSyainNO and URA.sMeishino = OMOTE.sMeishiNo and URA.lKigawari = OMOTE.lKigawari")
        Return whereSql.ToString
    End Function

    ''' <summary>
    ''' MSD各対象者用WHERE句作成
    ''' </summary>
    ''' <param name="dbList">前段で作成された初期処理自分の印刷面WHERE句作成</param>
    ''' <returns></returns>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        ' A clsMSDTable is set over the caller's connection and table data, so that the
        ' createWhere and GetColumnSQL calls below run against the same data as dbList.
        Dim dbMSD As New clsMSDTable("", dbList.dbconnect)
        dbMSD.TableValue = dbList.TableValue
        Dim whereSql As String = ""
        ' dcWhere collects exact-match column values. dcMsdWhere collects, for each column, a list
        ' of LIKE patterns that are later ORed inside that column and ANDed across columns.
        Dim dcWhere As New Dictionary(Of String, String)
        Dim dcMsdWhere As New Dictionary(Of String, List(Of String))
        ' The approver number and the managed-ID search are kept out of dcWhere because each one
        ' gets its own hand-built SQL term further down.
        Dim strSearchPartOfShoninSyainNo As String = String.Empty
        Dim strSearchPartOfKanriID As String = String.Empty

        ' Without login data no condition can be built, so an empty string is returned after the
        ' error is logged.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Return whereSql
        End If

        ' When browserData is Nothing, only the defaults below apply: front side only, the
        ' organisation term and admWhere.
        If Not IsNothing(browserData) Then
            ' One cipher instance is initialised for the whole loop and passed to set_msdWhere,
            ' which uses it to encrypt the search values of some columns.
            Dim dckey As New clsCipher_Decording
            dckey.ini()

            For Each key As String In browserData.Keys
                ' Each selMSDn key is paired with its own txtMSDn value, read directly, so the
                ' order of keys in browserData does not matter. Example: selMSD1 = sNameSei and
                ' txtMSD1 = "Tan" add "Tan" under sNameSei. The txtMSDn keys themselves are
                ' skipped.
                Select Case key

                    Case "txtMSD1"
                        '以降のkeyで共通的にひとまとめにSQL化します
                    Case "selMSD1"
                        Me.set_msdWhere(dcMsdWhere, Me(key), Me("txtMSD1"), dckey)
                    Case "txtMSD2"
                        Continue For
                    Case "selMSD2"
                        Me.set_msdWhere(dcMsdWhere, Me(key), Me("txtMSD2"), dckey)
                    Case "txtMSD3"
                        Continue For
                    Case "selMSD3"
                        Me.set_msdWhere(dcMsdWhere, Me(key), Me("txtMSD3"), dckey)
                    Case "txtMSD4"
                        Continue For
                    Case "selMSD4"
                        Me.set_msdWhere(dcMsdWhere, Me(key), Me("txtMSD4"), dckey)
                    Case "txtMSD5"
                        Continue For
                    Case "selMSD5"
                        Me.set_msdWhere(dcMsdWhere, Me(key), Me("txtMSD5"), dckey)
                    ' Only remembered here; the approver term built later depends on competence
                    ' and settings.
                    Case MSD.sShoninSyainNo
                        strSearchPartOfShoninSyainNo = Me(key)
                    Case ADM.sKanriID
                        strSearchPartOfKanriID = Me(key)
                    Case Else
                        ' These two keys carry page state, not column values, so they never become
                        ' filters.
                        If key.Equals("Search") Or key.Equals("rdoOrderStatus") Then
                            '検索ボタン・押下元取得、注文ステータスは無視
                            Continue For
                        End If
                        ' Any other non-empty key is treated as a column name for an equality
                        ' condition. Empty values are dropped, so a cleared form field adds no
                        ' filter.
                        If Not Me(key).Equals("") Then
                            '直接比較値
                            dcWhere.Add(key, Me(key))
                        End If
                End Select
            Next

        End If

        '印刷面の条件は排他条件なので、特別に予約語として扱う。
        '予約語：NULL,0,1
        '種別：WHERE
        If dcWhere.ContainsKey(MSD.lPrintSide) = False Then
            ' With no print side in the request, only front rows (0) are matched.
            dcWhere.Add(MSD.lPrintSide, "0")
        Else
            ' A value of -1 is blanked rather than removed. The key stays present, and
            ' strPrintSide later becomes empty, which leaves the print-side term out of the
            ' reference branch.
            If dcWhere(MSD.lPrintSide) = "-1" Then
                dcWhere(MSD.lPrintSide) = ""
            End If
        End If

        Try
            ' When lKigawari was not sent, the indexer throws KeyNotFoundException. The empty
            ' Catch absorbs it, so a missing key and a value of -1 both end with no kigawari
            ' filter.
            If dcWhere(MSD.lKigawari) = "-1" Then
                dcWhere.Remove(MSD.lKigawari)
            End If
        Catch ex As Exception

        End Try

        ' In organisation-maintenance mode the browser sOrgaID is not used as an equality; the
        ' organisation term is added later from SearchOrgaID instead.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            dcWhere.Remove("sOrgaID")
        End If


        ' Despite the String-style prefix this is a flag. It is set only with multi-approval on, a
        ' blank lOrderStatus (all statuses) and a non-empty lApproval. In that case the plain
        ' lApproval equality is removed and a combined status/approval term is added near the end.
        Dim strOrderStatus As Boolean = False
        If dc_loginOGM.Item(OGM.lMultiApproval).Equals("1") Then
            If browserData.ContainsKey(MSD.lOrderStatus) Then
                ' For a blank status with an approval level, or for status "0" (draft), the
                ' lApproval equality is removed so that the level does not also filter the draft
                ' rows.
                If Me.Item(MSD.lOrderStatus) = "" Then
                    If browserData.ContainsKey(MSD.lApproval) Then
                        If Not Me.Item(MSD.lApproval) = "" Then
                            '注文ステータス=全てかつ決裁レベルが指定されている場合
                            strOrderStatus = True
                            If dcWhere.ContainsKey(MSD.lApproval) Then dcWhere.Remove(MSD.lApproval)
                        End If
                    End If
                ElseIf Me.Item(MSD.lOrderStatus) = "0" Then
                    '注文ステータスが下書きの場合
                    If dcWhere.ContainsKey(MSD.lApproval) Then dcWhere.Remove(MSD.lApproval)
                End If
            End If
        End If


        Dim strMSDWhere As String = ""

        ' First fragment: the exact-match conditions gathered above, including lPrintSide.
        whereSql = dbMSD.createWhere(dcWhere, True, True, True, False)

        ' The LIKE groups are joined to the equality fragment with AND, and only when both sides
        ' have text.
        strMSDWhere = Me.create_msdWhere(dcMsdWhere, dbMSD)
        If 0 < strMSDWhere.Length Then
            If 0 < whereSql.Length Then
                whereSql &= " AND "
            End If
            whereSql &= strMSDWhere
        End If

        ' The approver filter is skipped for reference users. It is also skipped for competence
        ' "2" when Solnero_ExclusionKanriID is "1". Integer.Parse throws if the login competence
        ' is not numeric.
        If Not strSearchPartOfShoninSyainNo = "" Then
            clsLog.Debug("dc_loginADM(ADM.iCompetence)=" & dc_loginADM(ADM.iCompetence), Nothing)
            ' A dairiShinsei login gets no approver condition at all. For other competences,
            ' Integer.Parse runs before any setting is read.
            If Not Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(CInt(clsCommon.iCompetence.dairiShinsei)) Then
                Dim BoolShoninSyainADD As Boolean = True
                If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") And
                   dc_loginADM(ADM.iCompetence).Equals("2") Then
                    BoolShoninSyainADD = False
                End If

                clsLog.Debug("bShoninSyainADD=" & BoolShoninSyainADD, Nothing)
                If BoolShoninSyainADD = True Then
                    If 0 < whereSql.Length Then
                        whereSql &= " AND "
                    End If
                    ' With selectable approvers and SelectShonin_CheckOrSearch = "1", rows that
                    ' have no approver yet also match. Searching A001 returns rows whose
                    ' sShoninSyainNo is A001 or ''.
                    If dc_loginOGM(OGM.iSelectShonin) = "1" And clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_CheckOrSearch).Equals("1") = True Then
                        whereSql &= "(" & "MSD." & MSD.sShoninSyainNo & " = " & dbMSD.GetColumnSQL(MSD.sShoninSyainNo, strSearchPartOfShoninSyainNo, False, True) & " or " & "MSD." & MSD.sShoninSyainNo & " = ''" & ")"
                    Else
                        '特例申請（管理画面からの申請）
                        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") = True And dc_loginADM(ADM.iCompetence).Equals("2") = True Then
                            ' The same "or empty approver" widening applies when
                            ' BELNEZA_TokureiShinsei is "1" and the login competence is "2".
                            whereSql &= "(" & "MSD." & MSD.sShoninSyainNo & " = " & dbMSD.GetColumnSQL(MSD.sShoninSyainNo, strSearchPartOfShoninSyainNo, False, True) & " or " & "MSD." & MSD.sShoninSyainNo & " ='')"
                        Else
                            ' In every other case the approver number must match exactly;
                            ' GetColumnSQL renders the value as a literal.
                            whereSql &= "MSD." & MSD.sShoninSyainNo & " = " & dbMSD.GetColumnSQL(MSD.sShoninSyainNo, strSearchPartOfShoninSyainNo, False, True)
                        End If
                    End If
                End If
            End If
        End If

        If Not strSearchPartOfKanriID = "" Then
            If whereSql.Length > 0 Then
                whereSql &= " AND "
            End If
            ' The managed-ID search is a contains match on ADM.sHiKanriID, with quotes doubled.
            ' The request key is ADM.sKanriID, but the column searched is sHiKanriID.
            whereSql &= "ADM." & ADM.sHiKanriID & " like N'%" & strSearchPartOfKanriID.Replace("'", "''") & "%'"
        End If

        '014604 A-1-5 承認者は自分の申請案件のみ閲覧できる
        If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") Then
            ' This branch needs ApprovalOnlyOwnShinsei = "ON", the organisation flag, competence
            ' "1" and an lOrderStatus key in the request. Without that key nothing is added.
            If browserData.ContainsKey("lOrderStatus") Then
                If dc_loginOGM.Item(OGM.iApprovalOnlyOwnShinsei).Equals("1") Then
                    If dc_loginADM.Item(ADM.iCompetence).Equals("1") Then
                        Select Case Me.Item("lOrderStatus")
                            Case "1"
                                If whereSql.Length > 0 Then
                                    whereSql &= " AND "
                                End If
                                ' With status "1", only rows that the login user applied for
                                ' remain.
                                whereSql &= MSD.sShinseiSyainNo & "='" & dc_loginADM.Item(ADM.sSyainNo) & "'"
                            Case "0"
                                '下書きは条件を追加しない
                            Case ""
                                If whereSql.Length > 0 Then
                                    whereSql &= " AND "
                                End If
                                ' Because AND binds tighter than OR, this reads as (status 1 and
                                ' applied by me) or status 0. The outer parentheses stop the OR
                                ' from swallowing the terms joined before it.
                                whereSql &= "(MSD.lOrderStatus = 1 and MSD.sShinseiSyainNo='" & dc_loginADM.Item(ADM.sSyainNo) & "' or MSD.lOrderStatus=0)"
                        End Select

                    End If
                End If
            End If
        End If

        '注文ステータス=全ての場合の決裁レベル条件
        If strOrderStatus Then
            If whereSql.Length > 0 Then
                whereSql &= " AND "
            End If
            ' Same shape as the own-application term: applied rows must have the chosen level,
            ' while drafts pass regardless. The level text has its quotes doubled.
            whereSql &= "(MSD.lOrderStatus = 1 and MSD.lApproval='" & Me.Item(MSD.lApproval).Replace("'", "''") & "' or MSD.lOrderStatus=0)"
        End If

        ' The print side is saved before dcWhere is cleared, because the reference branch at the
        ' end needs it.
        Dim strPrintSide As String = String.Empty
        If dcWhere.ContainsKey(MSD.lPrintSide) Then
            strPrintSide = dcWhere(MSD.lPrintSide)
        End If
        ' dcWhere is reused for the second fragment, which holds the organisation and the kigawari
        ' limit.
        dcWhere.Clear()

        ' Maintenance mode filters by the SearchOrgaID the user typed; otherwise the login
        ' organisation is always enforced.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            dcWhere.Add(MSD.sOrgaID, Me("SearchOrgaID"))
        Else
            dcWhere.Add(MSD.sOrgaID, dc_loginADM(MSD.sOrgaID))
        End If

        '以降は数値型
        '（共通）
        '企業ID自分
        If Not whereSql.Equals("") Then
            ' The joining AND is added before the second fragment exists. That fragment always
            ' holds at least the sOrgaID entry.
            whereSql &= " AND "
        End If


        '権限による着せ替えの条件
        Try
            ' ippan, kanri and shonin see only kigawari 0 rows. If the competence cannot be
            ' parsed, the error is logged and no kigawari condition is added.
            Dim iCompet As Integer = Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
            Select Case iCompet
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.kanri, clsCommon.iCompetence.shonin
                    dcWhere.Add(MSD.lKigawari, "0")
            End Select
        Catch ex As Exception
            clsLog.Err(ex.Message, Nothing)
        End Try

        Dim BoolTemp As Boolean = False
        ' BoolTemp is true under the same maintenance condition that put SearchOrgaID into
        ' dcWhere, and it is passed as createWhere's first flag for this fragment only.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
            BoolTemp = True
        End If
        whereSql &= dbMSD.createWhere(dcWhere, BoolTemp, True, True, False)

        ' admWhere supplies the MSD–ADM join and the competence limits.
        Dim strAdmWhere As String = Me.admWhere(dbMSD)
        ' Not (A And B) adds " AND " unless both sides are empty. admWhere always returns at least
        ' its bracketed join, so the connector is in practice always added.
        If Not (whereSql.Equals("") And strAdmWhere.Equals("")) Then
            whereSql &= " AND "
        End If
        whereSql &= strAdmWhere

        ' The OR is appended without brackets around everything before it. Since AND binds
        ' tighter, the result means (all earlier conditions) OR (this login organisation's
        ' reference row).
        If Me.Item("WhereMode").Equals("selectRefarence") Then
            'selectByRefでの操作に限り、referenceレコードも抽出可能とする。
            'selectRefer.aspx 以外での初期処理では、WhereModeを処理してこないため、判定を行わない。
            whereSql &= " OR ( MSD." & MSD.sOrgaID & " = ADM." & ADM.sOrgaID & " AND MSD." & MSD.sSyainNo & " = ADM." & ADM.sSyainNo & " AND MSD." & MSD.sOrgaID & " = '" & dc_loginADM.Item(ADM.sOrgaID) & "' AND MSD." & MSD.sSyainNo & " like 'reference' "

            ' When strPrintSide is empty, because of a -1 request or no key, reference rows of
            ' both sides are included.
            If Not strPrintSide.Equals("") Then
                whereSql &= " AND MSD." & MSD.lPrintSide & " = '" & strPrintSide.Replace("'", "''") & "'"
            End If
            whereSql &= ")"
        End If

        ' The finished text is logged at debug level, which makes the assembled SQL visible while
        ' the page is being traced.
        clsLog.Debug("createPageWhere = " & whereSql, Nothing)
        Return whereSql
    End Function

    ''' <summary>
    ''' 削除時のデータチェック。
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <param name="ErrMSG"></param>
    ''' <param name="ErrCsv"></param>
    ''' <param name="DBConnection"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean

        ' Stays True unless a row fails or an exception is caught.
        Dim boolResult As Boolean = True
        Dim importLog As clsImportLog = clsImportLog.GetInstance()
        importLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始", Nothing)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            ' An empty list is rejected at once, and ErrCsv is left untouched.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                Return False
            End If

            'チェック用のバッファを用意
            Dim strTempMSG As String = ""
            Dim strErrMSG As String = ""
            Dim countRow As Integer = 0
            ' The loop reads copies of the rows. dbList itself is trimmed only after the loop,
            ' using the recorded indexes.
            Dim dbkeepList As New List(Of Dictionary(Of String, String))
            For Each row As Dictionary(Of String, String) In dbList
                dbkeepList.Add(New Dictionary(Of String, String)(row))
            Next

            'エラーとなった行を保持する
            Dim listDeleteCsv As New List(Of Dictionary(Of String, String))
            Dim listRemoveRow As New List(Of Integer)

            ' countRow is 1-based, which matches the row numbers in messages; countRow - 1 is the
            ' list index.
            For Each row As Dictionary(Of String, String) In dbkeepList
                countRow += 1
                strErrMSG = ""
                For Each key As String In row.Keys
                    strTempMSG = ""
                    '特殊文字対応
                    If clsCommon.isInStr_Semicolon(row(key).ToString) Then
                        strTempMSG &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If
                    Select Case key
                        Case MSD.lOrderStatus
                            ' A row may be deleted only when its lOrderStatus is exactly "0". An
                            ' empty status or "1" both fail.
                            If row.Item(key).Equals("0") = False Then
                                strTempMSG &= clsCommon.gTab(1) & "%DataCheck_Msg_Err074%" & vbCrLf
                            End If
                        Case MSD.sOrgaID
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                                'MSD一括更新機能の時は企業IDのチェックを行わない
                            Else
                                ' The comparison ignores case: "abc" in the row matches a login
                                ' sOrgaID of "ABC".
                                If row.Item(key).ToLower.Equals(dc_loginADM.Item(key).ToLower) = False Then
                                    strTempMSG &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                                End If
                            End If
                    End Select

                    If strTempMSG.Equals("") = False Then
                        ' A column heading is written only when that column produced a message, so
                        ' clean columns leave no trace.
                        strErrMSG &= vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & key & vbCrLf
                        strErrMSG &= strTempMSG
                    End If
                Next

                If 0 < strErrMSG.Length Then
                    ' ErrMSG is appended to. Any text the caller passed in also makes the check
                    ' below fail.
                    ErrMSG &= countRow.ToString & "%DataCheck_str_RowNum%" & strErrMSG
                    listDeleteCsv.Add(New Dictionary(Of String, String)(row))
                    listRemoveRow.Add(countRow - 1)
                End If

            Next

            If 0 < ErrMSG.Length Then
                boolResult = False

                '後ろの行から削除する必要あり
                listRemoveRow.Sort()
                listRemoveRow.Reverse()
                For Each row As Integer In listRemoveRow
                    dbList.RemoveAt(row)
                Next

                ' ErrCsv is built from copies of the failing rows, so it keeps their values after
                ' they leave dbList.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(listDeleteCsv, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Return boolResult
            End If
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' On an exception, everything gathered so far in ErrMSG is replaced by the exception
            ' text.
            ErrMSG = ex.Message
            boolResult = False
        End Try

        Return boolResult
    End Function

    ''' <summary>
    ''' 登録時にデフォルト値として設定したい値がある場合、ここに追加する。
    ''' </summary>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    Public Overrides Function setDefaultValue(ByVal columnName As String) As String

        ' Only lOrderStatus and lKigawari have defaults, both "0". An empty string means no
        ' default for that column.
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
    ''' 呼び出し元で作成されたCSVのカラム上の一次データをチェックする処理群を呼び出す。
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <param name="ErrMSG"></param>
    ''' <returns></returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Dim boolResult As Boolean = True
        Dim importLog As clsImportLog = clsImportLog.GetInstance()


        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Dim BoolLimit As Boolean
        Dim dbtDataTable As DataTable

        '1行目項目、2行目論理名の場合に一時的にclsMSDTableに変換
        Dim dbMSD As New clsDataTable(MSD.tableName, DBConnection)
        ' When GenkoCSV1Row is "ON", the rows are rebuilt through clsMSDTable and dbList is
        ' reassigned. Because dbList is ByRef, the caller receives the converted list.
        If clsSettingXML._dcXMLValue(ConfigKeys.GenkoCSV1Row).Equals("ON") Then
            dbMSD = clsAboutCSV.row1ImportCSV2clsMSD(dbList, dbMSD.dbconnect)
            dbtDataTable = dbMSD.TableValue
            dbList = clsAboutCSV.clsDataTable2listDictionary(dbMSD, True)
        Else
            For intLoop As Integer = 0 To dbList.Count - 1
                Dim rowCount As Dictionary(Of String, String) = dbList(intLoop)
                ' A row that gives a lSeisakuPatternID without a lPatternID gets the marker -9999.
                ' checkSeisakuPatternID later replaces it with the resolved pattern ID.
                If Not rowCount.Keys.Contains(MSD.lPatternID) And rowCount.Keys.Contains("lSeisakuPatternID") Then
                    dbList(intLoop).Add(MSD.lPatternID, "-9999")
                End If
                ' A missing lKigawari becomes "0", the same default setDefaultValue gives.
                If Not rowCount.Keys.Contains(MSD.lKigawari) Then
                    dbList(intLoop).Add(MSD.lKigawari, "0")
                End If
            Next
            ' dbtDataTable holds every imported row. checkPrintSide and checkPAPR_MODE search it
            ' for the sibling rows of the same card.
            dbtDataTable = clsCommon.listDictionary2clsDataTable(dbList, dbMSD, True).TableValue
        End If

        Try
            'チェック用のバッファを用意
            Dim tempMSG As String = ""

            Dim strColumnMSG As String = ""
            Dim countRow As Integer = 0
            Dim countdbRow As Integer = 0
            Dim dcCheckADM As New Dictionary(Of String, String)

            ' Checks read these copies while corrections are written to dbList(countRow), so a
            ' correction made by one column is not seen by later columns of the same row.
            Dim dbkeepList As New List(Of Dictionary(Of String, String))

            For Each row As Dictionary(Of String, String) In dbList
                dbkeepList.Add(New Dictionary(Of String, String)(row))
            Next

            ' Integer.Parse throws when MaxNumOfMeishi is not numeric. The outer Catch then turns
            ' this into an ErrMSG of the exception text.
            Dim intMaxMeishiNum As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MaxNumOfMeishi))
            ' The list of KGM.lHakoNum values for the organisation is fetched once here and shared
            ' by every row's checkOrderStatus and checkMoskmNum calls.
            Dim listHakoNum As List(Of String) = Me.getHakoNumList(dc_loginOGM(OGM.sOrgaID), DBConnection)

            'メモ項目チェック用
            Dim dbMakeInputForm As New clsDataTable(MakeInputForm.tableName, DBConnection)
            Dim dcCheckMkif As New Dictionary(Of String, String)
            dcCheckMkif.Add(MakeInputForm.sOrgaID, dc_loginOGM(OGM.sOrgaID))
            ' The input-form settings of the organisation are loaded once. dataCheckFGF then
            ' filters them in memory for each column.
            dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(dcCheckMkif, False, True, True, False), "", "", Nothing, 0, True)

            Dim dbPTMEnableGenkoColumn As clsDataTable = Nothing
            strColumnMSG = ""
            Dim isEnableGenkoColumn As Boolean = False
            ' isEnableGenkoColumn becomes true only when the setting is "ON" and the organisation
            ' has at least one PTM_EnableGenkoColumn row.
            If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
                '原稿設定有のチェック
                Dim dcWhere As New Dictionary(Of String, String)
                dcWhere.Add(tblPTMEnableGenkoColumn.sOrgaID, dc_loginOGM(OGM.sOrgaID))
                dbPTMEnableGenkoColumn = New clsDataTable(tblPTMEnableGenkoColumn.tablename, DBConnection)

                dbPTMEnableGenkoColumn.DBSelect(dbPTMEnableGenkoColumn.createWhere(dcWhere, False, True, True, False), "", "", Nothing, 0, True)

                If dbPTMEnableGenkoColumn.TableValue.Rows.Count > 0 Then
                    isEnableGenkoColumn = True
                End If
            End If

            '項目名チェック
            If dbList.Count > 0 Then
                ' Only the keys of the first row are checked for the required headers.
                checkPrimaryColumn(strColumnMSG, dbList(0))
            End If

            ' A header error stops all row checks; only the header message is returned.
            If strColumnMSG.Length > 0 Then
                ErrMSG &= strColumnMSG
            Else
                For Each row As Dictionary(Of String, String) In dbkeepList

                    ' The empty approver is added to the stored row, not to the copy being
                    ' checked. The copy has no such key, so checkShinseiSyainNo does not run for
                    ' that row.
                    If row.Keys.Contains(MSD.sShoninSyainNo) = False Then
                        dbList(countRow).Add(MSD.sShoninSyainNo, "")
                    End If

                    strColumnMSG = ""
                    dcCheckADM.Clear()

                    'ADM問合せ
                    Dim dbADM As New clsDataTable(ADM.tableName, DBConnection)
                    Dim dcADMselect As New Dictionary(Of String, String)
                    dcADMselect.Add(ADM.sOrgaID, row(MSD.sOrgaID))
                    dcADMselect.Add(ADM.sSyainNo, row(MSD.sSyainNo))
                    Dim selectADMWhere As String = dbADM.createWhere(dcADMselect, False, True, True, False)

                    Dim dcCheckADM_temp As New Dictionary(Of String, String)

                    ' dcCheckADM_temp is a new dictionary for each row. It stays empty when the
                    ' employee is not yet in ADM, and boolCheckADM tells the check methods which
                    ' case applies.
                    Dim boolCheckADM As Boolean = dbADM.DBSelectCount(selectADMWhere, False) > 0
                    If boolCheckADM Then
                        dbADM.DBSelect(selectADMWhere, "", "", Nothing, 0, False)
                        dcCheckADM_temp = dbADM.getRow2dc(Nothing)
                    End If

                    ' When no print side is given, "0" is used, and only for the logical-name
                    ' lookup in messages.
                    Dim rowPrintSide As String = CStr(IIf(row.Keys.Contains(MSD.lPrintSide), row(MSD.lPrintSide), "0"))

                    'パターンチェック
                    Dim listChk As New List(Of String)
                    ' The pattern-file check runs only when no lSeisakuPatternID column exists and
                    ' lPatternID is present and not -9999.
                    If Not row.Keys.Contains("lSeisakuPatternID") Then
                        If row.Keys.Contains(MSD.lPatternID) Then
                            'パターンファイル存在チェック
                            If row(MSD.lPatternID) <> "-9999" Then
                                ' The pattern folder is the base directory plus
                                ' cgi\patternstd\<row sOrgaID>\.
                                Dim strPatternFilePath As String = CStr(clsWebCommon.getBaseDirectory() & "cgi\" & "patternstd\" & row(MSD.sOrgaID) & "\")
                                clsLog.Debug("パターンパス：" & strPatternFilePath, Nothing)
                                ' The message goes straight into ErrMSG, and Exit For leaves the
                                ' row loop. No later row is checked, countRow is not advanced, and
                                ' the non-empty ErrMSG makes the result False.
                                If row.Item(MSD.sOrgaID).ToUpper.Equals(dc_loginADM.Item(ADM.sOrgaID).ToUpper) = False Then
                                    strColumnMSG &= vbCrLf
                                    strColumnMSG &= "%DataCheck_Msg_Err005%: " & dc_loginADM.Item(ADM.sOrgaID)
                                    strColumnMSG &= vbCrLf & "CSVで指定されている企業ID: " & row.Item(MSD.sOrgaID)
                                    ErrMSG &= strColumnMSG
                                    Exit For
                                End If
                                Dim strPatternFileName As String = clsCommon.getLOF(strPatternFilePath, row)
                                clsLog.Debug("パターンファイルチェック：" & strPatternFileName, Nothing)
                                ' An empty name from getLOF means no pattern file matched the row.
                                ' This also stops the whole row loop.
                                If strPatternFileName.Length = 0 Then
                                    strColumnMSG &= vbCrLf
                                    strColumnMSG &= "%DataCheck_Msg_Err130%"
                                    strColumnMSG &= vbCrLf & "刷り面:" & row.Item(MSD.lPrintSide) & " パターンID:" & row.Item(MSD.lPatternID)
                                    ErrMSG &= strColumnMSG
                                    Exit For
                                End If
                                ' listChk holds the item names in the .lof file. Those columns are
                                ' validated against the input-form settings further down.
                                listChk = clsLofCommon.getLofItemList(strPatternFilePath & strPatternFileName & ".lof")
                            End If
                        End If
                    End If

                    ' BoolLimit keeps the "|" warning to one line per row, however many columns
                    ' contain it.
                    BoolLimit = False
                    For Each key As String In row.Keys

                        ' The common check runs first. A column check that finds nothing leaves
                        ' its message in place, while one that finds an error overwrites it.
                        tempMSG = Me.checkDataCommon(row(key), key, dbMSD)

                        ' The test is a case-insensitive substring match on the key, so any column
                        ' whose name contains gaiji or squotation is exempt.
                        If key.ToLower.Contains("gaiji") Or
                            key.ToLower.Contains("squotation") Then
                            '外字系は縦棒がはいるためチェック除外
                        Else
                            If row(key).Contains("|") = True Then
                                If BoolLimit = False Then
                                    strColumnMSG &= "%Common_Msg_alert013%" & vbCrLf
                                    BoolLimit = True
                                End If
                            End If
                        End If

                        Select Case key
                            Case MSD.sOrgaID
                                '企業ID
                                checkOrgaID(tempMSG, dbList, row, key, countRow)

                            Case MSD.sSyainNo
                                '社員ID
                                checkSyainNo(tempMSG, row, key, boolCheckADM, dcCheckADM_temp)

                            Case MSD.sMeishiNo
                                '名刺番号
                                checkMeishiNo(tempMSG, row, key, intMaxMeishiNum)

                            Case MSD.lPrintSide
                                '印刷面
                                checkPrintSide(tempMSG, row, key, dbMSD, dbtDataTable)

                            Case MSD.lPatternID
                                'パターンID
                                checkPatternID(tempMSG, row, key, DBConnection)
                            Case "lSeisakuPatternID"
                                '製作パターンID
                                checkSeisakuPatternID(tempMSG, dbList, row, key, countRow)
                            Case MSD.lOrderStatus
                                '注文ステータス
                                checkOrderStatus(tempMSG, row, key, listHakoNum, DBConnection)
                            Case MSD.lPAPR_MODE
                                'PAPR_MODE
                                checkPAPR_MODE(tempMSG, row, key, dbMSD, dbtDataTable)
                                ' Only the exact combined Err034+Err035 message is reported
                                ' briefly. Continue For skips the column and value details and the
                                ' genko checks for this column.
                                If Not tempMSG.Equals("") And tempMSG.Equals("%DataCheck_Msg_Err034%%DataCheck_Msg_Err035%") Then
                                    strColumnMSG &= vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(tempMSG) & vbCrLf
                                    Continue For
                                End If
                            Case MSD.sJidori
                                '自取フラグ
                                checkJidori(tempMSG, dbList, row, key, countRow)
                            Case MSD.sGaiji
                                '外字
                                checkGaiji(tempMSG, dbList, row, key, countRow, DBConnection)
                            Case MSD.sShoninSyainNo
                                '承認者ID
                                checkShinseiSyainNo(tempMSG, row, key, boolCheckADM, dcCheckADM_temp, DBConnection)
                            Case MSD.sHaisoCode
                                '配送先コード処理
                                checkHaiso(tempMSG, dbList, row, key, countRow, DBConnection)
                            ' The length limits for these columns come from the HaisoInputMax
                            ' setting.
                            Case MSD.sHaisoName, MSD.sHaisoSendName, MSD.sHaisoName, MSD.sHaisoAdd1, MSD.sHaisoAdd2, MSD.sHaisoAdd3, MSD.sHaisoContact
                                '各項目の文字数チェック
                                checkHaisoValues(tempMSG, row, key)
                            Case MSD.sSeikyuCode
                                '請求先処理
                                checkSeikyu(tempMSG, dbList, row, key, countRow, DBConnection)
                            Case MSD.lKigawari
                                '着せ替えフラグ
                                checkKigawari(tempMSG, row, key)
                            Case MSD.lMoskmNum
                                'MoskmNum
                                checkMoskmNum(tempMSG, row, key, listHakoNum)
                            Case MSD.lApproval
                                '決裁レベル
                                System.Diagnostics.Debug.Print(dc_loginOGM.Item("sOrgaID"))
                            Case MSD.sPartsSentaku1, MSD.sPartsSentaku2, MSD.sPartsSentaku3, MSD.sPartsSentaku4
                                '画像対応
                                checkImage(tempMSG, row, key)
                            Case Else
                                'なにもしない
                        End Select

                        ' The input-form checks run only when the column is still clean, and their
                        ' result replaces tempMSG.
                        If tempMSG.Equals("") Then
                            'パターンファイルに含まれる項目は入力フォームの設定でチェックする
                            If listChk.Contains(key) Then
                                tempMSG = dataCheckFGF(row, key, dbMakeInputForm)
                            End If

                            ' sBiko and sBusho are checked even when they are not in the pattern
                            ' file. This second call overwrites the result of the first one.
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_checkCode).Equals("1") Then
                                If key = MSK.sBiko Or key = MSK.sBusho Then
                                    tempMSG = dataCheckFGF(row, key, dbMakeInputForm)
                                End If
                            End If
                        End If


                        ' Each failing column gets a four-line block: message, column name,
                        ' logical name for the row's print side, and value. Commas are converted
                        ' for HTML display.
                        If tempMSG.Equals("") = False Then
                            strColumnMSG &= vbCrLf
                            strColumnMSG &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(tempMSG) & vbCrLf
                            strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                            strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalNameMSD(key, rowPrintSide, dbMakeInputForm) & vbCrLf
                            strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(row(key)) & vbCrLf
                        End If

                        '原稿設定有の場合、チェックする
                        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
                            If isEnableGenkoColumn Then
                                ' The required-genko result is reported in its own block after the
                                ' earlier one, because tempMSG is reassigned here.
                                tempMSG = dataCheck_PTMRequiredGenkoColumn(row, key, dbPTMEnableGenkoColumn)
                                If tempMSG.Equals("") = False Then
                                    strColumnMSG &= vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(tempMSG) & vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalNameMSD(key, rowPrintSide, dbMakeInputForm) & vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(row(key)) & vbCrLf
                                End If
                            End If
                        End If

                        '原稿設定無の場合、チェックする
                        If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Then
                            If isEnableGenkoColumn Then
                                ' Uses the same rows as the required check, but with type 0: a
                                ' value in a column that the pattern disables is reported.
                                tempMSG = dataCheck_PTMDisabledGenkoColumn(row, key, dbPTMEnableGenkoColumn)
                                If tempMSG.Equals("") = False Then
                                    strColumnMSG &= vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(tempMSG) & vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalNameMSD(key, rowPrintSide, dbMakeInputForm) & vbCrLf
                                    strColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(row(key)) & vbCrLf
                                End If
                            End If
                        End If

                    Next

                    'ルビの調整
                    settingRubi(dbList, row, countRow)

                    ' countRow is the 0-based dbList index while the columns are checked, and it
                    ' becomes the 1-based row number once incremented here.
                    countRow += 1

                    If 0 < strColumnMSG.Length Then
                        ErrMSG &= countRow.ToString & "%DataCheck_str_RowNum%" & strColumnMSG
                        boolResult = False
                    Else
                        ' Each row without errors adds one progress entry to the import log.
                        importLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    End If
                Next

            End If

            clsLog.Err(ErrMSG, Nothing)

            ' String.Count here counts characters, so any text at all, including text passed in by
            ' the caller, makes the result False.
            If 0 < ErrMSG.Count Then
                boolResult = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Return boolResult
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' The exception text replaces ErrMSG, so the row messages gathered before the failure
            ' are lost from the result.
            ErrMSG = ex.Message
            boolResult = False

        End Try

        Return boolResult
    End Function

    ''' <summary>
    ''' PTM_EnableGenkoColumnテーブル問い合わせ用WHERE句を返す
    ''' </summary>
    ''' <param name="sID">PatternID</param>
    ''' <param name="sType">0:使用不可項目 1:必須項目</param>
    ''' <param name="column">項目名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakePTMEnableWhere(ByVal sID As String, ByVal sType As String, ByVal column As String) As String

        ' Produces a DataTable.Select filter. For pattern 12, type "1" and sNameMei it gives:
        ' lID=12 and lType=1 and sColumn='Name'. sID is inserted without quotes.
        Dim strwhere As String = "lID=" & sID & " and lType=" & sType & " and "
        Select Case column
            Case MSD.sNameSei, MSD.sNameMei
                ' The surname and given-name columns share one setting, 'Name', and the two ruby
                ' columns share 'Rubi'.
                strwhere &= "sColumn='Name'"
            Case MSD.sRubiSei, MSD.sRubiMei
                strwhere &= "sColumn='Rubi'"
            Case Else
                strwhere &= "sColumn='" & column & "'"
        End Select

        Return strwhere
    End Function

    Private Function dataCheck_PTMRequiredGenkoColumn(ByVal row As Dictionary(Of String, String), ByVal column As String, ByRef dbPTMEnableGenkoColumn As clsDataTable) As String
        Dim strMessage As String = ""

        '原稿設定有のチェック
        If row(column) = "" Then
            Dim strwhere As String = MakePTMEnableWhere(row("lPatternID"), "1", column)
            ' The filter runs on the rows already loaded, so no database query is made for each
            ' column.
            Dim dbResultTable() As DataRow = dbPTMEnableGenkoColumn.TableValue.Select(strwhere)
            If dbResultTable.Count > 0 Then
                '必須項目なのにデータがない
                strMessage = "%DataCheck_Msg_Err006%"
            End If
        End If

        Return strMessage
    End Function

    Private Function dataCheck_PTMDisabledGenkoColumn(ByVal row As Dictionary(Of String, String), ByVal column As String, ByRef dbPTMEnableGenkoColumn As clsDataTable) As String
        Dim strMessage As String = ""

        '原稿設定無のチェック
        If row(column) <> "" Then
            Dim strwhere As String = MakePTMEnableWhere(row("lPatternID"), "0", column)
            Dim dbResultTable() As DataRow = dbPTMEnableGenkoColumn.TableValue.Select(strwhere)
            If dbResultTable.Count > 0 Then
                '使用不可なのにデータがある
                strMessage = "%DataCheck_Msg_Err137%"
            End If
        End If

        Return strMessage
    End Function

    ''' <summary>
    ''' MSD検索SQLWhere句文の作成関数
    ''' </summary>
    ''' <param name="dcMsdWhere">Where句作成Dictionary</param>
    ''' <param name="dbMSD">DB基底クラス</param>
    ''' <returns>作成結果Where句</returns>
    ''' <remarks></remarks>
    Public Function create_msdWhere(ByVal dcMsdWhere As Dictionary(Of String, List(Of String)), ByVal dbMSD As clsMSDTable) As String
        ' Example: sNameSei [a, b] and sBusho [c] give (MSD.sNameSei LIKE a' Or MSD.sNameSei LIKE
        ' b') AND (MSD.sBusho LIKE c'), where each primed value is the text returned by
        ' GetColumnSQL.
        Dim strMSDWhere As String = ""
        Dim strtempWhere As String = ""
        For Each strkey As String In dcMsdWhere.Keys
            strtempWhere = ""

            ' A column can have an empty list, for example when a non-numeric lpatternid was
            ' dropped. Such a column adds nothing.
            If 0 < dcMsdWhere(strkey).Count Then
                '個々の条件作成
                For Each strvalue As String In dcMsdWhere(strkey)
                    If 0 < strtempWhere.Length Then
                        strtempWhere &= " Or "
                    End If
                    strtempWhere &= "MSD." & strkey & " LIKE " & dbMSD.GetColumnSQL(strkey, strvalue, True, True)
                Next
            End If

            If 0 < strtempWhere.Length Then
                If 0 < strMSDWhere.Length Then
                    strMSDWhere &= " AND "
                End If
                strMSDWhere &= "(" & strtempWhere & ")"
            End If
        Next

        '情報を返す
        Return strMSDWhere
    End Function

    ''' <summary>
    ''' MSD検索SQLWhere句文を作成して、Dictionaryに追加する。
    ''' </summary>
    ''' <param name="dcMsdWhere">where評価対象の辞書。</param>
    ''' <param name="key">項目名</param>
    ''' <param name="value">値</param>
    ''' <param name="cKey">暗号化用クラス</param>
    ''' <remarks></remarks>
    Public Sub set_msdWhere(ByRef dcMsdWhere As Dictionary(Of String, List(Of String)), _
                             ByVal key As String, _
                             ByVal value As String, _
                             ByRef cKey As clsCipher_Decording)
        ' An empty column name or an empty search text adds no condition.
        If key.Equals("") Or value.Equals("") Then
            Exit Sub
        End If
        '値フィルター
        value = clsCommon.sqlStrFilter(value, False)
        key = clsCommon.sqlStrFilter(key, False)

        'キーへのSQLインジェクション対応（項目名として使える文字のみ許可）
        If Not System.Text.RegularExpressions.Regex.IsMatch(key, "^[A-Za-z_][A-Za-z0-9_]*$") Then
            clsLog.Debug("SQLインジェクションの可能性があるため処理をしない [" & key & "]", Nothing)
            Exit Sub
        End If

        ' The list is created before the value is checked. A rejected value therefore leaves an
        ' empty list, which create_msdWhere skips.
        If dcMsdWhere.Keys.Contains(key) = False Then
            dcMsdWhere(key) = New List(Of String)
        End If

        ' Column names are compared in lower case, so SNameSei and snamesei take the same branch.
        Select Case key.ToLower
            Case "snamesei",
                "snamemei",
                "semail",
                "semail2",
                "semail3",
                "skeitai",
                "skeitai2",
                "skeitai3"
                ' For these columns the search value is encrypted when CheckEncryptDecrypt reports
                ' encryption for the key on the RRK_EX table, so that it can be compared with the
                ' stored form.
                If clsCommon.CheckEncryptDecrypt(RRK_EX.tableName, key) Then
                    dcMsdWhere(key).Add(cKey.EncryptString(value, ""))
                Else
                    dcMsdWhere(key).Add(value)
                End If
            Case "lpatternid"
                '001162 A-1-8 パターン検索にゆれが発生
                If IsNumeric(value) Then
                    dcMsdWhere(key).Add(value)
                End If
            Case Else
                dcMsdWhere(key).Add(value)
        End Select
    End Sub

    ''' <summary>
    ''' SQL文のOrderByを作成する処理
    ''' </summary>
    ''' <param name="dblist"></param>
    ''' <returns></returns>
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String

        ' The fixed order keeps the rows of one card together, and the front side (0) comes before
        ' the back side (1) because the sort is ascending.
        Dim strOrderBy As String = "MSD.sOrgaID , MSD.sSyainNo , MSD.sMeishiNo , MSD.lPrintSide "

        clsLog.Debug("createPageOrderBy=" & strOrderBy, Nothing)
        Return strOrderBy

    End Function

    ''' <summary>
    ''' SQL文のOrderByを作成する処理
    ''' </summary>
    ''' <param name="dblist"></param>
    ''' <returns></returns>
    Public Overrides Function createPageOrderByMSD(ByVal dblist As clsDataTable, ByVal bOrder As Boolean) As String

        Dim strOrderBy As String = "MSD.sOrgaID , MSD.sSyainNo , MSD.sMeishiNo , MSD.lPrintSide "

        ' The configured ORDER BY replaces the default only when bOrder is True and the setting is
        ' non-empty. The text is used as it stands.
        If clsSettingXML._dcXMLValue(ConfigKeys.OrderListOrderBy).Length > 0 And bOrder Then
            strOrderBy = clsSettingXML._dcXMLValue(ConfigKeys.OrderListOrderBy)
        End If

        clsLog.Debug("createPageOrderByMSD=" & strOrderBy, Nothing)
        Return strOrderBy

    End Function

    ''' <summary>
    ''' Returns every KGM.lHakoNum of the organisation as a string. An empty list makes every
    ''' status-1 row fail checkMoskmNum.
    ''' </summary>
    Public Function getHakoNumList(ByVal sOrgaID As String, ByRef DBConnection As clsDBConnection) As List(Of String)
        Dim dbKGM As New clsDataTable(KGM.tableName, DBConnection)
        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(KGM.sOrgaID, sOrgaID)
        dbKGM.DBSelect(dbKGM.createWhere(dcWhere, False, True, True, False), "", "", Nothing, 0, True)

        Dim listDcKGM As List(Of Dictionary(Of String, String)) = clsCommon.DataTable2listDictionary(dbKGM.TableValue)
        Dim listHakoNum As New List(Of String)
        For Each dcKGM As Dictionary(Of String, String) In listDcKGM
            listHakoNum.Add(dcKGM(KGM.lHakoNum))
        Next

        Return listHakoNum
    End Function

    ''' <summary>
    ''' initDB()で実行するWhere句の追加部、Adminテーブル検索用Where句を生成する。
    ''' </summary>
    ''' <param name="dbMSD"></param>
    ''' <returns></returns>
    Public Function admWhere(ByRef dbMSD As clsMSDTable) As String
        'Adminテーブル検索用Query
        Dim strAdmWhere As String = "(MSD.sOrgaID = ADM.sOrgaID AND MSD.sSyainNo = ADM.sSyainNo "
        ' If a parse fails anywhere inside, the Catch skips the remaining clauses, and only the
        ' base join plus the closing bracket is returned.
        Try
            ' Each competence adds its own terms inside the bracket opened above. Competences not
            ' listed get the bare join.
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case clsCommon.iCompetence.dairiShinsei
                    'A-9-2-2
                    'リファレンスの誤表示不具合
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                        'MSD一括更新機能の時は全てのリファレンス対象を返す
                        strAdmWhere &= " OR( MSD." & MSD.sSyainNo & " like 'reference' )"
                    Else
                        ' Inside the bracket this reads (join AND same employee) OR (reference row
                        ' of the login organisation), because AND binds tighter than OR.
                        strAdmWhere &= " OR( MSD." & MSD.sOrgaID & " = '" & dc_loginADM.Item(ADM.sOrgaID) & "' AND MSD." & MSD.sSyainNo & " like 'reference' )"
                    End If
                Case clsCommon.iCompetence.ippan
                    'A-1-11 ユーザにリファレンス表示を妨げるための措置
                    strAdmWhere &= " AND MSD." & MSD.sSyainNo & " = '" & dc_loginADM.Item(ADM.sSyainNo) & "'"

                Case clsCommon.iCompetence.kanri,
                     clsCommon.iCompetence.shonin
                    If clsSettingXML._dcXMLValue(ConfigKeys.MSDDelLVL2NoKanri).Equals("ON") Then
                        ' When the login's lApproval is 2 or more, the empty Then branch adds no
                        ' managed-ID limit. A non-numeric value throws and ends the method's terms
                        ' early.
                        If Integer.Parse(dc_loginADM.Item(ADM.lApproval)) >= 2 Then
                        Else
                            Dim BoolFlagKandri As Boolean = True
                            If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraMSDSearchExcludeKanriID).Equals("ON") Then
                                ' The managed-ID limit is dropped only when
                                ' LorsaraMSDSearchExcludeKanriID is "ON" and the request came from
                                ' Order_SearchMSD.aspx.
                                If browserData.ContainsKey("Search") Then
                                    Select Case browserData("Search")
                                        Case "Order_SearchMSD.aspx"
                                            BoolFlagKandri = False
                                    End Select
                                End If
                            End If
                            If BoolFlagKandri = True Then
                                strAdmWhere &= " AND " & DataCheck_base.makeMultiKanriIDWhere("ADM.sHiKanriID", dc_loginADM(ADM.sKanriID))
                            End If
                        End If

                    Else
                        Dim boolApplyKanriID As Boolean = False
                        If clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") Then
                            ' The ApplyKanriID path needs the setting, the organisation flag,
                            ' competence "1" and an lOrderStatus key in the request.
                            If dc_loginOGM.Item(OGM.lApplyKanriID).Equals("1") And dc_loginADM.Item(ADM.iCompetence).Equals("1") Then            '担当者の場合
                                If browserData.ContainsKey("lOrderStatus") Then
                                    boolApplyKanriID = True
                                End If
                            End If
                        End If

                        If boolApplyKanriID Then
                            Dim dbADM As New clsDataTable(ADM.tableName, dbMSD.dbconnect)
                            Dim dictADM As New Dictionary(Of String, String)
                            ' The first row of dbMSD.TableValue identifies the employee. With no
                            ' rows this throws, and the Catch ends the method's terms.
                            dictADM.Add(ADM.sOrgaID, CStr(dbMSD.TableValue.Rows(0)(MSD.sOrgaID)))
                            dictADM.Add(ADM.sSyainNo, CStr(dbMSD.TableValue.Rows(0)(MSD.sSyainNo)))
                            dbADM.DBSelect(dbADM.createWhere(dictADM, False, True, True, False), "", "", Nothing, 0, True)
                            ' Rows are limited to the office code of that employee's ADM record.
                            strAdmWhere &= " AND " & ADM.sOfficeCode & "='" & dbADM.TableValue.Rows(0)(ADM.sOfficeCode) & "'"
                        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
                            '001102 A-1-3 検索結果に他の管理者のデータが表示
                            'この設定の場合、申請一覧画面からの検索では管理者IDによる絞り込みを行わない。
                            Dim BoolFlag As Boolean = False
                            Try
                                ' A missing Search key throws inside this small Try, leaves
                                ' BoolFlag False and so keeps the managed-ID limit.
                                BoolFlag = browserData("Search").Equals("Order_SearchMSD.aspx")
                            Catch ex As Exception
                            End Try
                            If BoolFlag = True Then

                            Else
                                strAdmWhere &= " AND " & DataCheck_base.makeMultiKanriIDWhere("ADM.sHiKanriID", dc_loginADM(ADM.sKanriID))
                            End If
                        Else
                            ' The approver condition is an alternative to the managed-ID condition only.
                            strAdmWhere &= " AND (" & DataCheck_base.makeMultiKanriIDWhere("ADM.sHiKanriID", dc_loginADM(ADM.sKanriID))
                            ' With DratatiaAgency "1" and iGaikinFlg "3" or "0", rows that name
                            ' the login user as approver also pass, even when they fall outside
                            ' the managed IDs.
                            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("1") Then
                                If dc_loginOGM.Item(OGM.iGaikinFlg).Equals("3") = True Or
                                    dc_loginOGM.Item(OGM.iGaikinFlg).Equals("0") Then
                                    strAdmWhere &= " or MSD.sShoninSyainNo='" & dc_loginADM(ADM.sSyainNo) & "'"
                                End If
                            End If
                            ' Closes the bracket opened for the managed-ID alternatives.
                            strAdmWhere &= ")"
                        End If
                    End If

                    ' kanri and shonin see employees with competence 0, 1 or 4, and kigawari 0
                    ' rows only.
                    strAdmWhere &= " AND ADM.iCompetence in (0,1,4) "

                    '着せ替えフラグ
                    strAdmWhere &= " AND  (lKigawari = 0) "

                Case clsCommon.iCompetence.dairiKanri
                    ' dairiKanri sees employees of competence 0, 1, 2, 4 or 5, with no kigawari
                    ' limit.
                    strAdmWhere &= " AND ADM.iCompetence in (0,1,2,4,5) "

                Case clsCommon.iCompetence.seisaku
                    ' seisaku sees competence 0, 1, 4 or 5.
                    strAdmWhere &= " AND ADM.iCompetence in (0,1,4,5) "
            End Select
        Catch ex As Exception
        End Try

        ' The closing bracket is always added, so it matches the opening bracket even after a
        ' caught parse error.
        strAdmWhere &= ")"

        clsLog.Debug("admWhere : " & strAdmWhere, Nothing)
        Return strAdmWhere
    End Function

    ''' <summary>
    '''文字数チェック処理
    ''' </summary>
    ''' <param name="StrCount">文字数</param>
    ''' <param name="checkCount">上限文字数</param>
    ''' <returns></returns>
    Protected Function checkSize(ByVal StrCount As Integer, ByVal checkCount As Integer) As String
        Dim tempMSG As String = ""
        ' Equal length passes. With a limit of 100, a 120-character value gives Err075, then
        ' "100", then Err076.
        If StrCount > checkCount Then
            tempMSG = "%DataCheck_Msg_Err075%"
            tempMSG &= checkCount.ToString & "%DataCheck_Msg_Err076%"
        End If
        Return tempMSG
    End Function


    ''' <summary>
    ''' 全項目に対して入力フォーム設定のチェックを行い、最初のエラーを返す
    ''' </summary>
    ''' <param name="row">チェック対象行</param>
    ''' <param name="dbMakeInputForm">入力フォーム設定</param>
    ''' <returns></returns>
    Public Function dataCheckFGF(ByVal row As Dictionary(Of String, String), ByVal dbMakeInputForm As clsDataTable) As String
        Dim tempMSG As String = ""
        ' Columns are checked in key order, and the first message found is returned. Later columns
        ' are not checked, and an empty row gives "".
        For Each column As String In row.Keys
            tempMSG = dataCheckFGF(row, column, dbMakeInputForm)
            If Not tempMSG.Equals("") Then
                Exit For
            End If
        Next
        Return tempMSG
    End Function

    ''' <summary>
    ''' 入力フォーム設定による項目チェック
    ''' </summary>
    ''' <param name="row">チェック対象行</param>
    ''' <param name="column">項目名</param>
    ''' <param name="dbMakeInputForm">入力フォーム設定</param>
    ''' <returns></returns>
    Public Function dataCheckFGF(ByVal row As Dictionary(Of String, String), ByVal column As String, ByVal dbMakeInputForm As clsDataTable) As String
        Dim tempMSG As String = ""
        Dim NameEx As String = ""

        ' The print side selects the input-form settings, so a row without a numeric side is not
        ' checked at all.
        If IsNumeric(row(MSD.lPrintSide)) = False Then
            '刷り面が特定不可能なら処理をしない
            Return tempMSG
        End If

        Dim strColumn As String = column
        If strColumn.Equals("sRubiStsSei") Or strColumn.Equals("sRubiStsMei") Then
            Return tempMSG
        End If

        'MakeInputFormから必須チェック項目検索
        Dim dcWhere As New Dictionary(Of String, String)
        ' Settings are matched by print side and column. sNameSei is looked up as 'Name' and
        ' sRubiSei as 'Rubi'; other columns use their own names.
        dcWhere.Add(MSD.lPrintSide, row(MSD.lPrintSide))

        If column.Equals(MSD.sNameSei) Then
            strColumn = "Name"
        End If
        If column.Equals(MSD.sRubiSei) Then
            strColumn = "Rubi"
        End If
        dcWhere.Add("sColumn", strColumn)

        ' Only the first matching setting row is used. A column with no setting on that side is
        ' not checked.
        Dim rows() As System.Data.DataRow = dbMakeInputForm.TableValue.Select(dbMakeInputForm.createWhere(dcWhere, False, True, False, False))
        If rows.Length <= 0 Then
            '該当値ないときは表示されない
            Return tempMSG
        End If

        Dim row_makeinputform As Dictionary(Of String, String) = dbMakeInputForm.getRow2dc(rows(0))

        NameEx = ""

        ' Hidden fields are never checked.
        If row_makeinputform.Item(MakeInputForm.isHidden).Equals("1") Then
            Return tempMSG
        End If

        Dim strVal As String = String.Empty

        strVal = row(column).ToString
        Dim MaxLen As Integer
        ' Both name parts take their maximum length from NAMEMAXLEN; every other column uses the
        ' form's dispSize.
        If column.Equals(MSD.sNameSei) = True Or
            column.Equals(MSD.sNameMei) = True Then
            MaxLen = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        Else
            MaxLen = Integer.Parse(row_makeinputform.Item(MakeInputForm.dispSize))
        End If
        Dim MinStrCount As Integer = Integer.Parse(row_makeinputform.Item(MakeInputForm.minStrCount))
        If column.Equals(MSD.sRubiSei) Then
            strColumn = row(MSD.sRubiSei).ToString & row(MSD.sRubiMei).ToString
        End If
        If column.Equals(MSD.sRubiSei) Or column.Equals(MSD.sRubiMei) Then
            ' Ruby values are unformatted first, so the length and width tests count the plain
            ' text.
            strVal = clsCommon.unFormatRubi(clsCommon.isMonoRubi(strVal), strVal)
        End If

        '必須項目チェック
        If row_makeinputform.Item(MakeInputForm.iNeed).Equals("1") = True And strVal.Length <= 0 Then
            NameEx = row_makeinputform.Item(MakeInputForm.sViewName) & "：" & "%DataCheck_Msg_Err006%"
        ElseIf strVal.Length > 0 And
            (MaxLen < strVal.Length Or MinStrCount > strVal.Length) And
            MaxLen > 0 Then
            '文字数チェック
            NameEx = row_makeinputform.Item(MakeInputForm.sViewName) & "：" & MinStrCount & "%DataCheck_Msg_Err078%" & MaxLen & "%DataCheck_Msg_Err079%"
        ElseIf row_makeinputform.Item(MakeInputForm.inputHan).Equals("1") Then
            '半角チェック
            If row(column).Equals("") = False Then
                If clsCommon.isString_Hankaku(row(column)) = False Then
                    NameEx = row_makeinputform.Item(MakeInputForm.sViewName) & "：" & "%DataCheck_Msg_Err016%"
                End If
            End If
        ElseIf row_makeinputform.Item(MakeInputForm.inputZen).Equals("1") Then
            '全角チェック
            If clsCommon.isString_WideOnly(strVal) = False Then
                NameEx = row_makeinputform.Item(MakeInputForm.sViewName) & "：" & "%DataCheck_Msg_Err086%"
            End If
        End If

        ' A code-check result is appended to any message already present.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_checkCode).Equals("1") Then
            If row_makeinputform.ContainsKey(MakeInputForm.codeCheck) Then
                If row_makeinputform.Item(MakeInputForm.codeCheck).ToString <> "0" Then
                    'コードチェック
                    NameEx &= clsCommon.InputCheckInstr(row_makeinputform.Item(MakeInputForm.codeCheck).ToString, row.Item(column), row_makeinputform)
                End If
            End If
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.MakeInputForm_HankakuCheckAlphabetNumberSymbol).Equals("ON") = True Then
            If row_makeinputform.Item(MakeInputForm.HankakuCheck).Equals("1") = True Then
                ' A failed half-width check replaces any earlier message instead of adding to it.
                If clsCommon.isString_HankakuStringCheck(row(column)) = False Then
                    NameEx = row_makeinputform.Item(MakeInputForm.sViewName) & "：" & "%DataCheck_Msg_Err142%"
                End If
            End If
        End If

        Dim prnSide As String
        Dim strMatching As String = row_makeinputform.Item(MakeInputForm.sMatching)

        prnSide = "%Edit_str_PrintSideOmote%："

        ' Messages get a side prefix. It is the back-side label only when lPrintSide equals
        ' clsCommon.PrintSide.Ura, and the front-side label otherwise.
        If row(MSD.lPrintSide) = clsCommon.PrintSide.Ura Then
            prnSide = "%Edit_str_PrintSideUra%："
        End If

        If NameEx.Length > 0 Then
            NameEx = prnSide & NameEx
        End If

        tempMSG = NameEx

        Return tempMSG
    End Function


    ''' <summary>
    ''' orgaIDの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkOrgaID(ByRef tempMSG As String, _
                             ByRef dbList As List(Of Dictionary(Of String, String)), _
                             ByVal row As Dictionary(Of String, String), _
                             ByVal column As String, _
                             ByVal rowCount As Integer)
        ' An empty sOrgaID is accepted here; the required-column rules apply elsewhere.
        If row(column).Equals("") Then
            'なにもしない
        Else

            If row(column).ToUpper.Equals(dc_loginADM.Item(column).ToUpper) = False Then
                ' In maintenance mode another organisation's ID is accepted as written.
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM.Item(ADM.sOrgaID).Equals("0") Then
                    'MSD一括更新機能の時は企業IDのチェックを行わない
                Else
                    tempMSG = "%DataCheck_Msg_Err005%(" & dc_loginADM(column) & ")"
                End If
            Else
                '大文字小文字の違いはログインユーザの企業IDに揃える
                dbList(rowCount)(column) = dc_loginADM(column)
            End If
        End If
    End Sub

    ''' <summary>
    ''' SyainNoの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <param name="dcCheckADM"></param>
    ''' <remarks></remarks>
    Protected Sub checkSyainNo(ByRef tempMSG As String,
                             ByVal row As Dictionary(Of String, String),
                             ByVal column As String,
                             ByVal CheckADMFlg As Boolean,
                             ByVal dcCheckADM As Dictionary(Of String, String))
        If CheckADMFlg = True Then
            '権限内のユーザのみ可能とする。
            If Not clsCommon.getOperatableCompList(Integer.Parse(dc_loginADM.Item(ADM.iCompetence))).Contains(CInt(dcCheckADM.Item(ADM.iCompetence))) Then
                tempMSG = "%DataCheck_Msg_Err089%"
                Return
            End If
        End If

        If row(column).Equals("") Then
            'なにもしない
        Else
            ' The comma test runs before the length test, and a comma message hides any length
            ' problem.
            If clsCommon.isInStr_Comma(row(column)) Then
                tempMSG = "%DataCheck_Msg_Err104%"
            Else
                ' The limit comes from SYAINNO_LENGTH. With 10, an 11-character number fails and
                ' the message starts with "10".
                If row(column).Length > CInt(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)) Then
                    tempMSG = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) & "%DataCheck_Msg_Err107%"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' MeishiNoの処理
    ''' </summary>
    ''' <param name="tempMSG">チェック用</param>
    ''' <param name="row">チェック対象行</param>
    ''' <param name="column">columnName</param>
    ''' <param name="maxMeishiNo">MeishiNoの最大値</param>
    ''' <remarks></remarks>
    Protected Sub checkMeishiNo(ByRef tempMSG As String, _
                                ByVal row As Dictionary(Of String, String), _
                                ByVal column As String, _
                                ByVal maxMeishiNo As Integer)
        If row(column).Equals("") Then
            'なにもしない
        Else
            If IsNumeric(row(column)) = False Then
                tempMSG = "%DataCheck_Msg_Err092%"
            Else
                ' IsNumeric accepts values such as "1.0" or " 2", so decimals and spaces are
                ' rejected separately before CInt.
                If row(column).Contains(".") Or
                    row(column).Contains(" ") Then
                    tempMSG = "%DataCheck_Msg_Err093%"
                Else
                    ' Valid numbers run from 1 to maxMeishiNo inclusive. With a maximum of 5, "0"
                    ' and "6" both fail.
                    If Not (CInt(row(column)) <= maxMeishiNo And 0 < CInt(row(column))) Then
                        tempMSG = "%DataCheck_Msg_Err095%" & maxMeishiNo.ToString & "%DataCheck_Msg_Err096%"
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 印刷面への処理
    ''' </summary>
    ''' <param name="tempMSG">チェック用</param>
    ''' <param name="row">チェック対象行</param>
    ''' <param name="column">columnName</param>
    ''' <remarks></remarks>
    Protected Sub checkPrintSide(ByRef tempMSG As String, _
                                 ByVal row As Dictionary(Of String, String), _
                                 ByVal column As String, _
                                 ByVal dbMSD As clsDataTable, _
                                 ByVal DataTableMSD As DataTable)

        If row(column).Equals("") Then
            'なにもしない
            Return
        End If

        Dim strPrintSide As String = clsCommon.DBNull2String(row(column))

        Select Case strPrintSide
            Case CStr(0)
                'なにもしない
            Case CStr(1)
                'うら面の場合は、同じ名刺のおもて面が取込データ内に存在すること

                Dim listRow As New List(Of DataRow)
                ' A back row whose sMeishiNo or lKigawari is not numeric is not searched, so it
                ' always gets the missing-front message.
                If IsNumeric(row(MSD.sMeishiNo)) = False Or _
                    IsNumeric(row(MSD.lKigawari)) = False Then

                Else

                    Dim dictWhere As New Dictionary(Of String, String)
                    dictWhere.Add(MSD.sOrgaID, row(MSD.sOrgaID))
                    dictWhere.Add(MSD.sSyainNo, row(MSD.sSyainNo))
                    dictWhere.Add(MSD.sMeishiNo, row(MSD.sMeishiNo))
                    dictWhere.Add(MSD.lKigawari, row(MSD.lKigawari))
                    dictWhere.Add(MSD.lPrintSide, "0")
                    ' Looks in the imported rows, not the database, for a front row with the same
                    ' organisation, employee, card number and kigawari.
                    listRow.AddRange(DataTableMSD.Select(dbMSD.createWhere(dictWhere, False, True, False, False)))

                End If

                If listRow.Count <= 0 Then
                    tempMSG = "%DataCheck_Msg_Err097%"
                End If
            Case Else
                ' Any side other than "", "0" or "1" is rejected.
                tempMSG = "%DataCheck_Msg_Err099%"
        End Select

    End Sub

    ''' <summary>
    ''' patternIDの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkPatternID(ByRef tempMSG As String,
                                 ByVal row As Dictionary(Of String, String),
                                 ByVal column As String,
                                 ByRef DBConnection As clsDBConnection)

        Dim PTMdcWhere As New Dictionary(Of String, String)

        ' PTM rows are always searched within the row's own organisation.
        PTMdcWhere.Add(PTM.sOrgaID, row(MSD.sOrgaID))

        If row(column).Equals("") Then
            ' なにもしない
        Else
            ' A non-numeric pattern ID is not reported here.
            If Not IsNumeric(row(column)) Then
                Return
            End If

            If row(column).Equals("0") = True Then
                'PatternIDが0の時は登録不可
                tempMSG = "%DataCheck_Msg_Err100%"
            ElseIf row(column).Equals("-9999") Then
                'lPatternIDが-9999の時、lSeisakuPatternIDが存在すればエラーとしない
                If Not row.Keys.Contains("lSeisakuPatternID") Then
                    tempMSG = "%DataCheck_Msg_Err062%"
                End If
            Else
                '値が入っているのならその値を元にテーブルに問い合わせを行う
                PTMdcWhere.Add(PTM.lID, row(column))

                Dim dbPTM As New clsDataTable(PTM.tableName, DBConnection)

                ' Exactly one PTM row must match the organisation and lID; zero matches and
                ' duplicates fail alike.
                If Not dbPTM.DBSelectCount(dbPTM.createWhere(PTMdcWhere, False, True, True, False), False) = 1 Then
                    tempMSG = "%DataCheck_Msg_Err062%"
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' SeisakuPatternIDの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkSeisakuPatternID(ByRef tempMSG As String,
                                        ByRef dbList As List(Of Dictionary(Of String, String)),
                                        ByVal row As Dictionary(Of String, String),
                                        ByVal column As String,
                                        ByVal rowcount As Integer)
        'lPatternIDが指定されていないか-9999の場合のみ、製作パターンIDからパターンIDを求める
        'lPatternIDが指定されている場合はcheckPatternID側でチェックされるため、ここはバイパスさせる
        Dim BoolFilagPatternID As Boolean = False
        ' The stored row is read, because lPatternID may have been added to it during loading.
        If Not dbList(rowcount).Keys.Contains(MSD.lPatternID) Then
            BoolFilagPatternID = True
        Else
            If dbList(rowcount)(MSD.lPatternID).Equals("-9999") Then
                BoolFilagPatternID = True
            Else
                ' A real lPatternID wins: any message is cleared and lSeisakuPatternID is removed
                ' from the stored row.
                tempMSG = ""
                dbList(rowcount).Remove("lSeisakuPatternID")
            End If
        End If

        If BoolFilagPatternID Then
            Dim dcWhere As New Dictionary(Of String, String)

            dcWhere.Add(PTM.sOrgaID, row(MSD.sOrgaID))

            ' Value rules in order: required, then whole number, then non-zero.
            If row(column).Equals("") Then
                tempMSG = "%DataCheck_Msg_Err006%"
            ElseIf IsNumeric(row(column)) = False Or
                    row(column).Contains(".") = True Then
                tempMSG = "%DataCheck_Msg_Err009%"
            ElseIf row(column).Equals("0") Then
                tempMSG = "%DataCheck_Msg_Err024%"
            Else
                ' The production pattern is looked up by organisation, side and production ID.
                dcWhere.Add(PTM.iSide, row(MSD.lPrintSide))
                dcWhere.Add(PTM.lIDSeisaku, row(column))
                Dim dbPTM As New clsDataTable(PTM.tableName, Nothing)

                clsLog.Debug(dbPTM.createWhere(dcWhere, False, True, True, False), Nothing)

                Dim intRowCount As Integer = dbPTM.DBSelectCount(dbPTM.createWhere(dcWhere, False, True, True, False), False)
                ' No match and more than one match each give their own message.
                If intRowCount <= 0 Then
                    tempMSG = "%DataCheck_Msg_Err025%"
                ElseIf intRowCount > 1 Then
                    tempMSG = "%DataCheck_Msg_Err027%"
                Else
                    '取得結果のパターンIDを設定する
                    dbPTM.DBSelect(dbPTM.createWhere(dcWhere, False, True, False, False), "", "", Nothing, 0, True)
                    Dim dcPTMgetRow As Dictionary(Of String, String) = dbPTM.getRow2dc(Nothing)

                    ' The resolved PTM.lID is written into the stored row and the production ID is
                    ' removed, so the registered row carries only lPatternID.
                    dbList(rowcount)(MSD.lPatternID) = dcPTMgetRow(PTM.lID)
                    dbList(rowcount).Remove("lSeisakuPatternID")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' orderStatusの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkOrderStatus(ByRef tempMSG As String,
                                   ByVal row As Dictionary(Of String, String),
                                   ByVal column As String,
                                   ByVal listHakoNum As List(Of String),
                                   ByRef DBConnection As clsDBConnection)
        ' With EDI on, the order status is not checked at all.
        If clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then
            Return
        End If

        ' Quotes are stripped first, so a value of just "" counts as empty.
        If row(column).Replace("""", "").Equals("") Then
            ' 空白の場合
            tempMSG = "%DataCheck_Msg_Err006%"
        Else
            Select Case clsCommon.DBNull2String(row(column))
                ' A draft may not replace a stored record with the same key whose status is 1.
                ' Non-numeric key values end the check without a message.
                Case CStr(0)
                    '注文ステータス下書き時の排他処理
                    Dim dbMsd As New clsMSDTable("", DBConnection)
                    Dim orgaID As String = row(MSD.sOrgaID)
                    Dim syainNo As String = row(MSD.sSyainNo)
                    Dim meishiNO As String = row(MSD.sMeishiNo)
                    Dim kigawari As String = row(MSD.lKigawari)
                    Dim printSide As String = row(MSD.lPrintSide)

                    Dim meDic As New Dictionary(Of String, String)
                    If IsNumeric(meishiNO) = False Or
                        IsNumeric(kigawari) = False Or
                        IsNumeric(printSide) = False Then
                        Return
                    End If
                    meDic.Add(MSD.sOrgaID, orgaID)
                    meDic.Add(MSD.sSyainNo, syainNo)
                    meDic.Add(MSD.sMeishiNo, meishiNO)
                    meDic.Add(MSD.lKigawari, kigawari)
                    meDic.Add(MSD.lPrintSide, printSide)
                    dbMsd.DBSelect(dbMsd.createWhere(meDic, False, True, True, False), "", "", Nothing, 0, False)
                    If dbMsd.TableValue.Rows.Count > 0 Then
                        If dbMsd.TableValue.Rows(0)(MSD.lOrderStatus) = 1 Then
                            '排他
                            tempMSG = "%DataCheck_Msg_Err071%"
                        End If
                    End If
                Case CStr(1)
                    '項目の中にMoskmNumがない場合問題
                    If row.Keys.Contains(MSD.lMoskmNum) = False Then
                        tempMSG = "%DataCheck_Msg_Err029_0%"
                    ElseIf dc_loginOGM.Item(OGM.iSelectShonin).Equals("1") = True And
                        row.Keys.Contains(MSD.sShoninSyainNo) = False Then
                        tempMSG = "%DataCheck_Msg_Err029_1%"
                    ElseIf dc_loginOGM.Item(OGM.iHaiso).Equals("1") = True And
                        row.Keys.Contains(MSD.sHaisoCode) = False Then
                        tempMSG = "%DataCheck_Msg_Err029_2%"
                    ElseIf dc_loginOGM.Item(OGM.iSeikyu).Equals("1") = True And
                        row.Keys.Contains(MSD.sSeikyuCode) = False Then
                        tempMSG = "%DataCheck_Msg_Err029_3%"
                    ElseIf dc_loginOGM.Item(OGM.lMultiApproval).Equals("1") Then
                        If row.Keys.Contains(MSD.lApproval) = False Then
                            tempMSG = "%DataCheck_Msg_Err029_5%"
                        Else
                            ' The requested approval level may not exceed the login's own
                            ' lApproval. A non-numeric level throws and is caught by the caller's
                            ' Try.
                            If Integer.Parse(row(MSD.lApproval)) > dc_loginADM.Item(ADM.lApproval) Then
                                tempMSG = "%DataCheck_Msg_Err029_6%"
                            End If
                        End If
                    End If

                    ' This extra rule runs only when no earlier status message exists and needs
                    ' RyomenOnly "ON", iMenCheck "1" and lPAPR_MODE "0".
                    If clsSettingXML._dcXMLValue(ConfigKeys.RyomenOnly).Equals("ON") Then
                        If tempMSG = "" Then
                            If dc_loginOGM(OGM.iMenCheck) = "1" AndAlso row("lPAPR_MODE") = "0" Then
                                tempMSG = "片面名刺は申請・注文出来ません。編集画面でうら面を登録してから申請・注文して下さい。"
                            End If
                        End If
                    End If

                Case Else
                    ' Any status other than 0 or 1 gets the invalid-value message.
                    tempMSG = "%DataCheck_Msg_Err007%"
                    tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err031%]"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' MoskmNumの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkMoskmNum(ByRef tempMSG As String, _
                                ByVal row As Dictionary(Of String, String), _
                                ByVal column As String, _
                                ByVal listHakoNum As List(Of String))

        ' With EDI on, the MoskmNum value is not checked.
        If clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then
            Return
        End If

        ' Only status-1 rows are checked. The message lists the allowed values, for example
        ' [100][200].
        If row(MSD.lOrderStatus).Equals("1") Then
            If Not listHakoNum.Contains(row(MSD.lMoskmNum)) Then
                tempMSG = "%DataCheck_Msg_Err029_4%"
                tempMSG &= "%DataCheck_Msg_Err030%"
                For Each hakonum As String In listHakoNum
                    tempMSG &= "[" & hakonum & "]"
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' 両面片面の処理  20100421 A-1-14
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub checkPAPR_MODE(ByRef tempMSG As String,
                                 ByVal row As Dictionary(Of String, String),
                                 ByVal column As String,
                                 ByVal dbMSD As clsDataTable,
                                 ByVal DataTableMSD As DataTable)

        Dim intCount As Integer = 0
        Dim strWhere As String = ""

        ' An empty value gets the required message, and no sibling rows are counted.
        If row(column).Equals("") Then
            tempMSG = "%DataCheck_Msg_Err006%"

        Else
            '初期化
            '--おもて行数取得用カウント
            Dim CountMSDOmote As Integer = 0
            '--うら行数取得用カウント
            Dim CountMSDUra As Integer = 0
            Dim rowFirst As DataRow

            If IsNumeric(row(MSD.sMeishiNo)) = False Or
                IsNumeric(row(MSD.lKigawari)) = False Then
            Else
                Dim dictWhere As New Dictionary(Of String, String)
                dictWhere.Add(MSD.sOrgaID, row(MSD.sOrgaID))
                dictWhere.Add(MSD.sSyainNo, row(MSD.sSyainNo))
                dictWhere.Add(MSD.sMeishiNo, row(MSD.sMeishiNo))
                dictWhere.Add(MSD.lKigawari, row(MSD.lKigawari))
                '001151 A-1-14片面注文2回目にエラーが発生する
                strWhere = dbMSD.createWhere(dictWhere, False, True, False, False)
                clsLog.Debug("Where : " & strWhere, Nothing)
                Dim listRow As New List(Of DataRow)

                listRow.AddRange(DataTableMSD.Select(strWhere))
                clsLog.Debug("listRow AddRange", Nothing)
                ' The front and back rows of the same card in the import are counted. Sides other
                ' than 0 or 1 are ignored.
                For Each rowFirst In listRow
                    Select Case rowFirst(MSD.lPrintSide)
                        Case 0
                            CountMSDOmote = CountMSDOmote + 1
                        Case 1
                            CountMSDUra = CountMSDUra + 1
                        Case Else

                    End Select
                Next
                ' intCount counts stored rows with the same card key, regardless of side.
                intCount = dbMSD.DBSelectCount(strWhere, True)
            End If


            Select Case clsCommon.DBNull2String(row(column))
                Case CStr(0)
                    '片面
                    If CountMSDOmote = 1 And CountMSDUra = 0 Then
                        'なにもしない
                    Else
                        If CountMSDUra > 0 Then
                            tempMSG = "%DataCheck_Msg_Err032%" & "%DataCheck_Msg_Err033%"
                        ElseIf CountMSDOmote > 1 Then
                            tempMSG = "%DataCheck_Msg_Err034%" & "%DataCheck_Msg_Err035%"
                        Else
                            ' おもて、うらのどちらも未登録
                            tempMSG = "%DataCheck_Msg_Err036%"
                        End If
                    End If
                    ' Two stored rows for the card override any earlier message with Err132, even
                    ' when the import itself is consistent.
                    If intCount = 2 Then

                        tempMSG = "%DataCheck_Msg_Err132%"
                    End If


                Case CStr(1)
                    '両面
                    If CountMSDOmote = 1 And CountMSDUra = 1 Then
                        'なにもしない
                    Else
                        If CountMSDOmote > 1 Or CountMSDUra > 1 Then
                            tempMSG = "%DataCheck_Msg_Err034%" & "%DataCheck_Msg_Err035%"
                        ElseIf CountMSDOmote < 1 Then
                            tempMSG = "%DataCheck_Msg_Err037%" & "%DataCheck_Msg_Err038%"
                        ElseIf CountMSDUra < 1 Then
                            tempMSG = "%DataCheck_Msg_Err039%" & "%DataCheck_Msg_Err040%"
                        Else
                            tempMSG = "%DataCheck_Msg_Err036%"
                        End If
                    End If
                Case Else
                    ' Any PAPR_MODE value other than 0 or 1 gets the invalid-value message.
                    tempMSG = "%DataCheck_Msg_Err007%"
                    tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err041%]"
            End Select
        End If

    End Sub

    ''' <summary>
    ''' 自取の処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkJidori(ByRef tempMSG As String, _
                              ByRef dbList As List(Of Dictionary(Of String, String)), _
                              ByVal row As Dictionary(Of String, String), _
                              ByVal column As String, _
                              ByVal rowcount As Integer)

        ' When the organisation's iJidori is "0", any given value is silently cleared in the
        ' stored row.
        If dc_loginOGM.Item(OGM.iJidori).Equals("0") = True Then
            'OGMで自取無しに設定されている場合、ブランクとする
            Select Case clsCommon.DBNull2String(row(column))
                Case ""
                Case Else
                    dbList(rowcount)(column) = ""
            End Select
        Else
            ' Otherwise "1" and "" are kept, "0" is stored as "", and anything else is rejected.
            Select Case clsCommon.DBNull2String(row(column))
                Case "1", ""
                    'なにもしない
                Case "0"
                    dbList(rowcount)(column) = ""
                Case Else
                    tempMSG = "%DataCheck_Msg_Err007%"
                    tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err044%]"
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Gaijiの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <remarks></remarks>
    Protected Sub checkGaiji(ByRef tempMSG As String, _
                             ByVal dbList As List(Of Dictionary(Of String, String)), _
                             ByVal row As Dictionary(Of String, String), _
                             ByVal column As String, _
                             ByVal rowcount As Integer,
                             ByRef DBConnection As clsDBConnection)

        Try
            If row(column).Replace("""", "").Equals("") Then
                Return
            End If

            ' The stored value is split on "|" into entries of the form column,position,code.
            ' "sNameSei,3,X" checks position 3 of sNameSei and looks up code X.
            If dbList(rowcount)(column).Count > 0 Then
                Dim listDbList As New List(Of String)
                listDbList.AddRange(clsCommon.DBNull2String(row(column)).Split("|"))

                For Each cellStr As String In listDbList
                    Dim listValueData As New List(Of String)
                    listValueData.AddRange(cellStr.Split(","))

                    '指定位置が項目の文字数を超えている場合
                    Dim intLengthMSD As Integer = clsCommon.DBNull2String(row.Item(listValueData.Item(0))).Count
                    ' A position beyond the length of the named column's value fails. With a
                    ' 2-character name, position 3 gives the Err046/047/048 message.
                    If intLengthMSD < listValueData.Item(1) Then
                        tempMSG = "%DataCheck_Msg_Err046%" &
                            clsCommon.getLogicalName(MSD.tableName, listValueData.Item(0)) &
                            "%DataCheck_Msg_Err047%" & intLengthMSD.ToString & "%DataCheck_Msg_Err048%"
                        Exit Sub
                    End If

                    Dim strVal As String = ""
                    Dim dbGaiji As New clsDataTable(tblGaiji.tableName, DBConnection)

                    If listValueData.Item(2).Equals("") Then
                        '空欄ならエラー
                        tempMSG = "%DataCheck_Msg_Err050%"
                        Exit Sub
                    Else
                        Dim dcWhere As New Dictionary(Of String, String)
                        dcWhere.Add(tblGaiji.lGaijiType, dc_loginOGM.Item(OGM.iGaijiFontType))
                        dcWhere.Add(tblGaiji.sConvFontCode, listValueData.Item(2))
                        strVal = dbGaiji.createWhere(dcWhere, False, True, True, False)
                        ' The code must exist in tblGaiji for the organisation's font type. The
                        ' first failing entry ends the check.
                        If 0 >= dbGaiji.DBSelectCount(strVal, False) Then
                            tempMSG = "%DataCheck_Msg_Err049%"
                            Exit Sub
                        End If
                    End If

                Next
            End If
        Catch ex As Exception
            ' Any exception, such as an entry with fewer than three parts or an unknown column,
            ' gives the same message as an empty code.
            tempMSG = "%DataCheck_Msg_Err050%"
        End Try

    End Sub

    ''' <summary>
    ''' ShinseiSyainNoの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <param name="dcCheckADM"></param>
    ''' <remarks></remarks>
    Protected Sub checkShinseiSyainNo(ByRef tempMSG As String, _
                                      ByVal row As Dictionary(Of String, String), _
                                      ByVal column As String, _
                                      ByVal CheckADMFlg As Boolean,
                                      ByVal dcCheckADM As Dictionary(Of String, String),
                                      ByRef DBConnection As clsDBConnection)

        ' The approver is checked only when the organisation uses selectable approvers and the
        ' row's status is "1".
        If dc_loginOGM.Item(OGM.iSelectShonin).Equals("1") = True And
           clsCommon.DBNull2String(row(MSD.lOrderStatus)).Equals("1") = True Then
            If row(column).Equals("") = True Then
                tempMSG = "%DataCheck_Msg_Err051%"
            Else
                'ADM問合せ
                Dim dbADM As New clsDataTable(ADM.tableName, DBConnection)
                Dim dcADMselect As New Dictionary(Of String, String)
                dcADMselect.Add(ADM.sOrgaID, dc_loginADM.Item(ADM.sOrgaID))
                dcADMselect.Add(ADM.sSyainNo, row(column))
                Dim selectADMWhere As String = dbADM.createWhere(dcADMselect, False, True, True, False)

                '存在チェック
                If dbADM.DBSelectCount(selectADMWhere, False) < 1 Then
                    tempMSG = "%DataCheck_Msg_Err052%"
                Else
                    dbADM.DBSelect(selectADMWhere, "", "", Nothing, 0, True)
                    Dim dcCheckShonin As Dictionary(Of String, String) = dbADM.getRow2dc(Nothing)

                    ' An applicant not yet in ADM is treated as shonin. The dictionary is new
                    ' for each row, so Add does not clash.
                    If CheckADMFlg = False Then
                        dcCheckADM.Add(ADM.iCompetence, CStr(clsCommon.iCompetence.shonin))
                    End If
                    ' The applicant's competence must be in the operatable list of the approver's
                    ' competence.
                    If Not clsCommon.getOperatableCompList(CInt(dcCheckShonin.Item(ADM.iCompetence))).Contains(CInt(dcCheckADM.Item(ADM.iCompetence))) Then
                        tempMSG = "%DataCheck_Msg_Err053%"
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Haisoの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="dbList"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <param name="rowcount"></param>
    ''' <param name="DBConnection"></param>
    ''' <remarks></remarks>
    Protected Sub checkHaiso(ByRef tempMSG As String, ByVal dbList As List(Of Dictionary(Of String, String)), ByVal row As Dictionary(Of String, String), ByVal column As String, ByVal rowcount As Integer, ByRef DBConnection As clsDBConnection)

        '配送先フラグが有効の場合
        If dc_loginOGM.Item(OGM.iHaiso).Equals("1") = True Then

            ' With the delivery flag on, a code is required only for status-1 rows. A given code
            ' must exist for the organisation.
            If row(MSD.sHaisoCode).Equals("") Then
                '配送先フラグが有効なら、申請・注文時は必須
                If row(MSD.lOrderStatus).Equals("1") = True Then
                    tempMSG = "%DataCheck_Msg_Err072%"
                End If
            Else
                'コードがあれば、存在を確認する。
                Dim dcWhere As New Dictionary(Of String, String)

                dcWhere.Add(tblHaiso.sOrgaID, row(MSD.sOrgaID))
                dcWhere.Add(tblHaiso.sHaisoCode, row(MSD.sHaisoCode))

                Dim dbHaiso As New clsDataTable(tblHaiso.tableName, DBConnection)

                If dbHaiso.DBSelectCount(dbHaiso.createWhere(dcWhere, False, True, True, False), True) < 1 Then
                    tempMSG = "%DataCheck_Msg_Err054%"
                End If

            End If
        Else
            '配送先を使用しない場合
            dbList(rowcount)(column) = ""
        End If

    End Sub

    ''' <summary>
    ''' Haisoの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    Protected Sub checkHaisoValues(ByRef tempMSG As String,
                                   ByVal row As Dictionary(Of String, String),
                                   ByVal column As String)

        Dim listValueExt As New List(Of String)
        ' HaisoInputMax is split on "|" in this order: name, send name, postal code, address 1 to
        ' 3, contact. With "40|30|...", sHaisoName is limited to 40 characters.
        listValueExt.AddRange(clsSettingXML._dcXMLValue(ConfigKeys.HaisoInputMax).Split("|"))

        Dim intMax As Integer = 100
        Select Case column
            Case MSD.sHaisoName
                If Not IsNothing(listValueExt(0)) Then
                    ' The string part is converted implicitly to Integer. A non-numeric part, or
                    ' too few parts, throws into the caller's Try.
                    intMax = listValueExt(0)
                End If
            Case MSD.sHaisoSendName
                If Not IsNothing(listValueExt(1)) Then
                    intMax = listValueExt(1)
                End If
            Case MSD.sHaisoYubin
                If Not IsNothing(listValueExt(2)) Then
                    intMax = listValueExt(2)
                End If
            Case MSD.sHaisoAdd1
                If Not IsNothing(listValueExt(3)) Then
                    intMax = listValueExt(3)
                End If
            Case MSD.sHaisoAdd2
                If Not IsNothing(listValueExt(4)) Then
                    intMax = listValueExt(4)
                End If
            Case MSD.sHaisoAdd3
                If Not IsNothing(listValueExt(5)) Then
                    intMax = listValueExt(5)
                End If
            Case MSD.sHaisoContact
                If Not IsNothing(listValueExt(6)) Then
                    intMax = listValueExt(6)
                End If
        End Select

        ' The value length is compared with the limit, which is 100 unless the setting supplies
        ' one.
        tempMSG = checkSize(clsCommon.DBNull2String(row(column)).Length, intMax)

    End Sub

    ''' <summary>
    ''' Seikyuの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="dbList"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    ''' <param name="rowcount"></param>
    ''' <param name="DBConnection"></param>
    ''' <remarks></remarks>
    Protected Sub checkSeikyu(ByRef tempMSG As String, ByVal dbList As List(Of Dictionary(Of String, String)), ByVal row As Dictionary(Of String, String), ByVal column As String, ByVal rowcount As Integer, ByRef DBConnection As clsDBConnection)


        If dc_loginOGM.Item(OGM.iSeikyu).Equals("1") = True Then
            ' The billing code follows the same rules as the delivery code: required for status 1,
            ' and it must exist for the organisation.
            If row(MSD.sSeikyuCode).Equals("") Then
                '請求先フラグが有効なら、申請・注文時は必須
                If row(MSD.lOrderStatus).Equals("1") = True Then
                    tempMSG = "%DataCheck_Msg_Err073%"
                End If
            Else
                Dim dcWhere As New Dictionary(Of String, String)

                dcWhere.Add(tblSeikyu.sOrgaID, row(MSD.sOrgaID))
                dcWhere.Add(tblSeikyu.sSeikyuCode, row(MSD.sSeikyuCode))

                Dim dbSeikkyu As New clsDataTable(tblSeikyu.tableName, DBConnection)

                If dbSeikkyu.DBSelectCount(dbSeikkyu.createWhere(dcWhere, False, True, True, False), True) < 1 Then
                    tempMSG = "%DataCheck_Msg_Err055%"
                End If
            End If
        Else
            ' With the billing flag off, the code is cleared in the stored row.
            dbList(rowcount)(column) = ""
        End If

    End Sub

    ''' <summary>
    ''' Kigawariの処理
    ''' </summary>
    ''' <param name="tempMSG"></param>
    ''' <param name="row"></param>
    ''' <param name="column"></param>
    Protected Sub checkKigawari(ByRef tempMSG As String,
                                ByVal row As Dictionary(Of String, String),
                                ByVal column As String)

        Try
            ' Only kanri, seisaku and dairiKanri may set kigawari. Everyone else may send only "0"
            ' or blank.
            If Not (Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.kanri) Or
                    Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.seisaku) Or
                    Integer.Parse(dc_loginADM.Item(ADM.iCompetence)).Equals(clsCommon.iCompetence.dairiKanri)) Then

                If row(column).Equals("0") = False And
                    row(column).Equals("") = False Then
                    tempMSG = "%DataCheck_Msg_Err056%"
                End If
            Else
                ' For those three competences the value is required and must be "0" or "1".
                Select Case row(column)
                    Case "0", "1"
                        'なにもしない
                    Case ""
                        tempMSG = "%DataCheck_Msg_Err006%"
                    Case Else
                        tempMSG = "%DataCheck_Msg_Err007%"
                        tempMSG &= "%DataCheck_Msg_Err030%[%DataCheck_Msg_Err057%]"
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ルビの調整
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <param name="row"></param>
    Protected Sub settingRubi(ByRef dbList As List(Of Dictionary(Of String, String)),
                              ByVal row As Dictionary(Of String, String),
                              ByVal rowCount As Integer)

        ' Both settings are parsed with Integer.Parse; a non-numeric value throws into the
        ' caller's Try.
        Dim intModeOfRubi As Integer = Integer.Parse(dc_loginOGM.Item(OGM.iModeOfRubi))
        Dim intSizeOfRubi As Integer = Integer.Parse(dc_loginOGM.Item(OGM.iSizeOfRubi))
        Dim format As String = ""
        Dim boolMono As Boolean = False
        '単一ルビチェック
        If clsCommon.isFormatMonoRubi(row, format) Then boolMono = True

        'ルビの調整
        Select Case intModeOfRubi
            Case clsCommon.RUBI_MODE.MONO

                ' In single-ruby mode, ruby that is not in the single format is cleared from the
                ' stored row.
                If boolMono = True Then
                    '単一ルビ使用なので処理なし
                Else
                    dbList(rowCount).Item(MSD.sRubiSei) = ""
                    dbList(rowCount).Item(MSD.sRubiMei) = ""
                End If

            Case Else
                '単一ルビの場合は更新処理は行わない
                clsCommon.unFormatRubi(boolMono, dbList.Item(rowCount).Item(MSD.sRubiSei), dbList.Item(rowCount).Item(MSD.sRubiMei), row)
                '文字数設定
                clsCommon.formatRubiString(intModeOfRubi, dbList.Item(rowCount).Item(MSD.sRubiSei), dbList.Item(rowCount).Item(MSD.sRubiMei), row, intSizeOfRubi)
        End Select

    End Sub

    ''' <summary>
    ''' MSD項目用チェック調整
    ''' </summary>
    ''' <param name="tempColumnMSG"></param>
    ''' <param name="row"></param>
    Public Sub checkPrimaryColumn(ByRef tempColumnMSG As String, ByRef row As Dictionary(Of String, String))
        ' MSDテーブルへの必須項目
        Dim listMust() As String = {MSD.sOrgaID, MSD.sSyainNo, MSD.sMeishiNo, MSD.lKigawari, MSD.lPrintSide, MSD.lPatternID, MSD.lOrderStatus}

        ' Seven columns are required. Each missing one adds a four-line block, so two missing
        ' columns give two blocks.
        For Each item As String In listMust
            If Not row.Keys.Contains(item) Then
                tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_Header%" & vbCrLf
                tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_Msg_Err117%" & vbCrLf
                tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & item & vbCrLf
                tempColumnMSG &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName(MSD.tableName, item) & vbCrLf
            End If
        Next
    End Sub

    ''' <summary>
    ''' 画像の場合の拡張子チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Function checkImage(ByRef tempMSG As String, _
                                  ByVal row As Dictionary(Of String, String), _
                                  ByVal column As String)

        If row(column) <> "" Then
            Dim listExt As New List(Of String)
            Dim BoolFlag As Boolean = False
            ' IMAGE_EXTENSION is split on "|". A value passes when it contains any listed
            ' extension, so "logo.png" passes when png is listed.
            listExt.AddRange(clsSettingXML._dcXMLValue(ConfigKeys.IMAGE_EXTENSION).Split("|"))
            For Each strExt As String In listExt
                If row(column).Contains(strExt) Then
                    BoolFlag = True
                    Exit For
                End If
            Next
            If Not BoolFlag Then
                tempMSG = "拡張子が見つからないか指定できない拡張子が入力されています。"
                ' The message lists the allowed extensions with "|" replaced by ",".
                tempMSG &= "入力可能な拡張子[" & clsSettingXML._dcXMLValue(ConfigKeys.IMAGE_EXTENSION).Replace("|", ",") & "]"
            End If
        End If
    End Function

    ''' <summary>
    ''' MSD用WHERE句作成
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function createPageWhere_Edit_ChangeSyain(ByVal dbList As clsDataTable) As String
        Dim whereSql As String = ""

        ' As in createPageWhere, no condition can be built without login data.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
            Return whereSql
        End If

        '検索
        Dim dbEditChangeSyainList As clsDataTable = New clsDataTable(tblEditChangeSyainList.tablename, Nothing)
        Dim dcWhere As New Dictionary(Of String, String)
        dcWhere.Add(OGM.sOrgaID, dc_loginOGM.Item(OGM.sOrgaID))                             '企業IDは使用者のもの
        dcWhere.Add(ADM.sSyainNo, dc_loginADM.Item(ADM.sSyainNo))                             '社員IDは使用者のもの
        ' Loads the edit-change list rows that belong to the login user's organisation and
        ' employee number.
        dbEditChangeSyainList.DBSelect(dbEditChangeSyainList.createWhere(dcWhere, False, True, True, False), "", "", Nothing, 0, True)

        Dim dbMSD As New clsMSDTable("", dbList.dbconnect)
        dbMSD.TableValue = dbList.TableValue

        Dim dcMSD As New Dictionary(Of String, String)
        Dim columnString As String = ""
        Dim selectWhere As String

        If Not dcMSD.ContainsKey(MSD.lPrintSide) Then
            dcMSD.Add(MSD.lPrintSide, "0")
        ElseIf dcMSD(MSD.lPrintSide) = "-1" Then
            dcMSD(MSD.lPrintSide) = ""
        End If
        ' The base condition is the front side within the login organisation.
        dcMSD.Add(MSD.sOrgaID, dc_loginOGM.Item(OGM.sOrgaID))

        Try
            If dcMSD(MSD.lKigawari) = "-1" Then
                dcMSD.Remove(MSD.lKigawari)
            End If
        Catch ex As Exception

        End Try

        selectWhere = dbMSD.createWhere(dcMSD, False, True, True, False)

        Dim boolComma As Boolean = True

        columnString &= "("
        For Each row As System.Data.DataRow In dbEditChangeSyainList.TableValue.Rows
            If boolComma = False Then
                columnString &= " OR "
            Else
                boolComma = False
            End If
            columnString &= "("
            ' Each list row becomes one (card number AND employee) pair, with quotes doubled. Two
            ' rows give ((...) OR (...)).
            columnString &= "MSD.sMeishiNo='" & row(tblEditChangeSyainList.sEdit_MeishiNo).ToString.Replace("'", "''") & "'"
            columnString &= " AND "
            columnString &= "MSD.sSyainNo='" & row(tblEditChangeSyainList.sEdit_SyainNo).ToString.Replace("'", "''") & "'"

            columnString &= ")"
        Next
        ' An empty list matches no card.
        If boolComma Then columnString &= "1 = 0"

        columnString &= ")"

        ' columnString always contains at least its brackets, so it is always joined.
        If columnString.Length > 0 Then
            If selectWhere.Length > 0 Then
                selectWhere &= " AND "
            End If
            selectWhere &= columnString
        End If
        If selectWhere.Length > 0 Then
            selectWhere &= " AND "
        End If
        '001131 リファレンスを除外する
        selectWhere &= "MSD." & MSD.sSyainNo & " <> 'reference'"

        clsLog.Debug("createPageWhere_Edit_ChangeSyain = " & selectWhere, Nothing)
        whereSql = selectWhere

        Return whereSql
    End Function
End Class
