Imports System.Text

''' <summary>
''' Edit page for one KyotenMasterTable record. mainProc checks the device and the login's
''' competence, then calls GetInputValues to read the request into the fields below. MakeHTML fills
''' the template placeholders from posted values or from the stored row, and BACKURL_set picks the
''' back-button target. MakeHTML, MakeParentTree and BACKURL_set all read fields that GetInputValues
''' sets, so GetInputValues must run first.
''' </summary>
Public Class KyotenMaster_Edit
    Inherits Edit_PageBase

    ''' <summary>
    ''' The search conditions (IsFirstTime, keySide, keyType, keyText, keyDisplay) are only echoed
    ''' back into the page as encoded %KEY...% placeholders. paramIsFirstTime also chooses the back
    ''' URL.
    ''' </summary>
    Private paramIsFirstTime As String = String.Empty
    Private paramKeySide As String = String.Empty
    Private paramKeyType As String = String.Empty
    Private paramKeyText As String = String.Empty
    Private paramKeyDisplay As String = String.Empty
    ''' <summary>
    ''' Key of the edited record. In update mode, sID and iSide select the row together with the
    ''' login's organisation ID.
    ''' </summary>
    Private paramID As String = String.Empty
    Private paramSide As String = String.Empty

    ''' <summary>
    ''' Holds "I" when Edit_Mode is empty, otherwise the posted value. The value "U" makes MakeHTML
    ''' load the stored row and makes MakeParentTree read that row's parent ID.
    ''' </summary>
    Private editMode As String = String.Empty
    ''' <summary>
    ''' Holds the single row shown on the page and is created in MakeHTML. MakeParentTree reads
    ''' Rows(0) from it in update mode, so the table must already hold a row when the trees are
    ''' built.
    ''' </summary>
    Private EditString As clsDataTable

    Protected BACK_URL As String = String.Empty
    ''' <summary>
    ''' 初期表示処理
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start", Nothing)

        ' Template whose placeholders are filled by the setReplace_Value calls in this class.
        Me.HTMLFileName = "KyotenMaster_Edit.html"

        ' A mobile request goes to the mobile error handling, and nothing else on the page is
        ' built.
        If (isMobile() = True) Then
            Call mobileError()
            Exit Sub
        End If

        '　起動権限を持っていない、もしくは選択できない権限なら、
        Dim isCompeError As Boolean = False

        Try

            ' The competence in the login's ADM record decides access. ippan, shonin and
            ' dairiShinsei are refused, and kanri and dairiKanri pass only when the organisation's
            ' iKyotenMasterFlg is "1". A value in none of these cases leaves the flag False. Any
            ' exception while parsing or reading these items lands in the Catch and counts as no
            ' permission.
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    isCompeError = True
                Case clsCommon.iCompetence.shonin
                    isCompeError = True
                Case clsCommon.iCompetence.kanri,
                         clsCommon.iCompetence.dairiKanri
                    If Not (dc_loginOGM.Item(OGM.iKyotenMasterFlg).Equals("1")) Then
                        isCompeError = True
                    End If
                Case clsCommon.iCompetence.dairiShinsei
                    isCompeError = True
            End Select

        Catch ex As Exception
            isCompeError = True
        End Try
        If (isCompeError = True) Then
            notCompetenceError()
        End If
        'パラメータの取得処理
        Call GetInputValues()
        'HTML作成処理
        Call MakeHTML()
        Call BACKURL_set()
        clsLog.Debug("mainProc end", Nothing)
    End Sub

    ''' <summary>
    ''' パラメータ読み込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetInputValues()
        clsLog.Debug("GetInputValues start", Nothing)
        paramIsFirstTime = Me.Item("IsFirstTime")
        paramKeySide = Me.Item("keySide")
        paramKeyType = Me.Item("keyType")
        paramKeyText = Me.Item("keyText")
        paramKeyDisplay = Me.Item("keyDisplay")
        clsLog.Debug("IsFirstTime = " & paramIsFirstTime, Nothing)
        clsLog.Debug("keySide = " & paramKeySide, Nothing)
        clsLog.Debug("keyType = " & paramKeyType, Nothing)
        clsLog.Debug("keyText = " & paramKeyText, Nothing)
        clsLog.Debug("keyDisplay = " & paramKeyDisplay, Nothing)

        ' sID and iSide of the record; they are used as the select key only in update mode.
        paramID = Me.Item(KyotenMasterTable.sID)
        paramSide = Me.Item(KyotenMasterTable.iSide)
        clsLog.Debug("lID = " & paramID, Nothing)

        ' 引数から編集モードを取得
        editMode = IIf(Me.Item("Edit_Mode").Equals(""), "I", Me.Item("Edit_Mode"))
        ' This logs the raw Edit_Mode, so an empty value shows here even though editMode has
        ' already become "I".
        clsLog.Debug("Edit_Mode = " & Me.Item("Edit_Mode"), Nothing)
        clsLog.Debug("GetInputValues end", Nothing)
    End Sub

    ''' <summary>
    ''' HTML作成処理
    ''' </summary>
    Private Sub MakeHTML()
        clsLog.Debug("MakeHTML start", Nothing)
        Dim strItemDDL As String = String.Empty
        Dim strID As String = String.Empty

        ' Defaults for a new record: the Omote side, type "0", sort 0 and empty texts. They stay
        ' in effect when neither posted input nor update mode supplies a row.
        Dim iSide As Integer = clsCommon.PrintSide.Omote
        Dim sType As String = "0"
        Dim lSort As Integer = 0
        Dim sDisplay As String = String.Empty
        Dim sText As String = String.Empty
        Dim selectItemHTML As String = String.Empty
        ' Address and phone values keyed by tblAddMaster column names. Every key is added with ""
        ' first, because the Dictionary indexer throws on a missing key and the placeholders at
        ' the end read all eleven keys even in insert mode.
        Dim sArray As New Dictionary(Of String, String)

        sArray.Add(tblAddMaster.sAddressNm1, "")
        sArray.Add(tblAddMaster.sYubin1, "")
        sArray.Add(tblAddMaster.sAddressA1, "")
        sArray.Add(tblAddMaster.sAddressB1, "")
        sArray.Add(tblAddMaster.sAddressC1, "")
        sArray.Add(tblAddMaster.sTelA1, "")
        sArray.Add(tblAddMaster.sTelB1, "")
        sArray.Add(tblAddMaster.sFax1, "")
        sArray.Add(tblAddMaster.sTelFaxD1, "")
        sArray.Add(tblAddMaster.sTelFaxE1, "")
        sArray.Add(tblAddMaster.sTelFaxF1, "")


        ' This only binds the table name to the connection. Rows arrive later, either from posted
        ' values or from DBSelect.
        EditString = New clsDataTable(KyotenMasterTable.tableName, DBConnection)

        '拠点ID
        Call set_KyotenID()

        ' When sessionFlg is set, the form is rebuilt from request values. One new row gets
        ' Me.Item(colName) for every column of the table, so Rows(0) below is that posted row, not
        ' a database row.
        If (sessionFlg = True) Then
            '入力値をデータセット
            Dim rowData As DataRow = EditString.TableValue.NewRow()
            For Each colName As String In EditString.GetColumns()
                rowData.Item(colName) = Me.Item(colName)
            Next
            EditString.TableValue.Rows.Add(rowData)

            strID = EditString.TableValue.Rows(0)(KyotenMasterTable.sID)
            sType = EditString.TableValue.Rows(0)(KyotenMasterTable.sType)
            ' Display and remark texts are HTML-encoded once, here. The address values stay raw in
            ' sArray and are encoded only when placed into the template, so nothing is encoded
            ' twice.
            sDisplay = System.Net.WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(KyotenMasterTable.sDisplay))
            sText = System.Net.WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(KyotenMasterTable.sText))
            ' iSide and lSort take the Object row values by implicit conversion to Integer. A
            ' posted value that cannot convert throws at this point.
            iSide = EditString.TableValue.Rows(0)(KyotenMasterTable.iSide)
            lSort = EditString.TableValue.Rows(0)(KyotenMasterTable.lSort)
            sArray(tblAddMaster.sAddressNm1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressNm1))
            sArray(tblAddMaster.sYubin1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sYubin1))
            sArray(tblAddMaster.sAddressA1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressA1))
            sArray(tblAddMaster.sAddressB1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressB1))
            sArray(tblAddMaster.sAddressC1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressC1))
            sArray(tblAddMaster.sTelA1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelA1))
            sArray(tblAddMaster.sTelB1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelB1))
            sArray(tblAddMaster.sFax1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sFax1))
            sArray(tblAddMaster.sTelFaxD1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelFaxD1))
            sArray(tblAddMaster.sTelFaxE1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelFaxE1))
            sArray(tblAddMaster.sTelFaxF1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelFaxF1))

        Else

            '更新モードの場合項目の取得
            If (editMode = "U") Then
                clsLog.Debug("KyotenMasterTableテーブル読み込み start", Nothing)
                ' The select key is the login's organisation ID plus the posted sID and iSide.
                ' This limits the lookup to rows of the login's own organisation.
                Dim keyStr As New Dictionary(Of String, String)
                keyStr.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                keyStr.Add(KyotenMasterTable.sID, paramID)
                keyStr.Add(KyotenMasterTable.iSide, paramSide)

                ' The where text built from the key goes straight to DBSelect, which fills
                ' EditString.TableValue.
                selectItemHTML = EditString.createWhere(keyStr, False, True, True, False)
                EditString.DBSelect(selectItemHTML, "", "", Nothing, 0, True)

                ' When no row matches, the user is redirected to the error page with message
                ' %KyotenMaster_Msg_Err003% and the search page as the return target, and the rest
                ' of the page is not built.
                If EditString.TableValue.Rows.Count = 0 Then

                    clsLog.Debug("KyotenMasterテーブル読み込み(対象データなし) end", Nothing)

                    Response.Redirect(clsWebCommon.SendErrPage("%KyotenMaster_Msg_Err003%", "KyotenMaster_Search.aspx", Nothing, Nothing, "", ""))
                    Exit Sub
                End If

                clsLog.Debug("KyotenMasterテーブル読み込み end", Nothing)

                strID = EditString.TableValue.Rows(0)(KyotenMasterTable.sID)
                sType = EditString.TableValue.Rows(0)(KyotenMasterTable.sType)
                sDisplay = System.Net.WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(KyotenMasterTable.sDisplay))
                sText = System.Net.WebUtility.HtmlEncode(EditString.TableValue.Rows(0)(KyotenMasterTable.sText))
                iSide = EditString.TableValue.Rows(0)(KyotenMasterTable.iSide)
                lSort = EditString.TableValue.Rows(0)(KyotenMasterTable.lSort)
                sArray(tblAddMaster.sAddressNm1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressNm1))
                sArray(tblAddMaster.sYubin1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sYubin1))
                sArray(tblAddMaster.sAddressA1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressA1))
                sArray(tblAddMaster.sAddressB1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressB1))
                sArray(tblAddMaster.sAddressC1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sAddressC1))
                sArray(tblAddMaster.sTelA1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelA1))
                sArray(tblAddMaster.sTelB1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelB1))
                sArray(tblAddMaster.sFax1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sFax1))
                sArray(tblAddMaster.sTelFaxD1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelFaxD1))
                sArray(tblAddMaster.sTelFaxE1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelFaxE1))
                sArray(tblAddMaster.sTelFaxF1) = clsCommon.DBNull2String(EditString.TableValue.Rows(0)(KyotenMasterTable.sTelFaxF1))

            End If

        End If

        '表裏ラジオボタン
        setReplace_Value("%sidevalue_0%", IIf(iSide = clsCommon.PrintSide.Omote, "CHECKED", ""))
        ' One radio gets CHECKED when iSide equals Omote or Ura. Any other value leaves both
        ' unchecked.
        setReplace_Value("%sidevalue_1%", IIf(iSide = clsCommon.PrintSide.Ura, "CHECKED", ""))

        '表示順
        setReplace_Value("%SORTVALUE%", lSort)
        '表示名
        setReplace_Value("%DISPLAYVALUE%", sDisplay)
        '備考
        setReplace_Value("%TEXTVALUE%", sText)

        ' The organisation ID always comes from the login, never from the request.
        setReplace_Value("%ORGAID%", System.Net.WebUtility.HtmlEncode(_dc_loginOGM(OGM.sOrgaID)))

        ' strID stays empty for a new record without posted input. In non-insert modes,
        ' set_KyotenID emits markup that itself contains the text %IDVALUE%, the same placeholder
        ' name replaced here.
        setReplace_Value("%IDVALUE%", System.Net.WebUtility.HtmlEncode(strID))

        '拠点項目DDL
        strItemDDL = clsCommon.Make_KyotenMasterItemDDL(sType, True)
        ' Item-type dropdown markup with sType preselected; sType is "0" for a new record.
        setReplace_Value("%DBNAME%", strItemDDL)

        '郵便番号をここに入れる
        setReplace_Value("%ADDNAMEVALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sAddressNm1)))
        ' HttpUtility encodes these values because sArray holds them raw. The six TEL placeholders
        ' map in order to sTelA1, sTelB1, sFax1, sTelFaxD1, sTelFaxE1 and sTelFaxF1.
        setReplace_Value("%YUBINVALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sYubin1)))
        setReplace_Value("%ADD1VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sAddressA1)))
        setReplace_Value("%ADD2VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sAddressB1)))
        setReplace_Value("%ADD3VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sAddressC1)))
        setReplace_Value("%TEL1VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sTelA1)))
        setReplace_Value("%TEL2VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sTelB1)))
        setReplace_Value("%TEL3VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sFax1)))
        setReplace_Value("%TEL4VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sTelFaxD1)))
        setReplace_Value("%TEL5VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sTelFaxE1)))
        setReplace_Value("%TEL6VALUE%", Web.HttpUtility.HtmlEncode(sArray(tblAddMaster.sTelFaxF1)))

        'フォーカス設定
        Call set_FocusOnload()

        '条件指定での遷移だったかフラグを保持
        setReplace_Value("%KEYISFIRSTTIME%", System.Net.WebUtility.HtmlEncode(paramIsFirstTime))
        ' The search keys are written back encoded so that they survive into the next request.
        setReplace_Value("%KEYSIDEVALUE%", System.Net.WebUtility.HtmlEncode(paramKeySide))
        setReplace_Value("%KEYTYPEVALUE%", System.Net.WebUtility.HtmlEncode(paramKeyType))
        setReplace_Value("%KEYTEXTVALUE%", System.Net.WebUtility.HtmlEncode(paramKeyText))
        setReplace_Value("%KEYDISPLAYVALUE%", System.Net.WebUtility.HtmlEncode(paramKeyDisplay))

        ' editMode ("I", or whatever was posted) is written into the page as %MODE%.
        setReplace_Value("%MODE%", System.Net.WebUtility.HtmlEncode(editMode))

        '自身のIDを埋め込んでおく
        setReplace_Value("%PARENT_OMOTE%", MakeParentTree(clsCommon.PrintSide.Omote, strID))
        ' Both side trees are always built, each from its own side's rows. strID is passed so that
        ' the edited record and every row below it get no radio, which stops a record from being
        ' given itself or one of its descendants as parent. An empty strID gives every row a
        ' radio.
        setReplace_Value("%PARENT_URA%", MakeParentTree(clsCommon.PrintSide.Ura, strID))

        setReplace_Value("%PARENTSTYLEOMOTE%", IIf(iSide = clsCommon.PrintSide.Omote, "display:block", "display:none"))
        ' Only the tree for the record's current side is visible. When iSide is neither Omote nor
        ' Ura, both trees are hidden.
        setReplace_Value("%PARENTSTYLEURA%", IIf(iSide = clsCommon.PrintSide.Ura, "display:block", "display:none"))

        clsLog.Debug("MakeHTML end", Nothing)
    End Sub

    ''' <summary>
    ''' フォーカス設定
    ''' </summary>
    Protected Sub set_FocusOnload()

        ' Insert mode focuses the sID text box, which is editable only in that mode (see
        ' set_KyotenID). Other modes focus the lSort field.
        If isMode_I Then
            Call setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", KyotenMasterTable.sID)

        Else
            Call setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", KyotenMasterTable.lSort)
        End If
    End Sub

    ''' <summary>
    ''' 親ID設定ツリー作成
    ''' </summary>
    ''' <returns>リストのHtmlTag</returns>
    Public Function MakeParentTree(ByVal iSide As Integer, ByVal sOwnID As String) As String
        ' Renders all records of one side for the login's organisation as a nested table: a "not
        ' selected" row first, then each root (sParentID is "") followed by its descendants from
        ' makeChildTree. Every radio is named sParentID plus the side, so each side forms its own
        ' radio group, and the edited record's stored parent is pre-checked.
        clsLog.Debug("MakeParentTree start " & "iSide=" & iSide & " sOwnID=" & sOwnID, Nothing)
        Dim returnVal As String
        Dim checkedTxt As String = ""
        Dim parentName As String
        Dim bParentList As Boolean
        Dim generateTree As StringBuilder
        Dim rowCount As Integer
        Dim strSql As String
        Dim strEditParentID As String = ""

        Dim dbList As clsDataTable = New clsDataTable(KyotenMasterTable.tableName, DBConnection)
        ' Only update mode reads the current parent ID, from the row MakeHTML put in EditString.
        ' In other modes strEditParentID stays "", so the "not selected" radio is the checked one.
        If editMode = "U" Then
            strEditParentID = EditString.TableValue.Rows(0)(KyotenMasterTable.sParentID)
        End If


        clsLog.Debug("KyotenMasterTableテーブル読み込み start", Nothing)

        Dim key As New Dictionary(Of String, String)
        ' Every row of this organisation and side is loaded once. All later parent and child
        ' lookups run DataTable.Select on this in-memory copy, with no further queries.
        key.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        key.Add(KyotenMasterTable.iSide, CStr(iSide))
        strSql = dbList.createWhere(key, False, True, True, False)
        dbList.DBSelect(strSql, "", "", Nothing, 0, True)
        generateTree = New StringBuilder

        generateTree.AppendLine(clsCommon.gTab(1) & "<div class=""table-responesive"">")
        generateTree.AppendLine(clsCommon.gTab(1) & "<table class=""tblData tblNest"">")
        ' rowCount is the indentation depth passed to clsCommon.gTab: it rises after each opening
        ' tag and falls after each closing one. Worked: <tbody> at 1, <tr> at 2, <td> at 3,
        ' content at 4, then </td> at 3 and </tr> at 2.
        rowCount = 1
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "<tbody>")
        rowCount += 1

        ' The "not selected" row uses id "0" and data-nest 0. Its radio value is "" and is checked
        ' when there is no current parent.
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "<tr class=""visibleItem"" id = ""0"" data-nest=""0"" name=""parentTr"">")
        rowCount += 1
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "<td>")
        rowCount += 1
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "<span class=""accordion icon-triangle-right""></span>")
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "<input type=""radio"" name=""sParentID" & iSide & """ value="""" " & IIf(strEditParentID = "", "CHECKED", "") & ">" & "%KyotenMaster_List_str_NotSelect%" & "<br>")
        rowCount -= 1
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "</td>")
        rowCount -= 1
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "</tr>")

        For Each row As DataRow In dbList.TableValue.Select("sParentID = ''")
            ' Label text is the type name from clsCommon.getGenkoMasterDBItem, a colon, then the
            ' encoded display name. The label appears whether or not the row gets a radio.
            parentName = clsCommon.getGenkoMasterDBItem(row("sType")) & ":" & System.Net.WebUtility.HtmlEncode(row("sDisplay"))

            generateTree.AppendLine(clsCommon.gTab(rowCount) & "<tr class=""visibleItem"" id = """ & System.Net.WebUtility.HtmlEncode(row.Item(KyotenMasterTable.sID)) & """ data-nest=""0"" name=""parentTr"">")
            rowCount += 1
            generateTree.AppendLine(clsCommon.gTab(rowCount) & "<td>")
            rowCount += 1
            generateTree.AppendLine(clsCommon.gTab(rowCount) & "<span class=""accordion icon-triangle-right""></span>")

            ' bParentList becomes False only when this root is the edited record. It is passed
            ' down, so none of that record's descendants get a radio either.
            bParentList = True
            checkedTxt = IIf(row(KyotenMasterTable.sID) = strEditParentID, "CHECKED", "")
            ' sOwnID is "" for a new record, so every root gets a radio. Editing "B": the root "B"
            ' shows only its label, with no input.
            If (Not sOwnID = "") And (sOwnID = row(KyotenMasterTable.sID)) Then
                bParentList = False
            Else
                generateTree.Append(clsCommon.gTab(rowCount) & "<input class=""noaction"" type=""radio"" name=""sParentID" & iSide.ToString & """ value=""" & System.Net.WebUtility.HtmlEncode(row(KyotenMasterTable.sID)) & """ " & checkedTxt & ">")
                bParentList = True
            End If
            generateTree.AppendLine(parentName & "<br>")
            rowCount -= 1
            generateTree.AppendLine(clsCommon.gTab(rowCount) & "</td>")
            rowCount -= 1
            generateTree.AppendLine(clsCommon.gTab(rowCount) & "</tr>")

            ' The code descends only when some row names this root as its parent. The list passed
            ' down starts with the root's ID and becomes the ancestor path in makeChildTree.
            If (dbList.TableValue.Select("sParentID = '" & row(KyotenMasterTable.sID) & "'").Count > 0) Then
                Dim parentId As New List(Of String)
                parentId.Add(row(KyotenMasterTable.sID))

                ' Roots sit at nest 0, so their children start at nestNo 1. rowCount goes ByRef
                ' and comes back unchanged, because every increment inside makeChildTree is
                ' matched by a decrement.
                generateTree.AppendLine(makeChildTree(dbList, strEditParentID, parentId, 1, rowCount, sOwnID, bParentList, iSide))
            End If
        Next

        ' This returns rowCount to 1, so </tbody> lines up with <tbody>.
        rowCount -= 1
        generateTree.AppendLine(clsCommon.gTab(rowCount) & "</tbody>")

        generateTree.AppendLine(clsCommon.gTab(1) & "</table>")
        generateTree.AppendLine(clsCommon.gTab(1) & "</div>")
        returnVal = generateTree.ToString()

        clsLog.Debug("MakeParentTree end", Nothing)
        Return returnVal
    End Function
    ''' <summary>
    ''' 子要素の構築
    ''' </summary>
    ''' <param name="ListString">DBテーブル</param>
    ''' <param name="EditParentID">編集中レコードの親要素</param>
    ''' <param name="listParentID">親要素の配列</param>
    ''' <param name="nestNo">階層の深さ</param>
    ''' <param name="tCount">タブカウント</param>
    ''' <param name="sOwnID">自身のsID</param>
    ''' <param name="bParentList">親要素の可否</param>
    ''' <param name="iSide">親ID設定内容</param>
    ''' <returns>NestしたHTMLタグ</returns>
    Public Function makeChildTree(ByVal ListString As clsDataTable,
                                  ByVal EditParentID As String,
                                  ByVal listParentID As List(Of String),
                                  ByVal nestNo As Integer,
                                  ByRef tCount As Integer,
                                  ByVal sOwnID As String,
                                  ByVal bParentList As Boolean,
                                  ByVal iSide As Integer) As String
        ' Renders the direct children of the last ID in listParentID, each followed by its own
        ' subtree through recursion. listParentID is the ancestor path from the root: each row
        ' gets one childItem<ID> class per ancestor and data-nest equal to nestNo, and starts
        ' hidden. Example: path [A, B] gives B's children classes childItemA and childItemB with
        ' data-nest 2.
        Dim ReturnVal As StringBuilder = New StringBuilder
        Dim ParentDr() As DataRow
        Dim Cnt = 0

        ParentDr = ListString.TableValue.Select(KyotenMasterTable.sParentID & " = '" & listParentID(listParentID.Count - 1) & "'")
        While (Cnt < ParentDr.Length)
            Dim row As DataRow = ParentDr(Cnt)
            Dim parentName As String = clsCommon.getGenkoMasterDBItem(row(KyotenMasterTable.sType)) & ":" & System.Net.WebUtility.HtmlEncode(row(KyotenMasterTable.sDisplay))
            Dim parentValue As String = ""
            Dim checkObject As String
            For Each ParentNumber As String In listParentID
                parentValue = parentValue & "childItem" & System.Net.WebUtility.HtmlEncode(ParentNumber.ToString) & " "
            Next
            ReturnVal.AppendLine(clsCommon.gTab(tCount) & "<tr class=""visibleItem " & parentValue & " "" id = """ & System.Net.WebUtility.HtmlEncode(row.Item(KyotenMasterTable.sID)) & """ style=""display:none;"" data-nest=""" & nestNo.ToString & """ name=""parentTr"">")
            tCount += 1
            ReturnVal.AppendLine(clsCommon.gTab(tCount) & "<td>")
            tCount += 1
            ' Here the accordion icon appears only on rows that have children. In MakeParentTree,
            ' every root gets the icon.
            If isChildItem(ListString, row(KyotenMasterTable.sID)) = True Then
                ReturnVal.AppendLine(clsCommon.gTab(tCount) & "<span class=""accordion icon-triangle-right""></span>")

            End If

            ' The radio is pre-checked when this row is the edited record's current parent.
            checkObject = IIf(row(KyotenMasterTable.sID) = EditParentID, "CHECKED", "")
            ' bChildList starts from the caller's flag. Once it is False (this row is the edited
            ' record, or lies below it), it stays False for the whole subtree, so none of those
            ' rows get a radio.
            Dim bChildList As Boolean = bParentList
            If (Not sOwnID = "") And (sOwnID = row(KyotenMasterTable.sID)) Then
                bChildList = False
            Else
                If bChildList = True Then
                    ReturnVal.Append(clsCommon.gTab(tCount) & "<input class=""noaction"" type=""radio"" name=""sParentID" & iSide.ToString & """ value=""" & System.Net.WebUtility.HtmlEncode(row(KyotenMasterTable.sID)) & """ " & checkObject & ">")
                End If

            End If
            ReturnVal.AppendLine(parentName & "<br>")
            tCount -= 1
            ReturnVal.AppendLine(clsCommon.gTab(tCount) & "</td>")
            tCount -= 1

            ReturnVal.AppendLine(clsCommon.gTab(tCount) & "</tr>")

            ' The recursion gets a copy of the path with this row's ID added. Because listParentID
            ' is never changed, later siblings in this loop still see the caller's path.
            If ListString.TableValue.Select("sParentID = '" & row.Item(KyotenMasterTable.sID) & "'").Count > 0 Then

                Dim ParentIDList As New List(Of String)
                ParentIDList.AddRange(listParentID.ToArray)
                ParentIDList.Add(row.Item(KyotenMasterTable.sID))
                ' tCount is raised twice and lowered twice per row, so the ByRef depth after the
                ' recursive call equals the depth before it.
                ReturnVal.AppendLine(makeChildTree(ListString, EditParentID, ParentIDList, nestNo + 1, tCount, sOwnID, bChildList, iSide))
            End If
            Cnt += 1
        End While

        Return ReturnVal.ToString()
    End Function

    ''' <summary>
    ''' 子要素があるか確認する
    ''' </summary>
    ''' <param name="dbList">DBレコードのリスト</param>
    ''' <param name="sParentID">親要素ID</param>
    ''' <returns>あり:true なし;false</returns>
    Private Function isChildItem(ByVal dbList As clsDataTable, ByVal sParentID As String) As Boolean

        ' Returns True when at least one loaded row of this side has sParentID equal to the given
        ' ID. This is the same test that the tree builders run inline with Select(...).Count.
        Dim ReturnVal As Boolean = False

        Dim row = dbList.TableValue.Select("sParentID ='" & sParentID & "'")
        If row.Count > 0 Then
            ReturnVal = True
        End If

        Return ReturnVal
    End Function

    ''' <summary>
    ''' 拠点IDの記載
    ''' </summary>
    Private Sub set_KyotenID()

        Dim strHtml As String = ""
        Dim DisableTxt As String = ""
        ' In insert mode the ID is an empty text input limited to 20 characters. Otherwise it is
        ' shown as text plus a hidden sID field, so it is posted back unchanged, and
        ' %READONLY_CLASS% gets " read-only".
        If (isMode_I) Then
            strHtml &= "<input type=""text"" class=""ime_off form-control""  MAXLENGTH=""20"" SIZE=""12"" NAME=""sID"" VALUE="""" >" & vbCrLf
        Else
            strHtml &= "%IDVALUE%" & "<INPUT TYPE=""hidden"" NAME=""sID"" VALUE=""%IDVALUE%"">" & vbCrLf
            DisableTxt = " read-only"
        End If

        setReplace_Value("%READONLY_CLASS%", DisableTxt)
        setReplace_Value("%KYOTENID%", strHtml)
    End Sub

    ''' <summary>
    ''' 戻るボタン用URL設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BACKURL_set()
        clsLog.Debug("BACKURL_set start", Nothing)

        ' IsFirstTime "1" returns to the search page. Any other value, empty included, returns to
        ' the list page.
        If paramIsFirstTime = "1" Then
            setReplace_Value("%BACK_URL%", "KyotenMaster_Search.aspx")
        Else
            setReplace_Value("%BACK_URL%", "KyotenMaster_List.aspx")
        End If

        clsLog.Debug("BACKURL_set end", Nothing)
    End Sub
End Class
