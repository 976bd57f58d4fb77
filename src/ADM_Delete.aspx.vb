' Deletes ADM records chosen by organization and number pairs. CheckWhereValue validates the
' submitted comma-separated keys, counts the matching records and stores the delete condition in
' sWhere. delete_MainProc then uses that condition to delete from the ADM table and through
' clsMSDTable in one transaction. When the login organization has a partner organization, the
' matching records are deleted there as well. result_initProc checks authority before any of this
' is set up.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BizCardWEB.ConfigKeys

Public Class ADM_Delete
    Inherits Delete_PageBase

    ''' <summary>
    ''' These fields are filled by setBackValue from session values stored under the matching ADM
    ''' column names.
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
    Protected Sub setBackValue()

        sSyain_Value = Session(ADM.sSyainNo)
        sNameSei_Value = Session(ADM.sNameSei)
        sNameMei_Value = Session(ADM.sNameMei)
        iCompetence_Value = Session(ADM.iCompetence)
        sEMail_Value = Session(ADM.sEMail)
        sBusho_Value = Session(ADM.sBusho)
        sKanriID_Value = Session(ADM.sKanriID)
        sHiKanriID_Value = Session(ADM.sHiKanriID)
        iRecvAplyMail_Value = Session(ADM.iRecvAplyMail)
        ' BACKURL takes the submitted backPage value as is.
        BACKURL = Me("backPage")

    End Sub

    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
        Else
            ' ippan is refused; shonin needs ShoninCheck_ADM "1" or "2"; kanri and dairiKanri need
            ' iSyainFlg "1". dairiShinsei needs the ADM_DairiShinseiSyainMaster setting "ON" plus
            ' ShoninCheck_ADM "1" or "2".
            Dim competencecheck As Boolean = False
            'アクセス許可チェック
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    competencecheck = True
                    Exit Select
                Case clsCommon.iCompetence.shonin
                    If _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                    Else
                        competencecheck = True
                    End If
                    Exit Select
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    If Not _dc_loginOGM(OGM.iSyainFlg).Equals("1") Then
                        competencecheck = True
                    End If
                    Exit Select
                Case clsCommon.iCompetence.dairiShinsei
                    If clsSettingXML._dcXMLValue(ConfigKeys.ADM_DairiShinseiSyainMaster).Equals("ON") Then
                        If _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                        Else
                            competencecheck = True
                        End If
                    Else
                        competencecheck = True
                    End If
                    Exit Select
            End Select
            If competencecheck Then
                '権限なし
                Call notCompetenceError()
            End If

            Call set_PageDataProc("ADM_Search.aspx", IIf(Me("backPage").Equals(""), "ADM_List.aspx", Me("backPage")), "%ADM_Master_Title%", "")

        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = ADM.tableName
    End Sub
    ''' <summary>
    ''' Returns True only when every delete succeeded and was committed. When isDelete is False,
    ''' nothing is deleted, errMSG is shown and False is returned. Any exception is logged, rolled
    ''' back and reported as False.
    ''' </summary>
    Public Overrides Function delete_MainProc() As Boolean
        Dim result As Boolean = False
        Try
            If isDelete Then
                Dim dc_MSD As New clsMSDTable("", dbValue.dbconnect)
                dbValue.DBBeginTransaction()

                ' VB's And evaluates both sides, so the clsMSDTable delete runs even when the ADM
                ' delete fails; result is True only when both return True.
                result = dbValue.DBDelete(sWhere) And dc_MSD.DBDelete(sWhere)

                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                    If result Then
                        ' The partner ID is derived as on the address register page: flag "2"
                        ' removes the last five characters, and any other non-zero flag appends
                        ' "_mdrt".
                        If Not _dc_loginOGM(OGM.iGaikinFlg) = "0" Then
                            clsLog.Debug("--------START 外勤、外勤MDRTで同じ社員を削除する--------", Nothing)

                            Dim ogaID As String = ""
                            If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                                ogaID = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - 5)
                            Else
                                ogaID = _dc_loginOGM(OGM.sOrgaID) & "_mdrt"
                            End If

                            Dim dc_checkMDRTSYAIN As New clsDataTable(OGM.tableName, DBConnection)

                            Dim tvPK As New Dictionary(Of String, String)

                            tvPK.Add(OGM.sOrgaID, ogaID)

                            If dc_checkMDRTSYAIN.DBSelectCount(dc_checkMDRTSYAIN.createWhere(tvPK, False, True, True, False), True) > 0 Then

                                ' The partner's condition comes from dbPK2whereA_otherOrgaID with
                                ' the partner ID. result is replaced by the outcome of the partner
                                ' deletes, so a failure there rolls back the first deletes too.
                                Dim where As String = dbPK2whereA_otherOrgaID(dbValue, ogaID)

                                result = dbValue.DBDelete(where) And dc_MSD.DBDelete(where)

                            End If

                            clsLog.Debug("--------END 外勤、外勤MDRTで同じ社員を削除する--------", Nothing)

                        End If
                    End If
                End If
                If result Then
                    dbValue.DBCommit()
                Else
                    dbValue.DBRollBack()
                End If
            Else
                Call setMSG(Me.errMSG)
            End If
        Catch ex As Exception
            '例外処理
            clsLog.Err("削除処理で例外が発生しました。", ex)
            dbValue.DBRollBack()
            result = False
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Returns True when the submitted keys are usable and the count check passes. As a side
    ''' effect, it leaves the delete condition in sWhere for delete_MainProc.
    ''' </summary>
    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START", Nothing)

        Dim result As Boolean = False

        Dim OrgaID As String = Me(ADM.sOrgaID)
        Dim SyainID As String = Me(ADM.sSyainNo)

        clsLog.Debug(ADM.sOrgaID & "=" & OrgaID, Nothing)
        clsLog.Debug(ADM.sSyainNo & "=" & SyainID, Nothing)

        If Trim(OrgaID) = "" Then
            clsLog.Debug("Input Value Error " & ADM.sOrgaID, Nothing)
            Return result
        End If
        If Trim(SyainID) = "" Then
            clsLog.Debug("Input Value Error " & ADM.sSyainNo, Nothing)
            Return result
        End If

        ' Both fields may hold several comma-separated values, and every element must be
        ' non-blank. For example, "A,,B" is rejected because its middle element is empty.
        Dim setOrgaID() As String = Split(OrgaID, ",")
        Dim setSyainID() As String = Split(SyainID, ",")

        Dim i As Long = 0
        For i = 0 To setOrgaID.Length - 1
            If Trim(setOrgaID(i)) = "" Then
                clsLog.Debug("Input Value Error " & setOrgaID(i), Nothing)
                Return result
            End If
        Next
        For i = 0 To setSyainID.Length - 1
            If Trim(setSyainID(i)) = "" Then
                clsLog.Debug("Input Value Error " & setSyainID(i), Nothing)
                Return result
            End If
        Next

        '削除可能数
        Dim max As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        ' chkcount is the longer of the two lists; three organization IDs and five numbers give 5.
        ' MASTER_PAGEMAX must parse as an integer, or Integer.Parse throws.
        Dim chkcount As Integer = setOrgaID.Length
        If chkcount < setSyainID.Length Then
            chkcount = setSyainID.Length
        End If
        '削除対象のレコード数
        dbValue = New clsDataTable(ADM.tableName, DBConnection)
        ' sWhere is built from dbValue by dbPK2whereA, and the number of matching records is then
        ' counted with it.
        sWhere = dbPK2whereA(dbValue)
        Dim count As Integer = dbValue.DBSelectCount(sWhere, True)
        ' dbValue is cleared after counting, so it has to be assigned again before delete_MainProc
        ' uses it.
        dbValue = Nothing

        ' Delete_NumCheck is given the allowed maximum, the requested count and the matched count;
        ' a False result rejects the request.
        If clsCommon.Delete_NumCheck(max, chkcount, count, True) = False Then
            Return result
        End If
        result = True

        clsLog.Debug("E N D", Nothing)
        Return result
    End Function


End Class
