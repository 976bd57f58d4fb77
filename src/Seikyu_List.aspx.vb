''' <summary>
''' Builds the Seikyu list page with code, name and sort columns, all visible, then writes the
''' search values back and sends the page. Each column is a four-string list of table column, header
''' label placeholder, flag and alignment. valueConvertTableData renders every cell the same way.
''' </summary>
Public Class Seikyu_List
    Inherits List_PageBase

    Public Overrides Sub mainProc()

        '値取得
        'ログインIDチェック
        Dim LogINID As String = _dc_loginADM(ADM.sOrgaID)
        '本番・開発の切り分け
        CheckProductionSide(LogINID, Response)

        'HTML読込
        HTMLFileName = "Seikyu_List.html"

        ' The buffer is cleared and refilled for each column, and ViewColumnList gets a copy, so
        ' its entries stay independent.
        Dim list_lstcolmun As New List(Of String)
        Dim ViewColumnList As New List(Of List(Of String))

        '一覧項目（表示項目）
        list_lstcolmun.Clear()
        list_lstcolmun.AddRange({tblSeikyu.sSeikyuCode, "%Seikyu_str_SeikyuCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))
        list_lstcolmun.Clear()
        list_lstcolmun.AddRange({tblSeikyu.sSeikyuName, "%Seikyu_str_SeikyuName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))
        list_lstcolmun.Clear()
        ' The sort order column is right-aligned, while code and name are left-aligned.
        list_lstcolmun.AddRange({tblSeikyu.lSort, "%Seikyu_str_Sort%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        ViewColumnList.Add(New List(Of String)(list_lstcolmun))

        'リスト作成
        Make_ListHTML(tblSeikyu.tableName, ViewColumnList, Nothing, 1, 0)

        '検索値をBACK_URLに設定するコントロールフォームへ置き換え
        setBackValue()

        'UR送信
        reURL()

    End Sub

    ''' <summary>
    ''' Search keys are HTML-encoded before going into the page's return form.
    ''' </summary>
    Protected Overrides Sub setBackValue()

        '返り値は検索画面のキー情報
        Dim sOrgaID As String = System.Web.HttpUtility.HtmlEncode(Me(tblSeikyu.sOrgaID))
        Dim sSeikyuCode As String = System.Web.HttpUtility.HtmlEncode(Me(tblSeikyu.sSeikyuCode))
        Dim sSeikyuName As String = System.Web.HttpUtility.HtmlEncode(Me(tblSeikyu.sSeikyuName))

        '検索値をBACK_URLに設定するコントロールフォームへ置き換え
        setReplace_Value("%sOrgaID%", sOrgaID)
        setReplace_Value("%sSeikyuCode%", sSeikyuCode)
        setReplace_Value("%sSeikyuName%", sSeikyuName)

    End Sub


    ''' <summary>
    ''' DBから取得した一覧表示用データ変換処理
    ''' </summary>
    ''' <param name="ColumnName">項目名</param>
    ''' <param name="row">行データ</param>
    ''' <returns>変換データ(String)</returns>
    ''' <remarks>個別処理</remarks>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        ' オーバーライドして使う
        Dim _val As String = ""
        Dim retStr As String = ""
        ' Every column gets trimmed, HTML-encoded text, so " ABC " shows as "ABC".
        retStr = System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)).Trim)
        _val = retStr

        Return _val

    End Function

End Class
