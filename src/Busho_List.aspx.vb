' Shows the department master search results as a list. mainProc reads the request parameters and
' echoes the search values back into the template. It then describes the nine columns to
' Make_ListHTML, which calls valueConvertTableData for each cell. DirectProc runs last and fills
' the back and re-search button markers. The column names in recList must match the cases in
' valueConvertTableData, because sID is the only column rendered without a hidden input.
Imports System.Web

Public Class Busho_List
    Inherits List_PageBase

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Public Overrides Sub mainProc()
        HTMLFileName = "Busho_List.html"

        'パラメータ取得 
        reURL()

        '検索項目戻す
        setBackValue()


        '項目作成
        Dim colList As New List(Of String)
        ' Each inner list is one column definition in display order: the table column name, the
        ' header placeholder, the list flag and the cell alignment. colList is copied into a new
        ' list on every Add, so clearing it for the next column does not change the entries
        ' already stored.
        Dim recList As New List(Of List(Of String))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sID, "%BushoMaster_str_sID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sOmoteData1, "%BushoMaster_str_sOmoteData1%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sOmoteData2, "%BushoMaster_str_sOmoteData2%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sOmoteData3, "%BushoMaster_str_sOmoteData3%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sOmoteData4, "%BushoMaster_str_sOmoteData4%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sUraData1, "%BushoMaster_str_sUraData1%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sUraData2, "%BushoMaster_str_sUraData2%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sUraData3, "%BushoMaster_str_sUraData3%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        colList.Clear()
        colList.AddRange(New String() {tblBushoMaster.sUraData4, "%BushoMaster_str_sUraData4%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        recList.Add(New List(Of String)(colList))

        Make_ListHTML(tblBushoMaster.tablename, recList, Nothing, 0, 0)


        DirectProc()
    End Sub

    Protected Overrides Sub setBackValue()

        ' The organization ID comes from the login's organization data, not from the request
        ' parameters like the other values.
        Me.setReplace_Value("%sOrgaID_Value%", dc_loginOGM.Item(OGM.sOrgaID))

        Me.setReplace_Value("%sID_Value%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sID)))

        Me.setReplace_Value("%sOmoteData1_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData1)))
        Me.setReplace_Value("%sOmoteData2_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData2)))
        Me.setReplace_Value("%sOmoteData3_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData3)))
        Me.setReplace_Value("%sOmoteData4_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sOmoteData4)))

        Me.setReplace_Value("%sUraData1_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData1)))
        Me.setReplace_Value("%sUraData2_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData2)))
        Me.setReplace_Value("%sUraData3_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData3)))
        Me.setReplace_Value("%sUraData4_VALUE%", HttpUtility.HtmlEncode(Me.Item(tblBushoMaster.sUraData4)))


        ' Token and Mode from the request are written back HTML-encoded into the page.
        Me.setReplace_Value("%TOKEN%", HttpUtility.HtmlEncode(Me.Item("Token")))
        Me.setReplace_Value("%MODE%", HttpUtility.HtmlEncode(Me.Item("Mode")))

    End Sub

    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As System.Data.DataRow) As String
        Dim ret As String = ""

        Dim str As String = ""
        Dim isHidden As Boolean = False

        ' Only sID is displayed as plain text. Every other column also gets a hidden input named
        ' after the column, so each row carries its values as form fields.
        Select Case ColumnName
            Case tblBushoMaster.sID
                isHidden = False
            Case Else
                isHidden = True
        End Select

        If isHidden = True Then
            str = (HttpUtility.HtmlEncode(clsCommon.DBNull2String(row.Item(ColumnName))))
            ' The value is already encoded, so it is reused as is for the attribute. Example:
            ' "A&B" in sOmoteData1 yields A&amp;B followed by <input type="hidden"
            ' name="sOmoteData1" value="A&amp;B">.
            str = str & "<input type=""hidden"" name=""" & ColumnName & """ value=""" & str & """>"
        Else
            str = (HttpUtility.HtmlEncode(clsCommon.DBNull2String(row.Item(ColumnName))))
        End If

        ' For sID the whole value is trimmed. For hidden columns the string ends with the input
        ' tag, so only leading whitespace of the displayed text is removed and the value attribute
        ' keeps its spaces.
        str = str.Trim()

        ret = str

        Return ret
    End Function

    Protected Sub DirectProc()
        '項目作成
        Dim tmp As String = ""
        Dim tmp2 As String = ""


        '戻る
        tmp = ""
        tmp2 = ""
        ' Both button marker pairs are replaced with empty strings, so no marker text remains
        ' around either button section in the template.
        Me.setReplace_Value("%S_BackButton%", tmp)
        Me.setReplace_Value("%E_BackButton%", tmp2)


        '再検索
        tmp = ""
        tmp2 = ""
        '20140221　再検索　ボタン表示しない。
        Me.setReplace_Value("%S_ReSearchButton%", tmp)
        Me.setReplace_Value("%E_ReSearchButton%", tmp2)

    End Sub

End Class
