' Renders the list page for the ADM table and echoes the request's search conditions back into the
' search form. mainProc chooses the template, then setBackValue fills the form placeholders. It
' then builds one four-string definition per column and passes them to Make_ListHTML.
' valueConvertTableData turns a column of a DataRow into cell text. DirectProc finally sets
' markers that can comment out the back and re-search buttons.
Imports System.Web.HttpUtility
Imports BizCardWEB.clsCommon

Public Class ApplyADM_List
    Inherits List_PageBase

    Public Overrides Sub mainProc()

        'HTMLファイル名の設定
        HTMLFileName = "ApplyADM_List.html"

        'request値より置換文字の設定
        reURL()

        'requestから取得したデータを「searchtable」内に設定
        setBackValue()

        'リストタグ用配列
        Dim SelectList As New List(Of String)
        Dim DataList As New List(Of List(Of String))

        'リスト用置換文字を生成
        SelectList.Clear()
        ' Each entry holds the column name, label placeholder, list flag and alignment, and the
        ' entries' order sets the column order.
        SelectList.AddRange({ADM.sSyainNo, "%ApplyADM_str_SyainNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        ' A copy is added because SelectList is cleared and reused; adding SelectList itself would
        ' leave every entry pointing at the same final list.
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        SelectList.AddRange({ADM.sNameSei, "%ApplyADM_str_Name%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        SelectList.AddRange({ADM.iCompetence, "%ApplyADM_str_Competence%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        SelectList.AddRange({ADM.sBusho, "%ApplyADM_str_Busho%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        DataList.Add(New List(Of String)(SelectList))

        SelectList.Clear()
        SelectList.AddRange({ADM.sEMail, "%ApplyADM_str_EMail%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        DataList.Add(New List(Of String)(SelectList))

        '複数承認者機能が有効ならば、
        If dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
            SelectList.Clear()
            ' valueConvertTableData tests the same lMultiApproval flag, so the column and its
            ' values appear together.
            SelectList.AddRange({ADM.lApproval, "%ApplyADM_str_ApprovalLevel%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.right})
            DataList.Add(New List(Of String)(SelectList))
        End If


        Make_ListHTML(ADM.tableName, DataList, Nothing, 0, 0)

        Call DirectProc()
    End Sub


    Protected Overrides Sub setBackValue()
        ' The organisation ID comes from the login organisation, while every other value comes
        ' from the request and is HTML-encoded so reserved characters in echoed input become
        ' entities.
        setReplace_Value("%sOrgaID_Value%", dc_loginOGM(OGM.sOrgaID))
        setReplace_Value("%sSyain_Value%", HtmlEncode(Me.Item(ADM.sSyainNo)))      '利用者番号
        setReplace_Value("%sNameSei_Value%", HtmlEncode(Me.Item(ADM.sNameSei)))     '姓名
        setReplace_Value("%sNameMei_Value%", HtmlEncode(Me.Item(ADM.sNameMei)))     '名前
        setReplace_Value("%iCompetence_Value%", HtmlEncode(Me.Item(ADM.iCompetence)))
        setReplace_Value("%sEMail_Value%", HtmlEncode(Me.Item(ADM.sEMail)))
        setReplace_Value("%sBusho_Value%", HtmlEncode(Me.Item(ADM.sBusho)))
        setReplace_Value("%loginSyainNo%", HtmlEncode(Me.Item("loginSyainNo")))
        setReplace_Value("%MSDSyainNo%", HtmlEncode(Me.Item("MSDSyainNo")))
        setReplace_Value("%INDEX%", HtmlEncode(Me.Item("index")))
        setReplace_Value("%MODE%", HtmlEncode(Me.Item("sMode")))
        setReplace_Value("%APPROVAL%", HtmlEncode(Me.Item("approval")))
        setReplace_Value("%TOKEN%", HtmlEncode(Me.Item("Token")))

        setReplace_Value("%MEISHISYAINNOVALUE%", HtmlEncode(Me.Item("sMeishiSyainNo")))
    End Sub

    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        Dim Result As String

        Result = ""
        Dim Value As String = ""
        Dim Flg As Boolean = False

        Select Case ColumnName
            Case ADM.sNameSei
                Value = HtmlEncode(DBNull2String(row(ColumnName)) & DBNull2String(row(ADM.sNameMei)))
                Value &= "<input type=""hidden"" name=""Name"" value=""" & Value & """ />"
            Case ADM.sNameMei
                ' Returns an empty string at once, skipping the trim below.
                Return Result
            Case ADM.iCompetence
                ' getCompName maps the competence number to its display text; an empty or
                ' non-numeric value makes Integer.Parse throw.
                Value = getCompName(Integer.Parse(DBNull2String(row(ColumnName))))
            Case ADM.lApproval
                '複数承認者機能が有効ならば、
                If dc_loginOGM(OGM.lMultiApproval).Equals("1") Then
                    ' Without multi-approval, Value stays "" and the cell is empty.
                    Flg = True
                End If
            Case Else
                Flg = True
        End Select

        If Flg Then
            Value = HtmlEncode(DBNull2String(row(ColumnName)))
        End If

        Value = Value.Trim()

        Result = Value

        Return Result
    End Function

    Protected Sub DirectProc()
        Dim B_Start As String = ""
        Dim B_End As String = ""
        Dim R_Start As String = ""
        Dim R_End As String = ""

        ' The four markers become "<!--" and "-->" only when the DirectJumpToApplayADMList setting
        ' is "ON" and browserData has isDirect "1". The template's back and re-search buttons then
        ' sit inside HTML comments. In every other case the markers are empty strings and the
        ' buttons stay visible.
        If clsSettingXML._dcXMLValue(ConfigKeys.DirectJumpToApplayADMList).Equals("ON") Then
            If browserData.ContainsKey("isDirect") AndAlso browserData("isDirect").Equals("1") Then
                B_Start = "<!--"
                B_End = "-->"
                R_Start = "<!--"
                R_End = "-->"
            End If
        End If

        setReplace_Value("%S_BackButton%", B_Start)
        setReplace_Value("%E_BackButton%", B_End)
        setReplace_Value("%S_ReSearchButton%", R_Start)
        setReplace_Value("%E_ReSearchButton%", R_End)
    End Sub
End Class
