Partial Public Class Edit_InputApply
    Inherits Edit_PageBase


#Region "作成・修正フォームの作成"

    ''' <summary>
    ''' 選択候補の予算コード、ついでに初期表示の請求先を作成
    ''' </summary>
    ''' <param name="inputFormMSD">名刺が持つデータ一覧</param>
    ''' <returns>作成結果、HTML</returns>
    ''' <remarks> <add date="2021/09/01">メニュー追加により改修</add>
    ''' <add date="2023/02/15"> 掲載しない場合を改修、名刺作成の必須項目について</add>
    ''' </remarks>
    Protected Function setSelectYosanCodeProc(ByVal inputFormMSD As Dictionary(Of String, String), ByRef bNoShohin As Boolean) As String
        ' Collects the HTML for two form groups in order: first the approver field named
        ' selHikanriID, then the sYosanCode select together with a free-text remark field. An
        ' empty string is returned when the feature setting is off.
        Dim sRtn As String = ""

        ' Only the exact value "1" turns the feature on. Any other value returns an empty string,
        ' so neither field appears and bNoShohin keeps whatever value the caller passed in.
        If Not clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin) = "1" Then
            Return sRtn
        End If

        Dim sMode As String
        ' The mode value chooses the layout. Empty, "approval" and "edit" build a selectable list;
        ' any other mode shows the stored value as read-only.
        sMode = Me.item("mode")


        Dim dcMSD As Dictionary(Of String, String)
        ' dcMSD supplies the stored sHaisoSendName. It is used to preselect an approver in the
        ' list, or it is shown as plain text in the other modes.
        dcMSD = dbMSD.getRow2dc(Nothing)

        Dim sKubunHyoji As String = clsSettingXML._dcXMLValue(ConfigKeys.SelectShoninTitle)
        ' When the configured title is empty, the %SelectShonin_Title% token is written into the
        ' label instead.
        sKubunHyoji = IIf(sKubunHyoji = "", "%SelectShonin_Title%", sKubunHyoji)

        Dim sList_Sel As String = ""
        If sMode = "" OrElse sMode = "approval" OrElse sMode = "edit" Then
            ' dbADM holds the ADM row of the card's owner, matched by the login sOrgaID and the
            ' sSyainNo from the input form. The loop below reads its Rows(0), so this row is
            ' expected to exist.
            Dim dbADM As clsDataTable = New clsDataTable(ADM.tableName, Nothing)
            Dim dcWhere As New Dictionary(Of String, String)
            dcWhere.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            dcWhere.Add(ADM.sSyainNo, inputFormMSD.Item(MSD.sSyainNo))
            dbADM.DBSelect(dbADM.createWhere(dcWhere))

            clsLog.Debug("_dc_loginADM(ADM.sHiKanriID)=" & _dc_loginADM(ADM.sHiKanriID))
            Dim vKanriID As String() = Nothing
            ' The login user's sHiKanriID holds a "|"-separated list. Split returns at least one
            ' element, so an empty value still gives one empty entry and the loop runs once.
            vKanriID = Split(_dc_loginADM(ADM.sHiKanriID), "|")

            clsLog.Debug("vKanriID.Count=" & vKanriID.Count)
            Dim sList As String = ""

            Dim sArrayKanriID As String() = Nothing
            ' iCntArray is the last used index of sArrayKanriID. That array collects the sSyainNo
            ' values already written as options, so an approver found through several sHiKanriID
            ' entries is listed only once.
            Dim iCntArray As Long = -1

            If vKanriID.Count > 0 Then
                ' One table object is reused for every entry, and each DBSelect call replaces the
                ' rows it holds.
                Dim dbApporveADM As clsDataTable = New clsDataTable(ADM.tableName, Nothing)
                Dim sWhere_sq As String = ""
                For i = 0 To (vKanriID.Count - 1)
                    ' The WHERE text is rebuilt from scratch for every sHiKanriID entry. Single
                    ' quotes are doubled because the value is concatenated into SQL text.
                    sWhere_sq = " sOrgaID='" & Replace(_dc_loginOGM(OGM.sOrgaID), "'", "''") & "'"


                    clsLog.Debug("_dc_loginOGM(OGM.lMultiApproval)=" & _dc_loginOGM(OGM.lMultiApproval))
                    ' Narrowing by approval level happens only when the organisation's
                    ' lMultiApproval is 1. A login user with iCompetence 0 gets lApproval=1
                    ' candidates. Otherwise the user's own level is used when it equals
                    ' lMultiApprovalLvl, and the next level up when it does not. Example: with
                    ' lMultiApprovalLvl 3, a user at lApproval 2 gets "lApproval = 3", and a user
                    ' at lApproval 3 also gets "lApproval = 3".
                    If _dc_loginOGM(OGM.lMultiApproval) = 1 Then
                        ' 承認者の機能権限とシングル承認権限
                        clsLog.Debug("_dc_loginADM(ADM.iCompetence)=" & _dc_loginADM(ADM.iCompetence))
                        If _dc_loginADM(ADM.iCompetence) = 0 Then
                            sWhere_sq &= " and lApproval=1"
                        Else
                            clsLog.Debug("_dc_loginOGM(OGM.lMultiApprovalLvl)=" & _dc_loginOGM(OGM.lMultiApprovalLvl))
                            clsLog.Debug("_dc_loginADM(ADM.lApproval)=" & _dc_loginADM(ADM.lApproval))
                            If (_dc_loginOGM(OGM.lMultiApprovalLvl) = _dc_loginADM(ADM.lApproval)) Then
                                sWhere_sq &= " AND lApproval = " & _dc_loginADM(ADM.lApproval)
                            Else
                                sWhere_sq &= " AND lApproval = " & (_dc_loginADM(ADM.lApproval) + 1)
                            End If

                        End If

                    End If
                    ' A candidate qualifies if it has iCompetence 2, or if it has iCompetence 1
                    ' and meets the sKanriID condition that gMakeSQLKanriIDMulti builds for the
                    ' current entry.
                    sWhere_sq &= " AND ( iCompetence = 2 or (iCompetence = 1 " & gMakeSQLKanriIDMulti("sKanriID", vKanriID(i)) & " and iCompetence = 1 ))"

                    ' sWhere_sq is already non-empty at this point, so " AND " is always appended.
                    If sWhere_sq <> "" Then sWhere_sq &= " AND "
                    ' Removes the login user from the candidates by comparing sSyainNo.
                    sWhere_sq &= " sSyainNo not like '" & Replace(_dc_loginADM(ADM.sSyainNo), "'", "''") & "'"

                    clsLog.Debug("_dc_loginADM(ADM.sSyainNo)=" & _dc_loginADM(ADM.sSyainNo))

                    clsLog.Debug("clsMochinushiADM.TableValue.Rows(0).Item(ADM.sSyainNo)=" & dbADM.TableValue.Rows(0).Item(ADM.sSyainNo))

                    ' When the login user is not the card owner, the owner is removed as well, so
                    ' neither of them can be picked as approver.
                    If _dc_loginADM(ADM.sSyainNo) <> dbADM.TableValue.Rows(0).Item(ADM.sSyainNo) Then
                        If sWhere_sq <> "" Then sWhere_sq &= " AND "
                        sWhere_sq &= " sSyainNo not like '" & Replace(dbADM.TableValue.Rows(0).Item(ADM.sSyainNo).ToString, "'", "''") & "'" '自分を除く
                    End If

                    clsLog.Debug("clsMochinushiADM.TableValue.Rows(0).Item(ADM.iCompetence)=" & dbADM.TableValue.Rows(0).Item(ADM.iCompetence))
                    ' The owner's iCompetence decides which iCompetence values may approve. For
                    ' example, an owner with 3 gets approvers with 3 or 5, and an owner with 2
                    ' gets approvers with 2 or 3. An owner value outside 0 to 5 adds no condition
                    ' in this step.
                    Select Case Val(dbADM.TableValue.Rows(0).Item(ADM.iCompetence))
                        Case 0 '機能権限無し
                            sWhere_sq &= " AND iCompetence in (1,2,3)"
                        Case 1 '発注
                            sWhere_sq &= " AND iCompetence in (1,2,3)"
                        Case 2 '承認
                            sWhere_sq &= " AND iCompetence in (2,3)"
                        Case 3 '管理
                            sWhere_sq &= " AND iCompetence in (3,5)"
                        Case 4 '発注ユーザーの　最後の承認者
                            sWhere_sq &= " AND iCompetence in (1,2,3)"
                        Case 5 '登録者(個人発行)
                            sWhere_sq &= " AND iCompetence in (2,3)"
                    End Select

                    dbApporveADM.DBSelect(sWhere_sq)

                    ' If any one entry returns no rows, bNoShohin is set to True, even when other
                    ' entries produced options. This method never sets it back to False.
                    If dbApporveADM.TableValue.Rows.Count > 0 Then
                        For j = 0 To dbApporveADM.TableValue.Rows.Count - 1
                            Dim bOK As Boolean = True
                            Dim ii As Long = 0
                            ' Does a linear scan of the sSyainNo values already added.
                            ' sArrayKanriID stays Nothing until the first option is added.
                            If Not IsNothing(sArrayKanriID) Then
                                For ii = 0 To (sArrayKanriID.Count - 1)
                                    If sArrayKanriID(ii) = dbApporveADM.TableValue.Rows(j).Item(ADM.sSyainNo) Then
                                        bOK = False
                                        Exit For
                                    End If
                                Next
                            End If

                            If bOK Then
                                sList += "<option value=""" 'chr(34)
                                sList &= dbApporveADM.TableValue.Rows(j).Item(ADM.sSyainNo) & """" 'chr(34)
                                ' The option whose sSyainNo matches the stored sHaisoSendName gets
                                ' the selected attribute, so a saved approver stays chosen when
                                ' the form is shown again.
                                If dcMSD.Item(MSD.sHaisoSendName).ToString = dbApporveADM.TableValue.Rows(j).Item(ADM.sSyainNo) Then
                                    sList += " selected"
                                End If
                                sList += ">"
                                sList &= dbApporveADM.TableValue.Rows(j).Item(ADM.sNameSei)
                                ' A full-width space is placed between sNameSei and sNameMei only
                                ' when sNameMei is not empty.
                                sList &= IIf(dbApporveADM.TableValue.Rows(j).Item(ADM.sNameMei).ToString.Length > 0, "　", "") & dbApporveADM.TableValue.Rows(j).Item(ADM.sNameMei)
                                sList += "</option>"

                                iCntArray += 1
                                ' ReDim Preserve grows the array by one slot for each approver
                                ' added.
                                ReDim Preserve sArrayKanriID(iCntArray)
                                sArrayKanriID(iCntArray) = dbApporveADM.TableValue.Rows(j).Item(ADM.sSyainNo)
                            End If
                        Next
                    Else
                        bNoShohin = True
                    End If

                Next
            End If

            ' When there are no options, no select element is built. The fixed text 最終承認者 is
            ' shown, and a hidden selHikanriID field carries the login user's own sSyainNo.
            If sList.Length = 0 Then
                '商品一覧無し
                sRtn &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
                sRtn &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">" & sKubunHyoji & "</label>" & vbCrLf
                sRtn &= clsCommon.gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf
                sRtn &= clsCommon.gTab(4) & "最終承認者<input type=""hidden"" name=""selHikanriID"" value=""" & dc_loginADM.Item(ADM.sSyainNo) & """>"

                sRtn &= clsCommon.gTab(3) & "</div>" & vbCrLf
                sRtn &= clsCommon.gTab(2) & "</div>" & vbCrLf


            Else
                sRtn &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
                sRtn &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">" & sKubunHyoji & "</label>" & vbCrLf
                sRtn &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf

                sRtn &= clsCommon.gTab(4) & "<select class=""form-control"" name=""selHikanriID"">" & vbCrLf

                ' All options are inserted as one line, with no line breaks between them.
                sRtn &= clsCommon.gTab(4) & sList
                sRtn &= clsCommon.gTab(4) & "</select>" & vbCrLf

                sRtn &= clsCommon.gTab(3) & "</div>" & vbCrLf
                sRtn &= clsCommon.gTab(2) & "</div>" & vbCrLf

            End If
        Else
            '承認と参照の場合
            sRtn &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sRtn &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">" & sKubunHyoji & "</label>" & vbCrLf
            sRtn &= clsCommon.gTab(3) & "<div class=""col-md-8 read-only"">" & vbCrLf

            ' In the other modes, the stored sHaisoSendName is shown as text and also sent back
            ' unchanged through a hidden selHikanriID field.
            sRtn &= clsCommon.gTab(4) & dcMSD.Item("sHaisoSendName") & "<input type=""hidden"" name=""selHikanriID"" value=""" & dcMSD.Item("sHaisoSendName") & """>"

            sRtn &= clsCommon.gTab(3) & "</div>" & vbCrLf
            sRtn &= clsCommon.gTab(2) & "</div>" & vbCrLf
        End If

        '予算コードについての出力
        Dim sYosanCode As String = ""
        Dim sYosanCodeBiko As String = ""

        ' Looks up the MSK row for the same sOrgaID, sSyainNo and sMeishiNo with lKigawari 0. Its
        ' sBikoSeisaku column holds the earlier sYosanCode choice.
        Dim dbYosack As New clsDataTable(MSK.tableName, Nothing)
        Dim dcWhere_MSK As New Dictionary(Of String, String)
        dcWhere_MSK.Add(MSK.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        dcWhere_MSK.Add(MSK.sSyainNo, inputFormMSD.Item(MSD.sSyainNo))
        dcWhere_MSK.Add(MSK.sMeishiNo, inputFormMSD.Item(MSD.sMeishiNo))
        dcWhere_MSK.Add(MSK.lKigawari, 0)
        dbYosack.DBSelect(dbYosack.createWhere(dcWhere_MSK))

        clsLog.Debug("clsMSK.TableValue.Rows.Count=" & dbYosack.TableValue.Rows.Count)
        ' If that row does not exist, the method returns after the approver part, and no
        ' sYosanCode fields are rendered.
        If dbYosack.TableValue.Rows.Count = 0 Then
            '存在しない
            Return sRtn
        Else
            clsLog.Debug("clsMSK.TableValue.Rows(0).Item(MSK.sBikoSeisaku)=" & dbYosack.TableValue.Rows(0).Item(MSK.sBikoSeisaku))

            ' An empty sBikoSeisaku is mapped to the code "-1" with no remark. "-1" is the value
            ' used by the その他 option.
            If dbYosack.TableValue.Rows(0).Item(MSK.sBikoSeisaku).ToString.Length = 0 Then
                '最初か、「その他」が選択されていた場合
                sYosanCode = "-1"
                sYosanCodeBiko = ""

            Else

                Dim aBikoSeisaku() As String = Nothing
                ' sBikoSeisaku holds a code and a remark separated by a tab. Example: "-1", tab,
                ' "XYZ_1234" gives the code "-1" and the remark "XYZ_1234". "ABC" with no tab
                ' gives the code "ABC" and an empty remark.
                aBikoSeisaku = Split(dbYosack.TableValue.Rows(0).Item(MSK.sBikoSeisaku), vbTab)
                sYosanCode = aBikoSeisaku(0)
                If sYosanCode = "-1" Then
                    ' If "-1" has no tab after it, the array has only one element. Reading index 1
                    ' raises an exception, which is caught, so the remark stays "".
                    Try
                        sYosanCodeBiko = aBikoSeisaku(1)
                    Catch ex As Exception
                        ' そのまま
                    End Try
                Else
                    sYosanCodeBiko = ""
                End If


            End If

        End If

        clsLog.Debug("sBikoYosanCode=" & sYosanCode)
        clsLog.Debug("sBikoYosanBiko=" & sYosanCodeBiko)

        Dim dbADM2 As clsDataTable = New clsDataTable(ADM.tableName, Nothing)
        Dim dcWhere2 As New Dictionary(Of String, String)
        dcWhere2.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        dcWhere2.Add(ADM.sSyainNo, inputFormMSD.Item(MSD.sSyainNo))
        ' Reads the owner's ADM row again to get its sYosanCode list. Rows(0) is indexed directly,
        ' so the row must exist.
        dbADM2.DBSelect(dbADM2.createWhere(dcWhere2))

        Dim sListYosanCode As String = ""

        Dim vYosanCode As String() = Nothing
        ' Splits the "|"-separated codes and removes duplicates while keeping their order.
        ' Example: "A|B|A" becomes A, B. An empty value gives one empty entry, which becomes one
        ' option with an empty value.
        vYosanCode = Split(dbADM2.TableValue.Rows(0).Item(ADM.sYosanCode), "|")
        Dim i2 As Long = 0
        Dim ii2 As Long = 0
        Dim bOK2 As Boolean = True
        Dim sArrayKanriID2 As String() = Nothing
        Dim iCntArray2 As Long = -1
        Dim bFound As Boolean = False
        Dim sYosanBiko As String = ""
        For i2 = 0 To vYosanCode.Count - 1
            bOK2 = True
            ' On the first pass iCntArray2 is -1, so this inner loop does not run and the array,
            ' still Nothing, is never indexed.
            For ii2 = 0 To iCntArray2
                If sArrayKanriID2(ii2) = vYosanCode(i2) Then
                    bOK2 = False
                    Exit For
                End If
            Next

            If bOK2 Then
                iCntArray2 += 1
                ReDim Preserve sArrayKanriID2(iCntArray2)
                sArrayKanriID2(iCntArray2) = vYosanCode(i2)
            End If
        Next

        ' Split always returns at least one element, so sArrayKanriID2 holds at least one entry by
        ' this point.
        For i2 = 0 To sArrayKanriID2.Count - 1
            sListYosanCode += "<option value=""" & sArrayKanriID2(i2) & """" 'chr(34)
            ' bFound records whether the saved code appears among the owner's codes.
            If sArrayKanriID2(i2) = sYosanCode Then
                bFound = True
                sListYosanCode += " selected"
            End If
            sListYosanCode += ">" & sArrayKanriID2(i2)
            sListYosanCode += "</option>"

        Next

        ' The その他 option always comes last, with value -1. It is selected only when a code was
        ' saved but is not in the owner's list. If sBikoSeisaku is empty, no option is marked
        ' selected, so the browser shows the first option.
        sListYosanCode += "<option value=-1"
        If dbYosack.TableValue.Rows(0).Item(MSK.sBikoSeisaku).ToString.Length > 0 And bFound = False Then
            sListYosanCode += " selected"
        End If
        sListYosanCode += ">その他"

        sListYosanCode += "</option>"

        sRtn &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
        ' The label is written as the %Edit_str_Seikyu% token rather than as literal text.
        sRtn &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">%Edit_str_Seikyu%</label>" & vbCrLf
        sRtn &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        sRtn &= clsCommon.gTab(4) & "<select class=""form-control"" name=""selYosanCode"">" & vbCrLf
        sRtn &= clsCommon.gTab(4) & sListYosanCode
        sRtn &= clsCommon.gTab(4) & "</select>" & vbCrLf
        sRtn &= clsCommon.gTab(3) & "</div>" & vbCrLf
        sRtn &= clsCommon.gTab(2) & "</div>" & vbCrLf
        sRtn &= clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
        sRtn &= clsCommon.gTab(3) & "<label class=""col-md-3 control-label"">請求に関する備考</label>" & vbCrLf
        sRtn &= clsCommon.gTab(3) & "<div class=""col-md-8"">" & vbCrLf
        ' The remark is HTML-encoded before it goes into the value attribute. MAXLENGTH limits
        ' typing in the browser to 100 characters.
        sRtn &= clsCommon.gTab(4) & "<input type=""text"" class=""form-control"" MAXLENGTH=""100"" SIZE=""40"" NAME=""txtYosanCode"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(sYosanCodeBiko) & """  placeholder=""プロジェクトの予算コード(例：XYZ_1234)、承認者名"">"
        sRtn &= clsCommon.gTab(4) & "<br><font color=red style=""font-size:10px;"">請求先予算コードが「その他」の場合、プロジェクトの予算コード・承認者名」を入力してください。<br>※予算コードには必ず頭に会社名略称を記入ください。（例:XYZ_1234)<br>※予算コードは半角で入力してください。</font>"
        sRtn &= clsCommon.gTab(3) & "</div>" & vbCrLf
        sRtn &= clsCommon.gTab(2) & "</div>" & vbCrLf

        Return sRtn
    End Function


#End Region


    ''' <summary>
    ''' Builds the WHERE clause for the approver list in three stages. First come equality
    ''' conditions from the posted keys. Then the shared approval rule from
    ''' clsCommon.getApplyADMWhere is added. Last, the card owners are removed.
    ''' </summary>
    Private Function createWhere_selectApply(ByVal dbList As clsDataTable, Optional bNoGenko As Boolean = False) As String

        Dim dcWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)

        ' Each browserData key becomes an equality condition whose value comes from Me.item. The
        ' four listed MSD keys are decrypted with cKey first. sSyainNo, iRecvAplyMail, iCompetence
        ' and sHiKanriID are skipped, so they never restrict the list.
        If Not IsNothing(browserData) Then
            For Each key As String In browserData.Keys
                Select Case key
                    Case MSD.sOrgaID, MSD.lPrintSide, MSD.sMeishiNo, MSD.lKigawari
                        Dim sValue = cKey.DecryptString(Me.item(key))
                        dcWhere.Add(key, sValue)
                    Case MSD.sSyainNo
                        '社員番号は指定しない
                        Continue For
                    Case ADM.iRecvAplyMail
                        '(注文元＞)承認者に送信チェックでると承認者一覧が減る？
                        Continue For
                    Case ADM.iCompetence
                        Continue For
                    Case ADM.sHiKanriID
                        Continue For
                    Case Else
                        dcWhere.Add(key, Me.item(key))
                        clsLog.Debug("key:" & key & " value:" & Me.item(key))

                End Select
            Next
        End If
        clsLog.Debug("bNoGenko=" & bNoGenko)

        ' When bNoGenko is set, every browser condition is dropped and only the decrypted sOrgaID
        ' is kept.
        If bNoGenko Then
            dcWhere.Clear()

            Dim sValue = cKey.DecryptString(Me.item("sOrgaID"))
            dcWhere.Add("sOrgaID", sValue)
        End If
        Dim sWhere As String = dbList.createWhere(dcWhere, True)

        '承認のレベルで制限を掛ける処理を追加　メニューに同じ処理あり
        Dim bLimitLevel As Boolean = dc_loginOGM.Item(OGM.lMultiApproval).Equals("1")

        ' strApprLevel stays empty unless lMultiApproval equals "1". In that case
        ' clsCommon.getApprovalLevel works it out from the login ADM and OGM rows.
        Dim strApprLevel As String = ""

        If bLimitLevel Then
            strApprLevel = clsCommon.getApprovalLevel(dc_loginADM, dc_loginOGM, dc_loginADM, False, dbList.dbconnect).ToString
        End If
        ' The login ADM dictionary is passed in both ADM positions of getApplyADMWhere.
        sWhere = sWhere & " AND " & clsCommon.getApplyADMWhere(dc_loginOGM, dc_loginADM, dc_loginADM, bLimitLevel, strApprLevel, False, False)

        ' When ShoninMyMeishiData is "ON", the card owners are not removed and the clause is
        ' returned here.
        If clsSettingXML._dcXMLValue(ConfigKeys.ShoninMyMeishiData).Equals("ON") Then
            Return sWhere
        End If

        '暫定対応　自分は除く
        If Not IsNothing(browserData) AndAlso browserData.ContainsKey("sMeishiSyainNo") Then
            ' sMeishiSyainNo is a comma-separated list. Duplicates are dropped so each sSyainNo
            ' adds only one "<>" condition. Example: "A,B,A" adds conditions for A and B.
            Dim lstSyainNo As New List(Of String)
            Dim strauthor As String() = browserData.Item("sMeishiSyainNo").Split(","c)
            For Each Author As String In strauthor
                If Not lstSyainNo.Contains(Author) Then
                    lstSyainNo.Add(Author)
                End If
            Next
            For Each Author As String In lstSyainNo
                ' Single quotes are doubled because each sSyainNo is concatenated into the SQL
                ' text.
                sWhere = sWhere & " AND sSyainNo <> '" & Replace(Author, "'", "''") & "'"
            Next

        End If

        Return sWhere
    End Function


End Class
