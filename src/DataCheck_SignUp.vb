' Validates rows submitted for registration before they are stored. registerDataChecklist walks a
' copy of each row and stops at once if the row's key columns already exist in the ADM table.
' Otherwise it sends every column to checkDataCommon and then to that column's own check. The
' private checks report a problem by setting a message token in a ByRef string or by returning
' one, and the caller turns each token into an HTML block naming the column and its encoded value.
' While checking, the method also writes into the caller's rows: it adds a salt, replaces the
' password with its hash, and sets default values for the lock time and approval columns.
Partial Public Class DataCheck_SignUp : Inherits DataCheck_base

    Protected Sub New()
    End Sub
    ''' <summary>
    ''' 渡されたリスト内のデータのチェックを行います。問題がなければtrueを、問題があればfalseを返します。問題個所はErrCsvとErrMSGに設定します。
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        ' bOK starts True and is only ever cleared. ErrImportDate gathers each failing row's
        ' messages, prefixed by the row number, for the import log.
        Dim bOK As Boolean = True
        Dim cImportLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Dim ErrImportDate As String = ""
        Try
            Dim tempMSG As String = ""
            Dim tempErrMsg As String = ""
            Dim iRepeatNum As Integer = 0
            Dim dbOGM As New clsDataTable(OGM.tableName, DBConnection)
            Dim dbADMTmp As New clsDataTable(tblADMTmpRegist.tableName, DBConnection)
            Dim dbADM As New clsDataTable(ADM.tableName, DBConnection)
            Dim key As New Dictionary(Of String, String)
            ' The checks iterate over copies so that the salt key added to dbList below does not
            ' change a dictionary being enumerated, which would make its For Each throw. The
            ' checks also keep seeing the submitted plain-text password after dbList holds the
            ' hash.
            Dim cloneDBList As New List(Of Dictionary(Of String, String))
            For Each content In dbList
                cloneDBList.Add(New Dictionary(Of String, String)(content))
            Next
            For Each content In cloneDBList
                Dim where As String
                Dim OGMrow As Dictionary(Of String, String)
                ' iRepeatNum is the 1-based row number. iRepeatNum - 1 indexes the same row in
                ' dbList because the copies keep the original order.
                iRepeatNum += 1
                tempErrMsg = ""
                'OGMrow・・・データベースから取得
                key.Clear()
                ' content must contain the org id column; otherwise Item throws and the Catch
                ' block fails the whole list.
                key.Add(tblADMTmpRegist.sOrgaID, content.Item(tblADMTmpRegist.sOrgaID))
                where = dbOGM.createWhere(key, False, True, True, False)
                dbOGM.DBSelect(where, "", "", Nothing, 0, True)
                ' OGMrow is whatever getRow2dc returns for that org id. checkPassword runs the
                ' strength check only when OGMrow has entries.
                OGMrow = dbOGM.getRow2dc(Nothing)

                'ADMrow・・・DBから取得
                key.Clear()
                ' Every key column of ADM must be present in content. A missing one throws
                ' KeyNotFoundException, which the Catch below handles.
                For Each strData In dbADM.GetTableKey()
                    key.Add(strData, content(strData))
                Next
                where = dbADM.createWhere(key, False, True, True, False)
                ' A row whose key already exists stops the whole check. ErrMSG is replaced rather
                ' than appended, so messages from earlier rows are lost. GoTo L_Exit leaves the
                ' Try block and skips the final import-log write.
                If dbADM.DBSelectCount(where, True) > 0 Then
                    bOK = False
                    tempMSG = "<h5 class=""text15"">%DataCheck_Msg_Err122%</h5>"
                    ErrMSG = tempMSG
                    clsLog.Err(ErrMSG, Nothing)
                    GoTo L_Exit
                End If

                For Each ItemName In content.Keys
                    tempMSG = ""
                    ' This result is the default. Branches that assign tempMSG directly (e-mail
                    ' and manager ids) do so only while it is still empty. Helpers that take
                    ' tempMSG ByRef replace it only when they find a problem.
                    tempMSG = checkDataCommon(content.Item(ItemName), ItemName, dbADMTmp)
                    ' The Case values are Shared ReadOnly fields compared at run time, in order,
                    ' and the first one equal to ItemName wins. A column that matches no Case
                    ' keeps only the checkDataCommon result.
                    Select Case ItemName
                        Case tblADMTmpRegist.sOrgaID
                            checkOrgaID(content.Item(ItemName), dbOGM, tempMSG)
                        Case tblADMTmpRegist.sSyainNo
                            checkSyainNo(content.Item(ItemName), tempMSG)
                        Case tblADMTmpRegist.sPassword
                            ' The salt key is added to the caller's row before it is read, so the
                            ' lookup below cannot fail on a row submitted without it.
                            If Not dbList(iRepeatNum - 1).Keys.Contains(tblADMTmpRegist.salt) Then
                                dbList(iRepeatNum - 1).Add(tblADMTmpRegist.salt, "")
                            End If
                            If content.Item(ItemName).Equals("") Then
                                tempMSG = "%DataCheck_Msg_Err010%"
                            Else
                                ' checkPassword returns True on every path, so the salt and hash
                                ' are written even when it put a message into tempMSG. Such a row
                                ' still fails through tempErrMsg.
                                If checkPassword(content.Item(ItemName), OGMrow, content, tempMSG) Then
                                    If clsCommon.DBNull2String(dbList(iRepeatNum - 1).Item(tblADMTmpRegist.salt)).Equals("") Then
                                        'saltをセット
                                        Dim sSalt As String = String.Empty
                                        ' GeneratePassword(8, 0) gives 8 characters with no
                                        ' minimum number of non-alphanumerics, but it may still
                                        ' include punctuation. It is therefore drawn again until
                                        ' the salt holds no semicolon. A salt already present in
                                        ' the row is kept.
                                        Do
                                            sSalt = System.Web.Security.Membership.GeneratePassword(8, 0)
                                        Loop While sSalt.Contains(";")
                                        dbList(iRepeatNum - 1).Item(tblADMTmpRegist.salt) = sSalt
                                    End If
                                    ' The hash replaces the password in dbList only. The salt is
                                    ' read here through ADM.salt but was written through
                                    ' tblADMTmpRegist.salt, so both must name the same key.
                                    dbList(iRepeatNum - 1).Item(ItemName) = cKey.HashPassword(content.Item(ItemName).ToString, dbList(iRepeatNum - 1).Item(ADM.salt))
                                End If
                            End If
                        Case tblADMTmpRegist.sNameSei, tblADMTmpRegist.sNameMei
                            checkName(content.Item(ItemName), tempMSG)
                        Case tblADMTmpRegist.iCompetence
                            checkComptence(content.Item(ItemName), tempMSG)
                        Case tblADMTmpRegist.iRecvAplyMail
                            checkReceveMail(content.Item(ItemName), tempMSG)
                        Case tblADMTmpRegist.sBusho
                        Case tblADMTmpRegist.sEMail
                            ' This check, like the two manager id checks below it, runs only when
                            ' checkDataCommon found nothing, so the first problem found is the one
                            ' reported.
                            If tempMSG.Equals("") Then tempMSG = check_Email(content.Item(ItemName))
                        Case tblADMTmpRegist.sKanriID
                            If tempMSG.Equals("") Then tempMSG = check_KanriID(content.Item(ItemName))
                        Case tblADMTmpRegist.sHiKanriID
                            If tempMSG.Equals("") Then tempMSG = check_KanriID(content.Item(ItemName))
                        Case tblADMTmpRegist.accountLock_Time
                            If content.Item(ItemName).Equals("") Then
                                ' An empty lock time is filled with a fixed past date in the
                                ' caller's row. A submitted value is left unchanged.
                                dbList(iRepeatNum - 1).Item(ItemName) = "1990/01/01 0:00:00"
                            End If
                        Case tblADMTmpRegist.lApproval
                            dbList(iRepeatNum - 1).Item(ItemName) = "0"

                    End Select
                    If Not tempMSG.Equals("") Then
                        Dim sValue As String = content.Item(ItemName)
                        ' The password is masked so its value never appears in the message or the
                        ' log.
                        If ItemName.Equals(tblADMTmpRegist.sPassword) Then
                            sValue = "********"
                        End If
                        tempErrMsg = tempErrMsg & vbCrLf + "</br>"

                        tempErrMsg &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(tempMSG) + "<br/>" + vbCrLf
                        tempErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & ItemName + "<br/>" + vbCrLf
                        tempErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("tblADMTmpRegist", ItemName) + "<br/>" + vbCrLf
                        ' The value is HTML-encoded before the comma conversion, so the markup
                        ' added by convertCommaToHtmlString is not itself encoded.
                        tempErrMsg &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(sValue)) + "<br/>" + vbCrLf
                    End If
                Next

                ' A row with messages adds them to ErrMSG and, with its row number, to
                ' ErrImportDate. A clean row writes a success entry to the import log.
                If tempErrMsg.Length > 0 Then
                    ErrMSG &= tempErrMsg
                    ErrImportDate &= iRepeatNum.ToString & "%DataCheck_str_RowNum%" & tempErrMsg
                    bOK = False
                Else
                    cImportLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                End If

            Next
            ' Count here is the number of characters. Any text in ErrMSG, including text the
            ' caller passed in, makes the result False and logs ErrImportDate.
            If ErrMSG.Count > 0 Then
                bOK = False
                clsLog.Err("ErrMSG = " & ErrImportDate, Nothing)
                cImportLog.importLog(ErrImportDate, 2, False)
            End If
        Catch ex As Exception
            ' Any exception, such as a missing column or a non-numeric length setting, overwrites
            ' ErrMSG with its message, is written to both logs, and fails the whole list.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            ErrImportDate = ex.Message
            cImportLog.importLog(ErrImportDate, 2, False)
            bOK = False
        End Try
L_Exit:
        Return bOK
    End Function

    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Return ""
    End Function

    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        Return True
    End Function

#Region "データチェック"

    ''' <summary>
    ''' Always returns True. A missing org id is reported only by setting tempMSG to Err120 when no
    ''' OGM row has that sOrgaID.
    ''' </summary>
    Private Function checkOrgaID(ByVal sSubmitOrgaID As String, ByVal dbOGM As clsDataTable, ByRef tempMSG As String) As Boolean
        Dim bOK As Boolean = True
        Dim key As New Dictionary(Of String, String)
        key.Add(OGM.sOrgaID, sSubmitOrgaID)
        Dim where As String = dbOGM.createWhere(key, False, True, True, False)

        If dbOGM.DBSelectCount(where, True) = 0 Then
            tempMSG = "%DataCheck_Msg_Err120%"
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Length is checked first and the characters after it, so a later character error overwrites
    ''' the length message. For example, with SYAINNO_LENGTH 8, "1234 56789" (10 characters) first
    ''' gets "8%DataCheck_Msg_Err107%", then the space check replaces it with Err015. An empty value
    ''' sets no message here.
    ''' </summary>
    Private Function checkSyainNo(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Dim bOK As Boolean = True
        If Not clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH).Equals("") Then
            If checkStr.Length > CDbl(clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)) Then
                errmsg = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH) & "%DataCheck_Msg_Err107%"
            End If
        End If
        If checkStr.Equals("") Then
        ElseIf clsCommon.isInStr_Space(checkStr) Then
            errmsg = "%DataCheck_Msg_Err015%"
        ElseIf clsCommon.isInStr_Comma(checkStr) Then
            errmsg = "%DataCheck_Msg_Err104%"
        ElseIf Not clsCommon.isString_Hankaku(checkStr) Then
            errmsg = "%DataCheck_Msg_Err016%"
        Else
            ' Finally, characters that are not allowed in file names are rejected.
            If checkStr.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) > -1 Then
                errmsg = "%DataCheck_Msg_Err105%"

            End If
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Handles empty values, spaces and values that fail the half-width check. Only a value that
    ''' passes all of these reaches clsCommon.isPasswordStrength, and only when the org row was
    ''' found. An empty value sets no message here, but the caller rejects it before calling.
    ''' </summary>
    Private Function checkPassword(ByVal checkStr As String, ByVal OGMrow As Dictionary(Of String, String),
                                   ByVal ADMrow As Dictionary(Of String, String), ByRef errmsg As String) As Boolean
        clsLog.Debug("checkStr", Nothing)
        Dim bOK As Boolean = True
        If checkStr.Equals("") Then
        ElseIf clsCommon.isInStr_Space(checkStr) Then
            errmsg = "%DataCheck_Msg_Err015%"
        ElseIf Not clsCommon.isString_Hankaku(checkStr) Then
            errmsg = "%DataCheck_Msg_Err016%"
        Else
            If OGMrow.Count <> 0 Then
                Call clsCommon.isPasswordStrength(checkStr, OGMrow, ADMrow, errmsg, False, Nothing)
            End If
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' An empty name gets Err006. Otherwise, when NAMEMAXLEN is set, a longer value gets the limit
    ''' followed by Err107; for example, a limit of 20 and a 25-character name give
    ''' "20%DataCheck_Msg_Err107%".
    ''' </summary>
    Private Function checkName(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Dim bOK As Boolean = True
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        ElseIf Not clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN).Equals("") Then
            If checkStr.Length > CDbl(clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN)) Then
                errmsg = clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN) & "%DataCheck_Msg_Err107%"
            End If
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Only emptiness and IsNumeric are checked. The caller uses only the message, not the returned
    ''' flag.
    ''' </summary>
    Private Function checkComptence(ByVal checkInt As String, ByRef errmsg As String) As Boolean
        Dim bOK As Boolean = True
        Dim bFound As Boolean = False
        If checkInt.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
            bOK = False
        Else
            If Not IsNumeric(checkInt) Then
                errmsg = "%DataCheck_Msg_Err018%4"
                bOK = False
            End If
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Only the exact strings 0 and 1 are accepted. " 1" or "01" gets Err020, and an empty value
    ''' gets Err006.
    ''' </summary>
    Private Function checkReceveMail(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        Dim bOK As Boolean = True
        If checkStr.Equals("") Then
            errmsg = "%DataCheck_Msg_Err006%"
        Else
            Select Case checkStr
                Case "0"
                Case "1"
                Case Else
                    errmsg = "%DataCheck_Msg_Err020%"
                    bOK = False
            End Select
        End If

        Return bOK
    End Function
    ''' <summary>
    ''' Returns the message instead of setting a ByRef string, so the caller assigns it only while
    ''' tempMSG is still empty. An empty value gives Err006, and characters that fail
    ''' isString_NarrowOnly give Err016.
    ''' </summary>
    Private Function check_KanriID(ByVal checkStr As String) As String
        Dim msg As String = ""

        If checkStr.Equals("") Then
            msg = "%DataCheck_Msg_Err006%"
        Else
            If Not clsCommon.isString_NarrowOnly(checkStr) Then
                msg = "%DataCheck_Msg_Err016%"
            Else

            End If
        End If
        Return msg
    End Function
    Private Function check_Email(ByVal checkStr As String) As String
        Dim msg As String = ""
        If checkStr.Equals("") Then
            msg = "%DataCheck_Msg_Err006%"
        Else
            If Not System.Text.RegularExpressions.Regex.IsMatch(checkStr, ".+@.+\..+") Then
                msg = "%DataCheck_Msg_Err121%"
            Else
            End If
        End If
        Return msg
    End Function
    ''' <summary>
    ''' Returns Err006 for an empty value and an empty string otherwise.
    ''' </summary>
    Private Function check_Busho(ByVal checkStr As String) As String
        Dim msg As String = ""
        If checkStr.Equals("") Then
            msg = "%DataCheck_Msg_Err006%"
        Else
        End If
        Return msg
    End Function

#End Region

End Class
