''' <summary>
''' Registers or updates one Quotation record for the logged-in organisation from posted form
''' values, with the same permission gate on page entry. result_initProc turns away mobile clients
''' and users without rights, then passes the search page, back page, title key and
''' makeHiddenString's hidden fields to set_PageDataProc. register_MainProc builds a single row from
''' the posted fields, adding optional text and logo fields when settings allow. It checks the
''' parent link and chooses insert or update from whether an lID was posted; a new ID is the
''' organisation's highest lID plus one. The row is written in one transaction, and after the commit
''' the JavaScript data and input form are regenerated.
''' </summary>
Public Class Quotation_Register
    Inherits Register_PageBase

    '------------------------------------------------------------------------------
    ' 処　理：create HiddenString（同種関連項目登録追加、親関連項目登録追加用）
    ' 返り値：文字列
    ' 備　考：同種関連項目登録追加、親関連項目登録追加の時は刷、種別、内部値、表示名を渡す
    '------------------------------------------------------------------------------
    Protected Function makeHiddenString() As String
        ' Logs the four incoming key values before they are written back as hidden inputs.
        clsLog.Debug("makeHiddenString start")
        clsLog.Debug("keySide = " & Me.Item("keySide"))
        clsLog.Debug("keyType = " & Me.Item("keyType"))
        clsLog.Debug("keyText = " & Me.Item("keyText"))
        clsLog.Debug("keyDisplay = " & Me.Item("keyDisplay"))

        Dim s As String
        Dim sHTML As String = String.Empty

        ' HTML-encoding keeps quotes and angle brackets in the values from closing the value
        ' attribute. The four inputs carry keySide, keyType, keyText and keyDisplay into the next
        ' post, joined by vbCrLf.
        sHTML = "<input type=""hidden"" name=""iSide"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keySide")) & """ />" & vbCrLf
        sHTML = sHTML & "<input type=""hidden"" name=""sType"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keyType")) & """ />" & vbCrLf
        sHTML = sHTML & "<input type=""hidden"" name=""sText"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keyText")) & """ />" & vbCrLf
        sHTML = sHTML & "<input type=""hidden"" name=""sDisplay"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keyDisplay")) & """ />" & vbCrLf


        s = sHTML

        clsLog.Debug("makeHiddenString end")

        Return s
    End Function

    '------------------------------------------------------------------------------
    ' 処　理：	一覧表示する前の初期処理
    '------------------------------------------------------------------------------
    Public Overrides Sub result_initProc()
        '   モバイルでは表示しない

        If isMobile() = True Then
            ' Mobile requests get the mobile error and skip both the permission check and the page
            ' setup.
            mobileError()
        Else
            Dim notComp As Boolean = False
            Try
                ' A non-numeric or missing competence value throws and is denied in the Catch.
                ' Levels 0, 1 and 4 are always denied. Levels 2 and 5 pass only when iQuotationFlg
                ' is exactly "1". Other levels, such as 3, leave notComp False.
                Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                    Case 0 '   全権（運用上では無いはず）
                        notComp = True
                    Case 1 '   総務（PS）
                        notComp = True
                    Case 2, 5 '   総務（代理）
                    '   オーダーの権限は無ければ拒否
                        If Not Me.dc_loginOGM(OGM.iQuotationFlg).Equals("1") Then
                            notComp = True
                        Else

                        End If
                    Case 4 '   編集者
                        notComp = True
                End Select
            Catch ex As Exception
                ' Any failure while reading the permission values counts as no permission.
                notComp = True
            End Try

            If notComp Then
            '   権限がなければ、権限なしメッセージへ
                notCompetenceError()
            End If

            ' Hands the page template the search page, the posted backPage, the title resource key
            ' and the encoded hidden inputs.
            set_PageDataProc("Quotation_Search.aspx", Me.Item("backPage"), "%Quotation_Master_Title%", makeHiddenString())

        End If
    End Sub

    '------------------------------------------------------------------------------
    ' 処　理：登録処理
    ' 返り値：True   成功
    '       False  失敗
    ' 備　考：systemErrに処理中のエラーを入れる
    '------------------------------------------------------------------------------
    Protected Overrides Function register_MainProc() As Boolean
        clsLog.Debug("register_MainProc start")
        ' bRegist starts False, so early exits, including Exit Function in the key loop, report
        ' failure.
        Dim bRegist As Boolean = False
        Dim dcKey As New Dictionary(Of String, String)
        Dim dt As New clsDataTable(QuotationTable.tableName, Me.DBConnection)
        ' The field name carries the side number, so side 1 reads lParentID1. The string "0" means
        ' no parent.
        Dim lParentID As String = Me.Item("lParentID" & Me.Item(QuotationTable.iSide)) '   親項目ID
        Dim lLevel As Integer = 0

        ' Logs the posted key fields before validation, to trace what the form sent.
        clsLog.Debug("sOrgaID = " & Me.Item(QuotationTable.sOrgaID))
        clsLog.Debug("lID = " & Me.Item(QuotationTable.lID))
        clsLog.Debug("iSide = " & Me.Item(QuotationTable.iSide))
        clsLog.Debug("lSort = " & Me.Item(QuotationTable.lSort))
        clsLog.Debug("lParentID = " & lParentID)
        clsLog.Debug("sType = " & Me.Item(QuotationTable.sType))
        clsLog.Debug("sDisplay = " & Me.Item(QuotationTable.sDisplay))
        clsLog.Debug("sText = " & Me.Item(QuotationTable.sText))


        '   キー項目が空の場合は登録できない
        For Each sKey As String In dbValue.GetTableKey()
            ' Each key column of each row that dbValue holds on entry must be non-null. The values
            ' go into dcKey for the duplicate test in Insert mode. A null key leaves before the
            ' transaction starts.
            For Each vRow As DataRow In dbValue.TableValue.Rows
                If IsDBNull(vRow.Item(sKey)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                    bRegist = False
                    Exit Function
                End If
                dcKey.Add(sKey, clsCommon.DBNull2String(vRow.Item(sKey)))
            Next
        Next

        Try
            ' Finally commits when bRegist is True and rolls back otherwise, so every Return False
            ' in this block also rolls back.
            dbValue.DBBeginTransaction()

            '   登録
            Dim nlID As Long = 0
            Dim ncKey As New Dictionary(Of String, String)
            ' The organisation always comes from the login data. Val turns side and sort into
            ' numbers before they are stored as strings, so a blank becomes "0".
            ncKey.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))

            ncKey.Add(QuotationTable.iSide, Val(Me.Item(QuotationTable.iSide)))
            ncKey.Add(QuotationTable.lSort, Val(Me.Item(QuotationTable.lSort)))
            ncKey.Add(QuotationTable.sType, Me.Item(QuotationTable.sType))
            ncKey.Add(QuotationTable.sDisplay, Me.Item(QuotationTable.sDisplay))
            ncKey.Add(QuotationTable.sText, Me.Item(QuotationTable.sText))
            ncKey.Add(QuotationTable.lParentID, lParentID)

            ' sTextA is added only when the DoubleLine setting is "ON" and the organisation's
            ' iGaikinFlg is "1" or "2". Otherwise it is not set on the new row.
            If clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
                '   二段書体なら
                '   糸目のフラグを調べてセット
                Select Case _dc_loginOGM(OGM.iGaikinFlg)
                    Case "1", "2"
                        ncKey.Add(QuotationTable.sTextA, Me.Item(QuotationTable.sTextA))
                    Case Else
                End Select
            End If

            '   ロゴ画像を載せる設定なら
            If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then
                '   登録されたパターンを保持する
                If Me.Item(QuotationTable.iSide) = "0" Then
                    '   表面
                    If Me.Item("chkOAll") = "on" Then
                        ' Side "0" takes its pattern from the Omote fields and any other side from
                        ' the Ura fields. When chkOAll or chkUAll posts "on", the value a checked
                        ' HTML checkbox sends, an empty pattern ID is stored instead of the
                        ' selected one.
                        ncKey.Add(QuotationTable.sPatternID, "")
                    Else
                        ncKey.Add(QuotationTable.sPatternID, Me.Item("hdnSelectOmotePTM"))
                    End If
                Else
                    '   裏面
                    If Me.Item("chkUAll") = "on" Then
                        ncKey.Add(QuotationTable.sPatternID, "")
                    Else
                        ncKey.Add(QuotationTable.sPatternID, Me.Item("hdnSelectUraPTM"))
                    End If
                End If

                '   ロゴパスを保持
                ncKey.Add(QuotationTable.sLogoFileAdd, Me.Item("sLogoFileAdd"))
                ' Both logo paths are stored whichever side is being registered.
                ncKey.Add(QuotationTable.sULogoFileAdd, Me.Item("sULogoFileAdd"))
            End If

            Dim sRegistStringCheckRes As String
            ' Any parent ID other than "0" is looked up by organisation and lID to confirm it
            ' exists, compare its side and derive the level.
            If Not lParentID = "0" Then

                Dim dcKeyParent As New Dictionary(Of String, String)
                Dim sWhere As String
                dcKeyParent.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                dcKeyParent.Add(QuotationTable.lID, lParentID)
                '	Where文生成
                sWhere = dt.createWhere(dcKeyParent, False)
                dt.DBSelect(sWhere)

                ' No matching parent row stops registration with the parent-not-found message.
                If dt.TableValue.Rows.Count <= 0 Then
                    clsLog.Err("引用レコードの取得に失敗しました。")
                    Me.setMSG("%Quotation_Msg_Err006%") '   親項目の取得に失敗しました。
                    Return False
                End If


                ' The side is compared as a number with Val of the posted side, so a stored 1
                ' matches a posted "1".
                If Not dt.TableValue.Rows(0)(QuotationTable.iSide) = Val(Me.Item(QuotationTable.iSide)) Then
                    '   親との刷面が異なれば登録できない
                    clsLog.Err("親項目の刷面と登録する刷面が異なるため登録できません。")
                    Me.setMSG("%Quotation_Msg_Err007%") '   親項目の刷面と登録する刷面が異なるため登録できません。

                    Return False
                End If


                ' Same type as the parent nests one level deeper, so a parent at lLevel 2 gives 3.
                ' A different type starts again at 1.
                If (dt.TableValue.Rows(0)(QuotationTable.sType) = Me.Item(QuotationTable.sType)) Then

                    lLevel = dt.TableValue.Rows(0)(QuotationTable.lLevel) + 1
                Else
                    '   種別の異なる項目をぶら下げようとしている
                    lLevel = 1
                    '   種別が異なればlLevelは1
                End If
            Else
                ' Without a parent the record is a root at level 1.
                lLevel = 1
                '   親がいなければlLevelは1
            End If
            ncKey.Add(QuotationTable.lLevel, lLevel)

            ' A blank posted lID means a new record ("I"); any other value means an update ("U").
            If Me.Item(QuotationTable.lID).Equals("") Then
                browserData("Edit_Mode") = "I"
            Else
                browserData("Edit_Mode") = "U"
            End If


            Select Case Me.Item("Edit_Mode")
                Case "I"
                '   新規追加
                    Dim dc_where_Quotation As New Dictionary(Of String, String)
                    dc_where_Quotation.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    Dim sWhere_Quotation As String = dbValue.createWhere(dc_where_Quotation)

                    ' A new ID is the highest lID in the organisation plus one, so when the
                    ' current maximum is 41 the record gets 42.
                    nlID = dt.DBSelectMaxColumnValue(QuotationTable.lID, sWhere_Quotation, 0) + 1
                Case "U"

                    ' An update keeps the posted lID, converted by Val.
                    nlID = Val(Me.Item(QuotationTable.lID))
            End Select
            ' lID is added only after the mode is resolved, so the new row and the self-parent
            ' check below use the final ID.
            ncKey.Add(QuotationTable.lID, nlID)


            ' Val turns the parent ID into a number for the Long parameter, so "0" becomes 0 and
            ' skips the sibling query.
            sRegistStringCheckRes = CheckRegistString(nlID, Val(lParentID), Me.Item(QuotationTable.sType))
            ' An empty result means the parent link is acceptable. Otherwise the returned message
            ' key is logged and shown, and the method returns False.
            If Not sRegistStringCheckRes = "" Then
            ' 構造上のエラーなので登録処理を停止
            clsLog.Err(sRegistStringCheckRes)
                setMSG(sRegistStringCheckRes)
            Return False
            End If

            '登録データ作成
            Dim drTemp As DataRow

            ' The fresh row gets only the columns present in ncKey, each converted by CTypeDynamic
            ' to the column's data type. Clearing the rows first makes it the only row that
            ' DBInsert or DBUpdate sees.
            drTemp = dbValue.TableValue.NewRow
            For Each col As DataColumn In dbValue.TableValue.Columns
                If ncKey.Keys.Contains(col.ToString) Then
                    drTemp(col) = CTypeDynamic(ncKey(col.ToString), col.DataType)
                End If
            Next
            dbValue.TableValue.Rows.Clear()
        dbValue.TableValue.Rows.Add(drTemp)



        ' Mode "I" inserts unless a row with the dcKey values already exists. Mode "U" updates the
        ' row that matches organisation and lID; unlike the insert path, the side is not part of
        ' the match.
        Select Case Me.Item("Edit_Mode")
            Case "I" '新規登録の場合、キーにてレコード有無を確認し、あれば新規登録（InsertＤＢ）処理なし
            If dbValue.DBSelectCount(dbValue.createWhere(dcKey)) > 0 Then
                ' すでに存在している
                bRegist = False
                clsLog.Debug("該当のデータは既に登録されています。")
                Me.setMSG("%Quotation_Msg_Err008%") '   該当のデータは既に登録されています。
            Else
                bRegist = dbValue.DBInsert()
            End If

            Case "U" '修正の場合、キーにてレコードを更新（UpdateＤＢ）

            Dim nc_where_Quotation As New Dictionary(Of String, String)
            nc_where_Quotation.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            nc_where_Quotation.Add(QuotationTable.lID, nlID)
            Dim sWhere_Quotation As String = dbValue.createWhere(nc_where_Quotation)
            bRegist = dbValue.DBUpdate(sWhere_Quotation, False)
        End Select


        Catch ex As Exception
            ' Failure is marked before the rethrow, so Finally rolls back before the exception
            ' propagates.
            bRegist = False
            Throw ex

        Finally
            If bRegist Then
            ' The commit comes before the JavaScript regeneration, so a generation failure returns
            ' False and shows a message while the saved record stays.
            dbValue.DBCommit()

            '元掲載データ用JS更新
            Try
            ' JSファイル作成処理
                If Not clsCommon.lf_MakeGenkoMasterJS(_dc_loginOGM(OGM.sOrgaID), Me.DBConnection) Then
                    Me.setMSG("%Quotation_Msg_Err001%") '   JSファイルの生成に失敗しました。
                    bRegist = False
                End If
            Catch ex As Exception
                ' Generation exceptions are logged at debug level and turned into the same message
                ' instead of propagating.
                clsLog.Debug(ex.Message, ex)
                Me.setMSG("%Quotation_Msg_Err001%") '   JSファイルの生成に失敗しました。
                bRegist = False
            End Try
        Else
                ' This branch runs on any failure, including the early Return False paths inside
                ' the Try block.
                dbValue.DBRollBack()
            End If

            ' The input form is rebuilt only after both the save and the JavaScript step succeed.
            ' Its failure returns False without undoing the commit.
            If bRegist Then
            '   入稿用入力フォーム生成
            Dim func_MEF As New clsMakeEditInputForm(_dc_loginOGM(OGM.sOrgaID), "", Me.DBConnection)
                If Not func_MEF.makeInputFormMain(Me.DBConnection) Then
                    Me.setMSG("%Quotation_Msg_Err002%") '   入力用フォームの生成に失敗しました。
                    bRegist = False
                End If

            End If
        clsLog.Debug("register_MainProc end")
        End Try
        Return bRegist
    End Function

    ''' <summary>
    ''' テーブル名をセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        ' Gives the base page the same table name that register_MainProc uses through
        ' QuotationTable.
        Me.tableName = QuotationTable.tableName
    End Sub

    ''' <summary>
    ''' 引用時
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub replaceNewEditPath()
        '   ↓　ただの元掲載データ
        Me.setReplace_Value("%newProc_URL%", "Quotation_Edit.aspx")
    End Sub

    ''' <summary>
    ''' Returns an empty string when the parent link is allowed and a message key otherwise. Both
    ''' IDs are numeric here, and 0 stands for no parent.
    ''' </summary>
    Private Function CheckRegistString(ByVal lID As Long, ByVal lParentID As Long, ByVal sType As String) As String
        clsLog.Debug("CheckRegistString start lID=" & lID & " lParentID=" & lParentID & " sType=" & sType)

        Dim returnString As String
        Dim dt As New clsDataTable(QuotationTable.tableName, Me.DBConnection)
        Dim dt_Parent As New clsDataTable(QuotationTable.tableName, Me.DBConnection)
        Dim sWhere As String
        Dim dc As New Dictionary(Of String, String)
        returnString = ""

        ' A record that names its own lID as its parent is refused.
        If lID = lParentID Then
            '自分を親に登録させている
            returnString = "%Quotation_Msg_Err009%" '   自分自身を親項目に設定しようとしています。
            Return returnString
        End If


        ' Reads every row in the organisation already under the same parent and refuses the link
        ' when any of them has a different sType. For example, if parent 7 holds children of type
        ' A, adding a type B child under 7 returns Err010. In an update the record itself may be
        ' among these rows, so changing its type under its current parent is refused as well.
        If Not lParentID = 0 Then
            '   既にある親をセットしようとしている場合

            dc.Add(QuotationTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dc.Add(QuotationTable.lParentID, lParentID)
            '   Where文生成
            sWhere = dt_Parent.createWhere(dc, False)
            dt_Parent.DBSelect(sWhere)

            Dim i As Long

            '   登録しようとしているオーダーNoで登録データ数分回る
                For i = 0 To dt_Parent.TableValue.Rows.Count - 1
                    If Not dt_Parent.TableValue.Rows(i)(QuotationTable.sType) = sType Then
                        '   種別が異なる親に引用しようとすると終了（登録処理をストップ）
                        returnString = "%Quotation_Msg_Err010%"
                        Return returnString
                    End If
                Next
            End If

            clsLog.Debug("CheckRegistString end")

            Return returnString


    End Function

End Class
