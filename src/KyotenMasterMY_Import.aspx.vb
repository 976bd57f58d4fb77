' Runs the import screen for KyotenMasterMY rows. result_initProc gates on mobile clients and
' competence, then registers the search page with an empty list page and sets the import title.
' checkFile adds no check of its own. completeProc lets the base class finish the import and then
' rebuilds the base-list JS for the login organization. If the rebuild returns False or throws,
' the result message is replaced with Err011.
Imports System.Configuration.ConfigurationManager
Public Class KyotenMasterMY_Import
    Inherits Import_PageBase

    ''' <summary>
    ''' [I/F]唯一の派生元にあるメソッドを実装
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function checkFile() As Boolean
        ' Returning True accepts every file here, so any validation comes only from the base
        ' class.
        Return True
    End Function

    ''' <summary>
    ''' [I/F]唯一の派生元をオーバーライドする形で処理を定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()

        If isMobile() Then
            mobileError()
        Else

            '----------------------
            '権限チェック
            '----------------------
            Dim error_flg As Boolean = False
            '社員権限チェック 20110420
            Try
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 2, 3, 5
                        ' 2…OK, 3…OK, 5…OK
                    Case Else
                        '上記以外はエラー
                        error_flg = True
                End Select
            Catch ex As Exception
                '例外が発生した場合もエラー
                error_flg = True
            End Try

            If error_flg Then
                notCompetenceError()
            End If

            ' The list page argument is empty, unlike the delete and export screens.
            set_PageDataProc("KyotenMasterMY_Search.aspx", "", "%KyotenMaster_Master_Title%", "")

            setTitle("%KyotenMaster_Import_Title%") '画面名設定
        End If
    End Sub

    Public Overrides Sub setTableName()
        tableName = KyotenMasterMYTable.tableName
    End Sub

    Public Overrides Sub completeProc()
        Dim sMSG As String = String.Empty
        MyBase.completeProc()
        Try
            '拠点JS作成
            If clsCommon.lf_MakeKyotenMasterMYJS(_dc_loginOGM(OGM.sOrgaID), DBConnection) = False Then
                ' The "<BR>" separator is added only when a message already exists. Here sMSG is
                ' still empty, so only one Err011 is produced.
                If sMSG <> String.Empty Then sMSG &= "<BR>"
                sMSG &= "%KyotenMaster_Msg_Err011%"
            End If
        Catch ex As Exception
            ' The exception is logged at debug level and turned into Err011, so it does not escape
            ' completeProc.
            clsLog.Debug(ex.Message, ex)
            '拠点JS作成処理に失敗しました。
            If sMSG <> String.Empty Then sMSG &= "<BR>"
            sMSG &= "%KyotenMaster_Msg_Err011%"
        End Try
        '処理結果メッセージ置き換え
        If sMSG <> String.Empty Then setMSG(sMSG)
    End Sub

End Class
