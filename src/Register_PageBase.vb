''' <summary>
''' Registers one record from request values after a table-specific integrity check and renders
''' Register_Result.html. mainProc verifies the edit token, then register builds a column-to-value
''' dictionary, runs DataCheck_base, applies a few table-specific adjustments, converts the values
''' into one typed row and hands it to register_MainProc. register_MainProc inserts or updates
''' according to Edit_Mode. dbValue, listValue and dcValue are fields so an overriding
''' register_MainProc can use the prepared row. On failure the input is kept in session and the back
''' button is switched to re-edit.
''' </summary>
Public MustInherit Class Register_PageBase : Inherits Result_PageBase

    Protected dbValue As clsDataTable
    Protected listValue As List(Of Dictionary(Of String, String))
    Protected dcValue As Dictionary(Of String, String)

    ''' <summary>
    ''' エラーメッセージを返す(変更するとすべての登録エラーが変更する)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property errMessage As String = ""

    ''' <summary>
    ''' 編集直前にRegisterを読んだ場合、Editに切り替える
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub replaceNewEditPath()
        ' The edit page is derived as tableName & "_Edit.aspx", for example "PTM_Edit.aspx".
        setReplace_Value("%newProc_URL%", tableName & "_Edit.aspx")
    End Sub

    ''' <summary>
    ''' 必要データを取得し、登録する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        HTMLFileName = "Register_Result.html"

        setTableName()
        replaceNewEditPath()
        result_initProc()

        clsLog.Debug("Tokenのチェックを行う。")
        ' Runs before register, so a request that did not come from the matching Edit page is sent
        ' to the error page instead of registering.
        check_EditToken()

        setTitle("%Register_PageBase_Title%")

        '登録処理
        If Not register() Then

            Dim tmpMessage As String = IIf(errMessage.Equals(""), "%Register_PageBase_Msg_Error001%", errMessage)
            Me.setMSG("<h5 class=""text15"">" & tmpMessage & "</h5>" & vbCrLf & Me.MSG)

            'パスワード情報をセッションに残さない
            If Not tableName.Equals("OGM") Then
                ' The password is removed from the request data before that data is saved to
                ' session, except for the OGM table.
                If browserData.Keys.Contains("sPassword") Then browserData.Remove("sPassword")
            End If

            'RegisterResultに遷移できるのは、登録前にBackをする場合がある。その時、RegisterEditと共通であるbackfunctionを動かすためにEdit側に強制的に画面遷移をする。
            setReplace_Value("%Common_Button_BackList%", "%Common_Button_reEdit%")
            setReplace_Value("%Common_caseListBack%", "%Common_casereEdit%")
            ' Saving under the Edit page name lets that page refill its form. For example,
            ' "PTM_Register.aspx" becomes "PTM_Edit.aspx".
            setBrowserData2Session(appName.Replace("Register", "Edit"))
            If Not appName = "ChangePassword_Register.aspx" Then
                set_PageDataProc(Me.appName.Replace("Register", "Search"), Me.appName.Replace("Register", "Edit"), html_ReplaceDictionary("%MENU_TITLE%"))
            End If

            Return
        Else
            Me.setMSG("<h5 class=""text15"">%Register_PageBase_Msg_Success%</h5>")
        End If

    End Sub

    '登録用データをデータベースに登録する。

    ''' <summary>
    ''' 登録処理
    ''' </summary>
    ''' <returns>登録結果</returns>
    ''' <remarks></remarks>
    Public Function register() As Boolean

        dbValue = New clsDataTable(tableName, DBConnection)
        listValue = New List(Of Dictionary(Of String, String))
        dcValue = New Dictionary(Of String, String)

        register = False

        '共通部分
        For Each dc As DataColumn In dbValue.TableValue.Columns
            ' Blank request values get clsCommon's initial value for the column type, so every
            ' table column has an entry.
            If Me(dc.ColumnName).Equals("") Then
                dcValue.Add(dc.ColumnName, clsCommon.set_initval2str(dc.DataType))
            Else
                dcValue.Add(dc.ColumnName, Me(dc.ColumnName))
            End If
        Next
        listValue.Add(dcValue)


        'データ整合性チェック呼び出し
        Dim errMSG As String = ""
        Dim dataCheck As DataCheck_base = DataCheck_base.GetInstance(tableName)
        dataCheck.Proc_init(dc_loginADM, dc_loginOGM, browserData)
        ' A failing check returns before any adjustment or database access.
        If Not dataCheck.registerDataChecklist(listValue, errMSG, DBConnection, cKey) Then
            setMSG(errMSG)
            Return False
        End If

        If tableName = "RRK_EX" And Me("nRowNo").IndexOf(",") Then
            Dim nRows() As String = Me("nRowNo").Split(",")
            listValue(0)("nRowNo") = nRows(0)
        End If

        ' A SAP user with a blank row number is stored with "0".
        If tableName = tblSAPUser.tableName And Me("nRowNo").Equals("") Then
            listValue(0)(tblSAPUser.nRowNo) = "0"
        End If


        clsLog.Debug("tableName=" & tableName)
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode)=" & clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode))
        ' With the QR option set to "1", each colour such as "#FF8000" loses its first character
        ' through Mid(...,2), has any remaining "#" removed, and is read as hex, giving 16744448.
        ' A conversion error skips the remaining colours and leaves them as text.
        If tableName = PTM.tableName And clsSettingXML._dcXMLValue(ConfigKeys.Option_QRCode).Equals("1") Then
            Try
                'QRカラー色反映
                listValue(0)(PTM.sQRColor1) = Convert.ToInt32(Mid(listValue(0)(PTM.sQRColor1), 2).Replace("#", ""), 16)
                listValue(0)(PTM.sQRColor2) = Convert.ToInt32(Mid(listValue(0)(PTM.sQRColor2), 2).Replace("#", ""), 16)
                listValue(0)(PTM.sQRColor3) = Convert.ToInt32(Mid(listValue(0)(PTM.sQRColor3), 2).Replace("#", ""), 16)
            Catch ex As Exception

            End Try
        End If

        'listvalueの先頭ののものをDB登録する。
        Dim insDt As DataTable = dbValue.TableValue.Clone
        Dim insDr As DataRow = insDt.NewRow

        For Each dc As Dictionary(Of String, String) In listValue
            For Each cl As DataColumn In insDt.Columns
                Dim ty As Type = cl.DataType

                ' These three columns are parsed as Decimal, with a blank value becoming DBNull.
                ' Every other column is converted by CTypeDynamic to its column type.
                If cl.ColumnName.Equals("iPTOrderNum") Or cl.ColumnName.Equals("dPTOrderTanka") Or cl.ColumnName.Equals("iPTOrderPrice") Then
                    If IsNothing(dc(cl.ColumnName)) Or dc(cl.ColumnName).Equals("") Then
                        insDr(cl) = DBNull.Value
                    Else
                        insDr(cl) = Decimal.Parse(dc(cl.ColumnName))
                    End If
                Else
                    insDr(cl) = CTypeDynamic(dc(cl.ColumnName), cl.DataType)
                End If
            Next
            ' Only the first dictionary is used.
            Exit For
        Next
        insDt.Rows.Add(insDr)
        dbValue.TableValue = insDt

        register = register_MainProc()

    End Function

    ''' <summary>
    ''' メイン登録処理
    ''' </summary>
    ''' <returns>True=登録成功、False=登録失敗</returns>
    ''' <remarks></remarks>
    Protected Overridable Function register_MainProc() As Boolean
        Dim result As Boolean = False

        Dim whereA As New Dictionary(Of String, String)
        ' Collects every key column of the row into a where dictionary. A null key logs an error
        ' and returns False before any database write.
        For Each pk As String In dbValue.GetTableKey
            For Each dr As DataRow In dbValue.TableValue.Rows
                If IsDBNull(dr(pk)) Then
                    clsLog.Err("登録するデータテーブルにキーとなる値がありません")
                    Return False
                Else
                    If pk = "sOrgaID" Then
                        clsLog.Debug("sOrgaID : " & clsCommon.DBNull2String(dr(pk)))
                    ElseIf pk = "dUpdate" Then
                        clsLog.Debug("dUpadte : " & clsCommon.DBNull2String(dr(pk)))
                    End If
                    whereA.Add(pk, clsCommon.DBNull2String(dr(pk)))
                End If
            Next
        Next

        clsLog.Debug("Edit_Mode : " & Me("Edit_Mode"))
        Select Case Me("Edit_Mode")
            Case "I"
                ' Insert mode refuses a key that already exists and shows an error. Update mode
                ' updates directly, and any other mode leaves the result False.
                If dbValue.DBSelectCount(dbValue.createWhere(whereA)) > 0 Then
                    result = False
                    setMSG("%Register_PageBase_Msg_Error002%")
                Else
                    result = dbValue.DBInsert
                End If
            Case "U"
                result = dbValue.DBUpdate
            Case Else
                clsLog.Debug("正しくないモードが設定されています。")
        End Select


        Return result
    End Function

    ''' <summary>
    ''' 更新・削除・登録直前にEditページをJumpしてきたか判定する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub check_EditToken()
        ' The expected previous page is appName up to its first "_" plus "_Edit.aspx". For
        ' example, "PTM_Register.aspx" gives "PTM_Edit.aspx".
        Dim beforeAsp As String = appName.Split("_").GetValue(0) & "_Edit.aspx"
        Try
            ' Both the token and the page name stored in session must match. An exception here
            ' also leads to the error page.
            Dim isToken As Boolean = DBsessionData("Token").Equals(Me("Token")) And
                                     DBsessionData("exeName").Equals(beforeAsp)
            clsLog.Debug("isToken : " & isToken)

            If Not isToken Then
                'Tokenが不正なエラーページに遷移する
                Response.Redirect(clsWebCommon.SendErrPage("%Register_PageBase_Msg_Error003%"))

            End If
        Catch ex As Exception
            'Tokenが不正なエラーページに遷移する
            Response.Redirect(clsWebCommon.SendErrPage("%Register_PageBase_Msg_Error003%"))
        End Try
    End Sub

End Class
