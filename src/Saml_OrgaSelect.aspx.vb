Imports TKMP

Public Class Saml_OrgaSelect
    Inherits PageBase

    ''' <summary>
    ''' In this class only LOGIN_INFO and LOGIN_INFO_TOP are assigned, both by LoginInfo_set. The
    ''' other fields keep their empty initial value.
    ''' </summary>
    Protected PASSWORD_SEND As String = String.Empty
    Protected LOGIN_INFO As String = String.Empty
    Protected LOGIN_INFO_TOP As String = String.Empty
    Protected SYAINNO_LENGTH As String = String.Empty
    Protected SIGN_UP_SEND As String = String.Empty
    Protected S_SIGNUP_MODE As String = String.Empty
    Protected E_SIGNUP_MODE As String = String.Empty
    Protected SIGNUP_MODE_INPUT As String = String.Empty
    Protected SIGNUP_MODE_SET_PASS As String = String.Empty
    Protected SIGNIN_SEISAKU As String = String.Empty
    Protected SIGNIN_SEISAKU_INPUT As String = String.Empty

    ''' <summary>
    ''' メインルーチン
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        'ログイン情報
        Call LoginInfo_set()

        '企業リスト表示
        Call OrgaList_set()

    End Sub
    ''' <summary>
    ''' 開始処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub startProc()
        ' The template name is set in startProc. setHTML returns without loading anything while
        ' HTMLFileName is empty.
        HTMLFileName = "Saml_OrgaSelect.html"
    End Sub


    Private Sub LoginInfo_set()

        ' Both fields are reset, so the placeholders get empty strings when the info file is
        ' missing.
        LOGIN_INFO = ""
        LOGIN_INFO_TOP = ""

        ' The info block is produced only if cgi\html\Login_Info.htm exists one level above the
        ' current path.
        Dim checkFile = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\html\"
        checkFile = checkFile & "Login_Info.htm"
        If System.IO.File.Exists(checkFile) Then
            ' The defaults 80% and 250 apply when the width or height setting is an empty string.
            Dim htmlWIDTH As String = "80%"
            Dim htmlHIGH As String = "250"
            If Not clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH).Equals("") Then htmlWIDTH = clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH)
            If Not clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT).Equals("") Then htmlHIGH = clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT)

            ' The query string is the current time to the second. The object URL changes on each
            ' load, so the browser does not reuse a cached copy.
            LOGIN_INFO &= vbCrLf & "<object type=""text/html"" data=""./html/Login_Info.htm?" & Format(Now, "yyyyMMddHHmmss") & """ " _
                                    & "width=""" & htmlWIDTH & """ height=""" & htmlHIGH & """  >" & vbCrLf _
                                    & "</object>" & vbCrLf
        End If

        ' When Login_InfoTop is "ON", the block moves to the top placeholder. Only one of the two
        ' placeholders then carries the markup.
        If clsSettingXML._dcXMLValue(ConfigKeys.Login_InfoTop).Equals("ON") Then
            LOGIN_INFO_TOP = LOGIN_INFO
            LOGIN_INFO = ""
        End If

        setReplace_Value("%LOGIN_INFO%", LOGIN_INFO)
        setReplace_Value("%LOGIN_INFO_TOP%", LOGIN_INFO_TOP)

    End Sub


    ''' <summary>
    ''' 企業リスト表示
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OrgaList_set()

        ' A database connection is created and opened only if none exists yet.
        If DBConnection Is Nothing Then
            DBConnection = New clsDBConnection
            DBConnection.DBConnect()
        End If

        Dim Back As String = ""
        Back &= "<div class=""input_item"">"
        Back &= "<label>ログインする企業を選択してください。：</label><br>"
        Back &= "<select class=""form-control"" name=""selOrgaID"" style=""width:100%"" tabindex=""1"">"

        ' The Windows ID and session index come from the request values and are echoed back into
        ' the template below.
        Dim sWindowsId As String = Me("sWindowsID")
        Dim sSessinIndex As String = Me("sSessinIndex")
        Dim table As New clsDataTable(ADM.tableName)

        Dim whereAdm As Dictionary(Of String, String) = New Dictionary(Of String, String)
        whereAdm.Add(ADM.sWindowsID, sWindowsId)

        Dim count As Integer = 0
        ' Rows are counted first. With no matching ADM row the select stays empty, but the closing
        ' tags and the hidden input are still written.
        count = table.DBSelectCount(table.createWhere(whereAdm))
        If count = 0 Then
            'no data
        Else
            table.DBSelect(table.createWhere(whereAdm))

            setReplace_Value("%WINDOWSID_VALUE%", sWindowsId)
            setReplace_Value("%SESSININDEX_VALUE%", sSessinIndex)
            ' The employee number is taken from the first ADM row that matches the Windows ID.
            setReplace_Value("%SYAIN_NO%", table.TableValue.Rows(0)(ADM.sSyainNo))

            Dim table2 As New clsDataTable(OGM.tableName)
            Dim where As String = ""
            Dim order As String = "sOrgaID DESC"
            ' Organisation "0" is always excluded. When OGMGaikinAdd is "ON", rows with iGaikinFlg
            ' 2 are excluded too.
            where = "sOrgaID <> '0'"
            If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
                where &= " and iGaikinFlg <> 2"
            End If
            table2.DBSelect(where, order)

            Dim i As Long = 0
            Dim j As Long = 0

            ' The outer loop runs over organisations in sOrgaID descending order, so the options
            ' follow that order. The inner loop checks the user's ADM rows, comparing
            ' case-insensitively; for example, "abc" matches "ABC". Two ADM rows for the same
            ' organisation give two options.
            For j = 0 To table2.TableValue.Rows.Count - 1
                For i = 0 To table.TableValue.Rows.Count - 1
                    If table.TableValue.Rows(i)(ADM.sOrgaID).ToString().ToLower() = table2.TableValue.Rows(j)(OGM.sOrgaID).ToString().ToLower() Then
                        Back &= "<option value=""" & System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(table2.TableValue.Rows(j)(OGM.sOrgaID))) & """>"
                        Back &= System.Web.HttpUtility.HtmlEncode(clsCommon.DBNull2String(table2.TableValue.Rows(j)(OGM.sName)))
                        Back &= "</option>"
                    End If
                Next
            Next

        End If

        Back &= "</select>"
        ' A hidden sOrgaPassword with value 1 is always sent with the form.
        Back &= "<input type=""hidden"" value=""1"" name=""sOrgaPassword"">"
        Back &= "</div>"

        Call setReplace_Value("%ORGA_LIST%", Back)
    End Sub

    ''' <summary>
    ''' 未使用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

    ''' <summary>
    ''' 画面HTMLの読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub setHTML()
        ' The early return covers the case where no template name has been set.
        If HTMLFileName = "" Then Return

        Dim HTML_PATH As String = clsCommon.getBaseDirectory() & "cgi\html\"
        Dim ComID As String = Me("ComID")
        ' If ComID is given and cgi\html\<ComID>\<HTMLFileName> exists, that copy is used.
        ' Otherwise the common cgi\html file is loaded.
        If Not ComID = "" Then
            clsLog.Debug("企業ログイン画面：" & ComID)
            If System.IO.File.Exists(HTML_PATH & ComID & "\" & HTMLFileName) Then HTML_PATH &= ComID & "\"
        End If

        Me.HTML = clsCommon.OpenFile_getString(HTML_PATH & HTMLFileName)
    End Sub




End Class
