''' <summary>
''' Runs the delete screen for KyotenMasterMY rows. result_initProc rejects mobile clients and
''' checks the user's competence level. It then passes the search and list page names, the title
''' placeholder and hidden fields to the base class. CheckWhereValue validates the posted
''' organization and base-code keys. delete_MainProc runs the base delete and then rebuilds the
''' base-list JS for the login organization.
''' </summary>
Public Class KyotenMasterMY_Delete
    Inherits Delete_PageBase

    ''' <summary>
    ''' [I/F]唯一の派生元をオーバーライドする形で処理を定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        If isMobile() Then
            mobileError()
        Else
            '----------------------
            '権限チェック
            '----------------------
            Dim error_flg As Boolean = False
            '社員権限チェック 20110420
            Try
                ' Only competence values 2, 3 and 5 pass. A missing or non-numeric value makes
                ' Integer.Parse throw, and the Catch treats that as a denial too.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 2, 3, 5
                        ' 2…OK, 3…OK, 5…OK
                    Case Else
                        '上記以外はエラー
                        error_flg = True
                End Select
            Catch ex As Exception
                '例外が発生した場合もエラー
                error_flg = True
            End Try

            If error_flg Then
                notCompetenceError()
            End If

            ' The hidden string carries the original search code and name, so the search screen
            ' can restore its conditions after the delete.
            set_PageDataProc("KyotenMasterMY_Search.aspx ", "KyotenMasterMY_List.aspx", "%KyotenMaster_Master_Title%", makeHiddenString())
        End If
    End Sub

    ''' <summary>
    ''' 補助HTML生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function makeHiddenString() As String

        clsLog.Debug("makeHiddenString start")

        '隠し項目
        clsLog.Debug("keyKyotenCode = " & Me("keyKyotenCode"))
        clsLog.Debug("keyKyotenName = " & Me("keyKyotenName"))
        Dim sHidden As String = String.Empty
        ' Both values are HTML-encoded so that quotes or angle brackets in the posted text cannot
        ' close the value attribute.
        sHidden = "<input type=""hidden"" name=""sKyotenCode"" value=""" & Net.WebUtility.HtmlEncode(Me("keyKyotenCode")) & """ />" & vbCrLf
        sHidden &= "<input type=""hidden"" name=""sKyotenName"" value=""" & Net.WebUtility.HtmlEncode(Me("keyKyotenName")) & """ />" & vbCrLf

        makeHiddenString = sHidden
        clsLog.Debug("makeHiddenString end")
    End Function

    Public Overrides Sub setTableName()
        tableName = KyotenMasterMYTable.tableName
    End Sub

    ''' <summary>
    ''' 下部の[削除]押下時DB処理(オーバーライド)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function delete_MainProc() As Boolean
        clsLog.Debug("delete_MainProc start")
        Dim bolRet As Boolean = MyBase.delete_MainProc()
        ' The JS file is rebuilt only after the base delete succeeds. If the rebuild fails, the
        ' result becomes False with message Err001, even though the base delete has already run.
        If bolRet = True Then
            '拠点JS作成
            If clsCommon.lf_MakeKyotenMasterMYJS(_dc_loginOGM(OGM.sOrgaID), DBConnection) = False Then
                setMSG("%KyotenMaster_Msg_Err001%")
                bolRet = False
            End If
        End If
        clsLog.Debug("delete_MainProc end")
        Return bolRet
    End Function

    Public Overrides Function CheckWhereValue() As Boolean
        clsLog.Debug("START")
        CheckWhereValue = False
        'POSTされたキー値を取得してWhere句に使用。
        'POSTデータなし、キー項目齟齬はエラー終了
        Dim sOrgaID As String = Me(KyotenMasterMYTable.sOrgaID)
        Dim sKyotenCode As String = Me(KyotenMasterMYTable.sKyotenCode)

        clsLog.Debug(KyotenMasterMYTable.sOrgaID & "=" & sOrgaID)
        clsLog.Debug(KyotenMasterMYTable.sKyotenCode & "=" & sKyotenCode)

        ' A blank or whitespace-only key returns False at once, because CheckWhereValue starts out
        ' False.
        If Trim(sOrgaID) = "" Then
            clsLog.Debug("Input Value Error " & KyotenMasterMYTable.sOrgaID)
            Exit Function
        End If
        If Trim(sKyotenCode) = "" Then
            clsLog.Debug("Input Value Error " & KyotenMasterMYTable.sKyotenCode)
            Exit Function
        End If

        ' Several rows can be posted as comma-separated lists. For example, "A,,B" splits into
        ' three elements, and the blank middle one makes the method return False. The two lists
        ' are checked separately, so their lengths are not compared.
        Dim sOrgaIDS As String() = Split(sOrgaID, ",")
        Dim sKyotenCodes As String() = Split(sKyotenCode, ",")
        Dim iKaisu As Int64 = 0
        For iKaisu = 0 To sOrgaIDS.Length - 1
            If Trim(sOrgaIDS(iKaisu)) = "" Then
                clsLog.Debug("Input Value Error " & sOrgaIDS(iKaisu))
                Exit Function
            End If
        Next
        For iKaisu = 0 To sKyotenCodes.Length - 1
            If Trim(sKyotenCodes(iKaisu)) = "" Then
                clsLog.Debug("Input Value Error " & sKyotenCodes(iKaisu))
                Exit Function
            End If
        Next
        CheckWhereValue = True
        clsLog.Debug("E N D")
    End Function

End Class
