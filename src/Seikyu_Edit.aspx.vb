' Prepares the Seikyu edit page for a new record (mode "I") or an existing one. mainProc sets the
' HTML file, then the focus target, then the Seikyu code field and finally the field values.
' Set_Value runs last and supplies the %SEIKYUCODEVALUE% placeholder that the code field's markup
' carries for an existing record. Values come from the request when sessionFlg is set, from the
' database for an existing record, or are blank with sort "0" for a new one; dc_EditSeikyu holds
' the values read.
Imports System.Web

Public Class Seikyu_Edit
    Inherits Edit_PageBase

    Dim dc_EditSeikyu As Dictionary(Of String, String)

    Public Overrides Sub mainProc()

        'ログインIDチェック
        Dim LogINID As String = _dc_loginADM(ADM.sOrgaID)
        '本番・開発の切り分け
        CheckProductionSide(LogINID, Response)

        'HTML読込
        HTMLFileName = "Seikyu_Edit.html"

        '基本列置き換え
        replace_seikyuColumn()

        '初期処理(フォーカス)
        set_FocusOnload()

        '初期処理（請求コード）
        set_SeikyuCode()

        '値のセット
        set_Value()

    End Sub

    Protected Sub set_FocusOnload()

        ' A new record focuses the code field; otherwise the code can't be changed, so focus goes
        ' to the name.
        If isMode_I Then
            '新規の場合
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblSeikyu.sSeikyuCode)
        Else
            '変更、削除
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblSeikyu.sSeikyuName)
        End If

    End Sub

    '初期処理（請求コード）
    Protected Sub set_SeikyuCode()
        Dim seikyuStyle As String = ""
        Dim readOnly_CLASS As String = ""
        ' Only a new record gets an editable code box. An existing record shows the code as text
        ' plus a hidden field of the same name, so the code is still posted, and gets the
        ' read-only class.
        If isMode_I Then
            seikyuStyle &= "<input type=""text"" class=""ime_off form-control"" MAXLENGTH=""20"" SIZE=""20"" NAME=""" & tblSeikyu.sSeikyuCode & """ VALUE="""">" & vbCrLf
        Else
            seikyuStyle &= "%SEIKYUCODEVALUE%<INPUT TYPE=""hidden"" NAME=""" & tblSeikyu.sSeikyuCode & """ VALUE=""%SEIKYUCODEVALUE%"">" & vbCrLf
            readOnly_CLASS = " read-only"
        End If

        '置き換え
        setReplace_Value("%READONLY_CLASS%", readOnly_CLASS)
        setReplace_Value("%SEIKYUCODE%", seikyuStyle)
    End Sub

    Protected Sub set_Value()
        '初期化
        Dim ORGAIDVALUE As String = ""
        Dim SEIKYUCODEVALUE As String = ""
        Dim SEIKYUNAMEVALUE As String = ""
        Dim sortValue As String = ""

        '発注者情報
        ORGAIDVALUE = Me(tblSeikyu.sOrgaID)

        ' When the page was reached through Seikyu_Search.aspx, the back link goes straight to the
        ' search page; otherwise setBackURL sets it.
        If Request.Url.ToString.Contains("Seikyu_Search.aspx") Then
            setReplace_Value("%BACK_URL%", "Seikyu_Search.aspx")
        Else
            setBackURL()
        End If

        Dim dbSeikyu As New clsDataTable(tblSeikyu.tableName, DBConnection)
        If sessionFlg Then
            ' Every table column is read back from the request, so the form shows again what was
            ' posted.
            dc_EditSeikyu = New Dictionary(Of String, String)
            For Each column As String In dbSeikyu.GetColumns
                dc_EditSeikyu.Add(column, Me(column))
            Next
            ' Code and name are encoded here and not again when placed; the sort value and
            ' organization ID are encoded at placement instead.
            SEIKYUCODEVALUE = HttpUtility.HtmlEncode(dc_EditSeikyu(tblSeikyu.sSeikyuCode))
            SEIKYUNAMEVALUE = HttpUtility.HtmlEncode(dc_EditSeikyu(tblSeikyu.sSeikyuName))
            sortValue = dc_EditSeikyu(tblSeikyu.lSort)
        Else
            If isMode_I Then
                sortValue = "0"
            Else
                'データ取得
                Dim dc As New Dictionary(Of String, String)
                ' An existing record is loaded by organization ID plus Seikyu code.
                dc.Add(tblSeikyu.sOrgaID, ORGAIDVALUE)
                dc.Add(tblSeikyu.sSeikyuCode, Me(tblSeikyu.sSeikyuCode))
                dbSeikyu.DBSelect(dbSeikyu.createWhere(dc, False, True, True, False), "", "", Nothing, 0, True)
                dc_EditSeikyu = dbSeikyu.getRow2dc(Nothing)
                SEIKYUCODEVALUE = HttpUtility.HtmlEncode(dc_EditSeikyu(tblSeikyu.sSeikyuCode))
                SEIKYUNAMEVALUE = HttpUtility.HtmlEncode(dc_EditSeikyu(tblSeikyu.sSeikyuName))
                sortValue = dc_EditSeikyu(tblSeikyu.lSort)
            End If
        End If

        setReplace_Value("%ORGAIDVALUE%", HttpUtility.HtmlEncode(ORGAIDVALUE))
        setReplace_Value("%SEIKYUCODEVALUE%", SEIKYUCODEVALUE)
        setReplace_Value("%SEIKYUNAMEVALUE%", SEIKYUNAMEVALUE)
        setReplace_Value("%SORTVALUE%", HttpUtility.HtmlEncode(sortValue))
        setReplace_Value("%SearchSeikyuCode%", HttpUtility.HtmlEncode(Me("SearchSeikyuCode")))
        setReplace_Value("%SearchSeikyuName%", HttpUtility.HtmlEncode(Me("SearchSeikyuName")))
        setReplace_Value("%Edit_Mode%", HttpUtility.HtmlEncode(Me("Edit_Mode")))

    End Sub

End Class
