Imports System.IO
Imports System.Web
''' <summary>
''' Deletes the login organisation's uploaded employee CSV file and reports the outcome as a page
''' message. mainProc drives the whole request: it sets the HTML template, turns mobile access away,
''' checks the login administrator's competence, and then removes the organisation's CSV from the
''' upload folder if it is there. The result reaches the page only through the %msgstr% replacement
''' value, which is set to one of two message keys.
''' </summary>
Public Class Kigawari_Delete
    Inherits MasterSearch_pageBase
#Region "mainProc"
    ''' <summary>
    ''' mainProc 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")

        ' 表示するHTMLファイル名を設定
        HTMLFileName = "Kigawari_Delete.html"

        'モバイルからのアクセスの場合
        If Me.isMobile = True Then
            ' モバイルエラー処理
            Me.mobileError()
            Return
        End If

        '権限を確認
        Dim bNoAccess As Boolean = False
        Try
            ' Only these cases set bNoAccess. Any other value leaves it False.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    'Admin（アクセス不可）
                    bNoAccess = True
                Case 1
                    'OEM（アクセス不可）
                    bNoAccess = True
                Case 2,
                     5
                    '部署管理者（マスターのみ）
                    '部署管理者（代理のみ）
                    If dc_loginOGM(OGM.iKigawariFlg).Equals("1") Then
                    Else
                        bNoAccess = True
                    End If
                Case 4
                    '一般（アクセス不可）
                    bNoAccess = True
            End Select
        Catch ex As Exception
            bNoAccess = True
        End Try
        If bNoAccess Then
            Me.notCompetenceError()
        End If

        ' 社員データＣＳＶファイル名は orgaid.csv 固定とする
        Dim sFileName As String = _dc_loginADM("sOrgaID") & ".csv"
        ' ファイルパス
        Dim sfilePath As String = System.Web.HttpContext.Current.Server.MapPath("../upload")
        ' ファイルフルパス
        Dim sFNFull As String = sfilePath & "\" & sFileName

        ' A missing file is not an error; it only selects the second message.
        If File.Exists(sFNFull) Then
            ' ファイルがある場合、消去
            File.Delete(sFNFull)
            clsLog.Debug("ProcMain() 社員データＣＳＶファイルあり。削除  FileName=[" & sFNFull & "]")
            setReplace_Value("%msgstr%", "%Kigawari_Delete_Msg_INFO001%")
        Else
            ' ファイルがない場合、情報を表示
            clsLog.Debug("ProcMain() 社員データＣＳＶファイル　なし  FileName=[" & sFNFull & "]")
            setReplace_Value("%msgstr%", "%Kigawari_Delete_Msg_INFO002%")
        End If

        MakeHtml()

        clsLog.Debug("mainProc end")
    End Sub
#End Region

#Region "HTMLの作成"
    ''' <summary>
    ''' Only logs its start and end.
    ''' </summary>
    Protected Sub MakeHtml()
        clsLog.Debug("MakeHtml start")

        clsLog.Debug("MakeHtml end")
    End Sub
#End Region

#Region "Backボタンの処理設定"
    Protected Overrides Function setBackFunction() As String
        ' Gives the back button the call text ButtonProc().
        Return "ButtonProc()"
    End Function
#End Region
End Class
