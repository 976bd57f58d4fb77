Option Strict Off
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports log4net
Imports System.Web.UI.HtmlControls
Imports Ionic.Zip
Imports System.Web


Public Class ItemChange_Register
    Inherits MasterSearch_pageBase



    ''' <summary>
    ''' Applies replacement values to one or more records in a single transaction. After the
    ''' permission and input checks, it walks the comma-separated key lists and, for each record,
    ''' updates side 0 and, when it exists, side 1 from form fields prefixed "o_" or "u_". The
    ''' Finally block commits only when UpdateFlg is True, otherwise rolls back, and always redraws
    ''' through setValue.
    ''' </summary>
    Public Overrides Sub mainProc()


        ' The result template is set before any other step, so it is already in place on every
        ' path below, including the early exits.
        HTMLFileName = "ItemChange_Result.html"
        clsLog.Debug("mainProc start")


        ' On a mobile client only mobileError runs, so no permission check or update happens.
        If isMobile() Then
            mobileError()
        Else
            Dim errFlg As Boolean = False

            Try
                ' A missing or non-numeric competence value throws, and the Catch treats it as
                ' lacking permission. Values 0, 1 and 4 are refused, and 2 and 5 pass only with
                ' the item-change flag. Any other value, such as 3, leaves errFlg False.
                Select Case Integer.Parse(Me.dc_loginADM.Item(ADM.iCompetence))
                    Case 0 ' 担当者権限
                        errFlg = True
                    Case 1 ' 管理者権限
                        errFlg = True
                    Case 2, 5  'ｵﾍﾟﾚｰﾀ権限
                        ' Only a value equal to the string "1" passes; anything else, including an
                        ' empty value, is refused.
                        If Me.dc_loginOGM.Item(OGM.iItemChangeFlg).Equals("1") = False Then
                            errFlg = True
                        End If
                    Case 4 'ｵﾍﾟﾚｰﾀ権限(管理者承認機能)
                        errFlg = True
                End Select
            Catch ex As Exception
                errFlg = True
            End Try

            '   権限がない場合
            If errFlg Then
                '   エラー画面へとばされ、メインプロセスが実行されなくなるためreturn不要
                Call notCompetenceError()
            End If
            ' The same table instance opens the transaction below and is committed or rolled back
            ' in Finally, so it must outlive the whole loop.
            Dim oMSDTable As New clsMSDTable("", Me.DBConnection)
            Dim DictVal As New Dictionary(Of String, String)
            '更新が成功したか失敗したか
            Dim UpdateFlg As Boolean = False
            Dim MSG As String = String.Empty
            ' Now is read once, so every row updated in this request gets the same dSCDAY value.
            Dim NowDay As Date = Now
            'Selectチェック
            If Me.CheckWhereValue = False Then
                ' This failure returns before the transaction starts, so there is nothing to roll
                ' back, but the page is still redrawn with Error001.
                clsLog.Debug("input value err")
                MSG = "%ItemChange_Register_Msg_Error001%"
                setMSG(MSG)
                setValue()
                Exit Sub
            End If

            Try


                ' All lists are read by the same index i, so the n-th entries together describe
                ' one record; for example "A,B" with sSyainNoList "1,2" gives records (A,1) and
                ' (B,2).
                Dim rsOrgaIDList As String() = Me("sOrgaIDList").Split(",")
                Dim rsSyainNoList As String() = Me("sSyainNoList").Split(",")
                Dim rsMeishiNoList As String() = Me("sMeishiNoList").Split(",")
                Dim rsPrintSideList As String() = Me("lPrintSideList").Split(",")
                Dim rsKigawariList As String() = Me("lKigawariList").Split(",")

                ' This value reaches DBUpdate below as True only when it reads "true" in any
                ' letter case.
                Dim space As String = Me("space")

                ' The loop count comes from the organisation list alone. CheckWhereValue returns
                ' False when sOrgaIDList, sSyainNoList or sMeishiNoList is shorter than the
                ' longest of the five lists, because its loop then indexes past the end.
                Dim ListCount As Integer = rsOrgaIDList.Length
                ' The transaction opens before the first record, so every record and both sides
                ' commit or roll back together.
                oMSDTable.DBBeginTransaction()
                For i As Integer = 0 To ListCount - 1
                    Dim sOrgaID As String = rsOrgaIDList(i)
                    Dim sSyainNo As String = rsSyainNoList(i)
                    Dim sMeishiNoList As String = rsMeishiNoList(i)
                    Dim lPrintSide As Integer = 0
                    Dim lKigawariList As String = rsKigawariList(i)
                    Dim oOrU As String = String.Empty
                    ' The filtered key values are used both in the WHERE clause and in DictVal, so
                    ' the row written carries the same keys as the row looked up.
                    sOrgaID = clsCommon.sqlStrFilter(sOrgaID, False)
                    sSyainNo = clsCommon.sqlStrFilter(sSyainNo, False)
                    sMeishiNoList = clsCommon.sqlStrFilter(sMeishiNoList, False)
                    Me.browserData("NC_PROCFLG") = clsCommon.sqlStrFilter(Me.browserData("NC_PROCFLG"), False)

                    clsLog.Debug("sOrgaID=" & sOrgaID)
                    clsLog.Debug("sSyainNo=" & sSyainNo)
                    clsLog.Debug("sMeishiNo=" & sMeishiNoList)
                    clsLog.Debug("lKigawari=" & lKigawariList)
                    clsLog.Debug("space=" & space)
                    ' Side 0 is handled before side 1. A missing side 0 aborts the whole batch,
                    ' while a missing side 1 is skipped.
                    For lPrintSide = 0 To 1
                        '更新対象となるデータが存在するかチェックする
                        Dim sqlWhere As String = String.Empty
                        ' The condition joins MSD to ADM on sOrgaID and sSyainNo, so a record is
                        ' found only when a matching ADM row exists too.
                        sqlWhere &= " MSD.sOrgaID=ADM.sOrgaID AND MSD.sSyainNo=ADM.sSyainNo And "
                        sqlWhere &= " MSD.sOrgaID='" & clsCommon.EncryptSQLValue(sOrgaID, "sOrgaID") & "'"
                        sqlWhere &= " And MSD.sSyainNo='" & clsCommon.EncryptSQLValue(sSyainNo, "sSyainNo") & "'"
                        sqlWhere &= " And MSD.sMeishiNo='" & clsCommon.EncryptSQLValue(sMeishiNoList, "sMeishiNo") & "'"
                        sqlWhere &= " And MSD.lPrintSide=" & lPrintSide
                        ' Val reads the leading number of the text, so "2" gives 2 and text
                        ' without leading digits gives 0.
                        sqlWhere &= " And MSD.lKigawari=" & Val(lKigawariList)
                        Dim updateRows As DataRowCollection = oMSDTable.DBSelect(sqlWhere, "", "", Nothing, 0, True).Rows


                        If updateRows.Count = 0 Then
                            If lPrintSide = 0 Then
                                clsLog.Debug("更新対象の名刺データの取得に失敗しました。")
                                MSG = "%ItemChange_Register_Msg_Error001%"
                                ' The Exit Sub below still runs Finally, which with UpdateFlg
                                ' False rolls back every record already updated in this request
                                ' and shows Error001.
                                UpdateFlg = False
                                Exit Sub
                            Else
                                Continue For
                            End If

                        End If

                        ' With Option Strict Off the integer side is compared numerically with
                        ' "0". Side 0 then reads fields such as "o_" & MSD.sBusho, and side 1
                        ' reads "u_" & MSD.sBusho.
                        If lPrintSide = "0" Then
                            oOrU = "o_"
                        Else
                            oOrU = "u_"
                        End If

                        ' A fresh dictionary per side is needed because Add throws on a key that
                        ' is already present.
                        DictVal = New Dictionary(Of String, String)
                        DictVal.Add(MSD.sOrgaID, sOrgaID)
                        DictVal.Add(MSD.sSyainNo, sSyainNo)
                        DictVal.Add(MSD.sMeishiNo, sMeishiNoList)
                        DictVal.Add(MSD.lPrintSide, lPrintSide)

                        DictVal.Add(MSD.lKigawari, lKigawariList)
                        ' An empty pattern field keeps the pattern ID from the first row held in
                        ' TableValue. A non-empty one goes through Val, so "12" becomes 12.
                        If Me(oOrU & MSD.lPatternID) <> "" Then
                            DictVal.Add(MSD.lPatternID, Val(Me(oOrU & MSD.lPatternID)))
                        Else
                            DictVal.Add(MSD.lPatternID, oMSDTable.TableValue.Rows(0)(MSD.lPatternID))
                        End If
                        ' These fields have no fallback to the stored row; whatever the form holds
                        ' under the prefixed name goes into DictVal.
                        DictVal.Add(MSD.sBusho, Me(oOrU & MSD.sBusho))
                        DictVal.Add(MSD.sPartsSentaku1, Me(oOrU & MSD.sPartsSentaku1))

                        DictVal.Add(MSD.sPartsSentaku2, Me(oOrU & MSD.sPartsSentaku2))
                        DictVal.Add(MSD.sPartsSentaku3, Me(oOrU & MSD.sPartsSentaku3))
                        DictVal.Add(MSD.sPartsSentaku4, Me(oOrU & MSD.sPartsSentaku4))
                        DictVal.Add(MSD.sKaisyaNm, Me(oOrU & MSD.sKaisyaNm))
                        DictVal.Add(MSD.sSosikiNm, Me(oOrU & MSD.sSosikiNm))
                        DictVal.Add(MSD.sBusyoNm1, Me(oOrU & MSD.sBusyoNm1))

                        DictVal.Add(MSD.sBusyoNm2, Me(oOrU & MSD.sBusyoNm2))
                        DictVal.Add(MSD.sBusyoNm3, Me(oOrU & MSD.sBusyoNm3))
                        DictVal.Add(MSD.sYakuNm1, Me(oOrU & MSD.sYakuNm1))

                        DictVal.Add(MSD.sYakuNm2, Me(oOrU & MSD.sYakuNm2))
                        DictVal.Add(MSD.sSikakuNm1, Me(oOrU & MSD.sSikakuNm1))
                        DictVal.Add(MSD.sSikakuNm2, Me(oOrU & MSD.sSikakuNm2))
                        DictVal.Add(MSD.sKeitai, Me(oOrU & MSD.sKeitai))

                        DictVal.Add(MSD.sKeitai2, Me(oOrU & MSD.sKeitai2))
                        DictVal.Add(MSD.sKeitai3, Me(oOrU & MSD.sKeitai3))
                        DictVal.Add(MSD.sPasoID, Me(oOrU & MSD.sPasoID))
                        DictVal.Add(MSD.sEmail, Me(oOrU & MSD.sEmail))

                        DictVal.Add(MSD.sEmail2, Me(oOrU & MSD.sEmail2))
                        DictVal.Add(MSD.sEmail3, Me(oOrU & MSD.sEmail3))
                        DictVal.Add(MSD.sVmail, Me(oOrU & MSD.sVmail))
                        DictVal.Add(MSD.sURL, Me(oOrU & MSD.sURL))
                        DictVal.Add(MSD.sAddressNm1, Me(oOrU & MSD.sAddressNm1))
                        DictVal.Add(MSD.sYubin1, Me(oOrU & MSD.sYubin1))

                        DictVal.Add(MSD.sAddressA1, Me(oOrU & MSD.sAddressA1))
                        DictVal.Add(MSD.sAddressB1, Me(oOrU & MSD.sAddressB1))
                        DictVal.Add(MSD.sAddressC1, Me(oOrU & MSD.sAddressC1))

                        DictVal.Add(MSD.sTelA1, Me(oOrU & MSD.sTelA1))
                        DictVal.Add(MSD.sTelB1, Me(oOrU & MSD.sTelB1))

                        DictVal.Add(MSD.sFax1, Me(oOrU & MSD.sFax1))

                        DictVal.Add(MSD.sTelFaxD1, Me(oOrU & MSD.sTelFaxD1))
                        DictVal.Add(MSD.sTelFaxE1, Me(oOrU & MSD.sTelFaxE1))
                        DictVal.Add(MSD.sTelFaxF1, Me(oOrU & MSD.sTelFaxF1))
                        DictVal.Add(MSD.sAddressNm2, Me(oOrU & MSD.sAddressNm2))
                        DictVal.Add(MSD.sYubin2, Me(oOrU & MSD.sYubin2))

                        DictVal.Add(MSD.sAddressA2, Me(oOrU & MSD.sAddressA2))
                        DictVal.Add(MSD.sAddressB2, Me(oOrU & MSD.sAddressB2))
                        DictVal.Add(MSD.sAddressC2, Me(oOrU & MSD.sAddressC2))

                        DictVal.Add(MSD.sTelA2, Me(oOrU & MSD.sTelA2))
                        DictVal.Add(MSD.sTelB2, Me(oOrU & MSD.sTelB2))
                        DictVal.Add(MSD.sFax2, Me(oOrU & MSD.sFax2))

                        DictVal.Add(MSD.sTelFaxD2, Me(oOrU & MSD.sTelFaxD2))
                        DictVal.Add(MSD.sTelFaxE2, Me(oOrU & MSD.sTelFaxE2))
                        DictVal.Add(MSD.sTelFaxF2, Me(oOrU & MSD.sTelFaxF2))
                        DictVal.Add(MSD.sAddressNm3, Me(oOrU & MSD.sAddressNm3))
                        DictVal.Add(MSD.sYubin3, Me(oOrU & MSD.sYubin3))
                        DictVal.Add(MSD.sAddressA3, Me(oOrU & MSD.sAddressA3))
                        DictVal.Add(MSD.sAddressB3, Me(oOrU & MSD.sAddressB3))

                        DictVal.Add(MSD.sAddressC3, Me(oOrU & MSD.sAddressC3))
                        DictVal.Add(MSD.sTelA3, Me(oOrU & MSD.sTelA3))
                        DictVal.Add(MSD.sTelB3, Me(oOrU & MSD.sTelB3))
                        DictVal.Add(MSD.sFax3, Me(oOrU & MSD.sFax3))
                        DictVal.Add(MSD.sTelFaxD3, Me(oOrU & MSD.sTelFaxD3))
                        DictVal.Add(MSD.sTelFaxE3, Me(oOrU & MSD.sTelFaxE3))
                        DictVal.Add(MSD.sTelFaxF3, Me(oOrU & MSD.sTelFaxF3))

                        DictVal.Add(MSD.sFree1, Me(oOrU & MSD.sFree1))
                        DictVal.Add(MSD.sFree2, Me(oOrU & MSD.sFree2))
                        DictVal.Add(MSD.sFree3, Me(oOrU & MSD.sFree3))
                        DictVal.Add(MSD.sFree4, Me(oOrU & MSD.sFree4))
                        DictVal.Add(MSD.sFree5, Me(oOrU & MSD.sFree5))
                        DictVal.Add(MSD.sFree6, Me(oOrU & MSD.sFree6))
                        DictVal.Add(MSD.sFree7, Me(oOrU & MSD.sFree7))
                        DictVal.Add(MSD.sFree8, Me(oOrU & MSD.sFree8))
                        DictVal.Add(MSD.sFree9, Me(oOrU & MSD.sFree9))
                        DictVal.Add(MSD.sFree10, Me(oOrU & MSD.sFree10))
                        ' Order status comes from the stored row, not the form, so this screen
                        ' never changes it.
                        DictVal.Add(MSD.lOrderStatus, oMSDTable.TableValue.Rows(0)(MSD.lOrderStatus))
                        ' This is the time captured once at the start of mainProc.
                        DictVal.Add(MSD.dSCDAY, NowDay)

                        ' The new row follows the table's own schema, and only columns whose name
                        ' is a DictVal key are set. CTypeDynamic converts each value to the column
                        ' type, for example "1" to an integer. A value that cannot convert throws
                        ' into the Catch below.
                        Dim rw As DataRow = oMSDTable.TableValue.NewRow
                        For Each col As DataColumn In oMSDTable.TableValue.Columns
                            If DictVal.Keys.Contains(col.ToString) Then
                                rw(col) = CTypeDynamic(DictVal(col.ToString), col.DataType)
                            End If
                        Next
                        ' Clearing first leaves only the new row in TableValue, so DBUpdate sees
                        ' just this side of this record.
                        oMSDTable.TableValue.Rows.Clear()
                        oMSDTable.TableValue.Rows.Add(rw)
                        ' Every DBUpdate overwrites UpdateFlg. Since any False exits at once,
                        ' reaching the end of the loop means each update returned True.
                        UpdateFlg = oMSDTable.DBUpdate("", IIf(space.ToLower = "true", True, False), Nothing, True, True)
                        If UpdateFlg = False Then
                            ' The Exit Sub below leads to Finally, which rolls back the whole
                            ' batch and shows Error002.
                            clsLog.Debug("項目置換処理に失敗しました。")
                            MSG = "%ItemChange_Register_Msg_Error002%"
                            Exit Sub
                        End If
                    Next
                Next
            Catch ex As Exception
                ' Any exception, such as a failed type conversion or an index past a shorter list,
                ' sets Error002; Finally rolls back before it propagates.
                UpdateFlg = False
                MSG = "%ItemChange_Register_Msg_Error002%"
                Throw ex
            Finally

                ' On success the fixed Info001 message is shown; on failure the message chosen at
                ' the exit point is shown.
                If UpdateFlg Then
                    'COMMITが成功
                    oMSDTable.DBCommit()
                    setMSG("%ItemChange_Register_Msg_Info001%")
                Else
                    'uPDateに失敗　ROLLBACK
                    oMSDTable.DBRollBack()
                    setMSG(MSG)
                End If

                ' setValue runs on every outcome, including the rethrow path, so the search
                ' parameters always go back into the page.
                setValue()
                clsLog.Debug("mainProc end")

            End Try
        End If
    End Sub

    '   入力規制チェック
    Public Function CheckWhereValue() As Boolean
        ' Returns True only when all five lists are non-blank and contain no blank entry. The
        ' first three lists must also index up to the longest list's length. Any Exit Function
        ' leaves the False set below.
        clsLog.Debug("START")

        'デフォルトでfalse
        CheckWhereValue = False

        ' Only the organisation and sSyainNo lists are filtered here; each sMeishiNo entry is
        ' filtered inside the lookup loop.
        Dim ssOrgaID As String = Me("sOrgaIDList")
        Dim ssSyainNo As String = Me("sSyainNoList")
        Dim ssMeishiNo As String = Me("sMeishiNoList")
        Dim slPrintSide As String = Me("lPrintSideList")
        Dim slKigawariList As String = Me("lKigawariList")

        Dim arryOrganID() As String
        Dim arrySyainNo() As String
        Dim arryMeishiNo() As String
        Dim arryPrintSide() As String
        Dim arrys_MSD_Status() As String

        'SQLインジェクション対策
        ssOrgaID = clsCommon.sqlStrFilter(ssOrgaID, False)
        ssSyainNo = clsCommon.sqlStrFilter(ssSyainNo, False)

        clsLog.Debug("ssOrgaID=" & ssOrgaID)
        clsLog.Debug("ssSyainNo=" & ssSyainNo)
        clsLog.Debug("ssMeishiNo=" & ssMeishiNo)
        clsLog.Debug("slPrintSide=" & slPrintSide)
        clsLog.Debug("slKigawariList=" & slKigawariList)

        If Trim(ssOrgaID) = "" Then
            clsLog.Debug("Input Value Error ssOrgaID")
            Exit Function
        End If

        If Trim(ssSyainNo) = "" Then
            clsLog.Debug("Input Value Error ssSyainNo")
            Exit Function
        End If

        If Trim(ssMeishiNo) = "" Then
            clsLog.Debug("Input Value Error ssMeishiNo")
            Exit Function
        End If

        If Trim(slPrintSide) = "" Then
            clsLog.Debug("Input Value Error slPrintSide")
            Exit Function
        End If

        If Trim(slKigawariList) = "" Then
            clsLog.Debug("Input Value Error sMSD_Status")
            Exit Function
        End If

        ' Split keeps empty pieces, so "A,,B" gives three entries and the middle one fails the
        ' blank check below; a trailing comma as in "A,B," fails the same way.
        arryOrganID = Split(ssOrgaID, ",")
        arrySyainNo = Split(ssSyainNo, ",")
        arryMeishiNo = Split(ssMeishiNo, ",")
        arryPrintSide = Split(slPrintSide, ",")
        arrys_MSD_Status = Split(slKigawariList, ",")

        '   キー構成部分のが生成が等しいかをチェック
        Dim i As Long = 0
        'Key Check
        For i = 0 To arryOrganID.Length - 1
            If Trim(arryOrganID(i)) = "" Then
                clsLog.Debug("Input Value Error " & arryOrganID(i))
                Exit Function
            End If
        Next

        For i = 0 To arrySyainNo.Length - 1
            If Trim(arrySyainNo(i)) = "" Then
                clsLog.Debug("Input Value Error " & arrySyainNo(i))
                Exit Function
            End If
        Next

        For i = 0 To arryMeishiNo.Length - 1
            If Trim(arryMeishiNo(i)) = "" Then
                clsLog.Debug("Input Value Error " & arryMeishiNo(i))
                Exit Function
            End If
        Next

        For i = 0 To arryPrintSide.Length - 1
            If Trim(arryPrintSide(i)) = "" Then
                clsLog.Debug("Input Value Error " & arryPrintSide(i))
                Exit Function
            End If
        Next

        For i = 0 To arrys_MSD_Status.Length - 1
            If Trim(arrys_MSD_Status(i)) = "" Then
                clsLog.Debug("Input Value Error " & arrys_MSD_Status(i))
                Exit Function
            End If
        Next


        Dim lnCntPageMax As Integer = 0
        Dim lnCntSelectCount As Integer = 0
        Dim lnCntWhereCount As Integer = 0

        '取得した件数カウント
        lnCntSelectCount = arryOrganID.Length

        If arrySyainNo.Length > lnCntSelectCount Then
            lnCntSelectCount = arrySyainNo.Length
        End If

        If arryMeishiNo.Length > lnCntSelectCount Then
            lnCntSelectCount = arryMeishiNo.Length
        End If

        If arryPrintSide.Length > lnCntSelectCount Then
            lnCntSelectCount = arryPrintSide.Length
        End If

        If arrys_MSD_Status.Length > lnCntSelectCount Then
            lnCntSelectCount = arrys_MSD_Status.Length
        End If

        Dim oMSD As New clsMSDTable("", Me.DBConnection)
        lnCntWhereCount = 0

        Try
            Dim lnCnt As Long = 0
            ' Each lookup asks for side 0 with lKigawari 0, whatever lKigawariList holds. With the
            ' lengths 2, 2, 3 example, index 2 reads past arryOrganID, and the Catch returns
            ' False.
            For lnCnt = 0 To lnCntSelectCount - 1

                Dim sWhere As String = ""

                sWhere = "MSD.sOrgaID='" & arryOrganID(lnCnt) & "'"
                sWhere &= " and MSD.sSyainNo='" & arrySyainNo(lnCnt) & "'"
                sWhere &= " and MSD.sMeishiNo='" & clsCommon.sqlStrFilter(arryMeishiNo(lnCnt), False) & "'"
                sWhere &= " and MSD.lPrintSide=0"
                sWhere &= " and MSD.lKigawari=0"

                ' This counts how many keys already have a side-0 row; it is compared with the
                ' list length below.
                If oMSD.DBSelectCount(sWhere, True) > 0 Then
                    lnCntWhereCount += 1
                End If
            Next
        Catch ex As Exception
            clsLog.Debug("Error Get MSD " & ex.Message)
            Exit Function
        End Try

        oMSD = Nothing

        clsLog.Debug("delete count check Start")

        clsLog.Debug("iPageMax  =" & lnCntPageMax)
        clsLog.Debug("iSelectCnt=" & lnCntSelectCount)
        clsLog.Debug("iWhereCnt =" & lnCntWhereCount)

        If lnCntWhereCount > lnCntSelectCount Then
            clsLog.Debug("count error[iWhereCnt=" & lnCntWhereCount & "][iSelectCnt=" & lnCntSelectCount & "]")
            Exit Function
        End If
        clsLog.Debug("delete count check E n d")
        clsLog.Debug("delete count check No problem")

        'normal end
        CheckWhereValue = True
        clsLog.Debug("E N D")
    End Function

    '   描画
    Protected Sub setValue()
        ' Writes the request's search parameters back into the result template, HTML-encoded,
        ' along with fixed page names for %back_URL_List% and %backPage_search%.
        clsLog.Debug("setValue start")

        '   パラメータの取得

        Dim sSyainNo As String = Me("parmSyainNo")

        Dim sMSD1 As String = Me("selMSD1")
        Dim sMSD2 As String = Me("selMSD2")
        Dim sMSD3 As String = Me("selMSD3")
        Dim sMSD4 As String = Me("selMSD4")
        Dim sMSD5 As String = Me("selMSD5")
        Dim txtMSD1 As String = Me("txtMSD1")
        Dim txtMSD2 As String = Me("txtMSD2")
        Dim txtMSD3 As String = Me("txtMSD3")
        Dim txtMSD4 As String = Me("txtMSD4")
        Dim txtMSD5 As String = Me("txtMSD5")
        Dim lKigawari As String = Me("paramKigawari")

        ' Each value is encoded before substitution, so a parameter such as "<b>" lands in the
        ' page as "&lt;b&gt;".
        setReplace_Value("%sSyainNo%", System.Web.HttpUtility.HtmlEncode(sSyainNo))
        setReplace_Value("%SELMSD1Value%", System.Web.HttpUtility.HtmlEncode(sMSD1))
        setReplace_Value("%SELMSD2Value%", System.Web.HttpUtility.HtmlEncode(sMSD2))
        setReplace_Value("%SELMSD3Value%", System.Web.HttpUtility.HtmlEncode(sMSD3))
        setReplace_Value("%SELMSD4Value%", System.Web.HttpUtility.HtmlEncode(sMSD4))
        setReplace_Value("%SELMSD5Value%", System.Web.HttpUtility.HtmlEncode(sMSD5))
        setReplace_Value("%TXTMSD1Value%", System.Net.WebUtility.HtmlEncode(txtMSD1))
        setReplace_Value("%TXTMSD2Value%", System.Net.WebUtility.HtmlEncode(txtMSD2))
        setReplace_Value("%TXTMSD3Value%", System.Net.WebUtility.HtmlEncode(txtMSD3))
        setReplace_Value("%TXTMSD4Value%", System.Net.WebUtility.HtmlEncode(txtMSD4))
        setReplace_Value("%TXTMSD5Value%", System.Net.WebUtility.HtmlEncode(txtMSD5))
        setReplace_Value("%lKigawari%", System.Web.HttpUtility.HtmlEncode(lKigawari))
        setReplace_Value("%back_URL_List%", "ItemChange_List.aspx")
        setReplace_Value("%backPage_search%", "ItemChange_Search.aspx")

        clsLog.Debug("setValue end")

    End Sub


    ''' <summary>
    ''' The same fixed script string is returned for every request and outcome of this page.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String

        Return "ButtonProc(1)"

    End Function


End Class
