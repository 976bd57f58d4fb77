' Saves a posted busho master row as an insert or an update, chosen by the Edit_Mode request
' value. result_initProc turns away mobile clients and disqualified competence levels, stamps the
' update time and the login's employee number into browserData, and sets the page data.
' register_MainProc then checks the keys and the mode before writing through dbValue.
Option Strict On

Imports System.Web
Imports BizCardWEB.clsCommon

Public Class BushoMaster_Register
    Inherits BizCardWEB.Register_PageBase

    Public Overrides Sub result_initProc()

        '//PC専用チェック
        If Me.isMobile Then
            Me.mobileError()
            Exit Sub
        End If
        '//権限チェック
        Dim bolCompetenceFlg As Boolean = False
        Try
            Select Case Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
                Case 0
                    ' 表示
                    bolCompetenceFlg = True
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
            bolCompetenceFlg = True

        End Try

        If bolCompetenceFlg Then
            Me.notCompetenceError()
        End If

        ' The time is written as yyyy/MM/dd HH:mm:ss on a 24-hour clock.
        browserData.Add(tblBushoMaster.dUpdate, Now.ToString("yyyy/MM/dd HH:mm:ss"))
        browserData.Add(tblBushoMaster.sUpSyainNo, dc_loginADM(ADM.sSyainNo))
        Me.set_PageDataProc("BushoMaster_Search.aspx", Me("backPage"), "%BushoMaster_Master_Title%", "")


    End Sub

    Public Overrides Sub setTableName()

        tableName = tblBushoMaster.tablename

    End Sub

    Public Overrides Sub replaceNewEditPath()
        ' The new-entry link leads back to the edit page.
        Me.setReplace_Value("%newProc_URL%", "BushoMaster_Edit.aspx")
    End Sub

    Protected Overrides Function register_MainProc() As Boolean

        Dim bolReg As Boolean = False
        Dim dcPKeys As New Dictionary(Of String, String)

        ' Collects every key value from every row; a null key logs an error and returns False
        ' before anything is written.
        For Each sPKname In dbValue.GetTableKey
            For Each dbRow As DataRow In dbValue.TableValue.Rows
                If IsDBNull(dbRow(sPKname)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません", Nothing)
                    Exit Function
                Else
                    dcPKeys.Add(sPKname, clsCommon.DBNull2String(dbRow(sPKname)))
                End If
            Next
        Next

        clsLog.Debug("Edit_Mode : " & Me("Edit_Mode"), Nothing)

        Select Case Me("Edit_Mode")
            Case "I", "U"

            Case Else

                clsLog.Debug("正しくないモードが設定されています。", Nothing)

                Exit Function
        End Select
        Dim bolmode As Boolean = True
        If Me("Edit_Mode") = "I" Then
            Dim sWhere As String = dbValue.createWhere(dcPKeys, False, True, True, False)
            ' An insert whose keys already match a stored row is refused with an error message,
            ' and bolmode keeps the write from running.
            If dbValue.DBSelectCount(sWhere, True) > 0 Then
                bolReg = False
                setMSG("%Register_PageBase_Msg_Error002%")
                bolmode = False
            End If
        End If

        If bolmode Then
            If Me("Edit_Mode") = "I" Then
                bolReg = dbValue.DBInsert(Nothing)
            Else
                bolReg = dbValue.DBUpdate("", True, Nothing, True, True)
            End If
        End If

        Return bolReg

    End Function

End Class
