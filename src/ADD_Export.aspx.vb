' Gates the address-master export page by authority level, then sets the list and search pages,
' the page title and the address-master table for the shared export base class to work on.
Imports BizCardWEB.clsDataTable

Public Class ADD_Export
    Inherits Export_PageBase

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
        setTitle("%ADD_Export_Title%")
    End Sub

    ''' <summary>
    ''' テーブル名取得
    ''' </summary>
    Public Overrides Sub setTableName()
        tableName = tblAddMaster.tableName
    End Sub

End Class
