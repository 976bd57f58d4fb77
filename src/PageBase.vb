Imports log4net
Imports System.Text
Imports System.IO
Imports System.Web
Imports BizCardWEB.clsWebCommon

''' <summary>
''' Request pipeline shared by every page: Page_Load connects and loads settings, turns request
''' values into browserData, calls startProc and then mainProc, builds the back-button script, loads
''' the HTML template, runs every replacement pass and writes the result.
''' </summary>
Public MustInherit Class PageBase
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Set to True only after startProc has returned inside Page_Load.
    ''' </summary>
    Protected isStartProc As Boolean
    ''' <summary>Request用キーリスト</summary>
    Protected keys As New List(Of String)
    ''' <summary>ブラウザに持たせるデータ(デフォルトでHTMLEncodeをかける)</summary>
    Protected browserData As Dictionary(Of String, String)
    ''' <summary>セッション管理のデータベースからとってきたデータ (browserdataに追加部分と上書き部分がある)</summary>
    Protected DBsessionData As Dictionary(Of String, String)

    ''' <summary>
    ''' Loaded by resourceInit during Page_Load setup, and read by setMSG, replaceHTML, getMessage
    ''' and the error handler's message conversion.
    ''' </summary>
    Public stringResources As System.Resources.ResXResourceSet


    ''' <summary>使用するHTMLファイルのフルパス</summary>
    Protected HTMLFileName As String = String.Empty
    ''' <summary>
    ''' Read from the template file by setHTML, rewritten in place by replaceHTML, then sent with
    ''' Response.Write.
    ''' </summary>
    Protected HTML As String = String.Empty

    ''' <summary>
    ''' Created in Page_Load just before startProc, so any call to setReplace_Value before that
    ''' point fails on Nothing.
    ''' </summary>
    Protected html_ReplaceDictionary As Dictionary(Of String, String)

    ''' <summary>使用するアプリ名を取得し、ログ出力時に付加する</summary>
    Protected appName As String = String.Empty

    Protected baseURL As String = String.Empty

    ''' <summary>データベースコネクション</summary>
    Protected DBConnection As clsDBConnection

    Protected cKey As New clsCipher_Decording

    Protected bPost As Boolean = True

    Protected HELPOPEN As String = String.Empty
    ''' <summary>
    ''' setMSG stores the text with its %key% tokens unresolved; they are resolved later because
    ''' replaceHTML inserts MSG as %MSG% before its resource pass.
    ''' </summary>
    Protected MSG As String = String.Empty
    ''' <summary>プロセスの開始時に行う処理</summary>
    Protected MustOverride Sub startProc()

    '' <summary>主処理</summary>
    Public MustOverride Sub mainProc()

    '' <summary>ブラウザ戻るボタン押下時に行う処理を返す</summary>
    ''' <returns>アプリケーション名</returns>
    ''' <remarks></remarks>
    Protected MustOverride Function setBackFunction() As String

    ''' <summary>ブラウザに持たせているデータにアクセスするため用</summary>
    Default Public ReadOnly Property _browserData(key As String) As String
        Get
            ' Returns the stored value after clsCommon.ASCII_Remove. A missing key, or any
            ' exception such as browserData still being Nothing before Page_Load builds it, gives
            ' "".
            Dim ret As String = ""
            Try
                If browserData.Keys.Contains(key) Then
                    ret = clsCommon.ASCII_Remove(browserData.Item(key))
                End If
            Catch ex As Exception
                ret = ""
            End Try
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as the default property, exposed under a named member.
    ''' </summary>
    Public ReadOnly Property Item(key As String) As String
        Get
            Return _browserData(key)
        End Get
    End Property

    ''' <summary>ブラウザに持たせているデータにアクセスするため用(HTMLEncode前のデータを返す)</summary>
    Public ReadOnly Property _browserData2(key As String) As String
        Get
            ' Returns the stored value without ASCII_Remove, and logs an error when the key is
            ' absent.
            Dim ret As String = ""
            Try
                If browserData.Keys.Contains(key) Then
                    ret = browserData.Item(key)
                Else
                    clsLog.Err(key & "はbrowserDataに含まれていません。")
                End If
            Catch ex As Exception
                ret = ""
            End Try
            Return ret
        End Get
    End Property

    ''' <summary>ページエラーをキャッチして、エラーページを表示する</summary>
    Private Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Error

    End Sub

    ''' <summary>ページが読み込まれた際に呼ばれるメソッド</summary>
    ''' <param name="sender">valueが渡される場所</param>
    ''' <param name="e">イベント ハンドラに渡される値</param>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'アプリ名取得
        Try
            ' Takes the text after the last "/" of the local path, e.g. "/app/cgi/Menu.aspx" gives
            ' "Menu.aspx". It names the log and is matched against 適用ページ名 in the replacement
            ' files.
            appName = Page.Request.Url.LocalPath.Substring(Page.Request.Url.LocalPath.LastIndexOf("/") + 1).ToString
            'webURL取得
            Dim url As String = Page.Request.Url.OriginalString
            ' A URL without "cgi" makes IndexOf return -1 and Remove throw, which sends the user
            ' to the error page through the Catch below.
            baseURL = url.Remove(url.IndexOf("cgi"), url.Length() - url.IndexOf("cgi"))

            ' Settings must load first because resourceInit reads the language setting from
            ' clsSettingXML.
            clsSettingXML.ini()
            clsLog.init(appName)
            cKey.ini()
            resourceInit()
            DBConnection = New clsDBConnection
            ' Any failure in this setup block redirects. Response.Redirect ends the request, so
            ' the code below does not run.
            DBConnection.DBConnect()
        Catch ex As Exception
            'redirect-------------------------------------------------------------------------------------------------
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err010%"))
        End Try

        clsLog.info("Start")

        Try

            'POST通信かGET通信かの判断
            If String.Compare(Request.HttpMethod, "POST", True) = 0 Then 'POST通信の場合
                clsLog.Debug("POSTで値を受け取る。")
                ' The order only affects key order. Each value is fetched through
                ' Request.Unvalidated(key), whichever collection the key came from.
                keys.AddRange(Request.Form.AllKeys)
                keys.AddRange(Request.QueryString.AllKeys)

            Else 'GET通信の場合
                clsLog.Debug("GETで値を受け取る。")
                keys.AddRange(Request.QueryString.AllKeys)
                bPost = False
            End If

            '上記Requestデータをブラウザデータにする
            browserData = New Dictionary(Of String, String)


            clsLog.Debug("Request.Unvalidated.Form.      =" & Request.Unvalidated.Form.ToString)
            clsLog.Debug("Request.Unvalidated.QueryString=" & Request.Unvalidated.QueryString.ToString)

            ' Nothing keys and keys already added are skipped, so the same name in both form and
            ' query string is stored once.
            For Each key As String In keys
                If Not IsNothing(key) Then
                    'browseradataに既に同じキーの値がない場合に追加する
                    If Not browserData.Keys.Contains(key) Then

                        ' Can redirect and end the request before this value is stored.
                        check_validation_browserData(key, Request.Unvalidated(key))
                        ' Example: "<b>" scores 2, so it is stored raw. "javascript:alert(1)"
                        ' scores 8 and is encoded, unless its key is msg, sInfo, editor,
                        ' sOshirase, sViewName, sGroupName or exampleSentence.
                        If badValueCheck(Request.Unvalidated(key)) And Not (key.Equals("msg") Or key.Equals("sInfo") Or key.Equals("editor") Or key.Equals("sOshirase") Or key.Equals("sViewName") Or key.Equals("sGroupName") Or key.Equals("exampleSentence")) Then
                            browserData.Add(key, HttpUtility.HtmlEncode(Request.Unvalidated(key)))
                            clsLog.info(key & ":" & HttpUtility.HtmlEncode(Request.Unvalidated(key)))
                        Else
                            browserData.Add(key, Request.Unvalidated(key))
                            clsLog.info(key & ":" & Request.Unvalidated(key))
                        End If
                    End If
                End If
            Next key
            html_ReplaceDictionary = New Dictionary(Of String, String)

            'startProc()は必ず実行すること
            startProc()
            isStartProc = True

            isHELP_OPEN()

            setReplace_Value("%LIST_ROWS%", "")
            setReplace_Value("%LIST_VIEW%", "")
            'mainProcに各サブクラスが特有のセットHTML処理を記述する
            mainProc()

            ' The script returned by setBackFunction runs on popstate. An empty string falls back
            ' to history.back().
            replaceBackKey(setBackFunction())

            ' Loaded after mainProc, so subclasses can still choose HTMLFileName in startProc or
            ' mainProc.
            setHTML()

            replaceHTML()

            Response.Write(HTML)
            DBConnection.DBClose()
        Catch ex As Threading.ThreadAbortException 'リダイレクト時の例外はキャッチしてスルーする
            clsLog.Debug("リダイレクト実行")
            Try
                DBConnection.DBClose()
            Catch ex2 As Exception
            End Try

        Catch ex As Data.Odbc.OdbcException     'データベース周りのエラーは、エラーページにリダイレクト

            clsLog.Err(ex.Message, ex)

            Try
                DBConnection.DBClose()
            Catch ex2 As Exception
            End Try
            ' Database errors are logged with the exception and always lead to the generic
            ' database error page.
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err010%"))
        Catch ex As Exception
            '想定外のエラーが発生した場合は、エラーのhttpコードをキャッチ
            Dim errMsg = ex.Message
            ' The resource-converted text is used only for the log. The redirect passes the raw
            ' ex.Message.
            Try
                'リソース管理していある文字列ならそれに変換
                errMsg = clsCommon.convertStringToResources(ex.Message, stringResources)
            Catch ex2 As Exception
            End Try
            clsLog.Err(errMsg, ex)
            DBConnection.DBClose()

            Response.Redirect(clsWebCommon.SendErrPage(ex.Message))

        End Try

        clsLog.info("End")

        ' Ends the response after the page has been written.
        Response.End()
    End Sub

    ''' <summary>
    ''' Scores the value: "java" and "script" add 3 each, and each of the characters &gt; &lt; ) ( '
    ''' ; " adds 1 once, however often it appears. A total above 4 returns True, e.g. "java(x)"
    ''' scores 5. "a&lt;b&gt;c" scores 2 and returns False.
    ''' </summary>
    Private Function badValueCheck(value As String) As Boolean
        badValueCheck = False

        Dim badValue As Integer = 0

        If value.ToLower.Contains("java") Then badValue += 3
        If value.ToLower.Contains("script") Then badValue += 3
        If value.ToLower.Contains(">") Then badValue += 1
        If value.ToLower.Contains("<") Then badValue += 1
        If value.ToLower.Contains(")") Then badValue += 1
        If value.ToLower.Contains("(") Then badValue += 1
        If value.ToLower.Contains("'") Then badValue += 1
        If value.ToLower.Contains(";") Then badValue += 1
        If value.ToLower.Contains("""") Then badValue += 1


        If badValue > 4 Then
            badValueCheck = True
            clsLog.Err("XSSの危険性のある値の為URLEncodeしてbrowsedataに持つ : " & value)
        End If


    End Function

    Private Sub check_validation_browserData(key As String, value As String)
        Dim errCode As String = ""

        ' Only the three back-target keys are checked, case-insensitively. Values without "http",
        ' "//" or "\" count as relative and pass.
        Select Case key.ToLower
            Case "backpage", "backurl", "backpage_search"
                If value.ToLower.Contains("http") Or value.Contains("//") Or value.Contains("\") Then urlErrCheck(value)

            Case Else

        End Select


        If Not errCode.Equals("") Then
            Response.Redirect(clsWebCommon.SendErrPage(errCode))
        End If
    End Sub

    Protected Sub urlErrCheck(value)
        Dim baseURL2 As String = baseURL


        If Not baseURL.LastIndexOf(":") = baseURL.IndexOf(":") Then
            baseURL2 = baseURL.Remove(baseURL.LastIndexOf(":"), baseURL.Length - baseURL.LastIndexOf(":"))
        End If

        If Not value.ToLower.StartsWith(baseURL2.ToLower) Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err011%"))
        End If


    End Sub

    ''' <summary>ブラウザバックを行い場合はデフォルトの戻る動きにする</summary>
    Protected Sub replaceBackKey(ByVal fName As String)
        ' pushState adds a history entry so the browser back button fires popstate instead of
        ' leaving. The handler runs fName, and the script lands at %POPSTATE%.
        Dim ret As New System.Text.StringBuilder
        ret.AppendLine("//ブラウザバックを制御する")
        ret.AppendLine("history.pushState(null, null);")
        ret.AppendLine("window.addEventListener('popstate', function(e) {")
        If fName.Equals("") Then
            ret.AppendLine("history.back();")
        Else
            ret.AppendLine(fName & ";")
        End If
        ret.AppendLine("});")
        ret.AppendLine("")

        setReplace_Value("%POPSTATE%", ret.ToString)
    End Sub

    ''' <summary>ヘルプを使うか初期設定</summary>
    Protected Sub isHELP_OPEN()
        ' Only the exact, case-sensitive setting "ON" enables the help call.
        If clsSettingXML._dcXMLValue(ConfigKeys.DEFAULT_HELPOPEN).Equals("ON") Then
            HELPOPEN = "HelpOpen(0);"
        Else
            HELPOPEN = ""
        End If
        Call setReplace_Value("%HELPOPEN%", HELPOPEN)
    End Sub


    ''' <summary>表示するメッセージの設定
    ''' *可変箇所は置換の為、%key-number%で記述するこのメソッドが呼ばれる際にLocalizedText.resxを参照し値置換する</summary>
    ''' <param name="setms">表示するメッセージ</param>
    Protected Sub setMSG(ByVal setms As String)

        MSG = setms

        ' This resolved text is only logged. MSG keeps the unresolved form.
        Dim ms As System.Collections.IDictionaryEnumerator = stringResources.GetEnumerator
        While ms.MoveNext
            Dim de As DictionaryEntry = CType(ms.Current, DictionaryEntry)

            If setms.Contains("%" & de.Key & "%") Then
                setms = setms.Replace("%" & de.Key & "%", de.Value)
            End If
        End While

        clsLog.Debug("MSG = " & setms)

    End Sub

    ''' <summary>htmlに置換する文字列と値をリプレイスディクショナリに追加する</summary>
    Protected Sub setReplace_Value(ByVal key As String, ByVal value As String)

        ' An empty key is ignored, and a repeated key is overwritten, so the last call wins.
        If key.Equals("") Then
            Exit Sub
        End If

        If html_ReplaceDictionary.Keys.Contains(key) Then
            html_ReplaceDictionary.Item(key) = value
        Else
            html_ReplaceDictionary.Add(key, value)
        End If

    End Sub

    ''' <summary>htmlを本体を文字置換する</summary>
    Protected Sub replaceHTML()
        ' Set here, so it overrides any earlier %MSG% value from a subclass.
        setReplace_Value("%MSG%", MSG)

        For Each key As String In html_ReplaceDictionary.Keys
            HTML = HTML.Replace(key, html_ReplaceDictionary(key))
        Next key

        '%key_number_%を設定ファイルに書かれているMessages内容に変換する

        Dim ms As System.Collections.IDictionaryEnumerator = stringResources.GetEnumerator
        ' Runs after the dictionary pass, so resource tokens inside inserted values, including
        ' MSG, are resolved too.
        While ms.MoveNext
            Dim de As DictionaryEntry = CType(ms.Current, DictionaryEntry)

            If HTML.Contains("%" & de.Key & "%") Then
                HTML = HTML.Replace("%" & de.Key & "%", de.Value)
            End If
        End While

        'BREAKタグの文字列をBRタグに変換
        If HTML.Contains("%BREAK%") Then
            HTML = HTML.Replace("%BREAK%", "<BR>")
        End If

        ' ReplaceString.xml is read on every request, and its entries are filtered by company and
        ' page in ReplaceCheck.
        Dim filepath As String = clsCommon.getBaseDirectory & "cgi\replaceXML\ReplaceString.xml"
        Dim xml As List(Of Dictionary(Of String, String)) = clsSettingXML.XML2LIST_DICTIONARY(filepath)
        Dim xml2 As Dictionary(Of String, String) = ReplaceCheck(xml)
        For Each key As String In xml2.Keys
            HTML = HTML.Replace(key, xml2(key))
        Next key

        '''' SAMLログアウトURL　短縮処理

        If clsSettingXML._dcXMLValue(ConfigKeys.Saml_SLO).Equals("1") Then
            HTML = clsSamlConnect.SamlLogoutChange(HTML, Session.SessionID)
        End If

        ' Hook that does nothing in the base class. Subclasses receive HTML by reference and can
        ' rewrite it last.
        ReplaceCheck_All_OR_EachCompany(HTML)
    End Sub

    ''' <summary>概要：チェックした結果htmlを持ってくる(必ず継承して中身を書くこと)</summary>
    Protected Overridable Sub setHTML()
        ' With no template name the redirect ends the request, so no file is opened.
        If HTMLFileName.Equals(String.Empty) Then
            clsLog.Debug("読み込むHTMLが未指定です。")
            Response.Redirect(clsWebCommon.SendErrPage("%Master_Page_Message001%", "", Nothing, Nothing, Me("windowStatus")))
        End If

        Dim dir As String = clsCommon.getBaseDirectory() & "cgi\html\"
        If browserData.Keys.Contains("sOrgaID") Then
            If File.Exists(dir & browserData("sOrgaID") & "\" & HTMLFileName) Then
                dir = dir & browserData("sOrgaID") & "\"
            End If
        End If

        HTML = ""
        Try
            clsLog.Debug("OpenHTML=" & dir & HTMLFileName)
            HTML = clsCommon.OpenFile_getString(dir & HTMLFileName)
        Catch ex As Exception
            clsLog.Debug(ex.Message)
            clsLog.Debug("正しくないHTMLを開こうとしています。")
            ' An unreadable or missing file leads to the error page. windowStatus is passed
            ' through from browserData.
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "", Nothing, Nothing, Me("windowStatus")))
        End Try

    End Sub

    '''<summary>htmlに置換する文字列を設定ファイルより取得する</summary>
    '''<param name="xml">設定ファイル(List<Dictionary<置換前適用企業ページ名置換後>>)</param>
    '''<returns>html置換Dictionary</returns>
    Protected Overridable Function ReplaceCheck(ByVal xml As List(Of Dictionary(Of String, String))) As Dictionary(Of String, String)
        Dim ret As New Dictionary(Of String, String)

        ' A missing sOrgaID gives "", which only matches "ALL" or "!" rules.
        Dim sOrgaID As String = Me("sOrgaID").ToUpper()
        For Each dic As Dictionary(Of String, String) In xml
            Dim xml_OrgaID As String = dic("適用企業ID").ToUpper

            Dim flg As Boolean = False

            If xml_OrgaID.Equals("ALL") Or xml_OrgaID.Equals(sOrgaID) Then
                flg = True
            End If
            ' A "!" prefix means any company except the one named. For example, "!A01" applies to
            ' "B02" but not to "A01".
            If xml_OrgaID.Substring(0, 1) = "!" And Not xml_OrgaID.Substring(1).Equals(sOrgaID) Then
                flg = True
            End If

            If flg Then
                If dic("適用ページ名").ToUpper.Equals("ALL") Or dic("適用ページ名").ToUpper.Equals(appName.ToUpper) Then
                    ' The first matching entry for a 置換前 string wins, and later duplicates are
                    ' ignored.
                    If Not ret.ContainsKey(dic("置換前")) Then
                        ret.Add(dic("置換前"), dic("置換後"))
                    End If
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>htmlに置換する文字列を設定ファイルより取得する 置換条件に企業IDが書かれていないように作成されているもの()</summary>
    Protected Overridable Sub ReplaceCheck_All_OR_EachCompany(ByRef HTML As String)

    End Sub

    ''' <summary>htmlに置換する文字列を設定ファイルより取得する 置換条件に企業IDが書かれていないように作成されているもの()</summary>
    '''<param name="xml">設定ファイル(List<Dictionary<置換前適用企業ページ名置換後>>)</param>
    '''<returns>html置換Dictionary</returns>
    Protected Overridable Function ReplaceCheckNonCompany(ByVal xml As List(Of Dictionary(Of String, String))) As Dictionary(Of String, String)
        Dim ret As New Dictionary(Of String, String)


        For Each dic As Dictionary(Of String, String) In xml

            If dic("適用ページ名").ToUpper.Equals("ALL") Or dic("適用ページ名").ToUpper.Equals(appName.ToUpper) Then
                ' There is no duplicate check here. Two matching entries with the same 置換前 make
                ' Add throw ArgumentException.
                ret.Add(dic("置換前"), dic("置換後"))

            End If

        Next

        Return ret
    End Function

    ''' <summary>resoucesの初期化を行い、stringResourcesに結果を入れる</summary>
    Protected Sub resourceInit()


        Dim language As String = ""


        ' A language setting of "ja" loads LocalizedText.ja.resx. An empty setting loads
        ' LocalizedText.resx.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.Resouce_Language).Equals("") Then
            language &= "." & clsSettingXML._dcXMLValue(ConfigKeys.Resouce_Language)
        End If

        Dim resourceFileName As String = clsCommon.getBaseDirectory() & "resource\LocalizedText" & language & ".resx"


        stringResources = New System.Resources.ResXResourceSet(resourceFileName)
    End Sub

    ''' <summary>リソース管理している文字列を返す</summary>
    Public Function getMessage(ByVal messageId As String, ByVal ParamArray args As String()) As String
        getMessage = ""
        Try
            ' An unknown messageId makes GetString return Nothing, and String.Format then throws.
            ' That failure, like any format error, gives String.Empty.
            getMessage = String.Format(stringResources.GetString(messageId), args)

        Catch ex As Exception
            getMessage = String.Empty
        End Try
    End Function

    ''' <summary>
    '''モバイルか判定する。
    ''' </summary>
    ''' <returns>Boolean</returns>
    Protected Function isMobileDevice() As Boolean
        Return Request.Browser.IsMobileDevice()
    End Function

    Protected Sub setHTTPHeader()

    End Sub

    Public Function isMobile() As Boolean
        Return isMobileDevice()
    End Function

    Public Sub CheckProductionSide(sOrgaId As String, ByRef Response As System.Web.HttpResponse)
        ' Only organisation "0" on a non-mobile browser passes. Anything else redirects to the
        ' access error page.
        If sOrgaId <> "0" Or isMobile() Then
            clsLog.Debug("アクセス権限なし sOrgaID=" & sOrgaId)
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err004%", "", Nothing, Nothing, Me("windowStatus")))
        End If
    End Sub

End Class
