''' <summary>
''' Builds the SQL WHERE and ORDER BY text for the order-history search page from the browser form
''' values, and checks rows before they are deleted or imported. createPageWhere reads each
''' browserData key and sends it to one of two dictionaries or to one of several fragment strings.
''' It then joins the parts with AND in a fixed order and appends limits taken from the login and
''' the settings. set_msdWhere collects the free-text search values for each column, encrypting some
''' of them, and create_msdWhere turns them into grouped LIKE conditions. deleteDataCheck and
''' registerDataChecklist add row-numbered errors to the ByRef ErrMSG; the first removes failing
''' rows from the caller's list, and the second replaces the list with a rebuilt one when every row
''' passes.
''' </summary>
Public Class DataCheck_RRK : Inherits DataCheck_base

    Private Const OMT_HEAD As String = "sOmt_"
    Private Const URA_HEAD As String = "Ura_"

    ''' <summary>
    ''' Does no setup of its own; createPageWhere and createPageOrderBy return empty text until
    ''' dc_loginADM has been filled.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' WebブラウザからにもちいられれWHERE文を作成する
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        ' Stays empty on the early return, so an uninitialised caller gets no filter text rather
        ' than an exception.
        Dim sResult As String = ""
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Return sResult
        End If
        ' dicWhere and dicNOWhere both go through dbList.createWhere, but with a different second
        ' flag (True for dicWhere, False for dicNOWhere), so organisation matches are formatted
        ' apart from ordinary column matches.
        Dim dicWhere As New Dictionary(Of String, String)
        Dim dicNOWhere As New Dictionary(Of String, String)
        ' Each of these strings holds one kind of condition while browserData is read, and each is
        ' joined onto the result only after the loop, so the order of keys in browserData does not
        ' change where a fragment appears.
        Dim ExceptOrgaID As String = ""
        Dim Satei As String = ""
        Dim SelOrderDaySpan As String = ""
        Dim SelHasoLimitSpan As String = ""
        ' Maps a column name to every search value entered for it through the selMSD/txtMSD pairs;
        ' create_msdWhere later turns it into LIKE groups.
        Dim dcMsd As New Dictionary(Of String, List(Of String))
        Dim strMSDWhere As String = ""
        Dim strHaisoType As String = ""
        Dim strTempFile As String = ""
        Dim strSentakuParts As String = ""
        Dim strBikoHacchu As String = ""

        ' When there is no form data, every accumulator stays empty and only the login- and
        ' setting-based conditions after the loop can add text.
        If Not IsNothing(browserData) Then
            ' One key object is initialised per call and passed to every set_msdWhere call, so
            ' that encrypted personal columns can be searched.
            Dim cKey As New clsCipher_Decording
            cKey.ini()
            ' Keys with a case of their own are turned into special clauses or ignored; any key
            ' not listed reaches Case Else and becomes a plain match through dicWhere.
            For Each columnSelectData As String In browserData.Keys
                Select Case columnSelectData
                    Case "sOrgaID"
                        ' The form's organisation is used only for a login whose organisation ID
                        ' is "0"; any other login has its own sOrgaID forced further down,
                        ' whatever the form sent.
                        If dc_loginOGM("sOrgaID").Equals("0") Then '管理組織の場合は組織IDをVBAPPから取得して、上書きする
                            '組織で除外にチェックが入っている場合は除外選択
                            If Not Me.item(columnSelectData) = "" And Not Me.item(columnSelectData) = "0" Then
                                If Me.item("chkExceptOrgaID").Equals("1") Then
                                    ' With the exclude box ticked, a not-equal clause is built
                                    ' directly and single quotes are doubled, e.g. A'1 gives
                                    ' sOrgaID <> 'A''1'.
                                    ExceptOrgaID = columnSelectData & " <> '" & Me.item(columnSelectData).Replace("'", "''") & "'"
                                Else
                                    dicNOWhere.Add(columnSelectData, Me(columnSelectData))
                                End If
                            End If
                        End If
                    Case "lPAPR_MODE"
                        ' Form codes are shifted by one: 0 adds nothing, 1 filters on column value
                        ' 0, 2 on value 1, and any other code adds nothing.
                        If Me(columnSelectData).Equals("0") Then

                        ElseIf Me(columnSelectData).Equals("1") Then
                            dicWhere.Add(columnSelectData, "0")
                        ElseIf Me(columnSelectData).Equals("2") Then
                            dicWhere.Add(columnSelectData, "1")
                        End If
                    Case "lKigawari"
                        ' -1 means all; 0 and 1 are passed through as the column value, and other
                        ' values add nothing.
                        If Me(columnSelectData).Equals("-1") Then
                            '全て
                        ElseIf Me(columnSelectData).Equals("0") Then
                            dicWhere.Add(columnSelectData, "0")
                        ElseIf Me(columnSelectData).Equals("1") Then
                            dicWhere.Add(columnSelectData, "1")
                        End If
                    Case "iDeliveryRecord"
                        ' Unless the AddDeliveryRecord setting is "1", this key is dropped
                        ' entirely rather than falling through to Case Else; 1 and 2 map to stored
                        ' values 0 and 1.
                        If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") Then
                            If Me(columnSelectData).Equals("0") Then
                                '全て時は作成しない
                            ElseIf Me(columnSelectData).Equals("1") Then
                                dicWhere.Add(columnSelectData, "0")
                            ElseIf Me(columnSelectData).Equals("2") Then
                                dicWhere.Add(columnSelectData, "1")
                            End If
                        End If
                    Case "lHiyoFutan"
                        ' Only applied when the MYPlusHiyoFutan setting is "ON"; 0 means all,
                        ' while 1 and 2 are stored as-is.
                        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
                            If Me(columnSelectData).Equals("0") Then
                                '全て時は作成しない
                            ElseIf Me(columnSelectData).Equals("1") Then
                                dicWhere.Add(columnSelectData, "1")
                            ElseIf Me(columnSelectData).Equals("2") Then
                                dicWhere.Add(columnSelectData, "2")
                            End If
                        End If
                    Case "rdoSort"
                    Case "rdoSortOrder"
                    Case "selOrderDateYearS"
                        ' Count on a String counts its characters, so the clause is built only for
                        ' a non-empty year. Val turns each part into a number, e.g. 2020, 03, 5
                        ' gives dMoskmDate <= 2020-3-5, with no quotes.
                        If Me(columnSelectData).Count > 0 Then
                            If SelOrderDaySpan.Length > 0 Then SelOrderDaySpan &= " AND "
                            SelOrderDaySpan = SelOrderDaySpan & "dMoskmDate <= " & Val(Me("selOrderDateYearS")) & "-" & Val(Me("selOrderDateMonthS")) & "-" & Val(Me("selOrderDateDayS"))
                        End If
                    ' The month and day keys are read inside the year cases; the empty case stops
                    ' them reaching dicWhere.
                    Case "selOrderDateMonthS", "selOrderDateDayS"
                    Case "selOrderDateYearE"
                        If Me(columnSelectData).Count > 0 Then
                            If SelOrderDaySpan.Length > 0 Then SelOrderDaySpan &= " AND "
                            SelOrderDaySpan = SelOrderDaySpan & "dMoskmDate >= " & Val(Me("selOrderDateYearE")) & "-" & Val(Me("selOrderDateMonthE")) & "-" & Val(Me("selOrderDateDayE"))
                        End If
                    Case "selOrderDateMonthE", "selOrderDateDayE"
                    Case "selOrderDateS"
                        ' A value that is neither empty nor a date is rejected unless it is
                        ' numeric; the thrown text is a message key, not the message itself.
                        If Not IsDate(browserData(columnSelectData)) And Not browserData(columnSelectData).Equals("") Then '空とブランクの場合はエラー判定を通さない。調査方法はLPATTERNIDと同じ。
                            If Not IsNumeric(browserData(columnSelectData)) Then
                                clsLog.Debug("sValue : " & browserData(columnSelectData))
                                Throw New Exception("%RRK_List_Msg_alert002%")
                            End If
                        End If
                        If Not Trim(Me("selOrderDateS")) = "" Then
                            ' Slashes become hyphens and quotes are doubled, e.g. 2020/03/05
                            ' becomes '2020-03-05 00:00:00.000' when no time is used.
                            Dim sValue = Me("selOrderDateS").Replace("/", "-").Replace("'", "''")
                            If SelOrderDaySpan.Length > 0 Then SelOrderDaySpan &= " AND "
                            ' When the RirekiOrderDateAddTime setting is non-empty, the hour and
                            ' minute fields make up the start time, each defaulting to "00"; e.g.
                            ' hour 9 and minute 30 give '2020-03-05 9:30:00.000'.
                            If Not clsSettingXML._dcXMLValue(ConfigKeys.RirekiOrderDateAddTime) = "" Then
                                Dim selHourS As String = Me("selHourS")
                                Dim selMinuteS As String = Me("selMinuteS")
                                If selHourS = "" Then selHourS = "00"
                                If selMinuteS = "" Then selMinuteS = "00"
                                SelOrderDaySpan = SelOrderDaySpan & "dMoskmDate >= '" & sValue & " " & selHourS.Replace("'", "''") & ":" & selMinuteS.Replace("'", "''") & ":00.000'"
                            Else
                                SelOrderDaySpan = SelOrderDaySpan & "dMoskmDate >= '" & sValue & " 00:00:00.000'"
                            End If

                        End If
                    Case "selOrderDateE"
                        ' Same validation as the start date; an empty string skips it.
                        If Not IsDate(browserData(columnSelectData)) And Not browserData(columnSelectData).Equals("") Then '空とブランクの場合はエラー判定を通さない。調査方法はLPATTERNIDと同じ。
                            If Not IsNumeric(browserData(columnSelectData)) Then
                                clsLog.Debug("sValue : " & browserData(columnSelectData))
                                Throw New Exception("%RRK_List_Msg_alert002%")
                            End If
                        End If
                        If Not Trim(Me("selOrderDateE")) = "" Then
                            Dim sValue = Me("selOrderDateE").Replace("/", "-").Replace("'", "''")
                            If SelOrderDaySpan.Length > 0 Then SelOrderDaySpan &= " AND "
                            ' The end bound uses :59.999 so that the whole chosen minute is
                            ' included; without the time setting, 23:59:59.999 covers the whole
                            ' day.
                            If Not clsSettingXML._dcXMLValue(ConfigKeys.RirekiOrderDateAddTime) = "" Then
                                Dim selHourE As String = Me("selHourE")
                                Dim selMinuteE As String = Me("selMinuteE")
                                If selHourE = "" Then selHourE = "00"
                                If selMinuteE = "" Then selMinuteE = "00"
                                SelOrderDaySpan = SelOrderDaySpan & "dMoskmDate <= '" & sValue & " " & selHourE.Replace("'", "''") & ":" & selMinuteE.Replace("'", "''") & ":59.999'"
                            Else
                                SelOrderDaySpan = SelOrderDaySpan & "dMoskmDate <= '" & sValue & " 23:59:59.999'"
                            End If
                        End If
                    Case "selLastPrintDateS"
                        If Not IsDate(browserData(columnSelectData)) And Not browserData(columnSelectData).Equals("") Then '空とブランクの場合はエラー判定を通さない。調査方法はLPATTERNIDと同じ。
                            If Not IsNumeric(browserData(columnSelectData)) Then
                                clsLog.Debug("sValue : " & browserData(columnSelectData))
                                Throw New Exception("%RRK_List_Msg_alert002%")
                            End If
                        End If
                        ' Last-print bounds share SelOrderDaySpan with the order-date bounds, so
                        ' all of them are ANDed together in one fragment.
                        If Not Trim(Me("selLastPrintDateS")) = "" Then
                            Dim sValue As String = Me("selLastPrintDateS").Replace("/", "-").Replace("'", "''")
                            If SelOrderDaySpan.Length > 0 Then SelOrderDaySpan &= " AND "
                            SelOrderDaySpan = SelOrderDaySpan & "dLastPrintDate >= '" & sValue & " 00:00:00.000'"

                        End If
                    Case "selLastPrintDateE"
                        If Not IsDate(browserData(columnSelectData)) And Not browserData(columnSelectData).Equals("") Then '空とブランクの場合はエラー判定を通さない。調査方法はLPATTERNIDと同じ。
                            If Not IsNumeric(browserData(columnSelectData)) Then
                                clsLog.Debug("sValue : " & browserData(columnSelectData))
                                Throw New Exception("%RRK_List_Msg_alert002%")
                            End If
                        End If
                        ' The end bound includes the whole day through 23:59:59.999.
                        If Not Trim(Me("selLastPrintDateE")) = "" Then
                            Dim sValue = Me("selLastPrintDateE").Replace("/", "-").Replace("'", "''")
                            If SelOrderDaySpan.Length > 0 Then SelOrderDaySpan &= " AND "
                            SelOrderDaySpan = SelOrderDaySpan & "dLastPrintDate <= '" & sValue & " 23:59:59.999'"
                        End If

                    ' Each txtMSD key is read by its matching selMSD case, where the selected
                    ' value is the column name and the text is the value to search for; the empty
                    ' txt cases keep them out of dicWhere.
                    Case "txtMSD1"
                    Case "selMSD1"
                        Call set_msdWhere(dcMsd, Me(columnSelectData), Me("txtMSD1"), cKey)
                    Case "txtMSD2"
                    Case "selMSD2"
                        Call set_msdWhere(dcMsd, Me(columnSelectData), Me("txtMSD2"), cKey)
                    Case "txtMSD3"
                    Case "selMSD3"
                        Call set_msdWhere(dcMsd, Me(columnSelectData), Me("txtMSD3"), cKey)
                    Case "txtMSD4"
                    Case "selMSD4"
                        Call set_msdWhere(dcMsd, Me(columnSelectData), Me("txtMSD4"), cKey)
                    Case "txtMSD5"
                    Case "selMSD5"
                        Call set_msdWhere(dcMsd, Me(columnSelectData), Me("txtMSD5"), cKey)
                    Case "lState"
                        ' -1 means no state filter. Any other value is read as a bit mask and
                        ' converted to a number for the Long, so a non-numeric value here raises a
                        ' conversion error.
                        Select Case Me(columnSelectData)
                            Case -1
                                Satei = ""
                            Case Else
                                Dim iState As Long = Me(columnSelectData)
                                Dim bFirst As Boolean = False

                                ' Bits 1, 2, 4, 8, 16 and 32 select state values 0, 1, 3, 4, 5 and
                                ' 6 (2 is never produced). E.g. mask 5 = 1+4 gives lState IN(0,3).
                                Satei = "lState IN("
                                ' bFirst records that a value has already been written, so that a
                                ' comma is put only between values.
                                If (iState And 1) <> 0 Then
                                    Satei &= "0"
                                    bFirst = True
                                End If
                                If (iState And 2) <> 0 Then
                                    If bFirst Then Satei &= ","
                                    Satei &= "1"
                                    bFirst = True
                                End If
                                If (iState And 4) <> 0 Then
                                    If bFirst Then Satei &= ","
                                    Satei &= "3"
                                    bFirst = True
                                End If
                                If (iState And 8) <> 0 Then
                                    If bFirst Then Satei &= ","
                                    Satei &= "4"
                                    bFirst = True
                                End If
                                If (iState And 16) <> 0 Then
                                    If bFirst Then Satei &= ","
                                    Satei &= "5"
                                    bFirst = True
                                End If
                                If (iState And 32) <> 0 Then
                                    If bFirst Then Satei &= ","
                                    Satei &= "6"
                                    bFirst = True
                                End If

                                ' A mask with none of the six bits, e.g. 0 or 64, leaves no value,
                                ' so the half-built clause is dropped instead of closed.
                                If bFirst Then Satei &= ")" Else Satei = ""
                        End Select
                        ' In this mode the bit-mask result is discarded. Value "1" selects rows
                        ' whose two reception-name parts are both empty or both NULL, "2" selects
                        ' rows where their combined length is above zero, and any other value
                        ' gives no state condition.
                        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_StatausUketsukeModeOnly).Equals("1") Then
                            Satei = ""
                            Dim strStateでのSQL As String = ""
                            Select Case Me(columnSelectData)
                                Case "1"
                                    strStateでのSQL = " ( (DATALENGTH(sUketsukeNameSei)=0 and DATALENGTH(sUketsukeNameMei)=0) or (sUketsukeNameSei is NULL and sUketsukeNameMei is NULL) )"
                                Case "2"
                                    strStateでのSQL = " ((DATALENGTH(sUketsukeNameSei)+DATALENGTH(sUketsukeNameMei))>0)"
                            End Select
                            If strStateでのSQL.Length > 0 Then Satei = strStateでのSQL
                        End If
                    Case "selHasoLimitDateS"
                        ' Dispatch-limit bounds go into their own fragment, from 00:00:00.000 on
                        ' the start day to 23:59:59.999 on the end day.
                        If Not Trim(Me("selHasoLimitDateS")) = "" Then
                            Dim selHasoLimitDateS = Me("selHasoLimitDateS").Replace("/", "-").Replace("'", "''")
                            If SelHasoLimitSpan.Length > 0 Then SelHasoLimitSpan &= " AND "
                            SelHasoLimitSpan &= "dHasoLimitDate" & " >= '" & selHasoLimitDateS & " 00:00:00.000'"
                        End If
                    Case "selHasoLimitDateE"
                        If Not Trim(Me("selHasoLimitDateE")) = "" Then
                            Dim selHasoLimitDateE = Me("selHasoLimitDateE").Replace("/", "-").Replace("'", "''")
                            If SelHasoLimitSpan.Length > 0 Then SelHasoLimitSpan &= " AND "
                            SelHasoLimitSpan &= "dHasoLimitDate" & " <= '" & selHasoLimitDateE & " 23:59:59.999'"
                        End If
                    Case "chkHaisoType"
                        Dim strHaisoTypeIN As String = ""
                        ' A three-bit mask: 1, 2 and 4 select types 0, 1 and 2, e.g. 6 gives
                        ' (1,2). 0 and any value above 7 give no condition.
                        Select Case Val(Me("chkHaisoType"))
                            Case 0
                                '全て
                            Case 1
                                strHaisoTypeIN = "(0)"
                            Case 2
                                strHaisoTypeIN = "(1)"
                            Case 4
                                strHaisoTypeIN = "(2)"
                            Case 3
                                strHaisoTypeIN = "(0,1)"
                            Case 5
                                strHaisoTypeIN = "(0,2)"
                            Case 6
                                strHaisoTypeIN = "(1,2)"
                            Case 7
                                strHaisoTypeIN = "(0,1,2)"
                        End Select
                        If strHaisoTypeIN.Length > 0 Then _
                            strHaisoType = " lHaisoType in" & strHaisoTypeIN
                    Case "rdoTempFile"
                        Dim strTemp As String = ""
                        ' 1 keeps rows flagged 1 and 2 keeps rows flagged 0; any other value adds
                        ' nothing.
                        Select Case Val(Me("rdoTempFile"))
                            Case 0
                                '全て
                            Case 1
                                strTemp = " lTempFileFlg=1"
                            Case 2
                                strTemp = " lTempFileFlg=0"
                        End Select
                        If strTemp.Length > 0 Then _
                            strTempFile = strTemp
                    Case "rdoSentakuParts"
                        Dim strTemp As String = ""
                        ' 1 keeps rows where any of the eight front or back selection parts is
                        ' non-empty; 2 keeps rows where any of them is empty.
                        Select Case Val(Me("rdoSentakuParts"))
                            Case 0
                            Case 1
                                strTemp = " (sPartsSentaku1<>'' or sPartsSentaku2<>'' or sPartsSentaku3<>'' or sPartsSentaku4<>''"
                                strTemp &= " or ura_sPartsSentaku1<>'' or ura_sPartsSentaku2<>'' or ura_sPartsSentaku3<>'' or ura_sPartsSentaku4<>'')"
                            Case 2
                                strTemp = " (sPartsSentaku1='' or sPartsSentaku2='' or sPartsSentaku3='' or sPartsSentaku4=''"
                                strTemp &= " or ura_sPartsSentaku1='' or ura_sPartsSentaku2='' or ura_sPartsSentaku3='' or ura_sPartsSentaku4='')"
                        End Select
                        If strTemp.Length > 0 Then _
                           strSentakuParts = strTemp
                    Case "rdoBikoHacchu"
                        Dim strTemp As String = ""
                        ' 1 keeps rows with a non-empty sBikoHacchu and 2 keeps rows with an empty
                        ' one.
                        Select Case Val(Me("rdoBikoHacchu"))
                            Case 0
                            Case 1
                                strTemp = " sBikoHacchu<>''"
                            Case 2
                                strTemp = " sBikoHacchu=''"
                        End Select
                        If strTemp.Length > 0 Then _
                           strBikoHacchu = strTemp
                    Case Else
                        ' Any unlisted form key is treated as a column name and filtered on its
                        ' raw value.
                        dicWhere.Add(columnSelectData, Me(columnSelectData))
                End Select
            Next columnSelectData
        End If


        ' The plain matches form the start of the result. Every later fragment is added with " AND
        ' " only when text already exists, so the result never starts with AND.
        sResult = dbList.createWhere(dicWhere, True, True, True)
        If SelOrderDaySpan.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= SelOrderDaySpan
        End If

        ' The MSD table object is built with an empty name on the same connection and is used only
        ' to format each search value through GetColumnSQL.
        Dim tableMSD As New clsMSDTable("", dbList.dbconnect)
        Dim pattern4Where As String = create_msdWhere(dcMsd, tableMSD)
        If pattern4Where.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= pattern4Where
        End If

        If Satei.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= Satei
        End If

        ' Organisation matches from the form are joined after the MSD and state conditions.
        Dim nowhere As String = dbList.createWhere(dicNOWhere, False, True, True)
        If nowhere.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= nowhere
        End If

        If Not ExceptOrgaID = "" Then
            If Not sResult = "" Then
                sResult &= " AND "
            End If
            sResult &= ExceptOrgaID
        End If

        ' The dispatch-limit, dispatch-type, attachment, selection-part and order-note fragments
        ' follow in this fixed order, each guarded the same way.
        If SelHasoLimitSpan.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= SelHasoLimitSpan
        End If

        If strHaisoType.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= strHaisoType
        End If
        If strTempFile.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= strTempFile
        End If
        If strSentakuParts.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= strSentakuParts
        End If
        If strBikoHacchu.Length > 0 Then
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= strBikoHacchu
        End If


        '組織IDがログインORGAIDの場合は以下の条件も追加する
        '本来であればVBAPP側でその旨の処理を行う方がいいが、VBAPP側の制約で行かない(ユーザが任意に選択できてしまう)
        If dc_loginOGM("sOrgaID").Equals("0") = False Then
            ' dicWhere has already been used for the result, so it is cleared and reused to force
            ' the login's own organisation.
            dicWhere.Clear()
            dicWhere.Add("sOrgaID", dc_loginOGM("sOrgaID"))
            If sResult.Length > 0 Then
                sResult &= " AND "
            End If
            sResult &= dbList.createWhere(dicWhere, False)
            ' Competence "0" restricts results to rows registered under the login's own employee
            ' number. Competences "1" and "4" also allow rows whose sOwn_HikanriID matches the
            ' login's management IDs. Any other competence adds no row-owner limit.
            If dc_loginADM("iCompetence").Equals("0") Then
                '★組織担当であっても他人の登録物は作成不可
                sResult &= " AND sSyainNo = '" & dc_loginADM("sSyainNo") & "' "
            ElseIf dc_loginADM("iCompetence").Equals("1") Or dc_loginADM("iCompetence").Equals("4") Then
                '部課管理担当者、組織代行の検索条件　自分が登録・作成した物 OR　指定した管理IDに属する部課を持つ物
                sResult &= " AND (sSyainNo = '" & dc_loginADM("sSyainNo") & "' or (" & makeMultiKanriIDWhere("sOwn_HikanriID", dc_loginADM("sKanriID"))
                ' The two closing parentheses end the management-ID group and the OR group opened
                ' before sSyainNo, so the whole owner test is ANDed as one unit.
                sResult &= " AND (iOwn_Competence <= 1 or iOwn_Competence=4)))"
            End If
            '配布可否が0の物を外す-----------------------------------------------------------------------------------------------
            If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") Then
                ' With delivery records enabled, these logins only see rows whose iDeliveryRecord
                ' is 0.
                sResult &= " AND iDeliveryRecord=0"
            End If
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.ApprovalOnlyOwnShinsei).Equals("ON") Then
            ' dc_loginADM is indexed with the OGM.sOrgaID key here. The limit applies only to
            ' logins outside organisation "0" whose organisation has iApprovalOnlyOwnShinsei set
            ' to "1".
            If dc_loginADM(OGM.sOrgaID).Equals("0") = False And dc_loginOGM(OGM.iApprovalOnlyOwnShinsei).Equals("1") Then
                'クライアント管理者以外、組織管理者以外で管理画面承認のみ自分申請OK)がONの場合
                'それが1(チェックON)
                If dc_loginADM(ADM.iCompetence) = "0" Or dc_loginADM(ADM.iCompetence) = "1" Or dc_loginADM(ADM.iCompetence) = "4" Then
                    'クライアント管理者、部課管理者、組織代行、のみに制限
                    '本人IDのみ追加する条件を追加
                    sResult &= " AND sApp_SyainNo='" & dc_loginADM(ADM.sSyainNo) & "'"
                End If
            End If
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
            ' ContainsKey keeps a missing exportAcceptance key from adding anything. The
            ' delivered-and-accepted limit applies only to a login in organisation "0".
            If browserData.ContainsKey("exportAcceptance") AndAlso browserData.Item("exportAcceptance").Equals("1") Then
                'クライアントの場合は全組織の中で対象とする
                If dc_loginADM(OGM.sOrgaID).Equals("0") Then

                    '検収済みの物≒答え公開前をチェック条件に加える
                    sResult &= " AND iDelivered=1 AND iAcceptance=1"
                End If
            End If
        End If


        ' The finished WHERE text is logged at debug level before it is returned.
        clsLog.Debug("createPageWhere = " & sResult)
        Return sResult
    End Function

    ''' <summary>
    ''' WebブラウザからにもちいられるORDERBY文を作成する
    ''' </summary>
    ''' <param name="dblist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function createPageOrderBy(ByVal dblist As clsDataTable) As String
        ' Returns empty text on the same uninitialised-login guard as createPageWhere.
        Dim sResult As String = ""
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Return sResult
        End If
        Dim sOrder As String = ""
        Dim strColumn As String = ""

        If Not IsNothing(browserData) Then
            ' The column and the direction can come from either key in any order, because both are
            ' only stored during the loop and combined after it.
            For Each columnSelectData As String In browserData.Keys
                Select Case columnSelectData
                    Case "rdoSort"
                        'クライアントかつ旧モードの判別が必要となる
                        Select Case Me(columnSelectData)
                            Case "0"
                                ' Codes 0 to 3 choose a single column; code 6 chooses the
                                ' delivery-address column list; any other code leaves strColumn
                                ' empty.
                                strColumn = "sOrderNo"
                            Case "1"
                                strColumn = "sSyainNo"
                            Case "3"
                                strColumn = "sOrgaID"
                            Case "2"
                                strColumn = "sBusho"
                            Case "6"
                                ' The direction is appended only after the last name, so with
                                ' rdoSortOrder "1" this gives ...,sHaisoContact,sOrderNo DESC, and
                                ' the earlier columns keep the database's default order.
                                strColumn = "sMoskmKaisyaNm,sHaisoCode,sHaisoName,sHaisoSendName,sHaisoYubin,sHaisoAdd1,sHaisoAdd2,sHaisoAdd3,sHaisoContact,sOrderNo"
                            Case Else
                        End Select
                    Case "rdoSortOrder"
                        ' Only "0" and "1" set a direction; any other value leaves it empty, and
                        ' the database default is used.
                        If Me(columnSelectData).Equals("0") Then
                            sOrder = " ASC"
                        ElseIf Me(columnSelectData).Equals("1") Then
                            sOrder = " DESC"
                        End If
                End Select
            Next columnSelectData
            ' Without a recognised sort column no ORDER BY text is returned, even if a direction
            ' was sent.
            If Not strColumn.Length = 0 Then
                sResult = strColumn & sOrder
            End If
        End If

        Return sResult
    End Function
    ''' <summary>
    ''' データチェック 削除 チェック 
    ''' </summary>
    ''' <param name="dbList">取得されたレコードリスト</param>
    ''' <returns>チェック結果</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' Ver02-00-0000 2016/1/17　臨時　レイアウト確定用書式のID:Descriptionの同時対応を行った場合のエラーチェックを追加
    ''' </history>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        ' Holds the errors for one column; it is reset for each column and merged into wErrMsg.
        Dim sErrMsg As String = ""
        Dim bResult As Boolean = False
        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            ' An empty list fails at once with a message key, before any database object is
            ' created.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                Return False
            End If
            Dim wErrMsg As String = ""

            ' A 1-based count used in messages; the 0-based index saved for removal is one less.
            Dim iLineCount As Integer = 0 '行番号（宛先番号はコレではない）priletia:44140 系
            ' The RRK_EX table object is used here only to get the key-column names.
            Dim columnTable As New clsDataTable("RRK_EX", DBConnection)

            ' Rows are checked on copies, and failing copies are copied again for the error CSV,
            ' so the caller's dictionaries are never edited; only the list itself loses rows.
            Dim dbCopyList As New List(Of Dictionary(Of String, String))
            For Each org As Dictionary(Of String, String) In dbList
                dbCopyList.Add(New Dictionary(Of String, String)(org))
            Next

            Dim ErrIDList As New List(Of Dictionary(Of String, String))
            Dim ErrLineIDList As New List(Of Integer)

            For Each row As Dictionary(Of String, String) In dbCopyList
                iLineCount += 1
                wErrMsg = ""
                ' StrConv with Narrow turns full-width characters into half-width ones, so any
                ' difference means a key column holds full-width text, e.g. "ＡＢ1" becomes "AB1"
                ' and is reported.
                For Each Key_column As String In columnTable.GetTableKey
                    Dim sHerf = StrConv(row(Key_column), VbStrConv.Narrow)
                    If Not sHerf.Equals(row(Key_column)) Then
                        wErrMsg &= "%DataCheck_Msg_Err002_0%" & Key_column & "%DataCheck_Msg_Err002_1%"
                    End If
                Next
                For Each key_Column As String In row.Keys
                    sErrMsg = ""

                    ' Any value that holds a semicolon is reported, whatever its column.
                    If clsCommon.isInStr_Semicolon(row(key_Column).ToString) Then
                        sErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbCrLf
                    End If

                    Select Case key_Column
                        Case "sOrgaID"
                            ' The row's organisation must equal the login's, ignoring case, unless
                            ' the login is in organisation "0", which may delete rows of any
                            ' organisation.
                            If Not row(key_Column).ToLower.Equals(dc_loginADM(key_Column).ToLower) And Not dc_loginOGM(key_Column).Equals("0") Then
                                sErrMsg &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbCrLf
                            End If

                        Case Else
                    End Select
                    If Not sErrMsg.Equals("") Then
                        ' The column name is HTML-encoded because the message is shown as HTML.
                        wErrMsg &= vbCrLf & clsCommon.gTab(0) & "%DataCheck_str_Column%：" & System.Web.HttpUtility.HtmlEncode(key_Column) & vbCrLf & sErrMsg
                    End If
                Next
                If wErrMsg.Length > 0 Then
                    ' Errors are added to ErrMSG, not written over it, so the caller must pass an
                    ' empty string; any text already there also makes the check fail.
                    ErrMSG &= iLineCount.ToString & "%DataCheck_str_RowNum%" & wErrMsg
                    ErrIDList.Add(New Dictionary(Of String, String)(row))
                    ErrLineIDList.Add(iLineCount - 1)
                End If
            Next

            ' Failing rows are removed from the caller's list, so the rows left can still be
            ' processed by the caller while the method returns False.
            If ErrMSG.Length > 0 Then
                bResult = False
                ' Indexes are removed from highest to lowest so that earlier removals do not shift
                ' later ones; e.g. failures at 1 and 3 remove index 3 first, then 1.
                ErrLineIDList.Sort()
                ErrLineIDList.Reverse()
                For Each errLineCount As Integer In ErrLineIDList
                    dbList.RemoveAt(errLineCount)
                Next
                ' The failing rows are written out as comma-separated CSV for the caller to return
                ' to the user.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(ErrIDList, ",", Nothing, Nothing, Nothing, "", Nothing)
                clsLog.Err("ErrMSG = " & ErrMSG)
                Return False
            End If

            bResult = True
        Catch ex As Exception
            ' Any exception is logged and its message becomes the error text, and the method
            ' returns False.
            clsLog.Err(ex.Message, ex)
            ErrMSG = ex.Message
            bResult = False
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' 登録データのチェックと登録データの作成
    ''' </summary>
    ''' <param name="dbList">入力リスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="DBConnection">接続先</param>
    ''' <param name="cKey">暗号化キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' Ver02-00-0000 2016/01/17　臨時　新規作成(Java関係のデータにてすってすれば良い)
    ''' </history>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        ' Starts as True, so a caller whose application name does not contain "import" gets True
        ' with the list and ErrMSG untouched.
        Dim bResult As Boolean = True
        Dim strAppName As String = clsLog.GetAppName

        ' The shared import log records the progress of each clean row and the final error text.
        Dim ImportLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()
        If strAppName.ToLower.Contains("import") Then
            ' The import check runs only with the Acceptance setting ON; otherwise it only logs
            ' and fails.
            If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
                clsLog.info("AppName:" & strAppName)
                clsLog.info("渡されたリスト内のデータのチェックを行います。")

                Try
                    Dim wErrMsg As String = ""
                    Dim sErrPartMsg As String = ""

                    Dim iLineCount As Integer = 0 '行番号
                    ' Used to look up an existing record with the same order number for each row.
                    Dim db As New clsDataTable(RRK_EX.tableName, DBConnection)
                    Dim chkSearchDic As New Dictionary(Of String, String)

                    'dbListから複製物を作成する
                    Dim dbCopyImportList As New List(Of Dictionary(Of String, String))
                    ' Counts the copies as they are added, so it always indexes the copy of the
                    ' current org row.
                    Dim iCount As Long = 0

                    'priletia:44099 購入数量、単価、合計金額の追加、更新
                    'TORVERIO 5624 フォーマット標製用に不足カラムを追加
                    'TORVERIO 6700 修正
                    For Each org As Dictionary(Of String, String) In dbList
                        dbCopyImportList.Add(New Dictionary(Of String, String)(org))

                        ' Missing columns are added as empty strings, so the column loop below
                        ' visits them. Required ones are then reported as empty instead of being
                        ' left out, fixed-value ones still get their value, and row(sOrderNo)
                        ' always exists for the lookup.
                        If Not org.Keys.Contains(RRK_EX.sOrderNo) Then
                            dbCopyImportList(iCount).Add(RRK_EX.sOrderNo, "")
                        End If

                        If Not org.Keys.Contains(RRK_EX.sPTorderNo) Then
                            dbCopyImportList(iCount).Add(RRK_EX.sPTorderNo, "")
                        End If

                        If Not org.Keys.Contains(RRK_EX.sPTorderSEQ) Then
                            dbCopyImportList(iCount).Add(RRK_EX.sPTorderSEQ, "")
                        End If

                        If Not org.Keys.Contains(RRK_EX.iPTOrderNum) Then
                            dbCopyImportList(iCount).Add(RRK_EX.iPTOrderNum, "")
                        End If
                        If Not org.Keys.Contains(RRK_EX.dPTOrderTanka) Then
                            dbCopyImportList(iCount).Add(RRK_EX.dPTOrderTanka, "")
                        End If
                        If Not org.Keys.Contains(RRK_EX.iPTOrderPrice) Then
                            dbCopyImportList(iCount).Add(RRK_EX.iPTOrderPrice, "")
                        End If

                        If Not org.Keys.Contains(RRK_EX.iDelivered) Then
                            dbCopyImportList(iCount).Add(RRK_EX.iDelivered, "")
                        End If
                        If Not org.Keys.Contains(RRK_EX.iCancelAcceptance) Then
                            dbCopyImportList(iCount).Add(RRK_EX.iCancelAcceptance, "")
                        End If
                        If Not org.Keys.Contains(RRK_EX.dAcceptanceDate) Then
                            dbCopyImportList(iCount).Add(RRK_EX.dAcceptanceDate, "")
                        End If
                        If Not org.Keys.Contains(RRK_EX.dCancelAcceptanceDate) Then
                            dbCopyImportList(iCount).Add(RRK_EX.dCancelAcceptanceDate, "")
                        End If
                        iCount += 1
                    Next

                    '付け合算の拡張項目補完----------------------------------------------------------------------
                    Dim tmpdic As New Dictionary(Of String, String)
                    Dim DBSelectCount As Integer
                    Dim dbListImportJava As New List(Of Dictionary(Of String, String))

                    For Each row As Dictionary(Of String, String) In dbCopyImportList
                        ' Holds only the recognised columns for the row, with some values
                        ' replaced, so the list that is registered differs from the input rows.
                        Dim dicImportJava As New Dictionary(Of String, String) '今回運用の特殊性のため、DBに登録したい値とCSV出力したい値が若干異なる（帳票関係とJava連動処理関係）
                        Dim bThisContinue As Boolean = True
                        iLineCount += 1
                        sErrPartMsg = ""
                        chkSearchDic.Clear()
                        chkSearchDic.Add(RRK_EX.sOrderNo, row(RRK_EX.sOrderNo))
                        'priletia:44139 検収済もしくは答え公開済のinsertを拒否するように修正
                        DBSelectCount = db.DBSelectCount(db.createWhere(chkSearchDic))
                        db.DBSelect(db.createWhere(chkSearchDic))
                        If DBSelectCount > 0 Then
                            tmpdic = db.getRow2dc
                            If tmpdic(RRK_EX.iAcceptance) = "1" Then
                                bThisContinue = False
                            End If
                            If tmpdic(RRK_EX.iMailSend) = "1" Then
                                bThisContinue = False
                            End If
                        End If

                        ' Each column is checked: the order-number, sequence, quantity, unit-price
                        ' and total columns must be non-empty after spaces are removed.
                        For Each key_Column As String In row.Keys
                            wErrMsg = ""

                            Select Case key_Column
                                Case RRK_EX.iAcceptance
                                    ' The incoming value must be present, but the registered value
                                    ' is always reset to "0".
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.iAcceptance, "0")
                                Case RRK_EX.sOrderNo
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.sOrderNo, row(key_Column))
                                    'priletia:44099 購入数量、単価、合計金額の追加、更新
                                Case RRK_EX.sPTorderNo
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.sPTorderNo, row(key_Column))
                                Case RRK_EX.sPTorderSEQ
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.sPTorderSEQ, row(key_Column))
                                Case RRK_EX.iPTOrderNum
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.iPTOrderNum, row(key_Column))
                                Case RRK_EX.dPTOrderTanka
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.dPTOrderTanka, row(key_Column))
                                Case RRK_EX.iPTOrderPrice
                                    If deleteSpace(row(key_Column)).Equals("") Then
                                        wErrMsg &= "%DataCheck_Msg_Err006%"
                                    End If
                                    dicImportJava.Add(RRK_EX.iPTOrderPrice, row(key_Column))
                                    'TORVERIO 5624 フォーマット標製用に不足カラムを追加
                                    '検収関連項目の追加
                                    'TORVERIO 6700 修正
                                Case RRK_EX.iDelivered 'True
                                    ' Delivered is always set to "1" and the cancel flag to "0",
                                    ' whatever the file says.
                                    dicImportJava.Add(RRK_EX.iDelivered, "1")
                                Case RRK_EX.iCancelAcceptance 'False
                                    dicImportJava.Add(RRK_EX.iCancelAcceptance, "0")
                                Case RRK_EX.dCancelAcceptanceDate 'dCancelAcceptanceDate有(適当なブランク日にちを入れないと登録処理でせっとされない)
                                    clsLog.Debug("キャンセル日")
                                    ' The fixed placeholder date is needed because, without a date
                                    ' value, the later registration step does not set the column.
                                    dicImportJava.Add(RRK_EX.dCancelAcceptanceDate, "1990/01/01 0:00:00")
                                Case RRK_EX.dAcceptanceDate '無(適当なブランク日にちを入れないと登録処理でせっとされない)
                                    clsLog.Debug("検収日")
                                    dicImportJava.Add(RRK_EX.dAcceptanceDate, "1990/01/01 0:00:00")
                                Case Else
                                    ' Any column outside the eleven handled above is an error, so
                                    ' the import file may only hold these columns.
                                    wErrMsg &= "%DataCheck_Msg_Err128%"
                            End Select

                            If Not wErrMsg.Equals("") Then
                                sErrPartMsg &= vbCrLf
                                ' Each error is written as HTML lines: the message, the column
                                ' name, its logical name from the ADM definitions and the
                                ' HTML-encoded value.
                                sErrPartMsg &= clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(wErrMsg) & "<br/>" & vbCrLf
                                sErrPartMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & System.Web.HttpUtility.HtmlEncode(key_Column) & "<br/>" & vbCrLf
                                sErrPartMsg &= clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("ADM", key_Column) & "<br/>" & vbCrLf
                                sErrPartMsg &= clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(row(key_Column))) & "<br/>" & vbCrLf
                            End If
                        Next

                        ' A failing row makes the result False, but the loop goes on so that every
                        ' row's errors are collected in one message.
                        If sErrPartMsg.Length > 0 Then
                            ErrMSG &= iLineCount.ToString & "%DataCheck_str_RowNum%" & sErrPartMsg
                            bResult = False
                        Else
                            ' A row that passes but was flagged as already accepted or mailed is
                            ' left out without an error.
                            If bThisContinue Then
                                dbListImportJava.Add(dicImportJava) 'エラーが無いときのみ登録する。
                            End If
                            ImportLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)

                            clsLog.Debug("ImportDataのチェックを行っています。")
                        End If
                    Next
                    ' When every row was skipped or failed, an extra message key is added, which
                    ' then makes the check fail.
                    If Not dbListImportJava.Count > 0 Then
                        ErrMSG &= "%DataCheck_Msg_Err129%" '登録可能なデータが全て処理済み だった。
                        clsLog.Debug("インポート可能なデータが0件 dbList.count=" & dbList.Count)
                    End If

                    ' Count on a String counts its characters, so any collected text, including
                    ' text the caller passed in, means failure.
                    If ErrMSG.Count > 0 Then
                        bResult = False
                        clsLog.Err("ErrMSG = " & ErrMSG)
                        ImportLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error, False)
                    Else
                        ' Only on success is the caller's list replaced, through ByRef, by the
                        ' rebuilt rows holding just the recognised columns.
                        dbList = dbListImportJava
                    End If
                Catch ex As Exception
                    clsLog.Err(ex.Message, ex)
                    ErrMSG = ex.Message
                    ImportLog.importLog(ErrMSG, clsCommon.ImportStatus.import_Error, False)
                    bResult = False
                End Try
            Else
                ' Logs the name of the setting key, not its value.
                clsLog.Err("検収機能がONでないのに出荷済インポートが呼び出された Option.Acceptance=" & ConfigKeys.Acceptance)
                bResult = False
            End If
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' MSDからの入力を考慮したWHERE文を再生成する
    ''' </summary>
    ''' <param name="dcMsdWhere"></param>
    ''' <param name="dbMSD"></param>
    ''' <returns>成形後WHERE文字列</returns>
    ''' <remarks></remarks>
    Public Function create_msdWhere(ByVal dcMsdWhere As Dictionary(Of String, List(Of String)), ByVal dbMSD As clsMSDTable) As String
        ' Values for one column are joined with Or and each column group is wrapped in parentheses
        ' and joined with AND. E.g. sNameSei [a, b] and lPatternID [3] give ([sNameSei] LIKE x Or
        ' [sNameSei] LIKE y) AND ([lPatternID] LIKE z), where each right side comes from
        ' GetColumnSQL.
        Dim sMsdWhere As String = ""
        Dim sPatternWhere As String = ""
        For Each MSDColumn As String In dcMsdWhere.Keys
            sPatternWhere = ""
            ' A column whose list is empty, e.g. after a non-numeric lpatternid, adds no group.
            If dcMsdWhere(MSDColumn).Count > 0 Then
                For Each strValue As String In dcMsdWhere(MSDColumn)
                    If sPatternWhere.Length > 0 Then sPatternWhere &= " Or "
                    ' Any ] in the column name is doubled so the name cannot close the bracketed
                    ' identifier early.
                    sPatternWhere &= "[" & MSDColumn.Replace("]", "]]") & "]" & " LIKE " & dbMSD.GetColumnSQL(MSDColumn, strValue)
                Next
            End If
            If sPatternWhere.Length > 0 Then
                If sMsdWhere.Length > 0 Then sMsdWhere &= " AND "
                sMsdWhere &= "(" & sPatternWhere & ")"
            End If
        Next
        Return sMsdWhere
    End Function


    ''' <summary>
    ''' MSDを考慮したWhereリストの作成
    ''' </summary>
    ''' <param name="dcMsdWhere">作成するリスト</param>
    ''' <param name="key">対象キー</param>
    ''' <param name="value">対象バリュー</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2013/01/21 Java連動追加対応 MSD等の特殊ページ対応
    ''' </history>
    Public Sub set_msdWhere(ByRef dcMsdWhere As Dictionary(Of String, List(Of String)), ByVal key As String, ByVal value As String, ByRef cKey As clsCipher_Decording)
        ' An unselected column or an empty search text adds nothing.
        If key.Equals("") Or value.Equals("") Then Return
        ' The list is created on first use, so two MSD pairs that choose the same column add
        ' values to one list and are ORed together.
        If Not dcMsdWhere.Keys.Contains(key) Then dcMsdWhere.Item(key) = New List(Of String)
        ' Column names are matched ignoring case.
        Select Case key.ToLower
            Case "snamesei",
                 "snamemei",
                 "semail", "semail2", "semail3",
                 "skeitai", "skeitai2", "skeitai3"
                ' Name, e-mail and mobile columns are encrypted with the same key before being
                ' stored when the table marks them as encrypted, so the search value matches the
                ' stored form.
                If clsCommon.CheckEncryptDecrypt(RRK_EX.tableName, key) Then
                    dcMsdWhere(key).Add(cKey.EncryptString(value))
                Else
                    dcMsdWhere(key).Add(value)
                End If
            Case "lpatternid"
                ' A non-numeric pattern ID is dropped, leaving an empty list for that column.
                If IsNumeric(value) Then
                    dcMsdWhere(key).Add(value)
                End If
            Case Else
                dcMsdWhere(key).Add(value)
        End Select
    End Sub
    ''' <summary>
    ''' 0.0.0.3 全角スペースの削除
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function deleteSpace(ByVal val As String) As String
        Dim strResult As String = String.Empty
        strResult = val.Replace("　", "")
        strResult = strResult.Replace(" ", "")
        Return strResult
    End Function

End Class
