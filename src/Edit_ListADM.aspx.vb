Imports BizCardWEB.clsBizCardDB.tableName
Imports BizCardWEB.ADM
Imports BizCardWEB.clsBizCardDB.CStatusMessage
Imports BizCardWEB.clsBizCardDB.MSD


''' <summary>
''' Shows the employee (ADM) list in the edit flow. mainProc fills template placeholders from the
''' request values, then builds a column spec. Make_ListHTML renders that spec as the table, and the
''' overrides below supply the header cells, the rows, each cell's text and the hidden key fields.
''' </summary>
Public Class Edti_ListADM
    Inherits List_PageBase

#Region "変数宣言"

    ''' <summary>
    ''' HTML comment markers set by isNoHikanriID. They are "&lt;!-- " and " --&gt;" when the mode
    ''' is ON, and empty otherwise, so the template section they wrap is either commented out or
    ''' shown.
    ''' </summary>
    Protected CMOS As String = String.Empty
    Protected CMOE As String = String.Empty
    ''' <summary>
    ''' Request values that setBackValue HTML-encodes and writes back into the template's
    ''' placeholders. Any of the first eight that contains a listed substring is emptied.
    ''' </summary>
    Protected sSyain_Value As String = String.Empty
    Protected sNameSei_Value As String = String.Empty
    Protected sNameMei_Value As String = String.Empty
    Protected iCompetence_Value As String = String.Empty
    Protected sEMail_Value As String = String.Empty
    Protected sBusho_Value As String = String.Empty
    Protected sKanriID_Value As String = String.Empty
    Protected sHiKanriID_Value As String = String.Empty
    Protected iRecvAplyMail_Value As String = String.Empty

    'メニューへ戻るの際には必要（OGMから）
    Protected rowCount As Integer = 0
    ''' <summary>
    ''' Created on the first setHiddenPK call and reused for every later row of the same page.
    ''' </summary>
    Protected dbMSD As clsMSDTable = Nothing
#End Region


#Region "mainProc(他クラスからの呼び出し）"
    ''' <summary>
    ''' setBackURL and setBackValue run before the list is built. Every template change goes through
    ''' setReplace_Value with a %name% placeholder.
    ''' </summary>
    Public Overrides Sub mainProc()

        HTMLFileName = "Edit_ListADM.html" '表示するHTML

        '戻り値処理チェック
        'チェック処理後、該当IDを戻り値として変数に格納
        setBackURL()

        'データを戻り値を格納
        setBackValue()

        'No.B-No.003-20130121 START
        isNoHikanriID()
        'No.B-No.003-20130121 END

        '一覧情報設定
        setReplace_Value("%loginSyainNo%", dc_loginADM(sSyainNo))
        ' The login's employee number and organization are exposed to the template for client-side
        ' use.
        setReplace_Value("%loginOrgaID%", dc_loginADM(ADM.sOrgaID))

        ' Each column spec has four strings: the column name, the header placeholder, a display
        ' code and the alignment. Make_LINE and Make_View read them by index. Code "0" is plain,
        ' "1" hides the column on small screens, "2" marks it noaction, and "3" does both.
        Dim listItem As New List(Of String)
        Dim columnList As New List(Of List(Of String))

        ' listItem is reused, so each spec is added as a new copy. Adding listItem itself would
        ' leave every entry pointing at one list that is cleared and refilled.
        listItem.Clear()
        listItem.AddRange(New String() {sSyainNo, "%Edit_str_SyainNo%", "0", clsCommon.htmlPosition.left})
        columnList.Add(New List(Of String)(listItem))
        listItem.Clear()
        ' The sNameSei cell shows family and given name together. valueConvertTableData reads
        ' sNameMei from the same row, so sNameMei needs no column of its own.
        listItem.AddRange(New String() {sNameSei, "%Edit_str_Name%", "0", clsCommon.htmlPosition.left})
        columnList.Add(New List(Of String)(listItem))
        listItem.Clear()
        ' The stored competence number is shown as a name through clsCommon.getCompName. Code "1"
        ' hides this column on small screens.
        listItem.AddRange(New String() {iCompetence, "%Edit_str_Competence%", "1", clsCommon.htmlPosition.center})
        columnList.Add(New List(Of String)(listItem))
        listItem.Clear()
        ' action_Create has no table column behind it. Make_LINE still renders it because the name
        ' contains "action", and valueConvertTableData turns it into an edit button.
        listItem.AddRange(New String() {"action_Create", "%Common_str_Select%", "2", clsCommon.htmlPosition.center})
        columnList.Add(New List(Of String)(listItem))

        '一覧表示
        Make_ListHTML(tableNameList.ADM, columnList, Nothing, 1, 0)

        'メニューへの戻り値（編集モード）
        Dim returnScript As String = ""
        '0:一般ユーザ
        If _dc_loginADM(iCompetence).Equals("0") Then
            ' For competence 0 the script opens the card edit page directly, and the back link
            ' points to the MSD list with lPrintSide=0. For every other level the script stays
            ' empty.
            returnScript = "editMSD(0);" ' 'MSD編集ページを表示
            setReplace_Value("%BACK_URL%", "Edit_ListMSD.aspx?lPrintSide=0")
        End If

        ' Set in every case, so the placeholder is replaced by an empty string when no redirect is
        ' wanted.
        setReplace_Value("%REDIRECTSCRIPT%", returnScript)

    End Sub
#End Region


    'No.B-No.003-20130121 START
#Region "管理ID利用(ON/OFF)"
    ''' <summary>
    ''' Reads NOHIKANRIIDMODE from the settings XML. Only the exact value "ON" wraps the
    ''' management-ID parts of the template in an HTML comment; any other value leaves them visible.
    ''' </summary>
    Private Sub isNoHikanriID()
        '管理IDの部分を隠す

        Dim StrValue As String = clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE)

        '管理ID利用フラグが"ON"だった場合では、管理ID関連項目を表示しない
        If StrValue = "ON" Then
            CMOS = "<!-- "
            CMOE = " -->"
        Else
            CMOS = ""
            CMOE = ""
        End If
        setReplace_Value("%CMOS%", CMOS)
        setReplace_Value("%CMOE%", CMOE)

    End Sub
#End Region
    'No.B-No.003-20130121 END

#Region "戻り値を格納"
    ''' <summary>
    ''' Each value is HTML-encoded first and then checked case-insensitively for three substrings. A
    ''' match logs the value and empties it, so the form comes back blank for that field.
    ''' </summary>
    Protected Overrides Sub setBackValue()


        '入力エリア以外の戻り値を設定
        sSyain_Value = HttpUtility.HtmlEncode(Me(sSyainNo))
        sNameSei_Value = HttpUtility.HtmlEncode(Me(sNameSei))
        sNameMei_Value = HttpUtility.HtmlEncode(Me(sNameMei))
        iCompetence_Value = HttpUtility.HtmlEncode(Me(iCompetence))
        sEMail_Value = HttpUtility.HtmlEncode(Me(sEMail))
        sBusho_Value = HttpUtility.HtmlEncode(Me(sBusho))
        sKanriID_Value = HttpUtility.HtmlEncode(Me(sKanriID))
        sHiKanriID_Value = HttpUtility.HtmlEncode(Me(sHiKanriID))
        iRecvAplyMail_Value = HttpUtility.HtmlEncode(Me(iRecvAplyMail))


        ' The check is a plain substring match, not a whole-word match. For example, a department
        ' "Scripture" lowercases to "scripture", which contains "script", so it is emptied.
        Dim listXSS As New List(Of String)

        listXSS.Add("script")
        listXSS.Add("onmouseover")
        listXSS.Add("alert")

        ' Because encoding happens first, the words are matched in the encoded text. A value
        ' emptied in one pass stays empty in the later passes.
        For i = 0 To listXSS.Count - 1
            If sSyain_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sSyain_Value & "]")
                sSyain_Value = ""
            End If

            If sNameSei_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sNameSei_Value & "]")
                sNameSei_Value = ""
            End If

            If sNameMei_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sNameMei_Value & "]")
                sNameMei_Value = ""
            End If

            If iCompetence_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & iCompetence_Value & "]")
                iCompetence_Value = ""
            End If

            If sEMail_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sEMail_Value & "]")
                sEMail_Value = ""
            End If

            If sBusho_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sBusho_Value & "]")
                sBusho_Value = ""
            End If

            If sKanriID_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sKanriID_Value & "]")
                sKanriID_Value = ""
            End If

            If sHiKanriID_Value.ToLower.Contains(listXSS(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sHiKanriID_Value & "]")
                sHiKanriID_Value = ""
            End If


        Next



        setReplace_Value("%sSyain_Value%", sSyain_Value)
        setReplace_Value("%sNameSei_Value%", sNameSei_Value)
        setReplace_Value("%sNameMei_Value%", sNameMei_Value)
        setReplace_Value("%iCompetence_Value%", iCompetence_Value)
        setReplace_Value("%sEMail_Value%", sEMail_Value)
        setReplace_Value("%sBusho_Value%", sBusho_Value)
        setReplace_Value("%sKanriID_Value%", sKanriID_Value)
        setReplace_Value("%sHiKanriID_Value%", sHiKanriID_Value)
        setReplace_Value("%iRecvAplyMail_Value%", iRecvAplyMail_Value)

        Dim copy_sOrgaID As String = ""
        Dim copy_sSyainNo As String = ""
        Dim copy_sMeishiNo As String = ""
        Dim copy_lPrintSide As String = ""
        Dim copy_lKigawari As String = ""

        ' Copy values come from the request only when the EditFormCopyNew setting is "ON" and the
        ' login organization's iMSDListCopyNew is "1". Otherwise the five placeholders get empty
        ' strings.
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormCopyNew).Equals("ON") AndAlso _dc_loginOGM(OGM.iMSDListCopyNew) = "1" Then
            copy_sOrgaID = Me("Copy_sOrgaID")
            copy_sSyainNo = Me("Copy_sSyainNo")
            copy_sMeishiNo = Me("Copy_sMeishiNo")
            copy_lPrintSide = Me("Copy_lPrintSide")
            copy_lKigawari = Me("Copy_lKigawari")
        End If

        ' Copy values are HTML-encoded here, at substitution time, not when they are read.
        setReplace_Value("%Copy_sOrgaID%", HttpUtility.HtmlEncode(copy_sOrgaID))
        setReplace_Value("%Copy_sSyainNo%", HttpUtility.HtmlEncode(copy_sSyainNo))
        setReplace_Value("%Copy_sMeishiNo%", HttpUtility.HtmlEncode(copy_sMeishiNo))
        setReplace_Value("%Copy_lPrintSide%", HttpUtility.HtmlEncode(copy_lPrintSide))
        setReplace_Value("%Copy_lKigawari%", HttpUtility.HtmlEncode(copy_lKigawari))
    End Sub
#End Region

    ' No.B-No.019-20130603 START
#Region "List作成"

#Region "DBデータ編集"
    ''' <summary>
    ''' Returns the HTML for one column of one row. Every result is trimmed before return, except
    ''' sNameMei, which returns an empty string early because its text is already part of the
    ''' sNameSei cell.
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ByVal ColumnName As String, ByVal row As DataRow) As String
        Dim strReturn As String = ""
        Dim sData As String = ""

        Select Case ColumnName
            ' Each part passes through clsCommon.DBNull2String, and the parts are joined without a
            ' separator before encoding. For example, sNameSei "Yamada" and sNameMei "Taro" give
            ' "YamadaTaro".
            Case sNameSei
                'No.B-No.003-20130121 START
                '名前
                sData = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)) & clsCommon.DBNull2String(row(sNameMei)))
                'No.B-No.003-20130121 END

            Case sNameMei
                Return strReturn
                'No.B-No.003-20130121 START
            Case iCompetence
                ' Integer.Parse throws when the stored text is not an integer.
                sData = clsCommon.getCompName(Integer.Parse(clsCommon.DBNull2String(row(ColumnName))))
            ' rowCount numbers the buttons 0, 1, 2 and so on in render order, so editMSD receives
            ' the row's position on the page. This holds because action_Create appears once per
            ' row in the spec.
            Case "action_Create"
                '編集ボタン作成
                sData &= "<button type=""button"" name=""btnEdit"" class=""center edit btn btn-primary btn-sm"" id=""btnEdit"" onclick=""JavaScript:editMSD('" & rowCount.ToString() & "');"" />" & vbCrLf
                sData &= vbTab & "<span class=""icon-pencil""></span>"
                sData &= "</button>" & vbCrLf
                rowCount += 1
                'No.B-No.003-20130121 END

            Case Else

                ' Any other column is shown as its text value, HTML-encoded.
                sData = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))

        End Select

        sData = sData.Trim()
        strReturn = sData
        Return strReturn

    End Function
#End Region

#Region "hiddenタグ(PK)をセット"
    ''' <summary>
    ''' Writes one hidden input per primary key, then lPrintSide and lKigawari fixed at "0", and
    ''' finally an empty sMeishiNo. Each key value is encrypted with cKey and URI-escaped.
    ''' </summary>
    Protected Overrides Function setHiddenPK(ByVal primarykeys As List(Of String), ByVal row As DataRow) As String

        Dim sboOutput As String = "" 'TR~/TR

        For Each pk As String In primarykeys
            sboOutput &= "<INPUT TYPE=""hidden"" NAME=""" & pk & """ value=""" & Uri.EscapeUriString(cKey.EncryptString(row(pk).ToString)) & """>" & vbCrLf

        Next

        ' PrintSide 両面印刷 ＝ 0
        sboOutput &= "<INPUT TYPE=""hidden"" NAME=""lPrintSide"" value=""" & Uri.EscapeUriString(cKey.EncryptString("0")) & """>" & vbCrLf

        ' Kigawari 切り替え前 ＝ 0
        sboOutput &= "<INPUT TYPE=""hidden"" NAME=""lKigawari"" value=""" & Uri.EscapeUriString(cKey.EncryptString("0")) & """>" & vbCrLf


        If IsNothing(dbMSD) Then
            dbMSD = New clsMSDTable("", DBConnection)
        End If

        '配列の作成
        Dim dcTemp As New Dictionary(Of String, String)
        dcTemp.Add(MSD.sOrgaID, _dc_loginADM(ADM.sOrgaID))
        dcTemp.Add(MSD.sSyainNo, row(MSD.sSyainNo))
        dcTemp.Add(MSD.lPrintSide, "0")
        dcTemp.Add(MSD.lKigawari, "0")

        ' sMeishiNo は空白で設定
        sboOutput &= "<INPUT TYPE=""hidden"" NAME=""sMeishiNo"" value=""""" & ">" & vbCrLf

        ' The extra line break adds to the one from AppendLine in Make_LINE.
        Return sboOutput & vbCrLf

    End Function
#End Region

#Region "一覧作成"

    ''' <summary>
    ''' Writes two table rows for each data row. The first has one td per spec column followed by
    ''' the hidden keys. The second is a full-width row holding an empty inner-data div.
    ''' </summary>
    Public Overrides Function Make_LINE(ByVal dbList As clsDataTable, ByVal ViewColumnList As List(Of List(Of String)), Optional ByVal ViewInnerColumnDictionary As Dictionary(Of String, String) = Nothing, Optional ByVal boxState As Integer = 1) As String

        Dim sboLine As New System.Text.StringBuilder
        Dim primarykeys As List(Of String) = dbList.GetTableKey()
        Dim listNo As Integer = 1

        For Each row As DataRow In dbList.TableValue.Rows


            sboLine.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf) ' アイテムを開始する場合は<tr>


            For Each viewColumn As List(Of String) In ViewColumnList

                Dim ColumnName As String = viewColumn(0)
                Dim ColumnNameString As String = viewColumn(1)
                ' Display codes map to CSS classes: "1" adds hidden-sp, "2" adds noaction, "3"
                ' adds both, and "0" adds neither.
                Dim classhidden As Boolean = viewColumn(2).Equals("1")
                Dim classListAction As Boolean = viewColumn(2).Equals("2")
                Dim Position As String = viewColumn(3)
                Dim PK As String = String.Empty

                If (viewColumn(2).Equals("3")) Then
                    classhidden = True
                    classListAction = True
                End If

                ' The fifth spec element is optional. With a four-item spec the index throws, the
                ' exception is caught, and PK stays empty.
                Try
                    PK = viewColumn(4)
                Catch ex As Exception

                End Try

                ' A column is rendered when the table has it or its name contains "action". Any
                ' other name is only logged.
                If (dbList.GetColumns.Contains(ColumnName) Or ColumnName.Contains("action")) Then
                    Dim DBtoString As String = valueConvertTableData(ColumnName, row)

                    sboLine.Append(clsCommon.gTab(7) & "<td")
                    ' The class attribute holds the alignment, followed by hidden-sp and/or
                    ' noaction according to the display code.
                    sboLine.Append(" class=""" & Position)
                    '隠しタグ
                    If classhidden = True Then sboLine.Append(" hidden-sp")
                    If classListAction = True Then sboLine.Append(" noaction")
                    sboLine.Append("""")
                    ' data-label repeats the column's header text next to each cell.
                    sboLine.Append(" data-label=""" & ColumnNameString & """" & ">" & DBtoString & "</td>" & vbCrLf)
                Else
                    clsLog.Debug(ColumnName & "はDB" & dbList.TableName & "に存在しないカラムです。")
                End If
            Next

            ' PKの設定
            sboLine.AppendLine(setHiddenPK(primarykeys, row))

            sboLine.Append(clsCommon.gTab(6) & "</tr>" & vbCrLf)
            sboLine.Append(clsCommon.gTab(6) & "<tr>" & vbCrLf)
            ' COLSPAN 12 makes the inner row span the table.
            sboLine.Append(clsCommon.gTab(7) & "<td COLSPAN=""12"">" & vbCrLf)
            sboLine.Append(clsCommon.gTab(8) & "<div class=""inner-data inner-browse""></div>" & vbCrLf)
            sboLine.Append(clsCommon.gTab(7) & "</td>" & vbCrLf)
            sboLine.Append(clsCommon.gTab(6) & "</tr>" & vbCrLf)


        Next

        Return sboLine.ToString

    End Function
#End Region

#Region "VIEW作成"
    ''' <summary>
    ''' Writes one th per spec, and only code "1" gets hidden-sp here. A trailing empty th gets
    ''' shown-sp unless isInner is set, and the result replaces %LIST_VIEW%.
    ''' </summary>
    Public Overrides Sub Make_View(ByVal ViewColumnList As List(Of List(Of String)), isInner As Boolean, Optional ByVal boxState As Integer = 1)

        Dim sboView As New System.Text.StringBuilder

        For Each viewColumn As List(Of String) In ViewColumnList

            sboView.Append(clsCommon.gTab(7) & "<th")
            If viewColumn(2).Equals("1") Then sboView.Append(" class=""hidden-sp""")
            sboView.Append(">" & viewColumn(1) & "</th>" & vbCrLf)

        Next
        sboView.Append(clsCommon.gTab(7) & "<th")
        If Not isInner Then
            sboView.Append(" class=""shown-sp""")
        End If
        sboView.Append("><br></th>")

        setReplace_Value("%LIST_VIEW%", sboView.ToString())

    End Sub
#End Region

#End Region
    ' No.B-No.019-20130603 END

End Class
