''' <summary>
''' Prepares a data-entry page on top of the master page setup. startProc takes one of two paths:
''' when no Edit_Mode was posted, session data is loaded into the browser data; otherwise the posted
''' browser data is saved to the session. It then sets the back URL and stores any mode other than
''' "I" or "U" as "I". Finally it issues a token and fills the page placeholders. set_EditToken
''' writes the token with the session ID and appName to tblSession, and only then embeds it as a
''' hidden field.
''' </summary>
Public MustInherit Class Edit_PageBase
    Inherits Master_PageBase
    Protected isMode_I As Boolean
    Protected sessionFlg As Boolean
    Protected refreshFlg As Boolean
    Protected EditToken As String

    Protected Overrides Sub startProc()
        MyBase.startProc()
        ''refresh処理
        If Me("Edit_Mode").Equals("") Then
            sessionFlg = True
            refreshFlg = False
            If Me(OGM.sOrgaID).Equals("") Then
                refreshFlg = True
                sessionFlg = False
            End If
            ''セッション情報の展開＆再セットしない
            setSession2BrowserData(False, appName)
        Else
            sessionFlg = False
            ''セッションに展開
            setBrowserData2Session(appName)
        End If
        setBackURL()

        ''モード判定
        Select Case Me("Edit_Mode")
            Case "I"
            Case "U"
            Case Else
                ''新規モードへ
                If browserData.Keys.Contains("Edit_Mode") Then
                    browserData("Edit_Mode") = "I"
                Else
                    browserData.Add("Edit_Mode", "I")
                End If
        End Select
        ' Only a value of "U" makes this false, so every other mode is treated as insert.
        isMode_I = Not Me("Edit_Mode").Equals("U")

        ''トークンを設定
        set_EditToken()

        ''アンロード置換設定処理
        Me.replace_editUnload()
        ''パスワード[設定済み]置換
        Me.setReplace_Value("%passwordHolder%", "")

    End Sub

    ''' <summary>
    ''' Edit_tokenを設定する処理
    ''' </summary>
    Protected Sub set_EditToken()
        Dim clsDT As New clsDataTable("tblSession", Me.DBConnection)
        Dim dtSession As DataTable = clsDT.TableValue
        With dtSession
            Dim dr As DataRow = .NewRow
            ''トークンの生成
            Dim token As String = clsCommon.createRandomStr(12)
            dr = .NewRow
            dr("sSessionID") = Session.SessionID.ToString()
            dr("sKey") = "Token"
            dr("sValue") = token
            dr.Item("LastDate") = Date.Now
            .Rows.Add(dr)
            dr = .NewRow
            dr("sSessionID") = Session.SessionID.ToString()
            dr("sKey") = "exeName"
            dr("sValue") = appName
            dr.Item("LastDate") = Date.Now
            .Rows.Add(dr)
            clsDT.TableValue = dtSession
            clsDT.DBBeginTransaction()
            ' Both rows are saved in one transaction, and the page receives the token only when
            ' they were committed.
            If clsDT.DBUpsert() Then
                clsDT.DBCommit()
            Else
                clsDT.DBRollBack()
                Throw New ApplicationException("Session token could not be saved.")
            End If
            Dim toToken As String = "<INPUT TYPE=""hidden"" name=""Token"" value=""" & token & """>"
            setReplace_Value("%TOKEN%", toToken)
            EditToken = token
        End With
    End Sub

    ''' <summary>
    ''' ブラウザデータをセットされたDataRowに設定します
    ''' </summary>
    ''' <param name="clsDT">clsDataTableオブジェクト</param>
    ''' <param name="dcDT">Dictionaryオブジェクト</param>
    Public Sub setBrowserData2dcDB(ByRef clsDT As clsDataTable, ByRef dcDT As Dictionary(Of String, String))
        Dim wkStr As String
        ' Dictionary.Add throws on a duplicate key, so dcDT must not already hold any of clsDT's
        ' column names.
        For Each wkStr In clsDT.GetColumns
            dcDT.Add(wkStr, Me(wkStr))
        Next
    End Sub
    ''' <summary>
    ''' 戻るボタンクリック用関数名
    ''' </summary>
    ''' <returns>JavaScript関数名</returns>
    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function
End Class
