Imports System.Web.HttpUtility
Imports System.Net
Imports BizCardWEB.clsBizCardDB.tableName
Imports BizCardWEB.clsBizCardDB.CStatusMessage
Imports BizCardWEB.KyotenMasterMYTable
Imports BizCardWEB.clsBizCardDB.ADM

''' <summary>
''' Shows the search form. The previous code and name criteria are put back into the form so the
''' user can refine them.
''' </summary>
Public Class KyotenMasterMY_Search
    Inherits MasterSearch_pageBase

#Region "検索画面・初期表示処理(他クラスから呼び出し)"

    ''' <summary>
    ''' Same role check as the list and edit pages. Value_Set then restores the search fields.
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        HTMLFileName = "KyotenMasterMY_Search.html"

        ''携帯判定
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim chkComp As Boolean = False
        Try
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case clsCommon.iCompetence.seisaku
                    '処理なし
                Case clsCommon.iCompetence.kanri, clsCommon.iCompetence.dairiKanri
                    '処理なし
                Case Else
                    chkComp = True
            End Select
        Catch ex As Exception
            chkComp = True

        End Try

        '権限エラー処理チェック
        If chkComp Then '権限が等しくなかったら
            notCompetenceError()
        End If

        Value_Set()

        clsLog.Debug("mainProc start")

    End Sub

#End Region
#Region "戻り値を格納"
    ''' <summary>
    ''' Reads the code and name from the request and HTML-encodes them before they reach the
    ''' template. For example, "A&amp;B" becomes "A&amp;amp;B", so the entered text cannot break the
    ''' surrounding markup.
    ''' </summary>
    Private Sub Value_Set()

        Dim KYOTENCODEVALUE As String = String.Empty
        Dim KYOTENNAMEVALUE As String = String.Empty

        KYOTENCODEVALUE = Me(sKyotenCode)
        KYOTENNAMEVALUE = Me(sKyotenName)
        'XML対応

        clsLog.Debug("KYOTENCODEVALUE = " & KYOTENCODEVALUE)
        clsLog.Debug("KYOTENNAMEVALUE = " & KYOTENNAMEVALUE)

        setReplace_Value("%KYOTENCODEVALUE%", WebUtility.HtmlEncode(KYOTENCODEVALUE))
        setReplace_Value("%KYOTENNAMEVALUE%", WebUtility.HtmlEncode(KYOTENNAMEVALUE))

    End Sub
#End Region
End Class
