' Saves one pattern master record from the edit form. result_initProc checks mobile use and role
' access, stamps dUpdate with the current time and sets the back link. register_MainProc collects
' the key values from the data to register, rejects an insert whose key already exists, and writes
' the record. When either genko-column switch is ON, it also replaces the record's rows in the
' enabled-genko-column table with the columns chosen on the form, all inside one transaction begun
' on dbValue.
Imports System.Web
Imports BizCardWEB.clsCommon
Imports BizCardWEB.DBColumnNames
Imports BizCardWEB.ConfigKeys
Imports System.DirectoryServices
Imports Microsoft.VisualBasic.CompilerServices

Public Class PTM_Register
    Inherits Register_PageBase
    Public Sub New()
    End Sub
    Public Overrides Sub result_initProc()
        '-------------------------------------
        '権限チェック
        '(複数の権限に対応させない場合)
        '-------------------------------------
        If isMobile() Then
            Call mobileError()
        Else
            Dim isNotAccess As Boolean = False

            '-------------------------------------
            ' 権限チェック
            ' 権限による制限がある場合 
            '-------------------------------------
            Try
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        isNotAccess = True
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                            'パターン図面フラグが1の時はOK
                            isNotAccess = True
                        End If
                    Case clsCommon.iCompetence.shonin
                        isNotAccess = True
                    Case clsCommon.iCompetence.dairiShinsei
                        isNotAccess = True
                End Select
            Catch ex As Exception
                ' Any exception while reading the role or pattern flag refuses access, as on the
                ' other PTM pages.
                isNotAccess = True

            End Try

            If isNotAccess Then Call notCompetenceError()
            '----------------------------------------

            browserData.Add("dUpdate", Now.ToString("yyyy/MM/dd HH:mm:ss"))
            ' Unlike Export and Import, the back link comes from the backPage request item.
            Call set_PageDataProc("PTM_Search.aspx", Item("backPage"), "%PTM_Master_Title%", "")
        End If

    End Sub
    Public Overrides Sub setTableName()
        tableName = PTM.tableName
    End Sub
    '---------------------------------------------------------------------------
    'テーブルへのデータ登録行処理
    'モードに応じたsql処理を行う
    '   戻り値    true:処理成功　false:処理失敗
    '---------------------------------------------------------------------------
    Protected Overrides Function register_MainProc() As Boolean
        Dim result As Boolean = False
        Dim dbValue_keyTable As New Dictionary(Of String, String)
        Dim r As DataRow
        ' Builds a map from each key column to its value. Every row is visited for each key
        ' column, and Dictionary.Add throws if a second row repeats a key, so more than one row
        ' makes this loop fail. A DBNull key logs an error and returns False at once.
        For Each keyString As String In dbValue.GetTableKey
            For Each r In dbValue.TableValue.Rows
                If IsDBNull(r.Item(keyString)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                    Return result
                End If
                dbValue_keyTable.Add(keyString, DBNull2String(r.Item(keyString)))
            Next
        Next
        clsLog.Debug("Edit_Mode : " & Item("Edit_Mode"), Nothing)

        Dim IsDisabledGenkoColumn As Boolean = False
        Dim IsRequiredGenkoColumn As Boolean = False

        If clsSettingXML._dcXMLValue(ConfigKeys.DisabledGenkoColumn).Equals("ON") Then
            '有効無効原稿欄カラム項目利用
            IsDisabledGenkoColumn = True
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.RequiredGenkoColumn).Equals("ON") Then
            '必須項目カラム項目利用
            IsRequiredGenkoColumn = True
        End If

        Select Case Item("Edit_Mode")
            Case "I", "U"
                Dim canUpdateSql As Boolean = True
                If Item("Edit_Mode") = "I" Then
                    ' Insert mode first counts existing rows matching the key; any match sets the
                    ' duplicate message and skips all writes.
                    If dbValue.DBSelectCount(dbValue.createWhere(dbValue_keyTable, False, True, True, False), True) > 0 Then
                        result = False
                        setMSG("%Register_PageBase_Msg_Error002%")
                        canUpdateSql = False
                    End If
                End If

                If canUpdateSql Then
                    '登録データのバリデートが行われた状態でSQLを実行
                    If IsDisabledGenkoColumn Or IsRequiredGenkoColumn Then
                        Dim mainsql As String = ""
                        Dim tble As clsDataTable
                        Dim isSetTable As Boolean = False
                        Dim setGridValue As String = ""
                        Dim column_array() As String
                        Dim row As DataRow
                        tble = New clsDataTable(tblPTMEnableGenkoColumn.tablename, DBConnection)
                        ' Delete filter for the record's existing genko-column rows; single quotes
                        ' in the key values are doubled before they are placed in the SQL text.
                        ' Example: lID 12 in organisation A gives sOrgaID='A' and lID='12'.
                        mainsql = "sOrgaID='" & dbValue_keyTable.Item(PTM.sOrgaID).Replace("'", "''") & "' and lID='" & dbValue_keyTable.Item(PTM.lID).Replace("'", "''") & "'"
                        If IsDisabledGenkoColumn = True Then
                            setGridValue = "selDisabledGenkoColumnOmote"
                            ' The form field read depends on the side: iSide "1" uses the Ura
                            ' list, and any other value uses the Omote list.
                            If Item("iSide") = "1" Then setGridValue = "selDisabledGenkoColumnUra"
                            If Item(setGridValue) <> "" Then
                                ' The field holds a comma-separated column list, so "a,b" adds two
                                ' rows with lType "0"; an empty field adds none.
                                column_array = Item(setGridValue).Split(","c)
                                For Each val As String In column_array
                                    row = tble.TableValue.NewRow()
                                    row.Item(tblPTMEnableGenkoColumn.sOrgaID) = dbValue_keyTable.Item(PTM.sOrgaID)
                                    row.Item(tblPTMEnableGenkoColumn.lID) = dbValue_keyTable.Item(PTM.lID)
                                    row.Item(tblPTMEnableGenkoColumn.sColumn) = val
                                    row.Item(tblPTMEnableGenkoColumn.lType) = "0"
                                    tble.TableValue.Rows.Add(row)
                                    isSetTable = True
                                Next
                            End If
                        End If
                        If IsRequiredGenkoColumn = True Then
                            setGridValue = "selRequiredGenkoColumnOmote"
                            ' Required columns get lType "1", so one column can hold both a
                            ' disabled row and a required row.
                            If Item("iSide") = "1" Then setGridValue = "selRequiredGenkoColumnUra"
                            If Item(setGridValue) <> "" Then
                                column_array = Item(setGridValue).Split(","c)
                                For Each val As String In column_array
                                    row = tble.TableValue.NewRow()
                                    row.Item(tblPTMEnableGenkoColumn.sOrgaID) = dbValue_keyTable.Item(PTM.sOrgaID)
                                    row.Item(tblPTMEnableGenkoColumn.lID) = dbValue_keyTable.Item(PTM.lID)
                                    row.Item(tblPTMEnableGenkoColumn.sColumn) = val
                                    row.Item(tblPTMEnableGenkoColumn.lType) = "1"
                                    tble.TableValue.Rows.Add(row)
                                    isSetTable = True
                                Next
                            End If
                        End If
                        dbValue.DBBeginTransaction()
                        ' Old rows are deleted even when no new rows were chosen, so clearing both
                        ' lists removes the record's genko-column settings.
                        canUpdateSql = tble.DBDelete(mainsql)
                        ' canUpdateSql carries the delete's result forward; when isSetTable is
                        ' False the empty table is not inserted.
                        If (isSetTable And canUpdateSql) Then
                            canUpdateSql = tble.DBInsert(Nothing)
                        End If
                        If canUpdateSql Then
                            If (Item("Edit_Mode") = "I") Then
                                canUpdateSql = dbValue.DBInsert(Nothing)
                            Else
                                canUpdateSql = dbValue.DBUpdate("", True, Nothing, True, True)
                            End If
                        End If
                        ' Commit and rollback both go through dbValue, which began the transaction
                        ' before the genko-column delete.
                        If canUpdateSql Then
                            dbValue.DBCommit()
                            result = True
                        Else
                            dbValue.DBRollBack()
                            result = False
                        End If
                    Else
                        If (Item("Edit_Mode") = "I") Then
                            result = dbValue.DBInsert(Nothing)

                        Else
                            result = dbValue.DBUpdate("", True, Nothing, True, True)
                        End If
                    End If
                End If
            Case Else
                clsLog.Debug("正しくないモードが設定されています。", Nothing)
        End Select
        Return result
    End Function

End Class
