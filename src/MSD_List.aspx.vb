' Builds the MSD list page from the MSD_List.html template. mainProc checks the login's
' permission, then fills template placeholders through set_isEx, setBackValue and set_shinsei. It
' then assembles the column definitions and passes them to Make_ListHTML. Make_LINE turns each
' data row into a table row with a selection box, cells formatted by valueConvertTableData, hidden
' key inputs and an accordion row. Which columns appear, and whether the import/export block is
' visible, depend on settings and on the login's competence type and OGM flags.
Imports System.Web

Public Class MSD_List
    Inherits List_PageBase

    ''' <summary>
    ''' 「mainProces」処理をオーバーライドする。
    ''' </summary>
    ''' <remarks>デフォルトではHTMLファイルのテーブル部分にデータを入れています。</remarks>
    Public Overrides Sub mainProc()
        HTMLFileName = "MSD_List.html"
        If isMobile() Then mobileError()

        ' The same permission rules as deletion apply: shonin needs the MSD approval setting "1"
        ' or "2", manager types need iGenkoFlg "1", and any exception while checking counts as
        ' refusal.
        Dim isError As Boolean = False
        Try
            '権限種別によって分岐
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    'do nothing
                Case clsCommon.iCompetence.shonin
                    If Not (dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")) Then
                        isError = True
                    End If
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    '現調フラグチェック
                    If Not dc_loginOGM(OGM.iGenkoFlg).Equals("1") Then
                        isError = True
                    End If

                Case clsCommon.iCompetence.dairiShinsei
                    'なにもしない
                Case Else
            End Select

        Catch ex As Exception
            isError = True

        End Try

        If isError Then notCompetenceError()

        set_isEx()
        reURL()

        '前ページからの値を設定
        setBackValue()

        '審査状態処理

        ' 審査機能が使われている場合
        set_shinsei()

        'List生成処理
        Dim ColumnList = New List(Of List(Of String))

        ' Each column is a list of column name, label placeholder, ListFlg and alignment, the
        ' order Make_LINE reads them in. ViewData is a reused buffer, so each column is added as a
        ' new copy before the buffer is cleared; adding ViewData itself would leave every entry
        ' pointing at one list.
        Dim ViewData = New List(Of String)
        '名刺の組織IDは全体管理者のみ表示
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
            ' The organisation ID column needs both MakeSideMSDMente ON and a login ADM sOrgaID of
            ' "0".
            ViewData.Clear()
            With ViewData
                .AddRange({MSD.sOrgaID, "%OGM_str_OrgaID%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            End With
            ColumnList.Add(New List(Of String)(ViewData))
        End If
        ViewData.Clear()
        With ViewData
            .AddRange({MSD.sSyainNo, "%MSD_List_str_SyainNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        End With
        ColumnList.Add(New List(Of String)(ViewData))

        ViewData.Clear()
        With ViewData
            .AddRange({MSD.sMeishiNo, "%MSD_List_str_MeishiNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
        End With
        ColumnList.Add(New List(Of String)(ViewData))
        ViewData.Clear()

        '外勤対応
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' The sFree4 column needs both the OGMGaikinAdd setting ON and the login's OGM
            ' iGaikinFlg equal to "3".
            If _dc_loginOGM(OGM.iGaikinFlg).Equals("3") Then
                ViewData.Clear()
                With ViewData
                    .AddRange({MSD.sFree4, "%Edit_ListMSD_str_BoshuniCode%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
                End With
                ColumnList.Add(New List(Of String)(ViewData))
                ViewData.Clear()
            End If
        End If

        Dim isKigawari As Boolean = False
        isKigawari = dc_loginOGM(OGM.iKigawariFlg).Equals("1") And (Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(clsCommon.iCompetence.kanri) Or Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(clsCommon.iCompetence.dairiKanri) Or Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(clsCommon.iCompetence.seisaku))

        clsLog.Debug("isKigawari : " & isKigawari.ToString(), Nothing)
        ' The Kigawari column is shown only when the OGM iKigawariFlg is "1" and the login is
        ' kanri, dairiKanri or seisaku. ViewData is already empty here because every earlier block
        ' clears it after copying.
        If isKigawari Then
            With ViewData
                .AddRange({MSD.lKigawari, "%MSD_List_str_Kigawari%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            End With
            ColumnList.Add(New List(Of String)(ViewData))
            ViewData.Clear()
        End If

        With ViewData
            .AddRange({MSD.sNameSei, "%MSD_List_str_NameSei%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
        End With
        ColumnList.Add(New List(Of String)(ViewData))
        ViewData.Clear()

        With ViewData
            .AddRange({MSD.sBusyoNm1, "%MSD_List_str_BusyoNm1%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        End With
        ColumnList.Add(New List(Of String)(ViewData))
        ViewData.Clear()

        With ViewData
            .AddRange({MSD.sBusyoNm2, "%MSD_List_str_BusyoNm2%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        End With
        ColumnList.Add(New List(Of String)(ViewData))
        ViewData.Clear()

        With ViewData
            .AddRange({MSD.lOrderStatus, "%MSD_List_str_OrderStatus%", clsCommon.ListFlg.view, clsCommon.htmlPosition.center})
        End With
        ColumnList.Add(New List(Of String)(ViewData))
        ViewData.Clear()
        ' The columns are passed in the order they were added, which decides the cell order of
        ' each row.
        Call Make_ListHTML("MSD", ColumnList, Nothing, 1, 0)
    End Sub

    ''' <summary>
    ''' When export is not allowed, the template block between the two placeholders is wrapped in an
    ''' HTML comment. ippan, dairiShinsei and any unlisted type stay hidden; seisaku always sees it.
    ''' </summary>
    Protected Sub set_isEx()
        Dim ihead As String = ""
        Dim itail As String = ""
        Dim isEx As Boolean = False
        clsLog.Debug("OGM ShoninCheck_MSD : " & dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1"), Nothing)
        clsLog.Debug("OGM iGenkoImportFlg : " & dc_loginOGM(OGM.iGenkoImportFlg).Equals("1"), Nothing)
        clsLog.Debug("ADM iCompetence : " & dc_loginADM(ADM.iCompetence), Nothing)
        ' A competence value that does not parse leaves isEx False, so the block stays hidden.
        ' Manager types are judged here only by iGenkoImportFlg.
        Try
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    isEx = False
                Case clsCommon.iCompetence.shonin
                    isEx = dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    isEx = dc_loginOGM(OGM.iGenkoImportFlg).Equals("1")
                Case clsCommon.iCompetence.dairiShinsei
                    'なにもしない
                Case clsCommon.iCompetence.seisaku
                    isEx = True
                Case Else
            End Select
        Catch ex As Exception

        End Try
        ' When export is allowed, both placeholders are replaced with empty strings, so the block
        ' renders unchanged.
        If isEx = False Then
            ihead = "<!-- "
            itail = " -->"
        End If
        setReplace_Value("%IMP_EXP_ONOFF_S%", ihead)
        setReplace_Value("%IMP_EXP_ONOFF_E%", itail)
    End Sub
    ''' <summary>
    ''' 前ページからの入力された値をhiddenにセットする（再描画対応）<br/>
    ''' </summary>
    Protected Overrides Sub setBackValue()
        ' Every restored value is HTML-encoded before it goes into the template, so text typed
        ' into the search form is redisplayed as text rather than markup.
        Dim sSyainNo As String = System.Web.HttpUtility.HtmlEncode(Me("sSyainNo"))
        Dim sMeishiNo As String = System.Web.HttpUtility.HtmlEncode(Me("sMeishiNo"))
        Dim selMSD1 As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD1"))
        Dim selMSD2 As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD2"))
        Dim selMSD3 As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD3"))
        Dim selMSD4 As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD4"))
        Dim selMSD5 As String = System.Web.HttpUtility.HtmlEncode(Me("selMSD5"))

        Dim txtMSD1 As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD1"))
        Dim txtMSD2 As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD2"))
        Dim txtMSD3 As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD3"))
        Dim txtMSD4 As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD4"))
        Dim txtMSD5 As String = System.Web.HttpUtility.HtmlEncode(Me("txtMSD5"))

        setReplace_Value("%sSyainNo%", sSyainNo)
        setReplace_Value("%sMeishiNo%", sMeishiNo)
        setReplace_Value("%SELMSD1Value%", selMSD1)
        setReplace_Value("%SELMSD2Value%", selMSD2)
        setReplace_Value("%SELMSD3Value%", selMSD3)
        setReplace_Value("%SELMSD4Value%", selMSD4)
        setReplace_Value("%SELMSD5Value%", selMSD5)
        setReplace_Value("%TXTMSD1Value%", txtMSD1)
        setReplace_Value("%TXTMSD2Value%", txtMSD2)
        setReplace_Value("%TXTMSD3Value%", txtMSD3)
        setReplace_Value("%TXTMSD4Value%", txtMSD4)
        setReplace_Value("%TXTMSD5Value%", txtMSD5)
        setReplace_Value("%SearchOrgaID%", System.Web.HttpUtility.HtmlEncode(Me("SearchOrgaID")))
    End Sub

    ''' <summary>
    ''' Returns the display text for one cell. Text for sNameSei, lOrderStatus and lKigawari is
    ''' built here; every other column shows its HTML-encoded value after DBNull2String. The result
    ''' is always trimmed.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String
        Dim value As String = ""
        Dim valuestr As String = ""
        Dim noConv As Boolean = False
        Dim classstr As String = ""
        '画面に表示する値を指定


        Select Case ColumnName
            Case "sNameSei"
                ' The name cell joins sNameSei and sNameMei with a space. With an empty sNameMei,
                ' the Trim below removes the trailing space, so "A" and "" give "A".
                valuestr = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row("sNameSei")) & " " & clsCommon.DBNull2String(row("sNameMei")))
            Case "lOrderStatus"
                ' The order status text comes from set_orderStatus and is not HTML-encoded here.
                valuestr = clsWebCommon.set_orderStatus(clsCommon.DBNull2String(row(ColumnName)))
            Case "lKigawari"
                ' A lKigawari of "1" shows ○; any other value, including an empty one, shows
                ' nothing.
                valuestr = IIf(clsCommon.DBNull2String(row(ColumnName)).Equals("1"), "○", "")
            Case Else
                noConv = True
        End Select
        If noConv Then

            valuestr = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
        End If
        valuestr = valuestr.Trim()
        value = valuestr
        Return value
    End Function

    Protected Sub set_shinsei()
        ' The placeholders get fixed values. SHINSEI_VALUE receives the text == "1" verbatim, the
        ' error message is a placeholder key, and the org ID and EDI mode placeholders are
        ' emptied.
        Dim shinsei_Value As String = " == ""1"""
        Dim KeyediOrgaID As String = ""
        Dim KeyediStr As String = ""
        Dim strError As String = "%MSD_List_Msg_Shinsei%"
        setReplace_Value("%SHINSEI_VALUE%", shinsei_Value)
        setReplace_Value("%SHINSEI_ERRMSG%", strError)
        setReplace_Value("%KEYEDIORGAID%", KeyediOrgaID)
        setReplace_Value("%EDI_MODE%", KeyediStr)
    End Sub

    ''' <summary>
    ''' 1行分のHTML生成
    ''' </summary>
    Public Overrides Function Make_LINE(ByVal dbList As clsDataTable, ByVal ViewColumnList As List(Of List(Of String)),
                                  Optional ByVal ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing,
                                  Optional ByVal boxState As Integer = 1) As String
        '1行分のHTML生成
        Dim strHTML As New Text.StringBuilder
        ' tableKey lists the key columns whose values are written as hidden inputs in each row.
        Dim tableKey As List(Of String) = dbList.GetTableKey
        Dim rowCounter As Integer = 1

        For Each row As DataRow In dbList.TableValue.Rows

            strHTML.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf)

            Dim hiddenCond As String = ""
            ' The selection box becomes a hidden input instead of a checkbox when lOrderStatus is
            ' "1" or "2", so such rows cannot be ticked.
            If row("lOrderStatus").ToString.Equals("1") Or row("lOrderStatus").ToString.Equals("2") Then '伝票状況が注文中なし・注文中あり
                hiddenCond = "hidden"
            Else
                hiddenCond = "checkbox"
            End If
            ' With DelMyDataOnly ON, rows whose employee number differs from the login's also lose
            ' their checkbox.
            If clsSettingXML._dcXMLValue(ConfigKeys.DelMyDataOnly).Equals("ON") Then
                If _dc_loginADM(ADM.sSyainNo) <> row.Item(MSD.sSyainNo) Then
                    hiddenCond = "hidden"
                End If
            End If
            strHTML.Append(clsCommon.gTab(7) & "<td class=""noaction chkcell""><label><input type=""" & hiddenCond & """ name=""chkSentaku"" value=""0""></label></td>" & vbCrLf)

            For Each column In ViewColumnList
                ' Column entries are read by position: name, label, ListFlg and alignment, with an
                ' optional fifth width entry.
                Dim sName As String = column(0)
                Dim pName As String = column(1)
                Dim isHiddenSP As Boolean = column(2).Equals(clsCommon.ListFlg.view)
                Dim inputHidden As Boolean = column(2).Equals(clsCommon.ListFlg.spHidden)
                Dim inputPosition As String = column(3)
                Dim colWidth As String = String.Empty
                Try
                    ' The lists built in mainProc have four entries, so this lookup throws and is
                    ' swallowed. colWidth stays empty and no style attribute is written.
                    colWidth = column(4)
                Catch ex As Exception
                    'do nothing
                End Try

                ' A column absent from the result set is skipped and only logged, unless its name
                ' contains "action".
                If dbList.GetColumns.Contains(sName) Or sName.Contains("action") Then
                    '対象のカラムがテーブル(dbList)に存在する場合、OR aciton
                    Dim value As String = valueConvertTableData(sName, row)
                    strHTML.Append(clsCommon.gTab(7) & "<td")
                    strHTML.Append(" class=""" & inputPosition)
                    ' A view column gets hidden-sp and a spHidden column gets noaction; the label
                    ' placeholder goes into data-label.
                    If isHiddenSP Then
                        strHTML.Append(" hidden-sp")
                    ElseIf inputHidden Then
                        strHTML.Append(" noaction")
                    End If
                    strHTML.Append("""")
                    If Not colWidth = "" Then
                        strHTML.Append(" style=""" & colWidth & """ ")
                    End If
                    strHTML.Append(" data-label=""" & pName & """>" & value & "</td>" & vbCrLf)
                Else
                    clsLog.Debug(sName & "はDB" & dbList.TableName & "に存在しないカラムです。", Nothing)
                End If
            Next

            '----------------------------------------------
            'キーの値を隠し要素で設定する
            '----------------------------------------------
            For Each key As String In tableKey
                ' Each key column value is HTML-encoded into a hidden input named after the
                ' column, so the row's identity travels with the form.
                strHTML.Append("<INPUT TYPE=""hidden"" NAME=""" & key & """ VALUE=""" & HttpUtility.HtmlEncode(row(key).ToString) & """>")
            Next

            '----------------------------------------------
            'インナーカラムの有無で表示を変更します。
            '----------------------------------------------
            Dim hasInnerColumns As Boolean = Not IsNothing(ViewInnerColumnDictionary)

            ' The accordion cell is marked shown-sp only when no inner column dictionary was
            ' given.
            strHTML.Append(clsCommon.gTab(7) & "<td")
            If Not hasInnerColumns Then
                strHTML.Append(" class=""shown-sp""")
            End If
            strHTML.Append("><span class=""accordion icon-plus""></span></td>" & vbCrLf)

            strHTML.Append(clsCommon.gTab(6) & "</tr>" & vbCrLf)
            ' Each data row is followed by a second row holding an empty inner-data container that
            ' spans 12 columns.
            strHTML.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf)
            strHTML.Append(clsCommon.gTab(7) & "<td COLSPAN=""12"">" & vbCrLf)

            strHTML.Append(clsCommon.gTab(8) & "<div class=""inner-data inner-browse"">" & vbCrLf)
            strHTML.Append(clsCommon.gTab(8) & "</div>" & vbCrLf)
            strHTML.Append(clsCommon.gTab(8) & "</td>" & vbCrLf)
            strHTML.Append(clsCommon.gTab(7) & "</tr>" & vbCrLf)

        Next
        Return strHTML.ToString
    End Function
End Class
