''' <summary>
''' Renders the login form. startProc clears all session values, puts the employee-number length
''' setting in its placeholder and picks the template. mainProc adds the optional info panel and
''' deletes this session's rows from tblSession. It then fills the sign-in link placeholder
''' according to two settings and logs request details and the database name.
''' </summary>
Public Class Login_Seisaku
    Inherits PageBase

    ''' <summary>
    ''' ログインフォームに表示する情報
    ''' </summary>
    ''' <remarks></remarks>
    Protected LOGIN_INFO As String = String.Empty

    '社員No長さ設定
    Protected SYAINNO_LENGTH As String = String.Empty

    ''' <summary>
    ''' サインイン
    ''' </summary>
    ''' <remarks></remarks>
    Protected SIGNIN_ORGA As String = String.Empty

    ''' <summary>
    ''' [I/F]唯一の派生元にあるメソッドを実装
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        '----------------------------
        'ログインフォームに表示する情報を設定
        '----------------------------
        LoginInfo_set()

        'セッション情報削除
        SessionDelete()

        ' 新規書面登録者用の処理
        setReplace_Value("%SIGNIN_ORGA%", SIGNIN_ORGA)
        ' The placeholder was first set from the empty field, so it still has a value when both
        ' settings are off. Either setting being ON replaces it with the same Login.aspx link.
        ' When both are on, the second block sets that identical value again.
        If clsSettingXML._dcXMLValue(ConfigKeys.SignUp) = "ON" Then

            Dim SIGNIN_ORGA_STR1 As String = "%Login_msg_SignInOrga%" '新規登録はこちら
            SIGNIN_ORGA = "<a href = ""Login.aspx"" >" & SIGNIN_ORGA_STR1 & "</a>"
            setReplace_Value("%SIGNIN_ORGA%", SIGNIN_ORGA)
        End If

        ' 企業ID一覧からのログイン使用機能のONならサインインリンク表示　ログインのリンク文字を流用
        If clsSettingXML._dcXMLValue(ConfigKeys.LoginOrgaList).Equals("ON") Then
            Dim SIGNIN_ORGA_STR1 As String = "%Login_msg_SignInOrga%"   '新規登録はこちら
            SIGNIN_ORGA = "<a href = ""Login.aspx"" >" & SIGNIN_ORGA_STR1 & "</a>"
            setReplace_Value("%SIGNIN_ORGA%", SIGNIN_ORGA)
        End If

        'デバッグ情報
        Call clsCommon.Debug_HTTPInfo()
        'デバッグ情報
        Call clsLog.info(DBConnection.oConn.Database)
    End Sub

    ''' <summary>
    ''' [I/F]唯一の派生元からオーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub startProc()
        ' RemoveAll clears session values but keeps Session.SessionID. SessionDelete can therefore
        ' still find this session's rows in tblSession.
        Session.RemoveAll()     '２重ログイン防止

        '社員No長さ設定
        SYAINNO_LENGTH = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        ' The length setting value is written into the template as it is.
        setReplace_Value("%SYAINNO_LENGTH%", SYAINNO_LENGTH)

        HTMLFileName = "Login_Seisaku.html"
    End Sub

    ''' <summary>
    ''' セッションテーブル削除
    ''' </summary>
    ''' <remarks>
    ''' ログインのタイミングでセッションテーブルをクリアする
    ''' </remarks>
    Private Sub SessionDelete()
        Dim sTable As String = "tblSession"

        'DB Action Get
        Dim clDb As New clsDataTable(sTableName:=sTable, bydbcon:=DBConnection)

        'キー情報設定
        Dim dcWhere As New Dictionary(Of String, String)
        '該当するセッションID
        dcWhere.Add("sSessionID", Session.SessionID)

        ' A failed delete is only logged, so the login form still renders.
        Try
            'セッション情報を全削除
            clDb.DBDelete(clDb.createWhere(dcWhere))
        Catch ex As Exception
            clsLog.Err(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ログインフォームに表示する情報設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoginInfo_set()

        LOGIN_INFO = ""
        'ファイル存在確認
        Dim fileName As String = System.Web.HttpContext.Current.Server.MapPath("../") & "cgi\html\"
        fileName &= "Login_Info.htm"
        ' The info panel appears only when Login_Info.htm exists. An empty width or height setting
        ' falls back to 80% and 250.
        If System.IO.File.Exists(fileName) Then
            '存在する
            Dim str_LoginInfo_WIDTH As String = "80%"
            Dim str_LoginInfo_HEIGHT As String = "250"

            'ログインフォームに表示する情報 幅指定
            If Not (clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH).Equals("")) Then
                str_LoginInfo_WIDTH = clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH)
            End If

            'ログインフォームに表示する情報 高さ指定
            If Not (clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT).Equals("")) Then
                str_LoginInfo_HEIGHT = clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT)
            End If
            ' The timestamp query string changes every second, so the browser fetches a fresh copy
            ' of the info file instead of reusing a cached one.
            LOGIN_INFO &= vbCrLf & "<object type=""text/html"" data=""./html/Login_Info.htm?" & Format(Now(), "yyyyMMddHHmmss") & """ width=""" & str_LoginInfo_WIDTH & """ height=""" & str_LoginInfo_HEIGHT & """  >" & vbCrLf
            LOGIN_INFO &= "</object>" & vbCrLf
        End If

        setReplace_Value("%LOGIN_INFO%", LOGIN_INFO)

    End Sub

    ''' <summary>
    ''' [I/F]唯一の派生元からオーバーライド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
