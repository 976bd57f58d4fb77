' Regenerates the input forms and several master JavaScript files for every organization whose
' sOrgaID is not '0', 100 organizations per request. Each request reads its start offset from the
' posted Count value and processes only the rows in that window. While rows remain, it emits a
' hidden form and a submit script that post the next offset back to this page.
Imports RENNOVIA.com
Public Class MakeInputForm_AllGen
    Inherits Result_PageBase
    Public Overrides Sub mainProc()
        HTMLFileName = "dummy.html"
        Dim strFormSubmit As String = ""

        Dim strOrgaID As String = _dc_loginADM("sOrgaID")

        CheckProductionSide(strOrgaID, Response)

        ' result_initProc replaces the dummy.html name set above with the result template and sets
        ' the title and back-page data.
        result_initProc()
        Dim dtOGM As clsDataTable

        clsLog.Debug("全画面入力画面カスタマイズ実行")
        Try
            dtOGM = New clsDataTable(tableNameList.OGM, DBConnection)
            ' Rows are ordered by sOrgaID. Successive requests therefore map the same offsets to
            ' the same organizations while the table is unchanged.
            dtOGM.DBSelect(OGM.sOrgaID & " <> '0'", "sOrgaID", "", Nothing, 0, True)

            Dim lCount As Integer = 100 ' １画面で生成できる件数
            Dim lTo As Integer = 0 ' 開始
            Dim lFrom As Integer = 0 ' 開始
            Dim lNum As Integer = lFrom + lCount - 1     ' 表示する最後の行まで

            Dim RequestCount As String = Me("Count")

            If RequestCount <> "" Then
                ' A posted Count of 200 makes the window rows 200 to 299. CInt throws on
                ' non-numeric text, and the Catch turns that into Error001.
                lFrom = CInt(RequestCount)
                lNum = lFrom + lCount - 1
            End If


            For Each dr As DataRow In dtOGM.tableValue.Rows
                ' lTo counts every row, so rows outside the window are skipped but still advance
                ' the index.
                If ((lTo >= lFrom) And (lTo <= lNum)) Then
                    Dim OrgaID As String = dr(OGM.sOrgaID).ToString
                    clsLog.Debug("企業:" & OrgaID & "画面生成")

                    Dim obj As clsMakeEditInputForm

                    ' A separate form builder is created for each of the two PrintSide values, and
                    ' each builds its form with makeInputFormMain.
                    obj = New clsMakeEditInputForm(OrgaID, (clsCommon.PrintSide.Omote), DBConnection)
                    obj.makeInputFormMain(DBConnection)
                    clsLog.Debug("表面完了")

                    obj = New clsMakeEditInputForm(OrgaID, (clsCommon.PrintSide.Ura), DBConnection)
                    obj.makeInputFormMain(DBConnection)
                    clsLog.Debug("裏面完了")
                    clsLog.Debug("住所マスタJS生成")
                    clsWebCommon.create_js_AddMaster(OrgaID, (clsCommon.PrintSide.Omote))
                    clsWebCommon.create_js_AddMaster(OrgaID, (clsCommon.PrintSide.Ura))
                    clsLog.Debug("引用マスタJS生成")
                    clsCommon.lf_MakeGenkoMasterJS(OrgaID, DBConnection)

                    clsLog.Debug("配送先マスタJS生成")
                    clsWebCommon.create_js_Haiso(OrgaID, True)

                    ' This file is produced only when the setting's value is exactly "ON".
                    If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                        clsCommon.lf_MakeKyotenMasterMYJS(OrgaID, DBConnection)
                    End If
                End If
                lTo = lTo + 1
            Next

            ' With 250 companies, lNum 99 and 199 post again and lNum 299 ends the run. With
            ' exactly 100 companies lNum 99 covers the last row and the run ends.
            If lNum + 1 >= dtOGM.tableValue.Rows.Count Then
                clsLog.Debug("全画面変更成功")
                setMSG("%MakeInputForm_FormMake_Msg_Success%")
            Else
                clsLog.Debug("残りあり")
                Dim MsgOnLoad As String = ""
                MsgOnLoad &= "<form method=""POST"" name=""frm"" action=""MakeInputForm_AllGen.aspx"">" & vbCrLf
                ' The hidden Count carries lNum + 1 (for example, 100 after the first batch). That
                ' value becomes lFrom on the next post.
                MsgOnLoad &= "<Input type=""hidden"" name=""Count"" value=""" & lNum + 1 & """>" & vbCrLf
                MsgOnLoad &= "</form>" & vbCrLf
                MsgOnLoad &= lFrom + 1 & "～" & lNum + 1 & "社までの入力画面の生成が完了しました。<BR>" & vbCrLf
                MsgOnLoad &= "全社数：" & dtOGM.tableValue.Rows.Count & "<BR><BR>" & vbCrLf
                MsgOnLoad &= "続いて" & lNum + 2 & "社以降の入力画面の生成を行います。" & vbCrLf

                ' strFormSubmit stays empty on completion or error, so %FormSubmit% triggers an
                ' automatic post only when rows remain.
                strFormSubmit = "document.frm.submit();"
                setMSG(MsgOnLoad)

            End If
        Catch ex As Exception
            clsLog.Err("失敗")
            setMSG("%MakeInputForm_FormMake_Msg_Error001%")
        End Try

        setReplace_Value("%FormSubmit%", strFormSubmit)
    End Sub
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function
    Public Overrides Sub result_initProc()
        HTMLFileName = "MakeInputForm_FormMakeResult.html"
        setTitle("%MakeInputForm_FormMake_Title%")
        set_PageDataProc("selectorga.aspx?md=7", "", "", "")
    End Sub
    Public Overrides Sub setTableName()
        tableName = "MakeInputForm"
    End Sub

End Class
