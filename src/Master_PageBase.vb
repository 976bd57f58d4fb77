Imports System.IO
Imports System.Text
Imports System.Web

Partial Public MustInherit Class Master_PageBase
    Inherits PageBase

    ''' <summary>ログイン者のデータ(複数ユーザの時の選択されたログイン者)</summary>
    Protected db_loginOGM As clsDataTable
    ''' <summary>ログイン者のデータ(複数ユーザの時の選択されたログイン者)</summary>
    Protected dc_loginOGM As Dictionary(Of String, String)

    ''' <summary>ログイン者のデータ(複数ユーザの時の選択されたログイン者)</summary>
    Protected db_loginADM As clsDataTable
    ''' <summary>ログイン者のデータ(複数ユーザの時の選択されたログイン者)</summary>
    Protected dc_loginADM As Dictionary(Of String, String)


    ''' <summary>ユーザー名の一覧</summary>
    Protected LOGIN_USER As String = String.Empty
    ''' <summary>前の画面のURL</summary>
    Protected BACKURL As String = String.Empty
    ''' <summary>操作ログ書き込み時の排他用</summary>
    Private Shared ReadOnly SeisakuLogLock As New Object

    ''' <summary>
    ''' ページ表示時に実行する関数
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub startProc()
        'すでに開始処理が完了していたら、なにもせず終了
        If isStartProc = True Then
            ' isStartProc is only set at the very end of this method, so returning here keeps the
            ' session check, the database reads and the placeholder setup from running a second
            ' time when startProc is reached again in the same request.
            Exit Sub
        End If

        '共通事前処理(DBセッション・サイドバーhtml取得)
        getDBsessionData()

        'HTMLファイル読込
        '  Master_ページベースでは、readHTMLファイルをすると権限情報を読み込むためオーバーライドせず

        '置換項目設定
        setBackURL()
        ' setSideBar reads dc_loginADM and dc_loginOGM, so it depends on getDBsessionData having
        ' already called setLoginData. When no session row exists, the redirect in
        ' getDBsessionData ends the response before this line is reached.
        setSideBar()

        '開始とともにPage_Loadされるため、２度処理される事を避ける
        isStartProc = True
    End Sub

    ''' <summary>
    ''' DBに保存されているセッション情報取得・保持
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub getDBsessionData()
        'セッション情報取得
        DBsessionData = New Dictionary(Of String, String)
        ' DBsessionData is rebuilt on every call. Each tblSession row for the current session ID
        ' becomes one sKey/sValue entry, and Dictionary.Add throws if the same sKey appears twice.
        Dim db As New clsDataTable("tblSession", DBConnection)
        clsLog.Debug(Session.SessionID)

        db.DBSelect("sSessionID = " & db.GetColumnSQL("sSessionID", Session.SessionID.ToString), , , , , True)
        For Each dr As DataRow In db.TableValue.Rows
            DBsessionData.Add(dr("sKey"), dr("sValue"))
        Next

        'セッションがあってもタイムアウトならば、ログインし直すようにする
        If db.TableValue.Rows.Count > 0 Then
            Dim lngTimeOut As Integer, tSpanTimeOut As TimeSpan
            ' The timeout is configured in minutes and measured from LastDate of the first
            ' returned row. For example, a setting of 30 with LastDate at 10:00 sends any request
            ' after 10:30 to the error page. A setting of 0 or less skips the check entirely.
            lngTimeOut = clsSettingXML._dcXMLValue(ConfigKeys.SESSION_TIMEOUT)
            If lngTimeOut > 0 Then
                tSpanTimeOut = New TimeSpan(0, lngTimeOut, 0)
                Dim dtL As DateTime = db.TableValue.Rows(0).Item("LastDate")
                If DateTime.Now > (dtL + tSpanTimeOut) Then
                    '失敗メッセージ
                    Response.Redirect(clsWebCommon.SendErrPage("%Master_PageBase_Msg_Error001%", , , , Me("windowStatus")))
                End If
            End If

            'IDで取得出来た場合、ログインデータを取得
            setLoginData()

            '権限制限(管理者権限以外(名刺検査、CSVデータのみ管理者)場合)
            If _dc_loginADM("iCompetence") <> 3 Then

                '一時メンテナンスか確認(全組織)
                Dim strMentenace As String = clsSettingXML._dcXMLValue(ConfigKeys.MAINTENANCE)
                ' Only non-administrators (iCompetence other than 3) are subject to maintenance.
                ' The global switch is checked first and then the logged-in organization's
                ' iMaintenanceFlg, so a global maintenance redirects before the organization flag
                ' is ever read.
                If strMentenace = 1 Then
                    clsLog.Debug("メンテナンス中(全組織)")
                    Response.Redirect("Maintenance.aspx")
                End If

                '一時メンテナンスか確認(組織)       ※ログインしている組織にて
                strMentenace = dc_loginOGM("iMaintenanceFlg")

                ' An empty flag skips the organization check. Otherwise Val parses the leading
                ' number, so "1" redirects while "0" or non-numeric text such as "abc" (Val gives
                ' 0) lets the page continue.
                If strMentenace <> "" Then
                    If Val(strMentenace) = 1 Then
                        clsLog.Debug("メンテナンス中(" & dc_loginOGM("sName") & ")")
                        Response.Redirect("Maintenance.aspx")
                    End If
                End If
            End If

            ' The operation log is written only when both settings are exactly the string "ON" and
            ' the user has competence 3. This is the group the maintenance checks above exclude.
            If clsSettingXML._dcXMLValue(ConfigKeys.SeisakuLogOut).Equals("ON") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.LOG_OUT).Equals("ON") Then
                    If _dc_loginADM(ADM.iCompetence) = 3 Then
                        SeisakuLogOut()
                    End If
                End If
            End If

        Else
            '失敗メッセージ
            Dim strMsg As String = "%Master_PageBase_Msg_Error002%"
            ' No tblSession row for this session ID sends the user to the error page, passing the
            ' request's windowStatus value through.
            Response.Redirect(clsWebCommon.SendErrPage(strMsg, , , , Me("windowStatus")))
        End If
    End Sub

    ''' <summary>
    ''' Appends one CSV line per visit to Log\&lt;yyyyMM&gt;\SeisakuLog\&lt;organization&gt;.LOG
    ''' under the base directory, and writes the header row only when that file does not exist yet.
    ''' Pages that GetDisplayNameFromAspx does not recognize are not logged at all.
    ''' </summary>
    Protected Sub SeisakuLogOut()
        '制作サイドのログインとログアウトの操作ログ

        '書き込み文字列
        Dim strOutput As String

        '書き込み先ファイル名 / 展開後のフォルダ
        Dim filename As String, Foldername As String, sOrgaID As String, ipaddress As String

        '画面名
        Dim displayName As String

        'アクセス元IPアドレス
        ipaddress = System.Web.HttpContext.Current.Request.UserHostAddress

        Dim sAspx As String
        ' Takes the file name after the last slash of the request path. For example, a path ending
        ' in /cgi/ADM_List.aspx gives ADM_List.aspx, which GetDisplayNameFromAspx then matches
        ' case-insensitively.
        sAspx = Me.Page.Request.Url.LocalPath.Substring(Me.Page.Request.Url.LocalPath.LastIndexOf("/") + 1).ToString()

        displayName = GetDisplayNameFromAspx(sAspx)
        If displayName = "" Then Exit Sub

        ' Organization ID "0" is written to a file named 制作サイド instead of 0.LOG. The organization
        ' column inside each line still carries the raw ID.
        If _dc_loginADM(ADM.sOrgaID) = "0" Then sOrgaID = "制作サイド" Else sOrgaID = _dc_loginADM(ADM.sOrgaID)

        'ファイル名作成
        Foldername = getBaseDirectory() & "Log\" & Format(Now(), "yyyyMM")
        ' One folder per month, named from the current year and month in yyyyMM form, so each
        ' month starts new files, each with its own header row.
        If Not Directory.Exists(Foldername) Then
            ' フォルダが存在しない場合は新規作成
            Directory.CreateDirectory(Foldername)
        End If

        Foldername = Foldername & "\SeisakuLog"
        If Not Directory.Exists(Foldername) Then
            ' フォルダが存在しない場合は新規作成
            Directory.CreateDirectory(Foldername)
        End If

        filename = Foldername & "\" & sOrgaID & ".LOG"

        ' strOutput starts empty. The header text is placed in front of the data line only when
        ' the target file is new.
        strOutput = ""

        ' The Shared lock serializes writers across all page instances in this process, so the
        ' existence check, the header decision and the append happen as one step. Without it, two
        ' first requests in a month could both see no file and both write a header.
        SyncLock SeisakuLogLock
        'ファイルがなければ新規作成
        If File.Exists(filename) = False Then
            strOutput = ""
            strOutput = strOutput & "企業ID"
            strOutput = strOutput & ","
            strOutput = strOutput & "社員番号"
            strOutput = strOutput & ","
            strOutput = strOutput & "日時"
            strOutput = strOutput & ","
            strOutput = strOutput & "作業内容"
            strOutput = strOutput & ","
            strOutput = strOutput & "IPアドレス"
            strOutput = strOutput & vbCrLf
        End If

        ' ログに情報を追加
        strOutput = strOutput & _dc_loginADM(ADM.sOrgaID)
        strOutput = strOutput & ","
        strOutput = strOutput & _dc_loginADM(ADM.sSyainNo)
        strOutput = strOutput & ","
        ' The timestamp uses the server's local clock in 24-hour form.
        strOutput = strOutput & Format(Now(), "yyyy/MM/dd HH:mm:ss")
        strOutput = strOutput & ","
        strOutput = strOutput & displayName
        strOutput = strOutput & ","
        strOutput = strOutput & ipaddress
        strOutput = strOutput & vbCrLf

        ' StreamWriterオブジェクトの作成
        Using stw As New StreamWriter(filename, True, Encoding.UTF8)
            ' 書き込む
            stw.Write(strOutput)
        End Using
        End SyncLock


    End Sub

    ''' <summary>
    ''' Maps a page file name to its Japanese screen name for the operation log. Matching is on the
    ''' lower-cased name, so ADM_List.aspx and adm_list.aspx both give 社員マスタ一覧. Any name not listed
    ''' returns an empty string, which SeisakuLogOut treats as "do not log".
    ''' </summary>
    Protected Function GetDisplayNameFromAspx(ByVal sAppName As String) As String

        Dim sRet As String = ""

        Select Case sAppName.ToLower()
            Case "add_delete.aspx"
                sRet = "住所マスタ削除"
            Case "add_edit.aspx"
                sRet = "住所マスタ編集"
            Case "add_export.aspx"
                sRet = "住所マスタエクスポート"
            Case "add_import.aspx"
                sRet = "住所マスタインポート"
            Case "add_list.aspx"
                sRet = "住所マスタ一覧"
            Case "add_register.aspx"
                sRet = "住所マスタ登録完了"
            Case "add_search.aspx"
                sRet = "住所マスタ検索　インポート・エクスポート"

            Case "adm_delete.aspx"
                sRet = "社員マスタ削除"
            Case "adm_delimport.aspx"
                sRet = "社員マスタ削除インポート"
            Case "adm_edit.aspx"
                sRet = "社員マスタ編集"
            Case "adm_export.aspx"
                sRet = "社員マスタエクスポート"
            Case "adm_import.aspx"
                sRet = "社員マスタインポート"
            Case "adm_list.aspx"
                sRet = "社員マスタ一覧"
            Case "adm_register.aspx"
                sRet = "社員マスタ登録完了"
            Case "adm_search.aspx"
                sRet = "社員データ検索　インポート・エクスポート　インポートデータ削除"

            ' autho.aspx and login.aspx share the ログイン label, so their log lines cannot be told
            ' apart by screen name.
            Case "autho.aspx"
                sRet = "ログイン"
            Case "changepassword_edit.aspx"
                sRet = "パスワード情報入力"
            Case "changepassword_register.aspx"
                sRet = "パスワード変更完了"

            Case "delivered_import.aspx"
                sRet = "出荷済データインポート"
            Case "delivered_search.aspx"
                sRet = "出荷済データファイル選択"

            Case "edit.aspx"
                sRet = "編集画面"
            Case "edit_inputapply.aspx"
                sRet = "名刺注文入力"
            Case "edit_inputgaiji.aspx"
                sRet = "外字入力"
            Case "edit_listadm.aspx"
                sRet = "名刺新規作成社員選択"
            Case "edit_listgaiji.aspx"
                sRet = "外字設定"
            Case "edit_listmsd.aspx"
                sRet = "名刺データ一覧（申請）"
            Case "edit_listrefmsd.aspx"
                sRet = "参照名刺一覧"
            Case "edit_resultapply.aspx"
                sRet = "注文申請完了"
            Case "edit_patternimagelist.aspx"
                sRet = "パターン一覧"
            Case "edit_searchadm.aspx"
                sRet = "新規名刺作成社員データ検索"
            Case "edit_searchgaiji.aspx"
                sRet = "名刺外字検索"
            Case "edit_searchmsd.aspx"
                sRet = "名刺検索（申請）"
            Case "edit_searchrefmsd.aspx"
                sRet = "参照名刺データ検索"

            Case "forget_password.aspx"
                sRet = "パスワードを忘れた場合"

            Case "gaiji_delete.aspx"
                sRet = "外字マスタ削除"
            Case "gaiji_edit.aspx"
                sRet = "外字マスタ編集"
            Case "gaiji_export.aspx"
                sRet = "外字マスタエクスポート"
            Case "gaiji_import.aspx"
                sRet = "外字マスタインポート"
            Case "gaiji_list.aspx"
                sRet = "外字マスタ一覧"
            Case "gaiji_register.aspx"
                sRet = "外字マスタ登録完了"
            Case "gaiji_search.aspx"
                sRet = "外字マスタ検索　インポート・エクスポート"

            Case "haiso_delete.aspx"
                sRet = "配送マスタ削除"
            Case "haiso_edit.aspx"
                sRet = "配送マスタ編集"
            Case "haiso_export.aspx"
                sRet = "配送マスタエクスポート"
            Case "haiso_import.aspx"
                sRet = "配送マスタインポート"
            Case "haiso_list.aspx"
                sRet = "配送マスタ一覧"
            Case "haiso_register.aspx"
                sRet = "配送マスタ登録完了"
            Case "haiso_search.aspx"
                sRet = "配送マスタ検索　インポート・エクスポート"

            Case "holiday_edit.aspx"
                sRet = "休日編集"
            Case "holiday_register.aspx"
                sRet = "休日登録"
            Case "holiday_selectyear.aspx"
                sRet = "休日年選択"

            Case "itemchange_list.aspx"
                sRet = "項目置換一覧"
            Case "itemchange_register.aspx"
                sRet = "項目置換登録"
            Case "itemchange_search.aspx"
                sRet = "項目置換検索"

            Case "kigawari_delete.aspx"
                sRet = "期替わりデータ削除"
            Case "kigawari_launch.aspx"
                sRet = "期替わり"
            Case "kigawari_menu.aspx"
                sRet = "期替わりメニュー"
            Case "kigawari_upload.aspx"
                sRet = "期替わりアップロード"   'アップロードファイル選択

            Case "login.aspx"
                sRet = "ログイン"
            Case "logininfo_edit.aspx"
                sRet = "お知らせ"

            Case "makeinputform_allgen.aspx"
                sRet = "入力画面カスタマイズ（全企業作成）"
            Case "makeinputform_edit.aspx"
                sRet = "入力画面カスタマイズ編集"
            Case "makeinputform_formmake.aspx"
                sRet = "入力画面カスタマイズ作成"
            Case "makeinputform_register.aspx"
                sRet = "入力画面カスタマイズ登録"

            Case "menuordersystem.aspx"
                sRet = "メニュー"

            Case "msd_delete.aspx"
                sRet = "名刺データ削除"
            Case "msd_export.aspx"
                sRet = "名刺データエクスポート"
            Case "msd_import.aspx"
                sRet = "名刺データインポート"
            Case "msd_list.aspx"
                sRet = "名刺データ一覧"
            Case "msd_search.aspx"
                sRet = "名刺データ管理・インポート・エクスポート"

            Case "ogm_delete.aspx"
                sRet = "企業マスタ削除"
            Case "ogm_edit.aspx"
                sRet = "企業マスタ編集"
            Case "ogm_export.aspx"
                sRet = "企業マスタエクスポート"
            Case "ogm_import.aspx"
                sRet = "企業マスタインポート"
            Case "ogm_list.aspx"
                sRet = "企業マスタ一覧"
            Case "ogm_register.aspx"
                sRet = "企業マスタ登録完了"
            Case "ogm_search.aspx"
                sRet = "企業マスタ検索"

            Case "order_approvalmsd.aspx"
                sRet = "名刺注文完了"
            Case "order_checkdef.aspx"
                sRet = "変更内容"
            Case "order_infomationconfirm.aspx"
                sRet = "名刺注文確認"
            Case "order_listmsd.aspx"
                sRet = "名刺一覧（承認・注文）"
            Case "order_preview.aspx"
                sRet = "名刺プレビュー"
            Case "order_rejectorcancel.aspx"
                sRet = "名刺却下"
            Case "order_searchmsd.aspx"
                sRet = "名刺検索（承認・注文）"

            Case "product_delete.aspx"
                sRet = "商品マスタ削除"
            Case "product_edit.aspx"
                sRet = "商品マスタ編集"
            Case "product_export.aspx"
                sRet = "商品マスタエクスポート"
            Case "product_import.aspx"
                sRet = "商品マスタインポート"
            Case "product_list.aspx"
                sRet = "商品マスタ一覧"
            Case "product_register.aspx"
                sRet = "商品マスタ登録完了"
            Case "product_search.aspx"
                sRet = "商品マスタ検索　インポート・エクスポート"

            Case "ptm_delete.aspx"
                sRet = "パターンマスタ削除"
            Case "ptm_edit.aspx"
                sRet = "パターンマスタ編集"
            Case "ptm_export.aspx"
                sRet = "パターンマスタエクスポート"
            Case "ptm_import.aspx"
                sRet = "パターンマスタインポート"
            Case "ptm_list.aspx"
                sRet = "パターンマスタ一覧"
            Case "ptm_register.aspx"
                sRet = "パターンマスタ登録完了"
            Case "ptm_search.aspx"
                sRet = "パターンマスタ検索　インポート・エクスポート"

            Case "quotation_delete.aspx"
                sRet = "引用マスタ削除"
            Case "quotation_edit.aspx"
                sRet = "引用マスタ編集"
            Case "quotation_export.aspx"
                sRet = "引用マスタエクスポート"
            Case "quotation_import.aspx"
                sRet = "引用マスタインポート"
            Case "quotation_list.aspx"
                sRet = "引用マスタ一覧"
            Case "quotation_register.aspx"
                sRet = "引用マスタ登録完了"
            Case "quotation_search.aspx"
                sRet = "引用マスタ検索　インポート・エクスポート"

            Case "rrk_delete.aspx"
                sRet = "注文履歴削除"
            Case "rrk_export.aspx"
                sRet = "注文履歴エクスポート"
            Case "rrk_list.aspx"
                sRet = "注文履歴一覧"
            Case "rrk_orderdownload.aspx"
                sRet = "注文履歴注文データダウンロード"
            Case "rrk_register.aspx"
                sRet = "注文履歴登録"
            Case "rrk_search.aspx"
                sRet = "注文履歴検索"
            Case "rrk_view.aspx"
                sRet = "注文履歴詳細"

            Case "seikyu_delete.aspx"
                sRet = "請求先マスタ削除"
            Case "seikyu_edit.aspx"
                sRet = "請求先マスタ編集"
            Case "seikyu_export.aspx"
                sRet = "請求先マスタエクスポート"
            Case "seikyu_import.aspx"
                sRet = "請求先マスタインポート"
            Case "seikyu_list.aspx"
                sRet = "請求先マスタ一覧"
            Case "seikyu_register.aspx"
                sRet = "請求先マスタ登録完了"
            Case "seikyu_search.aspx"
                sRet = "請求先マスタ検索　インポート・エクスポート"

            Case "selectorga.aspx"
                sRet = "企業選択"

            Case "sendpass.aspx"
                sRet = "パスワード送付"

        End Select


        ' sRet is still empty here when no Case matched.
        Return sRet

    End Function

    ''' <summary>
    ''' スーパークラスでの処理につかうため、クラス内共通処理は関数化
    ''' (関数内では自クラスのローカル変数扱うため)
    ''' </summary>
    ''' <param name="key">指定された変数名</param>
    ''' <returns>ログイン情報等</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property _dc_loginOGM(ByVal key As String) As String
        Get
            ' A missing key returns "" and writes an error log rather than throwing. Any
            ' exception, such as dc_loginOGM still being Nothing, also returns "".
            Dim ret As String = ""
            Try
                If (dc_loginOGM.Keys.Contains(key)) Then
                    ret = dc_loginOGM(key)

                Else
                    clsLog.Err(key & "はdc_loginOGMに含まれていません。")
                End If
            Catch ex As Exception
                ret = ""
            End Try

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' スーパークラスでの処理につかうため、クラス内共通処理は関数化
    ''' (関数内では自クラスのローカル変数扱うため)
    ''' </summary>
    ''' <param name="key">指定された変数名</param>
    ''' <returns>ログイン情報等</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property _dc_loginADM(ByVal key As String) As String
        Get
            ' Works like _dc_loginOGM but over dc_loginADM. Callers such as the iCompetence checks
            ' therefore receive "" rather than an exception when the column or the dictionary is
            ' missing.
            Dim ret As String = ""
            Try
                If (dc_loginADM.Keys.Contains(key)) Then
                    ret = dc_loginADM(key)

                Else
                    clsLog.Err(key & "は_dc_loginADMに含まれていません。")
                End If
            Catch ex As Exception
                ret = ""
            End Try

            Return ret
        End Get
    End Property
    ''' <summary>
    ''' ログイン者の情報を取得・保持
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setLoginData()

        'ログイン者の情報を取得
        dc_loginOGM = New Dictionary(Of String, String)
        ' The organization row is selected by the session's sOrgaID, and the employee row by
        ' sOrgaID plus sSyainNo. DBsessionData is read by indexer, so a session lacking either key
        ' raises KeyNotFoundException here.
        db_loginOGM = New clsDataTable("OGM", DBConnection)
        db_loginOGM.DBSelect("sOrgaID = " & db_loginOGM.GetColumnSQL("sOrgaID", DBsessionData("sOrgaID")))
        dc_loginOGM = db_loginOGM.getRow2dc()

        'ログイン者の情報を取得
        dc_loginADM = New Dictionary(Of String, String)
        db_loginADM = New clsDataTable("ADM", DBConnection)
        db_loginADM.DBSelect("sOrgaID = " & db_loginADM.GetColumnSQL("sOrgaID", DBsessionData("sOrgaID")) &
                             " AND sSyainNo = " & db_loginADM.GetColumnSQL("sSyainNo", DBsessionData("sSyainNo")))
        dc_loginADM = db_loginADM.getRow2dc()

        ' This debug line reads dc_loginADM by indexer rather than through _dc_loginADM, so it
        ' requires the sOrgaID, sSyainNo and iCompetence keys to be present.
        clsLog.Debug("ログイン者の情報を取得　sOrgaID:[" & dc_loginADM("sOrgaID") & "] sSyainNo:[" & dc_loginADM("sSyainNo") & "] iCompetence:[" & dc_loginADM("iCompetence") & "]")

        ' setLoginUser reads db_loginADM's rows and dc_loginOGM, so it must come after both
        ' queries.
        setLoginUser()

    End Sub
    ''' <summary>
    ''' ログインしているユーザ名を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setLoginUser()

        'ログインしているユーザ名を取得
        Dim disp As String

        'ログインユーザ名を表示する設定の場合、フォーマットから表示を作成
        If clsSettingXML._dcXMLValue(ConfigKeys.DISP_LOGINUSER) = "ON" Then
            '住所フォーマット取得
            disp = clsSettingXML._dcXMLValue(ConfigKeys.DISP_LOGINUSERFMT)
            ' An empty configured format falls back to the message resource
            ' Master_PageBase_str_DispLoginUserFmt.
            If disp.Equals("") Then
                disp = getMessage("Master_PageBase_str_DispLoginUserFmt")
            End If

            ' Every employee row is applied in turn, but the first row already replaces all
            ' placeholders, so in effect the first row's values are shown. Each value is
            ' HTML-encoded because the result is inserted into page HTML.
            For Each dr As DataRow In db_loginADM.TableValue.Rows
                'ログイン者の情報に置き換え
                disp = disp.Replace("%sSyainNo%", HttpUtility.HtmlEncode(dr("sSyainNo")))
                disp = disp.Replace("%sBusho%", HttpUtility.HtmlEncode(dr("sBusho")))
                disp = disp.Replace("%sNameSei%", HttpUtility.HtmlEncode(dr("sNameSei")))
                disp = disp.Replace("%sNameMei%", HttpUtility.HtmlEncode(dr("sNameMei")))
                disp = disp.Replace("%sEmail%", HttpUtility.HtmlEncode(dr("sEmail")))
            Next

            '組織情報に置き換え
            disp = disp.Replace("%sOrgaName%", HttpUtility.HtmlEncode(_dc_loginOGM("sName")))
        Else
            'その他、なにも表示しない
            disp = Nothing
        End If

        'ログインユーザー名設定
        LOGIN_USER = disp

        ' LOGIN_USER is Nothing whenever DISP_LOGINUSER is not exactly "ON", and that Nothing is
        ' what gets registered for %LOGIN_USER%.
        setReplace_Value("%LOGIN_USER%", LOGIN_USER)

    End Sub
    ''' <summary>
    ''' HTML取得
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub setHTML()
        ' Pages must set HTMLFileName before this runs. An empty name sends the user to the error
        ' page with MenuOrderSystem.aspx as the return target.
        If HTMLFileName.Equals(String.Empty) Then
            '読み込むHTMLが指定されていない場合
            clsLog.Debug("読み込むHTMLが未指定です。")
            '失敗メッセージ
            Response.Redirect(clsWebCommon.SendErrPage("%Master_Page_Message001%", "MenuOrderSystem.aspx", , , Me("windowStatus")))
        End If

        'htmlがある場所はログイン組織ごとに分かれている
        Dim strHTMLpath As String = getBaseDirectory() & "cgi\html\"
        ' An organization-specific copy, e.g. cgi\html\<sOrgaID>\<HTMLFileName>, takes precedence
        ' when it exists; otherwise the shared file directly under cgi\html\ is read. The Keys
        ' check needs setLoginData to have filled dc_loginOGM first.
        If dc_loginOGM.Keys.Contains("sOrgaID") Then
            If File.Exists(strHTMLpath & _dc_loginOGM("sOrgaID") & "\" & HTMLFileName) Then
                strHTMLpath = strHTMLpath & _dc_loginOGM("sOrgaID") & "\"
            End If
        End If

        '文字列で読み込み
        clsLog.Debug("OpenHTML=" & strHTMLpath & HTMLFileName)
        HTML = OpenFile_getString(strHTMLpath & HTMLFileName)

    End Sub
    ''' <summary>
    ''' 置換キー設定を見て、この画面に置換を行うか判定が必要なキーに対して、判定を行う
    ''' </summary>
    ''' <param name="xml">置換対象のXMLデータが入っているListobject.. Dictionaryにkey=項目名　数字= レコード番号</param>
    ''' <remarks></remarks>
    Protected Overrides Function ReplaceCheck(xml As List(Of Dictionary(Of String, String))) As Dictionary(Of String, String)
        ' Builds the before-to-after replacement map for this page from XML records. Each record
        ' carries 適用企業ID, 適用ページ名, 置換前 and 置換後, and all four keys are read by indexer.
        Dim ret As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Dim tgt As String
        'ログイン中の組織ID
        Dim Login_OrgaID As String = dc_loginOGM("sOrgaID").ToUpper
        '置換するかどうか
        Dim isReplace As Boolean

        '取得したレコード数分、receordにデータが入っている
        For Each record As Dictionary(Of String, String) In xml
            '判定用に付与されている適用企業IDを取得
            tgt = record("適用企業ID").ToUpper

            ' The organization test is case-insensitive. With login organization ABC, a target of
            ' ALL or ABC applies, !XYZ applies because it negates a different organization, and
            ' !ABC does not apply.
            isReplace = False
            '適用企業IDが同じ要素が取得されているか、ALLなら置換対象である
            'なお先頭に！がある場合は、反転させる
            If tgt.Equals("ALL") Or
               tgt.Equals(Login_OrgaID) Then
                isReplace = True
            End If
            '１文字目が！である場合(このときは2件目以降含まない)
            If tgt.Substring(0, 1) = "!" And
               Not tgt.Substring(1).Equals(Login_OrgaID) Then
                isReplace = True
            End If

            '置換対象ならば確認を実行
            If isReplace Then
                '適用ページ名がALLなら全置換
                'また、このクラス名と一致する場合適用
                If (record("適用ページ名").ToUpper.Equals("ALL")) Or
                   (record("適用ページ名").ToUpper.Equals(appName.ToUpper)) Then
                    '同じキーが無ければ追加
                    If Not ret.ContainsKey(record("置換前")) Then
                        ' Reached only when 適用ページ名 is ALL or equals appName, ignoring case. The
                        ' first qualifying record for a given 置換前 wins, and later records with the
                        ' same key are ignored.
                        ret.Add(record("置換前"), record("置換後"))
                    End If
                End If
            End If
        Next

        Return ret

    End Function

    ''' <summary>
    ''' 全企業、各企業にて変更されると考えられる区分に関し、置換判定実施
    ''' </summary>
    ''' <param name="HTML">HTML(参照渡しにより上位に返す</param>
    ''' <remarks></remarks>
    Protected Overrides Sub ReplaceCheck_All_OR_EachCompany(ByRef HTML As String)

        '置換キーが設定されているか
        Dim readXML As String = getBaseDirectory() & "cgi\replaceXML\All.xml"
        ' Rules from All.xml are applied first and the organization's own <sOrgaID>.xml second, so
        ' organization rules work on HTML that already carries the shared replacements. Both lists
        ' are filtered by ReplaceCheckNonCompany, and the result reaches the caller through the
        ' ByRef HTML parameter.
        Dim record As List(Of Dictionary(Of String, String)) = clsSettingXML.XML2LIST_DICTIONARY(readXML)
        Dim Replace_DC As Dictionary(Of String, String) = ReplaceCheckNonCompany(record)
        Dim bfr As String

        'Replace実施
        For Each bfr In Replace_DC.Keys
            '置換実施
            HTML = HTML.Replace(bfr, Replace_DC(bfr))
        Next

        '各企業向けのチェックロジック
        '置換キーが設定されているか
        readXML = getBaseDirectory() & "cgi\replaceXML\" & dc_loginOGM("sOrgaID") & ".xml"

        ' The organization file name comes straight from dc_loginOGM("sOrgaID"), so setLoginData
        ' must have run before this call.
        record = clsSettingXML.XML2LIST_DICTIONARY(readXML)

        Replace_DC = ReplaceCheckNonCompany(record)
        '置換実施
        For Each bfr In Replace_DC.Keys
            '置換実施
            HTML = HTML.Replace(bfr, Replace_DC(bfr))
        Next

    End Sub

    ''' <summary>
    ''' 渡されたdb(this table)の主キーの値をもち、paramの値を追加したwhere文を返します。
    ''' ※各キーでの複数指定可
    ''' </summary>
    ''' <param name="dbValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Protected Function dbPK2whereA(ByVal dbValue As clsDataTable) As String
        'キーの分だけ繰り返し（今のところ）
        Dim dc As New Dictionary(Of String, String)
        ' For each table key, takes the value this page returns for Me(key) and splits it on
        ' commas; keys whose value is empty are left out. Group i of the result combines the i-th
        ' value of every kept key into one createWhere clause, and the groups are joined with OR.
        dc.Clear()
        Dim keyVals As New Dictionary(Of String, List(Of String))
        Dim vals As New List(Of String)


        '各キーを取得し、結合
        For Each key In dbValue.GetTableKey
            If Me(key).Equals("") Then
            Else
                vals.Clear()
                vals.AddRange(Me(key).Split(","))
                ' A new list is built from vals because vals is cleared and refilled for the next
                ' key.
                keyVals.Add(key, New List(Of String)(vals))
            End If


        Next

        Dim sRet As String
        sRet = ""
        ' The number of OR groups follows the length of the last non-empty key's list, because
        ' vals keeps that list after the loop. Example: sOrgaID "A,B" and sSyainNo "1,2" give " (
        ' <where A,1> ) OR ( <where B,2> ) ". When every key is empty the loop does not run and ""
        ' is returned.
        For i = 0 To vals.Count - 1
            dc.Clear()
            '再作成
            For Each key In keyVals.Keys
                dc.Add(key, keyVals(key)(i))
            Next
            If Not sRet.Equals("") Then
                sRet = sRet & " OR "
            End If
            sRet = sRet & " ( " & dbValue.createWhere(dc, , True) & " ) "
        Next

        dbPK2whereA = sRet
    End Function

    ''' <summary>
    ''' Same as dbPK2whereA except that the sOrgaID key takes its comma-separated values from orgaID
    ''' instead of the page's value. sOrgaID is still left out when the page's own sOrgaID value is
    ''' empty.
    ''' </summary>
    Protected Function dbPK2whereA_otherOrgaID(ByVal dbValue As clsDataTable, ByVal orgaID As String) As String
        'キーの分だけ繰り返し（今のところ）
        Dim dc As New Dictionary(Of String, String)
        dc.Clear()
        Dim keyVals As New Dictionary(Of String, List(Of String))
        Dim vals As New List(Of String)


        '各キーを取得し、結合
        For Each key In dbValue.GetTableKey
            If Me(key).Equals("") Then
            Else
                If key.Equals("sOrgaID") Then
                    vals.Clear()
                    vals.AddRange(orgaID.Split(","))
                    keyVals.Add(key, New List(Of String)(vals))
                Else
                    vals.Clear()
                    vals.AddRange(Me(key).Split(","))
                    keyVals.Add(key, New List(Of String)(vals))
                End If

            End If


        Next

        Dim sRet As String
        sRet = ""
        ' The group count again follows the last key processed. For example, orgaID "X" and a
        ' single page value for each other key produce one parenthesized group.
        For i = 0 To vals.Count - 1
            dc.Clear()
            '再作成
            For Each key In keyVals.Keys
                dc.Add(key, keyVals(key)(i))
            Next
            If Not sRet.Equals("") Then
                sRet = sRet & " OR "
            End If
            sRet = sRet & " ( " & dbValue.createWhere(dc, , True) & " ) "
        Next

        dbPK2whereA_otherOrgaID = sRet
    End Function


    ''' <summary>
    ''' サイドを作成し設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setSideBar()
        ' Built from the login dictionaries, the mobile flag and appName, then registered for
        ' %SIDEBAR%, so the login data must already be loaded.
        Dim side As String = clsWebCommon.getSideBarHtml(dc_loginADM, dc_loginOGM, isMobile(), appName)
        setReplace_Value("%SIDEBAR%", side)
    End Sub
    ''' <summary>
    ''' 前の画面URL設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub setBackURL()
        'ハイパーリンクを防ぐため〇検索上の遷移でない場合、終了前メニューに戻す
        '例：Edit_box.aspx　→(他サイトのURLセット)→　Edit.aspx　(Editで戻る処理あり)　⇒　MenuOrderSystem.aspx
        '   : Edit_Search.aspx　(不明) →　Edit_List.aspx　⇒　Edit_Search.aspx　又は　MenuOrderSystem.aspx

        Dim retBack As String = ""
        ' Without backPage, the prefix before the first underscore of appName picks the target.
        ' ADM_Edit gives ADM_Search.aspx, while Edit_… and Order_… pages go to
        ' MenuOrderSystem.aspx. An appName without an underscore leaves the URL empty.
        If Me("backPage").Equals("") Then
            '自分の画面からキーを作成
            If appName.Contains("_") Then
                Dim confKey As String
                ' Remove drops everything from the first underscore onward; for example,
                ' Haiso_List becomes Haiso.
                confKey = appName.Remove(appName.IndexOf("_"), appName.Length - appName.IndexOf("_"))
                If confKey.ToLower.Equals("edit") Or
                   confKey.ToLower.Equals("order") Then
                    retBack = "MenuOrderSystem.aspx"
                Else
                    retBack = confKey & "_Search.aspx"
                End If

            End If
        Else
            '既に画面キーが入っている
            retBack = Me("backPage")
            ' Any value containing "http", in any letter case, is passed to urlErrCheck.
            If retBack.ToLower.Contains("http") Then
                '他のサイトは指定しない
                urlErrCheck(retBack)
            End If

            'XSS対策(JSインジェクション対策)
            Dim XSS_CheckList As New List(Of String)
            ' Case-insensitive substring test: a value containing any of these four words is
            ' replaced by MenuOrderSystem.aspx. Whatever remains is HTML-encoded before it is
            ' registered for %BACK_URL%.
            XSS_CheckList.Add("script")
            XSS_CheckList.Add("onmouseover")
            XSS_CheckList.Add("alert")
            XSS_CheckList.Add("javascript")
            For i = 0 To XSS_CheckList.Count - 1
                If retBack.ToLower.Contains(XSS_CheckList(i)) Then
                    clsLog.Debug("XSSの可能性のある文字列の削除 [" & retBack & "]")
                    retBack = "MenuOrderSystem.aspx"
                    Exit For
                End If
            Next

        End If
        '共通置換
        setReplace_Value("%BACK_URL%", HttpUtility.HtmlEncode(retBack))

    End Sub

    ''' <summary>
    ''' 検索画面(list)へ渡すhiddenを作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function makeHiddenValue() As String
        ' The parameterless form serializes the page's current browserData.
        Return makeHiddenValue(browserData)
    End Function

    ''' <summary>
    ''' Each entry becomes one hidden input on its own line. Key and value are HTML-encoded, so
    ''' quotes and angle brackets are written as entities inside the attributes. An exception
    ''' partway through is logged, and the inputs built up to that point are still returned.
    ''' </summary>
    Protected Function makeHiddenValue(dc As Dictionary(Of String, String)) As String
        Dim sb As New Text.StringBuilder
        Try
            For Each key In dc.Keys
                sb.AppendLine("<input type=""hidden"" name=""" & HttpUtility.HtmlEncode(key) & """ value=""" & HttpUtility.HtmlEncode(dc(key)) & """>")
            Next
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
        End Try

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Back_URLのセットと％Back_URL％への置換
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function reURL() As String
        '共通置換(backspaceで戻った際のTBL絞り込み状態再現用（Backボタンはおかなくsbackspaceで戻られるため）)
        BACKURL = Request.Url.ToString

        ' The query string is cut at the first "?", and everything up to and including "cgi/" is
        ' removed. For example, a request URL ending in /cgi/ADM_List.aspx?page=2 yields
        ' ADM_List.aspx. The result is kept in BACKURL, returned, and registered for %BACKURL%.
        If Request.Url.Query.ToString.Length > 0 Then
            BACKURL = BACKURL.Remove(BACKURL.IndexOf("?"), BACKURL.Length - BACKURL.IndexOf("?"))
        End If
        BACKURL = BACKURL.Substring(BACKURL.IndexOf("cgi/") + 4)  'cgi/の分を取り除く

        '共通置換
        clsLog.Debug("BACKURL = " & BACKURL)

        reURL = BACKURL
        setReplace_Value("%BACKURL%", BACKURL)
    End Function

    ''' <summary>
    ''' 配送先項目の置換
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub replace_haisoColumn()
        '配送先基本情報参照有り
        Dim str_Haiso As String
        ' The delivery header title %Edit_str_Haiso% is only registered when this setting is
        ' non-empty; the eight field labels below are always registered.
        str_Haiso = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_selhaiso)

        '基本情報項目名取得
        Dim haisoName As String
        Dim haisoCode As String
        Dim sendName As String
        Dim Yubin As String
        Dim address1 As String
        Dim address2 As String
        Dim address3 As String
        Dim tel As String

        'XMLから名称作成
        haisoName = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_haisoName)
        ' Each label comes from the settings, and an empty setting falls back to the matching
        ' %Master_PageBase_str_…% placeholder key.
        haisoName = IIf(haisoName.Equals(""), "%Master_PageBase_str_HaisoName%", haisoName)
        haisoCode = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_haisoCode)
        haisoCode = IIf(haisoCode.Equals(""), "%Master_PageBase_str_HaisoCode%", haisoCode)
        sendName = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_sendName)
        sendName = IIf(sendName.Equals(""), "%Master_PageBase_str_To%", sendName)
        Yubin = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_yubin)
        Yubin = IIf(Yubin.Equals(""), "%Master_PageBase_str_YubinNo%", Yubin)
        address1 = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_address1)
        address1 = IIf(address1.Equals(""), "%Master_PageBase_str_Adress1%", address1)
        address2 = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_address2)
        address2 = IIf(address2.Equals(""), "%Master_PageBase_str_Adress2%", address2)
        address3 = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_address3)
        address3 = IIf(address3.Equals(""), "%Master_PageBase_str_Adress3%", address3)
        tel = clsSettingXML._dcXMLValue(ConfigKeys.Haisoview_tel)
        tel = IIf(tel.Equals(""), "%Master_PageBase_str_TelNo%", tel)


        'ヘッダー配送タイトル
        If Not str_Haiso = "" Then
            setReplace_Value("%Edit_str_Haiso%", str_Haiso)
        End If
        '配送先共通情報基本情報表示
        setReplace_Value("%haisoName%", haisoName)
        setReplace_Value("%haisoCode%", haisoCode)
        setReplace_Value("%sendName%", sendName)
        setReplace_Value("%Yubin%", Yubin)
        setReplace_Value("%address1%", address1)
        setReplace_Value("%address2%", address2)
        setReplace_Value("%address3%", address3)
        setReplace_Value("%tel%", tel)
    End Sub
    ''' <summary>
    ''' 請求先項目の置換
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub replace_seikyuColumn()
        Dim str_Seikyu As String
        ' Mirrors the delivery header: %Edit_str_Seikyu% is registered only when the setting is
        ' non-empty.
        str_Seikyu = clsSettingXML._dcXMLValue(ConfigKeys.Seikyuview_selhaiso)
        If Not str_Seikyu = "" Then
            setReplace_Value("%Edit_str_Seikyu%", str_Seikyu)
        End If
    End Sub

    ''' <summary>
    ''' 配送先項目の文字数上限値をXMLから取得・置換
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub set_HaisoMax()
        '配送マスタ住所数
        Dim Haisoadr_cnt As Integer
        Dim haisoadr_all As String
        Dim haisoadr_part As List(Of String)

        ' HaisoInputMax is a "|"-separated list read by position: name, send-to name, postal code,
        ' address 1 to 3, telephone. An entry that fails Integer.TryParse falls back to a default
        ' of 50, or 8 for the postal code. For example, "30|abc|7|…" gives 30, 50 and 7 for the
        ' first three limits.
        haisoadr_all = clsSettingXML._dcXMLValue(ConfigKeys.HaisoInputMax)
        haisoadr_part = New List(Of String)(Split(haisoadr_all, "|"))
        Haisoadr_cnt = 0

        '氏名上限
        Dim haisoNameMax As Integer
        haisoNameMax = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), haisoNameMax), haisoNameMax, 50)
        setReplace_Value("%HAISONAMEMAX%", haisoNameMax)

        ' Haisoadr_cnt is advanced once before each later read, so each limit's position in the
        ' list depends on the order of these blocks.
        Haisoadr_cnt = Haisoadr_cnt + 1
        '送付先上限
        Dim haisosendNameMax As Integer
        haisosendNameMax = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), haisosendNameMax), haisosendNameMax, 50)
        setReplace_Value("%HAISOSENDNAMEMAX%", haisosendNameMax)

        '郵便番号上限
        Dim haisoYubinMax As Integer
        Haisoadr_cnt = Haisoadr_cnt + 1
        haisoYubinMax = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), haisoYubinMax), haisoYubinMax, 8)
        setReplace_Value("%HAISOYUBINMAX%", haisoYubinMax)

        Dim HaisoAdd1Max As Integer
        Haisoadr_cnt = Haisoadr_cnt + 1
        HaisoAdd1Max = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), HaisoAdd1Max), HaisoAdd1Max, 50)
        setReplace_Value("%HAISOADD1MAX%", HaisoAdd1Max)
        Dim HaisoAdd2Max As Integer
        Haisoadr_cnt = Haisoadr_cnt + 1
        HaisoAdd2Max = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), HaisoAdd2Max), HaisoAdd2Max, 50)
        setReplace_Value("%HAISOADD2MAX%", HaisoAdd2Max)
        Dim HaisoAdd3Max As Integer
        Haisoadr_cnt = Haisoadr_cnt + 1
        HaisoAdd3Max = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), HaisoAdd3Max), HaisoAdd3Max, 50)
        setReplace_Value("%HAISOADD3MAX%", HaisoAdd3Max)

        Dim HaisoTelMax As Integer
        Haisoadr_cnt = Haisoadr_cnt + 1
        HaisoTelMax = If(Integer.TryParse(haisoadr_part(Haisoadr_cnt), HaisoTelMax), HaisoTelMax, 50)
        setReplace_Value("%HAISOTELMAX%", HaisoTelMax)

    End Sub

    ''' <summary>
    ''' 検索時選択可能となるブラウザ側で表示・想定されるデータを保存(Session Only)
    ''' </summary>
    ''' <param name="sessionName">任意で指定可能だが、基本初期値（各自分）を使用</param>
    ''' <remarks></remarks>
    Protected Overridable Sub setBrowserData2Session(Optional ByVal sessionName As String = "")
        ' browserData is stored under appName unless another name is given, and any earlier entry
        ' under that name is removed first. A later setSession2BrowserData using the same name
        ' reads these criteria back.
        If (sessionName.Equals("")) Then
            'ない場合はデフォルト(クラス名)をセットする
            sessionName = appName
        End If

        '既にセッションが存在している場合は一度消す
        If SessionKeys_Contains(sessionName) Then
            Session.Remove(sessionName)
        End If

        Session.Add(sessionName, browserData)
    End Sub

    ''' <summary>
    ''' 検索時選択可能となるブラウザ側で表示・想定されるデータ取得(Load処理時)
    ''' </summary>
    ''' <param name="isList">Trueの時、名称「Search」ではなく「List」の１階層下からも取得</param>
    ''' <remarks></remarks>
    Protected Overridable Sub setSession2BrowserData(Optional ByVal isList As Boolean = False, Optional ByVal sessionNm As String = "")
        'ない場合はデフォルト(クラス名)をセットする
        Dim ssName As String = IIf(isList, appName.Replace("Search", "List"), appName)
        ' With isList, the session name is appName with "Search" replaced by "List"; for example,
        ' ADM_Search reads the ADM_List entry. A non-empty sessionNm overrides both.
        If Not sessionNm.Equals("") Then
            ssName = sessionNm
        End If
        Dim isGet As Boolean = False

        '既にセッションが存在している場合はそれを取得
        If SessionKeys_Contains(ssName) Or isList Then
            ' Session values are merged only when browserData has no "Search" key. With isList the
            ' merge is attempted even if no session entry exists, and the Nothing test below then
            ' skips it.
            If Not browserData.Keys.Contains("Search") Then
                isGet = True
            End If
        Else
            'List自分の持っているデータが存在しないのでGET処理は実施しない
            isGet = False
        End If

        If isGet Then
            Dim dcGet As Dictionary(Of String, String)
            dcGet = Session(ssName)
            If Not dcGet Is Nothing Then
                '処理では存在しているキーの有無を見ているため、ない場合のみ追加する
                For Each strKey In dcGet.Keys
                    ' Keys already present in browserData keep the request's values; the session
                    ' entry only fills the gaps.
                    If Not browserData.Keys.Contains(strKey) Then
                        browserData.Add(strKey, dcGet(strKey))
                    End If
                Next
            End If
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' 指定されたkeyがsession.Keys内に存在するかチェック
    ''' </summary>
    ''' <param name="key">キー名</param>
    ''' <returns>キーがある場合True</returns>
    ''' <remarks></remarks>
    Protected Function SessionKeys_Contains(ByVal key As String) As Boolean
        ' Linear, case-sensitive scan of the session key names. It returns False when the session
        ' holds no keys.
        Dim blnRet As Boolean = False
        Dim refStr As String
        For Each refStr In Session.Keys
            If refStr.Equals(key) Then
                blnRet = True
                Exit For
            End If
        Next

        SessionKeys_Contains = blnRet
    End Function

    ''' <summary>
    ''' iCompetence≠3の時、エラー処理実施
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub notCompetenceError()
        ' Logs the current iCompetence and sends the user to the error page with
        ' MenuOrderSystem.aspx as the return target, passing an empty last argument where other
        ' redirects in this class pass windowStatus.
        clsLog.Debug("権限エラー iCompetence:" & _dc_loginADM("iCompetence"))
        Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err002%", "MenuOrderSystem.aspx", , , ""))
    End Sub

    ''' <summary>
    ''' モバイル判定エラー実施(全ページでLoad前に実施可能なモバイル判定ではじいていない場合)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub mobileError()
        ' Same redirect pattern as notCompetenceError, using the Common_Msg_Err007 message.
        clsLog.Debug("モバイル表示エラー")
        Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err007%", "MenuOrderSystem.aspx", , , ""))
    End Sub

    ''' <summary>
    ''' 照会を実施中に画面が閉じた時の挙動
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub replace_editUnload()
        ' Registers a jQuery beforeunload handler for %edit_unload%. It prompts only while a
        ' page-level form_change_flg is truthy, so the page script must declare that variable. The
        ' prompt text is the %Edit_unloadAlert_Msg% placeholder.
        Dim readSb As New System.Text.StringBuilder

        readSb.AppendLine("            $(window).on('beforeunload', function() {")
        readSb.AppendLine("                if (form_change_flg) {")
        readSb.AppendLine("                    return ""%Edit_unloadAlert_Msg%"";")
        readSb.AppendLine("                }")
        readSb.AppendLine("            });")

        setReplace_Value("%edit_unload%", readSb.ToString)

    End Sub
End Class
