Imports System.Web.HttpUtility
Imports BizCardWEB.clsBizCardDB.tableName
Imports BizCardWEB.clsBizCardDB.CStatusMessage
Imports BizCardWEB.clsBizCardDB.ADM
Imports BizCardWEB.KyotenMasterMYTable

''' <summary>
''' Lists KyotenMasterMYTable records in two left-aligned columns, code and name. It echoes the
''' search criteria back into the page.
''' </summary>
Public Class KyotenMasterMY_List
    Inherits List_PageBase

    Private alredyShowItemList As Dictionary(Of String, String)

#Region "リスト表示(他クラスから呼び出し)"
    ''' <summary>
    ''' Runs the same role check as the edit and search pages. reURL and setBackValue fill their
    ''' placeholders before Make_ListHTML renders the rows.
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        HTMLFileName = "KyotenMasterMY_List.html"

        ''携帯判定
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim chkComp As Boolean = False
        Try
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

        '再表示するURL設定
        reURL()

        'データを戻り値を格納
        setBackValue()

        '一覧情報設定
        Dim listItem As New List(Of String)
        Dim columnList As New List(Of List(Of String))

        listItem.Clear()
        ' Each column is described by four strings in this order: column name, label placeholder,
        ' list flag and alignment.
        listItem.AddRange(New String() {sKyotenCode, "%KyotenMaster_str_KyotenCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ' The list is copied here. The later listItem.Clear() therefore does not empty the entry
        ' already stored in columnList.
        columnList.Add(New List(Of String)(listItem))
        listItem.Clear()
        listItem.AddRange(New String() {sKyotenName, "%KyotenMaster_str_KyotenName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        columnList.Add(New List(Of String)(listItem))

        '一覧表示
        Make_ListHTML(KyotenMasterMYTable.tableName, columnList, Nothing, 1, 0)

        clsLog.Debug("mainProc end")
    End Sub
#End Region

#Region "DBデータ編集"

    ''' <summary>
    ''' Called for each cell. A DBNull becomes a string through DBNull2String and is then
    ''' HTML-encoded, and every column is treated the same way.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String

        Dim strReturn As String = ""

        strReturn = HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))


        Return strReturn
    End Function

#End Region

    ''戻り値の設定（画面項目）
    Protected Overrides Sub setBackValue()

        ' Echoes the submitted code and name back, HTML-encoded, so the search fields keep their
        ' values above the list.
        clsLog.Debug("sKyotenCode = " & Me(sKyotenCode))
        clsLog.Debug("sKyotenName = " & Me(sKyotenName))

        setReplace_Value("%KYOTENCODEVALUE%", HtmlEncode(Me(sKyotenCode)))
        setReplace_Value("%KYOTENNAMEVALUE%", HtmlEncode(Me(sKyotenName)))

    End Sub

End Class
