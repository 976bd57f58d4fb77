Imports System.Web

''' <summary>
''' Result page that reads the rows picked by their primary keys, builds a download file from them
''' and shows a link to that file; for the standard order export it also marks those rows as
''' processed.
''' </summary>
Public Class RRK_OrderDownload
    Inherits BizCardWEB.Result_PageBase
    Public Overrides Sub setTableName()
        ' Both this page and the export methods point at the RRK_EX table, so setTableName and the
        ' clsDataTable built in mainProc use the same table.
        tableName = RRK_EX.tableName
    End Sub

    Protected Overrides Sub startProc()
        MyBase.startProc()

        ' The page runs only if the session already holds data under appName, or the browser data
        ' carries a "Search" key. Otherwise it logs the case and redirects to the error page,
        ' which leads back to MenuOrderSystem.aspx.
        If SessionKeys_Contains(appName) Then
        Else
            If browserData.Keys.Contains("Search") Then
            Else
                '検索画面以外から遷移してきた場合
                clsLog.Debug("検索画面以外からの遷移で、検索条件の情報なし", Nothing)
                Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
            End If
        End If

        ' Session data is copied into the browser data first and then written back, so both hold
        ' the same values before mainProc runs.
        setSession2BrowserData(False, "")
        setBrowserData2Session("")
    End Sub

    Public Overrides Sub result_initProc()
        Dim backSearchPageName As String = "RRK_Search.aspx"
        ' A back page that contains "RRK_List.aspx" becomes the search URL by swapping that name
        ' for "RRK_Search.aspx", so any prefix or query string is kept, e.g. "RRK_List.aspx?p=2"
        ' gives "RRK_Search.aspx?p=2"; any other back page keeps the plain "RRK_Search.aspx".
        If Me.Item("backPage").IndexOf("RRK_List.aspx") = -1 Then

        Else
            backSearchPageName = Me.Item("backPage").Replace("RRK_List.aspx", "RRK_Search.aspx")

        End If

        ' An empty backPage falls back to "RRK_List.aspx" as the list URL.
        set_PageDataProc(backSearchPageName, CStr(IIf(Me.Item("backPage").Equals(""), "RRK_List.aspx", Me.Item("backPage"))), "%RRK_Master_Title%", "")
        setTitle("%RRK_OrderDownload_Title%")
    End Sub
    Public Overrides Sub mainProc()
        HTMLFileName = "Export_Result.html"
        result_initProc()
        Dim sResponse As String
        setTableName()
        Dim db As clsDataTable = New clsDataTable(RRK_EX.tableName, DBConnection)

        ' hdnMode chooses the export: "TransferDL" builds transfer data, "SupplyBillingDL" builds
        ' supply billing data, and any other value, empty included, runs the order export, which
        ' also updates the rows.
        If Me.Item("hdnMode").Equals("TransferDL") Then
            '振替データダウンロード
            clsLog.Debug("Mode:振替データダウンロード", Nothing)
            sResponse = ExportTransferDataLink_set(db)
        ElseIf Me.Item("hdnMode").Equals("SupplyBillingDL") Then
            sResponse = ExportSupplyBillingDataLink_set(db)
        Else
            sResponse = ExportLink_set(db)
        End If

        ''帳票ダウンロードボタンの設定
        Dim sResDic As String = "<p id=" & Chr(34) & "exportData" & Chr(34) & " class=" & Chr(34) & "text17" & Chr(34) & ">" & sResponse &
                "</p>"

        ' The returned anchor is wrapped in a paragraph with id "exportData" and becomes the page
        ' message.
        setMSG(sResDic)
    End Sub


    Public Function ExportLink_set(ByVal db As clsDataTable) As String
        ' The message is kept only when the download mode setting is "1" or "2", the login
        ' organisation ID is "0" and the competence is 3; otherwise it is cleared. VB's Or/And
        ' evaluate both sides, so Integer.Parse always runs and throws if the competence is not
        ' numeric.
        If (clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("2")) _
                And dc_loginOGM(OGM.sOrgaID).Equals("0") And Integer.Parse(dc_loginADM(ADM.iCompetence)).Equals(3) Then
            ''機能権限が代理作業の場合
        Else
            setMSG("")
        End If

        Dim l_OrderNo As New List(Of String)
        Dim dcOption As New Dictionary(Of String, String)
        Dim sWhere As String = ""
        ' The same primary-key WHERE clause drives the select and the count, so %DATACNT% matches
        ' the rows that are exported.
        sWhere = dbPK2whereA(db)
        db.DBSelect(sWhere, "", "", Nothing, 0, True)

        '処理対象のデータを出力
        Dim datacnt As String = ""
        datacnt = db.DBSelectCount(sWhere, True)
        setReplace_Value("%DATACNT%", datacnt)

        '帳票データ生成
        Dim work As String = clsWebCommon.RRK2bwdPath(db, dc_loginADM, dc_loginOGM, cKey)
        ' The link text is the file name after the last backslash, and the URL is the base URL
        ' plus the path from "work\" onward. For example, "D:\app\work\x\a.csv" gives the text
        ' "a.csv" and the URL base + "work\x\a.csv". If the path has no "work\", IndexOf returns
        ' -1 and Remove throws.
        Dim workdir2 As String = work.Remove(0, work.LastIndexOf("\") + 1)
        Dim sFullPath As String = HttpContext.Current.Server.MapPath("../")
        Dim workdir As String = getDownLoadBaseURL()
        Dim subWork As String = work.Remove(0, work.IndexOf("work\"))
        Dim DLUri As String = workdir & subWork
        Dim sResponse As String = "<A HREF=" & Chr(34) & DLUri & Chr(34) & ">" & workdir2 & "</A>" _
                    & vbCrLf
        ''帳票出力処理とフラグ更新
        For Each row As DataRow In db.TableValue.Rows
            l_OrderNo.Add(row(RRK_EX.sOrderNo))
            '出力実行時にステータスを変更する
            If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraRRKStatus).Equals("1") Then
                '代理処理のみ、発注者を変更する
                row(RRK_EX.sUketsukeNameSei) = _dc_loginADM(ADM.sNameSei)
                row(RRK_EX.sUketsukeNameMei) = _dc_loginADM(ADM.sNameMei)
            Else
                row(RRK_EX.sUketsukeNameSei) = Me.Item(RRK_EX.sUketsukeNameSei)
                row(RRK_EX.sUketsukeNameMei) = Me.Item(RRK_EX.sUketsukeNameMei)
            End If

            ' Each exported row gets state 3, and this happens only after the file has been
            ' generated.
            row(RRK_EX.lState) = Integer.Parse(CStr(3L))
        Next
        ' One update call writes back every row changed in the loop.
        db.DBUpdate("", False, Nothing, True, True)

        Return sResponse

    End Function

    Public Function ExportTransferDataLink_set(ByVal db As clsDataTable) As String
        ' The transfer export builds only a file and link; unlike the order export, it changes no
        ' row values.
        If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") And dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            ''機能権限が代理作業の場合
        Else
            setMSG("")
        End If

        Dim l_OrderNo As New List(Of String)
        Dim dcOption As New Dictionary(Of String, String)
        Dim sWhere As String = ""
        sWhere = dbPK2whereA(db)
        db.DBSelect(sWhere, "", "", Nothing, 0, True)

        '処理対象のデータを出力
        Dim datacnt As String = ""
        datacnt = db.DBSelectCount(sWhere, True)
        setReplace_Value("%DATACNT%", datacnt)
        clsLog.Debug("件数：" & datacnt, Nothing)

        '帳票データ生成
        Dim work As String = clsWebCommon.RRK2TransferData(db, "")
        Dim workdir2 As String = work.Remove(0, work.LastIndexOf("\") + 1)
        Dim sFullPath As String = HttpContext.Current.Server.MapPath("../")
        Dim workdir As String = getDownLoadBaseURL()
        Dim subWork As String = work.Remove(0, work.IndexOf("work\"))
        Dim DLUri As String = workdir & subWork
        Dim sResponse As String = "<A HREF=" & Chr(34) & DLUri & Chr(34) & ">" & workdir2 & "</A>" _
                    & vbCrLf

        Return sResponse

    End Function

    ''' <summary>
    ''' The name of the client-side script call that the back button runs.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return "ReturnProc()"
    End Function

    Public Function ExportSupplyBillingDataLink_set(ByVal db As clsDataTable) As String

        Dim l_OrderNo As New List(Of String)
        Dim dcOption As New Dictionary(Of String, String)
        Dim sWhere As String = ""
        sWhere = dbPK2whereA(db)
        db.DBSelect(sWhere, "", "", Nothing, 0, True)

        '処理対象のデータを出力
        Dim datacnt As String = ""
        datacnt = db.DBSelectCount(sWhere, True)
        setReplace_Value("%DATACNT%", datacnt)
        clsLog.Debug("件数：" & datacnt, Nothing)

        '帳票データ生成
        Dim work As String = clsPreview.RRK2SupplyBilling(db, "", Session.SessionID, dc_loginADM)
        Dim workdir2 As String = work.Remove(0, work.LastIndexOf("\") + 1)
        Dim sFullPath As String = HttpContext.Current.Server.MapPath("../")
        Dim workdir As String = getDownLoadBaseURL()
        Dim subWork As String = work.Remove(0, work.IndexOf("work\"))
        Dim DLUri As String = workdir & subWork
        Dim sResponse As String = "<A HREF=" & Chr(34) & DLUri & Chr(34) & ">" & workdir2 & "</A>" _
                    & vbCrLf

        Return sResponse

    End Function

End Class
