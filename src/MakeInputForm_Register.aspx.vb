Imports System.Collections.Generic
Imports System.Web

Public Class MakeInputForm_Register
    Inherits Master_PageBase
    ''' <summary>
    ''' Turns the submitted values into one record per form item and saves them. Each
    ''' comma-separated browserData value is split, with position i going into record i. Defaults
    ''' are then filled per record, the list is written with DBUpdate, and the user is sent to the
    ''' edit page or to an error page.
    ''' </summary>
    Public Overrides Sub mainProc()
        '出力先のプリンタ側名取得
        Dim sPrinterSideName As String = _dc_loginADM(ADM.sOrgaID)
        CheckProductionSide(sPrinterSideName, Response)

        '登録値
        Dim oMainRecord As List(Of Dictionary(Of String, String)) = New List(Of Dictionary(Of String, String))

        ' セッションから値を取り出し
        For Each sKey As String In Me.browserData.Keys
            ' 値に「,」を含むかどうかで判断
            If Me(sKey).Contains(",") Then
                '入力形式の項目の為「,」で分割
                Dim gameInputForms As List(Of String) = New List(Of String)
                ' Example: sColumn "a,b" and ippan "1,0" give two records, {sColumn=a,
                ' readOnlyType=1} and {sColumn=b, readOnlyType=0}. Values without a comma are not
                ' copied into any record.
                gameInputForms.AddRange(Me(sKey).Split(","c))
                Dim index As Integer = 0
                For Each gameInputForm In gameInputForms
                    'index数がリストカウントを超えている場合リスト作成
                    If Not (oMainRecord.Count > index) Then
                        oMainRecord.Add(New Dictionary(Of String, String))
                    End If
                    Select Case sKey
                        ' ippan and shonin both feed readOnlyType through addreadOnlyType instead
                        ' of being stored under their own names.
                        Case "ippan", "shonin"
                            addreadOnlyType(oMainRecord(index), gameInputForm)
                        Case MakeInputForm.sViewName, MakeInputForm.sGroupName, MakeInputForm.exampleSentence
                            ' These three fields pass through clsCommon.decodeEscapeComma after
                            ' the split; all other keys are stored exactly as split.
                            oMainRecord(index).Add(sKey, clsCommon.decodeEscapeComma(gameInputForm))
                        Case Else
                            oMainRecord(index).Add(sKey, gameInputForm)
                    End Select
                    index += 1
                Next
            End If
        Next

        Dim cMakeInputForm As New clsDataTable(MakeInputForm.tableName, DBConnection)

        Dim dcMakeInputFormCondition As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' Existing rows for sOrgaID "0" and the first record's print side are loaded once to look
        ' up view names, so oMainRecord(0) must exist at this point.
        dcMakeInputFormCondition.Add(MakeInputForm.sOrgaID, "0")
        dcMakeInputFormCondition.Add(MakeInputForm.lPrintSide, oMainRecord(0).Item(MakeInputForm.lPrintSide))
        cMakeInputForm.DBSelect(cMakeInputForm.createWhere(dcMakeInputFormCondition))
        For Each dcMakeInputForm In oMainRecord
            '項目名が指定されていない場合、同じカラムの既存の項目名を使う
            Dim sColumn As String = dcMakeInputForm.Item(MakeInputForm.sColumn)
            Dim sViewName As String = dcMakeInputForm.Item(MakeInputForm.sViewName)
            If sViewName.Equals("") Then
                Dim row() As DataRow
                ' Single quotes are doubled because the value sits inside a DataTable.Select
                ' filter literal; the first matching row's sViewName is used.
                row = cMakeInputForm.TableValue.Select("sColumn = '" + sColumn.Replace("'", "''") + "'")
                If row.Count > 0 Then
                    dcMakeInputForm(MakeInputForm.sViewName) = CStr(row(0).Item(MakeInputForm.sViewName))
                End If
            End If
            Dim sGenkoType As String = dcMakeInputForm.Item(MakeInputForm.genkoType)
            Dim sItemType As String = dcMakeInputForm.Item(MakeInputForm.ItemType)
            Dim sInputType As String = dcMakeInputForm.Item(MakeInputForm.InputType)
            If (sItemType.Equals("0") And sInputType.Equals("3")) Then
                If sGenkoType.Equals("1") Then 'DDLでテキスト-テキストの場合、横幅、行数は0を設定
                    dcMakeInputForm(MakeInputForm.inputHan) = "0"
                    dcMakeInputForm(MakeInputForm.inputZen) = "0"
                End If
            End If
            'filterEditDdlFlgの処理
            If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdl).Equals("ON") Then
                ' With FilterEditDdl ON, a blank flag becomes 0. Genko types 1, 6 and 8 are forced
                ' to 0 only when FilterEditDdlSentakuOnly is also ON. Other types are forced to 0
                ' unless the column is sPartsSentaku1 to sPartsSentaku4, which keep the submitted
                ' value.
                If dcMakeInputForm.Item(MakeInputForm.filterEditDdlFlg).Equals("") Then
                    dcMakeInputForm.Item(MakeInputForm.filterEditDdlFlg) = CStr(0)
                End If
                If (sGenkoType.Equals("1") Or sGenkoType.Equals("6") Or sGenkoType.Equals("8")) Then
                    If clsSettingXML._dcXMLValue(ConfigKeys.FilterEditDdlSentakuOnly).Equals("ON") Then
                        dcMakeInputForm.Item(MakeInputForm.filterEditDdlFlg) = CStr(0)
                    End If
                Else
                    If (dcMakeInputForm.Item(MakeInputForm.sColumn).Equals("sPartsSentaku1") Or dcMakeInputForm.Item(MakeInputForm.sColumn).Equals("sPartsSentaku2") Or dcMakeInputForm.Item(MakeInputForm.sColumn).Equals("sPartsSentaku3") Or dcMakeInputForm.Item(MakeInputForm.sColumn).Equals("sPartsSentaku4")) Then
                        Continue For
                    End If
                    dcMakeInputForm.Item(MakeInputForm.filterEditDdlFlg) = CStr(0)
                End If
            End If
        Next
        Dim cMakeInputFormRegister = New clsDataTable(MakeInputForm.tableName, DBConnection)
        ' The records are copied into a clsDataTable and logged as CSV before the write.
        cMakeInputFormRegister = clsCommon.listDictionary2clsDataTable(oMainRecord, cMakeInputFormRegister)
        clsLog.Debug("登録する旧FGFの値 : " + vbCrLf + clsAboutCSV.DataTable2ExportCSV(cMakeInputFormRegister.TableValue))
        If cMakeInputFormRegister.DBUpdate() Then
            Dim nOrgaID As String = oMainRecord(0).Item(MakeInputForm.sOrgaID)
            Dim nPrintSide As String = oMainRecord(0).Item(MakeInputForm.lPrintSide)
            ' sOrgaID and lPrintSide from the first record select what the edit page opens.
            Dim sQueryString As String = "?sOrgaID=" & HttpUtility.UrlEncode(nOrgaID) & "&lPrintSide=" & nPrintSide
            clsLog.Debug("遷移時クエリ" & sQueryString)

            Response.Redirect("MakeInputForm_Edit.aspx" & sQueryString)
        Else
            Dim sParams As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' md=7 travels with the error page, whose return target is SelectOrga.aspx.
            sParams.Add("md", "7")
            clsLog.Err("アップデート文実行に失敗しました。")
            Response.Redirect(clsWebCommon.SendErrPage("%MakeInputForm_Register_Msg_Error001%", "SelectOrga.aspx", sParams))
        End If
    End Sub

    ''' <summary>
    ''' Accumulates readOnlyType from the ippan and shonin values. The first value is stored as
    ''' given, a later "0" leaves it unchanged, and any other value is added as an integer; for
    ''' example "1" then "2" gives "3". Non-numeric text makes Integer.Parse throw.
    ''' </summary>
    Protected Sub addreadOnlyType(ByRef dcMakeInputForm As Dictionary(Of String, String), value As String)
        Dim sKey As String = "readOnlyType"
        If dcMakeInputForm.Keys.Contains(sKey) Then
            If (value.Equals("0")) Then Return
            Dim nReadOnlyType As Integer = Integer.Parse(dcMakeInputForm.Item(sKey)) + Integer.Parse(value)
            dcMakeInputForm.Item(sKey) = nReadOnlyType.ToString
        Else
            dcMakeInputForm.Add(sKey, value)
        End If
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return "ButtonProc()"
    End Function
End Class
