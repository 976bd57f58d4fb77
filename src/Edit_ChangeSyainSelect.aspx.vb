Imports System.Linq
Imports System.Web
Imports System.XML

Public Class Edit_ChangeSyainSelect
    Inherits ListMSD_PageBase

    ''' <summary>
    ''' Holds the first row's key values and order status, which setHiddenPK fills while the list is
    ''' built. mainProc reads it back only when exactly one row is listed, and it must exist before
    ''' Make_ListHTML runs.
    ''' </summary>
    Private dcRedirectInput As Dictionary(Of String, String)
    ''' <summary>
    ''' Backing field for errMessage. When it is still empty after a failed register,
    ''' SyainNoRegistProc shows the generic Register_PageBase_Msg_Error001 message instead.
    ''' </summary>
    Private _errMessage As String = ""

    ''' <summary>
    ''' dbValue, listValue and dcValue are filled by register and then used by register_MainProc, so
    ''' register_MainProc only works after register has loaded dbValue.
    ''' </summary>
    Protected dbValue As clsDataTable
    Protected listValue As List(Of Dictionary(Of String, String))
    Protected dcValue As Dictionary(Of String, String)

    ''' <summary>
    ''' Three guards run first: the EditChangeSyain switch must be ON, the organisation's
    ''' lEditChangeSyain must be "1", and iGaikinFlg must be "1" or "2". Any failure redirects to
    ''' the Err003 page with the order menu as the return page.
    ''' </summary>
    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Edit_ChangeSyainSelect.html"
        If Not clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        If Not _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        If Not _dc_loginOGM(OGM.iGaikinFlg).Equals("1") And Not _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        ' Mobile requests get only the mobile error page; the list is built only on the desktop
        ' branch.
        If Me.isMobile Then
            Me.mobileError()
        Else
            Dim notCompetenceF As Boolean = False
            ' Integer.Parse throws when the competence value is not numeric. Values 0 and 5, and
            ' any value not listed, block the page; 1 to 4 pass.
            Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case 0
                    '担当
                    notCompetenceF = True
                Case 1
                    '所属長
                Case 2
                    '申請者
                Case 4
                    '承認者
                Case 3
                    '管理者
                    '機能利用先が管理者では機能制限なし
                Case 5
                    'システム
                    notCompetenceF = True
                Case Else
                    '上記に該当なし（無いはず）。念のため、機能利用不可にしておく
                    notCompetenceF = True
            End Select
            If notCompetenceF = True Then
                '機能にアクセスする権限がない場合
                Me.notCompetenceError()
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
                If Me.dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) Then
                    If _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
                        If _dc_loginADM(OGM.iGaikinFlg).Equals("1") Or _dc_loginADM(OGM.iGaikinFlg).Equals("2") Then
                            'OGM.lEditChangeSyainが1でもOGM.iGaikinFlgが1か、2なら機能利用不可
                            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
                        End If
                    End If
                End If
            End If

            ' This dictionary must be created before Make_ListHTML, because setHiddenPK adds to it
            ' while rows are rendered.
            dcRedirectInput = New Dictionary(Of String, String)
            Me.reURL()
            Me.setBackValue()

            'Step01　申請の取得
            Call set_shinsei()

            '2.リストを作る。
            Dim tmp As New List(Of String)
            ' Each column spec holds four entries: column key, header label placeholder, list flag
            ' and alignment. tmp is copied into a new list every time, so clearing it does not
            ' change specs already added.
            Dim listCol As New List(Of List(Of String))

            tmp.Clear()
            tmp.AddRange(New String() {"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
            listCol.Add(New List(Of String)(tmp))

            tmp.Clear()
            tmp.AddRange(New String() {MSD.sSyainNo, "%MSD_List_str_SyainNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            listCol.Add(New List(Of String)(tmp))

            tmp.Clear()
            tmp.AddRange(New String() {MSD.sMeishiNo, "%MSD_List_str_MeishiNo%", clsCommon.ListFlg.view, clsCommon.htmlPosition.right})
            listCol.Add(New List(Of String)(tmp))

            tmp.Clear()
            tmp.AddRange(New String() {MSD.sNameSei, "%MSD_List_str_NameSei%", clsCommon.ListFlg.view, clsCommon.htmlPosition.left})
            listCol.Add(New List(Of String)(tmp))

            tmp.Clear()
            tmp.AddRange(New String() {MSD.lPrintSide, "%Edit_ListMSD_str_PrintSideType%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
            listCol.Add(New List(Of String)(tmp))

            ' The overrides in this class, valueConvertTableData and setHiddenPK, supply the cell
            ' contents and the hidden key fields here. ROWS_COUNT is read only after this call.
            Me.Make_ListHTML("MSD", listCol, Nothing, 2, 0)

            Me.setReplace_Value("%BACK_SEARCHURL%", "Edit_ChangeSyainStart.aspx")

            ' With exactly one row, the list page is replaced by JumpPagePost.html, which posts
            ' that row's keys straight to Edit.aspx. Besides the collected key fields and
            ' lOrderStatus, it always sends Edit_Mode=0, Proc_Mode=D, mode=apply,
            ' Edit_ChangeSyain_Mode=1 and backPage=Edit_ChangeSyainList.aspx.
            If ROWS_COUNT = 1 Then

                Dim linputvalue As String = ""

                For Each str As String In dcRedirectInput.Keys
                    linputvalue &= "<Input type=""hidden"" name=""" & str & """ value=""" & Me.dcRedirectInput(str) & """>"
                Next

                linputvalue &= "<input type=""hidden"" name=""Edit_Mode"" value=""0"">"
                linputvalue &= "<input type=""hidden"" name=""Proc_Mode"" value=""D""/>"
                linputvalue &= "<input type=""hidden"" name=""mode"" value=""apply"">"
                '申請中編集モード1とセット
                linputvalue &= "<input type=""hidden"" name=""Edit_ChangeSyain_Mode"" value=""1"">"
                linputvalue &= "<input type=""hidden"" name=""backPage"" value=""Edit_ChangeSyainList.aspx"">"

                Me.HTMLFileName = "JumpPagePost.html"
                Me.setReplace_Value("%URL%", "Edit.aspx")
                Me.setReplace_Value("%SINPUT%", linputvalue)
                Me.setReplace_Value("%JumpPage_Title%", "リダイレクト")

            Else
                ' With zero rows or several rows, the list itself is shown, with a back link to
                ' the change list.
                Me.setReplace_Value("%BACKURL%", "Edit_ChangeSyainList.aspx")
            End If
        End If

    End Sub

    Protected Overrides Sub setBackValue()
        ' The request's sSyainNo is HTML-encoded before it is substituted into the %sSyainNo%
        ' placeholder.
        Dim backSyainNo As String = HttpUtility.HtmlEncode(Me.Item("sSyainNo"))

        Me.setReplace_Value("%sSyainNo%", backSyainNo)

    End Sub


    Protected Sub set_shinsei()
        ' The value is a comparison fragment, == "1", inserted at %SHINSEI_VALUE% instead of a
        ' bare value.
        Dim shinsei_Value As String = " == ""1"""
        Dim shinsei_errMSG As String = "%MSD_List_Msg_Shinsei%"

        Me.setReplace_Value("%SHINSEI_VALUE%", shinsei_Value)
        Me.setReplace_Value("%SHINSEI_ERRMSG%", shinsei_errMSG)

    End Sub

    ''' <summary>
    ''' Called for each listed column of each row. On the first call it loads and caches dbMSD, the
    ''' MakeInputForm rows for the login organisation, and the two product tables. The product
    ''' tables are loaded only when iProductMasterFlg is "1" and iDirectOrder is "1" or "2".
    ''' </summary>
    Protected Overrides Function valueConvertTableData(ColumnName As String, row As DataRow) As String

        Dim returnStr As String = ""
        Dim tdStr As String = ""
        Dim otherCase As Boolean = False
        Dim errmsg As String = ""
        Dim singleCheckDic As New Dictionary(Of String, String)

        If IsNothing(dbMSD) Then
            dbMSD = New clsMSDTable("", Me.DBConnection)
        End If
        If IsNothing(dbProduct) Then
            If (_dc_loginOGM(OGM.iProductMasterFlg).Equals("1") And (_dc_loginOGM(OGM.iDirectOrder).Equals("1") Or _dc_loginOGM(OGM.iDirectOrder).Equals("2"))) Then
                dbProduct = New clsDataTable("tblProduct", Me.DBConnection)
                dbProductPTM = New clsDataTable("tblProductPTM", Me.DBConnection)

                Dim productWhere As New Dictionary(Of String, String)
                productWhere.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
                dbProduct.DBSelect(dbProduct.createWhere(productWhere, False, True, True, False), "", "", Nothing, 0, True)
                dbProductPTM.DBSelect(dbProductPTM.createWhere(productWhere, False, True, True, False), "", "", Nothing, 0, True)
            End If
        End If
        If IsNothing(Me.dbMakeInputForm) Then
            Me.dbMakeInputForm = New clsDataTable("MakeInputForm", Me.DBConnection)

            Dim rdbWhere As New Dictionary(Of String, String)
            rdbWhere.Add("sOrgaID", _dc_loginOGM(OGM.sOrgaID))
            ' Form rows come sorted by print side first, then by lSort.
            Dim sortcolumn As String = "lPrintSide,lSort"
            dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(rdbWhere, False, True, True, False), sortcolumn, "", Nothing, 0, True)
        End If

        Select Case ColumnName

            ' Family and given name are joined with one space and then HTML-encoded as a single
            ' string.
            Case "sNameSei"
                '氏名
                tdStr = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row("sNameSei")) & " " & clsCommon.DBNull2String(row("sNameMei")))

            Case "lOrderStatus"
                '   ステータスが申請中なら注文状況に追加する
                tdStr = clsWebCommon.set_orderStatus(clsCommon.DBNull2String((row(ColumnName))))
                ' With multi-approval on and a status of "1", the approval level is appended in
                ' brackets. For example, status 1 with lApproval 2 gives the status text followed
                ' by "[2]".
                If _dc_loginOGM(OGM.lMultiApproval).Equals("1") And row(ColumnName).ToString.Equals("1") Then
                    tdStr = tdStr & ("[" & row(MSD.lApproval) & "]")
                End If

            ' A status of "1" takes the side from the row's lPAPR_MODE: any value above 0 means
            ' PrintSide1. Otherwise GNK rows matching the organisation, employee, card number and
            ' lKigawari with lPrintSide 1 are counted, and one or more gives PrintSide1. That
            ' branch runs one query per row.
            Case "lPrintSide"
                'printside null対応

                If clsCommon.DBNull2String(row("lOrderStatus")).Equals("1") Then
                    tdStr = IIf(row("lPAPR_MODE") > 0, "%ListMSD_PageBase_str_PrintSide1%", "%ListMSD_PageBase_str_PrintSide0%")
                Else
                    Dim selectWhere As New Dictionary(Of String, String)
                    selectWhere.Add("sOrgaID", clsCommon.DBNull2String(row("sOrgaID")))
                    selectWhere.Add("sSyainNo", clsCommon.DBNull2String(row("sSyainNo")))
                    selectWhere.Add("sMeishiNo", clsCommon.DBNull2String(row("sMeishiNo")))
                    selectWhere.Add("lKigawari", clsCommon.DBNull2String(row("lKigawari")))
                    selectWhere.Add("lPrintSide", "1")
                    Dim dbGNK As New clsDataTable("GNK", Me.DBConnection)

                    Dim count As Integer = dbGNK.DBSelectCount(dbGNK.createWhere(selectWhere, False, True, True, False), True)
                    tdStr = IIf(count > 0, "%ListMSD_PageBase_str_PrintSide1%", "%ListMSD_PageBase_str_PrintSide0%")
                End If

            Case "action_Edit"

                Dim disabled As String = ""
                Dim className As String = Me.GetType().Name

                ' The button is disabled only when the status is "1" and the runtime page type
                ' name equals cgi_edit_listmsd_aspx.
                If (clsCommon.DBNull2String(row("lOrderStatus")) = "1") And className.Equals("cgi_edit_listmsd_aspx") Then
                    disabled = " disabled"
                End If

                '編集ボタン
                tdStr &= "<button class=""center edit btn btn-primary btn-sm" & disabled & """  type=""button"" name=""btnEdit"" onclick=""JavaScript:editMSD('" & rowCount.ToString & "'," & clsCommon.DBNull2String(row("lOrderStatus")) & ");"" /><span class=""icon-pencil""></span></button>" & vbCrLf

                ' With InputRestrictNoEdit ON, the button is dropped for competence 0 when
                ' iInputRestrictIppan is 2, and for competence 1 when iInputRestrictShonin is 2.
                ' The hidden errMSG input below is still added.
                If clsSettingXML._dcXMLValue(ConfigKeys.InputRestrictNoEdit).Equals("ON") Then
                    If _dc_loginADM(ADM.iCompetence) = 0 And _dc_loginOGM(OGM.iInputRestrictIppan) = 2 Then
                        tdStr = ""
                    End If
                    If _dc_loginADM(ADM.iCompetence) = 1 And _dc_loginOGM(OGM.iInputRestrictShonin) = 2 Then
                        tdStr = ""
                    End If
                End If

                ' rowCount is the index passed to editMSD. It advances only in this column, so it
                ' counts rows only while action_Edit is listed once per row.
                rowCount += 1

                'SINGLE_CHECK
                Dim pcheck As New DataCheck_MSD
                ' The row is checked first. When GetUramenData returns any entries, that data is
                ' checked with the same checker. The one rdbOtherColumns string passed to both
                ' calls is written into the hidden errMSG field.
                pcheck.Proc_init(Me.dc_loginADM, Me.dc_loginOGM, Me.browserData)
                Dim singlerow As Dictionary(Of String, String) = Me.dbMSD.getRow2dc(row)
                Dim rdbOtherColumns As String = String.Empty
                CheckPatternAndFGF(pcheck, singlerow, rdbOtherColumns)

                Dim udt_singlerow As Dictionary(Of String, String) = GetUramenData(row)

                If udt_singlerow.Count > 0 Then
                    CheckPatternAndFGF(pcheck, udt_singlerow, rdbOtherColumns)
                End If

                tdStr &= "<input type=""hidden"" name=""errMSG"" value=""" & rdbOtherColumns & """>" & vbCrLf

            Case Else
                otherCase = True

        End Select

        ' For any other column, the cell shows the HTML-encoded value. A hidden input carrying
        ' that same encoded text is added only when the column exists in MSK and is not an MSD
        ' key.
        If otherCase Then
            '   空白比較が必要な項目なら（PK以外）、inputタグをつける
            tdStr = HttpUtility.HtmlEncode(clsCommon.DBNull2String(row(ColumnName)))
            Dim dbADM As New clsDataTable("MSK", Me.DBConnection)
            Dim dbKeys As List(Of String) = dbADM.GetColumns()
            Dim dbKeysMSD As List(Of String) = dbMSD.GetTableKey()
            Dim nullStr As String = String.Empty

            If dbKeys.Contains(ColumnName) And Not dbKeysMSD.Contains(ColumnName) Then
                tdStr &= "<input type=""hidden"" name=""" & ColumnName & """ value=""" & tdStr & """>"
            End If
        End If

        ' Trim also removes the trailing vbCrLf left by the button and errMSG lines.
        tdStr = tdStr.Trim()
        returnStr = tdStr

        Return returnStr

    End Function

    ''' <summary>
    ''' Each key value is encrypted with cKey, URI-escaped and emitted as a hidden input. When
    ''' ROWS_COUNT is 1, the first value seen for each key is kept for the redirect. The ContainsKey
    ''' guard stops a duplicate-key exception if this runs again.
    ''' </summary>
    Protected Overrides Function setHiddenPK(ByVal primarykeys As List(Of String), ByVal row As System.Data.DataRow) As String

        Dim tdStr As String = ""
        Dim returnHiddenString As String = ""

        For Each PK As String In primarykeys
            returnHiddenString = Uri.EscapeUriString(cKey.EncryptString(row(PK).ToString, ""))

            tdStr = tdStr & "<INPUT TYPE=""hidden"" NAME=""" & PK & """ value=""" & returnHiddenString & """>" & vbCrLf


            If ROWS_COUNT = 1 And Not dcRedirectInput.ContainsKey(PK) Then
                dcRedirectInput.Add(PK, returnHiddenString)
            End If

        Next

        ' The order status is sent as plain text, not encrypted like the keys.
        returnHiddenString = clsCommon.DBNull2String(row("lOrderStatus"))
        tdStr = tdStr & "<input type=""hidden"" name=""lOrderStatus"" value=""" & returnHiddenString & """>" & vbCrLf

        If ROWS_COUNT = 1 And Not dcRedirectInput.ContainsKey("lOrderStatus") Then
            dcRedirectInput.Add("lOrderStatus", returnHiddenString)
        End If

        Return tdStr

    End Function

    Public Property errMessage As String
        Get
            Return _errMessage
        End Get

        Set(value As String)
            _errMessage = value
        End Set

    End Property

    ''' <summary>
    ''' Runs only when browserData carries Edit_Change_RegistProc = "1". The flag is removed before
    ''' register runs. On failure it redirects to Edit_ChangeSyainStart with errMessage, or with
    ''' Error001 when errMessage is empty. The Catch rethrows the exception unchanged.
    ''' </summary>
    Protected Sub SyainNoRegistProc()

        If Not Me.browserData.ContainsKey("Edit_Change_RegistProc") Then Return
        If Not Me.browserData("Edit_Change_RegistProc").Equals("1") Then Return

        Me.browserData.Remove("Edit_Change_RegistProc")

        Try
            clsLog.Debug("社員番号を更新", Nothing)

            If Me.register Then
                clsLog.Debug("登録成功", Nothing)
            Else

                Dim errmsg As String = IIf(Me.errMessage.Equals("") = True, "%Register_PageBase_Msg_Error001%", Me.errMessage)
                Response.Redirect(clsWebCommon.SendErrPage(errmsg, "Edit_ChangeSyainStart.aspx", Nothing, Nothing, "", ""))
                Return
            End If


        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Loads the ADM row for the old number (upd_befsSyainNo) in the login organisation, then sets
    ''' the new number (upd_sSyainNo) in its dictionary. The change is validated with the ADM
    ''' checker and is written only if it passes.
    ''' </summary>
    Public Function register() As Boolean
        'ADM更新
        dbValue = New clsDataTable(ADM.tableName, Me.DBConnection)
        listValue = New List(Of Dictionary(Of String, String))
        dcValue = New Dictionary(Of String, String)

        Dim returnF As Boolean = False
        Dim dcADMWhere As New Dictionary(Of String, String)
        dcADMWhere.Add(ADM.sSyainNo, Me.Item("upd_befsSyainNo"))
        dcADMWhere.Add(ADM.sOrgaID, dc_loginOGM(ADM.sOrgaID))
        dbValue.DBSelect(dbValue.createWhere(dcADMWhere, False, True, True, False), "", "", Nothing, 0, True)

        dcValue = dbValue.getRow2dc(Nothing)
        ' Because sPassword is removed, the copy loop below finds it missing and takes the stored
        ' value from row 0.
        dcValue.Remove(ADM.sPassword)
        dcValue(ADM.sSyainNo) = Me.Item("upd_sSyainNo")
        listValue.Add(dcValue)

        Dim errmsg As String = ""

        Dim pcheck As DataCheck_base = DataCheck_base.GetInstance(ADM.tableName)
        pcheck.Proc_init(Me.dc_loginADM, Me.dc_loginOGM, Me.browserData)
        If Not pcheck.registerDataChecklist(listValue, errmsg, Me.DBConnection, cKey) Then
            Me.setMSG(errmsg)
        Else
            ' Clone copies the schema only. Columns missing from the dictionary are copied from
            ' row 0, so the select must have returned a row. The three PT columns become DBNull
            ' when empty and are Decimal-parsed otherwise. Every other column is converted to its
            ' column type.
            Dim changeRows As DataTable = Me.dbValue.TableValue.Clone
            Dim changeRow As DataRow = changeRows.NewRow
            For Each data As Dictionary(Of String, String) In listValue
                For Each col As DataColumn In changeRows.Columns
                    Dim changeType As Type = col.DataType
                    If Not data.ContainsKey(col.ColumnName) Then
                        changeRow(col) = Me.dbValue.TableValue.Rows(0)(col.ColumnName)
                    ElseIf col.ColumnName.Equals("iPTOrderNum") Or col.ColumnName.Equals("dPTOrderTanka") Or col.ColumnName.Equals("iPTOrderPrice") Then
                        If IsNothing(data(col.ColumnName)) = True Or data(col.ColumnName).Equals("") Then
                            changeRow(col) = DBNull.Value
                        Else
                            changeRow(col) = Decimal.Parse(data(col.ColumnName))
                        End If
                    Else
                        changeRow(col) = CTypeDynamic(data(col.ColumnName), col.DataType)
                    End If
                Next
                ' Only the first dictionary is copied; register always adds exactly one.
                Exit For
            Next
            changeRows.Rows.Add(changeRow)
            dbValue.TableValue = changeRows

            ' The where clause still carries the old number, so the existing row is the one
            ' updated.
            returnF = Me.register_MainProc(dcADMWhere)

        End If

        Return returnF

    End Function
    Protected Function register_MainProc(ByVal dcADMWhere As Dictionary(Of String, String)) As Boolean

        Dim returnF As Boolean = False
        Dim wheredc As New Dictionary(Of String, String)

        ' The update runs only if a row matching the old number and organisation still exists.
        ' Otherwise Error002 is set and False is returned.
        Dim selectCount As Integer = dbValue.DBSelectCount(dbValue.createWhere(dcADMWhere, False, True, True, False), True)
        If selectCount > 0 Then

            returnF = dbValue.DBUpdate("", True, Nothing, True, True)

        Else

            Me.setMSG("%Register_PageBase_Msg_Error002%")

        End If

        Return returnF

    End Function

End Class
