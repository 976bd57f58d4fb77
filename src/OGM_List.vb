' Builds the organization list page. mainProc checks the production side for the logged-in
' organization, picks the HTML template, restores the search inputs through setBackValue, then
' passes the column definitions to Make_ListHTML for the OGM table. Key columns are given as
' four-string definitions (column name, label placeholder, list flag, alignment), and the
' remaining columns as a name-to-label dictionary. valueConvertTableData turns one raw row value
' into display text, mapping coded flags to label placeholders in %...% form and HTML-encoding
' free text.
Imports BizCardWEB.clsMultilingualization
Imports BizCardWEB.clsConfig
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports System.Data

Public Class OGM_List

    Inherits List_PageBase

    ''' <summary>
    ''' Hold the HTML-encoded search inputs, filled by setBackValue each time the page runs.
    ''' </summary>
    Protected sOrgaID As String = String.Empty
    Protected sName As String = String.Empty

    ''' <summary>
    ''' ページロード時に実行するメソッド
    ''' </summary>
    Public Overrides Sub mainProc()

        ' Runs before anything else, using the organization ID from the logged-in admin's data.
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Response)

        HTMLFileName = "OGM_List.html"

        reURL()

        '1.パラメータ設定
        '一覧の表示名
        Dim columnNames As New List(Of String)
        '検索結果
        Dim rows As New List(Of List(Of String))

        '検索値を設定する
        setBackValue()


        '一覧の表示名の組み立て
        columnNames.Clear()
        ' Each definition is four strings: column name, label placeholder, list flag, alignment.
        columnNames.AddRange({OGM.sOrgaID, "%OGM_List_str_OrgaID%",
                                clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ' A copy is added because columnNames is cleared and reused. Adding the list itself would
        ' make every entry in rows the same object, holding only the last definition.
        rows.Add(New List(Of String)(columnNames))

        columnNames.Clear()
        columnNames.AddRange({OGM.sName, "%OGM_List_str_OrgaName%",
                                clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        rows.Add(New List(Of String)(columnNames))

        ' The BizRelate API key column is added only when the setting is exactly "1". The empty If
        ' branch means any other value adds nothing.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.companyMaster_BizRelate).Equals("1") Then

        Else
            'ビズリレーションがオンの時、ビズリレアカウントの項目を表示
            columnNames.Clear()
            columnNames.AddRange({OGM.sBizRelateAPIKey, "%OGM_List_str_BizRelateAPIKey%",
                                clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            rows.Add(New List(Of String)(columnNames))
        End If

        ' Dictionary.Add throws on a duplicate key, so each column constant added here must be
        ' distinct.
        Dim cols As New Dictionary(Of String, String)
        cols.Add(OGM.sEMailForOrder, "%OGM_List_str_EMailForOrder%")
        cols.Add(OGM.iMailFrom, "%OGM_List_str_MailFrom%")
        cols.Add(OGM.lMultiApproval, "%OGM_List_str_MultiApproval%")
        cols.Add(OGM.iDirectOrder, "%OGM_List_str_DirectOrder%")
        cols.Add(OGM.iJidori, "%OGM_List_str_Jidori%")
        cols.Add(OGM.iDispPreviewOnFirstTime, "%OGM_List_str_DispPreviewOnFirstTime%")
        cols.Add(OGM.iGaijiFontType, "%OGM_List_str_GaijiFontType%")
        cols.Add(OGM.iModeOfRubi, "%OGM_List_str_ModeOfRubi%")
        cols.Add(OGM.iGenkoFlg, "%OGM_List_str_GenkoFlg%")
        cols.Add(OGM.iGenkoImportFlg, "%OGM_List_str_GenkoImportFlg%")
        cols.Add(OGM.ShoninCheck_MSD, "%OGM_List_str_ShoninCheck_MSD%")
        cols.Add(OGM.iSyainFlg, "%OGM_List_str_SyainFlg%")
        cols.Add(OGM.iSyainImportFlg, "%OGM_List_str_SyainImportFlg%")
        cols.Add(OGM.iDelSyainImportFlg, "%OGM_List_str_DelSyainImportFlg%")
        cols.Add(OGM.iPatternFlg, "%OGM_List_str_PatternFlg%")
        cols.Add(OGM.iAddMasterFlg, "%OGM_List_str_AddMasterFlg%")
        cols.Add(OGM.iQuotationFlg, "%OGM_List_str_iQuotationFlg%")
        ' The comparison is case-sensitive, so only the exact value "ON" adds this column.
        If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
            cols.Add(OGM.iKyotenMasterFlg, "%OGM_List_str_iKyotenMasterFlg%")
        End If
        cols.Add(OGM.iProductMasterFlg, "%OGM_List_str_iProductMasterFlg%")
        cols.Add(OGM.iItemChangeFlg, "%OGM_List_str_ItemChangeFlg%")
        cols.Add(OGM.iKigawariFlg, "%OGM_List_str_KigawariFlg%")
        cols.Add(OGM.iInputRestrictIppan, "%OGM_List_str_InputRestrictTaget%")

        Make_ListHTML(OGM.tableName, rows, cols, 1, 0)

    End Sub

    ''' <summary>
    ''' 検索用の値を設定する
    ''' </summary>
    Protected Overrides Sub setBackValue()

        ' The encoded values are echoed back into the search form. Session keeps the raw values
        ' below, so anything reading them from Session gets unencoded input.
        sOrgaID = HttpUtility.HtmlEncode(Me("SearchOrgaID"))
        sName = HttpUtility.HtmlEncode(Me("SearchName"))

        setReplace_Value("%sOrgaID_Value%", sOrgaID)             'コントロール項目値    
        setReplace_Value("%sName_Value%", sName)

        Session(OGM.sOrgaID) = Me("SearchOrgaID")
        Session(OGM.sName) = Me("SearchName")

    End Sub
    ''' <summary>
    ''' テーブルの値を表示形式に変換します。
    ''' </summary>
    ''' <param name="ColumnName">列名</param>
    ''' <param name="row">行データ</param>
    ''' <returns>表示する値</returns>
    ''' <remarks></remarks>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String

        ' flg marks columns with no special conversion. They fall through to the generic encode
        ' after the Select.
        Dim flg As Boolean = False
        Dim ret As String = ""

        Select Case ColumnName
            Case OGM.sEMailForOrder

                ' Joins up to three order addresses with <BR>. Each address is encoded on its own,
                ' but the separator is not. A separator is added only when ret already holds text:
                ' with the first address empty, the second "a@x" and the third "b@x", the result
                ' is "a@x<BR>b@x".
                ret = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(OGM.sEMailForOrder)))

                If Not clsCommon.DBNull2String(row(OGM.sEMailForOrder2)).Equals("") Then
                    ret &= IIf(ret.Length = 0, "", "<BR>")
                    ret &= HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(OGM.sEMailForOrder2)))
                End If
                If Not clsCommon.DBNull2String(row(OGM.sEMailForOrder3)).Equals("") Then
                    ret &= IIf(ret.Length = 0, "", "<BR>")
                    ret &= HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(OGM.sEMailForOrder3)))
                End If

            Case OGM.iMailFrom
                ' Only the coded values "0" and "1" map to labels. Any other value gives an empty
                ' cell.
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_User%"
                    Case "1"
                        ret = "%OGM_List_str_System%"
                    Case Else
                        ret = ""
                End Select

            Case OGM.iDispPreviewOnFirstTime
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_DoNot%"
                    Case "1"
                        ret = "%OGM_List_str_Do%"
                    Case Else
                        ret = ""
                End Select

            Case OGM.iDirectOrder
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_Invalid%"
                    Case "1"
                        ret = "%OGM_List_str_IppanSyainNomi%"
                    Case "2"
                        ret = "%OGM_List_str_AllSyain%"
                    Case Else
                        ret = ""
                End Select

            Case OGM.iJidori
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_Impossible%"
                    Case "1"
                        ret = "%OGM_List_str_Possible%"
                    Case Else
                        ret = ""
                End Select

            Case OGM.iFontType
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_TT%"
                    Case "1"
                        ret = "%OGM_List_str_PS%"
                    Case Else
                        ret = ""
                End Select

            Case OGM.iModeOfRubi
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "1"
                        ret = "%OGM_List_str_ModeOfRubi1%"
                    Case "2"
                        ' Modes 2 and 4 build their text with getMessage, inserting iSizeOfRubi
                        ' from the same row. The other modes return fixed placeholders.
                        ret = Me.getMessage("OGM_List_str_ModeOfRubi2", clsCommon.DBNull2String(row("iSizeOfRubi")))
                    Case "3"
                        ret = "%OGM_List_str_ModeOfRubi3%"
                    Case "4"
                        ret = Me.getMessage("OGM_List_str_ModeOfRubi4", clsCommon.DBNull2String(row("iSizeOfRubi")))
                    Case "5"
                        ret = "%OGM_List_str_ModeOfRubi5%"
                    Case Else
                        ret = ""
                End Select

            Case OGM.lMultiApproval
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_DoNot%"
                    Case "1"
                        ret = "%OGM_List_str_Do%"
                    Case Else
                        ret = ""
                End Select

            ' Shared display-flag rule for these columns. Unlike the branches above, an unknown or
            ' empty value never gives a blank cell, because Case Else also maps to DisplayOff.
            Case OGM.iSyainFlg , OGM.iSyainImportFlg , OGM.iGenkoImportFlg , OGM.iDelSyainImportFlg, OGM.iPatternFlg,
                 OGM.iAddMasterFlg, OGM.iItemChangeFlg, OGM.iKigawariFlg, OGM.iKigawariFlg, OGM.iQuotationFlg,
                 OGM.iKyotenMasterFlg, OGM.iProductMasterFlg, OGM.iGenkoImportFlg, OGM.iGenkoFlg , OGM.ShoninCheck_MSD
                Select Case clsCommon.DBNull2String(row(ColumnName))
                    Case "0"
                        ret = "%OGM_List_str_DisplayOff%"
                    Case "1"
                        ret = "%OGM_List_str_DisplayOn%"
                    Case Else
                        ret = "%OGM_List_str_DisplayOff%"
                End Select
            Case OGM.iInputRestrictIppan

                ' Combines two flags into one cell. If both are "1", the result is the Ippan
                ' label, then <BR>, then the Shonin label. If only Shonin is "1", no leading <BR>
                ' is added.
                ret = IIf(clsCommon.DBNull2String(row(OGM.iInputRestrictIppan)).Equals("1"), "%OGM_List_str_InputRestrictIppan%", "")

                If clsCommon.DBNull2String(row(OGM.iInputRestrictShonin)).Equals("1") Then
                    ret &= IIf(ret.Length = 0, "", "<BR>")
                    ret &= "%OGM_List_str_InputRestrictShonin%"
                End If
                ' When neither restriction is set, a full-width space is returned instead of an
                ' empty string.
                If ret.Equals("") Then ret = "　"

            Case Else
                ' Columns with no branch above, such as sOrgaID and sName, are shown as their raw
                ' value.
                flg = True
        End Select

        If flg Then
            ' Only this generic path and the email branch encode database text. Other branches
            ' return fixed placeholders that are not encoded.
            ret = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If
        ret.Trim()

        Return ret

    End Function

End Class
