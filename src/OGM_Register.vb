''' <summary>
''' Drives the page for creating and editing OGM records, from filling default menu and info text
''' through saving the record and its companion rows. The page flow (startProc, set_PageDataProc,
''' result_initProc) fills placeholders such as the back URLs and button markers, while
''' register_MainProc builds ADM, KGM and optional IP-restriction tables from posted values and
''' writes them with the OGM row inside one transaction opened on dbValue. After the database steps
''' succeed, set_OGMProc creates per-organization folders and copies form data, and its result
''' decides between commit and rollback. When the OGMGaikinAdd setting is "ON", a second
''' organization whose ID ends in "_mdrt" is mirrored with its own rows, folders and forms. Values
''' are read through the page's default indexer, and the methods hand data to each other mainly
''' through the shared dbValue table and the ByRef message string.
''' </summary>
Public Class OGM_Register
    Inherits Register_PageBase

    Public Sub New()
        '特になにも行わない。Register_PageBase をコールするだけ
    End Sub

    Public Overrides Sub setTableName()
        tableName = OGM.tableName '対象のテーブルを設定
    End Sub

    ''' <summary>
    ''' メインとなる処理を実行
    ''' </summary>
    ''' <remarks>
    ''' Register_PageBaseをオーバーライド
    ''' 編集画面と確認画面どちらもこの処理がコールされる
    ''' </remarks>
    Protected Overrides Sub startProc()

        ' Runs before the base flow, so any fields the base flow reads from browserData already
        ' hold the fallback text instead of an empty string.
        set_DefaultValue() '初期値の設定

        ' The base flow is shared by the edit and confirm screens, so the defaults above are
        ' applied on both.
        Call MyBase.startProc() 'ページ共通イベント

    End Sub

    ''' <summary>
    ''' ページデータ設定処理（親クラスでコールされます）
    ''' </summary>
    ''' <remarks>
    ''' バックURL処理など
    ''' </remarks>
    Public Overrides Sub set_PageDataProc(ByVal backUrlSearch As String _
                                        , ByVal backUrlList As String _
                                        , ByVal menuIndex As String _
                                        , Optional ByVal hiddenValue As String = "")

        'バックURL設定（バックURLは検索情報があるならそれも含める）
        clsLog.Debug("backUrlSearch : " & backUrlSearch & Request.Url.Query)
        clsLog.Debug("backUrlList : " & backUrlList)
        clsLog.Debug("menuIndex : " & menuIndex)

        ' The current query string is appended to the search back URL, so "OGM_Search.aspx" with a
        ' query of "?p=2" becomes "OGM_Search.aspx?p=2" and the search conditions come back with
        ' it.
        setReplace_Value("%backPage_search%", backUrlSearch & Request.Url.Query)
        setReplace_Value("%back_URL_List%", backUrlList)
        setReplace_Value("%MENU_TITLE%", menuIndex)

        ' Called first with the search screen's organization value and again below with the
        ' record's own ID; the second call runs last.
        setOrgaID(Me("SearchOrgaID"))
        sethiddenValue(hiddenValue)


        setOrgaID(Me(OGM.sOrgaID))

        ' CS and CE either stay empty or wrap the back button in HTML comment markers, which hides
        ' it in the rendered page.
        Dim CS As String = ""
        Dim CE As String = ""
        ' The test ignores case, so "OGM_List.aspx" becomes "ogm_list.aspx", contains "list", and
        ' keeps the back button visible.
        If backUrlList.ToLower.Contains("list") = False Then
            'リストから来ていない場合、戻るボタンを非表示
            CS = "<!-- "
            CE = " -->"
        End If
        setReplace_Value("%CS%", CS) '新規ボタン用置換文字
        setReplace_Value("%CE%", CE) '新規ボタン用置換文字

        ' Both new-button markers are replaced with empty strings, so this page never comments out
        ' the new button.
        setReplace_Value("%New_S%", "") '新規ボタン用置換文字
        setReplace_Value("%New_E%", "") '新規ボタン用置換文字

    End Sub

    ''' <summary>
    ''' 編集画面初期表示時にコールされる固有処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()

        ' The logged-in ADM entry's organization value and the Response go to CheckProductionSide
        ' before the page data is filled in.
        Dim _iCompetence As String = _dc_loginADM(ADM.sOrgaID)
        CheckProductionSide(_iCompetence, Response)

        Dim hiddenValue As String = ""
        ' The search name is HTML-encoded before it goes into the value attribute, so quotes or
        ' angle brackets in it cannot end the attribute; it is sent on as a hidden field named
        ' sName.
        hiddenValue = "<input type=""hidden"" name=""sName"" value=""" & System.Web.HttpUtility.HtmlEncode(Me("SearchName")) & """ />"
        ' An empty backPage falls back to "OGM_List.aspx", which passes the "list" test in
        ' set_PageDataProc. IIf evaluates both of its branches before it picks one.
        set_PageDataProc("OGM_Search.aspx", IIf(Me("backPage").Equals(""), "OGM_List.aspx", Me("backPage")), "%OGM_Master_Title%", hiddenValue)

    End Sub

    ''' <summary>
    ''' 登録、修正処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function register_MainProc() As Boolean

        ' Starts as False so that the GoTo ExitFunction path, and any Edit_Mode other than "I" or
        ' "U", return False.
        Register_MainProc = False

        '★DBからExcute関数で取得されたデータが格納されたDatatableValueはdbValueで取得
        'ここに来た段階でdbValue.TableValueにすでに登録/更新するデータが入っている
        '★フィールド設定は呼び出し元クラスの「set_PageData」で行います

        Dim wK As String
        ' Holds the key column values of the row being saved; the insert branch uses it for the
        ' duplicate check and the update branch uses it to load the stored row.
        Dim keyAndValue_Of_DbValue As New Dictionary(Of String, String)

        '「このデータテーブルが、どのデータは必須である」といった設定を行っている
        For Each key As String In dbValue.GetTableKey
            ' Later steps read Rows(0) directly, so the table is expected to hold the single row
            ' being saved.
            For Each DataRow As DataRow In dbValue.TableValue.Rows

                '必須データが空の場合
                If IsDBNull(DataRow.Item(key)) Then
                    ' A missing key value stops the save before any table is built or any
                    ' transaction starts, and no user message is set.
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                    GoTo ExitFunction
                End If
                'DataTableのすべてのキーの値をココであらかじめ取得しておく
                keyAndValue_Of_DbValue.Add(key, clsCommon.DBNull2String(DataRow.Item(key)))
            Next DataRow
        Next key

        wK = ""
        ' Starts as an empty ADM table on dbValue's connection and is replaced only when an admin
        ' account is being created.
        Dim dbADM As New clsDataTable(ADM.tableName, dbValue.dbconnect)
        Dim dbKGM As clsDataTable
        Dim dbOGMAuthoIP As clsDataTable = Nothing

        ' VB's Or evaluates both sides. Admin rows are built for a new record, or for an update
        ' whose admin-input flag is "1".
        If Me("Edit_Mode").Equals("I") Or Me("adm_syainInputFlg").Equals("1") Then
            '新規の場合
            '管理者登録データ作成
            dbADM = set_registerADM(wK)
        End If

        ' set_registerADM writes a password-strength error into wK through ByRef; any text there
        ' ends the save before the transaction starts.
        If wK.Equals("") = False Then
            Return False
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON") Then
            ' 入力制限をかける場合
            clsLog.Debug("編集画面への制限 : " & Me("iInputRestrictNoEdit"))
            ' When the no-edit restriction is ticked, each ticked general or approval restriction
            ' box stores "2" in the row instead of the posted value.
            If Me("iInputRestrictNoEdit").Equals("on") Then
                '制限する場合は値を変更
                ' ※制限チェックが入っている場合、値をチェック前に戻す
                Dim dr As DataRow = dbValue.TableValue.Rows(0)
                If Me("iInputRestrictIppan").Equals("on") Then
                    dr.Item("iInputRestrictIppan") = "2"
                End If
                If Me("iInputRestrictShonin").Equals("on") Then
                    dr.Item("iInputRestrictShonin") = "2"
                End If
            End If
        End If

        ' With the BizRelate setting at "1", an empty API key is filled with a new GUID string in
        ' the usual 36-character hyphenated form.
        If clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_BizRelate).Equals("1") Then
            ' 連携用のAPIキーを入力する場合
            ' 入力がない場合、guidを自動生成
            If dbValue.TableValue.Rows(0)(OGM.sBizRelateAPIKey).ToString.Length = 0 Then
                Dim APIKey As String = System.Guid.NewGuid.ToString
                dbValue.TableValue.Rows(0)(OGM.sBizRelateAPIKey) = APIKey
            End If
        End If


        ' Six checkbox values, iChangePassEachCompetence0 to 5, are joined into a bit string with
        ' box 0 as the most significant bit. With boxes 0 and 5 ticked, the string is "100001" and
        ' the stored value is 33.
        If clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_ChangePassEachCompetence).Equals("ON") Then
            ' 権限ごとにパスワード変更頻度設定を変える場合
            wK = ""
            ' wK is reused here and is known to be empty, because a non-empty value has already
            ' returned above.
            For i As Integer = 0 To 5 ' 権限数
                If Me("iChangePassEachCompetence" & i).Equals("1") Then
                    wK = wK + "1"
                Else
                    wK = wK + "0"
                End If
            Next
            ' 2進数なので10進数に変換
            dbValue.TableValue.Rows(0)(OGM.iChangePass) = CStr(Convert.ToInt32(wK, 2))
        End If

        '企業区分個数ぶんのインスタンスを生成
        dbKGM = set_registerKGM()

        ' The KGM rows are built unconditionally just above. The IP table is built only when the
        ' IPRestrictions setting is non-empty, and a validation failure returns Nothing, which
        ' ends the save with a message before the transaction begins.
        If clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions) <> "" Then
            dbOGMAuthoIP = set_registerOGMAuthoIP()
            If dbOGMAuthoIP Is Nothing Then
                setMSG("IP制限の入力値が不正です")
                Return False
            End If
        End If

        'トランザクションスタート
        dbValue.DBBeginTransaction()

        ' Everything from here runs inside the transaction begun on dbValue, and any exception
        ' below is caught and rolled back.
        Try
            '必ず企業区分を消し、登録しなおすように(データ上一つも企業区分が登録されていなかった場合、このDBDelete関数を通らなくなる)
            dbKGM.DBDelete("sOrgaID = " & dbKGM.GetColumnSQL(KGM.sOrgaID, Me(KGM.sOrgaID), False, True))
            ' Existing IP rows for the organization are deleted so that the rows built from the
            ' form replace them completely on both insert and update.
            If clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions) <> "" Then
                dbOGMAuthoIP.DBDelete("sOrgaID = " & dbOGMAuthoIP.GetColumnSQL(tblOGMAuthoIP.sOrgaID, Me(tblOGMAuthoIP.sOrgaID), False, True))
            End If

            clsLog.Debug("Edit_Mode : " & browserData("Edit_Mode"))

            ' Edit_Mode is read through the indexer here; any value other than "I" or "U" leaves
            ' the result False and leads to rollback.
            Select Case Me("Edit_Mode")
                Case "I" '新規の場合
                    ' A record with the same key values already existing sets the error message
                    ' and keeps the result False, so the rollback also undoes the KGM and IP
                    ' deletes above.
                    If dbValue.DBSelectCount(dbValue.createWhere(keyAndValue_Of_DbValue, False, True), True) > 0 Then
                        Register_MainProc = False
                        setMSG("%OGM_Register_str_Msg_Error001%")
                    Else
                        If clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions) <> "" Then
                            ' VB's And does not short-circuit, so every insert runs even after an
                            ' earlier one returns False; the combined False then causes the
                            ' rollback.
                            Register_MainProc = dbValue.DBInsert() And dbADM.DBInsert() And dbKGM.DBInsert() And dbOGMAuthoIP.DBInsert()
                        Else
                            Register_MainProc = dbValue.DBInsert() And dbADM.DBInsert() And dbKGM.DBInsert()
                        End If

                        ' 外勤追加機能ON
                        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                            ' The mirror insert runs whenever the setting is "ON", even when the
                            ' inserts above have already failed, because And evaluates both sides.
                            Register_MainProc = Register_MainProc And insert_DratatiaMdrt()
                        End If
                    End If

                Case "U" '更新の場合
                    '以前の情報から変更点があれば各会社のあらゆるマスタの値を見直す
                    'データベースに登録されている値を取得する。
                    Dim dbBefore As New clsDataTable(OGM.tableName, Nothing)
                    dbBefore.DBSelect(dbBefore.createWhere(keyAndValue_Of_DbValue))
                    Dim sRowBefore As DataRow = dbBefore.TableValue.Rows(0)
                    Dim sRowAfter As DataRow = dbValue.TableValue.Rows(0)
                    ' The four approval-related columns are compared with Object.Equals. A change
                    ' in any one of them resets the MSK approval state for the whole organization.
                    If sRowBefore.Item(OGM.iDirectOrder).Equals(sRowAfter.Item(OGM.iDirectOrder)) = True And sRowBefore.Item(OGM.lMultiApproval).Equals(sRowAfter.Item(OGM.lMultiApproval)) = True And
                       sRowBefore.Item(OGM.lMultiApprovalLvl).Equals(sRowAfter.Item(OGM.lMultiApprovalLvl)) = True And sRowBefore.Item(OGM.iSelectShonin).Equals(sRowAfter.Item(OGM.iSelectShonin)) = True Then
                        '承認種類、順番申請の登録値１～３、承認者選択の有無が全て同じならば否
                    Else
                        'いずれか１つでも異なればMSKの申請承認欄をリセット
                        Dim dbMSK As New clsDataTable(MSK.tableName, dbValue.dbconnect)
                        ' Sets lOrderStatus to '0' and clears sShoninSyainNo for every MSK row of
                        ' the organization, through dbValue's connection. Single quotes in the ID
                        ' are doubled so that it stays one SQL literal.
                        dbMSK.dbconnect.QueryExecute("update MSK set lOrderStatus='0', sShoninSyainNo = '' where sOrgaID = '" & keyAndValue_Of_DbValue(MSD.sOrgaID).Replace("'", "''") & "'", True)
                    End If
                    ' A blank password, after trimming, copies the stored hash and salt into the
                    ' row, so the update does not overwrite them with empty values.
                    If Me("sPassword").Trim.Equals("") = True Then
                        clsLog.Debug("パスワードは空のため、以前のパスワードをそのまま使用")
                        dbValue.TableValue.Rows(0).Item("sPassword") = sRowBefore.Item("sPassword")
                        dbValue.TableValue.Rows(0).Item("salt") = sRowBefore.Item("salt")
                    End If

                    If clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions) <> "" Then
                        ' After the deletes made earlier in the transaction, the KGM and IP rows
                        ' are inserted again rather than updated.
                        Register_MainProc = dbValue.DBUpdate("", True) And dbKGM.DBInsert() And dbOGMAuthoIP.DBInsert()
                    Else
                        Register_MainProc = dbValue.DBUpdate("", True) And dbKGM.DBInsert()
                    End If
                    ' On update, admin rows are written only when the admin-input flag is "1",
                    ' which is also the case in which dbADM was built.
                    If Me("adm_syainInputFlg").Equals("1") Then
                        Register_MainProc = Register_MainProc And dbADM.DBInsert()
                    End If

            End Select

            ' Folder and form setup runs only after the database steps succeed, and its result
            ' decides between commit and rollback.
            If Register_MainProc Then
                Register_MainProc = set_OGMProc()
            End If

            If Register_MainProc Then
                'コミット
                dbValue.DBCommit()
            Else
                'ロールバック
                dbValue.DBRollBack()
            End If
        Catch ex As Exception
            ' Any exception, including one from the mirror or folder steps, is logged, turns the
            ' result False and rolls the transaction back.
            clsLog.Err("企業マスタ登録処理で例外が発生", ex)
            Register_MainProc = False
            'ロールバック
            dbValue.DBRollBack()
        End Try

' Target of the key-check GoTo; the function returns the False value set at its start.
ExitFunction:

    End Function

    ''' <summary>
    ''' Covers the menu and info text pairs A through M. An empty value is replaced with the message
    ''' text whose key ends in the same letter, for example "OGM_Edit_str_MenuStringC" for
    ''' sMenuStringC.
    ''' </summary>
    Protected Sub set_DefaultValue()

        'メニュー表示文言Aがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringA).Equals("") Then
            ' Only empty values are replaced, so text that has already been posted or loaded stays
            ' as it is.
            browserData(OGM.sMenuStringA) = getMessage("OGM_Edit_str_MenuStringA")
        End If
        If Me(OGM.sInfoStringA).Equals("") Then
            browserData(OGM.sInfoStringA) = getMessage("OGM_Edit_str_InfoStringA")
        End If

        'メニュー表示文言Bがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringB).Equals("") Then
            browserData(OGM.sMenuStringB) = getMessage("OGM_Edit_str_MenuStringB")
        End If
        If Me(OGM.sInfoStringB).Equals("") Then
            browserData(OGM.sInfoStringB) = getMessage("OGM_Edit_str_InfoStringB")
        End If

        'メニュー表示文言Cがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringC).Equals("") Then
            browserData(OGM.sMenuStringC) = getMessage("OGM_Edit_str_MenuStringC")
        End If
        If Me(OGM.sInfoStringC).Equals("") Then
            browserData(OGM.sInfoStringC) = getMessage("OGM_Edit_str_InfoStringC")
        End If

        'メニュー表示文言Dがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringD).Equals("") Then
            browserData(OGM.sMenuStringD) = getMessage("OGM_Edit_str_MenuStringD")
        End If
        If Me(OGM.sInfoStringD).Equals("") Then
            browserData(OGM.sInfoStringD) = getMessage("OGM_Edit_str_InfoStringD")
        End If

        'メニュー表示文言Eがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringE).Equals("") Then
            browserData(OGM.sMenuStringE) = getMessage("OGM_Edit_str_MenuStringE")
        End If
        If Me(OGM.sInfoStringE).Equals("") Then
            browserData(OGM.sInfoStringE) = getMessage("OGM_Edit_str_InfoStringE")
        End If

        'メニュー表示文言Fがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringF).Equals("") Then
            browserData(OGM.sMenuStringF) = getMessage("OGM_Edit_str_MenuStringF")
        End If
        If Me(OGM.sInfoStringF).Equals("") Then
            browserData(OGM.sInfoStringF) = getMessage("OGM_Edit_str_InfoStringF")
        End If

        'メニュー表示文言Gがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringG).Equals("") Then
            browserData(OGM.sMenuStringG) = getMessage("OGM_Edit_str_MenuStringG")
        End If
        If Me(OGM.sInfoStringG).Equals("") Then
            browserData(OGM.sInfoStringG) = getMessage("OGM_Edit_str_InfoStringG")
        End If

        'メニュー表示文言Hがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringH).Equals("") Then
            browserData(OGM.sMenuStringH) = getMessage("OGM_Edit_str_MenuStringH")
        End If
        If Me(OGM.sInfoStringH).Equals("") Then
            browserData(OGM.sInfoStringH) = getMessage("OGM_Edit_str_InfoStringH")
        End If

        'メニュー表示文言Iがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringI).Equals("") Then
            browserData(OGM.sMenuStringI) = getMessage("OGM_Edit_str_MenuStringI")
        End If
        If Me(OGM.sInfoStringI).Equals("") Then
            browserData(OGM.sInfoStringI) = getMessage("OGM_Edit_str_InfoStringI")
        End If

        'メニュー表示文言Jがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringJ).Equals("") Then
            browserData(OGM.sMenuStringJ) = getMessage("OGM_Edit_str_MenuStringJ")
        End If
        If Me(OGM.sInfoStringJ).Equals("") Then
            browserData(OGM.sInfoStringJ) = getMessage("OGM_Edit_str_InfoStringJ")
        End If

        'メニュー表示文言Kがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringK).Equals("") Then
            browserData(OGM.sMenuStringK) = getMessage("OGM_Edit_str_MenuStringK")
        End If
        If Me(OGM.sInfoStringK).Equals("") Then
            browserData(OGM.sInfoStringK) = getMessage("OGM_Edit_str_InfoStringK")
        End If

        'メニュー表示文言Lがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringL).Equals("") Then
            browserData(OGM.sMenuStringL) = getMessage("OGM_Edit_str_MenuStringL")
        End If
        If Me(OGM.sInfoStringL).Equals("") Then
            browserData(OGM.sInfoStringL) = getMessage("OGM_Edit_str_InfoStringL")
        End If

        'メニュー表示文言Mがセットされていない場合、デフォルトを設定
        If Me(OGM.sMenuStringM).Equals("") Then
            browserData(OGM.sMenuStringM) = getMessage("OGM_Edit_str_MenuStringM")
        End If
        If Me(OGM.sInfoStringM).Equals("") Then
            browserData(OGM.sInfoStringM) = getMessage("OGM_Edit_str_InfoStringM")
        End If

    End Sub

    ''' <summary>
    ''' 管理者マスタのデータテーブルを作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function set_registerADM(ByRef adm_ErrMsg As String, Optional ByVal dratatia_mdrtMode As Integer = 0) As clsDataTable

        ' Builds two ADM rows that share one salt: the admin account with competence 3 and a
        ' "reference" account with competence 0.
        Dim keyAndValue_Of_DbValue As New Dictionary(Of String, String)

        '外勤MDRTで登録するためのパラメータ
        If dratatia_mdrtMode = 1 Then
            ' In mirror mode the ID gets the "_mdrt" suffix, so "abc" becomes "abc_mdrt"; the
            ' reference row below follows the same rule.
            Dim tmpOrgaID As String = Me(ADM.sOrgaID) & "_mdrt"
            keyAndValue_Of_DbValue.Add(ADM.sOrgaID, tmpOrgaID) '企業ID
        Else
            keyAndValue_Of_DbValue.Add(ADM.sOrgaID, Me(ADM.sOrgaID)) '企業ID
        End If

        keyAndValue_Of_DbValue.Add(ADM.sSyainNo, Me("adm_sSyainNo")) '管理者社員番号
        ' The dictionary holds strings, so the integer 3 is stored as "3" and is converted back to
        ' the column's type when the row is filled.
        keyAndValue_Of_DbValue.Add(ADM.iCompetence, 3) '権限
        Dim salt As String = String.Empty
        Do
            ' GeneratePassword(8, 0) returns eight characters with no required non-alphanumeric
            ' minimum; the loop draws again until the salt has no ';'.
            salt = System.Web.Security.Membership.GeneratePassword(8, 0)
        Loop While salt.Contains(";")
        'パスワードは暗号化されて送られてくる

        keyAndValue_Of_DbValue.Add(ADM.sPassword, cKey.HashPassword(Me("adm_sPassword"), salt))
        keyAndValue_Of_DbValue.Add(ADM.salt, salt)
        keyAndValue_Of_DbValue.Add(ADM.sNameSei, Me("adm_NameSei")) '名前姓
        keyAndValue_Of_DbValue.Add(ADM.sNameMei, Me("adm_NameMei")) '名前名
        keyAndValue_Of_DbValue.Add(ADM.sEMail, Me("adm_sEMail")) 'メールアドレス
        keyAndValue_Of_DbValue.Add(ADM.sKanriID, "0") '管理者ID
        keyAndValue_Of_DbValue.Add(ADM.sHiKanriID, "0") '非管理者ID
        keyAndValue_Of_DbValue.Add(ADM.sBusho, "制作サイド") '所属
        ' DateTime.Now is stored as text in the dictionary and turned back into the column's type
        ' by CTypeDynamic below.
        keyAndValue_Of_DbValue.Add(ADM.changePassDate, DateTime.Now) 'パスワード変更日時（新規登録なら現在時刻）
        Dim dbADM As New clsDataTable(ADM.tableName, Nothing)
        Dim dRow As DataRow
        dRow = dbADM.TableValue.NewRow
        ' Only columns named in the dictionary are set; any other column keeps the new DataRow's
        ' default value.
        For Each dColumn As DataColumn In dbADM.TableValue.Columns
            If keyAndValue_Of_DbValue.Keys.Contains(dColumn.ToString) Then
                ' CTypeDynamic converts each string to the column's DataType, so "3" becomes an
                ' integer for an integer column.
                dRow(dColumn) = CTypeDynamic(keyAndValue_Of_DbValue(dColumn.ToString), dColumn.DataType)
            End If
        Next
        dbADM.TableValue.Rows.Add(dRow)

        '管理者リファレンスマスタ登録
        '外勤MDRTで登録するためのパラメータ
        Dim keyAndValue_Of_ADM As New Dictionary(Of String, String)
        If dratatia_mdrtMode = 1 Then
            Dim tmpOrgaID As String = Me(ADM.sOrgaID) & "_mdrt"
            keyAndValue_Of_ADM.Add(ADM.sOrgaID, tmpOrgaID) '企業ID
        Else
            keyAndValue_Of_ADM.Add(ADM.sOrgaID, Me(ADM.sOrgaID)) '企業ID
        End If

        ' The reference account uses the fixed number "reference" and a hash of "reference" made
        ' with the same salt as the admin row.
        keyAndValue_Of_ADM.Add(ADM.sSyainNo, "reference") '管理者ID(縛りを入れる)
        keyAndValue_Of_ADM.Add(ADM.iCompetence, 0) '権限
        keyAndValue_Of_ADM.Add(ADM.sPassword, cKey.HashPassword("reference", salt)) 'パスワード
        keyAndValue_Of_ADM.Add(ADM.salt, salt) 'saltを追加
        keyAndValue_Of_ADM.Add(ADM.sNameSei, getMessage("OGM_str_reference")) '名前姓
        keyAndValue_Of_ADM.Add(ADM.sNameMei, getMessage("OGM_str_reference")) '名前名
        keyAndValue_Of_ADM.Add(ADM.sKanriID, "0") '管理者ID(縛りを入れる)
        keyAndValue_Of_ADM.Add(ADM.sBusho, "0") '所属無し

        Dim dRow_ADM_Reference As DataRow
        dRow_ADM_Reference = dbADM.TableValue.NewRow
        For Each dColumn As DataColumn In dbADM.TableValue.Columns
            If keyAndValue_Of_ADM.Keys.Contains(dColumn.ToString) Then
                dRow_ADM_Reference(dColumn) = CTypeDynamic(keyAndValue_Of_ADM(dColumn.ToString), dColumn.DataType)
            End If
        Next
        dbADM.TableValue.Rows.Add(dRow_ADM_Reference)

        ' The table is returned even when the strength check fails; the caller finds out about the
        ' failure only from adm_ErrMsg.
        set_registerADM = dbADM
        ' Checks the plain admin password against the dbValue row and the admin values; on failure
        ' the message goes into adm_ErrMsg and errMessage.
        If Not clsCommon.isPasswordStrength(Me("adm_sPassword"), dbValue.getRow2dc(), keyAndValue_Of_DbValue, adm_ErrMsg) Then
            clsLog.Debug("企業登録時の管理者パスワードの強度不足")
            errMessage = adm_ErrMsg
        End If

    End Function

    ''' <summary>
    ''' 企業区分マスタのデータテーブルを作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function set_registerKGM(Optional ByVal dratatia_mdrtMode As Integer = 0) As clsDataTable


        ' i gives the sort order 1, 2, 3 and so on, in list order.
        Dim i As Integer = 1
        Dim aryHaco As New List(Of Integer)
        Dim dbKGM As clsDataTable
        Dim dRow As DataRow

        ' lHakoNum is a comma-separated list and empty entries are skipped. Adding to a List(Of
        ' Integer) converts each text entry, so "10,5,,20" gives 10, 5 and 20, while a non-numeric
        ' entry throws.
        For Each num As String In Me(KGM.lHakoNum).Split(",")
            If Not num.Equals("") Then
                ' 箱数を1ずつ追加
                aryHaco.Add(num)
            End If
        Next

        ' With OrderNumNotSort "ON", input order is kept and iSort is filled below; otherwise the
        ' values are sorted ascending, so 10, 5, 20 becomes 5, 10, 20.
        If clsSettingXML._dcXMLValue(ConfigKeys.OrderNumNotSort).Equals("ON") Then
            ' 発注数量で昇順ソートしない場合
        Else
            aryHaco.Sort()
        End If

        ' Uses dbValue's connection, so the later delete and insert on this table take part in the
        ' same connection as the main save.
        dbKGM = New clsDataTable(KGM.tableName, dbValue.dbconnect)

        For Each strHako As String In aryHaco

            dRow = dbKGM.TableValue.NewRow

            '企業ID = 登録した企業ID
            '外勤MDRTで登録するためのパラメータ
            If dratatia_mdrtMode = 1 Then
                Dim tmpOrgaID As String = Me(ADM.sOrgaID) & "_mdrt"
                dRow(KGM.sOrgaID) = tmpOrgaID
            Else
                dRow(KGM.sOrgaID) = Me(KGM.sOrgaID)
            End If

            '箱数 = strHaco
            dRow(KGM.lHakoNum) = strHako

            '並び順 = 1ずつ足す
            If clsSettingXML._dcXMLValue(ConfigKeys.OrderNumNotSort).Equals("ON") Then
                ' iSort is written only in the unsorted case; after sorting, the column keeps its
                ' row default.
                dRow(KGM.iSort) = i
            End If
            i += 1

            dbKGM.TableValue.Rows.Add(dRow)

        Next

        ' An empty or all-blank box list returns a table with no rows.
        set_registerKGM = dbKGM

    End Function

    ''' <summary>
    ''' 利用者ログインIP制限マスタのデータテーブルを作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function set_registerOGMAuthoIP() As clsDataTable

        ' Any Throw in the checks below lands in the Catch, which returns Nothing;
        ' register_MainProc turns that into the IP error message.
        Try
            Dim aryOGMAuthoIP As New List(Of String)
            ' The setting's value is read with Val as a row count, so "3" checks rows 0 to 2, and
            ' text that Val reads as 0 checks no rows.
            Dim AuthoIPNum As String = clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions)
            ' These two names serve both as form keys and as column names, and the order, start
            ' then end, matters when iType is set.
            aryOGMAuthoIP.Add(tblOGMAuthoIP.sFor) '範囲監視
            aryOGMAuthoIP.Add(tblOGMAuthoIP.sTo) '範囲制限
            Dim dbOGMAuthoIP As New clsDataTable(tblOGMAuthoIP.tableName, dbValue.dbconnect)
            Dim dRow As DataRow
            Dim enableIPCount As Integer = 0
            Dim rowcnt As Integer = 0

            Dim IP_Format As String = ""
            Dim iforStartString As String
            Dim iforEndString As String
            Dim IPCount As Integer
            Dim isForward As Boolean
            Dim trueCount As Integer = 0
            Dim EnablebinaryIP As New List(Of String)
            Dim enableAllbinaryIP As String
            ' The Double loop counter is used as an index into the split arrays; a row count
            ' larger than the number of posted entries raises an index error and returns Nothing.
            For rowcount As Double = 0 To Val(AuthoIPNum) - 1

                IPCount = 0
                enableIPCount = 0

                IP_Format = ""

                ' 大小を求めるために前後のIPを取得
                iforStartString = Me(tblOGMAuthoIP.sFor).Split(",")(rowcount)
                ' The format is chosen from the end value: empty or starting with a digit means
                ' RANGE, "/" with more than three characters means MASK, and a shorter "/" value
                ' means CIDR.
                iforEndString = Me(tblOGMAuthoIP.sTo).Split(",")(rowcount)

                'フォーマットを検査
                '単体制限はiforFromの値からIPフォーマットを検査するが、それにあたって範囲制限のIPが空の場合
                'からIPフォーマットを検査する必要がある
                If iforEndString = "" OrElse System.Text.RegularExpressions.Regex.IsMatch(iforEndString, "^[0-9]") Then
                    '範囲の終了が空か数字で始まる
                    '範囲制限
                    IP_Format = "RANGE"
                ElseIf iforEndString.ToString.Substring(0, 1) = "/" And iforEndString.Length > 3 Then
                    'スラッシュで始まり4桁以上
                    'マスク制限
                    IP_Format = "MASK"
                ElseIf iforEndString.ToString.Substring(0, 1) = "/" And iforEndString.Length <= 3 Then
                    'スラッシュで始まり4桁以下
                    'CIDR制限
                    IP_Format = "CIDR"
                Else
                    clsLog.Err("IP制限に不正な入力値")
                    Throw New Exception
                End If

                ' An empty start value becomes three dots, which split into four empty octets, so
                ' a completely blank row passes the octet checks.
                If iforStartString = "" Then iforStartString = "..."
                ' Exactly four dot-separated parts are required; "10.0.0" has three parts and is
                ' rejected.
                If iforStartString.Split(".").Length <> 4 Then
                    clsLog.Err("IPの形式が不正")
                    Throw New Exception
                End If
                ' Each octet must be digits only, with no leading zero unless it is a single
                ' digit, so "0" passes and "01" fails.
                For Each val As String In iforStartString.Split(".")

                    '入力値が半角数字でない、もしくは入力値の１桁目に0を使っている
                    If val <> "" AndAlso (Not System.Text.RegularExpressions.Regex.IsMatch(val, "^[0-9]+$") Or
                    (Not (val.Length = 1) And Not System.Text.RegularExpressions.Regex.IsMatch(val, "^[1-9]"))) Then
                        clsLog.Err("数値以外の入力")
                        Throw New Exception
                    End If

                    'マスク制限もしくはCIDR制限でマスクのみ入力されている
                    If (IP_Format = "MASK" Or IP_Format = "CIDR") And val = "" Then
                        ' MASK and CIDR rows need a complete start address, so any blank octet is
                        ' rejected.
                        clsLog.Err("マスクのみが入力されている")
                        Throw New Exception
                    End If
                    '入力された値が上下限値を逸脱している
                    If val <> "" AndAlso (CInt(val) > 255 Or CInt(val) < 0) Then
                        clsLog.Err("上下限値が不正")
                        Throw New Exception
                    End If

                    '空欄の数を数える
                    If val = "" Then
                        ' Counts the blank octets so that the next check can tell a fully blank
                        ' address from a partly filled one.
                        enableIPCount += 1
                    End If

                    '完全なIPを示していない場合のエラーを防ぐ
                    If IPCount = iforStartString.Split(".").Length - 1 And (enableIPCount >= 1 And enableIPCount <= IPCount) Then
                        ' At the last octet, where IPCount is 3, a blank count of 1 to 3 rejects a
                        ' partly filled address such as "192.168..". Four blanks pass because 4 is
                        ' greater than 3.
                        clsLog.Err("不完全なIP制限入力")
                        Throw New Exception
                    End If

                    IPCount += 1

                Next

                ' The body checks only the end value, once for each entry in aryOGMAuthoIP;
                ' IPCount is reset for every pass.
                For Each forwardVal As String In aryOGMAuthoIP

                    IPCount = 0

                    '制限の種類ごとの判定処理

                    If IP_Format = "RANGE" Then
                        ' An empty end value becomes four blank octets, so a row with only a start
                        ' address passes the range checks.
                        If iforEndString = "" Then iforEndString = "..."
                        If iforEndString.Split(".").Length <> 4 Then
                            clsLog.Err("IPの形式が不正")
                            Throw New Exception
                        End If
                        For Each val As String In iforEndString.Split(".")
                            '入力値が半角数字でない、もしくは入力値の１桁目に0を使っている
                            If val <> "" AndAlso (Not System.Text.RegularExpressions.Regex.IsMatch(val, "^[0-9]+$") Or
                            (Not (val.Length = 1) And Not System.Text.RegularExpressions.Regex.IsMatch(val, "^[1-9]"))) Then
                                clsLog.Err("数値以外の入力")
                                Throw New Exception
                            End If
                            '入力された値が上下限値を逸脱している
                            If val <> "" AndAlso (CInt(val) > 255 Or CInt(val) < 0) Then
                                clsLog.Err("上下限値が不正")
                                Throw New Exception
                            End If
                            '空欄の数を数える
                            If val = "" Then
                                enableIPCount += 1
                            End If

                            '完全なIPを示していない場合のエラーを防ぐ
                            If IPCount = iforEndString.Split(".").Length - 1 And (enableIPCount >= 1 And enableIPCount <= IPCount) Then
                                clsLog.Err("不完全なIP制限入力")
                                Throw New Exception
                            End If

                            '範囲制限の大小をエラーとする
                            If val <> "" And iforStartString.Split(".")(IPCount) <> "" AndAlso CInt(iforEndString.Split(".")(IPCount)) - CInt(iforStartString.Split(".")(IPCount)) < 0 Then
                                isForward = False
                                For i As Integer = IPCount - 1 To 0 Step -1
                                    If CInt(iforEndString.Split(".")(i)) - CInt(iforStartString.Split(".")(i)) > 0 Then
                                        isForward = True
                                    End If
                                Next
                                If isForward = False Then
                                    clsLog.Err("IP範囲制限の大小が不正")
                                    Throw New Exception
                                End If
                            End If
                            IPCount += 1
                        Next

                    ElseIf IP_Format = "MASK" Then
                        ' Each octet is turned into eight binary digits and the four are joined
                        ' into a 32-character bit string.
                        EnablebinaryIP.Clear()
                        IPCount = 0
                        enableAllbinaryIP = ""
                        ' H003cの/は削除
                        iforEndString = iforEndString.Replace("/", "")

                        'フォーマット検査
                        If iforEndString.Split(".").Length <> 4 Then
                            clsLog.Err("IPの形式が不正")
                            Throw New Exception
                        End If
                        For Each val As String In iforEndString.Split(".")
                            '入力値が半角数字でない、もしくは入力値の１桁目に0を使っている
                            If val <> "" AndAlso (Not System.Text.RegularExpressions.Regex.IsMatch(val, "^[0-9]+$") Or
                            (Not (val.Length = 1) And Not System.Text.RegularExpressions.Regex.IsMatch(val, "^[1-9]"))) Then
                                clsLog.Err("数値以外の入力")
                                Throw New Exception
                            End If
                            '入力された値が上下限値を逸脱している
                            If val <> "" AndAlso (CInt(val) > 255 Or CInt(val) < 0) Then
                                clsLog.Err("上下限値が不正")
                                Throw New Exception
                            End If
                            ' For example, 255 gives "11111111" and 0 gives "0", which the padding
                            ' below turns into "00000000".
                            EnablebinaryIP.Add(Convert.ToString(CInt(val), 2).ToString)
                            If EnablebinaryIP(IPCount).Length < 8 Then
                                EnablebinaryIP(IPCount) = EnablebinaryIP(IPCount).PadLeft(8, "0")
                            End If
                            enableAllbinaryIP = enableAllbinaryIP & EnablebinaryIP(IPCount)
                            IPCount += 1
                        Next
                        ' trueCount becomes 1 at the first 1 bit found when reading from the
                        ' right.
                        trueCount = 0

                        '右からIPの'0'が続くかを判定、マスクの末尾部分を検査
                        If enableAllbinaryIP.Substring(enableAllbinaryIP.Length - 1, 1) = "1" Then
                            clsLog.Err("不正なマスク")
                            Throw New Exception
                        Else
                            For i As Integer = enableAllbinaryIP.Length - 1 To 0 Step -1
                                If enableAllbinaryIP.Substring(i, 1) = "0" Then
                                    If trueCount = 0 Then
                                        Continue For
                                    Else
                                        clsLog.Err("不正なマスク")
                                        Throw New Exception
                                    End If
                                Else
                                    trueCount = 1
                                End If
                            Next
                        End If

                    ElseIf IP_Format = "CIDR" Then
                        ' H003cの/は削除
                        iforEndString = iforEndString.Replace("/", "")

                        'フォーマット検査
                        If iforEndString = "" OrElse (Not System.Text.RegularExpressions.Regex.IsMatch(iforEndString, "^[0-9]+$") Or
                        (Not (iforEndString.Length = 1) And Not System.Text.RegularExpressions.Regex.IsMatch(iforEndString, "^[1-9]"))) Then
                            ' The prefix after "/" must be digits with no leading zero, so "/08"
                            ' and "/" fail here.
                            clsLog.Err("数値以外の入力")
                            Throw New Exception
                        End If
                        ' Prefixes 0 to 31 are accepted, so "/24" passes and "/32" fails.
                        If CInt(iforEndString) > 31 Or CInt(iforEndString) < 0 Then
                            clsLog.Err("上下限値が不正")
                            Throw New Exception
                        End If

                    End If

                Next

            Next

            ' Rows are built only after every row has passed validation, so a single bad row means
            ' no table at all.
            For rowcount As Double = 0 To Val(AuthoIPNum) - 1
                enableIPCount = 0

                dRow = dbOGMAuthoIP.TableValue.NewRow

                ' Every row takes the organization ID from the posted form value.
                dRow(tblOGMAuthoIP.sOrgaID) = Me(tblOGMAuthoIP.sOrgaID)

                For Each forwardVal As String In aryOGMAuthoIP

                    '全てのIPを完全に削除した場合にレコードを生成しない
                    If Not Me(forwardVal).Split(",")(rowcount).Equals("") Then
                        dRow(forwardVal) = Me(forwardVal).Split(",")(rowcount)
                        '制限タイプの設定
                        If Left(Me(forwardVal).Split(",")(rowcount), 1) <> "/" Then
                            '範囲制限、もしくは単体制限
                            dRow(tblOGMAuthoIP.iType) = 0
                        ElseIf (Left(Me(forwardVal).Split(",")(rowcount), 1) = "/" And Me(forwardVal).Split(",")(rowcount).Length < 4) Then
                            'スラッシュで始まり4けた以下であればCIDR制限
                            dRow(tblOGMAuthoIP.iType) = 1
                        Else
                            'スラッシュで始まり4けた以上であればマスク制限
                            dRow(tblOGMAuthoIP.iType) = 2
                        End If
                    Else
                        ' Counts the empty columns of the row; when both are empty the row is
                        ' skipped.
                        enableIPCount += 1
                    End If
                Next

                If enableIPCount = aryOGMAuthoIP.Count Then
                    Continue For
                Else
                    ' lNo counts only kept rows, so if rows 0 and 2 are filled and row 1 is empty,
                    ' they get lNo 1 and 2.
                    rowcnt += 1
                    dRow(tblOGMAuthoIP.lNo) = rowcnt
                    dbOGMAuthoIP.TableValue.Rows.Add(dRow)
                End If
            Next

            ' The returned table may have no rows when every row was blank; the caller still runs
            ' delete and insert with it.
            set_registerOGMAuthoIP = dbOGMAuthoIP

        Catch ex As Exception
            clsLog.Err("IP制限の入力チェックでエラー", ex)
            set_registerOGMAuthoIP = Nothing
        End Try

    End Function

    ''' <summary>
    ''' 登録後に企業マスタ初期ファイル等をコピーする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function set_OGMProc() As Boolean

        ' Each step below returns False at once on failure, and register_MainProc then rolls back
        ' the database work.
        set_OGMProc = False

        Try

            Dim basePath As String = clsCommon.getBaseDirectory()

            clsLog.info("企業作成時の各フォルダ作成処理")
            Dim fNAme As String = ""

            'create Parts folder
            fNAme = basePath + "\cgi\Parts\" & Me(OGM.sOrgaID) & "\"
            clsLog.Debug("Partsフォルダ内フォルダ作成 : " & fNAme)
            ' The path is checked before it is created; OrElse skips createFolder when the check
            ' fails. An ID like "..\x" resolves outside the Parts folder and is refused.
            If isInsideFolder(basePath + "\cgi\Parts\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc = False
                Exit Function
            End If

            'create Parts folder
            fNAme = basePath + "\cgi\Parts\" & Me(OGM.sOrgaID) & "\Koyu\"
            clsLog.Debug("Partsフォルダ内フォルダ内固有イメージフォルダ: " & fNAme)
            ' The Koyu subfolder is checked against the Parts root rather than against the
            ' organization's own folder.
            If isInsideFolder(basePath + "\cgi\Parts\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc = False
                Exit Function
            End If

            'create GHS folder
            fNAme = basePath + "\cgi\PatternSTD\" & Me(OGM.sOrgaID) & "\"
            clsLog.Debug("PatternSTDフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\cgi\PatternSTD\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc = False
                Exit Function
            End If

            'create rule folder
            fNAme = basePath + "\cgi\rule\" & Me(OGM.sOrgaID) & "\"
            clsLog.Debug("ruleフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\cgi\rule\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc = False
                Exit Function
            End If

            'create html folder
            fNAme = basePath + "\cgi\html\" & Me(OGM.sOrgaID) & "\"
            clsLog.Debug("htmlフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\cgi\html\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc = False
                Exit Function
            End If

            'create js folder
            fNAme = basePath + "\js\" & Me(OGM.sOrgaID) & "\"
            clsLog.Debug("htmlフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\js\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc = False
                Exit Function
            End If

            ' create_FGF copies the template form rows for the new ID and does nothing more when
            ' rows already exist, so saving an update again does not duplicate them.
            clsLog.Debug("htmlフォルダ内フォルダ作成 : " & fNAme)
            If create_FGF(Me(OGM.sOrgaID)) = False Then
                set_OGMProc = False
                Exit Function
            End If

            If create_EditForm() = False Then
                set_OGMProc = False
                Exit Function
            End If

            ' 外勤追加機能ON
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                ' Flag "1" or "2" means the organization has a mirror counterpart, which gets its
                ' own folders and forms.
                If Me(OGM.iGaikinFlg).Equals("1") Or Me(OGM.iGaikinFlg).Equals("2") Then
                    If set_OGMProc_Dratatia() = False Then
                        set_OGMProc = False
                        Exit Function
                    End If
                End If
            End If

            ' Exceptions below are caught without logging and turn the result False, which leads
            ' to rollback.
            set_OGMProc = True
        Catch ex As Exception
            'ロールバック
            set_OGMProc = False
        End Try

    End Function

    ''' <summary>
    ''' 登録後に企業マスタ初期ファイル等をコピーする(外勤MDRT企業分)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function set_OGMProc_Dratatia() As Boolean

        set_OGMProc_Dratatia = False

        Try

            clsLog.Debug("--------START 外勤、外勤MDRTで同じ企業マスタを登録する--------")

            ' sOrgaIDが外勤MDRTの場合switch企業IDにIDをセット。
            Dim switchOrgaID As String = ""
            ' Flag "2" means the current ID already ends in "_mdrt", so five characters are
            ' removed: "abc_mdrt" becomes "abc". Any other flag appends the suffix. An ID shorter
            ' than five characters throws and returns False.
            If Me(OGM.iGaikinFlg) = "2" Then
                ' sOrgaIDが外勤MDRTの場合switch企業IDに通常の企業ID
                switchOrgaID = Me(OGM.sOrgaID).Substring(0, Me(OGM.sOrgaID).Length - 5)
            Else
                switchOrgaID = Me(OGM.sOrgaID) & "_mdrt"
            End If


            Dim basePath As String = clsCommon.getBaseDirectory()
            clsLog.info("企業作成時の各フォルダ作成処理")

            Dim fNAme As String = ""

            'create Parts folder
            fNAme = basePath + "\cgi\Parts\" & switchOrgaID & "\"
            clsLog.Debug("Partsフォルダ内フォルダ作成 : " & fNAme)
            ' The same containment check and folder layout as set_OGMProc, applied to the
            ' counterpart ID.
            If isInsideFolder(basePath + "\cgi\Parts\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            'create Parts folder
            fNAme = basePath + "\cgi\Parts\" & switchOrgaID & "\Koyu\"
            clsLog.Debug("Partsフォルダ内フォルダ内固有イメージフォルダ: " & fNAme)
            If isInsideFolder(basePath + "\cgi\Parts\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            'create GHS folder
            fNAme = basePath + "\cgi\PatternSTD\" & switchOrgaID & "\"
            clsLog.Debug("PatternSTDフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\cgi\PatternSTD\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            'create rule folder
            fNAme = basePath + "\cgi\rule\" & switchOrgaID & "\"
            clsLog.Debug("ruleフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\cgi\rule\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            'create html folder
            fNAme = basePath + "\cgi\html\" & switchOrgaID & "\"
            clsLog.Debug("htmlフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\cgi\html\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            'create js folder
            fNAme = basePath + "\js\" & switchOrgaID & "\"
            clsLog.Debug("htmlフォルダ内フォルダ作成 : " & fNAme)
            If isInsideFolder(basePath + "\js\", fNAme) = False OrElse clsCommon.createFolder(fNAme) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            clsLog.Debug("htmlフォルダ内フォルダ作成 : " & fNAme)
            ' Form rows for the counterpart come from the same "0" template rows.
            If create_FGF(switchOrgaID) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If

            If create_EditForm_Dratatia(switchOrgaID) = False Then
                set_OGMProc_Dratatia = False
                Exit Function
            End If
            clsLog.Debug("--------END 外勤、外勤MDRTで同じ企業マスタを登録する--------")

            set_OGMProc_Dratatia = True

        Catch ex As Exception

            'ロールバック
            set_OGMProc_Dratatia = False

        End Try

    End Function

    ''' <summary>
    ''' 作成するフォルダが親フォルダの配下にあるかを判定
    ''' </summary>
    Private Function isInsideFolder(ByVal parentPath As String, ByVal childPath As String) As Boolean
        ' Both paths are turned into full paths so that ".." segments are resolved before they are
        ' compared.
        Dim parentFull As String = System.IO.Path.GetFullPath(parentPath)
        ' Adding the trailing separator stops a sibling such as "PartsX\" from matching the parent
        ' "Parts".
        If Not parentFull.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
            parentFull &= System.IO.Path.DirectorySeparatorChar
        End If
        Dim childFull As String = System.IO.Path.GetFullPath(childPath)
        ' The comparison ignores case, and the child must be longer than the parent. With an empty
        ' ID the child resolves to the parent itself and is refused.
        Return childFull.StartsWith(parentFull, StringComparison.OrdinalIgnoreCase) AndAlso childFull.Length > parentFull.Length
    End Function

    ''' <summary>
    ''' フォーム作成データの登録（日付入力などをフィールドとする為に必要）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function create_FGF(sOrgaID As String) As Boolean

        create_FGF = False

        Try
            ' Rows whose sOrgaID is "0" act as the template and are copied under the new ID.
            Dim db As New clsDataTable(MakeInputForm.tableName, Nothing)
            Dim wHash As New Dictionary(Of String, String)
            wHash.Add(MakeInputForm.sOrgaID, "0")

            db.DBSelect(db.createWhere(wHash))

            Dim db2 As New clsDataTable(MakeInputForm.tableName, Nothing)
            ' Each template row is copied and given the new ID in a separate table, so the loaded
            ' template rows are left unchanged.
            For Each dRow As DataRow In db.TableValue.Rows
                Dim nRow As DataRow = db2.TableValue.NewRow
                clsCommon.CopyDataRow(dRow, nRow)
                nRow(MakeInputForm.sOrgaID) = sOrgaID
                db2.TableValue.Rows.Add(nRow)
            Next
            ' The same dictionary is reused to count rows already stored under the new ID; any hit
            ' returns True without inserting.
            wHash.Item(MakeInputForm.sOrgaID) = sOrgaID
            If db.DBSelectCount(db.createWhere(wHash)) > 0 Then
                clsLog.Debug("既にMakeInputFormの登録があります。")
                Return True
            End If
            ' Returns the insert result; an empty template gives an empty insert.
            Return db2.DBInsert()
        Catch ex As Exception
            clsLog.Err("%OGM_Register_str_Msg_Error002%", ex)
            create_FGF = False
        End Try

    End Function

    ''' <summary>
    ''' 編集フォーム作成処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function create_EditForm() As Boolean

        create_EditForm = False

        'フォームの自動作成
        Dim _MakeInputForm As New clsMakeEditInputForm(Me(OGM.sOrgaID), "", DBConnection)

        ' The generator's result is the method's result, so a False here stops set_OGMProc.
        create_EditForm = _MakeInputForm.makeInputFormMain(DBConnection)


    End Function

    ''' <summary>
    ''' 編集フォーム作成処理(外勤MDRT企業名で登録)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function create_EditForm_Dratatia(ByVal orgaID As String) As Boolean

        create_EditForm_Dratatia = False

        'フォームの自動作成
        Dim _MakeInputForm As New clsMakeEditInputForm(orgaID, "", DBConnection)

        create_EditForm_Dratatia = _MakeInputForm.makeInputFormMain(DBConnection)


    End Function


    ''' <summary>
    ''' 外勤MDRTマスタに書き込む
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function insert_DratatiaMdrt() As Boolean
        insert_DratatiaMdrt = False

        ' The flag is read from the first row of dbValue; 1 mirrors the record and any other value
        ' succeeds without doing anything.
        Dim GaikinFlg As Integer = dbValue.TableValue.Rows(0)(OGM.iGaikinFlg)

        ' The three inserts are joined with And, which does not short-circuit, so all three run
        ' even when an earlier one fails.
        If GaikinFlg = 1 Then
            insert_DratatiaMdrt = insertProc_DratatiaMdrt_OGM() And insertProc_DratatiaMdrt_KGM() And insertProc_DratatiaMdrt_ADM()
        Else
            insert_DratatiaMdrt = True
        End If

        Return insert_DratatiaMdrt
    End Function

    ''' <summary>
    ''' 外勤MDRTマスタに書き込む 企業マスタ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function insertProc_DratatiaMdrt_OGM() As Boolean
        insertProc_DratatiaMdrt_OGM = False

        Dim blnRet As Boolean = False
        Dim iGaikinFlg As Integer = 2
        ' The mirror ID is the saved row's ID plus "_mdrt", for example "abc" becomes "abc_mdrt".
        Dim OrgaID As String = dbValue.TableValue.Rows(0)(OGM.sOrgaID).ToString
        ' 外勤MDRTの企業ID = 外勤の企業ID + "_mdrt"
        Dim OrgaID_MDRT As String = OrgaID & "_mdrt"

        '登録するデータセットを用意
        Dim dTable As DataTable = dbValue.TableValue.Clone
        ' The clone copies the columns but no rows, so dRow starts empty.
        Dim dRow As DataRow = dTable.NewRow

        Dim validateFlg As Boolean = True

        '登録する値を連想配列にまとめる
        'listValueに入っているデータは1つなので、For文の中で完結させていい
        For Each val As Dictionary(Of String, String) In Me.listValue

            '登録するデータセットの各項目が必要とする型を一つ一つ確認する
            '添え字にColumnIndexを使わない限り、nameでの型指定は必須なので型が取得できなかった場合エラー
            For Each column As DataColumn In dTable.Columns
                Dim wType As Type = column.DataType
                If column.ColumnName = OGM.sOrgaID Then
                    ' The suffix must still fit the column; with a length limit of 20, a
                    ' 16-character ID plus "_mdrt" makes 21 characters and fails.
                    If OrgaID_MDRT.Length > column.MaxLength Then
                        'エラーメッセージ表示
                        validateFlg = False
                        setMSG("[MDRT企業ID=" & OrgaID_MDRT & "]%DataCheck_Msg_Err017%")
                        ' Only this column is skipped; the other columns are still filled, but
                        ' validateFlg now blocks the insert.
                        Continue For
                    Else
                        dRow(column) = CTypeDynamic(OrgaID_MDRT, column.DataType)
                    End If
                Else
                    If column.ColumnName = OGM.iGaikinFlg Then
                        ' 企業区分を書き換える
                        dRow(column) = CTypeDynamic(iGaikinFlg, column.DataType)
                    Else
                        ' The order e-mail column is left at its default in the mirror row.
                        If column.ColumnName = OGM.sEMailForOrder Then
                            ' 発注メールアドレスは登録しない
                            Continue For
                        Else
                            ' Every other column is copied from the first posted dictionary; a
                            ' column missing from it throws, and register_MainProc rolls back.
                            dRow(column) = CTypeDynamic(val(column.ColumnName), column.DataType)
                        End If
                    End If
                End If
            Next

            '連想配列から登録するデータセットにデータを代入した時点で、それ以後のデータは不要なためbreak
            Exit For
        Next

        ' blnRet stays False when validation or the duplicate check fails, so the mirror insert
        ' chain returns False.
        If validateFlg Then
            Dim _dictionary As New Dictionary(Of String, String)
            _dictionary.Add(OGM.sOrgaID, OrgaID_MDRT)
            '外勤/外勤MDRTどちらかで登録がある場合、登録をNGとする
            If dbValue.DBSelectCount(dbValue.createWhere(_dictionary, , , , False)) > 0 Then
                ' An existing row with the mirror ID blocks the insert and sets a message.
                setMSG("[MDRT企業ID=" & OrgaID_MDRT & "]%OGM_Register_str_Msg_Error004%")
            Else
                '登録
                dTable.Rows.Add(dRow)
                ' dbValue.TableValue is replaced by the mirror table, so after this call dbValue
                ' holds the mirror row instead of the submitted one.
                dbValue.TableValue = dTable
                blnRet = dbValue.DBInsert()
            End If
        End If

        insertProc_DratatiaMdrt_OGM = blnRet

    End Function

    ''' <summary>
    ''' 外勤MDRTマスタに書き込む 区分マスタ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function insertProc_DratatiaMdrt_KGM() As Boolean
        insertProc_DratatiaMdrt_KGM = False

        Dim blnRet As Boolean = False

        ' set_registerKGM(1) builds the box rows with the "_mdrt" ID on dbValue's connection, and
        ' that table is the one inserted.
        Dim dbKGM As New clsDataTable(KGM.tableName, DBConnection)

        '企業区分マスタのデータテーブルを作成
        dbKGM = set_registerKGM(1)

        '登録
        blnRet = dbKGM.DBInsert()

        insertProc_DratatiaMdrt_KGM = blnRet

    End Function

    ''' <summary>
    ''' 外勤MDRTマスタに書き込む 管理者マスタ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function insertProc_DratatiaMdrt_ADM() As Boolean
        insertProc_DratatiaMdrt_ADM = False

        Dim blnRet As Boolean = False


        ' insert_DratatiaMdrt is called from the insert branch, where Edit_Mode is "I", so this
        ' holds there; otherwise blnRet stays False.
        If Me("Edit_Mode").Equals("I") Or Me("adm_syainInputFlg").Equals("1") Then
            '新規の場合
            '管理者登録データ作成
            Dim adm_ErrMsg As String = ""
            Dim _dbADM As New clsDataTable(ADM.tableName, DBConnection)
            ' ADMのデータは外勤で作成したものと同一
            _dbADM = set_registerADM(adm_ErrMsg, 1)

            '登録
            blnRet = _dbADM.DBInsert()

        End If

        insertProc_DratatiaMdrt_ADM = blnRet

    End Function


End Class
