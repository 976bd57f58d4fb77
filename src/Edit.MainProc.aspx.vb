Imports System.Data.SqlClient
Imports System.Text

Public Partial Class Edit
    Inherits Master_PageBase

    ''' <summary>
    ''' mainPage処理開始
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()

        '原稿データが設定されているか
        isNewGNK = Not checkInputGenkoValues()
        ' isNewGNK is True when checkInputGenkoValues reports no manuscript values. The save modes
        ' (2, 6 to 13) read it further down and send the user to an error page with message 001
        ' and code 3.
        clsLog.Debug("原稿データが渡されているかどうか : " & isNewGNK.ToString)

        isNewMSD = False

        '名刺データテーブルクラス生成
        Dim dbMSD As New clsMSDTable("", DBConnection)
        ' newRow is a detached row with the card table's schema. initProc fills it, the mode
        ' branches may overwrite it, and makeHTML, set_UraSei and the session write all read it at
        ' the end. Mode 9 is the only path shown that adds it to dbMSD.
        Dim newRow As DataRow = dbMSD.TableValue.NewRow

        '裏刷りの場合発生するapplyJumpFlgを制御するための変数
        Dim applyJumpFlg As String = "false"

        ' Holds either "" or "checked" and is written into %showdisabled%. Mode 0 sets it when no
        ' card matches dcMSDKey and EditForm_showDisabledInitCheck is "1". Mode 1 sets it when the
        ' browser posted a showDisabled key.
        Dim showdisabled As String = ""

        Dim backPage As String = Me("backPage")
        ' The match is a case-insensitive substring test, and any hit replaces the whole value
        ' with the menu page. For example, "List.aspx?a=<SCRIPT>" lowercases to contain "script"
        ' and becomes "MenuOrderSystem.aspx". The loop keeps going after a hit, but the
        ' replacement contains none of the three words.
        Dim notAllowedElement As New List(Of String)
        notAllowedElement.Add("script")
        notAllowedElement.Add("onmouseover")
        notAllowedElement.Add("alert")
        For i As Integer = 0 To notAllowedElement.Count - 1
            If backPage.ToLower.Contains(notAllowedElement(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & backPage & "]")
                backPage = "MenuOrderSystem.aspx"
            End If
        Next

        '初期処理
        initProc(dbMSD, newRow)

        '2013/07/22 追加
        '編集連続遷移制御の場合　▼　かつ　編集遷移元:連続ならば
        '「restoreSerachURL」Dictionaryから・・・具体的にはbrowserDataを精査し、前回の状態を再現する。
        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") AndAlso _
           dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) AndAlso _
           _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") AndAlso _
           (_dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or _dc_loginOGM(OGM.iGaikinFlg).Equals("2")) AndAlso _
           Me("Edit_ChangeSyain_Mode").Equals("1") Then

            '外勤クラブ用名刺編集連続遷移処理
            'restoreSerachURLは最後のキーが社員番号であってlEditRRKCounterではないため分岐
            If browserData.ContainsKey("backPage_search") Then
                ' This runs only for the consecutive-edit flow: the EditChangeSyain setting is ON,
                ' the org flag is "1", iGaikinFlg is "1" or "2", and Edit_ChangeSyain_Mode is "1".
                ' An existing back URL is rebuilt from newRow; otherwise the flow restarts at its
                ' start page.
                browserData("backPage_search") = getBackURL_Edit_ChangeSyain(newRow)
            Else
                browserData("backPage_search") = "Edit_ChangeSyainStart.aspx"
            End If

        End If

        '編集区分６，７（参照）は遷移先が特殊となるため特別に分岐を行う

        searchListURL = IIf(Me("backPage_search").Equals(""), backPage, Me("backPage_search"))
        ' The chosen return URL gets the same word filter as backPage. When backPage_search is
        ' empty, the value came from backPage, which has already been filtered.
        For i As Integer = 0 To notAllowedElement.Count - 1
            If searchListURL.ToLower.Contains(notAllowedElement(i)) Then searchListURL = "MenuOrderSystem.aspx"
        Next

        ' This is the last fallback. If both backPage_search and backPage are empty, the list
        ' return becomes Edit_SearchMSD.aspx.
        searchListURL = IIf(searchListURL.Equals(""), "Edit_SearchMSD.aspx", searchListURL)

        clsLog.Debug("検索一覧戻り先URL : " & searchListURL)

        ' The URL is HTML-encoded before it goes into the template, so characters like & or "
        ' cannot break the surrounding markup.
        setReplace_Value("%backPage_search%", System.Web.HttpUtility.HtmlEncode(searchListURL))

        ' setBackURL and reURL run only after searchListURL has been settled and written into the
        ' template.
        setBackURL()

        reURL()

        '外勤クラブ:編集連続遷移処理
        set_Edit_ChangeSyain(newRow)

        '編集区分による分岐
        '編集区分が「参照」のとき以外、Tokenを行う。

        If Not (Me("Edit_Mode").Equals("0") Or _
                Me("Edit_Mode").Equals("1") Or _
                Me("Edit_Mode").Equals("3") Or _
                Me("Edit_Mode").Equals("4") Or _
                Me("Edit_Mode").Equals("5")) Then
            ' Modes 0, 1, 3, 4 and 5 skip the token check. Every other Edit_Mode value, including
            ' unknown ones, is checked before any save work below.
            clsLog.Debug("Token確認")
            check_EditToken()
        End If
        '次のForm内でTokenが生成されている必要があるため、このコールが必要である。
        set_EditToken()

        ' Stays empty unless both DratatiaFuto and OGMGaikinAdd are ON and iGaikinFlg is "4". In
        ' that case the posted hdn_txtPatternID is echoed back HTML-encoded in a hidden input.
        Dim extraHidden As String = String.Empty

        '追加画面　外勤クラブの場合　依頼
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") _
                And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") _
                Then
            If _dc_loginOGM(OGM.iGaikinFlg) = "4" Then
                'オーダー制御（場所、オプション区分）用キー　隠し項目
                extraHidden = "<input type=""hidden"" name=""hdn_txtPatternID"" id=""hdn_txtPatternID"" value=""" & System.Web.HttpUtility.HtmlEncode(Me("hdn_txtPatternID")) & """>"
            End If
        End If

        ' The placeholder is always replaced, with "" when no hidden field applies, so the raw
        ' marker never reaches the page.
        setReplace_Value("%hidden_txtPatternID%", extraHidden)

        ' The first Select does per-mode data work. Modes 3, 4 and 5 have empty branches here, and
        ' values matching no Case fall through untouched.
        Select Case Me("Edit_Mode")
            Case "0"
                '編集区分が「編集」モードの時の処理
                clsLog.Debug("編集画面表示")

                'clsSettingXMLの「EditForm_showDisabledInitCheck」が１の時は、名刺が無ければ
                '「使用不可の事業所を表示する」にチェックを入れた状態とする。
                If clsSettingXML._dcXMLValue(ConfigKeys.EditForm_showDisabledInitCheck).Equals("1") Then
                    ' Counts stored cards for the current key. Zero means this card has never been
                    ' saved.
                    Dim msdCount As Integer = dbMSD.DBSelectCount(dbMSD.createWhere(dcMSDKey))
                    clsLog.Debug("msdCount : " & msdCount.ToString)
                    If msdCount = 0 Then
                        showdisabled = "checked"
                    End If
                End If

                ' Auto-submission branch. It acts only for iGaikinFlg "3" on the front side
                ' (lPrintSide "0").
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                    '自動入稿の場合　編集区分の判定
                    If _dc_loginOGM(OGM.iGaikinFlg) = "3" And newRow(MSD.lPrintSide) = "0" Then

                        Dim dcMSDdefaultValue As New Dictionary(Of String, String)
                        '初期値作成
                        Dim addressA3 = newRow(MSD.sNameSei) & If(newRow(MSD.sNameMei).ToString.Length > 0, "　" & newRow(MSD.sNameMei).ToString, "")
                        setRowMSD2dcMSD(newRow, dcMSDdefaultValue)

                        '登録用キー生成
                        Dim dcKey As New Dictionary(Of String, String)
                        ' The existence key pins lKigawari to "0" and leaves out the print side.
                        ' Any side of the base card therefore counts as existing.
                        dcKey.Add(MSD.sOrgaID, newRow(MSD.sOrgaID))
                        dcKey.Add(MSD.sSyainNo, newRow(MSD.sSyainNo))
                        dcKey.Add(MSD.sMeishiNo, newRow(MSD.sMeishiNo))
                        dcKey.Add(MSD.lKigawari, "0")

                        '登録用データ作成
                        If dbMSD.DBSelectCount(dbMSD.createWhere(dcKey)) = 0 Then
                            '指定の名刺がないためデフォルト値の設定を行う。
                            dcMSDdefaultValue.Add(MSD.sAddressA3, addressA3)
                            ' With no stored card, the name moves into sAddressA3, and the name
                            ' fields and e-mail are blanked in the defaults.
                            dcMSDdefaultValue.Add(MSD.sNameSei, "")
                            dcMSDdefaultValue.Add(MSD.sNameMei, "")
                            dcMSDdefaultValue.Add(MSD.sEmail, "")
                        End If

                        '初期値設定
                        setRowMSD2dcMSD(newRow, dcMSDdefaultValue)
                    End If
                End If

            ' Mode 14 only logs here. Its reference-copy work is in the second Select.
            Case "14"
                '編集区分が「参照後編集」モードの時の処理
                clsLog.Debug("刷面変更")

            ' Preview update. Nothing is written to the database in this branch.
            Case "1"
                '編集区分が「プレビュー更新」モードの時の処理
                clsLog.Debug("プレビュー更新")

                '使用不可の事業所を表示する
                If browserData.ContainsKey("showDisabled") Then
                    ' Only the presence of the key matters; its value is not read.
                    showdisabled = "checked"
                End If

                '名刺保存日時の設定
                dbMSD.TableValue.Rows(0).Item(MSD.dSCDAY) = Format(Date.Now, "yyyy/MM/dd HH:mm:ss")

                '画像存在チェック　更新対象の場合
                Dim dcMSD As Dictionary(Of String, String) = dbMSD.getRow2dc()

                ' Checks the four selectable-part image slots in order, passing the slot number 1
                ' to 4 together with its column.
                SentakuImgExistCheck(newRow, dcMSD, 1, MSD.sPartsSentaku1)
                SentakuImgExistCheck(newRow, dcMSD, 2, MSD.sPartsSentaku2)
                SentakuImgExistCheck(newRow, dcMSD, 3, MSD.sPartsSentaku3)
                SentakuImgExistCheck(newRow, dcMSD, 4, MSD.sPartsSentaku4)

            ' Save modes. dbMSD must already hold a row here, or Rows(0) below throws.
            Case "2", "7", "6", "8", "9", "10", "11", "12", "13"
                '編集区分が「保存時」モードの時の処理
                clsLog.Debug("名刺情報登録")

                '原稿データがない場合のエラー　共通メソッド
                If isNewGNK Then
                    'エラーメッセージ ログ
                    Edit_SendErrPage("%Edit_Msg_Error001%", 3)
                End If

                '名刺保存日時の設定
                dbMSD.TableValue.Rows(0).Item(MSD.dSCDAY) = Format(Date.Now, "yyyy/MM/dd HH:mm:ss")

                'javascript上にて生成された取得判定値の設定
                '社員が入力できる場合ならば取得判定値を設定する。
                clsLog.Debug("企業字取り設定 : " & _dc_loginOGM(OGM.iJidori))

                '企業字取りがONならば、常に取得判定を１にする。
                If _dc_loginOGM(OGM.iJidori) = 1 Then
                    ' When the org's jidori flag is 1, only a DBNull sJidori is filled with "0".
                    ' Any value already present is kept as it is.
                    If dbMSD.TableValue.Rows(0).Item(MSD.sJidori) Is DBNull.Value Then
                        dbMSD.TableValue.Rows(0).Item(MSD.sJidori) = "0"
                    End If
                End If


                '裏刷りの重複防止を行う。
                Dim tmp_sidex As Object = dbMSD.TableValue.Rows(0).Item(MSD.lPrintSide)
                ' Side and paper mode are captured before saving. tmp_printmodex keeps the
                ' original mode even if the row is switched to single-sided below. For example,
                ' front side, mode 1, no back row: the row is saved as mode 0, but tmp_printmodex
                ' stays 1, so the later back-row delete check is skipped.
                Dim tmp_printmodex = dbMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE)

                ' Key of the matching back side: the same org, employee, card number and kigawari,
                ' with lPrintSide forced to "1".
                Dim dcMSDKey_ura As New Dictionary(Of String, String)
                dcMSDKey_ura.Add(MSD.sOrgaID, dbMSD.TableValue.Rows(0)(MSD.sOrgaID))
                dcMSDKey_ura.Add(MSD.sSyainNo, dbMSD.TableValue.Rows(0)(MSD.sSyainNo))
                dcMSDKey_ura.Add(MSD.sMeishiNo, dbMSD.TableValue.Rows(0)(MSD.sMeishiNo))
                dcMSDKey_ura.Add(MSD.lKigawari, dbMSD.TableValue.Rows(0)(MSD.lKigawari))
                dcMSDKey_ura.Add(MSD.lPrintSide, "1")

                ' Only front-side saves touch paper mode or the back row. Back-side saves (1) skip
                ' both blocks.
                If tmp_sidex = 0 Then
                    '表面の時
                    Dim dbMSDa = New clsMSDTable("", DBConnection)
                    If tmp_printmodex = 0 Then
                        '片面の時
                    Else
                        '両面の時
                        Dim uraCount As Integer = dbMSDa.DBSelectCount(dbMSDa.createWhere(dcMSDKey_ura))
                        ' A double-sided front card with no back row is stored as single-sided
                        ' ("0").
                        If uraCount = 0 Then
                            '裏面データがない場合片面に変更
                            dbMSD.TableValue.Rows(0).Item(MSD.lPAPR_MODE) = "0"
                        End If
                    End If
                End If

                ' The card save and the follow-up writes below are committed or rolled back
                ' together at the end, based on blnResult.
                dbMSD.DBBeginTransaction()

                ' If the upsert fails, control jumps to the Else at the end of this If. There,
                ' only dbMSD is rolled back, because no other table has been opened yet.
                If dbMSD.DBMSDUpsert(cKey, True) Then
                    clsLog.Debug("登録成功")

                    ' Starts True, and each later step ANDs its own outcome into it. A single
                    ' False rolls back every open transaction.
                    Dim blnResult As Boolean = True

                    If tmp_sidex = 0 Then
                        '表面の時
                        Dim dbMSDa = New clsMSDTable("", dbMSD.dbconnect)
                        ' Built on dbMSD's connection rather than DBConnection, so the delete runs
                        ' alongside the pending card save.
                        If tmp_printmodex = 0 Then
                            '片面の時
                            Dim uraCount As Integer = dbMSDa.DBSelectCount(dbMSDa.createWhere(dcMSDKey_ura))
                            ' When a front card is saved as single-sided and exactly one back row
                            ' exists, that back row is deleted. The delete result becomes
                            ' blnResult.
                            If uraCount = 1 Then
                                '表面登録時裏面が存在する場合
                                '裏面データ削除
                                blnResult = dbMSDa.DBDeleteUra(New clsDataTable(MSD.tableName, dbMSD.dbconnect).createWhere(dcMSDKey_ura))
                            End If

                        End If
                    End If

                    ' Auto-insert runs only when both settings are ON, the org's iAutoInsertFlg is
                    ' "1" and the saved side is the front. Its outcome does not feed blnResult.
                    If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsert).Equals("ON") Then
                        If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsertUraAutoSave).Equals("ON") Then
                            If _dc_loginOGM(OGM.iAutoInsertFlg) = "1" Then
                                If tmp_sidex = 0 Then
                                    AutoInsertProc(dbMSD, True)
                                End If
                            End If
                        End If
                    End If

                    ' The employee-table transaction is opened on the shared connection in every
                    ' save. It is committed or rolled back with the others even when no update
                    ' runs.
                    Dim dbADM As New clsDataTable(ADM.tableName, dbMSD.dbconnect)
                    dbADM.DBBeginTransaction()

                    ' The office-code update runs only when ADMNewAddLink is ON and the org has
                    ' lADMNewADDLink set to "1".
                    If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") AndAlso _
                        Me.dc_loginOGM.ContainsKey(OGM.lADMNewADDLink) AndAlso _
                        Me.dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then

                        If blnResult Then

                            clsLog.Debug("社員マスタ オフィスコードを更新")

                            ' bln_willUpdate stays False unless exactly one employee row matches.
                            ' With zero or several matches, blnResult turns False and the whole
                            ' save, including the card, is rolled back.
                            Dim bln_willUpdate As Boolean = False
                            Dim dc_willUpdate_key As New Dictionary(Of String, String)
                            dc_willUpdate_key.Add(ADM.sSyainNo, dbMSD.TableValue.Rows(0).Item(ADM.sSyainNo))
                            dc_willUpdate_key.Add(ADM.sOrgaID, dbMSD.TableValue.Rows(0).Item(ADM.sOrgaID))
                            Dim str_willUpdate_where = dbADM.createWhere(dc_willUpdate_key)
                            Dim dt_willUpdate As DataTable = dbADM.DBSelect(str_willUpdate_where)

                            If dt_willUpdate.Rows.Count = 1 Then
                                ' The office code comes from the posted browserData and passes
                                ' through clsCommon.sqlStrFilter before it is written.
                                dt_willUpdate.Rows(0).Item(ADM.sOfficeCode) = clsCommon.sqlStrFilter(browserData(tblADMlinkADR.sOfficeCode))
                                bln_willUpdate = dbADM.DBUpdate(str_willUpdate_where, False, dt_willUpdate, True)
                                dc_willUpdate_key.Clear()
                            End If

                            blnResult = blnResult And bln_willUpdate

                            If blnResult Then
                                clsLog.Debug("社員マスタ オフィスコード更新成功")
                            Else
                                clsLog.Debug("社員マスタ オフィスコード更新失敗")
                            End If
                        End If

                    End If

                    ' Stays Nothing unless consecutive editing is active. Commit and rollback
                    ' check for Nothing before touching it.
                    Dim dbEditRRK As clsDataTable = Nothing
                    '2013/07/17 追加

                    '編集連続遷移処理制御情報テーブル 内容作成
                    If Me("Edit_ChangeSyain_Mode").Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
                        ' The same three-part condition is tested again below for the insert, so
                        ' table creation and insertion always go together.
                        If _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
                            dbEditRRK = New clsDataTable(tblEditChangeSyainList.tablename, dbMSD.dbconnect)
                        End If
                    End If

                    '編集連続遷移処理制御情報テーブル トランザクション開始
                    If dbEditRRK IsNot Nothing Then
                        dbEditRRK.DBBeginTransaction()
                    End If

                    '2013/07/17 追加

                    '編集連続遷移処理制御情報テーブル 登録処理
                    If Me("Edit_ChangeSyain_Mode").Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
                        If _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then

                            '登録用キーの設定と登録
                            If blnResult Then

                                ' The key joins the edited card (meishi, org, employee) with the
                                ' logged-in user's employee number and org.
                                clsLog.Debug("名刺連続編集テーブル 名刺編集情報登録")

                                '登録用データの設定
                                Dim bln_willInsert As Boolean = False
                                Dim dc_willUpdate_key As New Dictionary(Of String, String)
                                dc_willUpdate_key.Add(tblEditChangeSyainList.sEdit_MeishiNo, dbMSD.TableValue.Rows(0).Item(MSD.sMeishiNo))
                                dc_willUpdate_key.Add(tblEditChangeSyainList.sEdit_OrgaID, dbMSD.TableValue.Rows(0).Item(MSD.sOrgaID))
                                dc_willUpdate_key.Add(tblEditChangeSyainList.sEdit_SyainNo, dbMSD.TableValue.Rows(0).Item(MSD.sSyainNo))
                                dc_willUpdate_key.Add(tblEditChangeSyainList.sSyainNo, dc_loginADM(ADM.sSyainNo))
                                dc_willUpdate_key.Add(tblEditChangeSyainList.sOrgaID, dc_loginOGM(OGM.sOrgaID))

                                'レコードの存在しているかどうかのチェック
                                Dim where As String = dbEditRRK.createWhere(dc_willUpdate_key)
                                ' A non-zero count means this card is already listed for the user.
                                ' That counts as success, and nothing is inserted.
                                Dim lEditRRKCnt As Integer = dbEditRRK.DBSelectCount(where)

                                If lEditRRKCnt <> 0 Then
                                    clsLog.Debug("lEditRRKCnt=" & lEditRRKCnt.ToString & " 登録済のため処理を終了")
                                    bln_willInsert = True
                                Else
                                    clsLog.Debug("lEditRRKCnt=" & lEditRRKCnt.ToString)

                                    '編集連続遷移処理制御情報テーブル用データ作成
                                    Dim dcEditRRK As New Dictionary(Of String, String)(dc_willUpdate_key)

                                    '削除後追加キー　ここから
                                    dc_willUpdate_key.Clear()

                                    ' Counts every entry the logged-in user has. The new lNo is
                                    ' that count plus one, so a user with 3 entries gets lNo "4".
                                    dc_willUpdate_key.Add(tblEditChangeSyainList.sSyainNo, dc_loginADM(ADM.sSyainNo))
                                    dc_willUpdate_key.Add(tblEditChangeSyainList.sOrgaID, dc_loginOGM(OGM.sOrgaID))

                                    where = dbEditRRK.createWhere(dc_willUpdate_key)
                                    lEditRRKCnt = dbEditRRK.DBSelectCount(where)

                                    dcEditRRK.Add(tblEditChangeSyainList.lNo, (lEditRRKCnt + 1).ToString)

                                    ' Every column of the table is filled from dcEditRRK by name.
                                    ' Each column must have an entry, since the dictionary indexer
                                    ' throws for a missing key.
                                    Dim newRow_EditRRK As DataRow = dbEditRRK.TableValue.NewRow

                                    For Each clm As DataColumn In dbEditRRK.TableValue.Columns
                                        newRow_EditRRK(clm) = CTypeDynamic(dcEditRRK(clm.ColumnName), clm.DataType)
                                    Next

                                    dbEditRRK.TableValue.Rows.Add(newRow_EditRRK)

                                    ' The insert outcome is ANDed into blnResult, so a failed
                                    ' insert rolls back the card save as well.
                                    bln_willInsert = dbEditRRK.DBInsert()
                                End If

                                blnResult = blnResult And bln_willInsert

                                If blnResult Then
                                    clsLog.Debug("名刺連続編集テーブル 登録成功")
                                Else
                                    clsLog.Debug("名刺連続編集テーブル 登録失敗")
                                End If
                            End If
                        End If
                    End If

                    '2018/10/01 追加 マスタ整備
                    Dim dbMSD_BELNEZABusho As New clsMSDTable("", dbMSD.dbconnect)
                    ' Becomes True only after the back row has been rewritten. It gates the commit
                    ' or rollback of dbMSD_BELNEZABusho below.
                    Dim bln_UraUpdate As Boolean = False
                    clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster)=" & clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster))
                    clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Uramen)=" & clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Uramen))
                    ' Both department-master settings must be "1", and the org must use the
                    ' department master (iBushoMaster "1").
                    If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") And clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_Uramen).Equals("1") Then
                        '裏面部署設定有り、裏面具備ありの場合

                        clsLog.Debug("_dc_loginOGM(OGM.iBushoMaster)=" & _dc_loginOGM(OGM.iBushoMaster))
                        If _dc_loginOGM(OGM.iBushoMaster).Equals("1") Then
                            '企業部署マスター利用グループ

                            clsLog.Debug("dbMSD.TableValue.Rows(0).Item(MSD.lPrintSide)=" & dbMSD.TableValue.Rows(0).Item(MSD.lPrintSide))
                            clsLog.Debug("dbMSD.TableValue.Rows(0).Item(MSD.sBusho)=" & dbMSD.TableValue.Rows(0).Item(MSD.sBusho))
                            ' Only a front-side row that has a non-empty department sends that
                            ' department to its back row.
                            If dbMSD.TableValue.Rows(0).Item(MSD.lPrintSide) = 0 And dbMSD.TableValue.Rows(0).Item(MSD.sBusho).ToString.Length > 0 Then

                                '2018/10/01 追加 マスタ整備
                                dbMSD_BELNEZABusho.DBBeginTransaction()

                                '名刺テーブルの裏面データ再取得
                                If tmp_sidex = 0 Then
                                    '表面登録の時
                                    Dim cnt As Integer = dbMSD_BELNEZABusho.DBSelectCount(dbMSD_BELNEZABusho.createWhere(dcMSDKey_ura))
                                    ' The back row must exist exactly once. It is reloaded, given
                                    ' the front department through TGS_UramenBusho_SetDataRow, and
                                    ' upserted. bln_UraUpdate is set once the upsert has been
                                    ' issued.
                                    If cnt = 1 Then
                                        dbMSD_BELNEZABusho.DBSelect(dbMSD_BELNEZABusho.createWhere(dcMSDKey_ura))
                                        '裏面部署登録処理
                                        TGS_UramenBusho_SetDataRow(dbMSD_BELNEZABusho.TableValue.Rows(0), dbMSD.TableValue.Rows(0).Item(MSD.sBusho))
                                        dbMSD_BELNEZABusho.DBMSDUpsert(cKey, True)
                                        bln_UraUpdate = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The commit order is card, employee, consecutive-edit list, then back-side
                    ' department. Rollback mirrors the same set.
                    If blnResult Then
                        dbMSD.DBCommit()
                        dbADM.DBCommit()
                        If dbEditRRK IsNot Nothing Then
                            dbEditRRK.DBCommit()
                        End If
                        If bln_UraUpdate Then
                            '2018/10/01 追加 マスタ整備
                            dbMSD_BELNEZABusho.DBCommit()
                        End If
                    Else
                        dbMSD.DBRollBack()
                        dbADM.DBRollBack()
                        If dbEditRRK IsNot Nothing Then
                            dbEditRRK.DBRollBack()
                        End If
                        If bln_UraUpdate Then
                            '2018/10/01 追加 マスタ整備
                            dbMSD_BELNEZABusho.DBRollBack()
                        End If
                        ' After rolling back, the user goes to the generic error page with the
                        ' menu as the return target. Response.Redirect ends the current response.
                        Response.Redirect(clsWebCommon.SendErrPage("%Master_Page_Message001%", "MenuOrderSystem.aspx"))
                    End If

                Else
                    ' A failed card upsert rolls back only dbMSD, since the other tables were
                    ' never opened on this path.
                    clsLog.Debug("登録失敗")

                    dbMSD.DBRollBack()
                    Response.Redirect(clsWebCommon.SendErrPage("%Master_Page_Message001%", "MenuOrderSystem.aspx"))

                End If

            Case "3"
                '編集区分が「保存し、参照先として保存」モードの時の処理

            Case "4"
                '編集区分が「保存し、編集先として保存」モードの時の処理

            Case "5"
                '編集区分が「保存し、新規更新」モードの時の処理

        End Select

        ' Navigation after saving. Modes 7 and 13 set this path, while mode 8 redirects directly.
        ' Mode 6 and the other modes leave it empty and render the edit page again.
        Dim redirectPath As String = ""
        Select Case Me("Edit_Mode")
            Case "6", "7", "8", "9", "10", "11", "13"

                If Me("Edit_Mode").Equals("6") Then
                    clsLog.Debug("保存後名刺注文情報入力画面へ")

                    ' Mode 6 does not redirect. It only sets the flag that the rendered page reads
                    ' through %applyJumpFlg%.
                    applyJumpFlg = "true"
                End If

                If Me("Edit_Mode").Equals("7") Then
                    clsLog.Debug("保存後名刺参照検索画面へ")

                    redirectPath = "Edit_SearchRefMSD.aspx?hiddenApplyFlg=" & Me("hiddenApplyFlg")
                End If

                If Me("Edit_Mode").Equals("8") Then
                    clsLog.Debug("保存後名刺一覧画面へ")

                    ' Mode 8 returns to the filtered list URL, which falls back to
                    ' Edit_SearchMSD.aspx, and the response ends here.
                    redirectPath = searchListURL

                    Response.Redirect(redirectPath)

                End If

                If Me("Edit_Mode").Equals("9") Then
                    clsLog.Debug("保存後反対の刷面の編集へと移行")

                    ' Flips the side in the shared key: "0" becomes "1", and any other value
                    ' becomes "0". This affects the error check and the session rows written at
                    ' the end.
                    If dcMSDKey(MSD.lPrintSide).Equals("0") Then
                        dcMSDKey(MSD.lPrintSide) = "1"
                    Else
                        dcMSDKey(MSD.lPrintSide) = "0"
                    End If


                    ' If the opposite side has not been stored, insertMSDValue prepares it.
                    ' Otherwise that side is loaded into newRow, and newRow becomes dbMSD's only
                    ' row.
                    If dbMSD.DBSelectCount(dbMSD.createWhere(dcMSDKey)) <= 0 Then
                        insertMSDValue(dbMSD, newRow)
                    Else
                        dbMSD.DBSelect(dbMSD.createWhere(dcMSDKey))
                        setRowMSD2dcMSD(newRow, dbMSD.getRow2dc)
                        dbMSD.TableValue.Rows.Clear()
                        dbMSD.TableValue.Rows.Add(newRow)
                    End If

                    'javascriptブロックを編集
                    Dim sb As StringBuilder = New StringBuilder
                    sb.AppendLine()
                    If newRow(MSD.sGaiji).ToString.Length > 0 Then
                        ' sGaiji holds entries separated by "|", each with comma-separated fields.
                        ' Only the first field is used, as an element id suffix. For example,
                        ' "12,a|34,b" emits addClass calls for #ID_12 and #ID_34.
                        Dim strGaijiList() As String = newRow(MSD.sGaiji).ToString.Split("|")
                        For i As Integer = 0 To strGaijiList.Length - 1
                            Dim strGaijiData() As String = strGaijiList(i).Split(",")
                            sb.AppendLine("$('#ID_" & strGaijiData(0) & "').addClass('selectGaijiform');")
                        Next
                    End If

                    ' The same placeholder is set again after the Select from the final newRow.
                    setReplace_Value("%GAIJI_ADDCLASS%", sb.ToString)

                End If

                If Me("Edit_Mode").Equals("10") Then

                End If

                If Me("Edit_Mode").Equals("11") Then

                End If

                '保存後、外字選択画面へリダイレクト
                If Me("Edit_Mode").Equals("13") Then
                    clsLog.Debug("外字選択画面へ")

                    '刷面を暗号化し、各値をURLエンコードする。
                    Dim strSide As String = System.Uri.EscapeDataString(cKey.EncryptString(newRow(MSD.lPrintSide), ""))
                    ' The side is encrypted with cKey and then URL-escaped. The employee, card
                    ' number and kigawari are escaped from the request values as they arrived.
                    Dim strSyain As String = System.Uri.EscapeDataString(Me(MSD.sSyainNo))
                    Dim strMeishi As String = System.Uri.EscapeDataString(Me(MSD.sMeishiNo))
                    Dim strKigawari As String = System.Uri.EscapeDataString(Me(MSD.lKigawari))

                    redirectPath = "Edit_InputGaiji.aspx?lPrintSide=" & strSide & _
                                    "&sSyainNo=" & strSyain & _
                                    "&sMeishiNo=" & strMeishi & _
                                    "&lKigawari=" & strKigawari
                End If

                clsLog.Debug("redirectPath : " & redirectPath)

                If Not redirectPath.Equals("") Then
                    Dim getStr As String = String.Empty

                    ' Both paths built above already contain "?", so "&backPage_search=…" is
                    ' appended to them.
                    If redirectPath.IndexOf("?") = -1 Then
                        getStr &= "?"
                    Else
                        getStr &= "&"
                    End If

                    If Me("Edit_Mode") = "13" Then
                        ' Mode 13 forwards the escaped backPage_search. The other modes forward
                        ' backPage as it is.
                        getStr &= "backPage_search=" & System.Uri.EscapeDataString(Me("backPage_search"))
                    Else
                        getStr &= "backPage_search=" & Me("backPage")
                        clsLog.Debug("getStr : " & getStr)
                    End If

                    Response.Redirect(redirectPath & getStr)
                    Exit Select
                End If

            Case "0", "1", "3", "4", "5"

            Case "2"

            ' li_kagenTarget lists the columns that keep the current row's values rather than the
            ' referenced card's. These are the fixed personal fields, all table key columns and
            ' the NOTREFERENCE_COLUMN setting.
            Case "14"
                '入力規制により、入力された値を上書きし冗長を行う場合
                '冗長対象データを生成する。

                Dim dc_kagenData As New Dictionary(Of String, String)
                Dim li_kagenTarget As New List(Of String)

                dc_kagenData.Add(MSD.sNameSei, clsCommon.DBNull2String(newRow(MSD.sNameSei)))
                dc_kagenData.Add(MSD.sNameMei, clsCommon.DBNull2String(newRow(MSD.sNameMei)))
                li_kagenTarget.Add(MSD.sNameSei)
                li_kagenTarget.Add(MSD.sNameMei)

                dc_kagenData.Add(MSD.sRubiSei, clsCommon.DBNull2String(newRow(MSD.sRubiSei)))
                dc_kagenData.Add(MSD.sRubiMei, clsCommon.DBNull2String(newRow(MSD.sRubiMei)))
                li_kagenTarget.Add(MSD.sRubiSei)
                li_kagenTarget.Add(MSD.sRubiMei)

                dc_kagenData.Add(MSD.sGaiji, clsCommon.DBNull2String(newRow(MSD.sGaiji)))
                li_kagenTarget.Add(MSD.sGaiji)

                dc_kagenData.Add(MSD.sEmail, clsCommon.DBNull2String(newRow(MSD.sEmail)))
                li_kagenTarget.Add(MSD.sEmail)

                dc_kagenData.Add(MSD.sEmail2, clsCommon.DBNull2String(newRow(MSD.sEmail2)))
                li_kagenTarget.Add(MSD.sEmail2)

                dc_kagenData.Add(MSD.sEmail3, clsCommon.DBNull2String(newRow(MSD.sEmail3)))
                li_kagenTarget.Add(MSD.sEmail3)

                dc_kagenData.Add(MSD.lOrderStatus, clsCommon.DBNull2String(newRow(MSD.lOrderStatus)))
                li_kagenTarget.Add(MSD.lOrderStatus)

                dc_kagenData.Add(MSD.sKeitai, clsCommon.DBNull2String(newRow(MSD.sKeitai)))
                li_kagenTarget.Add(MSD.sKeitai)

                dc_kagenData.Add(MSD.sKeitai2, clsCommon.DBNull2String(newRow(MSD.sKeitai2)))
                li_kagenTarget.Add(MSD.sKeitai2)

                dc_kagenData.Add(MSD.sKeitai3, clsCommon.DBNull2String(newRow(MSD.sKeitai3)))
                li_kagenTarget.Add(MSD.sKeitai3)

                dc_kagenData.Add(MSD.lPAPR_MODE, clsCommon.DBNull2String(newRow(MSD.lPAPR_MODE)))
                li_kagenTarget.Add(MSD.lPAPR_MODE)

                '保存可能な全てのキーの追加
                For Each n As String In dbMSD.GetTableKey
                    ' Key columns are always protected, so copying from the reference never
                    ' changes which card this row identifies.
                    dc_kagenData.Add(n, CStr(newRow(n)))
                    li_kagenTarget.Add(n)
                Next

                ' An empty entry ends the loop rather than being skipped. For example, "" adds
                ' nothing, and "a,,b" adds only "a". A listed name already added above would make
                ' Add throw.
                Dim str_NOTREFERENCE_COLUMNs As String() = clsSettingXML._dcXMLValue(ConfigKeys.NOTREFERENCE_COLUMN).Split(",")
                For Each str_NOTREFERENCE_COLUMN As String In str_NOTREFERENCE_COLUMNs
                    If str_NOTREFERENCE_COLUMN.Equals("") Then
                        Exit For
                    End If
                    dc_kagenData.Add(str_NOTREFERENCE_COLUMN, clsCommon.DBNull2String(newRow(str_NOTREFERENCE_COLUMN)))
                    li_kagenTarget.Add(str_NOTREFERENCE_COLUMN)
                Next

                '参照元名刺の取得
                Dim dcMSD_key As New Dictionary(Of String, String)
                ' The referenced card is found from the encrypted request values, decrypted with
                ' cKey. It uses this row's print side, so the same side is copied.
                dcMSD_key.Add(MSD.sOrgaID, cKey.DecryptString(Me(MSD.sOrgaID), ""))
                dcMSD_key.Add(MSD.lPrintSide, newRow(MSD.lPrintSide))
                dcMSD_key.Add(MSD.sSyainNo, cKey.DecryptString(Me(MSD.sSyainNo), ""))
                dcMSD_key.Add(MSD.sMeishiNo, cKey.DecryptString(Me(MSD.sMeishiNo), ""))
                dcMSD_key.Add(MSD.lKigawari, cKey.DecryptString(Me(MSD.lKigawari), ""))
                Dim refDBMSD As New clsMSDTable("", DBConnection)
                refDBMSD.DBSelect(refDBMSD.createWhere(dcMSD_key))
                Dim refMSD As Dictionary(Of String, String) = refDBMSD.getRow2dc

                '「参照から上書きしない項目」による抑止
                '「clsSettingXML._dcXMLValue(ConfigKeys.EditForm_ReferenceColumn)」設定ファイルの中にある文字列をもつキーを
                'キーリストから削除する。
                If clsSettingXML._dcXMLValue(ConfigKeys.EditForm_ReferenceColumn).Length > 0 Then
                    ' Each column named in EditForm_ReferenceColumn is dropped from the protected
                    ' list and so gets overwritten from the reference. For example,
                    ' "sEmail,sKeitai" lets those two be copied. Exit For stops after one removal,
                    ' so the shifted indexes are never read.
                    Dim i As Long = 0
                    Dim j As Long = 0
                    Dim EditForm_ReferenceColumns() As String = Nothing
                    EditForm_ReferenceColumns = Split(clsSettingXML._dcXMLValue(ConfigKeys.EditForm_ReferenceColumn), ",")
                    For i = 0 To EditForm_ReferenceColumns.Count - 1
                        'MSD冗長対象リストの個数
                        For j = 0 To li_kagenTarget.Count - 1
                            '設定ファイルとマッチするならば削除する
                            If EditForm_ReferenceColumns(i) = li_kagenTarget(j) Then
                                'リスト中から削除
                                li_kagenTarget.Remove(li_kagenTarget(j))
                                Exit For
                            End If
                        Next
                    Next
                End If

                '以下、記載の項目のうち　EditForm_ReferenceColumnの設定により抑止を解除可能。
                '
                '   氏名
                '       姓  sNameSei
                '       名  sNameMei
                '   氏名（カナ）
                '       姓  sRubiSei
                '       名  sRubiMei
                '   外字　sGaiji
                '   E-mail
                '       PC　sEmail
                '       携帯 sEmail2
                '       携帯 sEmail3
                '   発注状態　lOrderStatus
                '   携帯電話
                '      携帯電話　sKeitai
                '      携帯電話　sKeitai2
                '      携帯電話　sKeitai3
                '   用紙モード　lPAPR_MODE

                '上で設定した抑止項目を参照データから消す。
                clsLog.Debug("参照から上書きしない項目一覧")

                ' Iterates over a copy of the keys, because removing from a dictionary while
                ' enumerating it throws.
                For Each key As String In New List(Of String)(refMSD.Keys)
                    If li_kagenTarget.Contains(key) Then
                        clsLog.Debug("   :  " & key)
                        refMSD.Remove(key)
                    End If
                Next

                '抑止項目を除く項目を参照データから作成する。
                clsLog.Debug("上記以外の項目の参照を行う。")
                ' refMSD now holds only unprotected columns, and those are applied onto newRow.
                setRowMSD2dcMSDForReference(newRow, refMSD)

                '保存時に名刺情報に保存日時を設定する。
                newRow.Item(MSD.dSCDAY) = Format(Date.Now, "yyyy/MM/dd HH:mm:ss")

            Case Else


        End Select


        'この場合Scriptを含んだ文字列が挿入される
        'スクリプトから生成される文字列をバインドするため最後に挿入
        '区切り文字として         | を使用する
        'ドロップダウンリスト生成

        Dim initdropdownItem As String = ""
        ' A dropdown is built only when a quotation is stored. Otherwise the placeholder is
        ' cleared.
        If newRow(MSD.sQuotation).ToString.Length > 0 Then
            initdropdownItem = initDropDownList(newRow(MSD.sQuotation))
        End If

        setReplace_Value("%INITDLLITEM%", initdropdownItem)

        'javascriptブロックを編集
        Dim sb_gaiji As StringBuilder = New StringBuilder
        sb_gaiji.AppendLine()
        ' This runs after every mode, so it reflects newRow after the mode 9 side switch or the
        ' mode 14 reference copy.
        If newRow(MSD.sGaiji).ToString.Length > 0 Then
            Dim strGaijiList() As String = newRow(MSD.sGaiji).ToString.Split("|")
            For i As Integer = 0 To strGaijiList.Length - 1
                Dim strGaijiData() As String = strGaijiList(i).Split(",")
                sb_gaiji.AppendLine("$('#ID_" & strGaijiData(0) & "').addClass('selectGaijiform');")
            Next
        End If

        setReplace_Value("%GAIJI_ADDCLASS%", sb_gaiji.ToString)

        '全編集区分の共通処理

        If Me("Edit_Mode") = "9" Or Me("Edit_Mode") = "14" Then
            'プレビュー時、強制的に両面設定
            newRow(MSD.lPAPR_MODE) = 1
        End If

        ' ON shows the filter section. Otherwise, HTML comment markers hide it.
        If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
            setReplace_Value("%S_FilterEditDdl%", "")
            setReplace_Value("%E_FilterEditDdl%", "")
        Else
            setReplace_Value("%S_FilterEditDdl%", "<!--")
            setReplace_Value("%E_FilterEditDdl%", "-->")
        End If
        ' Runs after the lPAPR_MODE override for modes 9 and 14, so it sees the final paper mode.
        set_UraSei(dbMSD, newRow)

        Dim keywordCheckStr_save As String = ""
        Dim keywordCheckStr_sidechange As String = ""
        Dim keywordCheckStr_order As String = ""

        'キーワードチェック対象ならば、
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormKeywordCheck).Length > 0 Then
            '　保存用チェックスクリプト生成
            '　注文時チェックスクリプト生成
            keywordCheckStr_save = clsCommon.set_KeywordCheck(dbMSD, newRow, dc_loginOGM)
            ' All three scripts start out the same. On the front side ("0"), the save and
            ' side-change checks are cleared, and only the order check remains.
            keywordCheckStr_sidechange = keywordCheckStr_save
            keywordCheckStr_order = keywordCheckStr_save
            If newRow(MSD.lPrintSide) = "0" Then
                keywordCheckStr_sidechange = ""
                keywordCheckStr_save = ""
                '　片面の場合、刷面変更時、保存時判定を行わない。
            Else
                '　両面の場合、注文画面遷移時と、刷面変更画面遷移時に判定を行う。

            End If
        End If
        ' The placeholders start with "//", so the whole JavaScript comment marker is replaced,
        ' either by the script or by nothing.
        setReplace_Value("//%KEYWORD_CHECK_SAVE%", keywordCheckStr_save)
        setReplace_Value("//%KEYWORD_CHECK_SIDECHANGE%", keywordCheckStr_sidechange)
        setReplace_Value("//%KEYWORD_CHECK_ORDER%", keywordCheckStr_order)

        ' "true" only in mode 6; every other mode writes "false".
        setReplace_Value("%applyJumpFlg%", applyJumpFlg)

        setReplace_Value("%showdisabled%", showdisabled)

        '共通HTML生成
        makeHTML(dbMSD, newRow)

        '編集区分がEDITで正規OGM_KEYなら
        If Not dcMSDKey(MSD.lPrintSide).Equals(dcPTM(PTM.iSide)) And Not dcMSDKey(MSD.sOrgaID).Equals(_dc_loginOGM(OGM.sOrgaID)) Then
            ' 裏マスタチェック
            Edit_SendErrPage("%Edit_Msg_Error002%" & vbCrLf & "%Edit_Msg_Error007%" & vbCrLf & "%Edit_Msg_Error008%", 1)

        End If

        ' Receives the side from the final newRow, after any switch in mode 9.
        set_BushoMasterSearch(newRow(MSD.lPrintSide))

        ' One session row is written for each entry of dcMSDKey, named "edit_" plus the key (for
        ' example "edit_sOrgaID"). The values reflect any side flip made in mode 9.
        Dim dbSession As New clsDataTable(tblSession.tableName, DBConnection)
        For Each keys As String In dcMSDKey.Keys
            Dim newRowSession As DataRow = dbSession.TableValue.NewRow
            newRowSession(tblSession.sSessionID) = Session.SessionID.ToString
            newRowSession(tblSession.sKey) = "edit_" & keys
            newRowSession(tblSession.sValue) = dcMSDKey(keys)
            newRowSession(tblSession.LastDate) = Date.Now
            dbSession.TableValue.Rows.Add(newRowSession)
        Next
        ' All rows are written in a single upsert, keyed on the session and item name.
        dbSession.DBUpsert()

    End Sub

End Class
