''' <summary>
''' Runs a two-step self sign-up into the employee master, choosing the step by whether the request
''' carries an "id". Without one, register builds a single row for the temporary registration table
''' from the request values, adding a fresh dash-less GUID and the current time. It validates the
''' row with the table's DataCheck_base, writes it, and mails a confirmation URL ending in that
''' GUID. With an "id", RegisterADM finds the matching temporary row, checks it against the
''' configured ExpirationDate, copies it into the ADM table and deletes it. The fields dbValue,
''' listValue and dcValue are filled by register and read by register_MainProc, so register must run
''' first.
''' </summary>
Public Class ADM_SignUp_Register
    Inherits PageBase
    '==============================================
    '社員登録用テーブル操作クラスの生成
    '==============================================
    Protected dbValue As clsDataTable

    '==============================================
    '入力項目クラスのリストを作成
    '==============================================
    Protected listValue As List(Of Dictionary(Of String, String))

    '==============================================
    '入力項目クラスの作成
    '==============================================
    Protected dcValue As Dictionary(Of String, String)

    '==============================================
    'テーブル名の設定
    '==============================================
    Protected tableName As String = tblADMTmpRegist.tableName

    ''' <summary>
    ''' Both start empty and are appended to only by BACKURL_set, which puts them into the
    ''' %BACK_PROC% and %FORM_BACK% placeholders of the page template.
    ''' </summary>
    Protected BACK_PROC As String = String.Empty
    Protected FORM_BACK As String = String.Empty

    Public Overrides Sub mainProc()

        ' This flag only chooses where the page leads afterwards: True sends the browser to
        ' Login.aspx, and False posts the entered values back to ADM_Edit_SignUp.aspx. The
        ' confirmation branch sets it True before RegisterADM runs, so that branch leads to
        ' Login.aspx whether or not the final registration succeeds.
        Dim bProvRegistResult As Boolean = False
        ' An empty "id" means a first submission of the sign-up form; a non-empty one is the GUID
        ' carried by the confirmation mail link.
        If Me("id").Equals("") Then
            '仮登録
            If register() = True Then
                '仮登録が完了したんやで。メールをみてや。
                bProvRegistResult = True
                ' Only the success text is set here; failure texts are set inside register and
                ' register_MainProc.
                setMSG("<h5 class=""text15"">%Register_Msg_ProvRegist%</h5>")
            Else

            End If
        Else
            '本登録
            bProvRegistResult = True
            ' RegisterADM sets its own failure texts: already registered, link expired, insert
            ' failed, or an exception message.
            If RegisterADM() = True Then
                setMSG("<h5 class=""text15"">%Register_Msg_SignUpComplete%</h5>")
            Else

            End If
        End If


        ' Runs after both branches, so the back-navigation placeholders are always filled.
        BACKURL_set(bProvRegistResult)

    End Sub

    ''' <summary>
    ''' Names the template in which this page's %...% placeholders are replaced.
    ''' </summary>
    Protected Overrides Sub startProc()
        Me.HTMLFileName = "ADM_SignUp_Register.html"
    End Sub

    '----------------------------------------------------------------------
    '関数名：createGUID
    '機能　：ＧＵＩＤを作成する
    '返り値：ＧＵＩＤ
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function createGUID() As String
        ' Guid.ToString() yields the 36-character hyphenated form; register strips the hyphens,
        ' leaving 32 hex digits that end the confirmation URL and are later matched against the
        ' request "id".
        Return Guid.NewGuid().ToString()
    End Function

    '----------------------------------------------------------------------
    '関数名：register
    '機能　：仮登録処理
    '返り値：True:登録成功,False:登録失敗
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function register() As Boolean

        '----------------------------------------------------------------------
        '--------------------共通処理----------------------------------------
        '----------------------------------------------------------------------
        '==============================================
        '社員登録用テーブル操作クラスの生成
        '==============================================
        dbValue = New clsDataTable(tableName, DBConnection)

        '==============================================
        '入力項目クラスのリストを作成
        '==============================================
        listValue = New List(Of Dictionary(Of String, String))

        '==============================================
        '入力項目クラスの作成
        '==============================================
        dcValue = New Dictionary(Of String, String)

        ' Exit Function after a failed check returns the function's default value, False; bResult
        ' itself is only returned at the end.
        Dim bResult As Boolean = False


        '==============================================
        '登録するデータを格納
        '==============================================
        Dim sErrMSG As String
        Dim sWhere As String

        ' Gives every column of the temporary table exactly one dcValue entry, so the later lookup
        ' by column name always finds a value. The GUID and registDate columns are always
        ' generated here, even if the request sends them. Other empty request values get the
        ' column type's initial value from clsCommon.set_initval2str, and non-empty ones are kept
        ' as raw request strings.
        For Each tableColumn As DataColumn In dbValue.TableValue.Columns
            If Me(tableColumn.ColumnName).Equals("") OrElse tableColumn.ColumnName = tblADMTmpRegist.sGUID OrElse tableColumn.ColumnName = tblADMTmpRegist.registDate Then

                Select Case tableColumn.ColumnName.ToString
                    Case tblADMTmpRegist.sGUID
                        Dim sGUID As String = createGUID()
                        sGUID = sGUID.Replace("-", "")
                        dcValue.Add(tableColumn.ColumnName, sGUID)
                    Case tblADMTmpRegist.registDate
                        ' CStr formats the time with the current culture; getExpDate and
                        ' checkExpDate later parse this same string back with CType.
                        Dim registDate As String = CStr(DateTime.Now)
                        dcValue.Add(tableColumn.ColumnName, registDate)
                    Case Else
                        dcValue.Add(tableColumn.ColumnName, clsCommon.set_initval2str(tableColumn.DataType))
                End Select
            Else
                dcValue.Add(tableColumn.ColumnName, Me(tableColumn.ColumnName))
            End If
        Next

        '--入力項目をリストに格納
        listValue.Add(dcValue)

        '==============================================
        'データのチェック
        'チェックでエラーの場合、構成クラスにメッセージを格納
        '==============================================
        sErrMSG = ""
        sWhere = ""
        ' The checker is chosen by table name and initialised with the raw browser data.
        ' registerDataChecklist then validates the one dictionary, and on failure sErrMSG holds
        ' the text shown to the user.
        Dim Checklist As DataCheck_base = DataCheck_base.GetInstance(tableName)
        Checklist.Proc_init(Nothing, Nothing, browserData)

        If Checklist.registerDataChecklist(listValue, sErrMSG, DBConnection, cKey) = False Then

            setMSG(sErrMSG)
            bResult = False

            Exit Function
        End If

        '取得データをデータテーブルに格納
        Dim tmptb As DataTable = dbValue.TableValue.Clone
        Dim tmpRow As DataRow = tmptb.NewRow
        For Each dic As Dictionary(Of String, String) In listValue
            For Each tmpColumn As DataColumn In tmptb.Columns
                Dim tmpDataType As Type = tmpColumn.DataType
                ' CTypeDynamic converts each stored string to the column's runtime type; for
                ' example, the registDate string becomes a DateTime for a DateTime column.
                tmpRow(tmpColumn) = CTypeDynamic(dic(tmpColumn.ColumnName), tmpColumn.DataType)
            Next
            ' Stops after the first dictionary; listValue holds only one here.
            Exit For
        Next
        tmptb.Rows.Add(tmpRow)
        dbValue.TableValue = tmptb

        '==============================================
        '共通処理外　ここから
        '==============================================
        bResult = register_MainProc()
        Return bResult

    End Function


    '----------------------------------------------------------------------
    '関数名：register_MainProc
    '機能　：仮登録実処理
    '返り値：True:実行成功,False:実行失敗
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function register_MainProc() As Boolean
        Dim result As Boolean = False

        ' Collects the key values of the single row. A DBNull key logs an error and jumps to
        ' Exit_Fnc, which returns False without setting a user message and without sending mail.
        Dim keyDic As New Dictionary(Of String, String)
        For Each sKey In dbValue.GetTableKey
            For Each tmprow As DataRow In dbValue.TableValue.Rows
                If IsDBNull(tmprow(sKey)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                    GoTo Exit_Fnc
                End If
                keyDic.Add(sKey, DBNull2String(tmprow(sKey)))

            Next
        Next
        ' Counting rows that match the key decides between update and insert, so a repeated
        ' submission with the same key overwrites the earlier temporary row.
        If dbValue.DBSelectCount(dbValue.createWhere(keyDic, False, True, True, False), True) > 0 Then
            '新規登録処理の編集(Insert処理の後に来た場合を考慮し、昔のデータに上書きする)
            result = dbValue.DBUpdate("", False, Nothing, True, True)
        Else
            '新規に追加
            result = dbValue.DBInsert(Nothing)
        End If

        '#####################################################
        'メール送信処理(IDがない場合は、メールは送る必要がない)
        '#####################################################
        If result Then
            ' Mail is sent only after a successful write. A mail failure turns the result False,
            ' so the user sees the failure text even though the row is already stored.
            result = sendProvRegistMail(dbValue)
        End If
        If Not result Then setMSG("<h5 class=""text15"">%Register_Msg_SignUpFalse%</h5>")

' Reached directly only from the missing-key case; result is still False there.
Exit_Fnc:

        Return result
    End Function

    '//20173007
    Private Function sendProvRegistMail(ByVal dbValue As clsDataTable) As Boolean
        Dim ret As Boolean = False
        '次のデータを設定


        Dim dcData As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' Reads the just-written row back as strings, so the GUID and registDate in the mail are
        ' the stored values.
        dcData = dbValue.getRow2dc()

        '===========================================
        '本登録処理
        '===========================================
        Dim The_Mailer As clsMailer = New clsMailer
        Dim Tolist As New List(Of String)
        Tolist.Add(dcData(tblADMTmpRegist.sEMail))
        Dim FromName As String = ""
        Dim MailTemp_Name As String = "SignUpUketsuke"
        ' The SignUpUketsuke template's %...% tokens are replaced one by one below; Replace leaves
        ' any token the template lacks untouched.
        Dim Body As String = clsWebCommon.getMailTemplate(MailTemp_Name, stringResources, FromName)
        Body = Body.Replace("%ORGAID%", dcData(tblADMTmpRegist.sOrgaID))
        Body = Body.Replace("%SYAINNO%", dcData(tblADMTmpRegist.sSyainNo))
        Body = Body.Replace("%EMAIL%", dcData(tblADMTmpRegist.sEMail))
        Body = Body.Replace("%BUSHO%", dcData(tblADMTmpRegist.sBusho))
        Body = Body.Replace("%NAME%", dcData(tblADMTmpRegist.sNameSei) + " " + dcData(tblADMTmpRegist.sNameMei))
        ' The link is the configured SignUpURL followed by the 32-digit GUID; RegisterADM looks
        ' the row up by that GUID.
        Body = Body.Replace("%URL%", clsSettingXML._dcXMLValue(ConfigKeys.SignUpURL) + dcData(tblADMTmpRegist.sGUID))
        ' Shows registDate plus the configured period, with seconds dropped by RoundDate as in
        ' checkExpDate. For example, with "h,24" and registration at 10:15:42, the mail shows
        ' 10:15 on the following day.
        Dim expDate As String = getExpDate(dcData(tblADMTmpRegist.registDate))
        expDate = RoundDate(expDate)
        Body = Body.Replace("%EXP_DATE%", expDate)

        ' Only the exact value "ON" skips sending; ret then becomes True as if the mail had gone
        ' out.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.demoMode).Equals("ON") Then
            '仮登録	
            ret = The_Mailer.SendMail(Tolist, FromName, Body)
        Else
            ret = True
        End If
        Return ret


    End Function

    '----------------------------------------------------------------------
    '関数名：RegisterADM
    '機能　：本登録処理
    '返り値：True:登録成功,False:登録失敗
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function RegisterADM() As Boolean

        ' Each Exit Function below returns the function's default value, False, which matches the
        ' False assigned to bResult just before it.
        Dim bResult As Boolean = True
        Try
            clsLog.Debug("本登録処理開始")

            Dim tableName As String = tblADMTmpRegist.tableName
            Dim dcValueADM As New Dictionary(Of String, String)
            Dim dbADMTmpRegist As New clsDataTable(tableName, DBConnection)
            Dim keyDic As New Dictionary(Of String, String)

            ' The request "id" is used only as a key value passed to createWhere.
            keyDic.Add(tblADMTmpRegist.sGUID, Me("id"))

            Dim where As String = dbADMTmpRegist.createWhere(keyDic)

            '--既に登録されたか確認
            clsLog.Debug("URL二重クリックをチェック")
            ' No matching row means the GUID was never stored or its row was already deleted after
            ' a successful transfer; both cases show the AlreadyRegist message.
            If dbADMTmpRegist.DBSelectCount(where) = 0 Then
                setMSG(stringResources.GetString("Register_Msg_AlreadyRegist"))
                bResult = False
                clsLog.Debug("URLが二重クリックされました")
                Exit Function
            End If

            '--データ取得
            clsLog.Debug("仮登録情報を取得")
            dbADMTmpRegist.DBSelect(where)
            dcValueADM = dbADMTmpRegist.getRow2dc()

            '--登録日の取得・有効期限のチェック
            clsLog.Debug("URLの有効期限をチェック")
            ' Expiry is judged from the registDate stored at first submission, not from when the
            ' mail was sent.
            If Not checkExpDate(dcValueADM.Item(tblADMTmpRegist.registDate)) Then
                setMSG(stringResources.GetString("Register_Msg_ExpDate_False"))
                bResult = False
                clsLog.Debug("URLの有効期限切れ")
                Exit Function
            End If

            '--Insert時の不要データの削除
            dcValueADM.Remove(tblADMTmpRegist.registDate)
            ' GUID and registDate exist only in the temporary table. Removing them leaves the
            ' entries that InsertADM copies into ADM columns of the same name.
            dcValueADM.Remove(tblADMTmpRegist.sGUID)

            ' The temporary row is deleted only after a successful insert, so a failed insert
            ' leaves the link usable until it expires. The delete's result is not checked, so
            ' bResult stays True whether or not the delete succeeds.
            If InsertADM(dcValueADM) Then  '--Insert成功
                clsLog.Debug("社員マスタへのInsert終了")
                '--仮登録テーブルからDelete
                DeleteADMTmpRegist(dbADMTmpRegist, Me("id"))
            Else
                '--Insert失敗
                bResult = False
                clsLog.Debug("社員マスタへのInsert失敗")
                setMSG(stringResources.GetString("Register_Msg_SignUpFalse"))
                Exit Function
            End If

            clsLog.Debug("本登録処理終了")

        Catch ex As Exception
            bResult = False
            ' Any exception in the steps above becomes False with its raw message shown.
            setMSG(ex.Message)
        End Try
        Return bResult

    End Function

    '----------------------------------------------------------------------
    '関数名：checkExpDate
    '機能　：有効期限のチェック
    '返り値：True:期限内、False:期限外
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function checkExpDate(ByVal registDate As String) As Boolean
        Dim bResult As Boolean

        Try
            ' The setting has the form "unit,count", with unit h, d or y; for example, "d,3" adds
            ' three days to the registration time.
            Dim sExpDate As String = clsSettingXML._dcXMLValue(ConfigKeys.ExpirationDate)  '--有効期限の取得
            Dim ExpDate As DateTime = DateTime.Now                                             '--現在日時の取得
            Dim dtRegistDate As DateTime = CType(registDate, DateTime)                           '--登録日の取得
            Dim tmpDate As DateTime
            Dim sExpDateType As String = ""

            clsLog.Debug("登録日：" & registDate)
            '有効期限の計算
            Select Case sExpDate.Split(",")(0)
                Case "h"   '--時間指定
                    Dim hours As Integer = CType(sExpDate.Split(",")(1), Integer)               '--時間の取得
                    tmpDate = dtRegistDate.AddHours(hours)                                        '--一時的に入れておく
                    ' Seconds are dropped, so the deadline falls on a whole minute. With "h,24"
                    ' and registration at 10:15:42, the deadline is 10:15:00 the next day, and a
                    ' click at 10:15:30 fails.
                    sExpDateType = RoundDate(tmpDate.ToString)                                  '--文字列に変換

                Case "d"   '--日数指定
                    Dim days As Integer = CType(sExpDate.Split(",")(1), Integer)                '--日数の取得
                    tmpDate = dtRegistDate.AddDays(days)                                          '--一時的に入れておく
                    sExpDateType = RoundDate(tmpDate.ToString)                                  '--文字列に変換

                Case "y"   '--年指定
                    Dim years As Integer = CType(sExpDate.Split(",")(1), Integer)               '--年の取得
                    tmpDate = dtRegistDate.AddYears(years)                                        '--一時的に入れておく
                    sExpDateType = RoundDate(tmpDate.ToString)                                  '--文字列に変換

            End Select

            '有効期限のチェック
            tmpDate = CType(sExpDateType, DateTime)                                             '--文字列を日付型に変換
            ' A current time exactly equal to the deadline still counts as within it.
            If ExpDate < tmpDate Or ExpDate = tmpDate Then
                bResult = True
            Else
                bResult = False
            End If

        Catch ex As Exception
            ' Parse errors in registDate, the unit or the count all end here as expired.
            clsLog.Err(ex.Message)
            bResult = False
        End Try

        Return bResult

    End Function

    '----------------------------------------------------------------------
    '関数名：getExpDate
    '機能　：取得した登録日を使い、有効期限を計算する
    '返り値：有効期限
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function getExpDate(ByVal registDate As String) As String
        ' Uses the same arithmetic as checkExpDate but returns the unrounded string. An unknown
        ' unit returns the registration date unchanged. Parse errors are not caught here and
        ' propagate out of sendProvRegistMail.
        Dim sResult As String = registDate

        Dim sExpDate As String = clsSettingXML._dcXMLValue(ConfigKeys.ExpirationDate)  '--有効期限の取得
        Dim ExpDate As DateTime = DateTime.Now                                             '--現在日時の取得
        Dim dtRegistDate As DateTime = CType(registDate, DateTime)                           '--登録日の取得
        Dim tmpDate As String = ""

        '有効期限の計算
        Select Case sExpDate.Split(",")(0)
            Case "h"   '--時間指定
                Dim hours As Integer = CType(sExpDate.Split(",")(1), Integer)             '--時間の取得
                sResult = dtRegistDate.AddHours(hours).ToString                             '--時間の足し算

            Case "d"   '--日数指定
                Dim days As Integer = CType(sExpDate.Split(",")(1), Integer)             '--日数の取得
                sResult = dtRegistDate.AddDays(days).ToString                               '--日数の足し算

            Case "y"   '--年指定
                Dim years As Integer = CType(sExpDate.Split(",")(1), Integer)             '--年の取得
                sResult = dtRegistDate.AddYears(years).ToString                             '--年の足し算

        End Select

        Return sResult

    End Function

    '----------------------------------------------------------------------
    '関数名：RoundDate
    '機能　：秒を丸める
    '返り値：秒を丸めた日付(文字列)
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function RoundDate(ByVal registDate As String) As String
        Dim sResult As String = registDate

        ' Parses and reformats with the culture's short date and short time formats, keeping date,
        ' hours and minutes; for example, a time of 10:15:42 becomes 10:15.
        Dim date1 As String = CType(registDate, DateTime).ToShortDateString           '--日付を取得(年月日)
        Dim date2 As String = CType(registDate, DateTime).ToShortTimeString           '--時間を取得(時分のみ,秒はとれない)
        Dim date3 As String = date1 & " " & date2                                     '--日付と時間を結合

        sResult = date3

        Return sResult

    End Function

    ''' <summary>
    ''' Expects a four-digit year followed by month, day, hour and minute, each preceded by one
    ''' separator character and written with two digits. The loop skips the separator, and if the
    ''' field starts with "0" it drops the zero and keeps one digit, so "05" becomes "5". It joins
    ''' the fields with the characters 年, 月, 日, 時 and 分.
    ''' </summary>
    private function ConvertToJPN(ByVal sDate As String)As String
        Dim sResult As String = sDate
        Dim tmpDate As String = ""
        Dim list As List(Of String) = New List(Of String)
        Dim tmp As String = sDate

        list.Add(Left(tmp, 4))
        tmp = tmp.Substring(4)
        For index As Integer = 0 To 3
            tmp = tmp.Substring(1)
            If Left(tmp, 1).Equals("0") Then
                tmp = tmp.Substring(1)
                list.Add(Left(tmp, 1))
                tmp = tmp.Substring(1)
            Else
                list.Add(Left(tmp, 2))
                tmp = tmp.Substring(2)
            End If
        Next
        tmpDate = list.Item(0) & "年" & list.Item(1) & "月" & list.Item(2) & "日 " & list.Item(3) & "時" & list.Item(4) & "分"

        sResult = tmpDate

        Return sResult

    End function


    '----------------------------------------------------------------------
    '関数名：InsertADM
    '機能　：仮登録テーブルから取得したデータをもとに社員マスタへInsert
    '　　　：するパラメータをセットする
    '返り値：InsertADMの処理結果
    '機能説明：
    '備考　：
    '----------------------------------------------------------------------
    Private Function InsertADM(ByVal dcInsert As Dictionary(Of String, String))
        clsLog.Debug("社員マスタへのInsert開始", Nothing)

        ' Builds one ADM row from the cloned schema. Columns present in dcInsert are converted
        ' with CTypeDynamic. Missing ones get today's date for changePassDate and lastLoginDate
        ' and 0 for notLogin, and all others stay at the new row's default. The function returns
        ' DBInsert's result.
        Dim dbAdm As New clsDataTable(ADM.tableName, DBConnection)
        Dim tmptb As DataTable = dbAdm.TableValue.Clone
        Dim tmpRow As DataRow = tmptb.NewRow


        For Each tmpColumn As DataColumn In tmptb.Columns
            Dim tmpDataType As Type = tmpColumn.DataType
            If Not dcInsert.ContainsKey(tmpColumn.ColumnName) Then
                Select Case tmpColumn.ColumnName
                    Case ADM.changePassDate
                        ' ToShortDateString carries no time, so a DateTime column receives the
                        ' start of today.
                        tmpRow(tmpColumn) = CTypeDynamic(DateTime.Now.ToShortDateString, tmpColumn.DataType)
                    Case ADM.notLogin
                        tmpRow(tmpColumn) = CTypeDynamic(0, tmpColumn.DataType)
                    Case ADM.lastLoginDate
                        tmpRow(tmpColumn) = CTypeDynamic(DateTime.Now.ToShortDateString, tmpColumn.DataType)
                End Select
                Continue For
            End If
            tmpRow(tmpColumn) = CTypeDynamic(dcInsert(tmpColumn.ColumnName), tmpColumn.DataType)

        Next
        tmptb.Rows.Add(tmpRow)
        dbAdm.TableValue = tmptb

        Return dbAdm.DBInsert(Nothing)
    End Function

    '----------------------------------------------------------------------
    '関数名：DeleteADMTmpRegist
    '機能　：本登録処理後の仮登録テーブルのゴミを消去
    '　　　：するパラメータをセットする
    '返り値：True:成功,False:失敗
    '機能説明：
    '備考　：通常、削除はDBTableクラスのメソッドをつかうが、今回は
    '             clsDBConnectionのメソッドを使った
    '----------------------------------------------------------------------
    Private Function DeleteADMTmpRegist(ByVal dbADMTmpRegist As clsDataTable, ByVal sGUID As String) As Boolean
        clsLog.Debug("仮登録テーブルからDelete開始", Nothing)
        Dim bResult As Boolean
        Dim sSQL As String

        ' Opens its own clsDBConnection rather than using DBConnection. The tableName field used
        ' here holds tblADMTmpRegist.tableName.
        Dim dbConnect As New clsDBConnection
        sSQL = "delete from " & tableName
        ' Doubling single quotes keeps the GUID inside the SQL string literal; If(sGUID, "") turns
        ' Nothing into an empty string.
        sSQL &= " where " & tblADMTmpRegist.sGUID & "='" & If(sGUID, "").Replace("'", "''") & "'"
        clsLog.Debug(sSQL, Nothing)
        bResult = dbConnect.QueryExecute(sSQL, True)

        If Not bResult Then
            clsLog.Debug("Deleteに失敗", Nothing)
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' When the flag is True, the script navigates to Login.aspx and FORM_BACK stays empty. When it
    ''' is False, a hidden form with the six entered fields targets ADM_Edit_SignUp.aspx, and the
    ''' script disables the buttons, clears form_change_flg and submits the form.
    ''' </summary>
    Private Sub BACKURL_set(ByVal bProvRegistResult As Boolean)


        If bProvRegistResult Then
            BACK_PROC &= "window.location.href = ""Login.aspx"";"
        Else
            FORM_BACK &= "<form action=""ADM_Edit_SignUp.aspx"" method=""post"" name=""back"">"
            ' HTML-encoding keeps quotes and angle brackets from the browser data inside the value
            ' attribute.
            FORM_BACK &= gTab(2) & "<input type=""hidden"" name=""sOrgaID"" value=""" & Net.WebUtility.HtmlEncode(CStr(browserData("sOrgaID"))) & """>"
            FORM_BACK &= gTab(2) & "<input type=""hidden"" name=""sSyainNo"" value=""" & Net.WebUtility.HtmlEncode(CStr(browserData("sSyainNo"))) & """>"
            FORM_BACK &= gTab(2) & "<input type=""hidden"" name=""sBusho"" value=""" & Net.WebUtility.HtmlEncode(CStr(browserData("sBusho"))) & """>"
            FORM_BACK &= gTab(2) & "<input type=""hidden"" name=""sNameSei"" value=""" & Net.WebUtility.HtmlEncode(CStr(browserData("sNameSei"))) & """>"
            FORM_BACK &= gTab(2) & "<input type=""hidden"" name=""sNameMei"" value=""" & Net.WebUtility.HtmlEncode(CStr(browserData("sNameMei"))) & """>"
            FORM_BACK &= gTab(2) & "<input type=""hidden"" name=""sEMail"" value=""" & Net.WebUtility.HtmlEncode(CStr(browserData("sEMail"))) & """>"
            FORM_BACK &= "</form>"
            BACK_PROC &= "AllButton_disabled(true);"
            BACK_PROC &= gTab(3) & "form_change_flg=false;"
            BACK_PROC &= gTab(3) & "document.back.submit();"
        End If

        setReplace_Value("%FORM_BACK%", FORM_BACK)
        setReplace_Value("%BACK_PROC%", BACK_PROC)

    End Sub


    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function

End Class
