''' <summary>
''' Handles deletion of quotation records. result_initProc applies the mobile and competence gates
''' and gives the page base the search page, the list page and the hidden fields from
''' makeHiddenString. CheckWhereValue accepts the posted sOrgaID and lID lists only when the
''' database holds exactly as many matching rows as the longer list has entries. After the base
''' delete succeeds, delete_MainProc regenerates the Genko master script and then the edit input
''' form, stopping at the first failure.
''' </summary>
Public Class Quotation_Delete
    Inherits Delete_PageBase

    Public Overrides Sub result_initProc()

        Dim bcError As Boolean = False
        If isMobile() Then
            mobileError()
        Else
            bcError = False
            Try
                ' Competence 0, 1 and 4 are refused, and 2 and 5 also need the quotation flag to
                ' be "1". Other numbers pass, and a non-numeric value is refused.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        bcError = True
                    Case 1
                        bcError = True
                    Case 2, 5
                        If Not dc_loginOGM(OGM.iQuotationFlg).Equals("1") Then
                            bcError = True
                        End If
                    Case 4
                        bcError = True
                End Select
            Catch ex As Exception
                bcError = True
            End Try

            If bcError Then
                notCompetenceError()
            End If
            Call set_PageDataProc("Quotation_Search.aspx ", "Quotation_List.aspx", "%Quotation_Master_Title%", makeHiddenString())
        End If
    End Sub

    Protected Function makeHiddenString() As String
        clsLog.Debug("makeHiddenString start", Nothing)
        clsLog.Debug("keySide = " & Me.Item("keySide"), Nothing)
        clsLog.Debug("keyType = " & Me.Item("keyType"), Nothing)
        clsLog.Debug("keyText = " & Me.Item("keyText"), Nothing)
        clsLog.Debug("keyDisplay = " & Me.Item("keyDisplay"), Nothing)

        Dim result As String
        Dim setData As String = String.Empty
        'ボタン押下時に、各ホームページに渡す値を設定
        setData = "<input type=""hidden"" name=""iSide"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keySide")) & """ />" & vbCrLf
        setData &= "<input type=""hidden"" name=""sType"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keyType")) & """ />" & vbCrLf
        setData &= "<input type=""hidden"" name=""sText"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keyText")) & """ />" & vbCrLf
        setData &= "<input type=""hidden"" name=""sDisplay"" value=""" & System.Net.WebUtility.HtmlEncode(Me.Item("keyDisplay")) & """ />" & vbCrLf

        result = setData

        clsLog.Debug("makeHiddenString end", Nothing)
        Return result
    End Function


    Public Overrides Sub setTableName()
        tableName = QuotationTable.tableName
    End Sub


    Public Overrides Function delete_MainProc() As Boolean
        clsLog.Debug("delete_MainProc start", Nothing)
        Dim result As Boolean = MyBase.delete_MainProc()
        ' Each follow-up step runs only if every earlier step succeeded. The first failure sets
        ' its message token and makes the method return False.
        If result Then
            If Not clsCommon.lf_MakeGenkoMasterJS(_dc_loginOGM(OGM.sOrgaID), DBConnection) Then
                setMSG("%Quotation_Msg_Err001%")
                result = False
            End If
        End If

        If result Then
            Dim mefc As New clsMakeEditInputForm(_dc_loginOGM(OGM.sOrgaID), "", DBConnection)
            If mefc.makeInputFormMain(DBConnection) = False Then
                setMSG("%Quotation_Msg_Err002%")
                result = False
            End If
        End If

        clsLog.Debug("delete_MainProc end", Nothing)
        Return result
    End Function

    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START", Nothing)
        Dim result As Boolean = False

        ' Where句を作成する元情報を取得
        Dim strWherePK_0 As String = Me.Item(QuotationTable.sOrgaID)
        Dim strWherePK_1 As String = Me.Item(QuotationTable.lID)

        clsLog.Debug(QuotationTable.sOrgaID & "=" & strWherePK_0, Nothing)
        clsLog.Debug(QuotationTable.lID & "=" & strWherePK_1, Nothing)

        ' Exit Function returns result, which is still False, so any empty input fails the check.
        If Trim(strWherePK_0) = "" Then
            clsLog.Debug("Input Value Error " & QuotationTable.sOrgaID, Nothing)
            Exit Function
        End If

        If Trim(strWherePK_1) = "" Then
            clsLog.Debug("Input Value Error " & QuotationTable.lID, Nothing)
            Exit Function
        End If

        ' Both keys may hold comma-separated lists. For example, sOrgaID "A" and lID "3,7" split
        ' into 1 part and 2 parts.
        Dim usValueSplit As String() = Split(strWherePK_0, ",")
        Dim lngValueSplit As String() = Split(strWherePK_1, ",")

        Dim ci As Long = 0

        'チェック
        For ci = 0 To CType(usValueSplit.Length - 1, Long)
            If Trim(usValueSplit(ci)) = "" Then
                clsLog.Debug("Input Value Error " & usValueSplit(ci), Nothing)
                Exit Function
            End If
        Next
        For ci = 0 To CType(lngValueSplit.Length - 1, Long)
            If Trim(lngValueSplit(ci)) = "" Then
                clsLog.Debug("Input Value Error " & lngValueSplit(ci), Nothing)
                Exit Function
            End If
        Next

        ' The expected row count is the length of the longer list, which is 2 in the example
        ' above.
        Dim iCount As Integer = usValueSplit.Length
        If lngValueSplit.Length > iCount Then
            iCount = lngValueSplit.Length
        End If

        dbValue = New clsDataTable(QuotationTable.tableName, DBConnection)

        sWhere = dbPK2whereA(dbValue)

        ' Counts the rows that match the where clause built from the primary key values. The check
        ' passes only when exactly iCount rows exist, so a missing match or an extra match fails
        ' it.
        Dim DTCount As Integer = dbValue.DBSelectCount(sWhere, True)
        dbValue = Nothing
        If DTCount <> iCount Then
            clsLog.Debug("Input Value Error Count " & DTCount & "<>" & iCount, Nothing)
            Exit Function
        End If
        'エラーが無ければOK。

        result = True

        clsLog.Debug("E N D", Nothing)

        Return result
    End Function
End Class
