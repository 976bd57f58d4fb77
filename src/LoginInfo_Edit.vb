Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsWebCommon
Imports BizCardWEB.clsSettingXML
Imports System.DirectoryServices

''' <summary>
''' Edit page for the login notice text: it shows a tblOshirase record in the HTML template and, on
''' save, writes the record and rebuilds a static notice file.
''' </summary>
Public Class LoginInfo_Edit
    Inherits Edit_PageBase


    Public Sub New()

    End Sub
    ''' <summary>
    ''' メインメソッド
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()

        HTMLFileName = "LoginInfo_Edit.html" '<-関連付けるHTMLファイル名を指定

        Dim browse As String = _dc_loginADM("sOrgaID")
        '生産ブラウザ限定処理
        CheckProductionSide(browse, Response)

        ' Only mode "edit" saves; any other mode, including none, just displays. The display step
        ' runs after the save, so the page shows the text just stored.
        Select Case Me("mode")
            Case "edit"
                'レコード更新
                If registerOshirase() Then
                    setMSG("%LoginInfo_Edit_Msg_Success%")
                Else
                    setMSG("%LoginInfo_Edit_Msg_Error002%")
                End If


        End Select

        'お知らせ情報をHTMLに反映する
        Call setOshiraseInfo()

    End Sub

    ''' <summary>
    ''' HTMLにお知らせ情報を設定する
    ''' </summary>
    ''' <remarks>お知らせ情報を設定する</remarks>
    Protected Sub setOshiraseInfo()

        '横幅
        Dim sWidth As String = IIf(clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH).Equals(""), "80%", clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_WIDTH) & "px")
        ' An empty width setting gives "80%", otherwise "px" is appended, e.g. "600" becomes
        ' "600px"; the height works the same way but defaults to "250px".
        Call setReplace_Value("%INFO_WIDTH%", sWidth)

        '高さ(ピクセル単位)
        Dim sHeight As String = IIf(clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT).Equals(""), "250", clsSettingXML._dcXMLValue(ConfigKeys.LOGININFO_HEIGHT)) & "px"
        Call setReplace_Value("%INFO_HEIGHT%", sHeight)

        'DB接続が必要
        Dim DB As New clsDataTable("tblOshirase", DBConnection)
        Dim CoditionsKeyValue As New Dictionary(Of String, String)
        Dim dtrData As New Dictionary(Of String, String)

        ' A missing lID falls back to record 1; the chosen ID is written back into %lIDValue% so
        ' the next post targets the same record.
        Dim searchID As Integer = IIf(Me("lID").Equals(""), 1, Me("lID"))

        'お知らせ内容
        Dim sInfo As String = ""

        '検索条件を設定
        CoditionsKeyValue.Add("lID", searchID)

        'レコードの有無をチェック
        If DB.DBSelectCount(DB.createWhere(CoditionsKeyValue)) > 0 Then
            'レコードがある場合

            'SELECT情報を選択して取得
            DB.DBSelect(DB.createWhere(CoditionsKeyValue))

            'データを取得
            dtrData = DB.getRow2dc()

            ' The count is checked first so getRow2dc only runs when a row exists; with no row an
            ' error is logged and the notice is left empty.
            sInfo = dtrData("sInfo")

        Else
            'レコードがない場合
            Dim ErrMsg As String = "お知らせ情報の取得に失敗しました。"
            clsLog.Err(ErrMsg)
        End If

        'HTMLにデータをセット
        setReplace_Value("%OSHIRASE_INFO%", sInfo)

        Call setReplace_Value("%lIDValue%", searchID.ToString)

    End Sub

    ''' <summary>
    ''' レコードの更新を行う
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function registerOshirase() As Boolean

        Dim DB As New clsDataTable("tblOshirase", DBConnection)
        Dim dtrUpload As DataRow = DB.TableValue.NewRow()

        ' The new row is built from the posted lID, lMode and sInfo; the result of DBUpsert
        ' becomes this function's return value.
        dtrUpload("lID") = Me("lID")
        dtrUpload("lMode") = Me("lMode")
        dtrUpload("sInfo") = Me("sInfo")

        DB.TableValue.Rows.Add(dtrUpload)

        '登録処理を行う
        registerOshirase = DB.DBUpsert()

        'データベースの登録が成功した場合
        If registerOshirase = True Then

            'お知らせ用ファイルの保存先
            Dim tmpSaveUseSidePath As String = clsWebCommon.getBaseDirectory() & "cgi\html\"

            'ファイル名
            Dim NaviFileName As String = "Login_Info.htm"

            Dim BackPath As String = tmpSaveUseSidePath & "back\"

            Dim BacFileName As String = "Login_Info.bak"

            Try
                clsLog.Debug("backupPath=" & BackPath)

                'バックアップにコピー
                Try
                    ' Overwriting keeps only the latest previous notice file; a failed copy, e.g.
                    ' when no file exists yet, is ignored so the rebuild still runs.
                    System.IO.File.Copy(tmpSaveUseSidePath & NaviFileName, BackPath & BacFileName, True)
                Catch ex As Exception

                End Try

                Dim strBaseHtml As String = OpenFile_getString(tmpSaveUseSidePath & "default\Login_Info_def.htm")

                ' The default template's %messeage% marker is replaced with the saved text to
                ' produce the published notice.
                strBaseHtml = strBaseHtml.Replace("%messeage%", dtrUpload("sInfo"))

                ' False overwrites the notice file rather than appending, and it is written as
                ' UTF-8.
                Dim objStreamWriter As System.IO.StreamWriter = New System.IO.StreamWriter(tmpSaveUseSidePath & NaviFileName, False, System.Text.Encoding.GetEncoding("utf-8"))

                objStreamWriter.Write(strBaseHtml)
                objStreamWriter.Close()

            Catch ex As Exception
                ' The database row is already saved here, so only the file lags behind; the user
                ' is sent to the error page, which leads back to MenuOrderSystem.aspx.
                clsLog.Err("お知らせ用ファイル更新失敗", ex)
                'エラー画面へ
                Response.Redirect(clsWebCommon.SendErrPage("%LoginInfo_Edit_Msg_Error002%" & vbNewLine & "%LoginInfo_Edit_Msg_Error003%", "MenuOrderSystem.aspx"))
            End Try
        End If

    End Function

    ''' <summary>
    ''' 戻るボタンに設定するJavascript関数を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function

End Class
