' Shows busho master search results as an HTML list built by List_PageBase. mainProc turns away
' mobile clients and disqualified competence levels, restores the search criteria with
' setBackValue, and collects column definitions for Make_ListHTML to render. Each cell value
' passes through valueConvertTableData. The organization column comes first, and it is added only
' for the organization-managing user, when MakeSideBushoMasterMente is "ON" and the login
' organization ID is "0".
Option Strict On


Imports System.Web
Imports BizCardWEB.clsCommon
Imports Microsoft.VisualBasic

Public Class BushoMaster_List
    Inherits BizCardWEB.List_PageBase


    ''' <summary>
    ''' The Select Case has only Case Else, so every column takes the same path: the cell is
    ''' converted from DBNull to a string, HTML-encoded and then trimmed.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As System.Data.DataRow) As String

        valueConvertTableData = ""
        Dim strValue = ""
        Dim bolConv As Boolean = False

        Select Case ColumnName

            Case Else
                bolConv = True
        End Select

        If bolConv Then
            strValue = Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If

        strValue = strValue.Trim()
        Return strValue

    End Function

    ''' <summary>
    ''' Puts the search values back into the form so the criteria survive the round trip. Each
    ''' value is HTML-encoded here.
    ''' </summary>
    Protected Overrides Sub setBackValue()
        setReplace_Value("%sID_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sID)))
        setReplace_Value("%sOmoteData1_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sOmoteData1)))
        setReplace_Value("%sOmoteData2_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sOmoteData2)))
        setReplace_Value("%sOmoteData3_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sOmoteData3)))
        setReplace_Value("%sOmoteData4_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sOmoteData4)))
        setReplace_Value("%sUraData1_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sUraData1)))
        setReplace_Value("%sUraData2_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sUraData2)))
        setReplace_Value("%sUraData3_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sUraData3)))
        setReplace_Value("%sUraData4_Value%", Web.HttpUtility.HtmlEncode(Me(tblBushoMaster.sUraData4)))

        ' The organization criterion is read from the SearchOrgaID field, not from the table's own
        ' organization column name.
        Dim sOrgaIDVal = Web.HttpUtility.HtmlEncode(Me("SearchOrgaID"))
        setReplace_Value("%SearchOrgaID_Value%", sOrgaIDVal)
    End Sub

    '****************************************************************
    'name   :main()
    'note   :検索一覧表示処理実行
    '****************************************************************
    Public Overrides Sub mainProc()
        HTMLFileName = "BushoMaster_List.html"



        '//PC専用チェック
        If Me.isMobile Then
            Me.mobileError()
            Exit Sub
        End If


        '//権限チェック
        Dim bolCompetenceFlg As Boolean = False
        Try
            ' Levels 0, 1 and 4 are refused, and 2 and 5 unless the pattern flag is "1". An
            ' unparsable level is refused too; an unlisted level passes.
            Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case 0
                    ' 表示
                    bolCompetenceFlg = True
                Case 2, 5
                    ' データチェック
                    If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        bolCompetenceFlg = True
                    End If
                Case 1
                    '表示不可
                    bolCompetenceFlg = True
                Case 4
                    '閲覧のみ（物理削除出来ず）
                    bolCompetenceFlg = True
            End Select

        Catch ex As Exception
            bolCompetenceFlg = True
        End Try

        If bolCompetenceFlg Then
            Me.notCompetenceError()
        End If

        Me.reURL()

        setBackValue()


        ' listItems collects one four-string column definition per column, in display order.
        Dim listItem As New List(Of String)
        Dim listItems As New List(Of List(Of String))


        clsLog.Debug(ConfigKeys.MakeSideBushoMasterMente & clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente), Nothing)
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideBushoMasterMente).Equals("ON") And (_dc_loginADM(ADM.sOrgaID).Equals("0")) Then
            listItem.Clear()
            ' Each definition holds the field name, the label placeholder, the view flag and left
            ' alignment, in that order.
            listItem.AddRange(New String() {tblBushoMaster.sOrgaID, "%OGM_str_OrgaID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            ' A copy is added because listItem is cleared and reused; adding listItem itself would
            ' make every entry the same list, holding only the last column.
            listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        End If

        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sID, "%BushoMaster_str_sID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sOmoteData1, "%BushoMaster_str_sOmoteData1%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sOmoteData2, "%BushoMaster_str_sOmoteData2%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sOmoteData3, "%BushoMaster_str_sOmoteData3%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sOmoteData4, "%BushoMaster_str_sOmoteData4%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sUraData1, "%BushoMaster_str_sUraData1%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sUraData2, "%BushoMaster_str_sUraData2%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sUraData3, "%BushoMaster_str_sUraData3%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加
        listItem.Clear()
        listItem.AddRange(New String() {tblBushoMaster.sUraData4, "%BushoMaster_str_sUraData4%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        listItems.Add(New List(Of String)(listItem)) '//一覧項目追加

        ' Renders the busho master list from the column definitions collected above.
        Me.Make_ListHTML(tblBushoMaster.tablename, listItems, Nothing, 1, 0)

    End Sub

End Class
