Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Web
Imports System.Data

Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsDBCommon
Imports Ionic.Zip
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net

''' <summary>
''' Renders the edit form for one QuotationTable row by filling the %...% placeholders of
''' Quotation_Edit.html through setReplace_Value: record fields, a parent-selection tree per side,
''' pattern lists and logo fields. The row lives in EditString and comes either from posted values
''' (sessionFlg) or, in mode "U", from the database.
''' </summary>
Public Class Quotation_Edit : Inherits Edit_PageBase

    ''' <summary>
    ''' Besides being written back into the form, paramIsFirstTime picks the back link in
    ''' BACKURL_set: "1" points to Quotation_Search.aspx and any other value to Quotation_List.aspx.
    ''' </summary>
    Dim paramIsFirstTime As String = String.Empty        'パラメータに設定されているIsFirstTime
    ''' <summary>
    ''' The four key* values are not used for any lookup here; MakeHTML writes them back
    ''' HTML-encoded into the %KEY...% placeholders.
    ''' </summary>
    Dim paramKeySide As String = String.Empty            'パラメータに設定されているkeySide
    Dim paramKeyType As String = String.Empty            'パラメータに設定されているkeyType
    Dim paramKeyText As String = String.Empty            'パラメータに設定されているkeyText
    Dim paramKeyDisplay As String = String.Empty         'パラメータに設定されているkeyDisplay
    ''' <summary>
    ''' Record ID from the request; in mode "U" it selects the row to load, together with the login
    ''' organization ID.
    ''' </summary>
    Dim paramID As String = String.Empty                 'パラメータに設定されているID
    Dim paramSide As String = String.Empty               'パラメータに設定されているSide
    Dim paramType As String = String.Empty               'パラメータに設定されているType

    ''' <summary>
    ''' Set to "I" when the request has no Edit_Mode. Only "U" makes MakeHTML read a row from the
    ''' database, and MakeParentTree, setPatternList and setLogoFile index Rows(0) of EditString
    ''' only under "U".
    ''' </summary>
    Dim editMode As String = String.Empty                'モード

    ''' <summary>
    ''' Created in MakeHTML and holding at most one row: the record being edited, or none for a new
    ''' one. MakeParentTree reads this field directly, so it must run after MakeHTML has filled it;
    ''' setPatternList and setLogoFile receive it as an argument instead.
    ''' </summary>
    Dim EditString As clsDataTable                       '編集用構造体

    Protected BACK_URL As String = String.Empty

    '------------------------------------------------------
    '　処理概要　：　メインプロセス
    '　機能詳細　：　
    '　パラメータ：
    '　戻り値　　：　
    '------------------------------------------------------
    Public Overrides Sub mainProc()

        ' Entry point called through Edit_PageBase. The call order matters: GetInputValues sets
        ' editMode and paramID, which MakeHTML reads, and MakeHTML builds EditString before its
        ' helpers use it.
        clsLog.Debug("mainProc start", Nothing)

        '読み込むテンプレートを指定(パスは自動的補完)
        HTMLFileName = "Quotation_Edit.html"

        '開いているページがモバイル向けのものだったらスマホ向けのエラーを表示して終了
        If isMobile() Then
            ' A mobile request gets the mobile error page, and neither the permission check nor
            ' the form rendering runs.
            mobileError() : Exit Sub
        End If

        ' Becomes True for any login whose competence value is denied below.
        Dim bNotStandard As Boolean = False

        ' Integer.Parse throws on a missing or non-numeric competence value; the Catch below then
        ' counts the user as denied instead of letting the error escape.
        Try
            '権限チェック
            Select Case (Integer.Parse(dc_loginADM(ADM.iCompetence)))

                ' Values 0, 1 and 4 are always denied. Value 3 and any number not listed have no
                ' Case here, so they leave bNotStandard False and pass.
                Case 0
                    '初期値（エラー）

                    bNotStandard = True

                Case 1
                    '上長管理者

                    bNotStandard = True

                ' These two roles pass only if the organization's quotation flag is exactly "1";
                ' for example, competence 5 with flag "0" is denied.
                Case 2, 5
                    '受注・納品管理者
                    If Not dc_loginOGM(OGM.iQuotationFlg).Equals("1") Then
                        bNotStandard = True
                    End If

                Case 4
                    'その他の部員

                    bNotStandard = True

            End Select

        Catch ex As Exception
            ' Any failure while reading or parsing the login values, not only a bad number, ends
            ' up as denied.
            bNotStandard = True
        End Try

        '権限がない場合
        If bNotStandard Then

            ' 警告表示画面へ
            notCompetenceError()

        End If

        ' パラメータの取得
        Call GetInputValues()

        ' HTML作成
        Call MakeHTML()

        'BACKURL設定
        Call BACKURL_set()

        ' Reached after the form placeholders and the back link have all been set.
        clsLog.Debug("mainProc end", Nothing)

    End Sub

    '------------------------------------------------------
    '　処理概要　：　パラメータ取得
    '　機能詳細　：　
    '　パラメータ：
    '　戻り値　　：　
    '------------------------------------------------------
    Private Sub GetInputValues()

        ' Copies the request values into fields, so MakeHTML and BACKURL_set can use them without
        ' reading the request again.
        clsLog.Debug("GetInputValues start", Nothing)

        paramIsFirstTime = Me("IsFirstTime")
        paramKeySide = Me("keySide")
        paramKeyType = Me("keyType")
        paramKeyText = Me("keyText")
        paramKeyDisplay = Me("keyDisplay")

        clsLog.Debug("IsFirstTime = " & paramIsFirstTime, Nothing)
        clsLog.Debug("keySide = " & paramKeySide, Nothing)
        clsLog.Debug("keyType = " & paramKeyType, Nothing)
        clsLog.Debug("keyText = " & paramKeyText, Nothing)
        clsLog.Debug("keyDisplay = " & paramKeyDisplay, Nothing)

        paramID = Me(QuotationTable.lID)

        clsLog.Debug("lID = " & paramID, Nothing)

        '処理モード取得(ない場合は新規作成)
        editMode = IIf(Me("Edit_Mode").Equals(""), "I", Me("Edit_Mode"))
        ' The raw Edit_Mode is logged, so a request without it logs an empty value even though
        ' editMode is already "I".
        clsLog.Debug("Edit_Mode = " & Me("Edit_Mode"), Nothing)

        clsLog.Debug("GetInputValues end", Nothing)

    End Sub

    '------------------------------------------------------
    '　処理概要　：　HTML作成
    '　機能詳細　：　
    '　パラメータ：
    '　戻り値　　：　
    '------------------------------------------------------
    Private Sub MakeHTML()

        ' Fills EditString from the posted values or from the database, then sets every
        ' placeholder. The screen of IsFirstTime runs before any of that. The helpers called near
        ' the end (setPatternList, setLogoFile and MakeParentTree) need EditString to hold Rows(0)
        ' whenever editMode is "U".
        clsLog.Debug("MakeHTML start", Nothing)

        ' Receives the condition built by createWhere in mode "U".
        Dim strWhere As String = String.Empty

        Dim strReturn As String = String.Empty
        Dim strBranchTbl As String = String.Empty
        ' Holds the HTML-encoded sText of the row; stays empty for a new record.
        Dim strBranchText As String = String.Empty
        Dim strBranchTr As String = String.Empty
        Dim strBranchTag As String = String.Empty

        Dim strID As String = String.Empty
        ' The row's sType, fed to Make_DDL; it stays "0" when no row was loaded.
        Dim strPTM As String = "0"
        ' Holds the HTML-encoded sDisplay of the row.
        Dim strPTMDisabled As String = String.Empty
        ' The row's lSort; 0 for a new record.
        Dim iSortCsv As Integer = 0

        ' The row's iSide: 0 checks the front radio and shows the front parent tree, and 1 does
        ' the same for the back.
        Dim addFlg As Integer = 0

        Dim strDBCombo As String = String.Empty

        'POST値にSQLの演算子が含まれ、かつ空白・シングルクォーテーションが
        '含まれていたら不正アクセスのため遷移をさせない
        If browserData.ContainsKey("IsFirstTime") Then
            ' Keywords to look for in IsFirstTime. The test is a case-insensitive substring match,
            ' so "in" is found inside any word that contains those letters.
            Dim SQLIString As New List(Of String)()
            SQLIString.Add("all")
            SQLIString.Add("and")
            SQLIString.Add("any")
            SQLIString.Add("between")
            SQLIString.Add("exists")
            SQLIString.Add("in")
            SQLIString.Add("like")
            SQLIString.Add("not")
            SQLIString.Add("or")
            SQLIString.Add("some")
            SQLIString.Add("waitfor")

            For i As Integer = 0 To SQLIString.Count - 1
                ' Example: "1 or 1=1" contains "or" and a space, so the request is redirected. "1"
                ' matches no keyword, and "standing" contains "in" but no space or quote, so both
                ' pass.
                If Me("IsFirstTime").ToLower().Contains(SQLIString(i)) Then
                    '入力値に不正な文字(空白・全角スペース・シングルクォーテーション)が含まれる場合
                    If Me("IsFirstTime").Contains(" ") Or Me("IsFirstTime").Contains("　") Or Me("IsFirstTime").Contains("'") Then
                        clsLog.Debug("SQLインジェクションの可能性があるため処理をしない [" & Me("IsFirstTime") & "]", Nothing)
                        ' Response.Redirect with a single argument ends the response, so nothing
                        ' after this runs for the request.
                        Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err011%", "", Nothing, Nothing, "", ""))
                    End If
                End If
            Next
        End If

        ' Bound to QuotationTable but empty until a row is added from the request or read by
        ' DBSelect; with neither, Rows.Count stays 0 and the form shows the defaults set above.
        EditString = New clsDataTable(QuotationTable.tableName, DBConnection)

        '遷移元がセッション
        If sessionFlg Then
            '編集用データテーブルに１レコード追加
            Dim newRow As DataRow = EditString.TableValue.NewRow()
            ' Builds the row column by column from the request values of the same names, so a
            ' redisplayed form keeps what the user entered.
            For Each item As String In EditString.GetColumns
                '親項目は刷面ごとの lParentID0 / lParentID1 で届く。空の数値の列(新規の lID など)は 0 にする
                If item.Equals(QuotationTable.lParentID) Then
                    ' The parent comes from the radio group of the chosen side. With iSide "1",
                    ' the value of lParentID1 is read, which is the group name MakeParentTree
                    ' emits for the back tree. Val turns an empty value into 0.
                    newRow(item) = Val(Me(item & Me(QuotationTable.iSide)))
                ElseIf EditString.TableValue.Columns(item).DataType Is GetType(String) Then
                    ' String columns are copied unchanged.
                    newRow(item) = Me(item)
                Else
                    ' Val keeps only a leading number, so "12abc" gives 12 and an empty value
                    ' gives 0.
                    newRow(item) = Val(Me(item))
                End If
            Next
            ' Adding the row makes Rows(0) valid for the reads below and for the helpers.
            EditString.TableValue.Rows.Add(newRow)

            ' The ID is taken from the request as it is, not from the built row. An empty ID
            ' therefore stays "" rather than 0, and MakeParentTree then excludes no row.
            strID = Me(QuotationTable.lID)
            strPTM = EditString.TableValue.Rows(0)(QuotationTable.sType)
            strPTMDisabled = WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sDisplay))
            strBranchText = WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sText))
            addFlg = EditString.TableValue.Rows(0)(QuotationTable.iSide)
            iSortCsv = EditString.TableValue.Rows(0)(QuotationTable.lSort)

        Else
            ' Only "U" reads from the database; "I" or any other mode leaves EditString empty and
            ' keeps the defaults above.
            Select Case editMode
                Case "U" '編集モード
                    clsLog.Debug("QuotationTableテーブル読み込み start", Nothing)

                    'ID条件設定
                    Dim multiWhere As New Dictionary(Of String, String)
                    ' The login's organization ID is part of the condition, so the ID of another
                    ' organization's row finds nothing and takes the error path below.
                    multiWhere.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    multiWhere.Add(QuotationTable.lID, paramID)

                    strWhere = EditString.createWhere(multiWhere, False, True, True, False)

                    'DB読み込みExec 
                    EditString.DBSelect(strWhere, "", "", Nothing, 0, True)

                    '対象データがない場合エラーページに遷移
                    If EditString.TableValue.Rows.Count = 0 Then
                        clsLog.Debug("QuotationTableテーブル読み込み(対象データなし) end", Nothing)
                        ' Sends the user to an error page that offers Quotation_Search.aspx as the
                        ' way back.
                        Response.Redirect(clsWebCommon.SendErrPage("%Quotation_Msg_Err003%", "Quotation_Search.aspx", Nothing, Nothing, "", ""))
                        Return
                    End If

                    clsLog.Debug("QuotationTableテーブル読み込み end", Nothing)

                    ' From here on the values come from the stored row, so strID is the database
                    ' ID rather than the request value.
                    strID = EditString.TableValue.Rows(0)(QuotationTable.lID)
                    strPTM = EditString.TableValue.Rows(0)(QuotationTable.sType)
                    strPTMDisabled = WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sDisplay))
                    strBranchText = WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sText))
                    addFlg = EditString.TableValue.Rows(0)(QuotationTable.iSide)
                    iSortCsv = EditString.TableValue.Rows(0)(QuotationTable.lSort)

            End Select
        End If

        '表裏の値を元に表面用／裏面用ラジオボタンの設定
        setReplace_Value("%sidevalue_0%", IIf(addFlg = 0, "CHECKED", ""))
        ' An iSide other than 0 or 1 checks neither radio.
        setReplace_Value("%sidevalue_1%", IIf(addFlg = 1, "CHECKED", ""))

        '並び順を設定
        setReplace_Value("%SORTVALUE%", iSortCsv)

        ' Both values were HTML-encoded when they were read, so they go in as they are.
        setReplace_Value("%DISPLAYVALUE%", strPTMDisabled)
        setReplace_Value("%TEXTVALUE%", strBranchText)

        ' These markers wrap the template's extra text block in an HTML comment, which hides it;
        ' emptying them shows the block.
        Dim DoubleLineS As String = "<!--"
        Dim DoubleLineE As String = "-->"

        ' Stays empty unless the block is shown for an existing record.
        Dim strBranchTextA As String = ""

        ' ダブルライン設定がONの場合
        If clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
            ' すでに営業外フラグが立っている場合は入り口左上の情報を表示
            Select Case _dc_loginOGM(OGM.iGaikinFlg)
                ' The block is shown only when the DoubleLine setting is "ON" and the
                ' organization's iGaikinFlg is "1" or "2"; any other flag keeps it commented out.
                Case "1", "2"

                    DoubleLineS = ""
                    DoubleLineE = ""

                    ' 修正のときEditStringにデータあればロード
                    If editMode = "U" Then
                        ' In any other mode the field shows empty, even though the block is
                        ' visible.
                        strBranchTextA = WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sTextA))
                    End If
            End Select
        End If

        setReplace_Value("%TEXTAVALUE%", strBranchTextA)
        setReplace_Value("%DoubleLine_S%", DoubleLineS)
        setReplace_Value("%DoubleLine_E%", DoubleLineE)

        'PatternList設定
        setPatternList(EditString)

        'LogoFile設定
        setLogoFile(EditString)

        ' 組織CD
        setReplace_Value("%ORGAID%", _dc_loginOGM(OGM.sOrgaID))

        'ID設定
        setReplace_Value("%IDVALUE%", WebUtility.HtmlEncode(strID))

        'DBコンボボックス
        strDBCombo = clsCommon.Make_DDL(strPTM, True, False)
        ' strPTM is the row's sType, or "0" for a new record.
        setReplace_Value("%DBNAME%", strDBCombo)


        'Set Parameters
        setReplace_Value("%KEYISFIRSTTIME%", WebUtility.HtmlEncode(paramIsFirstTime))
        ' HTML-encoded so that characters such as quotes reach the page as text rather than as
        ' markup.
        setReplace_Value("%KEYSIDEVALUE%", WebUtility.HtmlEncode(paramKeySide))
        setReplace_Value("%KEYTYPEVALUE%", WebUtility.HtmlEncode(paramKeyType))
        setReplace_Value("%KEYTEXTVALUE%", WebUtility.HtmlEncode(paramKeyText))
        setReplace_Value("%KEYDISPLAYVALUE%", WebUtility.HtmlEncode(paramKeyDisplay))


        'モード
        setReplace_Value("%MODE%", WebUtility.HtmlEncode(editMode))

        '親ツリー
        setReplace_Value("%PARENT_OMOTE%", MakeParentTree(0, strID))
        ' The current record's ID is passed so that neither the record nor its descendants get a
        ' radio button.
        setReplace_Value("%PARENT_URA%", MakeParentTree(1, strID))
        ' Both trees are always built; these styles show only the one that matches addFlg. For
        ' example, addFlg 1 gives the front tree display:none and the back tree display:block.
        Dim stfStyle0 As String = IIf(addFlg = 0, "display:block", "display:none")
        Dim stfStyle1 As String = IIf(addFlg = 1, "display:block", "display:none")
        setReplace_Value("%PARENTSTYLEOMOTE%", stfStyle0)
        setReplace_Value("%PARENTSTYLEURA%", stfStyle1)

        clsLog.Debug("MakeHTML end", Nothing)

    End Sub

    ' ----------------------------------------
    ' 見出しツリー作成
    ' ----------------------------------------
    Public Function MakeParentTree(iSide As Integer, ByVal sOwnID As String) As String
        ' Renders the rows of one side (iSide 0 or 1) of the login organization as a nested table
        ' of radio buttons named lParentID plus the side, so the chosen parent posts back as
        ' lParentID0 or lParentID1. Top-level rows (lParentID = 0) are written here, and their
        ' descendants are written by makeChildTree. The row whose ID equals sOwnID gets no radio,
        ' and neither do its descendants, so the tree never offers the record itself or one of its
        ' descendants as a parent.
        clsLog.Debug("MakeParentTree start iSide=" & iSide & " sOwnID=" & sOwnID, Nothing)

        Dim sReturn As String

        Dim strPTM As String
        Dim strPTMDisabled As String = ""
        Dim intEditParentID As Integer
        Dim strWhere As String = ""
        Dim bFast As Boolean

        ' 0 means no parent. It stays 0 outside mode "U", so the "not selected" radio starts
        ' checked.
        intEditParentID = 0

        Dim ListQuotation As New clsDataTable(QuotationTable.tableName, DBConnection)

        If editMode = "U" Then
            ' Reading Rows(0) needs the row that MakeHTML loaded or built.
            intEditParentID = EditString.TableValue.Rows(0)(QuotationTable.lParentID)
        End If

        'データ取得
        clsLog.Debug("QuotationTableテーブル読み込み start", Nothing)

        Dim multiWhere As New Dictionary(Of String, String)
        multiWhere.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        ' Each call runs its own query for its side; MakeHTML calls this once per side.
        multiWhere.Add(QuotationTable.iSide, iSide)
        strWhere = ListQuotation.createWhere(multiWhere, False, True, True, False)

        'DB読み込みExec 
        ListQuotation.DBSelect(strWhere, "", "", Nothing, 0, True)

        Dim strBuf As StringBuilder = New StringBuilder
        Dim tCount As Integer

        ' tCount is the indent depth passed to gTab. It rises for each opening tag and falls for
        ' each closing one, and makeChildTree takes it ByRef to keep the count in step.
        strBuf.AppendLine(clsCommon.gTab(1) & "<div class=""table-responesive"">")
        strBuf.AppendLine(clsCommon.gTab(1) & "<table class=""tblData tblNest"">")
        tCount = 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "<tbody>")
        tCount += 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "<tr class=""visibleItem"" id = ""0"" data-nest=""0"" name=""parentTr"">")
        tCount += 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "<td>")
        tCount += 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "<span class=""accordion icon-triangle-right""></span>")
        ' The "not selected" choice posts 0, the same value a top-level record stores as
        ' lParentID.
        strBuf.AppendLine(clsCommon.gTab(tCount) & "<input type=""radio"" name=""lParentID" & iSide & """ value=""0"" " & IIf(intEditParentID = 0, "CHECKED", "") & ">%Quotation_List_str_NotSelect%<br>")
        tCount -= 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "</td>")
        tCount -= 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "</tr>")

        ' Top-level rows only; deeper rows are reached through makeChildTree.
        For Each selectRow As DataRow In ListQuotation.TableValue.Select("lParentID = 0")

            ' The label is the getGenkoMasterDBItem result for sType, a colon, and the encoded
            ' sDisplay.
            strPTM = clsCommon.getGenkoMasterDBItem(selectRow("sType")) & ":" & WebUtility.HtmlEncode(selectRow("sDisplay"))

            ' Top-level rows are visible and carry data-nest 0; their children start hidden.
            strBuf.AppendLine(clsCommon.gTab(tCount) & "<tr class=""visibleItem"" id = """ & selectRow(QuotationTable.lID) & """ data-nest=""0"" name=""parentTr"">")
            tCount += 1
            strBuf.AppendLine(clsCommon.gTab(tCount) & "<td>")
            tCount += 1
            strBuf.AppendLine(clsCommon.gTab(tCount) & "<span class=""accordion icon-triangle-right""></span>")

            ' bFast tells makeChildTree whether this branch may offer radios.
            bFast = True

            ' Checks the row that is currently the record's parent.
            strPTMDisabled = IIf(selectRow(QuotationTable.lID) = intEditParentID, "CHECKED", "")

            ' IDが自分自身の場合処理対象外
            If sOwnID <> "" And Val(sOwnID) = selectRow(QuotationTable.lID) Then
                ' This is the record itself: it gets no radio, and bFast becomes False, so none of
                ' its descendants get one either. For a new record sOwnID is empty and no row is
                ' skipped.
                bFast = False
            Else
                strBuf.Append(clsCommon.gTab(tCount) & "<input class=""noaction"" type=""radio"" name=""lParentID" & iSide.ToString & """ value=""" & selectRow(QuotationTable.lID) & """ " & strPTMDisabled & ">")
                bFast = True
            End If

            ' The label follows the radio on the same line, or stands alone when the radio was
            ' left out.
            strBuf.AppendLine(strPTM & "<br>")
            tCount -= 1
            strBuf.AppendLine(clsCommon.gTab(tCount) & "</td>")
            tCount -= 1
            strBuf.AppendLine(clsCommon.gTab(tCount) & "</tr>")

            ' Recurses only when the row has children; the path list starts with this row's ID.
            If ListQuotation.TableValue.Select("lParentID = " & selectRow(QuotationTable.lID)).Count > 0 Then
                Dim listParent As New List(Of Integer)
                listParent.Add(selectRow(QuotationTable.lID))

                ' tCount is passed ByRef, so after the call it is back at this level's depth.
                strBuf.AppendLine(makeChildTree(ListQuotation, intEditParentID, listParent, 1, tCount, sOwnID, bFast, iSide))

            End If

        Next
        ' Undoes the increment made after the opening tbody tag.
        tCount -= 1
        strBuf.AppendLine(clsCommon.gTab(tCount) & "</tbody>")
        strBuf.AppendLine(clsCommon.gTab(1) & "</table>")
        strBuf.AppendLine(clsCommon.gTab(1) & "</div>")
        sReturn = strBuf.ToString

        clsLog.Debug("MakeParentTree end", Nothing)

        Return sReturn

    End Function

    ' ----------------------------------------
    ' 子供ツリーの作成
    ' ----------------------------------------
    Public Function makeChildTree(ListString As clsDataTable, EditParentID As Integer, listParentID As List(Of Integer),
                                  ByVal nestNo As Integer, ByRef tCount As Integer, ByVal sOwnID As String, bParentList As Boolean, iSide As Integer) As String

        ' Writes the children of the last ID in listParentID, each followed by its own subtree.
        ' listParentID is the path from the top-level row down; each row's tr gets a childItem<id>
        ' class for every ID on that path, plus data-nest set to nestNo. Example: row 7 under row
        ' 3 under top-level row 1 is reached with listParentID {1, 3} and nestNo 2, so its classes
        ' include "childItem1 childItem3" and its data-nest is "2". When bParentList is False, no
        ' radio is written for the row or its subtree.
        Dim sb As StringBuilder = New StringBuilder

        Dim listLevelItem As DataRow = Nothing

        '親IDをもつ要素を検索
        Dim foundRows As DataRow() = ListString.TableValue.Select(QuotationTable.lParentID & " = " & listParentID(listParentID.Count - 1))

        For Each listLevelItem In foundRows

            'まずは自分のアイテムを出力

            '表示名作成
            Dim dispText As String = clsCommon.getGenkoMasterDBItem(listLevelItem(QuotationTable.sType)) & ":" & WebUtility.HtmlEncode(listLevelItem(QuotationTable.sDisplay))

            '親Tr要素
            Dim parentList As String = ""
            For Each parentId As Integer In listParentID
                ' Each ancestor adds one class, so every descendant of a row carries that row's
                ' childItem class.
                parentList = parentList & "childItem" & parentId.ToString & " "

            Next

            ' Child rows start with display:none.
            sb.AppendLine(clsCommon.gTab(tCount) & "<tr class=""visibleItem " & parentList & " """ & " id = """ & listLevelItem(QuotationTable.lID) & """ style=""display:none;"" data-nest=""" & nestNo.ToString & """ name=""parentTr"">")
            tCount += 1

            sb.AppendLine(clsCommon.gTab(tCount) & "<td>")
            tCount += 1

            '子要素があればアコーディオン
            If isChildItem(ListString, listLevelItem(QuotationTable.lID)) Then
                ' The accordion icon appears only when the row has children, whereas top-level
                ' rows in MakeParentTree always get one.
                sb.AppendLine(clsCommon.gTab(tCount) & "<span class=""accordion icon-triangle-right""></span>")
            End If

            '選択チェック有無
            Dim checkedRadio As String = IIf(listLevelItem(QuotationTable.lID) = EditParentID, "CHECKED", "")

            '自分自身の場合、以下の子要素は選択不可にする
            If sOwnID <> "" And Val(sOwnID) = listLevelItem(QuotationTable.lID) Then
                ' This is the record itself: it gets no radio, and False is passed down so its
                ' subtree gets none.
                bParentList = False
            Else
                '選択可能な要素か
                If bParentList Then
                    ' A radio is written only while the branch is still selectable.
                    sb.Append(clsCommon.gTab(tCount) & "<input class=""noaction"" type=""radio"" name=""lParentID" & iSide.ToString & """ value=""" & listLevelItem(QuotationTable.lID) & """ " & checkedRadio & ">")
                End If
                'チェックされている要素の子要素は選択不可にする
                bParentList = checkedRadio.Equals("") And bParentList
            End If

            sb.AppendLine(dispText & "<br>")
            tCount -= 1
            sb.AppendLine(clsCommon.gTab(tCount) & "</td>")
            tCount -= 1
            sb.AppendLine(clsCommon.gTab(tCount) & "</tr>")

            '子要素にアイテムがあれば再帰的処理で子供を処理する

            If ListString.TableValue.Select("lParentID = " & listLevelItem(QuotationTable.lID)).Count > 0 Then
                ' A new list is built so that the caller's path, which all siblings in this loop
                ' share, is not extended by this child.
                Dim listParent As New List(Of Integer)
                listParent.AddRange(listParentID.ToArray())
                listParent.Add(listLevelItem(QuotationTable.lID))
                ' Goes one level deeper, with the path now ending at this row.
                sb.AppendLine(makeChildTree(ListString, EditParentID, listParent, nestNo + 1, tCount, sOwnID, bParentList, iSide))
            End If

        Next

        Return sb.ToString

    End Function

    ' ----------------------------------------
    ' 指定のIDを親にもつレコードがあるか調べる
    ' ----------------------------------------
    Private Function isChildItem(dbList As clsDataTable, lParentID As Integer) As Boolean
        ' Returns True when at least one row of dbList has lParentID equal to the given ID.
        Dim result As Boolean = False

        ' Filters the table already in memory; no new query is run.
        Dim childRows As DataRow() = dbList.TableValue.Select("lParentID =" & lParentID)

        If childRows.Count > 0 Then
            result = True
        End If

        Return result

    End Function

    '------------------------------------------------------
    '　処理概要　：　BACKURL設定
    '　機能詳細　：　
    '　パラメータ：
    '　戻り値　　：　
    '------------------------------------------------------
    Private Sub BACKURL_set()
        clsLog.Debug("BACKURL_set start", Nothing)

        ' Example: IsFirstTime "1" leads back to the search page, while "" or "0" leads to the
        ' list page.
        If paramIsFirstTime = "1" Then
            setReplace_Value("%BACK_URL%", "Quotation_Search.aspx")
        Else

            setReplace_Value("%BACK_URL%", "Quotation_List.aspx")

        End If

        clsLog.Debug("BACKURL_set end", Nothing)

    End Sub

    ''' <summary>
    ''' When the LogoAdd setting is "ON", builds the pattern option lists for iSide 0 and iSide 1
    ''' from the login organization's PTM rows, plus the scripts and hidden fields the form uses to
    ''' post the chosen patterns. Otherwise every placeholder gets an empty string, and the block
    ''' stays inside the "&lt;!--" and "--&gt;" markers. A record's selected patterns are kept in
    ''' sPatternID as IDs joined by "|", the same format the generated script writes into the hidden
    ''' fields.
    ''' </summary>
    Private Sub setPatternList(ByVal EditString As clsDataTable)
        Dim sPTMS As String = "<!--"
        Dim sPTME As String = "-->"

        Dim sOptionOmote As String = ""
        Dim sOptionUra As String = ""
        Dim iCheckOmote As String = ""
        Dim iCheckUra As String = ""

        Dim iDisplayOmote As String = ""
        Dim iDisplayUra As String = ""
        Dim iChangeScript As String = ""
        Dim sPTMTableScript As String = ""
        Dim sHiddenSelectPTM As String = ""
        Dim sPTMAllProcUra As String = ""
        Dim sPTMSelectProc As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then

            sPTMS = ""
            sPTME = ""

            ' "0" for a new record, so a new record starts on the front side.
            Dim editSide As String = "0"

            ' In other modes the row may be absent, so iSide is read only for "U".
            If editMode = "U" Then
                '表裏設定有／無の設定値取得
                editSide = EditString.TableValue.Rows(0)(QuotationTable.iSide).ToString()
            End If

            clsLog.Debug("setPatternList start", Nothing)
            clsLog.Debug("引数 = " & editSide, Nothing)

            Dim strWHERE As String        'SQLのWHERE句
            Dim rowCount As Long          'DBレコード数
            Dim dbID As String            'DB-ID
            Dim dbText As String          'DB-Text

            Dim objMultiWhere As New Dictionary(Of String, String)      'SQLのWHERE句を多重条件で生成するためのフィールド名定義

            '取得用定義体
            Dim ListPTM As New clsDataTable(PTM.tableName, DBConnection)

            '選択されているパターン
            Dim PTMList0 As String()

            ' Only mode "U" has a stored selection to mark.
            If editMode = "U" Then
                '区分機能スイッチON時
                '選択しなおされた PATTERN_ID
                PTMList0 = Split(EditString.TableValue.Rows(0)(QuotationTable.sPatternID).ToString(), "|")
                ' Splitting an empty sPatternID yields one empty element, so the length is 1 and
                ' PTMList0(0) is "".
                Dim PatternID_Lengh0 As Integer = PTMList0.Length

                '表面のパターンデータ表示
                If editSide <> "0" Then

                    ' For a back-side record, the front list is filled as for a new record: no
                    ' SELECTED marks, hidden, and %Omote_Checked% set to "checked".
                    iCheckOmote = "checked"

                    'DB読み込みExec 表面
                    objMultiWhere.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    objMultiWhere.Add(PTM.iSide, "0")
                    ' Same organization filter as the tree, with iSide "0".
                    strWHERE = ListPTM.createWhere(objMultiWhere, False, True, True, False)

                    'DB読み込みExec 表面
                    ListPTM.DBSelect(strWHERE, "", "", Nothing, 0, True)

                    rowCount = ListPTM.TableValue.Rows.Count

                    iDisplayOmote = "style=""display: none;"""


                    'PATTERNの選択肢更新 表面
                    Dim I As Long
                    For I = 0 To rowCount - 1
                        dbID = ListPTM.TableValue.Rows(I)(PTM.lID).ToString
                        dbText = ListPTM.TableValue.Rows(I)(PTM.T)
                        ' The option text is HTML-encoded, and the value is the lID as text.
                        sOptionOmote = sOptionOmote & clsCommon.gTab(1) & "<OPTION value=""" & dbID & """>" & WebUtility.HtmlEncode(dbText) & "</OPTION>" & vbNewLine

                    Next

                    'DB読み込みExec 裏面
                    objMultiWhere.Clear()
                    ' The dictionary was cleared first because Dictionary.Add throws on a key that
                    ' is already present.
                    objMultiWhere.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    objMultiWhere.Add(PTM.iSide, "1")
                    strWHERE = ListPTM.createWhere(objMultiWhere, False, True, True, False)

                    'DB読み込みExec 裏面
                    ListPTM.DBSelect(strWHERE, "", "", Nothing, 0, True)

                    rowCount = ListPTM.TableValue.Rows.Count

                    '選択状態を取得し SELECTEDする部分を埋め込む
                    If rowCount = PatternID_Lengh0 Or (PTMList0.Length > 0 AndAlso PTMList0(0) = "") Then
                        ' %Ura_Checked% is set when the number of stored IDs equals the number of
                        ' back patterns, or when nothing is stored. Example: sPatternID "3|5" with
                        ' two back patterns gives 2 = 2 and sets it; with three patterns it stays
                        ' unset and only options 3 and 5 get SELECTED. Only the counts are
                        ' compared, not the IDs.
                        iCheckUra = "checked"

                    End If

                    'PATTERNの選択肢更新 裏面
                    For I = 0 To rowCount - 1
                        Dim strSelected As String = ""

                        dbID = ListPTM.TableValue.Rows(I)(PTM.lID).ToString
                        dbText = ListPTM.TableValue.Rows(I)(PTM.T)
                        ' Each stored ID is compared as a string with the option's ID, and the
                        ' first match marks the option SELECTED.
                        For Each tempId As String In PTMList0
                            If tempId = dbID Then
                                strSelected = " SELECTED"
                                Exit For
                            End If
                        Next
                        sOptionUra = sOptionUra & clsCommon.gTab(1) & "<OPTION value=""" & dbID & """" & strSelected & ">" & WebUtility.HtmlEncode(dbText) & "</OPTION>" & vbNewLine

                    Next
                Else
                    ' For a front-side record, this mirrors the branch above: the back list is
                    ' hidden and plain, and the front list carries the stored selection.
                    iCheckUra = "checked"

                    'DB読み込みExec 表面
                    objMultiWhere.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    objMultiWhere.Add(PTM.iSide, "0")
                    strWHERE = ListPTM.createWhere(objMultiWhere, False, True, True, False)

                    'DB読み込みExec 表面
                    ListPTM.DBSelect(strWHERE, "", "", Nothing, 0, True)

                    rowCount = ListPTM.TableValue.Rows.Count

                    iDisplayUra = "style=""display: none;"""

                    '選択状態を取得し SELECTEDする部分を埋め込む
                    If rowCount = PatternID_Lengh0 Or (PTMList0.Length > 0 AndAlso PTMList0(0) = "") Then
                        ' The same count test as for the back side, applied here to the front
                        ' patterns.
                        iCheckOmote = "checked"
                    End If

                    'PATTERNの選択肢更新 表面
                    Dim I As Long
                    For I = 0 To rowCount - 1
                        Dim strSelected As String = ""

                        dbID = ListPTM.TableValue.Rows(I)(PTM.lID).ToString
                        dbText = ListPTM.TableValue.Rows(I)(PTM.T)
                        For Each tempId As String In PTMList0
                            If tempId = dbID Then
                                strSelected = " SELECTED"
                                Exit For
                            End If
                        Next

                        sOptionOmote = sOptionOmote & clsCommon.gTab(1) & "<OPTION value=""" & dbID & """" & strSelected & ">" & WebUtility.HtmlEncode(dbText) & "</OPTION>" & vbNewLine

                    Next

                    'DB読み込みExec 裏面
                    objMultiWhere.Clear()
                    ' Cleared first for the same reason as in the branch above.
                    objMultiWhere.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    objMultiWhere.Add(PTM.iSide, "1")
                    strWHERE = ListPTM.createWhere(objMultiWhere, False, True, True, False)

                    'DB読み込みExec 裏面
                    ListPTM.DBSelect(strWHERE, "", "", Nothing, 0, True)

                    rowCount = ListPTM.TableValue.Rows.Count

                    'PATTERNの選択肢更新 裏面
                    For I = 0 To rowCount - 1
                        dbID = ListPTM.TableValue.Rows(I)(PTM.lID).ToString
                        dbText = ListPTM.TableValue.Rows(I)(PTM.T)
                        sOptionUra = sOptionUra & clsCommon.gTab(1) & "<OPTION value=""" & dbID & """>" & WebUtility.HtmlEncode(dbText) & "</OPTION>" & vbNewLine

                    Next
                End If

            Else

                ' For a new record, the front list is shown, the back list is hidden,
                ' %Omote_Checked% is set, and no option is SELECTED.
                iDisplayUra = "style=""display: none;"""

                iCheckOmote = "checked"

                'DB読み込みExec 表面
                objMultiWhere.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                objMultiWhere.Add(PTM.iSide, "0")
                strWHERE = ListPTM.createWhere(objMultiWhere, False, True, True, False)

                'DB読み込みExec 表面
                ListPTM.DBSelect(strWHERE, "", "", Nothing, 0, True)

                rowCount = ListPTM.TableValue.Rows.Count

                'PATTERNの選択肢更新 表面
                Dim I As Long
                For I = 0 To rowCount - 1
                    dbID = ListPTM.TableValue.Rows(I)(PTM.lID).ToString
                    dbText = ListPTM.TableValue.Rows(I)(PTM.T)
                    sOptionOmote = sOptionOmote & clsCommon.gTab(1) & "<OPTION value=""" & dbID & """>" & WebUtility.HtmlEncode(dbText) & "</OPTION>" & vbNewLine

                Next

                'DB読み込みExec 裏面
                objMultiWhere.Clear()
                ' Cleared first so that Add does not meet the keys already present.
                objMultiWhere.Add(PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                objMultiWhere.Add(PTM.iSide, "1")
                strWHERE = ListPTM.createWhere(objMultiWhere, False, True, True, False)

                'DB読み込みExec 裏面
                ListPTM.DBSelect(strWHERE, "", "", Nothing, 0, True)

                rowCount = ListPTM.TableValue.Rows.Count

                'PATTERNの選択肢更新 裏面
                For I = 0 To rowCount - 1
                    dbID = ListPTM.TableValue.Rows(I)(PTM.lID).ToString
                    dbText = ListPTM.TableValue.Rows(I)(PTM.T)
                    sOptionUra = sOptionUra & clsCommon.gTab(1) & "<OPTION value=""" & dbID & """>" & WebUtility.HtmlEncode(dbText) & "</OPTION>" & vbNewLine

                Next
            End If

            '表面/裏面ラジオ変更スクリプト
            iChangeScript = iChangeScript & "if ( Side == 1 ){" & vbNewLine

            ' Side == 1 shows the back list, and any other value shows the front list.
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('Patterns_omote').style.display = ""none"";" & vbNewLine
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('Patterns_ura').style.display = ""block"";" & vbNewLine

            '選択していない面の値は送信しない
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('hdnSelectOmotePTM').disabled = true;" & vbNewLine
            ' The browser does not submit disabled inputs, so only the hidden field of the shown
            ' side is posted.
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('hdnSelectUraPTM').disabled = false;" & vbNewLine

            iChangeScript = iChangeScript & clsCommon.gTab(3) & "}else{" & vbNewLine
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('Patterns_omote').style.display = ""block"";" & vbNewLine
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('Patterns_ura').style.display = ""none"";" & vbNewLine

            '選択していない面の値は送信しない
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('hdnSelectOmotePTM').disabled = false;" & vbNewLine
            iChangeScript = iChangeScript & clsCommon.gTab(4) & "document.getElementById('hdnSelectUraPTM').disabled = true;" & vbNewLine

            iChangeScript = iChangeScript & clsCommon.gTab(3) & "}" & vbNewLine

            'PTM(チェックされた要素を保持)

            If editSide = "0" Then
                ' The initial disabled state matches editSide, so a form posted without touching
                ' the side radios still sends only the current side's field.
                sHiddenSelectPTM = sHiddenSelectPTM & "<input type=""hidden"" name=""hdnSelectOmotePTM"" id=""hdnSelectOmotePTM"">" & vbNewLine
                sHiddenSelectPTM = sHiddenSelectPTM & clsCommon.gTab(8) & "<input type=""hidden"" name=""hdnSelectUraPTM"" id=""hdnSelectUraPTM"" disabled>" & vbNewLine
            Else
                sHiddenSelectPTM = sHiddenSelectPTM & "<input type=""hidden"" name=""hdnSelectOmotePTM"" id=""hdnSelectOmotePTM"" disabled>" & vbNewLine
                sHiddenSelectPTM = sHiddenSelectPTM & clsCommon.gTab(8) & "<input type=""hidden"" name=""hdnSelectUraPTM"" id=""hdnSelectUraPTM"">" & vbNewLine
            End If

            '表面のチェックされた値を控える
            sPTMTableScript = sPTMTableScript & "var sel;" & vbNewLine
            ' Joins the values of the selected front options with "|"; choosing options 3 and 5
            ' yields "3|5", the format that is split on load in mode "U".
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "sel = """";" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "for ( i = 0; i < document.frm.selOmotePTM.length; i++ ){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "if ( document.frm.selOmotePTM.options[i].selected ){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "if ( sel != """" ){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(5) & "sel = sel + ""|"";" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "sel = sel + document.frm.selOmotePTM.options[i].value;" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "document.frm.hdnSelectOmotePTM.value = sel;" & vbNewLine

            ' With the front side chosen, if neither chkOAll nor any option is selected, the
            ' message is shown and return leaves the enclosing script function.
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "if(document.frm.rdoSide0.checked){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "if(!document.frm.chkOAll.checked && sel==""""){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "alert(""" & getMessage("Product_Edit_Msg_alert002", New String() {}) & """);" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "return;" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "}" & vbNewLine


            '裏面のチェックされた値を控える
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "sel = """";" & vbNewLine
            ' Does the same for the back list into hdnSelectUraPTM, checked against chkUAll when
            ' rdoSide1 is chosen. Both hidden values are filled, but only the enabled one is
            ' posted.
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "for ( i = 0; i < document.frm.selUraPTM.length; i++ ){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "if ( document.frm.selUraPTM.options[i].selected ){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "if ( sel != """" ){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(5) & "sel = sel + ""|"";" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "sel = sel + document.frm.selUraPTM.options[i].value;" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "document.frm.hdnSelectUraPTM.value = sel;" & vbNewLine

            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "if(document.frm.rdoSide1.checked){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "if(!document.frm.chkUAll.checked && sel==""""){" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "alert(""" & getMessage("Product_Edit_Msg_alert003", New String() {}) & """);" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(4) & "return;" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(3) & "}" & vbNewLine
            sPTMTableScript = sPTMTableScript & clsCommon.gTab(2) & "}" & vbNewLine

            '全選択クリック時
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "switch(lPrintSide){" & vbNewLine
            ' Ticking the "all" box of a side clears that side's list selection (selectedIndex
            ' -1); lPrintSide 0 is the front and 1 the back.
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "case 0://表面" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "if (document.frm.chkOAll.checked){" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "document.frm.selOmotePTM.selectedIndex = -1;" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "}" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "break;" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "case 1://裏面" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "if (document.frm.chkUAll.checked){" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "document.frm.selUraPTM.selectedIndex = -1;" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "}" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "break;" & vbNewLine
            sPTMAllProcUra = sPTMAllProcUra & clsCommon.gTab(2) & "}" & vbNewLine

            '選択クリック時
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "switch(lPrintSide){" & vbNewLine
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "case 0://表面" & vbNewLine
            ' Choosing options unticks that side's "all" box, the reverse of the script above, so
            ' the two choices stay exclusive.
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "if (document.frm.chkOAll.checked){" & vbNewLine 'SIDE:0を指定
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "document.frm.chkOAll.checked=false;" & vbNewLine 'SIDE:0を指定
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "}" & vbNewLine
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "break;" & vbNewLine
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "case 1://裏面" & vbNewLine
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "if (document.frm.chkUAll.checked){" & vbNewLine 'SIDE:1を指定
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "document.frm.chkUAll.checked=false;" & vbNewLine 'SIDE:1を指定
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "}" & vbNewLine
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "break;" & vbNewLine
            sPTMSelectProc = sPTMSelectProc & clsCommon.gTab(2) & "}" & vbNewLine

            clsLog.Debug("setPatternList end", Nothing)

        End If

        '項目の置き換え
        setReplace_Value("%PatternList_S%", sPTMS)
        setReplace_Value("%PatternList_E%", sPTME)

        ' When LogoAdd is off, all of these receive empty strings.
        setReplace_Value("%Omote_Options%", sOptionOmote)
        setReplace_Value("%Ura_Options%", sOptionUra)
        setReplace_Value("%Omote_Checked%", iCheckOmote)
        setReplace_Value("%Ura_Checked%", iCheckUra)
        setReplace_Value("%Omote_Display%", iDisplayOmote)
        setReplace_Value("%Ura_Display%", iDisplayUra)
        setReplace_Value("%Pattern_Change_Script%", iChangeScript)
        setReplace_Value("%PTMtable_Script%", sPTMTableScript)
        setReplace_Value("%hidden_selectPTM%", sHiddenSelectPTM)
        setReplace_Value("%PTMAllProc_Script%", sPTMAllProcUra)
        setReplace_Value("%PTMSelectProc_Script%", sPTMSelectProc)

    End Sub

    ''' <summary>
    ''' Under the same LogoAdd setting as setPatternList, shows the logo block and, in mode "U",
    ''' fills it with the row's HTML-encoded sLogoFileAdd and sULogoFileAdd; new records get empty
    ''' fields.
    ''' </summary>
    Private Sub setLogoFile(ByVal EditString As clsDataTable)
        Dim sLogoS As String = "<!--"
        Dim sLogoE As String = "-->"

        Dim sLogoFile As String = ""
        Dim sLogoFileU As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then

            sLogoS = ""
            sLogoE = ""

            If editMode = "U" Then
                'ロゴファイル設定
                sLogoFile = System.Net.WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sLogoFileAdd).ToString())
                ' ToString turns a DBNull column into an empty string before encoding.
                sLogoFileU = System.Net.WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(QuotationTable.sULogoFileAdd).ToString())

            End If
        End If

        setReplace_Value("%LogoAdd_S%", sLogoS)
        setReplace_Value("%LogoAdd_E%", sLogoE)

        setReplace_Value("%LOGOVALUE%", sLogoFile)
        setReplace_Value("%LOGOUVALUE%", sLogoFileU)

    End Sub

End Class
