Imports TKMP

Public Class PaymentMaster_List
    Inherits List_PageBase

#Region "メイン処理"

    ''' <summary>
    ''' 一覧表示時の処理
    ''' </summary>
    Public Overrides Sub mainProc()
        ' Mobile clients are stopped before the permission check and the list building.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        'アクセス制限チェック
        Dim HaveCompetence As Boolean = False
        Try
            ' A missing or non-numeric competence value throws, and the empty Catch leaves access
            ' denied.
            Select Case Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    HaveCompetence = True
                Case Else
            End Select
        Catch ex As Exception

        End Try

        If Not HaveCompetence Then
            notCompetenceError()
        End If


        ' The template is named before reURL and setBackValue fill in their placeholders.
        HTMLFileName = "PaymentMaster_List.html"

        'ボタン制御用
        '条件付き戻りボタンは、set_PageDataProcのNewLink引数に記述
        reURL() '検索条件保持用URL
        ' setBackValue echoes the current search criteria into the template so they persist on the
        ' list page.
        setBackValue() '検索条件保持用

        '行属性の設定
        Dim ListRowAttribute As List(Of String) = New List(Of String)

        '列の設定
        Dim table As List(Of List(Of String)) = New List(Of List(Of String))

        ' Each column is a four-item list: column name, header label, ListFlg value and alignment.
        ' The same list is cleared and refilled for every column.
        ListRowAttribute.Clear()
        ListRowAttribute.AddRange({tblPaymentMaster.sID _
                   , "ID" _
                   , clsCommon.ListFlg.spHidden _
                   , clsCommon.htmlPosition.left})
        ' A new List copy is added because ListRowAttribute is reused. Adding it directly would
        ' leave every entry pointing at the same, last-filled list.
        table.Add(New List(Of String)(ListRowAttribute))
        ListRowAttribute.Clear()
        ListRowAttribute.AddRange({tblPaymentMaster.sPaymentNumber _
                   , "決済番号" _
                   , clsCommon.ListFlg.spHidden _
                   , clsCommon.htmlPosition.left})
        table.Add(New List(Of String)(ListRowAttribute))

        ' Make_ListHTML receives the table name and the column definitions in display order: ID
        ' first, then payment number.
        Me.Make_ListHTML(tblPaymentMaster.tablename, table)

    End Sub

    ''' <summary>
    ''' 検索条件保持機能
    ''' </summary>
    Protected Overrides Sub setBackValue()
        ' The posted search values are HTML-encoded before they are written back into the
        ' template's input placeholders.
        setReplace_Value("%IDVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblPaymentMaster.sID)))
        setReplace_Value("%PAYMENTNUMBERVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblPaymentMaster.sPaymentNumber)))
    End Sub

    ''' <summary>
    ''' セル内容設定
    ''' </summary>
    ''' <param name="ColumnName"></param>
    ''' <param name="row"></param>
    ''' <returns></returns>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As System.Data.DataRow) As String
        Dim return_value As String = ""

        ' DBNull becomes a string before encoding. For example, a stored "A<B" is shown as
        ' "A&lt;B".
        return_value = System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))


        Return return_value
    End Function

#End Region


End Class
