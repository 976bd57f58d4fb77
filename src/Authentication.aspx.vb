Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Public Class Authentication
    Inherits PageBase
    ''' <summary>
    ''' Stops silently if the ID, the password or the Transfer setting is empty. LDAP_ASYSTEST "ON"
    ''' selects IsAuthenticated_Zendaro; any other value selects IsAuthenticated. On success the
    ''' browser is redirected to Transfer with the configured organisation ID and passwords and the
    ''' entered ID appended; on failure only Authentication.html is shown.
    ''' </summary>
    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Authentication.html"

        Dim sID As String = Me("txtID")
        Dim sPassword As String = Me("txtPassword")

        clsLog.Debug("sID:" + sID)
        ' Only a mask is logged, never the password itself.
        clsLog.Debug("sPassword:" + If(String.IsNullOrEmpty(sPassword), "", "********"))
        If sID = "" Or sPassword = "" Then
            Exit Sub
        End If

        Dim authUrl As String = Configuration.ConfigurationManager.AppSettings.GetValues("LDAP_ASYSTEST")(0)
        Dim sOrgaID As String = Configuration.ConfigurationManager.AppSettings.GetValues("OrgaID")(0)
        Dim sOrgaPass As String = Configuration.ConfigurationManager.AppSettings.GetValues("OrgaPass")(0)
        Dim sSyaPass As String = Configuration.ConfigurationManager.AppSettings.GetValues("SyainPass")(0)

        Dim sTransfer As String = Configuration.ConfigurationManager.AppSettings.GetValues("Transfer")(0)
        clsLog.Debug("sTransfer:" + sTransfer)
        If sTransfer = "" Then
            Exit Sub
        End If

        sTransfer &= "?sOrgaID=" & sOrgaID
        sTransfer &= "&sOrgaPassword=" & sOrgaPass
        sTransfer &= "&sSyainNo=" & sID
        sTransfer &= "&sSyainPassword=" & sSyaPass
        ' Only the part before "?" is logged, so the passwords appended to the query string stay
        ' out of the log.
        clsLog.Debug("sTransfer:" + sTransfer.Substring(0, sTransfer.IndexOf("?"c)))

        Dim bIsZendaro As Boolean = False
        If authUrl = "ON" Then
            '--テスト用LDAPの場合
            bIsZendaro = IsAuthenticated_Zendaro(sID, sPassword)
        Else
            '--それ以外の場合
            bIsZendaro = IsAuthenticated(sID, sPassword)
        End If

        If bIsZendaro = True Then
            clsLog.Debug("認証成功")
            '//20180306 App.config情報
            clsLog.Debug("sTransfer:" + sTransfer.Substring(0, sTransfer.IndexOf("?"c)))
            ' Response.Redirect with a URL alone ends the current response, so nothing after it
            ' runs.
            Response.Redirect(sTransfer)
        Else
            clsLog.Debug("認証失敗")
            Exit Sub
        End If

    End Sub

    Protected Overrides Sub startProc()
        ' Clears the whole session on every request to this page before mainProc runs.
        Session.RemoveAll()
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function


    ''' <summary>
    ''' LdapMode "no", in any letter case, returns True without checking. Otherwise it binds with
    ''' the user's own credentials. Bad credentials make FindOne throw, and a user not found leaves
    ''' userObject Nothing, whose Properties access throws. Either error reaches the Catch and
    ''' returns False; the properties are gathered only for logging.
    ''' </summary>
    Private Function IsAuthenticated_Zendaro(ByVal username As String, ByVal pwd As String) As Boolean

        Dim authUrl As String = Configuration.ConfigurationManager.AppSettings.GetValues("LdapMode")(0)
        If authUrl.ToLower = "no" Then
            '--LDAP認証モードがNOの場合、何もせず終了
            clsLog.Debug("LDAP認証モードがNOのため、認証処理終了", Nothing)
            Return True
        End If

        Dim entry As DirectoryEntry = Nothing

        Try
            Dim sValue As String = ""
            Dim sPass As String = ""

            Dim path As String = "LDAP://" + Configuration.ConfigurationManager.AppSettings.GetValues("LDServerString")(0)

            entry = New DirectoryEntry(path, username, pwd)

            clsLog.Debug("Path:" & path, Nothing)
            clsLog.Debug("username:" & username, Nothing)

            Using Searcher As DirectorySearcher = New DirectorySearcher(entry)
            Searcher.Filter = ("(&(ObjectClass=user)(sAMAccountName=" & EscapeLdapFilter(username) & "))")
            Dim userObject As SearchResult = Searcher.FindOne

            For Each sVal As String In userObject.Properties.PropertyNames
                ' Only the first value of each property is logged.
                sValue &= sVal & ":" & userObject.Properties(sVal)(0).ToString()
                sValue &= "<BR>" + vbCrLf
            Next
            End Using

            clsLog.Debug(sValue, Nothing)

        Catch Ex As Exception
            clsLog.Debug(Ex.Message, Nothing)
            Return False
        Finally
            If entry IsNot Nothing Then entry.Dispose()
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Binds twice. It first binds as the configured service account, forcing the bind by reading
    ''' NativeObject, and searches the base DN subtree for a matching uid. It then rebinds the same
    ''' entry with the found DN and the entered password. Any exception in either bind returns
    ''' False.
    ''' </summary>
    Private Function IsAuthenticated(ByVal username As String, ByVal pwd As String) As Boolean

        Dim authUrl As String = Configuration.ConfigurationManager.AppSettings.GetValues("LdapMode")(0)
        If authUrl.ToLower = "no" Then
            '--LDAP認証モードがNOの場合、何もせず終了
            clsLog.Debug("LDAP認証モードがNOのため、認証処理終了", Nothing)
            Return True
        End If
        Try
            Dim conInfo As String = Configuration.ConfigurationManager.AppSettings.GetValues("LDConnectionUserDnString")(0)   ' 接続情報
            Dim conInfoPwd As String = Configuration.ConfigurationManager.AppSettings.GetValues("LDConnectionUserPwd")(0)    ' 接続情報
            Dim path As String = "LDAP://" & Configuration.ConfigurationManager.AppSettings.GetValues("LDServerString")(0) & "/" & Configuration.ConfigurationManager.AppSettings.GetValues("LDBaseDnString")(0)         ' サーバ情報
            ' LDAPディレクトリエントリを生成する
            Dim de As DirectoryEntry
            Dim oAUTH As Object
            ' 認証処理は実行せず、パスとユーザー名のみ設定
            de = New DirectoryEntry(path, conInfo, conInfoPwd, AuthenticationTypes.FastBind)
            Using de
            ' 認証処理を行う
            oAUTH = de.NativeObject
            '''' 対象ユーザー検索
            ' DirectoryEntryからDirectorySearcherを生成する
            Using searcher As DirectorySearcher = New DirectorySearcher(de)
            ' 検索スコープを設定
            searcher.SearchScope = SearchScope.Subtree  'ルートを含み、下位コンテナを再帰的に検索する
            ' 検索フィルターを設定
            searcher.Filter = "(uid=" & EscapeLdapFilter(username) & ")"
            ' 検索結果を取得
            Dim result As SearchResult = searcher.FindOne()

            If result Is Nothing Then
                clsLog.Debug("ユーザーが見つからない：" & username, Nothing)
                Return False
            Else
                'LDAPには存在し、パスワードがあっているかは知らない
                clsLog.Debug("ユーザーが見つかった：" & username, Nothing)
                'ユーザーDNを取り出す
                Dim ldapPath As String = result.Path
                Dim rgx As New Regex("(LDAP|ldap)://[^/]+/(.+)")
                Dim mtch As Match = rgx.Match(ldapPath)
                Dim userDN As String = mtch.Groups(2).Value

                ' 認証成功の場合、バインドし続けることが可能であるため、ユーザーDNでログインしてみる
                If String.IsNullOrEmpty(userDN) Then
                    clsLog.Debug("ユーザーDNでログイン失敗", Nothing)
                    Return False
                End If

                '対象ユーザーのパスワードを設定
                de.Username = userDN
                de.Password = pwd

                Try
                    oAUTH = de.NativeObject
                Catch ex As Exception
                    clsLog.Debug("try2", Nothing)
                    clsLog.Debug(ex.Message, Nothing)
                    Return False
                End Try
                Return True

            End If
            End Using
            End Using
        Catch Ex As Exception
            clsLog.Debug("try1", Nothing)
            clsLog.Debug(Ex.Message, Nothing)
            Return False
        End Try
    End Function

    'LDAP検索フィルター用の特殊文字をエスケープする
    Private Function EscapeLdapFilter(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then Return value
        ' Backslash is replaced first so the backslashes added by the later replacements are not
        ' escaped again; for example, "a*(" becomes "a\2a\28".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
    End Function


End Class
