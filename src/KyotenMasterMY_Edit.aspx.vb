Imports System.Web.HttpUtility
Imports BizCardWEB.clsBizCardDB.tableName
Imports BizCardWEB.clsBizCardDB.CStatusMessage
Imports BizCardWEB.clsBizCardDB.ADM
Imports BizCardWEB.KyotenMasterMYTable
''' <summary>
''' Builds the page for entering or changing one record of KyotenMasterMYTable. It fills the
''' placeholders of the HTML template from three sources, in order of precedence: request values
''' when sessionFlg is set, the stored row in "U" mode, or empty values otherwise.
''' </summary>
Public Class KyotenMasterMY_Edit
    Inherits Edit_PageBase

#Region "共通変数"

    ''' <summary>
    ''' Filled by GetInputValues from the request. The three param* values are echoed back into
    ''' hidden fields, so the next page can restore the caller's search criteria.
    ''' </summary>
    Private paramIsFirstTime As String = String.Empty
    Private paramKeyKyotenCode As String = String.Empty
    Private paramKeyKyotenName As String = String.Empty
    Private paramKyotenCode As String = String.Empty
    Private editMode As String = String.Empty

    ''' <summary>
    ''' Created fresh on every MakeHTML call. It holds at most the one row that is being displayed.
    ''' </summary>
    Private EditString As clsDataTable

    Protected BACK_URL As String = String.Empty

#End Region

#Region "編集登録・詳細登録(他クラスから呼び出し)"

    ''' <summary>
    ''' The order of the calls matters. GetInputValues must run before MakeHTML and BACKURL_set,
    ''' because both read the fields it fills. The mobile check exits before anything is rendered.
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        HTMLFileName = "KyotenMasterMY_Edit.html"

        ''携帯判定
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim chkComp As Boolean = False
        Try
            ' Integer.Parse throws when the login competence value is missing or not numeric; the
            ' Catch treats that the same as an unlisted role. Only seisaku, kanri and dairiKanri
            ' leave chkComp False.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.seisaku
                    '処理なし
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    '処理なし
                Case Else
                    chkComp = True
            End Select
        Catch ex As Exception
            chkComp = True
        End Try

        '権限エラー処理チェック
        If chkComp Then '権限が等しくなかったら
            notCompetenceError()
        End If

        '入力項目のデータ取得
        GetInputValues()

        'データ表示
        MakeHTML()

        BACKURL_set()

        clsLog.Debug("mainProc end")

    End Sub

#End Region

    Private Sub GetInputValues()
        paramIsFirstTime = Me("IsFirstTime")

        paramKeyKyotenCode = Me("keyKyotenCode")
        paramKeyKyotenName = Me("keyKyotenName")

        clsLog.Debug("IsFirstTime = " & paramIsFirstTime)

        clsLog.Debug("paramKeyKyotenCode = " & paramKeyKyotenCode)
        clsLog.Debug("paramKeyKyotenName = " & paramKeyKyotenName)

        ' The record key. In "U" mode it is combined with the login organisation ID to select the
        ' row.
        paramKyotenCode = Me(sKyotenCode)   'Keyコード

        clsLog.Debug("KyotenCode = " & paramKyotenCode)

        'XML対応　取得項目も
        editMode = IIf(Me("Edit_Mode").Equals(""), clsCommon.Mode_I, Me("Edit_Mode"))
        clsLog.Debug("Edit_Mode = " & Me("Edit_Mode"))

    End Sub

    Private Sub MakeHTML()

        ' VB identifiers are case-insensitive. KYOTENCODE and KYOTENNAME below are the same
        ' variables as KyotenCode and KyotenName, so they stay String.Empty unless a branch
        ' assigns them.
        Dim KYOTENCODE As String = String.Empty
        Dim KYOTENID As String = String.Empty
        Dim KYOTENVALUE As String = String.Empty
        Dim KYOTENNAME As String = String.Empty
        Dim KYOTENNAMEVALUE As String = String.Empty
        Dim KYOTENNO As String = String.Empty
        Dim ORGAID As String = String.Empty

        Dim dcWhere As Dictionary(Of String, String)
        Dim strWhere As String = String.Empty
        Dim row As DataRow

        Dim Kyoten As String = String.Empty


        'XML対応 始め
        'テーブル読み込み
        EditString = New clsDataTable(KyotenMasterMYTable.tableName, DBConnection) 'KyotenMaster

        ' Must run before the %KYOTENCODEVALUE% replacement further down. In non-insert modes the
        ' markup it emits contains that placeholder twice, once as visible text and once in the
        ' hidden input.
        set_KyotenID()          'KyotenID

        ''セッションの有無チェック
        If sessionFlg Then
            ' On redisplay, one row is built from the posted value of every table column. The form
            ' then shows what the user submitted rather than what is stored.
            row = EditString.TableValue.NewRow

            For Each col As String In EditString.GetColumns()
                row.Item(col) = Me(col)
            Next

            EditString.TableValue.Rows.Add(row)

            KyotenCode = EditString.TableValue.Rows(0).Item(KyotenMasterMYTable.sKyotenCode)
            KyotenName = EditString.TableValue.Rows(0).Item(KyotenMasterMYTable.sKyotenName)
        Else
            ' Only "U" reads the database. In any other mode without session data, the code and
            ' name fields render empty.
            If editMode = "U" Then

                dcWhere = New Dictionary(Of String, String)
                dcWhere.Add(KyotenMasterMYTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                dcWhere.Add(KyotenMasterMYTable.sKyotenCode, paramKyotenCode)

                strWhere = EditString.createWhere(dcWhere)

                EditString.DBSelect(strWhere)

                ' No row matching this organisation and code sends the user to the error page,
                ' with the search page as the return target. Exit Sub stops rendering.
                If EditString.TableValue.Rows.Count = 0 Then
                    clsLog.Debug("KyotenMasterテーブル読み込み(対象データなし) end")
                    Response.Redirect(clsWebCommon.SendErrPage("%KyotenMaster_Msg_Err003%", "KyotenMasterMY_Search.aspx"))
                    Exit Sub
                End If

                KyotenCode = EditString.TableValue.Rows(0).Item(KyotenMasterMYTable.sKyotenCode)
                KyotenName = EditString.TableValue.Rows(0).Item(KyotenMasterMYTable.sKyotenName)
            End If
        End If

        'XML対応　終わり

        '隠し部品
        setReplace_Value("%ORGAID%", HtmlEncode(_dc_loginOGM(OGM.sOrgaID)))

        '画面項目
        setReplace_Value("%KYOTENCODEVALUE%", HtmlEncode(KyotenCode))
        setReplace_Value("%KYOTENNAMEVALUE%", HtmlEncode(KyotenName))

        set_FocusOnload()           'フォーカスセット

        'パラーメタ情報
        setReplace_Value("%KEYISFIRSTTIME%", HtmlEncode(paramIsFirstTime))

        setReplace_Value("%KEYKYOTENCODEVALUE%", HtmlEncode(paramKeyKyotenCode))
        setReplace_Value("%KEYKYOTENNAMEVALUE%", HtmlEncode(paramKeyKyotenName))

        setReplace_Value("%MODE%", HtmlEncode(editMode))


    End Sub

#Region "編集登録・詳細登録時の表示内容をセット"

    ''' <summary>
    ''' In insert mode the editable code box gets the focus. Otherwise the code is read-only, so the
    ''' focus goes to the name field.
    ''' </summary>
    Protected Sub set_FocusOnload()

        If isMode_I Then
            '新規登録時
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", sKyotenCode)
        Else
            '更新・詳細登録時
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", sKyotenName)

        End If

    End Sub

#End Region

#Region "拠点ID作成"
    ''' <summary>
    ''' Insert mode gets an empty text input limited to 20 characters. Every other mode shows the
    ''' code as text, posts it through a hidden input and adds the " read-only" class, so an
    ''' existing key cannot be changed.
    ''' </summary>
    Private Sub set_KyotenID() 'KyotenID
        Dim sboKyotenID As String = ""
        Dim sboKyotenID_ReadOnly As String = ""

        If isMode_I Then '新規

            sboKyotenID &= "<input type=""text"" class=""ime_off form-control"" " & " MAXLENGTH=""20"" SIZE=""12"" NAME=""sKyotenCode"" VALUE=""""" & " >" & vbCrLf


        Else


            sboKyotenID &= "%KYOTENCODEVALUE%" & "<INPUT TYPE=""hidden"" " & "NAME=""sKyotenCode"" VALUE=""" & "%KYOTENCODEVALUE%" & """>" & vbCrLf

            sboKyotenID_ReadOnly = " read-only"

        End If

        setReplace_Value("%READONLY_CLASS%", sboKyotenID_ReadOnly)
        setReplace_Value("%KYOTENCODE%", sboKyotenID)

    End Sub
#End Region

#Region "編集登録・詳細登録の情報"
    ''' <summary>
    ''' IsFirstTime "1" returns to the search page. Any other value, including empty, returns to the
    ''' list page.
    ''' </summary>
    Private Sub BACKURL_set()

        If paramIsFirstTime = "1" Then

            setReplace_Value("%BACK_URL%", "KyotenMasterMY_Search.aspx")

        Else
            setReplace_Value("%BACK_URL%", "KyotenMasterMY_List.aspx")

        End If

    End Sub
#End Region

End Class
