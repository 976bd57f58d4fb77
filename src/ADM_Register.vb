' Saves an ADM record after a permission check and can write related rows in the same request.
' result_initProc decides permission from the login competence, OGM flags and XML settings, then
' sets the page data. register_MainProc builds a key from dbValue, then inserts (mode "I", only
' when no row with that key exists) or updates (mode "U"). Depending on settings, it then copies
' the row to a paired organisation through registADM_mdrt and adds an MSD row for new records.
' Each table object runs its own transaction; all of them are committed after the main save
' succeeds and rolled back when it fails or throws.
Imports System.Web.UI

Public Class ADM_Register
    Inherits Register_PageBase
    Public Overrides Sub result_initProc()
        'モバイルのアクセスを制限する。
        If isMobile() Then
            mobileError()
            Exit Sub
        End If
        Dim isCompetenceErr As Boolean = False
        ' Competence 0 is denied. Competence 1 passes only when ShoninCheck_ADM is "1" or "2", and
        ' 2 or 5 only when iSyainFlg is "1". Competence 4 passes only when
        ' ADM_DairiShinseiSyainMaster is "ON" and ShoninCheck_ADM is "1" or "2". Any other number
        ' passes.
        Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
            Case 0
                isCompetenceErr = True
            Case 1
                '正社員管理者ではない場合に権限なし
                If (Not (_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2"))) Then
                    isCompetenceErr = True

                End If
            Case 2, 5
                If (Not _dc_loginOGM(OGM.iSyainFlg).Equals("1")) Then
                    isCompetenceErr = True

                End If

            Case 4 '営業所管理者の場合

                '代理申請により社員マスタも設定できる場合
                If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                    '正社員管理者ではない場合に権限なし
                    If (Not (_dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2"))) Then
                        isCompetenceErr = True
                    End If
                Else
                    isCompetenceErr = True
                End If

        End Select
        'ログイン者のADMユーザが一般の場合はこちら
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
            ' With LoginUserEdit "ON" every denial above is cleared. Competence 0, 1 and 4 then
            ' use the Register_Result_UserEdit.html template.
            isCompetenceErr = False
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case 0, 1, 4 '登録結果のみへ
                    HTMLFileName = "Register_Result_UserEdit.html"
                Case Else

            End Select
        End If
        'XML設定より営業所側追加モード以外で、営業所側で本メニューを実行した場合等、
        '権限が無ければ権限外の表示を行う
        If (isCompetenceErr = True) Then
            notCompetenceError()
        End If

        ' When the backPage request value is empty, ADM_List.aspx is passed instead.
        Me.set_PageDataProc("ADM_Search.aspx", CStr(IIf(Me("backPage").Equals(""), "ADM_List.aspx", Me("backPage"))), "%ADM_Master_Title%", "")

    End Sub
    ''' <summary>
    ''' 一般画面処理メソッド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function register_MainProc() As Boolean
        Dim rtn As Boolean = False
        Dim tableKey As New Dictionary(Of String, String)
        Dim clsMSDTable As clsMSDTable
        Dim cGMD As clsDataTable
        Try
            '申請フロー利用かどうかをチェックする
            If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then
                ' While the apply flow is enabled, only a row with competence "0" keeps the
                ' iApplyFlow sent in the request; every other competence is forced to "0".
                If dbValue.TableValue.Rows(0)(ADM.iCompetence) = "0" Then
                    dbValue.TableValue.Rows(0)(ADM.iApplyFlow) = Me(ADM.iApplyFlow)
                Else
                    dbValue.TableValue.Rows(0)(ADM.iApplyFlow) = "0"
                End If
            End If

            'トランザクション開始
            dbValue.DBBeginTransaction()
            'キーとなる文字列を取り出す
            For Each key As String In dbValue.GetTableKey
                'データテーブルにデータがあるか検証する
                For Each row As DataRow In dbValue.TableValue.Rows
                    ' A DBNull key in any row rolls back the begun transaction and makes the
                    ' function return False without saving anything.
                    If IsDBNull(row(key)) Then
                        '設定されていないカラム名無いときは終了
                        clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                        dbValue.DBRollBack()
                        Exit Function
                    Else
                        'キーとなるWhere条件を生成する
                        tableKey.Add(key, clsCommon.DBNull2String(row(key)))
                    End If
                Next

            Next
            clsLog.Debug("Edit_Mode : " & Me("Edit_Mode"), Nothing)
            '登録か更新か判断
            Select Case Me("Edit_Mode")
                Case "I" '登録のとき
                    ' Any existing row with the same key sets message Error002 and leaves rtn
                    ' False, so the later branch rolls back instead of inserting.
                    If (dbValue.DBSelectCount(dbValue.createWhere(tableKey, False, True, True, False), True) > 0) Then
                        'キー情報で登録されているデータがある場合登録を行わない
                        rtn = False
                        Me.setMSG("%Register_PageBase_Msg_Error002%")
                    Else
                        '登録を実行
                        rtn = dbValue.DBInsert(Nothing)
                    End If
                Case "U" '更新の場合
                    rtn = dbValue.DBUpdate("", True, Nothing, True, True)
                Case Else
                    ' Any other Edit_Mode leaves rtn False, so nothing is committed.
                    clsLog.Debug("正しくないモードが設定されています。", Nothing)
            End Select
            'XML設定を読み込み、外勤、外勤MDRT追加フラグがONであったら
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                '外勤 外勤MDRT共通法人、コードから一致するものがあった場合は両方に登録
                'ADMテーブルの値を保存
                cGMD = New clsDataTable(ADM.tableName, DBConnection)
                cGMD.DBBeginTransaction()
                If rtn = True Then
                    Dim rtnMDRT As Boolean = False
                    'OGMテーブルデータの外勤フラグが0（通常社員）以外
                    If _dc_loginOGM(OGM.iGaikinFlg) <> "0" Then
                        clsLog.Debug("--------START 外勤、外勤MDRTで同じ社員を登録する--------", Nothing)

                        Dim targetOrgaID As String = ""
                        Dim dcRegistADM_mdrt As New Dictionary(Of String, String)
                        ' Flag "2" drops the last five characters of the organisation ID, and any
                        ' other non-"0" flag appends "_mdrt". For example, "ABC" becomes
                        ' "ABC_mdrt", and "ABC_mdrt" with flag "2" becomes "ABC". IDs shorter than
                        ' five characters make Substring throw into the Catch.
                        If _dc_loginOGM(OGM.iGaikinFlg) = "2" Then
                            ' 外勤MDRTの場合
                            targetOrgaID = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - 5)
                        Else
                            ' 外勤の場合(法人コードにMDRTのコードをプラスで付加）
                            '外勤MDRT法人コード=外勤法人コード&"_mdrt"
                            targetOrgaID = _dc_loginOGM(OGM.sOrgaID) + "_mdrt"
                        End If
                        Dim clsOGM As New clsDataTable(OGM.tableName, DBConnection)
                        '外勤、外勤MDRT法人コードに差異が無いとき
                        Dim dcOrgaKey As New Dictionary(Of String, String)
                        dcOrgaKey.Add(OGM.sOrgaID, targetOrgaID)
                        'OGMテーブルに上記法人があれば
                        If clsOGM.DBSelectCount(clsOGM.createWhere(dcOrgaKey, False, True, True, False), True) > 0 Then
                            ' registADM_mdrt fills dcRegistADM_mdrt with each column's value, and
                            ' that dictionary is dumped to the debug log when the copy fails.
                            rtnMDRT = registADM_mdrt(cGMD, targetOrgaID, dcRegistADM_mdrt)

                        End If
                        '登録結果判定
                        If rtnMDRT Then
                            clsLog.Debug("登録成功", Nothing)
                        Else
                            clsLog.Debug("登録失敗", Nothing)
                            clsLog.Debug("@@@登録失敗社員情報@@@", Nothing)
                            For Each key As String In dcRegistADM_mdrt.Keys
                                clsLog.Debug(key & "：" & dcRegistADM_mdrt.Item(key), Nothing)
                            Next
                        End If
                        clsLog.Debug("--------END 外勤、外勤MDRTで同じ社員を登録する--------", Nothing)

                    End If
                End If
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaADMNewAndMSDIns).Equals("1") Then
                '新規作成時のみ、MSDテーブル情報を登録
                'iniファイルでMSDテーブルへのインサート許可ティンっているか＆編集モードが「I」(新規作成)の場合
                If Me("Edit_Mode") = "I" Then
                    'MSDテーブルを生成する
                    clsMSDTable = New clsMSDTable("", DBConnection)
                    'MSDデータをADMの情報から追加する
                    Dim row As DataRow
                    'MSCデータテーブルに空の行を用意
                    row = clsMSDTable.TableValue.NewRow
                    '項目を設定する
                    row.Item(MSD.sOrgaID) = dc_loginOGM.Item(OGM.sOrgaID)
                    ' The organisation comes from the login, and the employee number, names and
                    ' email come from the saved ADM row. The other fields get fixed starting
                    ' values: card number "1", pattern 1, name output flags 1, and zeros.
                    row.Item(MSD.sSyainNo) = dbValue.TableValue.Rows(0)(ADM.sSyainNo)
                    row.Item(MSD.sMeishiNo) = "1"
                    row.Item(MSD.lKigawari) = 0
                    row.Item(MSD.lOrderStatus) = 0
                    row.Item(MSD.lPAPR_MODE) = 0
                    row.Item(MSD.lPrintSide) = 0
                    row.Item(MSD.lPatternID) = 1
                    row.Item(MSD.sNameSei) = dbValue.TableValue.Rows(0)(ADM.sNameSei)
                    row.Item(MSD.sNameMei) = dbValue.TableValue.Rows(0)(ADM.sNameMei)
                    row.Item(MSD.lSeiOut) = 1
                    row.Item(MSD.lMeiOut) = 1
                    'メールアドレス設定
                    ' ADMのメールアドレスを初期設定する
                    row.Item(MSD.sEmail) = dbValue.TableValue.Rows(0)(ADM.sEMail)
                    ' 登録するOGMが、外勤MDRT版かどうか
                    If dc_loginOGM(OGM.iGaikinFlg) = 3 Then
                        ' 外勤MDRT版なら、メールアドレスは初期設定しない。【CUSTOMIZE】
                        row.Item(MSD.sNameSei) = ""
                        row.Item(MSD.sNameMei) = ""
                        row.Item(MSD.sEmail) = ""
                    End If
                    clsMSDTable.TableValue.Rows.Add(row)
                    clsMSDTable.DBBeginTransaction()
                    ' The upsert result is not checked; the MSD transaction is committed or rolled
                    ' back only according to rtn below.
                    If clsMSDTable.DBMSDUpsert(cKey, True, False, Nothing) Then
                    End If
                End If
            End If
            '登録したデータの平文データが存在すればそれも削除する
            If rtn Then
                Dim clsADM_Password As New clsDataTable(ADM_Password.tableName, DBConnection)
                ' The password table is filtered with the same key dictionary used for the save,
                ' so only rows for this record are removed.
                Dim where As String = clsADM_Password.createWhere(tableKey, False, True, True, False)
                If clsADM_Password.DBSelectCount(where, True) > 0 Then
                    clsADM_Password.DBDelete(where)
                    clsLog.Debug("平文パスワードの削除を行いました。", Nothing)
                End If
                ' Commits run in order: the main ADM save, then the paired copy, then the MSD row.
                dbValue.DBCommit()
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    '入力した法人コードで登録があったとき、
                    If Not cGMD Is Nothing Then
                        cGMD.DBCommit()
                    End If
                End If
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaADMNewAndMSDIns).Equals("1") Then
                    If (Me("Edit_Mode") = "I") Then
                        clsMSDTable.DBCommit()
                    End If
                End If
            Else
                dbValue.DBRollBack()
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    '入力した法人コードで登録があったとき、
                    If Not cGMD Is Nothing Then
                        cGMD.DBRollBack()
                    End If
                End If
                If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaADMNewAndMSDIns).Equals("1") Then
                    '新規作成時のみ、MSDテーブル情報を登録
                    'iniファイルでMSDテーブルへのインサート許可ティンっているか＆編集モードが「I」(新規作成)の場合
                    If (Me("Edit_Mode") = "I") Then
                        clsMSDTable.DBRollBack()
                    End If
                End If
            End If

        Catch ex As Exception
            rtn = False
            clsLog.Err(ex.Message, Nothing)
            ' Every object that may have begun a transaction is rolled back. The Nothing checks
            ' cover objects that were never created before the exception.
            dbValue.DBRollBack()
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                If Not cGMD Is Nothing Then
                    cGMD.DBRollBack()
                End If
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaADMNewAndMSDIns).Equals("1") Then
                '新規作成時のみ、MSDテーブル情報を登録
                'iniファイルでMSDテーブルへのインサート許可ティンっているか＆編集モードが「I」(新規作成)の場合
                If (Me("Edit_Mode") = "I") Then
                    If Not clsMSDTable Is Nothing Then
                        clsMSDTable.DBRollBack()
                    End If
                End If
            End If
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' 選択された法人に対し、入力された内容のデータを登録する
    ''' </summary>
    ''' <param name="cADM">ADMテーブル</param>
    ''' <param name="targetOrgaID">対象の法人コード</param>
    ''' <param name="dcRegistADM">入力データ</param>
    ''' <returns></returns>
    Protected Function registADM_mdrt(cADM As clsDataTable, targetOrgaID As String, ByRef dcRegistADM As Dictionary(Of String, String)) As Boolean
        Dim rtn As Boolean = False
        'クローン作成
        Dim clonedADMData = dbValue.TableValue.Clone
        Dim clonedADMDataRecord = clonedADMData.NewRow
        ' Only the first record in listValue is used because of Exit For. If listValue is empty,
        ' the row keeps its column defaults and dcRegistADM stays empty.
        For Each record In listValue
            For Each col As DataColumn In clonedADMData.Columns
                Dim dataType As Type = col.DataType
                '対象法人コードの場合
                If col.ColumnName = OGM.sOrgaID Then
                    ' The sOrgaID column takes the target organisation, and every other column
                    ' copies the first record. CTypeDynamic converts each value to the column's
                    ' DataType.
                    clonedADMDataRecord(col) = CTypeDynamic(targetOrgaID, col.DataType)

                    'ログ設定
                    dcRegistADM.Add(col.ColumnName, targetOrgaID)
                Else
                    clonedADMDataRecord(col) = CTypeDynamic(record(col.ColumnName), col.DataType)
                    'ログ設定
                    dcRegistADM.Add(col.ColumnName, record(col.ColumnName))
                End If
            Next
            Exit For

        Next
        clonedADMData.Rows.Add(clonedADMDataRecord)
        ' The cloned table replaces cADM's TableValue, so the upsert writes only this one row
        ' inside the transaction the caller began on cADM.
        cADM.TableValue = clonedADMData
        rtn = cADM.DBUpsert(False, False, Nothing)
        Return rtn
    End Function
    ''' <summary>
    ''' 一般画面設定メソッド
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        ' テーブル設定
        tableName = ADM.tableName
    End Sub
End Class
