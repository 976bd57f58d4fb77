' Builds the office address master list page. mainProc checks the login's authority, fills the
' search-form placeholders through setBackValue, then describes the visible and separately passed
' columns of the address master table and hands them to Make_ListHTML. Make_ListHTML renders the
' rows and calls valueConvertTableData for each cell. The organization column in the header list
' and its cell text both depend on the MakeSideADDMente setting being "ON", so the two have to
' stay in step. Mobile clients get mobileError instead of the list.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports BizCardWEB.ConfigKeys
Public Class ADD_List
    Inherits List_PageBase

    Public Overrides Sub mainProc()
        If isMobile() Then
            mobileError()
        Else
            ' competencecheck True means the login has no authority for this page; it starts
            ' False, so competence values not listed in the Select keep access.
            Dim competencecheck As Boolean = False
            'アクセス許可チェック
            Try

                ' ippan, shonin and dairiShinsei logins are always refused; kanri and dairiKanri
                ' logins are refused unless their organization's iAddMasterFlg is "1".
                Select Case Integer.Parse(_dc_loginADM(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        competencecheck = True
                        Exit Select
                    Case clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei
                        competencecheck = True
                        Exit Select
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not _dc_loginOGM(OGM.iAddMasterFlg).Equals("1") Then
                            competencecheck = True
                        End If
                        Exit Select

                End Select

            Catch ex As Exception
                ' Any exception while reading or parsing the login's competence, such as a missing
                ' or non-numeric value, is treated as no authority.
                competencecheck = True
            End Try

            If competencecheck Then
                '権限なし
                Call notCompetenceError()
            End If
            Me.HTMLFileName = "ADD_List.html"
            reURL()
            Call setBackValue()

            ' Each header entry is a four-item list: column name, label placeholder, ListFlg
            ' display flag and htmlPosition alignment. Entries appear on the page in the order
            ' they are added.
            Dim listRow As New List(Of String)
            Dim Listheader As New List(Of List(Of String))

            clsLog.Debug(ConfigKeys.MakeSideADDMente & clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente), Nothing)
            ' The organization column is added only when the MakeSideADDMente setting is "ON" and
            ' the login's own organization ID is "0"; valueConvertTableData fills that column only
            ' under the same setting.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And _dc_loginADM(ADM.sOrgaID).Equals("0") Then
                listRow.Clear()
                listRow.AddRange({tblAddMaster.sOrgaID, "%OGM_str_OrgaID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
                ' A copy of listRow is stored because listRow is cleared and refilled for every
                ' column; storing listRow itself would leave every header entry pointing at the
                ' last column's values.
                Listheader.Add(New List(Of String)(listRow))
            End If

            listRow.Clear()


            ' The ID, type and sort columns carry ListFlg.spHidden instead of ListFlg.view; how
            ' each flag is rendered is decided by Make_ListHTML.
            listRow.AddRange({tblAddMaster.sOfficeID, "%ADD_str_ID%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            Listheader.Add(New List(Of String)(listRow))


            listRow.Clear()
            listRow.AddRange({tblAddMaster.sOfficeName, "%ADD_str_DisplayName%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            Listheader.Add(New List(Of String)(listRow))

            listRow.Clear()
            listRow.AddRange({tblAddMaster.lPrintSide, "%ADD_str_PrintSide%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            Listheader.Add(New List(Of String)(listRow))

            listRow.Clear()
            listRow.AddRange({tblAddMaster.lType, "%ADD_str_Type%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
            Listheader.Add(New List(Of String)(listRow))

            listRow.Clear()
            listRow.AddRange({tblAddMaster.lSort, "%ADD_str_Sort%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
            Listheader.Add(New List(Of String)(listRow))


            listRow.Clear()
            listRow.AddRange({tblAddMaster.sAddressNm1, "%ADD_str_AddressNm1%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            Listheader.Add(New List(Of String)(listRow))

            ' These columns are passed to Make_ListHTML apart from the header list, keyed by
            ' column name with their label placeholder. Dictionary.Add throws if the same column
            ' is added twice.
            Dim hidden As New Dictionary(Of String, String)
            hidden.Add(tblAddMaster.sYubin1, "%ADD_str_Yubin1%")
            hidden.Add(tblAddMaster.sAddressA1, "%ADD_str_AddressA1%")
            hidden.Add(tblAddMaster.sAddressB1, "%ADD_str_AddressB1%")
            hidden.Add(tblAddMaster.sAddressC1, "%ADD_str_AddressC1%")
            hidden.Add(tblAddMaster.sTelA1, "%ADD_str_TelA1%")
            hidden.Add(tblAddMaster.sTelB1, "%ADD_str_TelB1%")
            hidden.Add(tblAddMaster.sFax1, "%ADD_str_Fax1%")
            hidden.Add(tblAddMaster.sTelFaxD1, "%ADD_str_TelFaxD1%")
            hidden.Add(tblAddMaster.sTelFaxE1, "%ADD_str_TelFaxE1%")
            hidden.Add(tblAddMaster.sTelFaxF1, "%ADD_str_TelFaxF1%")


            Call Make_ListHTML(tblAddMaster.tableName, Listheader, hidden, 1, 0)
        End If
    End Sub

    ''' <summary>
    ''' Refills each search-form placeholder with the value submitted under the matching column
    ''' name, HTML-encoded so characters such as &lt; and &amp; show as text. %TEL3VALUE% carries
    ''' sFax1, and %TEL4VALUE% to %TEL6VALUE% carry the three TelFax columns.
    ''' </summary>
    Protected Overrides Sub setBackValue()

        Call setReplace_Value("%OFFICEIDVALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sOfficeID)))
        Call setReplace_Value("%OFFICENAMEVALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sOfficeName)))
        Call setReplace_Value("%PRINTSIDE%", HttpUtility.HtmlEncode(Me(tblAddMaster.lPrintSide)))
        Call setReplace_Value("%TYPE%", HttpUtility.HtmlEncode(Me(tblAddMaster.lType)))

        Call setReplace_Value("%ADDNAMEVALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sAddressNm1)))
        Call setReplace_Value("%YUBINVALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sYubin1)))
        Call setReplace_Value("%ADD1VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sAddressA1)))
        Call setReplace_Value("%ADD2VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sAddressB1)))
        Call setReplace_Value("%ADD3VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sAddressC1)))

        Call setReplace_Value("%TEL1VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sTelA1)))
        Call setReplace_Value("%TEL2VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sTelB1)))
        Call setReplace_Value("%TEL3VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sFax1)))
        Call setReplace_Value("%TEL4VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sTelFaxD1)))
        Call setReplace_Value("%TEL5VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sTelFaxE1)))
        Call setReplace_Value("%TEL6VALUE%", HttpUtility.HtmlEncode(Me(tblAddMaster.sTelFaxF1)))

        ' The organization search field keeps its value under the plain key "SearchOrgaID" rather
        ' than under a table column name.
        Dim name As String = HttpUtility.HtmlEncode(Me("SearchOrgaID"))
        Call setReplace_Value("%SearchOrgaID_Value%", name)

    End Sub

    ''' <summary>
    ''' Returns the text shown in one list cell. lPrintSide becomes a label placeholder: a value
    ''' equal to clsCommon.PrintSide.Omote gives "%ADD_str_printSide0%", one equal to Ura gives
    ''' "%ADD_str_printSide1%", and anything else gives an empty cell. sOrgaID shows its raw value
    ''' only when MakeSideADDMente is "ON" and is empty otherwise. Every other column shows its raw
    ''' value, with DBNull turned into a string and the result HTML-encoded.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String

        Dim result As String = ""

        Dim strAns As String = ""
        ' ans_flg selects the raw-value path; when it stays False, the placeholder or empty text
        ' already in strAns is returned.
        Dim ans_flg As Boolean = False

        Select Case ColumnName
            Case tblAddMaster.lPrintSide
                Dim i As String = clsCommon.DBNull2String(row(ColumnName))
                If i = clsCommon.PrintSide.Omote Then
                    strAns = "%ADD_str_printSide0%"
                ElseIf i = clsCommon.PrintSide.Ura Then
                    strAns = "%ADD_str_printSide1%"
                Else
                    strAns = ""
                End If
            Case tblAddMaster.sOrgaID
                If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") Then
                    ans_flg = True
                End If
            Case Else
                ans_flg = True

        End Select
        strAns.Trim()
        If ans_flg = True Then
            strAns = CType(HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName))), String)
        End If


        result = strAns
        Return result

    End Function

End Class
