''' <summary>
''' Registers or updates one KyotenMaster record for the logged-in organisation from posted form
''' values, with a permission check on page entry. result_initProc turns away mobile clients and
''' users without rights, then passes the search page, back page, title key and the hidden fields
''' from makeHiddenString to set_PageDataProc. register_MainProc copies the posted fields into a
''' single row and checks the parent link: the parent must exist and share the side, its level
''' decides the new level, and CheckRegistString compares types with the parent's other children.
''' Inside one transaction it then inserts or updates according to Edit_Mode. After a commit it
''' regenerates the organisation's JavaScript data and the input form, and either step can still
''' turn the result False.
''' </summary>
Public Class KyotenMaster_Register
    Inherits Register_PageBase

    '------------------------------------------------------------------------------
    ' 処　理：create HiddenString（同種関連項目登録追加、親関連項目登録追加用）
    ' 返り値：文字列
    ' 備　考：同種関連項目登録追加、親関連項目登録追加の時は刷、種別、内部値、表示名を渡す
    '------------------------------------------------------------------------------
    Protected Function makeHiddenString() As String
        ' Logs the four incoming key values before they are written back into the page as hidden
        ' inputs.
        clsLog.Debug("makeHiddenString start")
        clsLog.Debug("keySide = " & Me.Item("keySide"))
        clsLog.Debug("keyType = " & Me.Item("keyType"))
        clsLog.Debug("keyText = " & Me.Item("keyText"))
        clsLog.Debug("keyDisplay = " & Me.Item("keyDisplay"))


        Dim s As String
        Dim sHTML As String = String.Empty

        ' Each value is HTML-encoded, so a quote or angle bracket in it cannot close the value
        ' attribute early. The inputs iSide, sType, sText and sDisplay carry keySide, keyType,
        ' keyText and keyDisplay into the next post, one per line joined by vbCrLf.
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
                ' Competence is parsed as an integer, and a missing or non-numeric value throws
                ' and is denied in the Catch. Levels 0, 1 and 4 are always denied. Levels 2 and 5
                ' pass only when the organisation's iKyotenMasterFlg is exactly "1". Any other
                ' level, such as 3, leaves notComp False.
                Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                    Case 0 '   全権（運用上では無いはず）
                        notComp = True
                    Case 1 '   総務（PS）
                        notComp = True
                    Case 2, 5 '   総務（代理）
                    '   オーダーの権限は無ければ拒否
                        If Not Me.dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1") Then
                            notComp = True
                        Else

                        End If
                    Case 4 '   編集者
                        notComp = True
                End Select
            Catch ex As Exception
                notComp = True
            End Try

            If notComp Then
            '   権限がなければ、権限なしメッセージへ
                notCompetenceError()
            End If

            ' Hands the page template the search page as the list target, the posted backPage, the
            ' title resource key and the encoded hidden inputs.
            set_PageDataProc("KyotenMaster_Search.aspx", Me.Item("backPage"), "%KyotenMaster_Master_Title%", makeHiddenString())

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
        ' bRegist starts False, so every early exit, including Exit Function in the key loop,
        ' reports failure.
        Dim bRegist As Boolean = False
        Dim dcKey As New Dictionary(Of String, String)
        Dim dt As New clsDataTable(KyotenMasterTable.tableName, Me.DBConnection)
        ' The field name carries the side number, so side 1 reads sParentID1. An empty value means
        ' the record has no parent.
        Dim sParentID As String = Me.Item("sParentID" & Me.Item(KyotenMasterTable.iSide)) '   親項目ID
        Dim lLevel As Integer = 0

        '   キー項目が空の場合は登録できない
        For Each sKey As String In dbValue.GetTableKey()
            ' Every key column of every row that dbValue holds on entry must be non-null. The key
            ' values are collected into dcKey, which Insert mode later uses to test whether the
            ' record already exists. A null key leaves before any transaction is opened.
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
            ' This transaction ends only in Finally: it commits when bRegist is True and rolls
            ' back otherwise, so each Return False inside this block also rolls back.
            dbValue.DBBeginTransaction()

            '   登録
            Dim nsID As String
            Dim niSide As String
            Dim ncKey As New Dictionary(Of String, String)
            ' nsID and niSide stay as the posted strings; niSide is reused unchanged in the Update
            ' where clause.
            nsID = Me.Item(KyotenMasterTable.sID)
            niSide = Me.Item(KyotenMasterTable.iSide)

            ' ncKey maps column names to string values for the new row, and the organisation
            ' always comes from the login data. Val turns the numeric fields into numbers first,
            ' so "12abc" is stored as "12" and a blank as "0".
            ncKey.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            ncKey.Add(KyotenMasterTable.sID, nsID)

            ncKey.Add(KyotenMasterTable.iSide, Val(Me.Item(KyotenMasterTable.iSide)))
            ncKey.Add(KyotenMasterTable.lSort, Val(Me.Item(KyotenMasterTable.lSort)))
            ncKey.Add(KyotenMasterTable.sType, Me.Item(KyotenMasterTable.sType))
            ncKey.Add(KyotenMasterTable.sDisplay, Me.Item(KyotenMasterTable.sDisplay))
            ncKey.Add(KyotenMasterTable.sText, Me.Item(KyotenMasterTable.sText))
            ncKey.Add(KyotenMasterTable.sParentID, sParentID)
            ncKey.Add(KyotenMasterTable.sAddressNm1, Me.Item(KyotenMasterTable.sAddressNm1))
            ncKey.Add(KyotenMasterTable.sYubin1, Me.Item(KyotenMasterTable.sYubin1))
            ncKey.Add(KyotenMasterTable.sAddressA1, Me.Item(KyotenMasterTable.sAddressA1))
            ncKey.Add(KyotenMasterTable.sAddressB1, Me.Item(KyotenMasterTable.sAddressB1))
            ncKey.Add(KyotenMasterTable.sAddressC1, Me.Item(KyotenMasterTable.sAddressC1))
            ncKey.Add(KyotenMasterTable.sTelA1, Me.Item(KyotenMasterTable.sTelA1))
            ncKey.Add(KyotenMasterTable.sTelB1, Me.Item(KyotenMasterTable.sTelB1))
            ncKey.Add(KyotenMasterTable.sFax1, Me.Item(KyotenMasterTable.sFax1))
            ncKey.Add(KyotenMasterTable.sTelFaxD1, Me.Item(KyotenMasterTable.sTelFaxD1))
            ncKey.Add(KyotenMasterTable.sTelFaxE1, Me.Item(KyotenMasterTable.sTelFaxE1))
            ncKey.Add(KyotenMasterTable.sTelFaxF1, Me.Item(KyotenMasterTable.sTelFaxF1))


            Dim sRegistStringCheckRes As String
            ' With a parent given, the parent row is read by organisation and sID to confirm it
            ' exists, compare its side and derive the level.
            If Not sParentID = "" Then

                Dim dcKeyParent As New Dictionary(Of String, String)
                Dim sWhere As String
                dcKeyParent.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                dcKeyParent.Add(KyotenMasterTable.sID, sParentID)
                '	Where文生成
                sWhere = dt.createWhere(dcKeyParent, False)
                dt.DBSelect(sWhere)

                ' No matching parent row stops registration with the parent-not-found message.
                If dt.TableValue.Rows.Count <= 0 Then
                    clsLog.Err("拠点マスタの取得に失敗しました。")
                    Me.setMSG("%KyotenMaster_Msg_Err006%") '   親項目の取得に失敗しました。
                    Return False
                End If


                ' The side is compared as a number against Val of the posted side, so a stored 0
                ' matches a posted "0".
                If Not dt.TableValue.Rows(0)(KyotenMasterTable.iSide) = Val(Me.Item(KyotenMasterTable.iSide)) Then
                    '   親との刷面が異なれば登録できない
                    clsLog.Err("親項目の刷面と登録する刷面が異なるため登録できません。")
                    Me.setMSG("%KyotenMaster_Msg_Err007%") '   親項目の刷面と登録する刷面が異なるため登録できません。

                    Return False
                End If


                ' A child of the same type nests one level deeper, so a parent at lLevel 2 gives
                ' 3. A different type starts again at level 1.
                If (dt.TableValue.Rows(0)(KyotenMasterTable.sType) = Me.Item(KyotenMasterTable.sType)) Then

                    lLevel = dt.TableValue.Rows(0)(KyotenMasterTable.lLevel) + 1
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
            ncKey.Add(KyotenMasterTable.lLevel, lLevel)

            Select Case Me.Item("Edit_Mode")
                Case "I"
                '   新規追加
                    Dim dc_where_KyotenMaster As New Dictionary(Of String, String)
                    dc_where_KyotenMaster.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    Dim sWhere_KyotenMaster As String = dbValue.createWhere(dc_where_KyotenMaster)

                Case "U"
                '   更新
            End Select

            '登録文字列チェック
            sRegistStringCheckRes = CheckRegistString(nsID, sParentID, Me.Item(KyotenMasterTable.sType))
            ' CheckRegistString returns an empty string when the parent link is acceptable.
            ' Otherwise it returns a message key, which is logged and shown before returning
            ' False.
            If Not sRegistStringCheckRes = "" Then
            ' 構造上のエラーなので登録処理を停止
            clsLog.Err(sRegistStringCheckRes)
                setMSG(sRegistStringCheckRes)
            Return False
            End If


            '登録データ作成
            Dim drTemp As DataRow
            ' The fresh row gets only the columns that have an entry in ncKey, each converted by
            ' CTypeDynamic to the column's data type. Clearing the rows first leaves this row as
            ' the only one that DBInsert or DBUpdate sees.
            drTemp = dbValue.TableValue.NewRow
            For Each col As DataColumn In dbValue.TableValue.Columns
                If ncKey.Keys.Contains(col.ToString) Then
                    drTemp(col) = CTypeDynamic(ncKey(col.ToString), col.DataType)
                End If
            Next
            dbValue.TableValue.Rows.Clear()
        dbValue.TableValue.Rows.Add(drTemp)


        ' Mode "I" inserts unless a row with the dcKey values already exists. Mode "U" updates the
        ' row that matches organisation, sID and the posted side. Any other mode writes nothing,
        ' which leaves bRegist False and rolls back.
        Select Case Me.Item("Edit_Mode")
            Case "I" '新規登録の場合、キーにてレコード有無を確認し、あれば新規登録（InsertＤＢ）処理なし
            If dbValue.DBSelectCount(dbValue.createWhere(dcKey)) > 0 Then
                ' すでに存在している
                bRegist = False
                clsLog.Debug("該当のデータは既に登録されています。")
                Me.setMSG("%KyotenMaster_Msg_Err008%") '   該当のデータは既に登録されています。
            Else
                bRegist = dbValue.DBInsert()
            End If

            Case "U" '修正の場合、キーにてレコードを更新（UpdateＤＢ）

            Dim nc_where_KyotenMaster As New Dictionary(Of String, String)
            nc_where_KyotenMaster.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            nc_where_KyotenMaster.Add(KyotenMasterTable.sID, nsID)
            nc_where_KyotenMaster.Add(KyotenMasterTable.iSide, niSide)
            Dim sWhere_KyotenMaster As String = dbValue.createWhere(nc_where_KyotenMaster)
            bRegist = dbValue.DBUpdate(sWhere_KyotenMaster, False)
        End Select


        Catch ex As Exception
            ' Failure is marked before the rethrow, so Finally rolls back before the exception
            ' propagates.
            bRegist = False
            Throw ex

        Finally
            If bRegist Then
            ' The commit comes before the JavaScript regeneration, so a generation failure sets
            ' bRegist False and shows a message but does not undo the saved record.
            dbValue.DBCommit()

            '孫拠点マスタ用JS更新
            Try
                ' JSファイル作成処理
                If Not clsCommon.lf_MakeKyotenMasterJS(_dc_loginOGM(OGM.sOrgaID), Me.DBConnection) Then
                    Me.setMSG("%KyotenMaster_Msg_Err001%") '   JSファイルの生成に失敗しました。
                    bRegist = False
                End If
            Catch ex As Exception
                ' Exceptions from generation are logged at debug level and turned into the same
                ' message instead of propagating.
                clsLog.Debug(ex.Message, ex)
                Me.setMSG("%KyotenMaster_Msg_Err001%") '   JSファイルの生成に失敗しました。
                bRegist = False
            End Try
        Else
            ' This branch runs on any failure, including the early Return False paths inside the
            ' Try block.
            dbValue.DBRollBack()
            End If

            ' The input form is rebuilt only when both the save and the JavaScript step succeeded.
            ' Its failure also returns False without undoing the commit.
            If bRegist Then
            '   入稿用入力フォーム生成
            Dim func_MEF As New clsMakeEditInputForm(_dc_loginOGM(OGM.sOrgaID), "", Me.DBConnection)
                If Not func_MEF.makeInputFormMain(Me.DBConnection) Then
                    Me.setMSG("%KyotenMaster_Msg_Err002%") '   入力用フォームの生成に失敗しました。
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
        ' Gives the base page the same table name that register_MainProc reads and writes through
        ' KyotenMasterTable.
        Me.tableName = KyotenMasterTable.tableName
    End Sub

    ''' <summary>
    ''' 引用時
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub replaceNewEditPath()
        ' Replaces the %newProc_URL% placeholder with the edit page.
        Me.setReplace_Value("%newProc_URL%", "KyotenMaster_Edit.aspx")
    End Sub

    ''' <summary>
    ''' 登録データに問題がないか
    ''' </summary>
    ''' <param name="sID"></param>
    ''' <param name="sParentID"></param>
    ''' <param name="sType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckRegistString(ByVal sID As String, ByVal sParentID As String, ByVal sType As String) As String
        ' Runs after the parent row has already been checked for existence and side. It returns an
        ' empty string when the link is allowed and a message key otherwise.
        clsLog.Debug("CheckRegistString start sID=" & sID & " sParentID=" & sParentID & " sType=" & sType)

        Dim returnString As String
        Dim dt As New clsDataTable(KyotenMasterTable.tableName, Me.DBConnection)
        Dim dt_Parent As New clsDataTable(KyotenMasterTable.tableName, Me.DBConnection)
        Dim sWhere As String
        Dim dc As New Dictionary(Of String, String)
        returnString = ""

        ' A record that names its own sID as its parent is refused.
        If sID = sParentID Then
            '自分を親に登録させている
            returnString = "%KyotenMaster_Msg_Err009%" '   自分自身を親項目に設定しようとしています。
            Return returnString
        End If


        ' Reads the siblings, meaning every row in the organisation already under the same parent,
        ' and refuses the link when any of them has a different sType. For example, if parent P
        ' already holds children of type A, adding a type B child under P returns Err010. In an
        ' update the record itself may be among these siblings, so changing its type under its
        ' current parent is refused as well.
        If Not sParentID = "" Then
            '   既にある親をセットしようとしている場合

            dc.Add(KyotenMasterTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dc.Add(KyotenMasterTable.sParentID, sParentID)
            '   Where文生成
            sWhere = dt_Parent.createWhere(dc, False)
            dt_Parent.DBSelect(sWhere)

            Dim i As Long

            '   登録しようとしているオーダーNoで登録データ数分回る
                For i = 0 To dt_Parent.TableValue.Rows.Count - 1
                    If Not dt_Parent.TableValue.Rows(i)(KyotenMasterTable.sType) = sType Then
                        '   種別が異なる親に引用しようとすると終了（登録処理をストップ）
                        returnString = "%KyotenMaster_Msg_Err010%"
                        Return returnString
                    End If
                Next
            End If

            clsLog.Debug("CheckRegistString end")

            Return returnString


    End Function

End Class
