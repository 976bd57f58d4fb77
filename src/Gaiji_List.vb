Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports BizCardWEB.clsCommon

Public Class Gaiji_List
    Inherits List_PageBase

    Public Overrides Sub mainProc()
        ' The template is chosen first; the checks and value setup below fill it in.
        Me.HTMLFileName = "Gaiji_List.html"

        'ログインした組織IDが都設定で運用しているとき、処理をストップする     2008/08/19 START
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)
        ' 2008/08/19 END

        '遷移元が正しいか、Sessionの持ちまわりの変数を消す等のチェック処理
        reURL()
        ' The search criteria are echoed into hidden values, so the search page can be restored
        ' from the list.
        setBackValue() 'hiddenの値設定用メソッド

        ' Each inner list is column name, header label key, display flag and alignment, in that
        ' order. Make_ListHTML renders the columns in listInfo order.
        Dim trgList As List(Of String) = New List(Of String)
        Dim listInfo As List(Of List(Of String)) = New List(Of List(Of String))

        trgList.Clear()
        trgList.AddRange({tblGaiji.lID, "%Gaiji_List_str_ID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ' A new copy is added because trgList is cleared and reused; adding trgList itself would
        ' leave every entry pointing at the same list.
        listInfo.Add(New List(Of String)(trgList))

        trgList.Clear()
        ' Numeric columns (type, and stroke count below) are right-aligned.
        trgList.AddRange({tblGaiji.lGaijiType, "%Gaiji_List_str_GaijiType%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        listInfo.Add(New List(Of String)(trgList))

        trgList.Clear()
        trgList.AddRange({tblGaiji.sYomi, "%Gaiji_List_str_Yomi%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listInfo.Add(New List(Of String)(trgList))

        trgList.Clear()
        trgList.AddRange({tblGaiji.sOyamoji, "%Gaiji_List_str_Oyamoji%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listInfo.Add(New List(Of String)(trgList))

        '2017/04/04 カ行文字追加 START
        trgList.Clear()
        trgList.AddRange({tblGaiji.lKakuNum, "%Gaiji_str_KakuNum%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        listInfo.Add(New List(Of String)(trgList))
        '2017/04/04 カ行文字追加 END

        trgList.Clear()
        trgList.AddRange({tblGaiji.sConvFontCode, "%Gaiji_List_str_FontCode%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listInfo.Add(New List(Of String)(trgList))

        ' The column definitions and the table name go to the base class, which renders the list.
        Make_ListHTML(tableNameList.tblGaiji, listInfo)
    End Sub

    Protected Overrides Sub setBackValue()
        ' These names match the ones gaiji_Search echoes, so the criteria round-trip between the
        ' two pages.
        setReplace_Value("%sYomi%", Me(tblGaiji.sYomi))
        setReplace_Value("%txtKakuFrom%", Me("txtKakuFrom"))
        setReplace_Value("%txtKakuTo%", Me("txtKakuTo"))
        setReplace_Value("%sOyamoji%", Me(tblGaiji.sOyamoji))
        setReplace_Value("%lGaijiType%", Me(tblGaiji.lGaijiType))
    End Sub

    ''' <summary>
    ''' No column has a special conversion, so every value takes the Case Else path.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String
        Dim rtn As String = ""
        Dim val As String = ""
        Dim flg As Boolean = False

        Select Case ColumnName
            'テーブルデータ変換処理

            Case Else

                flg = True

        End Select

        ' DBNull becomes a string through DBNull2String, and the result is then trimmed, e.g. "
        ' abc " becomes "abc".
        If flg Then val = clsCommon.DBNull2String(row(ColumnName))

        '共通処理・・トリム等
        val = val.Trim()

        rtn = val
        Return rtn
    End Function

End Class
