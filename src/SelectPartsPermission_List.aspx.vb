Imports TKMP

Public Class SelectPartsPermission_List
    Inherits List_PageBase

#Region "メイン処理"

    ''' <summary>
    ''' 一覧表示時の処理
    ''' </summary>
    Public Overrides Sub mainProc()
        ' Mobile clients leave before the permission check and the list building.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        'アクセス制限チェック
        Dim HaveCompetence As Boolean = False
        Try
            ' dairiShinsei is accepted here as well. An unparseable competence value leaves
            ' HaveCompetence False.
            Select Case Integer.Parse(Me._dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan, clsCommon.iCompetence.shonin, clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiShinsei, clsCommon.iCompetence.dairiKanri
                    HaveCompetence = True
                Case Else
            End Select
        Catch ex As Exception

        End Try

        If Not HaveCompetence Then
            notCompetenceError()
        End If

        ' The template is named before reURL and setBackValue write their placeholders.
        HTMLFileName = "SelectPartsPermission_List.html"

        'ボタン制御用
        '条件付き戻りボタンは、set_PageDataProcのNewLink引数に記述
        reURL() '検索条件保持用URL
        ' The search criteria are echoed back into the search inputs.
        setBackValue() '検索条件保持用

        '行属性の設定
        Dim ListRowAttribute As List(Of String) = New List(Of String)

        '列の設定
        Dim table As List(Of List(Of String)) = New List(Of List(Of String))

        ' Each column is described as name, header label, ListFlg value and alignment. The header
        ' labels are template placeholders, not literal text.
        ListRowAttribute.Clear()
        ListRowAttribute.AddRange({tblSelPrtPermission.sPartsID _
                   , "%SelectPartsPermission_str_PartsID%" _
                   , clsCommon.ListFlg.spHidden _
                   , clsCommon.htmlPosition.left})
        ' A copy is added because ListRowAttribute is reused; adding the list itself would make
        ' every entry the last column.
        table.Add(New List(Of String)(ListRowAttribute))
        ListRowAttribute.Clear()
        ListRowAttribute.AddRange({tblSelPrtPermission.sKyotenCode _
                   , "%SelectPartsPermission_str_KyotenCode%" _
                   , clsCommon.ListFlg.view _
                   , clsCommon.htmlPosition.left})
        table.Add(New List(Of String)(ListRowAttribute))
        ListRowAttribute.Clear()
        ListRowAttribute.AddRange({tblSelPrtPermission.sFile _
                   , "%SelectPartsPermission_str_File%" _
                   , clsCommon.ListFlg.view _
                   , clsCommon.htmlPosition.left})
        table.Add(New List(Of String)(ListRowAttribute))

        ' Make_ListHTML receives the three columns in order. The parts ID uses spHidden; kyoten
        ' code and file use view.
        Me.Make_ListHTML(tblSelPrtPermission.tablename, table)

    End Sub

    ''' <summary>
    ''' 検索条件保持機能
    ''' </summary>
    Protected Overrides Sub setBackValue()
        ' Each posted search value is HTML-encoded before it is written back into the template.
        setReplace_Value("%PARTSIDVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblSelPrtPermission.sPartsID)))
        setReplace_Value("%KYOTENCODEVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblSelPrtPermission.sKyotenCode)))
        setReplace_Value("%FILEVALUE%", System.Web.HttpUtility.HtmlEncode(Me(tblSelPrtPermission.sFile)))
    End Sub

    ''' <summary>
    ''' セル内容設定
    ''' </summary>
    ''' <param name="ColumnName"></param>
    ''' <param name="row"></param>
    ''' <returns></returns>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As System.Data.DataRow) As String
        Dim return_value As String = ""

        ' DBNull becomes a string and is then encoded. For example, "a&b" is shown as "a&amp;b".
        return_value = System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))


        Return return_value
    End Function

#End Region


End Class
