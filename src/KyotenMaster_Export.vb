Imports System.Text
Imports System.Web
''' <summary>
''' Export page for KyotenMasterTable. result_initProc repeats the edit page's device and competence
''' checks, sets the exclusion list and registers the return URL, list page and titles through
''' set_PageDataProc and setTitle. setTableName names the table to export.
''' </summary>
Public Class KyotenMaster_Export
    Inherits Export_PageBase

    ''' <summary>
    ''' リターンURL作成
    ''' </summary>
    ''' <returns>リターンURL</returns>
    ''' <remarks></remarks>
    Protected Function makeReturnURL() As String

        clsLog.Debug("makeReturnURL start", Nothing)

        ' The search-page URL is rebuilt from this request's iSide, sType, sText and sDisplay,
        ' each URL-encoded, so that going back carries the same search conditions.
        Dim outBuff As StringBuilder = New StringBuilder
        outBuff.Append("KyotenMaster_Search.aspx")
        outBuff.Append("?iSide=" & HttpUtility.UrlEncode(Convert.ToString(Me.Item(KyotenMasterTable.iSide))))
        outBuff.Append("&sType=" & HttpUtility.UrlEncode(Convert.ToString(Me.Item(KyotenMasterTable.sType))))
        outBuff.Append("&sText=" & HttpUtility.UrlEncode(Convert.ToString(Me.Item(KyotenMasterTable.sText))))
        outBuff.Append("&sDisplay=" & HttpUtility.UrlEncode(Convert.ToString(Me.Item(KyotenMasterTable.sDisplay))))

        clsLog.Debug("makeReturnURL end", Nothing)

        Return outBuff.ToString()
    End Function

    Public Overrides Sub result_initProc()
        '除外項目
        Dim saExcList_1st As String() = {""}
        If (isMobile() = True) Then
            Call mobileError()
            Exit Sub
        End If

        '　起動権限を持っていない、もしくは選択できない権限なら、
        Dim isCompeError As Boolean = False
        Try

            ' Same rule as the edit page: ippan, shonin and dairiShinsei are refused, kanri and
            ' dairiKanri need iKyotenMasterFlg "1", and any exception is also treated as refused.
            Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                Case clsCommon.iCompetence.ippan
                    isCompeError = True
                Case clsCommon.iCompetence.shonin
                    isCompeError = True
                Case clsCommon.iCompetence.kanri,
                         clsCommon.iCompetence.dairiKanri
                    If Not (dc_loginOGM.Item(OGM.iKyotenMasterFlg).Equals("1")) Then
                        isCompeError = True
                    End If
                Case clsCommon.iCompetence.dairiShinsei
                    isCompeError = True
            End Select


        Catch ex As Exception
            isCompeError = True
        End Try
        If (isCompeError = True) Then
            notCompetenceError()
        End If

        '除外リスト設定
        ExclusionList = New List(Of String)(saExcList_1st)

        '画面遷移情報設定
        Call set_PageDataProc(makeReturnURL(), "KyotenMaster_List.aspx", "%KyotenMaster_Master_Title%", "")

        Call setTitle("%KyotenMaster_Export_Title%")
    End Sub

    Public Overrides Sub setTableName()
        ' The export is pointed at KyotenMasterTable's table name.
        Me.tableName = KyotenMasterTable.tableName
    End Sub

End Class
