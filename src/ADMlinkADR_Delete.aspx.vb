''' <summary>
''' Delete page for the ADMlinkADR table. result_initProc sends mobile requests to mobileError,
''' refuses users by competence and sets the search and back pages. CheckWhereValue validates the
''' comma-separated sOrgaID and sOfficeCode parameters, checks the row count against the configured
''' page maximum and leaves the key condition in the shared field sWhere, which delete_MainProc then
''' uses, so it must have run first. delete_MainProc deletes by sWhere on dbValue inside one
''' transaction. When the OGMGaikinAdd setting is ON, it also deletes the same rows held under a
''' paired organisation ID. It commits only if every delete succeeds and rolls back on failure or
''' exception.
''' </summary>
Public Class ADMlinkADR_Delete
    Inherits Delete_PageBase
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm


    ''' <summary>
    ''' ページ初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()

        ' Mobile requests are handed to mobileError and skip both the competence check and the
        ' page setup.
        If isMobile() Then
            mobileError()

        Else
            ' A True b_competence means the user is refused: competence 0, 1, 4 and 5 set it,
            ' while 2 and any other number leave it False.
            Dim b_competence As Boolean = False

            'ログインユーザーの権限をオブジェクトにセット
            Try
                Select Case Integer.Parse(dc_loginADM.Item(ADM.iCompetence))
                    Case 0
                        b_competence = True
                    Case 1
                        b_competence = True
                    Case 2
                    Case 5
                        b_competence = True
                    Case 4
                        '' 兼任は権限エラー
                        b_competence = True
                End Select

            Catch ex As Exception
                ' A missing or non-numeric competence value lands here and is refused in the same
                ' way.
                b_competence = True
            End Try

            If b_competence Then notCompetenceError()


            ' The back link falls back to the list page when no backPage parameter was passed,
            ' e.g. backPage "" gives ADMlinkADR_List.aspx.
            Me.set_PageDataProc("ADMlinkADR_Search.aspx ", _
                                CStr(IIf(Me.Item("backPage").Equals(""), "ADMlinkADR_List.aspx", Me.Item("backPage"))), _
                                "%ADMlinkADR_Master_Title%", "")

        End If


    End Sub

    ''' <summary>
    ''' Returns True only when every delete ran and was committed; it returns False after a rejected
    ''' parameter, a failed delete or an exception, and none of these commits anything.
    ''' </summary>
    Public Overrides Function delete_MainProc() As Boolean
        Dim bRET As Boolean = False
        Try

            If isDelete Then
                ''' PAGE個別処理 '''
                ''トランザクション開始
                dbValue.DBBeginTransaction()

                ''更新処理
                bRET = dbValue.DBDelete(sWhere)

                ''ADマスタ作成自動化
                If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then

                    If bRET Then

                        ' With flag 0 the paired delete is skipped, and the first delete's result
                        ' alone decides the commit.
                        If Not _dc_loginOGM(OGM.iGaikinFlg) = "0" Then
                            Call clsLog.Debug("--------START 外勤、外勤MDRTで同じオフィスコード住所マスタを削除する--------")

                            Dim sDOrgaID As String = ""

                            ' Flag 2 strips the last five characters, the length of "_mdrt", so
                            ' "X_mdrt" pairs with "X"; any other non-zero flag appends the suffix,
                            ' so "X" pairs with "X_mdrt". An ID shorter than five characters makes
                            ' Substring throw, and the Catch below turns that into a rollback.
                            If (_dc_loginOGM(OGM.iGaikinFlg) = "2") Then
                                sDOrgaID = _dc_loginOGM(OGM.sOrgaID).Substring(0, _dc_loginOGM(OGM.sOrgaID).Length - 5)
                            Else
                                sDOrgaID = _dc_loginOGM(OGM.sOrgaID) + "_mdrt"
                            End If
                            Dim table As New clsDataTable(OGM.tableName, DBConnection)

                            Dim where As New Generic.Dictionary(Of String, String)
                            where.Add(OGM.sOrgaID, sDOrgaID)

                            ' Counts the login-organisation rows whose sOrgaID equals the paired
                            ' ID, so the second delete runs only when that organisation exists.
                            Dim count As Integer = table.DBSelectCount(table.createWhere(where))

                            ' If the paired organisation is absent, bRET keeps the True from the
                            ' first delete and the commit still goes ahead.
                            If count > 0 Then
                                ' This condition for the paired ID runs on dbValue in the same
                                ' open transaction, so both deletes commit or roll back together.
                                Dim whereSQL As String = dbPK2whereA_otherOrgaID(dbValue, sDOrgaID)

                                ''更新処理
                                bRET = dbValue.DBDelete(whereSQL)
                            End If

                            Call clsLog.Debug("--------END 外勤、外勤MDRTで同じオフィスコード住所マスタを削除する--------")

                        End If

                    End If

                End If
                ''結果にあわせてロールバック or コミット
                If bRET Then
                    dbValue.DBCommit()
                Else
                    dbValue.DBRollBack()
                End If
            Else
                '不正なパラメーターの文字コート
                Me.setMSG(errMSG)
            End If
        Catch ex As Exception
            ' Any exception, including one from the paired-ID lookups, rolls back whatever was
            ' deleted so far.
            clsLog.Err("削除処理で例外が発生しました。", ex)
            dbValue.DBRollBack()
            bRET = False
        End Try

        delete_MainProc = bRET

    End Function


    Public Overrides Sub setTableName()
        Me.tableName = tblADMlinkADR.tableName
    End Sub

    ''' <summary>
    ''' Returns False without setting sWhere when either parameter is blank or has an empty entry;
    ''' on success the key condition is left in sWhere.
    ''' </summary>
    Public Overrides Function CheckWhereValue() As Boolean

        Call clsLog.Debug("START")
        
        Dim bRET As Boolean = False
        Dim sOrgaID As String = Me.Item(tblADMlinkADR.sOrgaID)
        Dim sOfficeCode As String = Me.Item(tblADMlinkADR.sOfficeCode)

        Call clsLog.Debug(tblADMlinkADR.sOrgaID & "=" & sOrgaID)
        Call clsLog.Debug(tblADMlinkADR.sOfficeCode & "=" & sOfficeCode)

        ' 添え字1のチェック
        If Trim(sOrgaID) = "" Then
            Call clsLog.Debug("Input Value Error " & tblADMlinkADR.sOrgaID)
            Exit Function
        End If

        ' 添え字2のチェック
        If Trim(sOfficeCode) = "" Then
            Call clsLog.Debug("Input Value Error " & tblADMlinkADR.sOfficeCode)
            Exit Function
        End If


        Dim aryOrgaID() As String
        Dim aryOfficeCode() As String

        ' Both parameters carry parallel comma lists for deleting several rows; "A,,B" or a
        ' trailing comma yields an empty token, which the loops below reject.
        aryOrgaID = Split(sOrgaID, ",")
        aryOfficeCode = Split(sOfficeCode, ",")

        Dim iX As Long = 0
        For iX = 0 To aryOrgaID.Length - 1
            Dim strToken As String = aryOrgaID(iX)
            If Trim(strToken) = "" Then
                Call clsLog.Debug("Input Value Error " & aryOrgaID(iX))
                Exit Function
            End If
        Next
 
        For iX = 0 To aryOfficeCode.Length - 1
            Dim strToken As String = aryOfficeCode(iX)
            If Trim(strToken) = "" Then
                Call clsLog.Debug("Input Value Error " & aryOfficeCode(iX))
                Exit Function
            End If
        Next

        Dim intPageMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.MASTER_PAGEMAX))
        Dim intSelCount As Integer

        Dim iDelCount As Integer
        Dim iOrgaID As Integer
        Dim iOfficeCode As Integer

        iOrgaID = aryOrgaID.Length
        iOfficeCode = aryOfficeCode.Length

        ' The delete count is the shorter of the two lists, e.g. 3 organisation IDs and 2 office
        ' codes give 2.
        iDelCount = iOrgaID
        If iDelCount > iOfficeCode Then
            iDelCount = iOfficeCode
        End If

        ' A temporary table object is used only to build sWhere and count the matching rows, then
        ' released by setting dbValue to Nothing.
        dbValue = New clsDataTable(tblADMlinkADR.tableName, DBConnection)
        sWhere = dbPK2whereA(dbValue)
        intSelCount = dbValue.DBSelectCount(sWhere)
        dbValue = Nothing

        ' Delete_NumCheck weighs the configured page maximum, the requested count and the matched
        ' count; a False result rejects the delete.
        If clsCommon.Delete_NumCheck(intPageMax, iDelCount, intSelCount, True) = False Then
            Exit Function
        End If

        bRET = True

        Call clsLog.Debug("E N D ")
        CheckWhereValue = bRET

    End Function


End Class
