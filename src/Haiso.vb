' Provides five page classes for the tblHaiso master table: list, edit, delete, export and import,
' each overriding hooks of its page base class. Each class either fills %...% template
' placeholders through setReplace_Value or hands page data to the base. The list and edit pages
' share two gates. The first is the OGM row for the request's sOrgaID combined with the
' SelectHaisoTypeOnHaisoMaster setting, which decides whether lHaisoType appears. The second is
' the comma-separated HaisoMasterDispColumn setting, where an empty value means every optional
' column is shown. Delete and import call create_js_Haiso after the base class has changed the
' table.
Option Explicit On
Option Infer On

Imports System.Web
Imports SyreTia_vb

Public Class Haiso_List
    Inherits List_PageBase
    '----------------------------------------------------------------------
    '　名　称　：　一覧処理
    '　機　能　：　
    '　備　考　：　
    '　戻り値　：　なし
    '　引　数　：　なし
    '　機能説明：　一覧処理を行う
    '　備　考　：　
    '----------------------------------------------------------------------
    Public Overrides Sub mainProc()
        ' This check runs before any template or database work, as it does in every page entry
        ' method here that calls it.
        CheckProductionSide(_dc_loginADM("sOrgaID"), Me.Response)

        HTMLFileName = "Haiso_List.html"
        ' テーブルコントロールがある場合は　検索条件を作成
        Dim whereOgm As New Dictionary(Of String, String)  'レコード条件作成用　
        Dim tblOgm As New clsDataTable(OGM.tableName, Nothing)  'テーブルオブジェクト作成
        Dim dbValue As New Dictionary(Of String, String)
        ' The posted sOrgaID is HtmlDecoded before it becomes the where value, so an
        ' entity-encoded value matches the raw key. setBackValue writes the same value back into
        ' the page HtmlEncoded.
        whereOgm.Add("sOrgaID", System.Web.HttpUtility.HtmlDecode(Me("sOrgaID")))
        'tblOgmに_sOrgaIDの情報設定
        tblOgm.DBSelect(tblOgm.createWhere(whereOgm, False, True, True, False), "", "", Nothing, 0, True)
        ' The row comes back as a column-name dictionary. The indexer on the next line throws
        ' KeyNotFoundException if lHaisoType is not among its keys.
        dbValue = tblOgm.getRow2dc(Nothing)

        ' verTypeHaisoType is True only when the organisation's lHaisoType is exactly "1" and the
        ' setting is exactly "ON". The comparisons are ordinal, so "on" or " ON" leave it False.
        Dim verTypeHaisoType As Boolean = False
        If dbValue(OGM.lHaisoType).Equals("1") Then
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON") Then
                verTypeHaisoType = True
            End If
        End If

        ' Split on an empty setting returns one empty element, not an empty array, which is why
        ' the next line tests for that shape.
        Dim ColumnString() As String = Split(clsSettingXML._dcXMLValue(BizCardWEB.ConfigKeys.HaisoMasterDispColumn), ",")
        ' Ver_ColumnString means "no column list configured", and in that case every optional
        ' column is shown. Example: the setting "sHaisoName,sTel" gives {"sHaisoName","sTel"}, so
        ' Ver_ColumnString is False, verHaisoName and verTel are True, and the rest are False.
        ' Contains matches whole entries exactly, so " sTel" with a space would not count.
        Dim Ver_ColumnString As Boolean = IIf(ColumnString.Count = 1 AndAlso ColumnString(0) = "", True, False)
        Dim verHaisoName As Boolean = ColumnString.Contains("sHaisoName")
        Dim verSendName As Boolean = ColumnString.Contains("sSendName")
        Dim verYubin As Boolean = ColumnString.Contains("sYubin")
        Dim verAdd1 As Boolean = ColumnString.Contains("sAdd1")
        Dim verAdd2 As Boolean = ColumnString.Contains("sAdd2")
        Dim verAdd3 As Boolean = ColumnString.Contains("sAdd3")
        Dim verTel As Boolean = ColumnString.Contains("sTel")

        ' ColumnTitle is a reusable buffer holding, in order, the column name, label placeholder,
        ' ListFlg value and htmlPosition value. AllColumns holds one such four-item list per fixed
        ' column.
        Dim ColumnTitle As New List(Of String)
        Dim AllColumns As New List(Of List(Of String))

        ColumnTitle.Clear()

        ColumnTitle.AddRange(New String() {"sHaisoCode", "%Haiso_List_str_HaisoCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ' A copy is added because ColumnTitle is cleared right after. Adding the buffer itself
        ' would leave every entry pointing at the same emptied list.
        AllColumns.Add(New List(Of String)(ColumnTitle))
        ColumnTitle.Clear()

        ' sHaisoCode and lSort are always listed. The name column is dropped only when a column
        ' list is configured and does not include it.
        If Ver_ColumnString Or verHaisoName Then
            ColumnTitle.AddRange(New String() {"sHaisoName", "%Haiso_List_str_HaisoName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            AllColumns.Add(New List(Of String)(ColumnTitle))
            ColumnTitle.Clear()
        End If

        ColumnTitle.AddRange(New String() {"lSort", "%Haiso_List_str_Sort%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        AllColumns.Add(New List(Of String)(ColumnTitle))
        ColumnTitle.Clear()

        ' The price column depends only on the EDI setting being exactly "ON", not on
        ' HaisoMasterDispColumn.
        If clsSettingXML._dcXMLValue(BizCardWEB.ConfigKeys.EDI).Equals("ON") Then
            ColumnTitle.AddRange(New String() {"lPrice", "%Haiso_List_str_Price%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
            AllColumns.Add(New List(Of String)(ColumnTitle))
            ColumnTitle.Clear()
        End If

        ' Optional columns go into a separate name-to-label dictionary that Make_ListHTML receives
        ' alongside the fixed columns. Each key is added at most once, because each If runs once.
        Dim ExtensionColumnsTitle As New Dictionary(Of String, String)
        If Ver_ColumnString Or verSendName Then
            ExtensionColumnsTitle.Add(tblHaiso.sSendName, "%Haiso_str_SendName%")
        End If
        If Ver_ColumnString Or verYubin Then
            ExtensionColumnsTitle.Add(tblHaiso.sYubin, "%Haiso_str_Yubin%")
        End If
        If Ver_ColumnString Or verAdd1 Then
            ExtensionColumnsTitle.Add(tblHaiso.sAdd1, "%Haiso_str_Address1%")
        End If
        If Ver_ColumnString Or verAdd2 Then
            ExtensionColumnsTitle.Add(tblHaiso.sAdd2, "%Haiso_str_Address2%")
        End If
        If Ver_ColumnString Or verAdd3 Then
            ExtensionColumnsTitle.Add(tblHaiso.sAdd3, "%Haiso_str_Address3%")
        End If
        If Ver_ColumnString Or verTel Then
            ExtensionColumnsTitle.Add(tblHaiso.sTel, "%Haiso_str_Tel%")
        End If
        If verTypeHaisoType Then
            ' The lHaisoType label is a literal, not a %...% placeholder. Its cell values are
            ' produced by valueConvertTableData.
            ExtensionColumnsTitle.Add(tblHaiso.lHaisoType, "配送種別")
        End If

        Make_ListHTML("tblHaiso", AllColumns, ExtensionColumnsTitle, 1, 0)

        ' The search values and the hidden lHaisoType field are set after the list markup has been
        ' requested, and then reURL is called.
        setBackValue()
        reURL()
    End Sub

    '---------------------------------------------------------------------
    '　名　称　：　setBackValue
    '　機　能　：　
    '　備　考　：　
    '---------------------------------------------------------------------
    Protected Overrides Sub setBackValue()
        ' センド項目の設定
        Me.setReplace_Value("%sOrgaID%", HttpUtility.HtmlEncode(Me("sOrgaID")))
        ' Each current search value is echoed back HtmlEncoded into the placeholder of the same
        ' name, so the page's forms and links keep the user's criteria.
        setReplace_Value("%sHaisoCode%", HttpUtility.HtmlEncode(Me("sHaisoCode")))
        setReplace_Value("%sHaisoName%", HttpUtility.HtmlEncode(Me("sHaisoName")))
        setReplace_Value("%sSendName%", HttpUtility.HtmlEncode(Me("sSendName")))
        setReplace_Value("%sYubin%", HttpUtility.HtmlEncode(Me("sYubin")))
        setReplace_Value("%sAdd1%", HttpUtility.HtmlEncode(Me("sAdd1")))
        setReplace_Value("%sAdd2%", HttpUtility.HtmlEncode(Me("sAdd2")))
        setReplace_Value("%sAdd3%", HttpUtility.HtmlEncode(Me("sAdd3")))
        setReplace_Value("%sTel%", HttpUtility.HtmlEncode(Me("sTel")))

        Dim sHiddenHaisotype As String = ""
        'OGM情報の読込
        Dim tblOGM As New clsDataTable(tableNameList.OGM, DBConnection)
        ' This reads the same OGM row as mainProc through DBConnection, but it takes sOrgaID from
        ' ADM.sOrgaID without the HtmlDecode step.
        Dim sOrgaID As String = Me(ADM.sOrgaID)
        Dim dcSearchWhere As New Dictionary(Of String, String)
        Dim ogmValue As New Dictionary(Of String, String)
        dcSearchWhere.Add(OGM.sOrgaID, sOrgaID)
        tblOGM.DBSelect(tblOGM.createWhere(dcSearchWhere, False, True, True, False), "", "", Nothing, 0, True)
        ogmValue = tblOGM.getRow2dc(Nothing)
        If ogmValue(OGM.lHaisoType).Equals("1") Then
            'CYVAVIK系
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON") Then
                ' Only when the type column is shown does the page carry the incoming lHaisoType
                ' as a hidden field. Its value is HtmlEncoded because it sits inside a quoted
                ' attribute.
                sHiddenHaisotype = "<input type=""hidden"" name=""lHaisoType"" value=""" + HttpUtility.HtmlEncode(Me("lHaisoType")) + """>"
            End If
        End If

        ' The placeholder is always set, so it becomes an empty string whenever either gate fails.
        setReplace_Value("%hidden_haisotype%", sHiddenHaisotype)

    End Sub

    '---------------------------------------------------------------------
    '　名　称：　valueConvertTableData
    '　機　能：　設定値による　データの変換
    '　備　考：
    '---------------------------------------------------------------------
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        valueConvertTableData = ""
        '初期値設定
        Dim Ret As String = ""

        ' This is called per cell by the base list. It chooses a conversion by column name and
        ' returns the text placed in the table.
        Select Case (ColumnName)
            Case "lHaisoType"
                ' lHaisoType is turned into display text by setHaisoTypeValue from the raw value.
                ' A DBNull value first becomes a string through DBNull2String.
                Ret = clsWebCommon.setHaisoTypeValue(clsCommon.DBNull2String(row(ColumnName)))
            Case Else
                ' Every other column is made null-safe, trimmed and HtmlEncoded, so stored markup
                ' characters show as text.
                Ret = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)).Trim)
        End Select

        Return Ret
    End Function

End Class

Public Class Haiso_Edit
    Inherits Edit_PageBase

    ''' <summary>
    ''' This holds the tblHaiso row being edited as a column-name dictionary. It is filled from the
    ''' request after an error return, or from the database in "U" mode. Both set_haisoType and
    ''' set_Value assign it.
    ''' </summary>
    Dim dc_EditHaiso As Dictionary(Of String, String)

    '----------------------------------------------------------------------
    '　名　称　：　メイン処理
    '　機　能　：　登録処理
    '　備　考　：　
    '　戻り値　：　なし
    '　引　数　：　なし
    '　機能説明：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Overrides Sub mainProc()
        ' mainProc builds the whole edit form through a fixed series of placeholder setters.
        ' Several of them emit markup that itself contains %...VALUE% placeholders, such as
        ' %HAISOCODEVALUE%, which set_Value registers later.
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)

        ' htmlファイルの指定
        HTMLFileName = "Haiso_Edit.html"

        replace_haisoColumn()

        ' setOrgaID redirects away unless the login's sOrgaID is "0". The redirect ends the
        ' response, so the remaining setters do not run for other logins.
        setOrgaID()

        set_FocusOnload()   ' フォーカスの設定
        set_haisoCode()
        set_haisoType()
        set_dispColumns()
        ' set_Value runs after set_haisoType. In "U" mode both load dc_EditHaiso from the
        ' database, and set_Value's copy is the one left afterwards.
        set_Value() ' 変更時の初期表示値（設定されていない場合はブランク
        set_HaisoMax()

        setBackValue()


    End Sub
    '----------------------------------------------------------------------
    '　名　称　：　set_FocusOnload
    '　機　能　：　フォーカスの設定
    '　備　考　：　
    '----------------------------------------------------------------------
    Protected Sub set_FocusOnload()
        ' In insert mode focus goes to the code field. Otherwise the code is shown read-only by
        ' set_haisoCode, so focus goes to the name field.
        If isMode_I Then
            'Insert(Copy)時のFocus設定()
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblHaiso.sHaisoCode)
        Else
            'データ修正時のFocus設定()
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblHaiso.sHaisoName)
        End If
    End Sub

    '---------------------------------------------------------------------
    '　名　称：　set_Value
    '　機　能：　画面初期表示（ただし、エラーから来た場合を除く）
    '　備　考：　詳細へのリンク・新規登録による初期表示
    '---------------------------------------------------------------------
    Protected Sub set_Value()
        Dim dbHaiso As New clsDataTable(tableNameList.tblHaiso, DBConnection)
        Dim wk_sHaisoCode As String = ""         '配送CD
        Dim wk_sHaisoName As String = ""          '配送名
        Dim wk_lSort As String = ""          '表示順
        Dim wk_sSendName As String = ""          '送り先
        Dim wk_sYubin As String = ""          '郵便番号
        Dim wk_sAdd1 As String = ""          '住所１
        Dim wk_sAdd2 As String = ""          '住所２
        Dim wk_sAdd3 As String = ""          '住所３
        Dim wk_sTel As String = ""          '電話番号
        Dim keys As String = ""

        ' There are three sources for the field values. After an error return (sessionFlg) they
        ' come from the posted form. In insert mode they are blanks with sort order "0". Otherwise
        ' they come from dc_EditHaiso, reloaded from the database when Edit_Mode is "U".
        If sessionFlg Then
            'エラーの場合は　一覧と同じ（編集中のものがある場合
            dc_EditHaiso = New Dictionary(Of String, String)
            ' Every tblHaiso column is copied from the request, so dc_EditHaiso mirrors what the
            ' user submitted, including columns with no visible field.
            For Each keys In dbHaiso.GetColumns
                dc_EditHaiso.Add(keys, Me(keys))
            Next
            ' Every value is HtmlEncoded because each one lands inside a quoted value attribute in
            ' the template.
            wk_sHaisoCode = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sHaisoCode))
            wk_sHaisoName = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sHaisoName))
            wk_lSort = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.lSort))
            wk_sSendName = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sSendName))
            wk_sYubin = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sYubin))
            wk_sAdd1 = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sAdd1))
            wk_sAdd2 = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sAdd2))
            wk_sAdd3 = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sAdd3))
            wk_sTel = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sTel))
        Else
            If isMode_I Then
                ' A new record starts with sort order 0, and all other fields stay empty strings.
                wk_lSort = "0"       '初期値設定
            Else
                If Me("Edit_Mode").Equals("U") Then
                    '▽▽　編集時の　初期値設定    -----------------------------------------------------------------
                    Dim wValue As New Dictionary(Of String, String)
                    wValue.Add(tblHaiso.sOrgaID, Me(tblHaiso.sOrgaID))
                    wValue.Add(tblHaiso.sHaisoCode, Me(tblHaiso.sHaisoCode))

                    ' The row is selected by the pair sOrgaID and sHaisoCode taken from the
                    ' request, the same pair set_haisoType and the delete page use.
                    dbHaiso.DBSelect(dbHaiso.createWhere(wValue, False, True, True, False), "", "", Nothing, 0, True)
                    dc_EditHaiso = dbHaiso.getRow2dc(Nothing)
                    '△△　編集時の　初期値設定    -----------------------------------------------------------------
                End If
                wk_sHaisoCode = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sHaisoCode))
                wk_sHaisoName = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sHaisoName))
                wk_lSort = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.lSort))
                wk_sSendName = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sSendName))
                wk_sYubin = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sYubin))
                wk_sAdd1 = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sAdd1))
                wk_sAdd2 = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sAdd2))
                wk_sAdd3 = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sAdd3))
                wk_sTel = HttpUtility.HtmlEncode(dc_EditHaiso(tblHaiso.sTel))
            End If
        End If
        '▽▽　実データの設定(HTMLパラメータ)    -----------------------------------------------------------------
        Me.setReplace_Value("%HAISOCODEVALUE%", wk_sHaisoCode)
        Me.setReplace_Value("%HAISONAMEVALUE%", wk_sHaisoName)
        Me.setReplace_Value("%SORTVALUE%", wk_lSort)
        Me.setReplace_Value("%SENDNAMEVALUE%", wk_sSendName)
        Me.setReplace_Value("%YUBINVALUE%", wk_sYubin)
        Me.setReplace_Value("%ADD1VALUE%", wk_sAdd1)
        Me.setReplace_Value("%ADD2VALUE%", wk_sAdd2)
        Me.setReplace_Value("%ADD3VALUE%", wk_sAdd3)
        Me.setReplace_Value("%TELVALUE%", wk_sTel)
        ' Edit_Mode is echoed so the next post keeps the same mode.
        Me.setReplace_Value("%Edit_Mode%", HttpUtility.HtmlEncode(Me("Edit_Mode")))
    End Sub

    '----------------------------------------------------------------------
    '　名　称　：　set_haisoCode
    '　機　能　：　配送CODEの設定
    '　備　考　：　
    '----------------------------------------------------------------------
    Protected Sub set_haisoCode()
        Dim wkString As String = ""
        Dim readonly_str As String = ""
        ' In insert mode the code is an editable text field limited to 20 characters. When
        ' editing, the code is printed as text plus a hidden input, so it is still posted but
        ' cannot be changed.
        If isMode_I Then
            wkString &= "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""20"" SIZE=""20"" NAME=""sHaisoCode"" VALUE=""%HAISOCODEVALUE%"">" + vbNewLine
        Else
            wkString &= "%HAISOCODEVALUE%" +
                            "<INPUT TYPE=""hidden"" NAME=""sHaisoCode"" VALUE=""%HAISOCODEVALUE%"">" + vbNewLine
            ' The leading space lets this value follow other class names in the template's class
            ' attribute. In insert mode it stays empty.
            readonly_str = " read-only"
        End If

        setReplace_Value("%READONLY_CLASS%", readonly_str)
        setReplace_Value("%HAISOCODE%", wkString)
    End Sub

    Protected Sub setOrgaID()
        Dim sOrgaID As String = ""
        ' Only a login whose sOrgaID is "0" may proceed, and the organisation is then taken from
        ' the request. Any other login is sent to the error page, which offers
        ' MenuOrderSystem.aspx as the way back.
        If dc_loginADM(ADM.sOrgaID).Equals("0") Then
            sOrgaID = Me(ADM.sOrgaID)
        Else
            Response.Redirect(clsWebCommon.SendErrPage("%Haiso_Edit_Msg_Error001%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        clsLog.Debug("sOrgaID" & sOrgaID)
        ' The value is HtmlEncoded because it is placed into the page as a form value.
        Me.setReplace_Value("%ORGAIDVALUE%", HttpUtility.HtmlEncode(sOrgaID))
    End Sub

    '----------------------------------------------------------------------
    '　名　称　：　setBackValue
    '　機　能　：　戻るURL用に渡す値を設定する
    '　戻り値　：　
    '　引　数　：　なし
    '　備　考　：
    '----------------------------------------------------------------------
    Protected Sub setBackValue()
        '検索条件
        setReplace_Value("%sHaisoCode%", HttpUtility.HtmlEncode(Me("SearchHaisoCode")))
        ' The edit page receives the list's criteria as SearchXxx fields and maps them onto the
        ' same %sXxx% placeholders the list page fills, so the way back carries those criteria.
        setReplace_Value("%sHaisoName%", HttpUtility.HtmlEncode(Me("SearchHaisoName")))
        setReplace_Value("%sSendName%", HttpUtility.HtmlEncode(Me("SearchSendName")))
        setReplace_Value("%sYubin%", HttpUtility.HtmlEncode(Me("SearchYubin")))
        setReplace_Value("%sAdd1%", HttpUtility.HtmlEncode(Me("SearchAdd1")))
        setReplace_Value("%sAdd2%", HttpUtility.HtmlEncode(Me("SearchAdd2")))
        setReplace_Value("%sAdd3%", HttpUtility.HtmlEncode(Me("SearchAdd3")))
        setReplace_Value("%sTel%", HttpUtility.HtmlEncode(Me("SearchTel")))
    End Sub

    ''----------------------------------------------------------------------
    ''　名　称　：　set_haisoType
    ''　機　能　：　配送種別の登録
    ''　戻り値　：　なし
    ''　引　数　：　なし
    ''　機能説明：　
    ''　備　考　：　
    ''----------------------------------------------------------------------
    Protected Sub set_haisoType()
        Dim wkString As String = ""
        'OGM情報の読込
        Dim tblOGM As New clsDataTable(tableNameList.OGM, DBConnection)
        Dim sOrgaID As String = Me(ADM.sOrgaID)
        Dim dcSearchWhere As New Dictionary(Of String, String)
        Dim ogmValue As New Dictionary(Of String, String)
        dcSearchWhere.Add(OGM.sOrgaID, sOrgaID)
        tblOGM.DBSelect(tblOGM.createWhere(dcSearchWhere, False, True, True, False), "", "", Nothing, 0, True)
        ogmValue = tblOGM.getRow2dc(Nothing)
        ' This uses the same gate as the list page: the organisation's lHaisoType must be "1" and
        ' the setting must be "ON". Otherwise %HAISOTYPE% becomes an empty string and no select is
        ' rendered.
        If ogmValue(OGM.lHaisoType).Equals("1") Then
            'CYVAVIK系
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON") Then
                wkString &= clsCommon.gTab(9) + "<div class=""form-group"">" + vbNewLine
                wkString &= clsCommon.gTab(8) + "<label class=""col-md-3 control-label"" for=""radius"">配送種別</label>" + vbNewLine
                wkString &= clsCommon.gTab(8) + "<div class=""col-md-9"">" + vbNewLine
                wkString &= clsCommon.gTab(7) + "<select id=""radius"" class=""form-control"" name=""lHaisoType"">" + vbNewLine

                Dim HaisoTypes As List(Of String) = New List(Of String)()
                Dim sConstStr As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr)
                ' With no HaisoTypeStr configured, three placeholder labels are used. Otherwise
                ' each comma-separated entry becomes one option, so "A,,B" yields three options,
                ' the middle one with empty text.
                If sConstStr.Equals("") Then
                    HaisoTypes.Add("%Edit_str_DeliveryNormal%")
                    HaisoTypes.Add("%Edit_str_DeliveryUrgent%")
                    HaisoTypes.Add("%Edit_str_DeliveryExpress%")
                Else
                    Dim arrconStr() As String = Split(sConstStr, ",")

                    For Each [cStr] As String In arrconStr
                        HaisoTypes.Add([cStr])
                    Next

                End If
                '　表示タイプ(拡張子 lHaisoTypeに依存)
                Dim HaisoTypes_Value As Integer = 0
                ' Option values are zero-based positions in HaisoTypes. For example, with three
                ' types the values are 0, 1 and 2, and a stored lHaisoType of "1" marks the second
                ' option as selected. In "U" mode the stored value is read from the database even
                ' after an error return, so a changed but rejected choice is not reselected.
                If Me("Edit_Mode").Equals("U") Then
                    '▽▽　編集時の　初期値設定    -----------------------------------------------------------------
                    Dim dbHaiso As New clsDataTable(tableNameList.tblHaiso, DBConnection)
                    Dim wValue As New Dictionary(Of String, String)
                    wValue.Add(tblHaiso.sOrgaID, Me(tblHaiso.sOrgaID))
                    wValue.Add(tblHaiso.sHaisoCode, Me(tblHaiso.sHaisoCode))

                    dbHaiso.DBSelect(dbHaiso.createWhere(wValue, False, True, True, False), "", "", Nothing, 0, True)
                    dc_EditHaiso = dbHaiso.getRow2dc(Nothing)
                    '△△　編集時の　初期値設定    -----------------------------------------------------------------
                    Dim Edit_Haiso_type As String = dc_EditHaiso(tblHaiso.lHaisoType)

                    Dim checklID As String = ""
                    For Each cDisp As String In HaisoTypes
                        ' The match is an exact string compare against the index. A stored value
                        ' outside the range selects nothing, and the browser then shows the first
                        ' option.
                        If Edit_Haiso_type.Equals(HaisoTypes_Value.ToString) Then
                            checklID = "selected"
                        Else
                            checklID = ""
                        End If
                        wkString &= clsCommon.gTab(6) + "<OPTION value=""" + HaisoTypes_Value.ToString + """  " + checklID + "  >" + cDisp + "</OPTION>" + vbNewLine
                        HaisoTypes_Value += 1
                    Next
                Else
                    ' Outside "U" mode no option is marked, so the first one is preselected by the
                    ' browser.
                    For Each cDisp As String In HaisoTypes
                        wkString &= clsCommon.gTab(6) + "<OPTION value=""" + HaisoTypes_Value.ToString + """ >" + cDisp + "</OPTION>" + vbNewLine
                        HaisoTypes_Value += 1
                    Next
                End If
                wkString &= clsCommon.gTab(7) + "</select>" + vbNewLine
                wkString &= clsCommon.gTab(8) + "</div>" + vbNewLine
                wkString &= clsCommon.gTab(9) + "</div>" + vbNewLine
            End If
        End If

        ' This is set on every call, empty when the gate fails, so the placeholder never remains
        ' in the output.
        setReplace_Value("%HAISOTYPE%", wkString)
    End Sub

    ''' <summary>
    ''' This hides each optional field that a configured HaisoMasterDispColumn list leaves out. It
    ''' wraps the template row between the S_/E_ placeholders as an HTML comment and emits a hidden
    ''' input, so the field's current value is still posted.
    ''' </summary>
    Protected Sub set_dispColumns()
        Dim S_haisoName As String = ""
        Dim E_haisoName As String = ""
        Dim S_sendName As String = ""
        Dim E_sendName As String = ""
        Dim S_Yubin As String = ""
        Dim E_Yubin As String = ""
        Dim S_address1 As String = ""
        Dim E_address1 As String = ""
        Dim S_address2 As String = ""
        Dim E_address2 As String = ""
        Dim S_address3 As String = ""
        Dim E_address3 As String = ""
        Dim S_tel As String = ""
        Dim E_tel As String = ""
        Dim hidden_haisoName As String = ""
        Dim hidden_sendName As String = ""
        Dim hidden_Yubin As String = ""
        Dim hidden_address1 As String = ""
        Dim hidden_address2 As String = ""
        Dim hidden_address3 As String = ""
        Dim hidden_tel As String = ""

        Dim ColumnString() As String = Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoMasterDispColumn), ",")
        ' This parses the setting the same way as Haiso_List, so an empty setting shows every
        ' optional field here too.
        Dim Ver_ColumnString As Boolean = IIf(ColumnString.Count = 1 AndAlso ColumnString(0) = "", True, False)

        ' Example: with the setting "sTel", the name, send name, postcode and three address rows
        ' are commented out and replaced by hidden inputs, and only the telephone row stays
        ' visible. The code and sort fields are not affected by the setting.
        If Not (Ver_ColumnString Or ColumnString.Contains("sHaisoName")) Then
            S_haisoName = "<!--"
            E_haisoName = "-->"
            ' The hidden input's value is a %...VALUE% placeholder that set_Value fills with the
            ' HtmlEncoded value.
            hidden_haisoName = "<input type=""hidden"" name=""sHaisoName"" value=""%HAISONAMEVALUE%"">"
        End If
        If Not (Ver_ColumnString Or ColumnString.Contains("sSendName")) Then
            S_sendName = "<!--"
            E_sendName = "-->"
            hidden_sendName = "<input type=""hidden"" name=""sSendName"" value=""%SENDNAMEVALUE%"">"
        End If
        If Not (Ver_ColumnString Or ColumnString.Contains("sYubin")) Then
            S_Yubin = "<!--"
            E_Yubin = "-->"
            hidden_Yubin = "<input type=""hidden"" name=""sYubin"" value=""%YUBINVALUE%"">"
        End If
        If Not (Ver_ColumnString Or ColumnString.Contains("sAdd1")) Then
            S_address1 = "<!--"
            E_address1 = "-->"
            hidden_address1 = "<input type=""hidden"" name=""sAdd1"" value=""%ADD1VALUE%"">"
        End If
        If Not (Ver_ColumnString Or ColumnString.Contains("sAdd2")) Then
            S_address2 = "<!--"
            E_address2 = "-->"
            hidden_address2 = "<input type=""hidden"" name=""sAdd2"" value=""%ADD2VALUE%"">"
        End If
        If Not (Ver_ColumnString Or ColumnString.Contains("sAdd3")) Then
            S_address3 = "<!--"
            E_address3 = "-->"
            hidden_address3 = "<input type=""hidden"" name=""sAdd3"" value=""%ADD3VALUE%"">"
        End If
        If Not (Ver_ColumnString Or ColumnString.Contains("sTel")) Then
            S_tel = "<!--"
            E_tel = "-->"
            hidden_tel = "<input type=""hidden"" name=""sTel"" value=""%TELVALUE%"">"
        End If

        setReplace_Value("%S_haisoName%", S_haisoName)
        setReplace_Value("%E_haisoName%", E_haisoName)
        setReplace_Value("%S_sendName%", S_sendName)
        setReplace_Value("%E_sendName%", E_sendName)
        setReplace_Value("%S_Yubin%", S_Yubin)
        setReplace_Value("%E_Yubin%", E_Yubin)
        setReplace_Value("%S_address1%", S_address1)
        setReplace_Value("%E_address1%", E_address1)
        setReplace_Value("%S_address2%", S_address2)
        setReplace_Value("%E_address2%", E_address2)
        setReplace_Value("%S_address3%", S_address3)
        setReplace_Value("%E_address3%", E_address3)
        setReplace_Value("%S_tel%", S_tel)
        setReplace_Value("%E_tel%", E_tel)

        setReplace_Value("%hidden_haisoName%", hidden_haisoName)
        setReplace_Value("%hidden_sendName%", hidden_sendName)
        setReplace_Value("%hidden_Yubin%", hidden_Yubin)
        setReplace_Value("%hidden_address1%", hidden_address1)
        setReplace_Value("%hidden_address2%", hidden_address2)
        setReplace_Value("%hidden_address3%", hidden_address3)
        setReplace_Value("%hidden_tel%", hidden_tel)

    End Sub
End Class

Public Class Haiso_Delete
    Inherits Delete_PageBase

    '----------------------------------------------------------------------
    '　名　称　：　result_initProc
    '　機　能　：　結果表示画面初処理
    '　備　考　：　メニュー移動
    '----------------------------------------------------------------------
    Overrides Sub result_initProc()
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)

        ' The return page is the request's backPage when it is non-empty, otherwise
        ' Haiso_List.aspx. Haiso_Search.aspx is passed as the search page.
        set_PageDataProc("Haiso_Search.aspx",
                         IIf(Me("backPage").Equals(""), "Haiso_List.aspx", Me("backPage")),
                         "%Haiso_Master_Title%", "")
    End Sub

    '----------------------------------------------------------------------
    '　名　称　：　setTableName
    '　機　能　：　利用するテーブル名をセットする
    '　機能説明：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Overrides Sub setTableName()
        Me.tableName = "tblHaiso"
    End Sub

    '----------------------------------------------------------------------
    '　名　称　：　delete_MainProc
    '　機　能　：　データベースの削除が終わったので
    '　戻り値　：　　有効　 true
    '　　　　　：　　無効　 false
    '　機能説明：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Public Overrides Function delete_MainProc() As Boolean
        '------------------------------------------------------
        ' Insert/Update処理
        '------------------------------------------------------
        delete_MainProc = MyBase.delete_MainProc()

        ' The base class performs the delete first. JS regeneration runs only if that succeeded,
        ' using the first organisation in the comma-separated sOrgaID list.
        If delete_MainProc Then
            'OrgaCode取得
            Dim orga As String = Split(Me(tblHaiso.sOrgaID), ",")(0)

            'JS生成(更新)
            delete_MainProc = clsWebCommon.create_js_Haiso(orga, False)
            ' If regeneration fails the method returns False with this message, although the rows
            ' have already been deleted by the base call.
            If delete_MainProc = False Then
                errMSG = "%Haiso_Register_msg_jsCreateErr%"
            End If
        End If
    End Function

    '----------------------------------------------------------------------
    '　名　称　：　CheckWhereValue
    '　機　能　：　項目チェック
    '　戻り値　：　チェック結果
    '　　　　　：　　デフォルト実装は　必須・型・桁数の確認を行っている
    '　　　　　：　　（テーブル定義より）
    '　機能説明：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Overrides Function CheckWhereValue() As Boolean
        ' The result starts as False, so every GoTo to the end label reports failure. Only
        ' reaching the assignment of True after all checks passes the request.
        CheckWhereValue = False

        clsLog.Debug("START")

        Dim targetOrga As String = Me(tblHaiso.sOrgaID)
        Dim targetHaiso As String = Me(tblHaiso.sHaisoCode)

        clsLog.Debug(tblHaiso.sOrgaID & "=" & targetOrga)
        clsLog.Debug(tblHaiso.sHaisoCode & "=" & targetHaiso)

        '　入力チェック
        If Trim(targetOrga) = "" Then
            clsLog.Debug("Input Value Error " & PTM.sOrgaID)
            GoTo CheckWhereValueEnd
        ElseIf Trim(targetHaiso) = "" Then
            clsLog.Debug("Input Value Error " & PTM.lID)
            GoTo CheckWhereValueEnd
        End If

        ' sOrgaID and sHaisoCode may carry several comma-separated values for a multi-row delete.
        ' Each element must be non-blank, so "01,,03" is rejected.
        Dim orga() As String = Split(targetOrga, ",")
        Dim Haiso() As String = Split(targetHaiso, ",")

        Dim i As Long = 0
        'データ数チェック
        For i = 0 To orga.Length - 1
            If Trim(orga(i)) = "" Then
                clsLog.Debug("Input Value Error " & orga(i))
                GoTo CheckWhereValueEnd
            End If
        Next
        For i = 0 To Haiso.Length - 1
            If Trim(Haiso(i)) = "" Then
                clsLog.Debug("Input Value Error " & Haiso(i))
                GoTo CheckWhereValueEnd
            End If
        Next

        '最終ページとレコード数の整合テスト(OrgaCode,Max)(OrgaCode,HaisoCode)
        Dim Max As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        Dim DataLength As Integer = orga.Length
        ' DataLength is the longer of the two lists. For example, orga "X,X,X" with Haiso "01,02"
        ' gives 3.
        If Haiso.Length > DataLength Then DataLength = Haiso.Length

        Dim db As New clsDataTable(tblHaiso.tableName, DBConnection)
        Dim str As String = dbPK2whereA(db)
        ' The count of rows matching the posted keys, as built by dbPK2whereA, is compared with
        ' the request size and the page maximum by Delete_NumCheck.
        Dim recCOunt As Integer = db.DBSelectCount(str, True)

        db = Nothing
        '　ページ　レコードの関連チェック()
        If clsCommon.Delete_NumCheck(Max, DataLength, recCOunt, True) = False Then
            GoTo CheckWhereValueEnd
        End If

        CheckWhereValue = True

        clsLog.Debug("E N D")

CheckWhereValueEnd:
        Return CheckWhereValue
    End Function
End Class

Public Class Haiso_Export
    Inherits Export_PageBase

    '----------------------------------------------------------------------
    '　名　称　：　result_initProc
    '　機　能　：　結果表示初処理
    '　引　数　：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Overrides Sub result_initProc()
        ' sEtc1, sEtc2 and lPrice are left out of every export, whatever the EDI setting.
        Dim removeList As String() = New String() {tblHaiso.sEtc1, tblHaiso.sEtc2, tblHaiso.lPrice}
        ' ------------------ サイド制御
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)

        '　export項目で、外すもの
        ExclusionList = New List(Of String)(removeList)

        ' The export page offers Haiso_Search.aspx as its search page and passes an empty return
        ' page.
        MyBase.set_PageDataProc("Haiso_Search.aspx", "", "%Haiso_Master_Title%", "")

        setTitle("%Haiso_Export_Title%")
    End Sub

    '----------------------------------------------------------------------
    '　名　称　：　setTableName
    '　機　能　：　利用するテーブル名をセットする
    '　機能説明：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Overrides Sub setTableName()
        tableName = tableNameList.tblHaiso
    End Sub

End Class

Public Class Haiso_Import
    Inherits Import_PageBase

    '----------------------------------------------------------------------
    '　名　称　：　ファイルチェック処理
    '　機　能　：　アップロードされたファイルのチェック
    '　戻り値　：　チェック結果
    '----------------------------------------------------------------------
    Protected Overrides Function checkFile() As Boolean
        ' The result starts as False, so both the early Exit Function on a mismatching row and any
        ' path that does not reach the end return False.
        checkFile = False

        ' ファイルの取得
        Dim file As System.Web.HttpPostedFile = Request.Files("userfile")

        ' ファイルのアップロード先の物理パス
        Dim WorkPath As String = System.Web.HttpContext.Current.Server.MapPath("../") & "work\"
        ' A GUID in the file name keeps concurrent uploads in the shared work folder from
        ' overwriting each other.
        Dim filename As String = "HaisoImport_" & System.Guid.NewGuid.ToString + ".csv"
        ' アップロードしたファイルをsaveAsで指定されたパスに保存する
        ' アップロードされたファイルが一時ファイルに保存される
        file.SaveAs(WorkPath & filename)

        'ファイルチェック
        Dim fName As String = WorkPath & filename

        Dim str As String
        str = clsCommon.OpenFile_getString(fName, IO.FileShare.ReadWrite, Nothing, True)

        '　データ項目を変換する
        Dim csvFile As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(filename, WorkPath, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), "")

        Dim cnt As Integer = 0

        For Each row As Dictionary(Of String, String) In csvFile
            cnt += 1
            ' This placeholder stands in when a row has no sOrgaID column, so such rows normally
            ' fail the comparison below.
            Dim orga As String = "<ダミー>"
            If row.Keys.Contains(tblHaiso.sOrgaID) Then
                orga = row(tblHaiso.sOrgaID)
            End If
            ' Every row must belong to the organisation on the request, compared
            ' case-insensitively through ToUpper. The first mismatch stops the check and reports
            ' cnt, the 1-based position of the row in csvFile. A file with no rows passes.
            If Not orga.ToUpper.Equals(Me(tblHaiso.sOrgaID).ToUpper) Then
                setMSG(getMessage("Haiso_Import_Msg_Error001", New String() {CStr(cnt)}))
                Exit Function
            End If
        Next

        checkFile = True

    End Function

    Overrides Sub result_initProc()

        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)

        ' The search page URL carries the organisation as an UrlEncoded query value.
        set_PageDataProc("Haiso_Search.aspx" & "?sOrgaID=" & HttpUtility.UrlEncode(Me(tblHaiso.sOrgaID)), "", "%Haiso_Master_Title%", "")

        '　画面のタイトル設定
        setTitle("%Haiso_Import_Title%")

    End Sub
    ''----------------------------------------------------------------------
    ''　名　称：　setTableName
    ''　機　能：　利用するテーブル名をセットする
    ''　機能説明：　
    ''　備　考：　
    ''----------------------------------------------------------------------
    Overrides Sub setTableName()
        tableName = tableNameList.tblHaiso
    End Sub

    '----------------------------------------------------------------------
    '　名　称　：　mainProc
    '　機　能　：　継承クラスの DB処理を実行する
    '　機　能　：　insert/update/delete/convertCsv
    '　戻り値　：　なし
    '　機能説明：　
    '　備　考　：　
    '----------------------------------------------------------------------
    Overrides Sub mainProc()
        ' The base import runs first. The JS is regenerated afterwards only when the request names
        ' an organisation, and the result of create_js_Haiso is not checked here.
        MyBase.mainProc()

        If Not Me(tblHaiso.sOrgaID) = "" Then
            clsWebCommon.create_js_Haiso(Me(tblHaiso.sOrgaID), True)
        End If
    End Sub
End Class
