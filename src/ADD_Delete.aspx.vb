' Deletes address-master rows chosen on the list page, for users whose authority level and
' organisation flag allow it. CheckWhereValue validates the posted comma-separated organisation
' and office IDs, builds sWhere from the table keys and counts the matching rows. delete_MainProc
' then deletes with that sWhere inside one transaction, can also delete the same rows for the
' paired field organisation, and afterwards regenerates the address-master JS for each affected
' organisation. result_initProc gates access and sets the back page, and setTableName points the
' shared base at the address-master table.
Imports BizCardWEB.clsDataTable

Public Class ADD_Delete
    Inherits Delete_PageBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' 初期処理の前処理
    ''' </summary>
    Public Overrides Sub result_initProc()
        'スマホチェック
        If isMobile() Then
            mobileError()
        End If
        ' bcheck becomes True for general, approver and proxy-applicant users, for administrators
        ' whose organisation lacks iAddMasterFlg "1", and when the authority value does not parse
        ' as an integer; any other authority value leaves it False.
        Dim bcheck As Boolean = False
        Try
            Select Case Integer.Parse(_dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    bcheck = True
                Case clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei
                    bcheck = True
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    If (Not _dc_loginOGM(OGM.iAddMasterFlg).Equals("1")) Then
                        bcheck = True
                    End If
            End Select
        Catch ex As Exception
            bcheck = True
        End Try
        If bcheck = True Then
            notCompetenceError()
        End If
        '前ページ設定
        set_PageDataProc("ADD_Search.aspx ", IIf(Me("backPage").Equals(""), "ADD_List.aspx", Me("backPage")), "%ADD_Master_Title%", "")
    End Sub

    ''' <summary>
    ''' テーブル名取得
    ''' </summary>
    Public Overrides Sub setTableName()
        tableName = tblAddMaster.tableName
    End Sub

    ''' <summary>
    ''' 削除メイン処理
    ''' </summary>
    Public Overrides Function delete_MainProc() As Boolean
        ' rtn carries the outcome of each delete step and decides between commit and rollback.
        Dim rtn As Boolean = False

        Try
            ' When isDelete is False no delete runs, errMSG is passed to setMSG and rtn stays
            ' False.
            If isDelete Then
                'メイン削除実行
                dbValue.DBBeginTransaction()
                ' sWhere is the key condition that CheckWhereValue built from the posted IDs.
                rtn = dbValue.DBDelete(sWhere)

                'Addマスタ用JS作成
                If (clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") = True) Then
                    'SETTINGS外勤、外勤MDRTで別住所を有効に設定している。
                    If rtn Then
                        '削除成功の場合
                        If (_dc_loginOGM(OGM.iGaikinFlg) <> "0") Then
                            ' 外勤か、外勤MDRTか

                            clsLog.Debug("--------START 外勤、外勤MDRTで同じ住所マスタを削除する--------")

                            'Orgaテーブルから組織IDが異なるレコードを取得
                            Dim sql As String = ""
                            ' The paired organisation ID is derived here: flag "2" drops the last
                            ' five characters, so "ABC_mdrt" becomes "ABC"; any other non-zero
                            ' flag appends "_mdrt", so "ABC" becomes "ABC_mdrt". The variable
                            ' named sql holds this ID, not SQL text.
                            If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                                ' 外勤MDRTの場合、MDRTを省略
                                sql = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - Len("_mtrd"))
                            Else
                                ' 外勤の場合、_MDRT を末尾につける
                                sql = _dc_loginOGM(OGM.sOrgaID) + "_mdrt"
                            End If
                            Dim cOrga As New clsDataTable(OGM.tableName, DBConnection)

                            Dim dictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
                            dictionary.Add(OGM.sOrgaID, sql)
                            ' The second delete runs only if an OGM row with the paired ID exists;
                            ' otherwise rtn keeps the result of the first delete.
                            If cOrga.DBSelectCount(cOrga.createWhere(dictionary)) > 0 Then
                                Dim where As String = dbPK2whereA_otherOrgaID(dbValue, sql)
                                ' dbPK2whereA_otherOrgaID builds the key condition for the paired
                                ' organisation ID, and its result replaces rtn, so a failed second
                                ' delete also rolls back the first.
                                rtn = dbValue.DBDelete(where)
                            End If
                            clsLog.Debug("--------END 外勤、外勤MDRTで同じ住所マスタを削除する--------")
                        End If
                    End If
                End If

                ' Commit happens only when every attempted delete succeeded; any False result
                ' undoes them all.
                If rtn Then
                    dbValue.DBCommit()
                Else
                    dbValue.DBRollBack()
                End If
            Else
                setMSG(errMSG)
            End If
        Catch ex As Exception
            clsLog.Err("削除処理で例外が発生しました。", ex)
            ' An exception from any step rolls back the open transaction and reports failure.
            dbValue.DBRollBack()
            rtn = False
        End Try
        If rtn Then
            ' Company-wide users (setting ON and login organisation "0") regenerate the JS for
            ' each distinct organisation in the posted sOrgaID list; all other users regenerate it
            ' only for their own organisation.
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And _dc_loginADM(ADM.sOrgaID).Equals("0") Then
                ' An empty sOrgaID list skips regeneration and leaves rtn True.
                If Not Me("sOrgaID").Trim().Length = 0 Then
                    Dim sOrgaIDList() As String = Me("sOrgaID").Split(",")
                    Dim sOrgaIDSyuiList() As String = Nothing
                    Dim sOrgaIDCnt As Integer = -1
                    Dim i As Long = 0
                    Dim j As Long = 0
                    ' Keeps the first occurrence of each ID in its original order, comparing exact
                    ' strings without trimming: "A,B,A" yields A and B.
                    For i = 0 To sOrgaIDList.Count() - 1
                        If i = 0 Then
                            '初めの値の格納
                            sOrgaIDCnt += 1
                            ReDim Preserve sOrgaIDSyuiList(sOrgaIDCnt)
                            sOrgaIDSyuiList(sOrgaIDCnt) = sOrgaIDList(i)
                        Else
                            '重複チェック
                            Dim bDouble As Boolean = False
                            For j = 0 To sOrgaIDSyuiList.Count() - 1
                                If sOrgaIDSyuiList(j) = sOrgaIDList(i) Then
                                    bDouble = True
                                End If
                            Next
                            If bDouble = False Then
                                ' !bDouble の場合 bDouble = false
                                sOrgaIDCnt += 1
                                ReDim Preserve sOrgaIDSyuiList(sOrgaIDCnt)
                                sOrgaIDSyuiList(sOrgaIDCnt) = sOrgaIDList(i)
                            End If
                        End If
                    Next
                    If sOrgaIDSyuiList.Count() > 0 Then
                        For i = 0 To sOrgaIDSyuiList.Count() - 1
                            ' Both variants, 0 and 1, are generated for each organisation; rtn
                            ' ends up holding only the last call's result, while errMSG records
                            ' any failed call.
                            rtn = clsWebCommon.create_js_AddMaster(sOrgaIDSyuiList(i), 0)
                            If rtn = False Then
                                errMSG = "%ADD_Msg_Error002%"
                            End If
                            rtn = clsWebCommon.create_js_AddMaster(sOrgaIDSyuiList(i), 1)
                            If rtn = False Then
                                errMSG = "%ADD_Msg_Error002%"
                            End If
                        Next
                    End If
                End If
            Else
                rtn = clsWebCommon.create_js_AddMaster(_dc_loginADM(ADM.sOrgaID), 0)
                If rtn = False Then
                    errMSG = "%ADD_Msg_Error002%"
                End If
                rtn = clsWebCommon.create_js_AddMaster(_dc_loginADM(ADM.sOrgaID), 1)
                If rtn = False Then
                    errMSG = "%ADD_Msg_Error002%"
                End If
            End If
        End If

        Return rtn
    End Function


    ''' <summary>
    ''' WHEREの値チェック
    ''' </summary>
    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START")
        Dim rtn As Boolean = False
        Dim sSetOrgaID As String = Me(tblAddMaster.sOrgaID)
        Dim sSetOfficeID As String = Me(tblAddMaster.sOfficeID)
        clsLog.Debug(tblAddMaster.sOrgaID & "=" & sSetOrgaID)
        clsLog.Debug(tblAddMaster.sOfficeID & "=" & sSetOfficeID)
        ' Returns False at the first blank value: a missing sOrgaID or sOfficeID field, or any
        ' empty entry in either comma list, such as "A,,B".
        If Trim(sSetOrgaID) = "" Then
            clsLog.Debug("Input Value Error " & tblAddMaster.sOrgaID)
            Return rtn
        End If
        If Trim(sSetOfficeID) = "" Then
            clsLog.Debug("Input Value Error " & tblAddMaster.sOfficeID)
            Return rtn
        End If
        Dim sSetOrgaIDList() As String = Split(sSetOrgaID, ",")
        Dim sSetOfficeIDList() As String = Split(sSetOfficeID, ",")
        Dim i As Long = 0
        For i = 0 To sSetOrgaIDList.Length() - 1
            If Trim(sSetOrgaIDList(i)) = "" Then
                clsLog.Debug("Input Value Error " & sSetOrgaIDList(i))
                Return rtn
            End If
        Next
        For i = 0 To sSetOfficeIDList.Length() - 1
            If Trim(sSetOfficeIDList(i)) = "" Then
                clsLog.Debug("Input Value Error " & sSetOfficeIDList(i))
                Return rtn
            End If
        Next
        '削除実行
        Dim iCompetence As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        ' iSetCnt is the length of the longer list: 3 organisation IDs and 5 office IDs give 5.
        Dim iSetCnt As Integer = sSetOrgaIDList.Length
        If sSetOfficeIDList.Length > sSetOrgaIDList.Length Then
            iSetCnt = sSetOfficeIDList.Length
        End If
        ' A fresh table object builds sWhere from the posted keys and counts the matching rows.
        ' The object is released afterwards, while sWhere is kept for delete_MainProc.
        dbValue = New clsDataTable(tblAddMaster.tableName, DBConnection)
        sWhere = dbPK2whereA(dbValue)
        Dim iDBCnt As Integer = dbValue.DBSelectCount(sWhere)
        dbValue = Nothing
        '削除データのnumCheck
        rtn = clsCommon.Delete_NumCheck(iCompetence, iSetCnt, iDBCnt, True)
        clsLog.Debug("E N D")
        Return rtn
    End Function

End Class
