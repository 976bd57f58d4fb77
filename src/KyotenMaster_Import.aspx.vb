''' <summary>
''' Runs the Kyoten master import page. result_initProc turns away mobile clients and users without
''' the required competence, then sets the return target and title tokens. setTableName points the
''' import base at KyotenMasterTable, and checkFile accepts every file. After the base import,
''' completeProc rebuilds the edit input form and the Kyoten master script for the login
''' organisation, and it joins any failure tokens into one message.
''' </summary>
Public Class KyotenMaster_Import
    Inherits Import_PageBase

    Protected Overrides Function checkFile() As Boolean
        checkFile = True
    End Function

    Public Overrides Sub result_initProc()

        Dim bcError As Boolean = False
        If isMobile() Then
            mobileError()
        Else
            bcError = False
            Try
                ' Competence 0, 1 and 4 are refused, and 2 and 5 also need the Kyoten master flag
                ' to be "1". Any other number passes, and a non-numeric value is refused in the
                ' Catch.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        bcError = True
                    Case 1
                        bcError = True
                    Case 2, 5
                        If Not dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1") Then
                            bcError = True
                        End If
                    Case 4
                        bcError = True
                End Select
            Catch ex As Exception
                bcError = True

            End Try

            If bcError Then
                notCompetenceError()
            End If
            Call set_PageDataProc("KyotenMaster_Search.aspx", "", "%KyotenMaster_Master_Title%", "")
            Call setTitle("%KyotenMaster_Import_Title%")
        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = KyotenMasterTable.tableName
    End Sub

    Public Overrides Sub completeProc()
        Dim msg As String = String.Empty
        MyBase.completeProc()
        Dim mefc As New clsMakeEditInputForm(_dc_loginOGM(OGM.sOrgaID), "", DBConnection)
        If mefc.makeInputFormMain(DBConnection) = False Then
            msg = "%KyotenMaster_Msg_Err004%<br>%KyotenMaster_Msg_Err005%<BR>"
        End If

        Try
            ' This runs even when the form rebuild failed. A False result or an exception adds
            ' Err011, after a <BR> when a message already exists.
            If Not clsCommon.lf_MakeKyotenMasterJS(_dc_loginOGM(OGM.sOrgaID), DBConnection) Then
                If msg <> String.Empty Then
                    msg &= "<BR>"
                End If
                msg &= "%KyotenMaster_Msg_Err011%"
            End If
        Catch ex As Exception
            clsLog.Debug(ex.Message, ex)
            If msg <> String.Empty Then
                msg &= "<BR>"
            End If
            msg &= "%KyotenMaster_Msg_Err011%"
        End Try

        If msg <> String.Empty Then
            setMSG(msg)
        End If
    End Sub

End Class
