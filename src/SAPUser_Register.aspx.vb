''' <summary>
''' Saves a SAP user record from the edit page, inserting when Edit_Mode is "I" and updating when it
''' is "U". register_MainProc first collects the primary key values from dbValue. It then refuses
''' any save whose organization, corporate code and employee number combination already exists, and
''' fills sSeikyuCode from the organization's Seikyu rows before writing. It returns True only when
''' the insert or update call reports success; each rejection returns False after logging or setting
''' errMessage or a page message. result_initProc and replaceNewEditPath connect the page to the SAP
''' user search, list and edit pages.
''' </summary>
Public Class SAPUser_Register
    Inherits Register_PageBase

    Public Overrides Sub result_initProc()

        Dim LoginID As String = _dc_loginADM(ADM.sOrgaID)

        '本番・開発の切り分け
        CheckProductionSide(LoginID, Response)

        'データ持ち（セッション）
        set_PageDataProc("SAPUser_Search.aspx", CStr(IIf(Me("backPage").Equals(""), "SAPUser_List.aspx", Me("backPage"))), "%SAPUser_Master_Title%", "")

    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSAPUser.tableName
    End Sub

    Public Overrides Sub replaceNewEditPath()

        setReplace_Value("%newProc_URL%", "SAPUser_Edit.aspx")

    End Sub

    Protected Overrides Function register_MainProc() As Boolean

        'インサートデータ画主キー取得
        Dim rtmFlg As Boolean = False   '戻り値

        ' Filled from dbValue's key columns and used in the insert branch to test whether the
        ' primary key is already taken.
        Dim tableKey As New Dictionary(Of String, String)           '存在チェック用
        'キー情報取得
        For Each columnPK As String In dbValue.GetTableKey
            '列の数だけループ
            For Each row As DataRow In dbValue.TableValue.Rows
                ' A null key value stops the save, and Exit Function returns False.
                If IsDBNull(row(columnPK)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                    Exit Function
                End If
                ' Dictionary.Add throws on a repeated column, so this loop expects dbValue to hold
                ' a single row.
                tableKey.Add(columnPK, clsCommon.DBNull2String(row(columnPK)))
            Next
        Next

        'DBオブジェクト
        Dim dbTable As New clsDataTable(tblSAPUser.tableName, Nothing)

        'Editモードから呼ばれて更新か追加か
        If Me("Edit_Mode") = "U" Then
            '一回取得してから変更の場合
            Dim wDic As New Dictionary(Of String, String)
            ' The row being edited is found by its row number, taken from the request.
            wDic.Add(tblSAPUser.nRowNo, Me("nRowNo"))
            Dim wWhere As String = dbTable.createWhere(wDic, False, True, True, False)
            ' Rows(0) below needs this select to have found that row.
            dbTable.DBSelect(wWhere, "", "", Nothing, 0, True)

            'sOrgaID&sCorprateCode&sSyainNo変更があったら
            If dbTable.TableValue.Rows(0).Item(tblSAPUser.sOrgaID) <> Me(tblSAPUser.sOrgaID) _
                Or dbTable.TableValue.Rows(0).Item(tblSAPUser.sCorporateCode) <> Me(tblSAPUser.sCorporateCode) _
                Or dbTable.TableValue.Rows(0).Item(tblSAPUser.sSyainNo) <> Me(tblSAPUser.sSyainNo) Then

                '変更先データが存在してるかチェック
                Dim dc As New Dictionary(Of String, String)
                ' The new combination is checked only when one of the three fields changed; with
                ' none changed the lookup would simply find the row being edited.
                dc.Add(tblSAPUser.sOrgaID, Me("sOrgaID"))
                dc.Add(tblSAPUser.sCorporateCode, Me("sCorporateCode"))
                dc.Add(tblSAPUser.sSyainNo, Me("sSyainNo"))

                Dim where As String = dbTable.createWhere(dc, False, True, True, False)
                Dim cnt As Integer = dbTable.DBSelectCount(where, True)

                If cnt > 0 Then
                    '既に登録されていたらフラグを有効にしてエラー
                    errMessage = "%Register_PageBase_Msg_Error002%"
                    clsLog.Err("既に登録されているデータ(sOrgaID+sCorprateCode+sSyainNo", Nothing)
                    Exit Function
                End If
            End If
        Else
            '存在チェック
            Dim dc As New Dictionary(Of String, String)
            ' A new record always gets the combination check.
            dc.Add(tblSAPUser.sOrgaID, Me("sOrgaID"))
            dc.Add(tblSAPUser.sCorporateCode, Me("sCorporateCode"))
            dc.Add(tblSAPUser.sSyainNo, Me("sSyainNo"))
            Dim where As String = dbTable.createWhere(dc, False, True, True, False)
            Dim cnt As Integer = dbTable.DBSelectCount(where, True)

            If cnt > 0 Then
                '既に登録されていたらフラグを有効にしてエラー
                errMessage = "%Register_PageBase_Msg_Error002%"
                clsLog.Err("既に登録されているデータ(sOrgaID+sCorprateCode+sSyainNo", Nothing)
                Exit Function
            End If
        End If

        '請求コードを取得
        '先にSAPUserTableのsSeikyuCodeにランダムな値になっていそうなので
        dbValue.TableValue.Rows(0).Item(tblSAPUser.sSeikyuCode) = ""

        ' Looks up the organization's Seikyu rows and copies the code of the first one whose
        ' sSeikyuName equals this user's corporate code. For corporate code "1000" and a row named
        ' "1000" with code "A01", sSeikyuCode becomes "A01"; with no match it stays empty.
        Dim dtBlSeikyu As New clsDataTable(tblSeikyu.tableName, Nothing)
        Dim dcBlSeikyu As New Dictionary(Of String, String)
        dcBlSeikyu.Add(tblSeikyu.sOrgaID, Me("sOrgaID"))
        Dim whereSeikyu As String = dtBlSeikyu.createWhere(dcBlSeikyu, False, True, True, False)
        dtBlSeikyu.DBSelect(whereSeikyu, "", "", Nothing, 0, True)
        clsLog.Debug("dttblSeikyu.TableValue.Rows.Count=" & dtBlSeikyu.TableValue.Rows.Count, Nothing)
        If dtBlSeikyu.TableValue.Rows.Count > 0 Then
            Dim lFor As Long = 0
            For lFor = 0 To dtBlSeikyu.TableValue.Rows.Count - 1
                '等しいなら値入れる
                If dbValue.TableValue.Rows(0).Item(tblSAPUser.sCorporateCode) = dtBlSeikyu.TableValue.Rows(lFor).Item(tblSeikyu.sSeikyuName) Then
                    clsLog.Debug("dbValue.TableValue.Rows(0).Item(tblSAPUser.sCorporateCode)=" & dbValue.TableValue.Rows(0).Item(tblSAPUser.sCorporateCode), Nothing)
                    clsLog.Debug("dttblSeikyu.TableValue.Rows(lFor).Item(tblSeikyu.sSeikyuName=" & dtBlSeikyu.TableValue.Rows(lFor).Item(tblSeikyu.sSeikyuName), Nothing)
                    clsLog.Debug("dttblSeikyu.TableValue.Rows(lFor).Item(tblSeikyu.sSeikyuCode)=" & dtBlSeikyu.TableValue.Rows(lFor).Item(tblSeikyu.sSeikyuCode), Nothing)
                    dbValue.TableValue.Rows(0).Item(tblSAPUser.sSeikyuCode) = dtBlSeikyu.TableValue.Rows(lFor).Item(tblSeikyu.sSeikyuCode)
                    Exit For
                End If
            Next
        End If

        clsLog.Debug("Edit_Mode : " & Me("Edit_Mode"), Nothing)
        ' Edit_Mode picks the write: "I" checks the primary key from tableKey and inserts, "U"
        ' updates, and any other value is only logged and returns False.
        Select Case Me("Edit_Mode")
            Case "I"
                '存在チェック
                If dbValue.DBSelectCount(dbValue.createWhere(tableKey, False, True, True, False), True) > 0 Then
                    '既に登録されていたらフラグを有効にしてエラー
                    rtmFlg = False
                    ' A primary key that is already taken is reported through setMSG, and the
                    ' method returns False.
                    setMSG("%Register_PageBase_Msg_Error002%")
                Else   'insert
                    rtmFlg = dbValue.DBInsert(Nothing)
                End If

            Case "U"
                '更新時にSAP取込したデータだと更新後sSeikyuCodeが空になるので
                rtmFlg = dbValue.DBUpdate("" _
                                      , True, Nothing, True, True)
            Case Else
                clsLog.Debug("正しくないモードが設定されています。", Nothing)
        End Select

        Return rtmFlg
    End Function

End Class
