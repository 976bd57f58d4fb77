''' <summary>
''' Validates and normalises administrator-table rows for registration and deletion, and builds the
''' WHERE clauses used to list administrators or pick approvers on screen. registerDataChecklist
''' copies each input row, pads missing columns, checks every column against the login user's
''' organisation, competence and clsSettingXML switches, and writes derived values (hashed password,
''' salt, forced flags, placeholder dates) back into the caller's dbList by row index.
''' deleteDataCheck looks each row up by table key, refuses deleting oneself or an organisation's
''' last competence-3 holder, removes failing rows from dbList and returns them as CSV text.
''' createPageWhere chooses between the list filter and the approver filter from browserData. All
''' paths read the shared login dictionaries dc_loginADM and dc_loginOGM, and errors are gathered as
''' %...% message keys prefixed with row numbers.
''' </summary>
Public Class DataCheck_ADM
    Inherits DataCheck_base


    ''' <summary>
    ''' Protected, so only this class or a subclass can construct it; it only runs the base
    ''' constructor.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' データチェック
    ''' </summary>
    ''' <param name="dbList">データリスト</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks></remarks>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        '戻り値
        Dim returnBool As Boolean = True

        ' Shared import logger from the singleton holder; each row that passes adds a DataCheck002
        ' entry, and the collected errors are logged through it at the end.
        Dim ImportLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        ' The application name switches import handling later: when it contains "import" in any
        ' case, notLogin and lastLoginDate come from the stored record instead of the input.
        Dim ImportInfo As String = clsLog.GetAppName

        clsLog.info("AppName:" & ImportInfo)
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        ' Any exception inside, including a column missing from an input row, ends in the Catch
        ' below, which replaces ErrMSG with the exception message and returns False.
        Try
            'Declare
            Dim errText As String = ""
            ' Per-row buffer of formatted column errors; it is reset for each row and, when
            ' non-empty, appended to ErrMSG with the row number.
            Dim AllerrText As String = ""
            ' 1-based counter over the padded copies; RowNum - 1 is the index of the same row in
            ' dbList, where derived values are written.
            Dim RowNum As Integer = 0   'dbListの行番号
            ' Table helper on the caller's connection, used for the competence-3 count and to
            ' fetch each row's stored record by table key.
            Dim tbl As New clsDataTable(ADM.tableName, DBConnection)
            ' Running count of competence-3 records; each row that moves a stored holder to
            ' another value lowers it, and a value below 1 rejects that row.
            Dim registerCompCount As Integer = 0   '秘密管理者数

            'チェックキー
            Dim wherekey As New Dictionary(Of String, String)

            ' A login with organisation "0" and MakeSideADMMente ON counts across all
            ' organisations; any other login counts only its own. Both operands of And are always
            ' evaluated.
            If dc_loginADM(ADM.sOrgaID) = "0" And clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") Then
                '媒体管理者ログイン時
            Else
                '対象のSQL
                wherekey.Add(ADM.sOrgaID, dc_loginADM(ADM.sOrgaID))
            End If

            '秘密管理者（3）のデータ数（セキュリティチェック）
            wherekey.Add(ADM.iCompetence, 3)
            ' Example: three stored competence-3 records give 3, so two rows may demote holders
            ' and the third such row is rejected.
            registerCompCount = tbl.DBSelectCount(tbl.createWhere(wherekey), True)

            ' Working copies of the input rows; checks read these while results go to dbList, so
            ' both lists must stay index-aligned.
            Dim RectiefilelList As New List(Of Dictionary(Of String, String))

            ' Index of the current copy in RectiefilelList, kept in step with the For Each over
            ' dbList.
            Dim CounCsvColumnNum As Long = 0

            ' Each row is copied before padding, so the default columns added below appear only in
            ' the working copy, not in the caller's dictionary.
            For Each tmpDic As Dictionary(Of String, String) In dbList

                'CSVにデータを追加する前に、リスト(List(Of string))に辞書型にデータを入れる
                RectiefilelList.Add(New Dictionary(Of String, String)(tmpDic))

                'この画面用に項目が足りなかったら追加し要素数を合わせておく
                If Not tmpDic.Keys.Contains(ADM.salt) Then
                    ' The salt is blanked in the copy even when the input supplies one, so the
                    ' hashing step later creates a fresh salt for every non-blank password.
                    RectiefilelList(CounCsvColumnNum).Add(ADM.salt, "")
                Else
                    RectiefilelList(CounCsvColumnNum)(ADM.salt) = ""
                End If
                ' Missing columns get a blank value so the per-column Select Case below visits
                ' them and required-field checks such as checkName and checkComptence can report
                ' them.
                If Not tmpDic.Keys.Contains(ADM.sPassword) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.sPassword, "")
                End If
                If Not tmpDic.Keys.Contains(ADM.sNameSei) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.sNameSei, "")
                End If
                If Not tmpDic.Keys.Contains(ADM.sNameMei) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.sNameMei, "")
                End If
                If Not tmpDic.Keys.Contains(ADM.iCompetence) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.iCompetence, "")
                End If
                If Not tmpDic.Keys.Contains(ADM.sBusho) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.sBusho, "")
                End If
                If Not tmpDic.Keys.Contains(ADM.sEMail) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.sEMail, "")
                End If
                If Not tmpDic.Keys.Contains(ADM.sKanriID) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.sKanriID, "")
                End If
                ' iRecvAplyMail defaults to "0", which passes checkReceveMail, whereas the other
                ' padded columns default to blank.
                If Not tmpDic.Keys.Contains(ADM.iRecvAplyMail) Then
                    RectiefilelList(CounCsvColumnNum).Add(ADM.iRecvAplyMail, "0")
                End If

                'インポート時には無条件にパスワードが提供されないので強制パスワード
                'XMLの設定がONで該当データが存在しない場合に仮パスワード
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
                    ' With DratatiaAgency ON, each row is looked up by organisation and employee
                    ' number, and rows not yet in the table are treated as new accounts.
                    Dim checkADMCount As Integer
                    Dim checkADMTable As clsDataTable
                    Dim searchADM As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    Dim whereADM As String

                    checkADMTable = New clsDataTable(ADM.tableName)

                    ' Both sOrgaID and sSyainNo must be present in every input row here; a missing
                    ' one raises KeyNotFoundException and ends the check through the Catch.
                    searchADM.Add(ADM.sOrgaID, RectiefilelList(CounCsvColumnNum)(ADM.sOrgaID))
                    searchADM.Add(ADM.sSyainNo, RectiefilelList(CounCsvColumnNum)(ADM.sSyainNo))
                    whereADM = checkADMTable.createWhere(searchADM)

                    checkADMCount = checkADMTable.DBSelectCount(whereADM, True)

                    '該当データが存在しない場合、パスワードの強制設定
                    If checkADMCount = 0 Then
                        ' A new account with a blank password gets its employee number as the
                        ' password, which the sPassword case later validates and hashes;
                        ' changePass is then set to 1 (stored as "1") for every new account and
                        ' copied to dbList by the changePass case.
                        If RectiefilelList(CounCsvColumnNum)(ADM.sPassword).Equals("") Then
                            '仮パスワード＝社員番号
                            RectiefilelList(CounCsvColumnNum)(ADM.sPassword) = RectiefilelList(CounCsvColumnNum)(ADM.sSyainNo)
                        End If
                        '必ず初期にパスワード変更
                        RectiefilelList(CounCsvColumnNum)(ADM.changePass) = 1
                    End If
                End If
                ' Advanced last so the next dbList row maps to the next copy.
                CounCsvColumnNum += 1
            Next

            'アカウントロック機能がONの場合、強制的にキーがある状況
            If clsSettingXML._dcXMLValue(ConfigKeys.NotLoginRestriction).Equals("ON") Then
                '未ログインアカウントロック機能がONの場合
                CounCsvColumnNum = 0 'また0に戻す。
                ' Second pass, only with NotLoginRestriction ON: notLogin is padded with "0" and
                ' lastLoginDate with a fixed placeholder, so both columns are visited by the
                ' checks below even when the input omits them.
                For Each tmpDic As Dictionary(Of String, String) In dbList

                    'この画面用に項目が足りなかったら追加し要素数を合わせておく
                    If Not tmpDic.Keys.Contains(ADM.notLogin) Then
                        RectiefilelList(CounCsvColumnNum).Add(ADM.notLogin, "0")
                    End If
                    If Not tmpDic.Keys.Contains(ADM.lastLoginDate) Then
                        RectiefilelList(CounCsvColumnNum).Add(ADM.lastLoginDate, "1990/01/01 0:00:00")
                    End If
                    CounCsvColumnNum += 1
                Next
            End If

            ' Main pass over the padded copies; tmpDic here is a copy, and every value meant for
            ' the caller is written to dbList(RowNum - 1).
            For Each tmpDic As Dictionary(Of String, String) In RectiefilelList

                'ここから初めて空白行(最終行に空白が入ってしまう)でも1件とカウントする
                RowNum += 1

                ' Cleared per row so errors of the previous row are not reported again.
                AllerrText = ""

                '対象のSQL生成用の辞書を作成する
                wherekey.Clear()

                'テーブルのキーにてワークテーブルのデータを絞込み
                For Each tmpstr As String In tbl.GetTableKey
                    ' Every table key column must exist in the row; its values locate this row's
                    ' stored record.
                    wherekey.Add(tmpstr, tmpDic(tmpstr))
                Next

                Dim wherecmd As String = tbl.createWhere(wherekey)

                Dim row2dic As New Dictionary(Of String, String)

                ' row2dic is filled only when a matching record exists, so an empty row2dic marks
                ' a new account in all the cases below.
                If Not tbl.DBSelectCount(wherecmd) <= 0 Then
                    'レコードがあったら辞書型に変換
                    tbl.DBSelect(wherecmd)
                    row2dic = tbl.getRow2dc()
                End If

                'キーの数だけチェック
                For Each key As String In tmpDic.Keys
                    'チェック文字列初期化
                    errText = ""
                    '各フィールドのチェック
                    errText = checkDataCommon(tmpDic(key), key, tbl)

                    ' checkDataCommon runs first for every column; a case that assigns errText
                    ' replaces the common message, while sKanriID and sHiKanriID run their own
                    ' check only when the common one found nothing.
                    Select Case key
                        Case ADM.sOrgaID
                            ' A login with MakeSideADMMente ON and organisation "0" may register
                            ' rows for any organisation, so the organisation check is skipped.
                            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                                '媒体管理者ログイン時
                            Else
                                ' With ADM_AutoInport ON and login organisation "0", both the
                                ' match check and setOrgaIDFromDatabaseValue are skipped.
                                If clsSettingXML._dcXMLValue(ConfigKeys.ADM_AutoInport).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                                    Exit Select
                                End If
                                ' The comparison ignores case; on a match
                                ' setOrgaIDFromDatabaseValue receives dbList with this row's index
                                ' and the column name.
                                If Not tmpDic(key).ToLower.Equals(dc_loginADM(key).ToLower) Then
                                    '同一の組織IDでない場合、エラー
                                    errText = "%DataCheck_Msg_Err005%(" & dc_loginADM(key) & ")"
                                Else
                                    setOrgaIDFromDatabaseValue(dbList, RowNum - 1, key)
                                End If
                            End If
                        Case ADM.sSyainNo   '社員No
                            ' checkSyainNo reports only through errText; its Boolean result is not
                            ' used here.
                            checkSyainNo(tmpDic(key), errText)

                        Case ADM.changePass
                            ' Copies changePass, including the "1" forced for new accounts above,
                            ' into the caller's row, adding the key when dbList lacks it.
                            If Not dbList(RowNum - 1).Keys.Contains(ADM.changePass) Then
                                dbList(RowNum - 1).Add(ADM.changePass, "")
                            End If
                            dbList(RowNum - 1)(ADM.changePass) = tmpDic(ADM.changePass)
                        Case ADM.sPassword
                            'キーが存在ない場合、追加する。
                            If Not dbList(RowNum - 1).Keys.Contains(ADM.salt) Then
                                ' dbList needs a salt column before either branch below writes to
                                ' it.
                                dbList(RowNum - 1).Add(ADM.salt, "")
                            End If

                            ' A blank password keeps the stored hash and salt of an existing
                            ' record; for a new record it is an error (Err010).
                            If tmpDic(key).Equals("") Then

                                'パスワードのポリシーチェックでブランクが入りうる可能性があるため
                                '↓パスワードの貼付けがブランクの場合は既存にセットされてある値を入れる
                                '既存のパスワード データ取得
                                If row2dic.Count > 0 Then
                                    dbList(RowNum - 1)(key) = row2dic(key)
                                    dbList(RowNum - 1)(ADM.salt) = row2dic(ADM.salt)
                                Else
                                    errText = "%DataCheck_Msg_Err010%"
                                End If
                            Else
                                Dim tmpLoginADMEditMyself As Boolean = False
                                ' The self-edit flag is True when the row's employee number equals
                                ' the login user's, ignoring case, and is passed on to the
                                ' password policy check.
                                If tmpDic(ADM.sSyainNo).ToLower = dc_loginADM(ADM.sSyainNo).ToLower Then
                                    tmpLoginADMEditMyself = True
                                End If

                                'パスワード文字数チェック
                                If checkPassword(tmpDic(key), errText, tmpLoginADMEditMyself, tmpDic) Then
                                    '値があればパスワードを暗号化する
                                    If clsCommon.DBNull2String(tmpDic(ADM.salt)).Equals("") Then

                                        ' checkPassword returns True on every path, so a non-blank
                                        ' password always reaches this point and is hashed; a
                                        ' policy message in errText still rejects the row. The
                                        ' copy's salt was blanked during padding, so a new salt is
                                        ' made here each time.
                                        Dim Salt As String = String.Empty
                                        Do
                                            ' GeneratePassword(8, 0) yields 8 characters with no
                                            ' required non-alphanumeric ones; the loop redraws
                                            ' until the salt holds no semicolon.
                                            Salt = System.Web.Security.Membership.GeneratePassword(8, 0)
                                        Loop While (Salt.Contains(";"))

                                        ' The salt goes into dbList first because the hash on the
                                        ' following line reads it from there.
                                        dbList(RowNum - 1)(ADM.salt) = Salt

                                    End If
                                    '↑でセットしたソルトと新パスワードのハッシュを生成
                                    dbList(RowNum - 1)(key) = cKey.HashPassword(tmpDic(key).ToString, dbList(RowNum - 1)(ADM.salt))

                                    'パスワードを変更した場合
                                    '今日の日付
                                    If Not dbList(RowNum - 1).Keys.Contains(ADM.changePassDate) Then
                                        ' The change date is added only when dbList lacks the key,
                                        ' so an existing changePassDate value stays as it was.
                                        dbList(RowNum - 1).Add(ADM.changePassDate, Date.Now.ToShortDateString)
                                    End If
                                End If
                            End If

                        Case ADM.sNameSei, ADM.sNameMei
                            ' checkName rejects a blank surname or given name and enforces
                            ' NAMEMAXLEN when that setting is non-blank.
                            checkName(tmpDic(key), errText)
                        Case ADM.iCompetence
                            ' The self-edit and last-holder checks run only when checkComptence
                            ' accepts the value.
                            If checkComptence(tmpDic(key), errText) Then
                                ' When editing oneself, the new competence must equal the stored
                                ' one, otherwise Err102.
                                If tmpDic(ADM.sSyainNo).ToLower.Equals(dc_loginADM(ADM.sSyainNo).ToLower) Then
                                    '自分自身の編集の場合
                                    If Not row2dic(ADM.iCompetence).Equals(tmpDic(key)) Then
                                        '自分自身の権限は変更できない
                                        errText = "%DataCheck_Msg_Err102%"
                                    End If
                                    '秘密管理者が一人もいなくならないかをチェック
                                ElseIf row2dic.Count > 0 Then
                                    ' For another user's existing record, a stored competence of 3
                                    ' replaced by anything other than
                                    ' clsCommon.iCompetence.seisaku takes one holder off the
                                    ' count. Example: a starting count of 1 drops to 0 on the
                                    ' first such row, which gets Err011.
                                    If Integer.Parse(row2dic(key)).Equals(3) And Not tmpDic(key).Equals(clsCommon.iCompetence.seisaku) Then
                                        '自分以外の人が秘密管理者だった場合
                                        '操作対象が秘密管理者で、秘密管理者数が1なら
                                        registerCompCount -= 1
                                        If registerCompCount < 1 Then
                                            errText = "%DataCheck_Msg_Err011%"
                                        End If
                                    End If
                                End If
                            End If
                        Case ADM.iRecvAplyMail
                            ' Only "0" or "1" is accepted; blank gives Err006.
                            checkReceveMail(tmpDic(key), errText)
                        Case ADM.sBusho, ADM.sEMail
                            ' Department and e-mail are checked only when the row's competence is
                            ' non-blank, and the rule depends on that competence.
                            If tmpDic(ADM.iCompetence).Equals("") Then
                            Else
                                Select Case tmpDic(ADM.iCompetence)
                                    Case iCompetence.ippan
                                        ' For ippan rows the field is required only when
                                        ' IPPAN_REQUIRED is ON (Err006).
                                        If clsSettingXML._dcXMLValue(ConfigKeys.IPPAN_REQUIRED).Equals("ON") Then
                                            '一般社員必須項目チェックONの場合
                                            'Nullチェック
                                            If tmpDic(key).Equals("") Then
                                                errText = "%DataCheck_Msg_Err006%"
                                            End If
                                        End If
                                    ' For these competences the field is always required, with
                                    ' Err013; other competence values get no check.
                                    Case iCompetence.shonin, iCompetence.kanri, iCompetence.seisaku, iCompetence.dairiShinsei, iCompetence.dairiKanri
                                        'Nullチェック
                                        If tmpDic(key).Equals("") Then
                                            errText = "%DataCheck_Msg_Err013%"
                                        End If
                                    Case Else
                                        'チェックなし
                                End Select
                            End If
                        Case ADM.sKanriID
                            'XMLの設定により秘管理者は非表示(不完全対応)
                            If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                                ' With NOHIKANRIIDMODE ON, the sKanriID value is also copied to
                                ' sHiKanriID in dbList, and the sHiKanriID case then skips its own
                                ' check.
                                dbList(RowNum - 1)(ADM.sHiKanriID) = tmpDic(ADM.sKanriID)
                            End If
                            ' The competence handed to check_KanriID is the caller's dbList value,
                            ' not the padded copy.
                            If errText.Equals("") Then errText = check_KanriID(tmpDic(key), dbList(RowNum - 1)(ADM.iCompetence))
                        Case ADM.sHiKanriID
                            If Not clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE).Equals("ON") Then
                                If errText.Equals("") Then errText = check_KanriID(tmpDic(key), dbList(RowNum - 1)(ADM.iCompetence))
                            End If
                        Case ADM.accountLock_Time   'アカウントロック日時フィールドは空白だとDBでエラーとなる為、1990-01-01 00:00を格納する。
                            If tmpDic(key).Equals("") Then
                                dbList(RowNum - 1)(key) = "1990/01/01 0:00:00"
                            End If
                        Case ADM.lApproval
                            Select Case tmpDic(ADM.iCompetence)
                                ' Competence "0", "4" or "5" forces lApproval to "0" in dbList
                                ' whatever the input; other competences keep the input value.
                                Case "0", "4", "5"
                                    '管理者区分が４でも５でも必ず０
                                    dbList(RowNum - 1)(key) = "0"
                            End Select
                        Case ADM.notLogin
                            ' Import mode keeps the stored notLogin for an existing record and
                            ' uses "0" for a new one, ignoring the input.
                            If ImportInfo.ToLower.Contains("import") Then
                                'インポートの場合にはdbList(RowNum - 1)(key)は常に"0"、テキストボックスで未使用なので既存DBの値をセット
                                If row2dic.Count > 0 Then
                                    dbList(RowNum - 1)(key) = row2dic(key)
                                Else
                                    dbList(RowNum - 1)(key) = "0"
                                End If
                            Else
                                ' Outside import mode the value must be exactly "0" or "1",
                                ' otherwise Err123.
                                If tmpDic(key).Equals("0") Or tmpDic(key).Equals("1") Then
                                Else
                                    '未ログイン設定　0:なし 1:あり以外の場合
                                    errText = "%DataCheck_Msg_Err123%"
                                End If
                            End If
                        Case ADM.lastLoginDate
                            ' One timestamp per column visit, stored via DateTime.ToString in the
                            ' current culture.
                            Dim nowDate As DateTime = Date.Now
                            ' Import mode keeps the stored last login date, or stamps the current
                            ' time for a new record.
                            If ImportInfo.ToLower.Contains("import") Then
                                'インポートの場合にはdbList(RowNum - 1)(key)は常に現在の日付。テキストボックスでは表示しているが権限が被っているため再セット
                                If row2dic.Count > 0 Then
                                    dbList(RowNum - 1)(key) = row2dic(key)
                                Else
                                    dbList(RowNum - 1)(key) = nowDate.ToString
                                End If
                            Else

                                ' Outside import mode a new record is stamped with the current
                                ' time.
                                If Not row2dic.Count > 0 Then
                                    dbList(RowNum - 1)(key) = nowDate.ToString
                                    Exit Select
                                End If
                                '最終ログイン日時フィールドは未ログイン設定に合わせて設定＆更新する。
                                If row2dic(ADM.notLogin).Equals("1") And tmpDic(ADM.notLogin).Equals("0") Then
                                    ' An existing record is restamped only when the stored
                                    ' notLogin is "1" and the input is "0"; in every other case
                                    ' the input value is kept.
                                    dbList(RowNum - 1)(key) = nowDate.ToString
                                End If
                            End If
                        Case ADM.sOfficeCode
                            ' The office code is checked only when ADMNewAddLink is ON, the login
                            ' organisation's lADMNewADDLink is "1", and, if ApplyKanriID is ON,
                            ' its lApplyKanriID is "1" as well.
                            If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
                                '営業所単位に編集する場合の所属オフィスコードチェック
                                If dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then
                                    'ADMのカード新規追加：0 末端社員，1 管理者（社員登録時の所属オフィス情報）
                                    If clsSettingXML._dcXMLValue(ConfigKeys.ApplyKanriID).Equals("ON") Then
                                        If dc_loginOGM(OGM.lApplyKanriID) = "1" Then
                                        Else
                                            Exit Select
                                        End If
                                    End If
                                    checkOfficeCode(tmpDic(key), errText)
                                End If
                            End If
                        Case ADM.iApplyFlow
                            If clsSettingXML._dcXMLValue(ConfigKeys.IppanSyainSelectApplyFlow).Equals("ON") Then
                                '一般場合
                                If Not tmpDic(ADM.iCompetence) = "0" Then
                                    ' With IppanSyainSelectApplyFlow ON, only competence "0" rows
                                    ' keep their iApplyFlow; every other row gets "0" in dbList.
                                    dbList(RowNum - 1)(key) = "0"
                                End If
                            End If
                    End Select
                    ' Each failing column adds a block with the message, physical and logical
                    ' column names and the HTML-encoded value, separated by <br/> for display.
                    If Not errText.Equals("") Then
                        AllerrText &= vbCrLf
                        AllerrText &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(errText) & "<br/>" & vbCrLf
                        AllerrText &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & "<br/>" & vbCrLf
                        AllerrText &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("ADM", key) & "<br/>" & vbCrLf
                        AllerrText &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(tmpDic(key))) & "<br/>" & vbCrLf
                    End If
                Next

                If AllerrText.Length > 0 Then
                    ' ErrMSG is appended to, never reset here; the row prefix is the 1-based
                    ' RowNum.
                    ErrMSG &= RowNum.ToString & "%DataCheck_str_RowNum%" & AllerrText
                    returnBool = False
                Else
                    ' Rows without errors log DataCheck002 one at a time.
                    ImportLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                End If

            Next tmpDic

            'エラーが出力された時点で処理を止める
            If ErrMSG.Count > 0 Then
                ' Count on a String is the LINQ character count, so any text in ErrMSG, including
                ' text the caller passed in, marks the check as failed.
                returnBool = False
                clsLog.Err("ErrMSG = " & ErrMSG)
                ImportLog.importLog(ErrMSG, 2, False)
                ' Exit Try leaves with the logs written; the Catch is not involved.
                Exit Try
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' On an exception ErrMSG is replaced rather than appended, so row messages gathered so
            ' far are dropped.
            ErrMSG = ex.Message
            ImportLog.importLog(ErrMSG, 2)
            returnBool = False
        End Try

        Return returnBool   'True：チェックOK　False:チェックNG

    End Function

    ''' <summary>
    ''' ページ処理時クエリー条件作成
    ''' </summary>
    ''' <param name="dbList">画面に表示する処理クエリー条件をクエリー条件を作成する元となる処理唯一のテーブルクラス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Dim where As String = ""
        '初期化がされているのかをチェック
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Return where
        End If

        ' A WhereMode of "SelectApply" in browserData chooses the approver filter; any other
        ' value, or no WhereMode, chooses the administrator list filter.
        If browserData.Keys.Contains("WhereMode") Then
            Select Case browserData("WhereMode")
                Case "SelectApply"
                    where = createWhere_selectApply(dbList)
                Case Else
                    where = createWhere_ADMList(dbList)
            End Select
        Else
            where = createWhere_ADMList(dbList)
        End If
        clsLog.Debug("createPageWhere = " & where)
        Return where
    End Function
    ''' <summary>
    ''' Builds the list filter: browser criteria are collected in keyWord and turned into SQL by
    ''' dbList.createWhere, then a competence OR group, a kanri-ID group, an organisation
    ''' restriction and an exclusion of the 'reference' employee number are joined with AND.
    ''' </summary>
    Protected Function createWhere_ADMList(ByVal dbList As clsDataTable) As String
        Dim whereadd_Where As String = ""
        Dim whereKanriID As String = ""
        Dim keyWord As New Dictionary(Of String, String) 'キーワードに利用するデータ
        ' Integer.Parse throws when the login competence is not numeric; nothing here catches it.
        Dim iCompetence As Integer = Integer.Parse(dc_loginADM(ADM.iCompetence))
        ' Passed as the second createWhere argument; only a competence "0" login sets it to False.
        Dim bSearchCompetence As Boolean = True
        Dim encrypt As clsCipher_Decording
        Dim where As String

        If Not IsNothing(browserData) Then

            '一般社員の場合、自分自身のデータしか検索できない
            If dc_loginADM(ADM.iCompetence).Equals("0") Then
                bSearchCompetence = False
                ' A competence "0" login is limited to its own employee number.
                keyWord.Add(ADM.sSyainNo, dc_loginADM(ADM.sSyainNo))
            End If
            ' Encryptor for columns stored encrypted, initialised once before the loop.
            encrypt = New clsCipher_Decording
            encrypt.ini()
            For Each key As String In browserData.Keys
                Select Case key
                    Case ADM.iRecvAplyMail
                        ' A value of "-1" adds no iRecvAplyMail criterion.
                        If Not browserData(key).Equals("-1") Then keyWord.Add(key, Me(key))
                    Case ADM.iCompetence
                        If browserData(key).Equals("") Then
                            '１．管理者
                            If Not iCompetence = 3 Then
                                ' A blank competence filter becomes an OR list of the competences
                                ' the login may operate on, unless the login is competence 3,
                                ' which gets no competence restriction. Example: an allowed list
                                ' {0, 1} gives two "iCompetence = ..." terms joined by Or, each
                                ' value formatted by GetColumnSQL.
                                Dim iCompList As List(Of Integer) = getOperatableCompList(iCompetence)
                                For Each iComp As Integer In iCompList
                                    If Not whereadd_Where.Equals("") Then whereadd_Where &= " Or "
                                    whereadd_Where &= key & " = " & dbList.GetColumnSQL(key, iComp.ToString(), False, True)
                                Next
                            End If
                        Else
                            keyWord.Add(key, Me(key))
                        End If
                    Case ADM.sHiKanriID
                        If Not browserData(key).Equals("") Then keyWord.Add(key, Me(key))
                        ' Competence 1 and 4 logins are also limited by makeMultiKanriIDWhere over
                        ' their own sKanriID.
                        If iCompetence = 1 Or iCompetence = 4 Then
                            whereKanriID &= makeMultiKanriIDWhere(key, dc_loginADM(ADM.sKanriID))
                        End If
                    Case ADM.sNameSei, ADM.sNameMei, ADM.sEMail
                        ' When CheckEncryptDecrypt marks the column, the search text is encrypted
                        ' first so it is compared with the stored ciphertext.
                        If CheckEncryptDecrypt(ADM.tableName, key) Then
                            keyWord.Add(key, encrypt.EncryptString(Me(key)))
                        Else
                            keyWord.Add(key, Me(key))
                        End If
                    Case ADM.sSyainNo
                        Dim SearchSyainNo As String = Me(key)
                        ' A search employee number containing a quote together with "waitfor
                        ' delay" or "waitfordelay" in any case is logged and left out of the
                        ' criteria.
                        If SearchSyainNo.Contains("'") Then
                            If SearchSyainNo.ToLower.Contains("waitfor delay") Or SearchSyainNo.ToLower.Contains("waitfordelay") Then
                                clsLog.Debug("SQLインジェクションの可能性があるので検索しない [" & SearchSyainNo & "]")
                                Continue For
                            End If
                        End If
                        keyWord.Add(key, Me(key))
                    Case Else
                        keyWord.Add(key, Me(key))
                End Select
            Next
        End If

        'week用インポート不備不良対応
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            ' For an organisation-0 login with MakeSideADMMente ON, the browser's "sOrgaID"
            ' criterion is removed; the SearchOrgaID branch below supplies the organisation
            ' instead.
            keyWord.Remove("sOrgaID")
        End If

        where = dbList.createWhere(keyWord, bSearchCompetence)

        ' The competence OR group is parenthesised so its Or terms do not bind with the AND-joined
        ' criteria.
        If Not whereadd_Where.Equals("") Then
            If Not where.Equals("") Then where &= " AND "
            where &= "( " & whereadd_Where & " )"
        End If

        ' The kanri-ID group is parenthesised in the same way.
        If Not whereKanriID.Equals("") Then
            If Not where.Equals("") Then where &= " AND "
            where &= "( " & whereKanriID & " )"
        End If

        Dim searchReference As String = String.Empty

        ' Organisation-0 branch: only a non-empty SearchOrgaID limits the organisation, and
        ' createWhere is called with True.
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            '検索時にログインした媒体管理者の営業所以外が表示されてしまうので消す
            keyWord.Clear()
            If browserData("SearchOrgaID").Length > 0 Then
                keyWord.Add(ADM.sOrgaID, browserData("SearchOrgaID"))
            End If
            '媒体管理者ADMメンテで営業所をセレクトするように
            If Not where.Equals("") Then where &= " AND "
            ' The 'reference' employee row is excluded unless a competence-3 login already has
            ' "reference" in the filter. The exclusion carries no leading AND when keyWord is
            ' empty, since the AND appended to a non-empty where then joins it.
            If Not (Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(3) And where.Contains("reference")) Then

                If keyWord.Count > 0 Then
                    searchReference = " AND " & ADM.sSyainNo & " <> 'reference' "
                Else
                    searchReference = ADM.sSyainNo & " <> 'reference' "

                End If
            End If
            Return where & dbList.createWhere(keyWord, True) & searchReference
        End If

        keyWord.Clear()
        ' Every other login is limited to its own organisation, appended last.
        keyWord.Add(ADM.sOrgaID, dc_loginADM(ADM.sOrgaID))
        '媒体管理者ADMメンテで営業所をセレクトするように
        If Not where.Equals("") Then where &= " AND "
        If Not (Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(3) And where.Contains("reference")) Then
            searchReference = " AND " & ADM.sSyainNo & " <> 'reference' "
        End If
        Return where & dbList.createWhere(keyWord, False) & searchReference

    End Function

    ''' <summary>
    ''' Builds the approver filter: browser criteria except iRecvAplyMail, iCompetence and
    ''' sHiKanriID, then the approval-level condition from getApplyADMWhere, then exclusions of
    ''' listed employee numbers.
    ''' </summary>
    Protected Function createWhere_selectApply(ByVal dbList As clsDataTable) As String

        Dim keyWord As New Dictionary(Of String, String) 'キーワードに利用するデータ

        If Not IsNothing(browserData) Then
            For Each key As String In browserData.Keys
                Select Case key
                    Case ADM.iRecvAplyMail
                    ' The empty iRecvAplyMail case adds nothing, with the same effect as the
                    ' Continue For cases below.
                    Case ADM.iCompetence
                        Continue For
                    Case ADM.sHiKanriID
                        Continue For
                    Case Else
                        keyWord.Add(key, Me(key))
                        clsLog.Debug("key:" & key & " value:" & Me(key))
                End Select
            Next
        End If

        'XMLの設定により強制ログアウト時のロックフィルドデータは表示しない
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
            ' With Solnero_ExclusionKanriID "1", lApproval is dropped from the criteria, and the
            ' level value below is cleared as well.
            keyWord.Remove(ADM.lApproval)
        End If

        'XMLの設定により申請時ロックフィルドデータは表示しない
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            ' With BELNEZA_TokureiShinsei "1", the same happens when the Tokurei value is "false"
            ' in any case.
            If Me("Tokurei").ToLower = "false" Then
                keyWord.Remove(ADM.lApproval)
            End If
        End If

        Dim where As String
        Dim where_approval As String = ""
        where = dbList.createWhere(keyWord, True)

        ' An approval level is used only when the login organisation has lMultiApproval "1";
        ' otherwise where_approval stays blank.
        Dim bMultiApproval As Boolean = dc_loginOGM(OGM.lMultiApproval).Equals("1")

        'XMLの設定により秘密管理者と管理者権限は申請者と同じレベル者をセレクトする
        '複数承認が有効の場合は、ログインユーザーの承認と同レベル時、同レベルの人をセレクトする
        If bMultiApproval Then
            ' With SelectShonin_ShoninSyainShinseiSameLevel ON, a competence 1 or 4 login whose
            ' approval value is not "1" uses its own lApproval; in all other cases
            ' getApprovalLevel computes the level.
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectShonin_ShoninSyainShinseiSameLevel).Equals("ON") AndAlso Not Me("approval").Equals("1") _
                AndAlso (dc_loginADM(ADM.iCompetence).Equals("1") Or dc_loginADM(ADM.iCompetence).Equals("4")) Then
                where_approval = dc_loginADM(ADM.lApproval)
            Else
                where_approval = getApprovalLevel(dc_loginADM, dc_loginOGM, dc_loginADM, False, dbList.dbconnect).ToString
            End If
        End If

        'ロック許可の場合、デフォルトフィールドデータと同じレベル者をセレクトする。デフォルトフィールドデータは必ず0
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
            ' These two settings override any level computed above.
            where_approval = ""
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
            If Me("Tokurei").ToLower = "false" Then
                where_approval = ""
            End If
        End If

        ' getApplyADMWhere receives the multi-approval flag and the possibly blank level; its
        ' condition is joined to the criteria with AND.
        Dim whereLevelString As String = getApplyADMWhere(dc_loginOGM, dc_loginADM, dc_loginADM, bMultiApproval, where_approval)

        where &= " AND " & whereLevelString

        '自分自身を検索対象から外す
        If Not clsSettingXML._dcXMLValue(ConfigKeys.ShoninMyMeishiData).Equals("ON") Then
            'ADMに名刺情報がある場合
            If browserData.ContainsKey("sMeishiSyainNo") Then
                ' Unless ShoninMyMeishiData is ON, the comma-separated sMeishiSyainNo list is
                ' de-duplicated and each number excluded, with single quotes doubled inside the
                ' literal. Example: "A01,A01,B'2" adds AND sSyainNo <> 'A01' AND sSyainNo <>
                ' 'B''2'.
                Dim rmvLoginList As New List(Of String)
                For Each syainno In browserData("sMeishiSyainNo").Split(",")
                    If Not rmvLoginList.Contains(syainno) Then rmvLoginList.Add(syainno)
                Next

                For Each syainno In rmvLoginList
                    where &= " AND sSyainNo <> '" & syainno.Replace("'", "''") & "'"
                Next
            End If
        End If

        Return where
    End Function

    ''' <summary>
    ''' 削除時データチェック
    ''' </summary>
    ''' <param name="dbList">データリスト</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks></remarks>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), _
                                              ByRef ErrMSG As String, ByRef ErrCsv As String _
  , ByRef DBConnection As clsDBConnection _
                                              ) As Boolean
        '戻り値
        Dim returnBool As Boolean = True

        Dim ImportLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        ' DataCheck001 is logged before anything else, so it appears even for an empty list.
        ImportLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)

        clsLog.Debug("deleteDataChek開始")

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            ' An empty list fails at once with Err001.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                returnBool = False
                Exit Try
            End If

            'Declare
            Dim errText As String = ""
            Dim AllerrText As String = ""
            Dim RowNum As Integer = 0   'dbListの行番号
            Dim tbl As New clsDataTable(ADM.tableName, DBConnection)
            Dim registerCompCount As Integer = 0   '秘密管理者数

            'チェックキー
            Dim wherekey As New Dictionary(Of String, String)


            '対象のSQL
            wherekey.Add(ADM.sOrgaID, dc_loginADM(ADM.sOrgaID))
            '秘密管理者（3）のデータ数（セキュリティチェック）
            wherekey.Add(ADM.iCompetence, 3)
            ' Starting count of competence-3 holders in the login organisation; unlike
            ' registration, the organisation filter always applies. It seeds orgaCompCount, which
            ' keeps a remaining-holder count per organisation.
            registerCompCount = tbl.DBSelectCount(tbl.createWhere(wherekey), True)
            '組織ごとの秘密管理者数（削除する行の組織で数える）
            Dim orgaCompCount As New Dictionary(Of String, Integer) From {{dc_loginADM(ADM.sOrgaID), registerCompCount}}

            ' Rows that fail a check are collected here and exported as ErrCsv.
            Dim RectiefilelList As New List(Of Dictionary(Of String, String))      '補正したcsv形式のリスト
            ' Copies of the input rows are iterated, so the checks never touch the caller's
            ' dictionaries.
            Dim RectiefilelListReg As New List(Of Dictionary(Of String, String))
            '↓dbListの内容をコピー
            For Each tmpDic As Dictionary(Of String, String) In dbList
                RectiefilelListReg.Add(New Dictionary(Of String, String)(tmpDic))
            Next

            'エラー時
            Dim RigReList As New List(Of Dictionary(Of String, String))
            ' Indices of failing rows in dbList, removed after the loop; RigReList, declared just
            ' above, keeps every competence-3 row being deleted.
            Dim EditIndxList As New List(Of Integer)

            For Each tmpDic As Dictionary(Of String, String) In RectiefilelListReg

                'ここから初めて空白行(最終行に空白が入ってしまう)でも1件とカウントする
                RowNum += 1
                AllerrText = ""

                '対象のSQL生成用の辞書を作成する
                wherekey.Clear()

                ' Set when no stored record matches; such a row skips the column checks and is
                ' reported with its organisation and employee number.
                Dim DataDoesNotExist As Boolean = False

                'テーブルのキーにてワークテーブルのデータを絞込み
                For Each tmpstr As String In tbl.GetTableKey
                    wherekey.Add(tmpstr, tmpDic(tmpstr))
                Next

                Dim wherecmd As String = tbl.createWhere(wherekey)

                Dim row2dic As New Dictionary(Of String, String)


                ' The lookup uses the table key columns, which must exist in every row.
                If tbl.DBSelectCount(wherecmd, True) > 0 Then
                    'レコードがあったら辞書型に変換
                    tbl.DBSelect(wherecmd, "", "", Nothing, 0, True)
                    row2dic = tbl.getRow2dc
                Else
                    AllerrText &= vbCrLf
                    AllerrText &= clsCommon.gTab(0) & "%DataCheck_Msg_Err003%("
                    AllerrText &= "[%DataCheck_Msg_Err003_1%" & tmpDic(ADM.sOrgaID) & "]"
                    AllerrText &= "[%DataCheck_Msg_Err003_2%" & tmpDic(ADM.sSyainNo) & "])" & vbCrLf
                    DataDoesNotExist = True
                End If

                '秘密管理者（3）を削除しようとした場合
                If DataDoesNotExist = False Then
                    '項目数だけチェック
                    For Each key As String In tmpDic.Keys
                        errText = ""
                        Select Case key
                            Case ADM.sOrgaID
                                ' Same organisation-0 exemption as in registration; any other
                                ' login may delete only within its own organisation.
                                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                                    '媒体管理者ログイン時
                                Else
                                    '同一組織IDチェック
                                    If Not tmpDic(key).ToLower.Equals(dc_loginADM(key).ToLower) Then
                                        '同一の組織IDでない場合、エラー
                                        errText = "%DataCheck_Msg_Err005%(" & dc_loginADM(key) & ")"
                                    End If
                                End If
                            Case ADM.sSyainNo
                                ' Deleting oneself is refused when both the employee number and
                                ' the organisation of the stored record match the login, ignoring
                                ' case.
                                If dc_loginADM(ADM.sSyainNo).ToLower.Equals(row2dic(ADM.sSyainNo).ToLower) And dc_loginADM(ADM.sOrgaID).ToLower.Equals(row2dic(ADM.sOrgaID).ToLower) Then
                                    '自分自身の削除
                                    errText = "%DataCheck_Msg_Err014%"
                                End If

                            Case ADM.iCompetence
                                ' checkComptence runs on the input value; only if it passes is the
                                ' stored competence examined.
                                If checkComptence(tmpDic(key), errText) Then
                                    '秘密管理者が一人もいなくならないかをチェック
                                    If row2dic.Count > 0 Then
                                        If Integer.Parse(row2dic(key)).Equals(3) Then
                                            '操作対象が秘密管理者で、その組織の秘密管理者数が1なら
                                            If Not orgaCompCount.ContainsKey(row2dic(ADM.sOrgaID)) Then
                                                ' An organisation not seen yet is counted once from
                                                ' the table and cached, so several rows for it share
                                                ' one running count.
                                                orgaCompCount.Add(row2dic(ADM.sOrgaID), tbl.DBSelectCount(tbl.createWhere(New Dictionary(Of String, String) From {{ADM.sOrgaID, row2dic(ADM.sOrgaID)}, {ADM.iCompetence, 3}}), True))
                                            End If
                                            ' Example: organisation X holds 2 competence-3
                                            ' records; deleting both takes its count to 1 and then
                                            ' 0, so the second row gets Err011.
                                            orgaCompCount(row2dic(ADM.sOrgaID)) -= 1
                                            ' registerCompCount keeps the lowest remaining count
                                            ' across organisations and decides below whether
                                            ' RigReList goes into ErrCsv.
                                            registerCompCount = Math.Min(registerCompCount, orgaCompCount(row2dic(ADM.sOrgaID)))
                                            RigReList.Add(New Dictionary(Of String, String)(tmpDic))
                                            If orgaCompCount(row2dic(ADM.sOrgaID)) < 1 Then
                                                errText = "%DataCheck_Msg_Err011%"
                                            End If
                                        End If
                                    End If
                                End If
                        End Select

                        If Not errText.Equals("") Then
                            AllerrText &= vbCrLf
                            AllerrText &= clsCommon.gTab(0) & errText & vbCrLf
                            AllerrText &= clsCommon.gTab(0) & "項目名：" & key & vbCrLf
                            AllerrText &= clsCommon.gTab(0) & "項目名（日本語）：" & clsCommon.getLogicalName(ADM.tableName, key) & vbCrLf
                            AllerrText &= clsCommon.gTab(0) & "値：" & tmpDic(key) & vbCrLf
                        End If
                    Next            '項目数だけチェック
                End If

                ' Logged for every row, whether or not it failed.
                ImportLog.importLog("%ImportLog_msg_DataCheck003%", 0, True)

                clsLog.Debug("DelImportDataのチェックを行っています。")
                '不正データをCSVデータから削除する
                If AllerrText.Length > 0 Then
                    ErrMSG &= RowNum.ToString & "%DataCheck_str_RowNum%" & AllerrText
                    RectiefilelList.Add(New Dictionary(Of String, String)(tmpDic))
                    ' RowNum - 1 is the row's index in dbList.
                    EditIndxList.Add(RowNum - 1)
                End If

            Next tmpDic 'Next 行数だけチェック

            ' On any error, failing rows are removed from dbList, leaving only rows that passed.
            If ErrMSG.Length > 0 Then
                returnBool = False

                EditIndxList.Sort()

                ' Removing from the highest index down keeps lower indices valid. Example: indices
                ' 1 and 3 remove 3 first, then 1.
                EditIndxList.Reverse()

                For Each eIndx In EditIndxList
                    dbList.RemoveAt(eIndx)
                Next

                ' When any organisation fell below one holder, all competence-3 rows being deleted
                ' are added to the CSV as well.
                If registerCompCount < 1 Then
                    '秘密管理者が１人以下の場合
                    RectiefilelList.AddRange(RigReList)
                End If

                ' ErrCsv is built from the collected rows using the SEPARATE_STR separator.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(RectiefilelList, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR))
                clsLog.Err("ErrMSG = " & ErrMSG)
                ImportLog.importLog(ErrMSG, 0, False)
                Exit Try
            End If


        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            ' An exception replaces ErrMSG rather than appending to it.
            ErrMSG = ex.Message
            ImportLog.importLog(ErrMSG, 2)
            returnBool = False
        End Try

        Return returnBool   'True：チェックOK　False:チェックNG

    End Function

    ''' <summary>
    '''社員Noのチェック
    ''' </summary>
    ''' <param name="checkStr">チェックする入力値</param>
    ''' <param name="errmsg">戻り値　エラーメッセージ</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function checkSyainNo(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        ' The result is carried in errmsg; bRet stays True on every path. A non-blank
        ' SYAINNO_LENGTH, converted with CDbl, sets a length message that later checks may
        ' overwrite. Example: limit 10 and an 11-character number containing a space ends with
        ' Err015, not the length message.
        Dim bRet As Boolean = True
        If Not clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) = "" Then
            If checkStr.Length > CDbl(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)) Then
                errmsg = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) & "%DataCheck_Msg_Err107%"
            End If
        End If
        ' Blank passes; otherwise the checks run in order and only the first match sets errmsg:
        ' tab, space, comma, non-hankaku, then characters invalid in file names.
        If checkStr.Equals("") Then
            'チェックＯＫ
        ElseIf clsCommon.isInStr_Tab(checkStr) Then
            errmsg = "%DataCheck_Msg_Err133%"
        ElseIf clsCommon.isInStr_Space(checkStr) Then
            errmsg = "%DataCheck_Msg_Err015%"
        ElseIf clsCommon.isInStr_Comma(checkStr) Then
            errmsg = "%DataCheck_Msg_Err104%"
        ElseIf Not clsCommon.isString_Hankaku(checkStr) Then
            errmsg = "%DataCheck_Msg_Err016%"

            'エラーチェック パスに関するチェック文字列を取得
        Else
            ' Characters listed by IO.Path.GetInvalidFileNameChars are refused with Err105.
            Dim invalidCars As Char() = IO.Path.GetInvalidFileNameChars
            Dim index As Integer = checkStr.IndexOfAny(invalidCars)
            If index > -1 Then
                errmsg = "%DataCheck_Msg_Err105%"
            End If
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' パスワードチェック
    ''' </summary>
    ''' <param name="checkStr">チェックする入力値</param>
    ''' <param name="errmsg">戻り値　エラーメッセージ</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function checkPassword(ByVal checkStr As String _
                                   , ByRef errmsg As String _
                                   , ByVal bLoginADMEditMyself As Boolean _
                                   , Optional ImportRow As Dictionary(Of String, String) = Nothing _
                                   ) As Boolean
        ' Blank passes, since the caller handles blanks; spaces and non-hankaku text are refused;
        ' otherwise isPasswordStrength applies the login organisation's and user's policy and
        ' writes any message to errmsg. bRet never changes, so callers must read errmsg.
        Dim bRet As Boolean = True
        If checkStr.Equals("") Then
            'チェックＯＫ
            '文字列が入っていた場合
        ElseIf clsCommon.isInStr_Space(checkStr) Then
            errmsg = "%DataCheck_Msg_Err015%"
        ElseIf Not clsCommon.isString_Hankaku(checkStr) Then
            errmsg = "%DataCheck_Msg_Err016%"
        Else
            'パスワードポリシーのチェック
            Call clsCommon.isPasswordStrength(checkStr _
                                              , dc_loginOGM _
                                              , dc_loginADM _
                                              , errmsg _
                                              , bLoginADMEditMyself _
                                              , ImportRow _
                                              )
        End If
        Return bRet
    End Function
    ''' <summary>
    '''姓名のチェック文字数
    ''' </summary>
    ''' <param name="checkStr">チェックする入力値</param>
    ''' <param name="errmsg">戻り値　エラーメッセージ</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function checkName(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        ' A blank name gives Err006; otherwise a non-blank NAMEMAXLEN sets the maximum, e.g. limit
        ' 20 and a 21-character name give "20%DataCheck_Msg_Err107%".
        Dim bRet As Boolean = True
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            If Not clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN).Equals("") Then
                If checkStr.Length > CDbl(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN)) Then
                    errmsg = clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) & "%DataCheck_Msg_Err107%"
                End If
            End If
        End If
        Return bRet
    End Function


    ''' <summary>
    '''権限のチェック
    ''' </summary>
    ''' <param name="checkInt">チェックする入力値</param>
    ''' <param name="errmsg">戻り値　エラーメッセージ</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function checkComptence(ByVal checkInt As String, ByRef errmsg As String) As Boolean
        Dim bRet As Boolean = True
        ' Allowed competences come from getOperatableCompList for the login user's competence, so
        ' the same value can pass for one login and fail for another.
        Dim iCompList As List(Of Integer) = getOperatableCompList(CInt(dc_loginADM("iCompetence")))

        Dim MisCheckFlg As Boolean = False
        ' Blank gives Err006 and returns False.
        If checkInt.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
            bRet = False
        Else
            If Not IsNumeric(checkInt) Then
                MisCheckFlg = True
            Else
                If Not iCompList.Contains(Integer.Parse(checkInt)) Then
                    MisCheckFlg = True
                End If
            End If
            ' A non-numeric or unlisted value gives Err018 followed by each allowed value and its
            ' name, e.g. "[0:<name>][1:<name>]", and returns False.
            If MisCheckFlg Then
                errmsg = "%DataCheck_Msg_Err018%"
                For Each iCompetence As Integer In iCompList
                    errmsg &= "[" & iCompetence & ":" & clsCommon.getCompName(iCompetence) & "]"
                Next
                bRet = False
            End If
        End If
        Return bRet
    End Function


    ''' <summary>
    '''受信希望メールのチェック
    ''' </summary>
    ''' <param name="checkStr">チェックする入力値</param>
    ''' <param name="errmsg">戻り値　エラーメッセージ</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function checkReceveMail(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Dim bRet As Boolean = True
        ' Blank gives Err006 but still returns True; only values other than "0" and "1" return
        ' False with Err020.
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            Select Case checkStr
                Case "1"
                Case "0"
                Case Else
                    errmsg = "%DataCheck_Msg_Err020%"
                    bRet = False
            End Select
        End If
        Return bRet
    End Function


    ''' <summary>
    '''権限のチェック
    ''' </summary>
    ''' <param name="iComp">操作者権限</param>
    ''' <param name="sSyainNo">被操作者社員No</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function check_icomp(ByVal iComp As Integer, ByVal sSyainNo As String) As Boolean
        Dim returnBool As Boolean = False

        ' Operating on oneself always passes, comparing employee numbers without case.
        If dc_loginADM(ADM.sSyainNo).ToUpper.Equals(sSyainNo.ToUpper) Then
            '自分自身の操作の場合は何もしない
            returnBool = True
            Return returnBool
        End If

        Try
            ' Login competence 0 is refused; 1 and 4 may act only on targets 0 and 1 (target 4
            ' makes both sides of And True and is refused); 2 and 5 on anything except 3; 3 on
            ' anything. A non-numeric login competence ends in the Catch and is refused; refusals
            ' are only logged.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    clsLog.Err("%DataCheck_Msg_Err012%")
                    Return returnBool
                Case 1, 4
                    '操作者管理者
                    If Not iComp = 0 And (Not iComp = 1 Or iComp = 4) Then
                        clsLog.Err("%DataCheck_Msg_Err012%")
                        Return returnBool
                    End If
                Case 2, 5
                    '操作者総務
                    If iComp = 3 Then
                        clsLog.Err("%DataCheck_Msg_Err012%")
                        Return returnBool
                    End If
                Case 3
                    '操作者秘密管理者

            End Select
        Catch ex As Exception
            clsLog.Err("%DataCheck_Msg_Err012%")
            Return returnBool
        End Try

        returnBool = True
        Return returnBool
    End Function
    ''' <summary>
    '''管理IDのチェック
    ''' </summary>
    ''' <param name="checkStr">チェックする入力値</param>
    ''' <param name="Competence">管理者区分</param>
    ''' <returns>エラーメッセージ</returns>
    ''' <remarks>
    ''' 詳細なロジックは設計書参照　
    ''' </remarks>
    Private Function check_KanriID(ByVal checkStr As String _
                                    , ByVal Competence As String _
                                    ) As String
        ' Returns the message key itself; an empty result means the ID passed.
        check_KanriID = ""

        If checkStr.Equals("") Then
            check_KanriID = "%DataCheck_Msg_Err006%"
        Else
            If Not clsCommon.isString_NarrowOnly(checkStr) Then
                check_KanriID = "%DataCheck_Msg_Err016%"
            Else
                ' With IppanDisableMultiKanriID ON, a competence "0" row may not hold several IDs
                ' joined by "|" (Err119).
                If clsSettingXML._dcXMLValue(ConfigKeys.IppanDisableMultiKanriID).Equals("ON") Then
                    If Competence = "0" Then
                        If checkStr.Contains("|") Then
                            check_KanriID = "%DataCheck_Msg_Err119%"
                        End If
                    End If
                End If
            End If
        End If
        Return check_KanriID
    End Function

    ''' <summary>
    '''所属オフィスコードのチェック
    ''' </summary>
    ''' <param name="checkStr">チェックする入力値</param>
    ''' <param name="errmsg">戻り値　エラーメッセージ</param>
    ''' <returns>True：チェックOK　False:チェックNG</returns>
    ''' <remarks>
    ''' 説明
    ''' 文字数、必須、ファイル名に使えない文字をチェックする
    ''' </remarks>
    Private Function checkOfficeCode(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Dim bRet As Boolean = True

        '1．文字数チェック
        If checkStr.Length > 50 Then
            ' More than 50 characters sets the length message, which a later invalid-character
            ' match overwrites.
            errmsg = "50%DataCheck_Msg_Err107%"
        End If

        ' Blank gives Err006; bRet stays True on every path, so callers must read errmsg.
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            Dim invalidCars As Char() = IO.Path.GetInvalidFileNameChars
            Dim index As Integer = checkStr.IndexOfAny(invalidCars)
            If index > -1 Then
                errmsg = "%DataCheck_Msg_Err105%"
            End If
        End If

        Return bRet
    End Function


End Class
