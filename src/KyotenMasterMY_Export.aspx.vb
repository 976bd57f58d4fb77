''' <summary>
''' Runs the export screen for KyotenMasterMY rows. result_initProc applies the same mobile and
''' competence gate as the other base-code pages. It then sets the column exclusion list, passes a
''' return URL and the list page to the base class, and sets the export title. makeReturnURL
''' rebuilds the search page URL from the posted code and name, so the search conditions come back
''' on return.
''' </summary>
Public Class KyotenMasterMY_Export
    Inherits Export_PageBase

    ''' <summary>
    ''' 検索画面戻り先URL取得用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function makeReturnURL() As String
        clsLog.Debug("makeReturnURL start")
        makeReturnURL = ""
        Dim sTemp As New System.Text.StringBuilder
        sTemp.Append("KyotenMasterMY_Search.aspx")
        ' Convert.ToString turns Nothing into an empty string before encoding.
        ' HttpUtility.UrlEncode writes a space as "+", so code "A 1" becomes "A+1".
        sTemp.Append("?sKyotenCode=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(Me(KyotenMasterMYTable.sKyotenCode))))
        sTemp.Append("&sKyotenName=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(Me(KyotenMasterMYTable.sKyotenName))))
        makeReturnURL = sTemp.ToString
        clsLog.Debug("makeReturnURL end")
    End Function

    ''' <summary>
    ''' [I/F]唯一の派生元をオーバーライドする形で処理を定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        ' The exclusion array holds a single empty-string entry. No named column is listed.
        Dim aryExclusionColumn() As String = {""}  '除外カラム
        If isMobile() Then
            mobileError()
        Else
            '----------------------
            '権限チェック
            '----------------------
            Dim error_flg As Boolean = False
            '社員権限チェック
            Try
                ' Competence 2, 3 and 5 pass. A parse failure counts as a denial.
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

            ExclusionList = New List(Of String)(aryExclusionColumn) '除外リストに上の配列を追加
            set_PageDataProc(makeReturnURL(), "KyotenMasterMY_List.aspx", "%KyotenMaster_Master_Title%", "")

            setTitle("%KyotenMaster_Export_Title%") '画面名設定
        End If
    End Sub

    ''' <summary>
    ''' テーブル名設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        tableName = KyotenMasterMYTable.tableName
    End Sub

End Class
