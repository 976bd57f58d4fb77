Option Explicit On
Public Class OGM_Delete
    Inherits Delete_PageBase

    ''' <summary>
    ''' Page印字データセット
    ''' </summary>
    ''' <param name="backUrlSearch">Url RequestQuery付き</param>
    ''' <param name="backUrlList">Url List 前頁</param>
    ''' <param name="menuIndex">header置換用</param>
    Public Overloads Overrides Sub set_PageDataProc(backUrlSearch As String, backUrlList As String, menuIndex As String, Optional ByVal hiddenValue As String = "")
        clsLog.Debug("backUrlSearch : " & backUrlSearch & Me.Request.Url.Query, Nothing)
        clsLog.Debug("backUrlList : " & backUrlList, Nothing)
        clsLog.Debug("menuIndex : " & menuIndex, Nothing)
        ' The current request's query string is appended to the search URL, so the back link
        ' returns to the search with its original parameters.
        setReplace_Value("%backPage_search%", backUrlSearch & Me.Request.Url.Query)
        setReplace_Value("%back_URL_List%", backUrlList)
        setReplace_Value("%MENU_TITLE%", menuIndex)
        Me.setOrgaID(Me("SearchOrgaID"))
        Me.sethiddenValue(hiddenValue)
        ' %CS%, %CE%, %New_S% and %New_E% are replaced with empty strings.
        setReplace_Value("%CS%", "")
        setReplace_Value("%CE%", "")
        setReplace_Value("%New_S%", "")
        setReplace_Value("%New_E%", "")
    End Sub

    Public Overrides Sub result_initProc()
        Dim InputHidden As String
        CheckProductionSide(Me._dc_loginADM("sOrgaID"), Response)
        ' The search name is carried forward as a hidden sName field. It is HTML-encoded because
        ' it is written into an attribute value.
        InputHidden = "<input type=""hidden"" name=""sName"" value=""" & System.Web.HttpUtility.HtmlEncode(Me("SearchName")) & """ />"
        ' When backPage is empty, the list link falls back to OGM_List.aspx.
        Me.set_PageDataProc("OGM_Search.aspx", IIf(Me("backPage").Equals(""), "OGM_List.aspx", Me("backPage")), "%OGM_Master_Title%", InputHidden)
    End Sub

    Public Overrides Sub setTableName()
        Me.tableName = OGM.tableName
    End Sub

    Public Overrides Function delete_MainProc() As Boolean
        delete_MainProc = False
        If Me.isDelete Then
            ' Each of these tables uses Me.dbValue's connection and is deleted with the same
            ' sWhere built in CheckWhereValue.
            Dim dbADM As New clsDataTable(ADM.tableName, Me.dbValue.dbconnect)
            Dim dbKGM As New clsDataTable(KGM.tableName, Me.dbValue.dbconnect)
            Dim dbRRK_EX As New clsDataTable(RRK_EX.tableName, Me.dbValue.dbconnect)
            Dim dbMSD As New clsMSDTable("", Me.dbValue.dbconnect)
            Dim dbMKF As New clsDataTable("MakeInputForm", Me.dbValue.dbconnect)

            Try
                Me.dbValue.DBBeginTransaction()
                ' VB's And does not short-circuit, so all five deletes run even if an earlier one
                ' returns False. The result is True only if every one succeeds.
                delete_MainProc = Me.dbValue.DBDelete(Me.sWhere) And dbADM.DBDelete(Me.sWhere) And dbKGM.DBDelete(Me.sWhere) And dbMSD.DBDelete(Me.sWhere) And dbMKF.DBDelete(Me.sWhere)
                If delete_MainProc Then
                    clsLog.Debug("企業に紐づく履歴の削除を行うかどうか : " & Me("RRKDEL"), Nothing)
                    ' History rows are deleted only when the request flag RRKDEL is exactly
                    ' "true". Their result then replaces the combined result.
                    If Me("RRKDEL").Equals("true") Then '削除フラグ確認
                        delete_MainProc = dbRRK_EX.DBDelete(Me.sWhere)
                    End If
                End If

                ' The IP-authorisation rows are deleted only when IPRestrictions is configured,
                ' and only if everything before has succeeded.
                If clsSettingXML._dcXMLValue(ConfigKeys.IPRestrictions) <> "" Then
                    Dim tbl As New clsDataTable(tblOGMAuthoIP.tableName, Me.dbValue.dbconnect)
                    If delete_MainProc Then delete_MainProc = tbl.DBDelete(Me.sWhere)
                End If

                If delete_MainProc Then
                    Me.dbValue.DBCommit()
                Else
                    ' Any False result is turned into an exception, so one Catch handles the
                    ' rollback. Its message key is passed to setMSG.
                    Throw New Exception("%OGM_Delete_str_Error001%")
                End If

            Catch ex As Exception
                clsLog.Err("削除処理で例外が発生しました。", ex)
                Me.dbValue.DBRollBack()
                delete_MainProc = False
                setMSG(ex.Message)
            End Try

            ' Folders are removed only after the commit, so a folder failure returns False while
            ' the deleted rows stay deleted.
            If delete_MainProc Then delete_MainProc = DeleteFolder()

        Else
            setMSG(errMSG)
        End If
    End Function

    ''' <summary>
    ''' Partsフォルダ内の各フォルダ削除処理
    ''' </summary>
    ''' <remarks>作成したフォルダをすべて削除する</remarks>
    Private Function DeleteFolder() As Boolean
        Try
            DeleteFolder = True

            Dim Dir As String = clsCommon.getBaseDirectory
            Dim DelFolder As String = ""

            clsLog.info("企業作成時の各フォルダ削除処理")

            ' An empty sOrgaID is reported as failure, and no folder is touched.
            If Me.Item("sOrgaID").Equals("") Then
                clsLog.info("企業IDが未指定です。")
                Return False
            End If

            ' Each comma-separated ID is trimmed and removed from five base folders in turn. The
            ' first failure returns False, and folders already removed stay removed. For example,
            ' "A01, B02" handles Parts\A01\ through js\A01\, then the same for B02.
            For Each orgaID As String In Split(Me("sOrgaID"), ",")
            'Partsフォルダ内を検索し、企業IDと一致するフォルダを削除
            DelFolder = Dir & "\cgi\Parts\" & Trim(orgaID) & "\"
            clsLog.Debug("Partsフォルダ内フォルダ削除 : " & DelFolder, Nothing)
            ' OrElse skips deleteFolder when the path check fails, so nothing outside the base
            ' folder is removed.
            If Not IsDirectChildFolder(Dir & "\cgi\Parts\", DelFolder) OrElse Not clsCommon.deleteFolder(DelFolder) Then
                Return False
            End If

            'PatternSTDフォルダ内を検索し、企業IDと一致するフォルダを削除
            DelFolder = Dir & "\cgi\PatternSTD\" & Trim(orgaID) & "\"
            clsLog.Debug("PatternSTDフォルダ内フォルダ削除 : " & DelFolder, Nothing)
            If Not IsDirectChildFolder(Dir & "\cgi\PatternSTD\", DelFolder) OrElse Not clsCommon.deleteFolder(DelFolder) Then
                Return False
            End If

            'ruleフォルダ内を検索し、企業IDと一致するフォルダを削除
            DelFolder = Dir & "\cgi\rule\" & Trim(orgaID) & "\"
            clsLog.Debug("ruleフォルダ内フォルダ削除 : " & DelFolder, Nothing)
            If Not IsDirectChildFolder(Dir & "\cgi\rule\", DelFolder) OrElse Not clsCommon.deleteFolder(DelFolder) Then
                Return False
            End If

            'htmlフォルダ内を検索し、企業IDと一致するフォルダを削除
            DelFolder = Dir & "\cgi\html\" & Trim(orgaID) & "\"
            clsLog.Debug("htmlフォルダ内フォルダ削除 : " & DelFolder, Nothing)
            If Not IsDirectChildFolder(Dir & "\cgi\html\", DelFolder) OrElse Not clsCommon.deleteFolder(DelFolder) Then
                Return False
            End If

            'jsフォルダ内を検索し、企業IDと一致するフォルダを削除
            DelFolder = Dir & "\js\" & Trim(orgaID) & "\"
            clsLog.Debug("jsフォルダ内フォルダ削除 : " & DelFolder, Nothing)
            If Not IsDirectChildFolder(Dir & "\js\", DelFolder) OrElse Not clsCommon.deleteFolder(DelFolder) Then
                Return False
            End If
            Next

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 指定フォルダが基準フォルダ直下のフォルダかどうか
    ''' </summary>
    Private Shared Function IsDirectChildFolder(baseFolder As String, folder As String) As Boolean
        ' Both paths are resolved to full form and stripped of trailing separators before
        ' comparing. For example, base "C:\app\cgi\Parts\" and folder "C:\app\cgi\Parts\A01\" give
        ' parent "C:\app\cgi\Parts", so the result is True. A folder "...\Parts\..\" resolves to
        ' "C:\app\cgi", whose parent "C:\app" does not match, so the result is False.
        Dim baseFull As String = System.IO.Path.GetFullPath(baseFolder).TrimEnd("\"c, "/"c)
        Dim full As String = System.IO.Path.GetFullPath(folder).TrimEnd("\"c, "/"c)
        Dim parent As String = System.IO.Path.GetDirectoryName(full)
        ' A root path has no parent directory, so it is rejected.
        If parent Is Nothing Then Return False
        ' The comparison ignores case.
        If Not String.Equals(parent.TrimEnd("\"c, "/"c), baseFull, StringComparison.OrdinalIgnoreCase) Then
            clsLog.info("削除対象フォルダが不正です。 : " & folder)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' where条件作成 腹パン操作の2件目以降の削除の時 where直書き
    ''' </summary>
    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START", Nothing)
        CheckWhereValue = False
        Dim sOrgaID As String = Me(OGM.sOrgaID)
        clsLog.Debug(OGM.sOrgaID & "=" & sOrgaID, Nothing)
        Dim arrOrgaID() As String
        Dim cnt As Long = 0
        Dim iLimit, iRecCount, iDBCount As Integer


        'SQLインジェクション対応
        If Trim(sOrgaID) = "" Then
            clsLog.Debug("Input Value Error " & OGM.sOrgaID, Nothing)
            Return False
        End If

        arrOrgaID = Split(sOrgaID, ",")
        ' Any blank element fails the check. For example, "A01,,B02" returns False through Exit
        ' Function, because the result was set to False above.
        For cnt = 0 To arrOrgaID.Length - 1
            If Trim(arrOrgaID(cnt)) = "" Then 'pkは複数存在するので
                clsLog.Debug("Input Value Error " & arrOrgaID(cnt), Nothing)
                Exit Function
            End If
        Next
        iLimit = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        iRecCount = arrOrgaID.Length  ' 選択されたカウント
        'デリートする数がそもそも0個
        Me.dbValue = New clsDataTable(OGM.tableName, Me.DBConnection)
        ' sWhere is kept for delete_MainProc. The temporary dbValue is released after counting and
        ' replaced by the delete flow.
        Me.sWhere = Me.dbPK2whereA(Me.dbValue)
        iDBCount = Me.dbValue.DBSelectCount(Me.sWhere, True)
        Me.dbValue = Nothing
        ' The configured page limit, the number of selected IDs and the number of matching rows
        ' are passed to Delete_NumCheck. A False result stops the delete.
        If clsCommon.Delete_NumCheck(iLimit, iRecCount, iDBCount, True) = False Then
            Exit Function
        End If

        CheckWhereValue = True
        clsLog.Debug("E N D", Nothing)
        Return CheckWhereValue

    End Function

End Class
