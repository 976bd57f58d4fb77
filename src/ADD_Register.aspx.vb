' Saves an office address record. result_initProc checks authority and sets up the page, and
' register_MainProc inserts or updates the submitted row in one transaction, optionally mirroring
' it to a paired organization. The pairing depends on the login organization's iGaikinFlg: the
' partner ID is the login ID with "_mdrt" appended, or with its last five characters removed when
' the flag is "2". After a commit, the address JavaScript is regenerated for the front and back
' print sides of the displayed organization, and also for the partner when one exists.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports BizCardWEB.ConfigKeys

Public Class ADD_Register
    Inherits Register_PageBase

    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
        Else
            ' Same rule as the list page: ippan, shonin and dairiShinsei are refused, and kanri
            ' and dairiKanri need iAddMasterFlg "1". A failure to read or parse the competence
            ' counts as refused.
            Dim competencecheck As Boolean = False
            'アクセス許可チェック
            Try

                Select Case Integer.Parse(_dc_loginADM(ADM.iCompetence))
                    Case clsCommon.iCompetence.ippan
                        competencecheck = True
                        Exit Select
                    Case clsCommon.iCompetence.shonin, clsCommon.iCompetence.dairiShinsei
                        competencecheck = True
                        Exit Select
                    Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                        If Not _dc_loginOGM(OGM.iAddMasterFlg).Equals("1") Then
                            competencecheck = True
                        End If
                        Exit Select
                End Select


            Catch ex As Exception
                competencecheck = True
            End Try

            If competencecheck Then
                '権限なし
                Call notCompetenceError()
            End If

            ' When no backPage was submitted, the back link goes to ADD_List.aspx; otherwise the
            ' submitted backPage is used.
            Call set_PageDataProc("ADD_Search.aspx", IIf(Me("backPage").Equals(""), "ADD_List.aspx", Me("backPage")), "%ADD_Master_Title%", "")

        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = tblAddMaster.tableName
    End Sub

    ''' <summary>
    ''' Points the new-entry link of the page at ADD_Edit.aspx.
    ''' </summary>
    Public Overrides Sub replaceNewEditPath()
        Call setReplace_Value("%newProc_URL%", "ADD_Edit.aspx")
    End Sub


    ''' <summary>
    ''' Returns True only when all writes succeeded and were committed; any False result leads to a
    ''' rollback at the end. Key values are collected before the transaction starts, so a row with a
    ''' null key column returns False without touching the database.
    ''' </summary>
    Protected Overrides Function register_MainProc() As Boolean
        Dim result As Boolean = False
        '[0]TableKey , [1]TableValue
        Dim TableKeyValue As New Dictionary(Of String, String)

        ' TableKeyValue maps each key column to its value. Because Add throws on a repeated key,
        ' the table is expected to hold a single row.
        For Each s As String In dbValue.GetTableKey
            For Each r As DataRow In dbValue.TableValue.Rows
                If IsDBNull(r(s)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                    Return False
                Else
                    TableKeyValue.Add(s, clsCommon.DBNull2String(r(s)))
                End If
            Next
        Next

        dbValue.DBBeginTransaction()
        '入力フォ
        Dim mode As String = Me("Edit_Mode")
        ' Edit_Mode "I" inserts only when no row with the same key exists, and "U" updates. Any
        ' other mode leaves result False, so the transaction is rolled back.
        Select Case mode
            'インサートの場合
            Case "I"
                If dbValue.DBSelectCount(dbValue.createWhere(TableKeyValue, False, True, True, False), True) > 0 Then
                    '変更対象のデータが存在するとき
                    result = False
                    Call setMSG("%ADD_Msg_Error001%")
                Else

                    result = dbValue.DBInsert(Nothing)

                End If

            'アップデート時
            Case "U"

                result = dbValue.DBUpdate("", True, Nothing, True, True)


            Case Else

        End Select
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If result Then
                ' The record is copied to the partner organization only when the first save
                ' succeeded and the login organization's iGaikinFlg is not "0".
                If Not _dc_loginOGM(OGM.iGaikinFlg) = "0" Then
                    clsLog.Debug("--------START 外勤、外勤MDRTで同じ住所マスタを登録する--------", Nothing)

                    Dim ogaID As String = ""
                    If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                        ' Flag "2" strips the five-character suffix, so "abc_mdrt" becomes "abc";
                        ' any other non-zero flag appends it, so "abc" becomes "abc_mdrt". An ID
                        ' shorter than five characters makes Substring throw here.
                        ogaID = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - 5)
                    Else
                        ogaID = _dc_loginOGM(OGM.sOrgaID) & "_mdrt"
                    End If

                    Dim dc_checkMDRTADD As New clsDataTable(OGM.tableName, DBConnection)

                    Dim tvPK As New Dictionary(Of String, String)

                    tvPK.Add(OGM.sOrgaID, ogaID)

                    ' The copy is made only if the partner ID exists in the organization master;
                    ' otherwise result keeps the outcome of the first save.
                    If dc_checkMDRTADD.DBSelectCount(dc_checkMDRTADD.createWhere(tvPK, False, True, True, False), True) > 0 Then

                        ' Both the key used for the duplicate check and the organization of the
                        ' first data row are switched to the partner. The same insert or update
                        ' then runs inside the still-open transaction, so either both records are
                        ' committed or both are rolled back.
                        TableKeyValue(tblAddMaster.sOrgaID) = ogaID
                        dbValue.TableValue.Rows.Item(0)(tblAddMaster.sOrgaID) = ogaID
                        Select Case mode
                            'インサートの場合
                            Case "I"
                                If dbValue.DBSelectCount(dbValue.createWhere(TableKeyValue, False, True, True, False), True) > 0 Then
                                    '変更対象のデータが存在するとき
                                    result = False
                                    Call setMSG("%ADD_Msg_Error001%")
                                Else

                                    result = dbValue.DBInsert(Nothing)

                                End If

                                'アップデート時
                            Case "U"
                                result = dbValue.DBUpdate("", True, Nothing, True, True)


                            Case Else

                        End Select
                    End If

                    clsLog.Debug("--------END 外勤、外勤MDRTで同じ住所マスタを登録する--------", Nothing)

                End If
            End If
        End If


        ' The commit happens before the JavaScript files are built, so a failure there redirects
        ' to the error page but leaves the saved data in place.
        If result Then
            dbValue.DBCommit()
            Dim db__ADDlis As Dictionary(Of String, String) = dbValue.getRow2dc(Nothing)

            ' The JavaScript is built for the login's organization. The exception is a login whose
            ' organization ID is "0" with MakeSideADDMente "ON", which uses the saved row's
            ' organization instead.
            Dim dispOrgaID As String = _dc_loginADM(ADM.sOrgaID)
            If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
                dispOrgaID = db__ADDlis(tblAddMaster.sOrgaID)
            End If
            If clsWebCommon.create_js_AddMaster(dispOrgaID, clsCommon.PrintSide.Omote) Then
            Else
                Response.Redirect(clsWebCommon.SendErrPage("%ADD_Msg_Error002%", "ADD_Search.aspx", Nothing, Nothing, "", ""))
            End If
            If clsWebCommon.create_js_AddMaster(dispOrgaID, clsCommon.PrintSide.Ura) Then
            Else
                Response.Redirect(clsWebCommon.SendErrPage("%ADD_Msg_Error002%", "ADD_Search.aspx", Nothing, Nothing, "", ""))
            End If

            ' Recomputes the partner ID with the same flag rule and rechecks that it exists in the
            ' organization master, then builds both print sides for it.
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                If Not _dc_loginOGM(OGM.iGaikinFlg) = "0" Then
                    clsLog.Debug("--------START 外勤、外勤MDRTで同じJSを作成する--------", Nothing)

                    Dim ogaID As String = ""
                    If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                        ogaID = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - 5)
                    Else
                        ogaID = _dc_loginOGM(OGM.sOrgaID) & "_mdrt"
                    End If

                    Dim dc_checkMDRTADD As New clsDataTable(OGM.tableName, DBConnection)

                    Dim tvPK As New Dictionary(Of String, String)

                    tvPK.Add(OGM.sOrgaID, ogaID)

                    If dc_checkMDRTADD.DBSelectCount(dc_checkMDRTADD.createWhere(tvPK, False, True, True, False), True) > 0 Then
                        Dim dispOrgaIDadd As String = ogaID
                        If clsWebCommon.create_js_AddMaster(dispOrgaIDadd, clsCommon.PrintSide.Omote) Then
                        Else
                            Response.Redirect(clsWebCommon.SendErrPage("%ADD_Msg_Error002%", "ADD_Search.aspx", Nothing, Nothing, "", ""))
                        End If
                        If clsWebCommon.create_js_AddMaster(dispOrgaIDadd, clsCommon.PrintSide.Ura) Then
                        Else
                            Response.Redirect(clsWebCommon.SendErrPage("%ADD_Msg_Error002%", "ADD_Search.aspx", Nothing, Nothing, "", ""))
                        End If
                    End If

                    clsLog.Debug("--------END 外勤、外勤MDRTで同じJSを作成する--------", Nothing)

                End If
            End If

        Else
            dbValue.DBRollBack()
        End If


        Return result

    End Function

End Class
