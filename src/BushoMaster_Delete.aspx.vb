' Deletes busho master rows chosen by comma-separated organization ID and ID values taken from the
' request. result_initProc first turns away mobile clients and users whose competence level
' disqualifies them, then sets the search page, the back page and the title. CheckWhereValue
' validates both value lists, builds the where clause into the shared sWhere field and passes the
' row count to Delete_NumCheck. delete_MainProc then deletes with that same sWhere, so it depends
' on CheckWhereValue having run first.
Option Strict On

Imports System.Web
Imports BizCardWEB.clsCommon

Public Class BushoMaster_Delete
    Inherits BizCardWEB.Delete_PageBase


    Public Overrides Sub result_initProc()

        '//PC専用チェック
        If Me.isMobile Then
            Me.mobileError()
            Exit Sub
        End If
        '//権限チェック
        Dim bolCompetenceFlg As Boolean = False
        ' Any unlisted level such as 3 leaves the flag False, and the page carries on.
        Try
            ' A non-numeric level makes Integer.Parse throw, and the Catch below then refuses the
            ' user.
            Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case 0
                    ' 表示
                    bolCompetenceFlg = True
                ' Levels 2 and 5 pass only when the login organization's pattern flag is exactly
                ' "1"; any other value refuses them.
                Case 2, 5
                    ' データチェック
                    If Not dc_loginOGM(OGM.iPatternFlg).Equals("1") Then
                        bolCompetenceFlg = True
                    End If
                Case 1
                    '表示不可
                    bolCompetenceFlg = True
                Case 4
                    '閲覧のみ（物理削除出来ず）
                    bolCompetenceFlg = True
            End Select

        Catch ex As Exception
            ' Any failure while reading or parsing the level refuses access rather than letting
            ' the check pass.
            bolCompetenceFlg = True

        End Try

        If bolCompetenceFlg Then
            Me.notCompetenceError()
        End If

        ' When the request's backPage is empty, the list page becomes the return target.
        Me.set_PageDataProc("BushoMaster_Search.aspx", _
                        CStr(IIf(Me("backPage").Equals(""), "BushoMaster_List.aspx", Me("backPage"))), _
                        "%Busho_Master_Title%", _
                        "")
    End Sub

    Public Overrides Sub setTableName()

        tableName = tblBushoMaster.tablename

    End Sub

    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START", Nothing)
        ' Every early Exit Function below leaves this False; only a full pass reaches the True
        ' assignment.
        CheckWhereValue = False

        Dim strOrgaIDValue As String = CStr(Me(tblBushoMaster.sOrgaID))
        Dim strsIDValue As String = CStr(Me(tblBushoMaster.sID))
        clsLog.Debug(tblBushoMaster.sOrgaID & "=" & strOrgaIDValue, Nothing)
        clsLog.Debug(tblBushoMaster.sID & "=" & strsIDValue, Nothing)
        If (Trim(strOrgaIDValue) = "") Then
            clsLog.Debug("Input Value Error " & tblBushoMaster.sOrgaID, Nothing)
            Exit Function
        End If
        If Trim(strsIDValue) = "" Then
            clsLog.Debug("Input Value Error " & tblBushoMaster.sID, Nothing)
            Exit Function
        End If

        Dim outValue As String
        Dim strOrgaIDArray() As String
        Dim strsIDArray() As String
        ' Each field may hold several keys: "1,2" splits into "1" and "2", and each item is
        ' checked separately below.
        strOrgaIDArray = Split(strOrgaIDValue, ",")
        strsIDArray = Split(strsIDValue, ",")
        Dim CNT As Integer = 0

        For CNT = 0 To strOrgaIDArray.Length - 1
            outValue = Trim(strOrgaIDArray(CNT))
            ' A blank item, such as the middle one in "1,,2", rejects the whole request.
            If outValue = "" Then
                clsLog.Debug("Input Value Error " & strOrgaIDArray(CNT), Nothing)
                Exit Function
            End If
        Next

        For CNT = 0 To strsIDArray.Length - 1
            outValue = Trim(strsIDArray(CNT))
            If outValue = "" Then
                clsLog.Debug("Input Value Error " & strsIDArray(CNT), Nothing)
                Exit Function
            End If
        Next

        Dim iPageMAX As Integer
        Dim idx1 As Integer

        'pageMax
        iPageMAX = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))

        ' idx1 is the longer list's length, so 3 organization IDs with 2 IDs gives 3.
        idx1 = strOrgaIDArray.Length

        If strsIDArray.Length > idx1 Then
            idx1 = strsIDArray.Length
        End If

        dbValue = New clsDataTable(tblBushoMaster.tablename, DBConnection)

        '起動時呼び出される
        '閲覧時は、起動時に呼ばれない
        sWhere = dbPK2whereA(dbValue)

        ' The number of rows the built where clause matches goes with idx1 and the page maximum to
        ' Delete_NumCheck, and a False result ends the check.
        Dim iDBCount As Integer = dbValue.DBSelectCount(sWhere, True)

        dbValue = Nothing

        ' accParam 3.5
        If clsCommon.Delete_NumCheck( _
            iPageMAX, idx1, iDBCount, True) = False Then
            Exit Function
        End If

        CheckWhereValue = True

        clsLog.Debug("E N D", Nothing)

        Exit Function

    End Function

    Public Overrides Function delete_MainProc() As Boolean
        delete_MainProc = False

        Try
            If isDelete Then
                ' The delete runs in a transaction that commits only when DBDelete returns True
                ' and rolls back otherwise.
                dbValue.DBBeginTransaction()
                delete_MainProc = _
                    dbValue.DBDelete(sWhere)

                If delete_MainProc Then
                    dbValue.DBCommit()
                Else
                    dbValue.DBRollBack()
                End If
            Else
                ' When isDelete is False, no data is touched; errMSG is shown and the result stays
                ' False.
                setMSG(errMSG)
            End If
        Catch ex As Exception
            ' An exception during the delete is logged, the transaction is rolled back, and the
            ' method returns False.
            clsLog.Err("削除処理で例外が発生しました。", ex)
            dbValue.DBRollBack()
            delete_MainProc = False

        End Try

        Exit Function

    End Function

End Class
