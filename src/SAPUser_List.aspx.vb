''' <summary>
''' Builds the SAP user list page: mainProc describes the columns, hands them to the base list
''' builder, writes the search values back into the page and sends it. Each column is a four-string
''' list of table column, header label placeholder, flag and alignment. Make_View reads the label
''' and flag to write the header row, and valueConvertTableData renders each cell. The organization
''' ID and row number travel as flag "4" columns, so they reach the cell renderer without getting a
''' visible header.
''' </summary>
Public Class SAPUser_List
    Inherits List_PageBase

    Public Overrides Sub mainProc()

        'ログインIDチェック
        Dim LogINID As String = _dc_loginADM(ADM.sOrgaID)
        '本番・開発の切り分け
        CheckProductionSide(LogINID, Response)
        'HTML読込
        HTMLFileName = "SAPUser_List.html"

        ' One buffer list is reused: Clear and AddRange refill it, and ViewColumnList receives a
        ' copy, so its entries don't share the buffer.
        Dim list_lstcolmun As New List(Of String)
        Dim ViewColumnList As New List(Of List(Of String))

        '一覧項目
        list_lstcolmun.Clear()
        list_lstcolmun.AddRange({tblSAPUser.sCorporateCode, "%SAPUser_str_CorporateCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))

        list_lstcolmun.Clear()
        list_lstcolmun.AddRange({tblSAPUser.sSyainNo, "%SAPUser_str_SyainNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))

        list_lstcolmun.Clear()
        list_lstcolmun.AddRange({tblSAPUser.sName, "%SAPUser_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))

        '一覧からは見えない項目(非表示)
        list_lstcolmun.Clear()
        ' Flag "4" keeps this column out of the header; in the cells it becomes a hidden input
        ' carrying the organization ID.
        list_lstcolmun.AddRange({tblSAPUser.sOrgaID, "%SAPUser_str_OrgaID%", "4", clsCommon.htmlPosition.right})    'hidden_noAction = "4" : ソート対象でない項目
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))

        list_lstcolmun.Clear()
        ' The row number column is hidden as well, and valueConvertTableData emits nothing for its
        ' cells.
        list_lstcolmun.AddRange({tblSAPUser.nRowNo, "%SAPUser_str_RowNo%", "4", clsCommon.htmlPosition.right})      'hidden_noAction = "4" : ソート対象でない項目
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))

        'リスト作成
        Make_ListHTML(tblSAPUser.tableName, ViewColumnList, Nothing, 1, 0)

        '検索値をBACK_URLに設定するコントロールフォームへ置き換え
        setBackValue()

        'UR送信
        reURL()

    End Sub

    ''' <summary>
    ''' Each search key from the request is HTML-encoded before it goes into the page, so the return
    ''' form can resubmit the same search.
    ''' </summary>
    Protected Overrides Sub setBackValue()

        '返り値は検索画面のキー情報
        Dim sOrgaID As String = System.Web.HttpUtility.HtmlEncode(Item(tblSAPUser.sOrgaID))
        Dim Search_CorporateCode As String = System.Web.HttpUtility.HtmlEncode(Item(tblSAPUser.sCorporateCode))
        Dim Search_SyainNo As String = System.Web.HttpUtility.HtmlEncode(Item(tblSAPUser.sSyainNo))
        Dim Search_Name As String = System.Web.HttpUtility.HtmlEncode(Item(tblSAPUser.sName))

        '検索値をBACK_URLに設定するコントロールフォームへ置き換え
        setReplace_Value("%sOrgaID%", sOrgaID)
        setReplace_Value("%Search_CorporateCode%", Search_CorporateCode)
        setReplace_Value("%Search_SyainNo%", Search_SyainNo)
        setReplace_Value("%Search_Name%", Search_Name)

    End Sub

    ''' <summary>
    ''' DBから取得した一覧表示用データ変換処理
    ''' </summary>
    ''' <param name="ColumnName">項目名</param>
    ''' <param name="row">行データ</param>
    ''' <returns>変換データ(String)</returns>
    ''' <remarks>共通処理</remarks>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        ' オーバーライドして使う
        Dim _val As String = ""

        Dim retStr As String = ""

        ' The organization ID becomes a hidden form field instead of visible text; the value is
        ' trimmed and encoded, so " A&1 " gives value="A&amp;1".
        If ColumnName = tblSAPUser.sOrgaID Then
            retStr = "<input type=""hidden"" name=""" & ColumnName & """ value=""" & System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)).Trim) & """>"
        ElseIf ColumnName = tblSAPUser.nRowNo Then
            '行№タグは非表示にする
        Else
            retStr = System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)).Trim)
        End If
        ' Row number cells reach this line with retStr still empty, so they render as nothing.
        _val = retStr

        Return _val

    End Function

    Public Overrides Sub Make_View(ViewColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String)), isInner As Boolean, Optional boxState As Integer = 1)

        Dim arr_View As New Text.StringBuilder

        ' With boxState 2 the leading select header is left out; any other value, including the
        ' default 1, adds it.
        If boxState = 2 Then
            '2023/3/9 不具合No.17対応
            '登録ボタン押下時に行が追加されるため「選択」列なし

        Else
            '選択
            arr_View.Append(clsCommon.gTab(7) & "<th>%List_PageBase_str_Select%</th>" & vbCrLf)

        End If

        For Each lsCol As List(Of String) In ViewColumnList
            ' Column entries are read by position: Item(1) is the header label and Item(2) the
            ' flag.
            If lsCol.Item(2).Equals("4") Then       'hidden_noAction = "4" : ソート対象でない項目
                '非表示
            Else
                'データ列（SPのHiddenについては tabindex="100" とし、タブキーでフォーカスされないようにする）
                arr_View.Append(clsCommon.gTab(7) & "<th")
                ' Headers of columns flagged spHidden or hidden_noAction get the hidden-sp class.
                If lsCol.Item(2).Equals(clsCommon.ListFlg.spHidden) Or lsCol.Item(2).Equals(clsCommon.ListFlg.hidden_noAction) Then arr_View.Append(" class=""hidden-sp""")
                arr_View.Append(">" & lsCol.Item(1) & "</th>" & vbCrLf)
            End If
        Next

        '確認
        arr_View.Append(clsCommon.gTab(7) & "<th")
        ' The last, label-less header gets the shown-sp class only when isInner is False.
        If Not isInner Then
            arr_View.Append(" class=""shown-sp""")
        End If
        arr_View.Append("><br></th>")

        'リストビュー
        setReplace_Value("%LIST_VIEW%", arr_View.ToString)

    End Sub

End Class
