''' <summary>
''' Gives result pages shared placeholder filling through setReplace_Value: the title, back links,
''' the organisation and hidden values. set_PageDataProc sets all back-link placeholders in one
''' call. Through setOrgaID it may redirect to an error page when the requested organisation is not
''' the one logged in. Subclasses supply setTableName and result_initProc.
''' </summary>
Public MustInherit Class Result_PageBase
    Inherits Master_PageBase
    Protected tableName As String

    Public MustOverride Sub setTableName()

    Public MustOverride Sub result_initProc()


    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub setTitle(ByVal title As String)
        Me.setReplace_Value("%TITLE_TITLEBAR%", title)
    End Sub

    ''' <summary>
    ''' このメソッドは戻ること用
    ''' </summary>
    ''' <param name="backUrlSearch">検索に戻る</param>
    ''' <param name="backUrlList">検索のはいるためのURL（最初の画面)</param>
    ''' <param name="MenuTitle">表示するタイトル</param>
    ''' <param name="hiddenValue">検索に戻る系の場合次の画面にわたすパラメータなど渡すとき</param>
    ''' <remarks></remarks>
    Public Overridable Sub set_PageDataProc(ByVal backUrlSearch As String, ByVal backUrlList As String, ByVal MenuTitle As String, Optional ByVal hiddenValue As String = "")
        clsLog.Debug("backUrlSearch : " & backUrlSearch)
        clsLog.Debug("backUrlList : " & backUrlList)
        clsLog.Debug("MenuTitle : " & MenuTitle)
        Me.setReplace_Value("%backPage_search%", backUrlSearch)
        Me.setReplace_Value("%back_URL_List%", backUrlList)
        Me.setReplace_Value("%MENU_TITLE%", MenuTitle)
        Me.setOrgaID(Me.Item("sOrgaID"))
        Me.sethiddenValue(hiddenValue)

        Dim cs = ""
        Dim ce = ""
        ' When backUrlList contains neither "list" nor "edit" (case ignored), the list link in the
        ' template is wrapped in HTML comment markers and so hidden. A failed register sends it to
        ' the edit page, where it is the re-edit button.
        If backUrlList.ToLower.Contains("list") = False And backUrlList.ToLower.Contains("edit") = False Then
            cs = "<!-- "
            ce = " -->"
        End If
        setReplace_Value("%CS%", cs)
        setReplace_Value("%CE%", ce)
        setReplace_Value("%New_S%", "")
        setReplace_Value("%New_E%", "")
    End Sub

    Public Function getDownLoadBaseURL() As String
        Dim uploadFileURL As String = Me.Page.Request.Url.Scheme & "://" & Request.Url.Authority
        If Not clsSettingXML._dcXMLValue(ConfigKeys.ExportURL) = "" Then
            uploadFileURL = clsSettingXML._dcXMLValue(ConfigKeys.ExportURL)
        End If
        Dim listpath = New List(Of String)
        listpath.AddRange(Request.Url.LocalPath.Split(New Char() {"/"c}))
        For Each line In listpath
            If line.Contains("cgi") = False Then
                uploadFileURL = uploadFileURL & line & "\"
            Else
                Exit For
            End If
        Next
        Return uploadFileURL
    End Function

    ''' <summary>
    ''' 検索時の戻るボタンを制御するために置換仕様する中で一番会地
    ''' </summary>
    ''' <param name="sOrgaID">セッション内のsOrgaIDカンマ区切り</param>
    ''' <remarks></remarks>
    Protected Sub setOrgaID(ByVal sOrgaID As String)
        '置換設定(現在の所属)
        If sOrgaID.Equals("") Then
            Me.setReplace_Value("%sOrgaID%", _dc_loginOGM(OGM.sOrgaID))
        Else
            ' Only the first comma-separated organisation is used. For example, "A01,B02" gives
            ' "A01".
            Dim arrsOrga = sOrgaID.Split(","c)
            Dim top As String = ""
            If arrsOrga.Length > 1 Then
                top = arrsOrga(0)
            Else
                top = sOrgaID
            End If

            ' It must equal the login organisation (case ignored), unless the login organisation
            ' is "0", which accepts any. Otherwise the user is redirected to an error page.
            If _dc_loginOGM(OGM.sOrgaID).ToLower.Equals(top.ToLower) Or _dc_loginOGM(OGM.sOrgaID).Equals("0") Then

            Else
                Response.Redirect(clsWebCommon.SendErrPage("%DataCheck_Msg_Err005%" & _dc_loginOGM(OGM.sOrgaID)))
            End If
            Me.setReplace_Value("%sOrgaID%", top)
        End If
    End Sub

    Protected Overridable Sub sethiddenValue(ByVal hiddenValue As String)
        Me.setReplace_Value("%hiddenValue%", hiddenValue)
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return "ButtonProc(1)"
    End Function

End Class
