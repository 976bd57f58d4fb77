Imports System.Text
Imports System.Web

Public Class Quotation_Export
    Inherits Export_PageBase

    ''' <summary>
    ''' Builds the return link to the search page, carrying the four search fields URL-encoded. For
    ''' example, an sText of "a b" appears in the query as sText=a+b.
    ''' </summary>
    Protected Function makeReturnURL() As String
        clsLog.Debug("makeReturnURL start", Nothing)

        Dim result As String
        Dim retURL As New StringBuilder

        'Listに渡す値：ボタンオブジェクト名=値
        retURL.Append("Quotation_Search.aspx")
        retURL.Append("?iSide=" & HttpUtility.UrlEncode(Me.Item(QuotationTable.iSide)))
        retURL.Append("&sType=" & HttpUtility.UrlEncode(Me.Item(QuotationTable.sType)))
        retURL.Append("&sText=" & HttpUtility.UrlEncode(Me.Item(QuotationTable.sText)))
        retURL.Append("&sDisplay=" & HttpUtility.UrlEncode(Me.Item(QuotationTable.sDisplay)))

        result = retURL.ToString()

        clsLog.Debug("makeReturnURL end", Nothing)
        Return result
    End Function

    Public Overrides Sub result_initProc()

        ' Starts with one empty slot. Slot 0 gets "sTextA" only when the double-line setting is ON
        ' and the organisation's iGaikinFlg is neither "1" nor "2".
        Dim sExclusionList As String() = {""}
        Dim blCheck As Boolean

        '「擬音設定」が「両方」If sDoubleLine ="ON"の場合
        If clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
            Select Case _dc_loginOGM(OGM.iGaikinFlg)
                Case "1", "2" 'ベトナムとフィリピン
                    Exit Select
                Case Else 'その他　デフォルトは日本
                    sExclusionList(0) = "sTextA"
                    Exit Select
            End Select
        End If

        'ロゴ枠追加がOFFの場合、sLogoFileAddをエクスポート対象外にする。
        If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then
        Else
            ' ReDim Preserve keeps slot 0 and grows the array to five slots, 0 to 4. Slots 1 to 3
            ' receive the layout and logo columns, and slot 4 stays Nothing.
            ReDim Preserve sExclusionList(4)
            '見積書レイアウト、ロゴファイル（画像）拡張をエクスポート対象外
            sExclusionList(1) = "sPatternID"
            sExclusionList(2) = "sLogoFileAdd"
            sExclusionList(3) = "sULogoFileAdd"
        End If

        blCheck = False
        If isMobile() Then
            mobileError()
        Else
            Try
                ' Uses the same competence rule as the other quotation pages, keyed on the
                ' quotation flag.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        blCheck = True
                    Case 1
                        blCheck = True
                    Case 2, 5
                        If Not dc_loginOGM(OGM.iQuotationFlg).Equals("1") Then
                            blCheck = True
                        End If
                    Case 4
                        blCheck = True
                End Select
            Catch ex As Exception
                blCheck = True
            End Try

            If blCheck Then
                notCompetenceError()
            End If

            'エクスポートから除外するカラム一覧を設定(ExclusionList)
            Me.ExclusionList = New List(Of String)(sExclusionList)
            ' The built return URL, with its search values, is passed where the import page passes
            ' a fixed search page name.
            Call set_PageDataProc(makeReturnURL, "Quotation_List.aspx", "%Quotation_Master_Title%", "")
            Call setTitle("%Quotation_Export_Title%")
        End If
    End Sub
    Public Overrides Sub setTableName()
        tableName = QuotationTable.tableName
    End Sub

End Class
