' Runs the shared import for the address-master table after the same authority gate used by the
' other address-master pages, then regenerates the address-master JS for the importing user's
' organisation.
Imports BizCardWEB.clsDataTable

Public Class ADD_Import
    Inherits Import_PageBase

    Public Sub New()
    End Sub

    'ファイルチェック有無 Overrideでない場合、False
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' 初期処理の前処理
    ''' </summary>
    Public Overrides Sub result_initProc()
        'スマホチェック
        If isMobile() Then
            mobileError()
        End If
        ' Access is refused for general, approver and proxy-applicant users, for administrators
        ' lacking iAddMasterFlg "1", and on a non-integer authority value.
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
        set_PageDataProc("ADD_Search.aspx", "ADD_List.aspx", "%ADD_Master_Title%", "")
        '全てのメニュー処理の後に追加
        '検索ページタイトル設定
        setTitle("%ADD_Import_Title%")
    End Sub

    ''' <summary>
    ''' テーブル名取得
    ''' </summary>
    Public Overrides Sub setTableName()
        tableName = tblAddMaster.tableName
    End Sub

    Public Overrides Sub mainProc()
        ' The base import runs first, so the JS regeneration below follows the import.
        MyBase.mainProc()
        'Addマスタ用JS作成
        'ADDON且つ全社ADDユーザならCreateJSを行わない
        If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") And dc_loginADM(ADM.sOrgaID).Equals("0") Then
        Else
            'ADD設定
            If clsWebCommon.create_js_AddMaster(_dc_loginADM(ADM.sOrgaID), 0) Then

            Else
                ' A failed build redirects to the error page with ADD_Search.aspx as the return
                ' page. Response.Redirect ends the response, so variant 1 is not attempted after
                ' variant 0 fails.
                Response.Redirect(clsWebCommon.SendErrPage("%ADD_Msg_Error002%", "ADD_Search.aspx", Nothing, Nothing, "", ""))
            End If
            If clsWebCommon.create_js_AddMaster(_dc_loginADM(ADM.sOrgaID), 1) Then

            Else
                Response.Redirect(clsWebCommon.SendErrPage("%ADD_Msg_Error002%", "ADD_Search.aspx", Nothing, Nothing, "", ""))
            End If
        End If
    End Sub

End Class
