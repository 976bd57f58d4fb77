''' <summary>
''' Lets a logged-in user switch between a regular organization and its "_mdrt" counterpart.
''' mainProc requires the OGMGaikinAdd setting to be ON. get_orgaID then derives both organization
''' IDs from the login record and loads both OGM records into dcOGM and dcOGM_MDRT. When TypeSelect
''' is posted as "on" with a different NewOrgaID, the login organization is swapped and the user's
''' ADM record is reloaded under it. The new organization and employee number are written to the
''' session table before the redirect to the menu. Otherwise the two IDs fill the page placeholders.
''' </summary>
Public Class Login_TypeSelect
    Inherits Master_PageBase

    ''' <summary>
    ''' 外勤企業レコード
    ''' </summary>
    ''' <remarks></remarks>
    Dim dcOGM As Dictionary(Of String, String)

    ''' <summary>
    ''' 外勤MDRT企業レコード
    ''' </summary>
    ''' <remarks></remarks>
    Dim dcOGM_MDRT As Dictionary(Of String, String)

    ''' <summary>
    ''' [I/F]唯一の派生元をオーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        HTMLFileName = "Login_TypeSelect.html"
        '画面判定
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
        Else
            ' Response.Redirect with a single argument ends the current response, so the rest of
            ' mainProc does not run when the setting is off.
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", backURL:="MenuOrderSystem.aspx"))
        End If
        'DB上のORGA_IDを取得(OGMTable_iGaikinFlg_201)
        '_dc_loginOGMにORGA_IDで検索・結果取得
        Dim orgaID_futsu As String = ""         '通常用
        Dim orgaID_mdrt As String = ""          'MDRT用
        Dim orgaID As String = _dc_loginOGM(OGM.sOrgaID)
        ' This call must come before the POST handling, because the switch reads the dcOGM and
        ' dcOGM_MDRT fields it fills.
        get_orgaID(orgaID, orgaID_futsu, orgaID_mdrt)

        If browserData.ContainsKey("TypeSelect") Then
            If browserData("TypeSelect").Equals("on") Then
                ' When NewOrgaID equals the current organization, the user only returned to this
                ' page, so nothing changes before the redirect to the menu.
                clsLog.Debug("[sOrgaID=" & Me("NewOrgaID") & "]ログイン企業選択")
                'ログインできるユーザーのチェック
                '選択簡単になっている前提 企業IDが入力された値と一致するか
                If orgaID = Me("NewOrgaID") Then
                    'ただ画面に戻っただけならスルー

                Else
                    '企業が違う場合
                    '企業情報を取得(dc_loginOGM)
                    If Me("NewOrgaID") = orgaID_futsu Then
                        '通常
                        dc_loginOGM = dcOGM
                    ElseIf Me("NewOrgaID") = orgaID_mdrt Then
                        'MDRT
                        dc_loginOGM = dcOGM_MDRT
                    Else
                        'おかしい
                        clsLog.Err("[_browserData(""NewOrgaID"")=" & Me("NewOrgaID") & "]POST値と企業IDが一致しない")
                        ' A NewOrgaID that matches neither derived ID is sent to the error page.
                        Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "Login.aspx"))
                    End If

                    'ADMテーブル(該当の企業の募集人テーブル)からログインユーザーのレコードを取得
                    dc_loginADM = getADMvalues()
                    'ログインユーザーがvalid=1になっていることが前提

                    'sessionテーブルを更新(registerに移植)
                    If register_Session(Session.SessionID.ToString, dc_loginOGM(OGM.sOrgaID), dc_loginADM(ADM.sSyainNo)) Then
                    Else
                        'session失敗
                        clsLog.Err("セッションテーブルの更新に失敗")
                        ' If the session-table write fails, the page redirects to an error page,
                        ' and the menu redirect is never reached.
                        Response.Redirect(clsWebCommon.SendErrPage("%Login_TypeSelect_Msg_Err004%", "Login.aspx"))
                    End If
                End If
                ' This is reached both for an unchanged organization and after a successful
                ' switch.
                Response.Redirect("MenuOrderSystem.aspx")
            End If
        End If
        ' The template receives the regular ID and the MDRT ID for the user to choose between.
        setReplace_Value("%TYPE_FUTSU%", orgaID_futsu)
        setReplace_Value("%TYPE_MDRT%", orgaID_mdrt)

    End Sub

    ''' <summary>
    ''' DB上の企業IDの取得
    ''' </summary>
    ''' <param name="orgaID"></param>
    ''' <param name="orgaID_mdrt"></param>
    ''' <remarks></remarks>
    Protected Sub get_orgaID(ByVal orgaID_login As String, ByRef orgaID As String, ByRef orgaID_mdrt As String)

        ' Select Case True runs the first branch whose condition holds. With iGaikinFlg "1", "abc"
        ' gives "abc" and "abc_mdrt". With "2", the last five characters are dropped: "abc_mdrt"
        ' has length 8, and 8 - 5 = 3, which leaves "abc". An ID shorter than five characters
        ' makes Substring throw. Any other flag leaves both ByRef values as the caller passed
        ' them.
        Select Case True
            Case _dc_loginOGM(OGM.iGaikinFlg).Equals("1")
                '通常が入力された想定(ExtraLogin)
                orgaID = orgaID_login
                orgaID_mdrt = orgaID_login & "_mdrt"
            Case _dc_loginOGM(OGM.iGaikinFlg).Equals("2")
                'MDRTが入力された想定
                orgaID = orgaID_login.Substring(0, orgaID_login.Length - 5)
                orgaID_mdrt = orgaID_login
            Case Else
                'おかしい
        End Select

        'DB上取得
        '企業情報を取得(dc_loginOGM)
        '通常
        Dim dbOGM As New clsDataTable(sTableName:=OGM.tableName, bydbcon:=DBConnection)
        Dim dcWhere_I As New Dictionary(Of String, String)
        dcWhere_I.Add(OGM.sOrgaID, orgaID)  '企業ID OKr
        ' Only the first matching row is kept, as a column-to-string dictionary.
        dbOGM.DBSelect(sWhere:=dbOGM.createWhere(dcWhere_I))
        If dbOGM.TableValue.Rows.Count > 0 Then
            '存在する
            dcOGM = clsCommon.DataTable2listDictionary(dbOGM.TableValue)(0)
        Else
            Dim iErrMsg As String = "[企業ID=" & orgaID & "]%Login_TypeSelect_Msg_Err001%"
            clsLog.Err("[sOrgaID=" & orgaID & "]外勤企業が存在しない")
            Response.Redirect(clsWebCommon.SendErrPage(iErrMsg, "Login.aspx"))
        End If

        'MDRT
        dcWhere_I.Clear()
        dcWhere_I.Add(OGM.sOrgaID, orgaID_mdrt) '企業ID OKr
        dbOGM.DBSelect(sWhere:=dbOGM.createWhere(dcWhere_I))
        If dbOGM.TableValue.Rows.Count > 0 Then
            '存在する
            dcOGM_MDRT = clsCommon.DataTable2listDictionary(dbOGM.TableValue)(0)
        Else
            Dim iErrMsg As String = "[企業ID=" & orgaID & "]%Login_TypeSelect_Msg_Err002%"
            clsLog.Err("[sOrgaID=" & orgaID_mdrt & "]外勤MDRT企業が存在しない")
            Response.Redirect(clsWebCommon.SendErrPage(iErrMsg, "Login.aspx"))
        End If

    End Sub

    ''' <summary>
    ''' ADMテーブルから該当ユーザーのレコードをディクショナリで取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function getADMvalues() As Dictionary(Of String, String)
        getADMvalues = Nothing
        Dim dbADM As New clsDataTable(sTableName:=ADM.tableName, bydbcon:=DBConnection)
        Dim dcWhere_I As New Dictionary(Of String, String)
        ' dc_loginOGM has already been switched by mainProc, so this looks up the same employee
        ' number under the newly chosen organization.
        dcWhere_I.Add(OGM.sOrgaID, dc_loginOGM(OGM.sOrgaID))
        dcWhere_I.Add(ADM.sSyainNo, dc_loginADM(ADM.sSyainNo))

        dbADM.DBSelect(sWhere:=dbADM.createWhere(dcWhere_I))
        If dbADM.TableValue.Rows.Count > 0 Then
            '存在する
            getADMvalues = clsCommon.DataTable2listDictionary(dbADM.TableValue)(0)

        Else
            Dim iErrMsg As String = "[企業ID=" & dc_loginOGM(OGM.sOrgaID) &
                                        ", 募集人コード= " & dc_loginADM(ADM.sSyainNo) &
                                        "]%Login_TypeSelect_Msg_Err003%"
            clsLog.Err("[sOrgaID=" & dc_loginOGM(OGM.sOrgaID) &
                                        ", sSyainNo=" & dc_loginADM(ADM.sSyainNo) &
                                        "]社員情報が存在しない")
            Response.Redirect(clsWebCommon.SendErrPage(iErrMsg, "Login.aspx"))
        End If
        Return getADMvalues
    End Function

    ''' <summary>
    ''' セッションテーブルに登録する。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function register_Session(ByVal sSessionID As String, ByVal sOrgaID As String, ByVal sSyainNo As String) As Boolean
        Dim blnRet As Boolean = False

        Dim clDb As New clsDataTable(sTableName:=tblSession.tableName, bydbcon:=DBConnection)

        Dim vDt As DataTable = clDb.TableValue

        Dim vRowNew As DataRow = vDt.NewRow

        '--pc session
        vRowNew = vDt.NewRow
        ' Two rows share one session ID and timestamp. One row stores the organization ID under
        ' the OGM.sOrgaID key, and the other stores the employee number under the ADM.sSyainNo
        ' key.
        vRowNew(tblSession.sSessionID) = sSessionID
        vRowNew(tblSession.sKey) = OGM.sOrgaID
        vRowNew(tblSession.sValue) = sOrgaID
        vRowNew(tblSession.LastDate) = Date.Now
        vDt.Rows.Add(vRowNew)

        '--社員No
        vRowNew = vDt.NewRow
        vRowNew(tblSession.sSessionID) = Session.SessionID
        vRowNew(tblSession.sKey) = ADM.sSyainNo
        vRowNew(tblSession.sValue) = sSyainNo
        vRowNew(tblSession.LastDate) = Date.Now
        vDt.Rows.Add(vRowNew)

        clDb.TableValue = vDt

        clDb.DBBeginTransaction()

        ' Both rows are upserted in one transaction, so they are committed or rolled back
        ' together.
        If clDb.DBUpsert() Then
            '正常
            clDb.DBCommit()
            blnRet = True
        Else
            'エラー発生
            clDb.DBRollBack()
        End If

        Return blnRet
    End Function

    ''' <summary>
    ''' [I/F]唯一の派生元からオーバーライド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        ' The back action on this screen returns to Login.aspx.
        Return "Login.aspx"
    End Function

End Class
