' Builds the pattern master list page from the PTM_List.html template. mainProc checks mobile use
' and role access, writes the search values back into the template through setBackValue, then
' assembles column definitions and hands them to Make_ListHTML. valueConvertTableData turns coded
' cell values into placeholder keys such as %PTM_str_PrintSide0% and HTML-encodes raw values for
' other columns. The organisation ID column appears only when the MakeSidePTMMente switch is ON,
' and the product code, colour and language columns only when FennevanPTM is ON.
Imports System.Web
Imports BizCardWEB.clsCommon
Imports BizCardWEB.DBColumnNames
Imports BizCardWEB.ConfigKeys
Imports System.DirectoryServices

Public Class PTM_List
    Inherits List_PageBase

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Returns the display text for one cell. Coded columns map to %...% placeholder keys, unknown
    ''' codes give an empty string, and columns not listed fall through to the HTML-encoded raw
    ''' value. Example: iSide "1" yields %PTM_str_PrintSide1%, while iSide "5" yields "".
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        valueConvertTableData = ""

        Dim convVal As String = ""
        Dim table_value As String = ""
        Dim isSeparate As Boolean = False

        Select Case ColumnName
            Case PTM.iSide
                table_value = DBNull2String(row.Item(ColumnName))
                Select Case table_value
                    Case "0"
                        convVal = "%PTM_str_PrintSide0%"
                    Case "1"
                        convVal = "%PTM_str_PrintSide1%"
                    Case Else
                        convVal = ""
                End Select
            Case PTM.lDefNumChgMode
                table_value = DBNull2String(row.Item(ColumnName))
                Select Case table_value
                    Case "0"
                        convVal = "%PTM_Edit_str_OutputCov_0%"
                    Case "1"
                        convVal = "%PTM_Edit_str_OutputCov_1%"
                    Case "2"
                        convVal = "%PTM_Edit_str_OutputCov_2%"
                    Case "3"
                        convVal = "%PTM_Edit_str_OutputCov_3%"
                    Case Else
                        convVal = ""
                End Select
            Case PTM.iKoyu, PTM.iSentaku1, PTM.iSentaku2, PTM.iSentaku3, PTM.iSentaku4
                table_value = DBNull2String(row.Item(ColumnName))
                Select Case table_value
                    Case "0"
                        convVal = "%PTM_str_False01%"
                    Case "1"
                        convVal = "%PTM_str_True01%"
                    Case Else
                        convVal = ""
                End Select
            ' sOrgaID is shown as encoded raw text only when MakeSidePTMMente is ON; otherwise
            ' convVal stays empty and the cell is blank.
            Case PTM.sOrgaID
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") Then
                    isSeparate = True
                End If
            Case PTM.lColor
                table_value = DBNull2String(row.Item(ColumnName))
                Select Case table_value
                    ' Only codes 4 and 1 have labels; any other colour value, such as 2, renders
                    ' blank.
                    Case "4"
                        convVal = "%PTM_str_Color04%"
                    Case "1"
                        convVal = "%PTM_str_Color01%"
                    Case Else
                        convVal = ""
                End Select
            Case PTM.lLanguage
                table_value = DBNull2String(row.Item(ColumnName))
                Select Case table_value
                    Case "0"
                        convVal = "%PTM_str_Language00%"
                    Case "1"
                        convVal = "%PTM_str_Language01%"
                    Case Else
                        convVal = ""
                End Select
            Case Else
                isSeparate = True
        End Select

        ' Raw values are HTML-encoded because they go straight into the page, while the
        ' placeholder keys above are returned unencoded.
        If isSeparate Then
            convVal = HttpUtility.HtmlEncode(DBNull2String(row.Item(ColumnName)))
        End If
        ' Trim applies to both branches, so a value made only of spaces renders as an empty cell.
        convVal = convVal.Trim()
        valueConvertTableData = convVal


    End Function

    ''' <summary>
    ''' Copies the incoming search criteria, HTML-encoded, into the template placeholders. The
    ''' organisation filter comes from the SearchOrgaID request item rather than a PTM column name.
    ''' </summary>
    Protected Overrides Sub setBackValue()
        setReplace_Value("%lID%", HttpUtility.HtmlEncode(Item(PTM.lID)))
        setReplace_Value("%iSide%", HttpUtility.HtmlEncode(Item(PTM.iSide)))
        setReplace_Value("%lIDSeisaku%", HttpUtility.HtmlEncode(Item(PTM.lIDSeisaku)))
        setReplace_Value("%lDefNumChgMode%", HttpUtility.HtmlEncode(Item(PTM.lDefNumChgMode)))
        setReplace_Value("%lSort%", HttpUtility.HtmlEncode(Item(PTM.lSort)))
        setReplace_Value("%T%", HttpUtility.HtmlEncode(Item(PTM.T)))
        setReplace_Value("%F%", HttpUtility.HtmlEncode(Item(PTM.F)))
        Dim sOrgaID As String = HttpUtility.HtmlEncode(Item("SearchOrgaID"))
        setReplace_Value("%SearchOrgaID_Value%", sOrgaID)

    End Sub

    Public Overrides Sub mainProc()

        HTMLFileName = "PTM_List.html"

        If isMobile() Then
            Call mobileError()
        Else

            '-------------------------------------
            ' 権限チェック
            ' 権限による制限がある場合 
            '-------------------------------------
            Dim isNotAccess As Boolean = False

            ' As on the other PTM pages, an exception while reading the role or pattern flag
            ' counts as refused access.
            Try
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        isNotAccess = True
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                            'パターン図面フラグが1の時はOK
                            isNotAccess = True
                        End If
                    Case clsCommon.iCompetence.shonin
                        isNotAccess = True
                    Case clsCommon.iCompetence.dairiShinsei
                        isNotAccess = True
                End Select
            Catch ex As Exception
                isNotAccess = True

            End Try

            If isNotAccess Then Call notCompetenceError()

            Call reURL()
            Call setBackValue()

            '一覧表示対象の設定
            Dim listVal As New List(Of String)
            ' Each entry of LstLine is one column definition of four strings: column name, header
            ' placeholder, list flag and alignment. listVal is reused, so each Add stores a copy
            ' via New List(Of String)(listVal); adding listVal itself would leave every entry
            ' holding the last definition.
            Dim LstLine As New List(Of List(Of String))

            clsLog.Debug(ConfigKeys.MakeSidePTMMente & clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente), Nothing)
            ' The organisation column is added first, so it leads the list, and only when the
            ' switch is ON and the logged-in administrator's organisation ID is "0". VB And
            ' evaluates both sides, so the ID lookup runs even when the switch is OFF.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") _
                And _dc_loginADM(ADM.sOrgaID).Equals("0") Then
                listVal.Clear()

                listVal.AddRange(New String() {PTM.sOrgaID, "%OGM_str_OrgaID%", ListFlg.view, htmlPosition.left})
                LstLine.Add(New List(Of String)(listVal))

            End If

            listVal.Clear()
            listVal.AddRange(New String() {PTM.lID, "%PTM_str_ID%", ListFlg.view, htmlPosition.right})
            LstLine.Add(New List(Of String)(listVal))

            listVal.Clear()
            listVal.AddRange(New String() {PTM.iSide, "%PTM_str_Side%", ListFlg.view, htmlPosition.center})
            LstLine.Add(New List(Of String)(listVal))

            listVal.Clear()
            listVal.AddRange(New String() {PTM.lIDSeisaku, "%PTM_str_IDSeisaku2%", ListFlg.view, htmlPosition.right})
            LstLine.Add(New List(Of String)(listVal))

            listVal.Clear()
            listVal.AddRange(New String() {PTM.T, "%PTM_str_T%", ListFlg.view, htmlPosition.left})
            LstLine.Add(New List(Of String)(listVal))

            listVal.Clear()
            ' The file name column uses ListFlg.spHidden instead of ListFlg.view, unlike the other
            ' fixed columns.
            listVal.AddRange(New String() {PTM.F, "%PTM_str_FileName%", ListFlg.spHidden, htmlPosition.left})
            LstLine.Add(New List(Of String)(listVal))

            ' A second column set, keyed by column name with its header placeholder, passed to
            ' Make_ListHTML separately from LstLine. Dictionary.Add throws on a duplicate key, so
            ' each column can appear only once.
            Dim lst As New Dictionary(Of String, String) From {
                 {PTM.lSort, "%PTM_str_Sort%"},
                 {PTM.lDefNumChgMode, "%PTM_str_DefNumChgMode%"},
                 {PTM.iKoyu, "%PTM_str_Koyu%"},
                 {PTM.iSentaku1, "%PTM_str_Sentaku01%"},
                 {PTM.iSentaku2, "%PTM_str_Sentaku02%"},
                 {PTM.iSentaku3, "%PTM_str_Sentaku03%"},
                 {PTM.iSentaku4, "%PTM_str_Sentaku04%"}
             }
            ' Product code, colour and language are listed only when FennevanPTM is ON.
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanPTM).Equals("ON") Then
                lst.Add(PTM.sHinmeiCode, "%PTM_str_HinmeiCode%")
                lst.Add(PTM.lColor, "%PTM_str_Color%")
                lst.Add(PTM.lLanguage, "%PTM_str_Language%")
            End If

            ' Renders the PTM table using the fixed column definitions together with the column
            ' dictionary.
            Call Make_ListHTML(PTM.tableName, LstLine, lst, 1, 0)
        End If

    End Sub

End Class
