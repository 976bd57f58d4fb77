''' <summary>
''' Serves the delete page for the AutoInsert table on top of Delete_PageBase. result_initProc
''' rejects mobile clients, then calls notCompetenceError for competence 0, 1 or 4, for an
''' unparsable value or lookup failure, and for 2 or 5 unless the organisation's iAutoInsertFlg is
''' "1". It then passes the search page, list page, title token and hidden fields to
''' set_PageDataProc. setTableName points the base class at AutoInsert.tableName.
''' </summary>
Public Class AutoInsert_Delete
    Inherits Delete_PageBase

    Public Overrides Sub result_initProc()
        'モバイルからのコメントであればモバイルエラーに飛ばす
        If isMobile() Then mobileError() : Exit Sub

        '管理者権限の確認
        Dim bError As Boolean = False
        Try
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0                                          'SysAdmin
                    bError = True

                Case 1                                          '管理者はNG
                    bError = True
                Case 2, 5                                       '組織管理者は条件付NG
                    If Not dc_loginOGM(OGM.iAutoInsertFlg).Equals("1") Then
                        bError = True
                    End If

                Case 4                                          '一般利用者はNG
                    bError = True

            End Select
        Catch ex As Exception
            bError = True
        End Try

        If bError Then notCompetenceError()

        set_PageDataProc("AutoInsert_Search.aspx ", "AutoInsert_List.aspx", "%AutoInsert_Master_Title%", makeHiddenString())
        Exit Sub
    End Sub


    ''//20180426
    Protected Function makeHiddenString() As String
        Dim sResult As String = String.Empty
        ' Carries the current mode, database names and conversion values forward, HTML-encoded.
        sResult = "<input type=""hidden"" name=""lMode"" value=""" & Net.WebUtility.HtmlEncode(Me("lMode")) & """ />" & vbCrLf
        sResult &= "<input type=""hidden"" name=""sDBName"" value=""" & Net.WebUtility.HtmlEncode(Me("sDBName")) & """ />" & vbCrLf
        sResult &= "<input type=""hidden"" name=""txtBeforeConvert"" value=""" & Net.WebUtility.HtmlEncode(Me("txtBeforeConvert")) & """ />" & vbCrLf
        sResult &= "<input type=""hidden"" name=""sUpdateDBName"" value=""" & Net.WebUtility.HtmlEncode(Me("sUpdateDBName")) & """ />" & vbCrLf
        sResult &= "<input type=""hidden"" name=""txtAfterConvert"" value=""" & Net.WebUtility.HtmlEncode(Me("txtAfterConvert")) & """ />" & vbCrLf
        Return sResult
    End Function

    Public Overrides Sub setTableName()
        Me.tableName = AutoInsert.tableName
    End Sub
End Class
