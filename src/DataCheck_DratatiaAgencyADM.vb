' Checks agency rows before import, keeping them to the organisation held in dc_loginADM, and
' builds that organisation's search filter. registerDataChecklist walks a reversed copy of the row
' list. For each column it runs the base class's common check and then column-specific rules, and
' it gathers HTML-formatted errors per row into ErrMSG. When no errors are found, it replaces the
' caller's list with the rows to register. headerCheck decides beforehand whether the header has
' all eight expected columns, and deleteDataCheck applies no rule.
Imports System.Web

Public Class DataCheck_DratatiaAgencyADM
    Inherits DataCheck_base

    ''' <summary>
    ''' Protected, so instances come only through derived classes or the class itself.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

#Region "importデータチェックリスト作成"

    ''' <summary>
    ''' importデータチェックリスト作成
    ''' </summary>
    ''' <param name="dbList">データリスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="DBConnection">DB接続クラス</param>
    ''' <param name="cKey">復号クラス</param>
    ''' <returns>DataCheck成功可否</returns>
    ''' <remarks></remarks>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)),
                                         ByRef ErrMSG As String,
                                         ByRef DBConnection As clsDBConnection,
                                         ByRef cKey As clsCipher_Decording) As Boolean

        Dim rtRSLT As Boolean = True
        ' Shared import-log instance; each accepted row and the final error summary are written to
        ' it.
        Dim InportLogclass As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance
        Dim strAppName As String = clsLog.GetAppName
        Call clsLog.Info("AppName:" & strAppName)
        Call clsLog.Info("渡されたリスト内のデータのチェックを行います。")

        Try
            Dim strErrReason_EachData As String = ""
            Dim strErrReason As String = ""
            Dim rowIdx As Integer = 0

            ' Table object for the agency table, handed to checkDataCommon for every column
            ' checked.
            Dim dbMstABM As New clsDataTable(tblDratatiaAgency.tablename, DBConnection)
            '▼2018/4/16 リストを上からなめてる
            Dim reverseDbList = New List(Of Dictionary(Of String, String))(dbList)
            ' Rows are checked from last to first, so rowIdx 1 is the final row of dbList. Where
            ' rows share a share code, the one nearest the end of the original list is the one
            ' kept.
            reverseDbList.Reverse()
            '▲2018/4/16 リストを上からなめてる

            Dim lstImportData As New List(Of Dictionary(Of String, String))

            '==============================
            ' 行ごとのループ
            '==============================
            Dim dupOK As Boolean
            ' Share codes of rows already accepted; any row met later with one of these codes is
            ' dropped.
            Dim sc As New List(Of String)
            Dim tblMargeCheck As New Dictionary(Of String, String)
            ' 営業部コードをキーとしたリストからデータを取得しループ
            For Each csvData As Dictionary(Of String, String) In reverseDbList
                rowIdx = rowIdx + 1
                strErrReason = ""
                ' Reset per row, so only the row whose share code repeats is left out of
                ' registration.
                dupOK = True

                '==============================
                ' 項目ごとの処理
                '==============================
                For Each key As String In csvData.Keys

                    strErrReason_EachData = ""
                    ' The common check runs first; a column-specific rule below that finds a fault
                    ' replaces this message rather than adding to it.
                    strErrReason_EachData = checkDataCommon(csvData.Item(key), key, dbMstABM)
                    Call clsLog.Debug(key, Nothing)

                    '==============================
                    ' 固有チェック
                    '==============================
                    Select Case key
                        Case tblDratatiaAgency.sOrgaID
                            '営業部コードチェック（登録処理と同じチェック）()
                            If csvData.Item(key) = "0" Then
                                strErrReason_EachData = "%DataCheck_Msg_Err127%"
                            End If

                            '単一ログインアカウント以外のOrgaIDの場合はエラー
                            If Not csvData.Item(key).ToLower.Equals(dc_loginADM(key).ToLower) Then
                                '単一ログインアカウントのOrgaID(小文字)
                                strErrReason_EachData = "%DataCheck_Msg_Err005%(" & dc_loginADM(key) & ")"
                            End If

                        Case tblDratatiaAgency.sShareCode
                            '共有コード重複チェック
                            If sc.Contains(csvData.Item(key)) Then
                                dupOK = False
                                Exit For
                            Else
                                '文字数チェック
                                Call checkShareCode(csvData.Item(key), strErrReason_EachData)
                            End If
                        ' The six generic columns get only the common check.
                        Case tblDratatiaAgency.sCol1
                        Case tblDratatiaAgency.sCol2
                        Case tblDratatiaAgency.sCol3
                        Case tblDratatiaAgency.sCol4
                        Case tblDratatiaAgency.sCol5
                        Case tblDratatiaAgency.sCol6
                    End Select

                    ' Each faulty column adds a block with the message, the physical and logical
                    ' column name, and the HTML-encoded value. Commas in the message and the value
                    ' pass through convertCommaToHtmlString.
                    If Not strErrReason_EachData.Equals("") Then
                        strErrReason = strErrReason & vbCrLf
                        strErrReason = strErrReason & clsCommon.gTab(0) & clsCommon.convertCommaToHtmlString(strErrReason_EachData) & "<br/>" & vbCrLf
                        strErrReason = strErrReason & clsCommon.gTab(0) & "%DataCheck_str_ColumnTitle%" & key & "<br/>" & vbCrLf
                        strErrReason = strErrReason & clsCommon.gTab(0) & "%DataCheck_str_ColumnLogicalTitle%" & clsCommon.getLogicalName("ADM", key) & "<br/>" & vbCrLf
                        strErrReason = strErrReason & clsCommon.gTab(0) & "%DataCheck_str_ValueTitle%" & clsCommon.convertCommaToHtmlString(HttpUtility.HtmlEncode(csvData.Item(key))) & "<br/>" & vbCrLf
                    End If

                Next

                ' エラーメッセージにまとめる
                If strErrReason.Length > 0 Then
                    ' Example: if the third row checked fails, ErrMSG gains "3", the row-number
                    ' text, and that row's column blocks.
                    ErrMSG = ErrMSG & rowIdx.ToString & "%DataCheck_str_RowNum%" & strErrReason
                    rtRSLT = False
                Else
                    Call InportLogclass.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    Call clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                    ' A row with a repeated share code passes the checks, yet it is neither
                    ' registered nor reported as an error.
                    If dupOK Then
                        lstImportData.Add(csvData)
                        ' DBに登録するデータをリストで保持
                        sc.Add(csvData.Item(tblDratatiaAgency.sShareCode))
                    End If
                End If
            Next

            ' Count here counts the characters of the string, so any text already in ErrMSG on
            ' entry also blocks registration. dbList is replaced only when ErrMSG is empty.
            If Not ErrMSG.Count > 0 Then
                dbList = lstImportData
            Else
                '登録エラーは先でメッセージを集めてから取り出さないと、行番号がずれる
                rtRSLT = False
                Call clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                Call InportLogclass.importLog(ErrMSG, 2, False)
            End If

        Catch ex As Exception
            Call clsLog.Err(ex.Message, ex)
            ' The exception message replaces any row errors gathered so far.
            ErrMSG = ex.Message
            Call InportLogclass.importLog(ErrMSG, 2, False)
            rtRSLT = False
        End Try
        Return rtRSLT

    End Function

#End Region

#Region "検索条件WHERE作成"

    ''' <summary>
    ''' 検索条件WHERE作成
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <returns></returns>
    ''' <remarks>アカウント機能で作成されたSQL文を作成する。</remarks>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String
        Dim rtRSLT As String = ""

        ' Without account data, an error is logged and an empty string is returned.
        If IsNothing(dc_loginADM) Then
            Call clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。", Nothing)
        Else
            ' Single quotes are doubled so the value stays inside the literal: an ID of a'b yields
            ' sOrgaID='a''b'.
            rtRSLT = "sOrgaID='" & Replace(dc_loginADM(ADM.sOrgaID), "'", "''") & "'"
            Call clsLog.Debug("createPageWhere = " & rtRSLT, Nothing)
        End If

        Return rtRSLT
    End Function

#End Region

    ''' <summary>
    ''' 共有コードチェック文字数
    ''' </summary>
    ''' <param name="checkStr">チェック対象文字列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkShareCode(ByVal checkStr As String, ByRef errmsg As String) As Boolean
        ' Always returns True; the outcome travels through errmsg, which stays untouched when
        ' every rule passes. A later rule overwrites an earlier one, so a 120-character code
        ' containing a space reports the space message, not the length one.
        Dim rtRSLT As Boolean = True

        If checkStr.Length > 100 Then
            errmsg = "100%DataCheck_Msg_Err107%"
        End If

        ' An empty code skips the space and semicolon tests.
        If checkStr.Equals("") Then
        Else
            ' The space test comes first; a code with both a space and a semicolon reports only
            ' the space message.
            If clsCommon.isInStr_Space(checkStr) Then
                errmsg = "%DataCheck_Msg_Err015%"
            ElseIf clsCommon.isInStr_Semicolon(checkStr) Then
                errmsg = "%DataCheck_Msg_Err004%"
            End If
        End If

        Return rtRSLT
    End Function

    ''' <summary>
    ''' importPreCheck
    ''' </summary>
    ''' <param name="lstHeader">ImportデータのHeaderSet</param>
    ''' <returns>ImportPrecheck</returns>
    ''' <remarks>ImportデータがPreCheck条件を満たしているか判定する。</remarks>
    Public Overrides Function headerCheck(ByRef lstHeader As List(Of String)) As Boolean
        Dim rtRSLT As Boolean = False
        Dim bolRslt As Boolean = True

        If (lstHeader.Count > 0) Then
            ' Each required column starts False and is set True by a matching header. The result
            ' is True only if all eight have been seen, so a header lacking sCol6 fails.
            Dim hd As New Dictionary(Of String, Boolean) From {
                {tblDratatiaAgency.sOrgaID, False},
                {tblDratatiaAgency.sShareCode, False},
                {tblDratatiaAgency.sCol1, False},
                {tblDratatiaAgency.sCol2, False},
                {tblDratatiaAgency.sCol3, False},
                {tblDratatiaAgency.sCol4, False},
                {tblDratatiaAgency.sCol5, False},
                {tblDratatiaAgency.sCol6, False}
            } '作りたくないから必要な属性(項目)だけ持った空のDictionary作ってる

            ' Headers outside the list are skipped via Continue For, so extra columns are allowed,
            ' and a repeated header just sets True again.
            For Each item As String In lstHeader
                Select Case item
                    Case tblDratatiaAgency.sOrgaID
                        '処理は空
                    Case tblDratatiaAgency.sShareCode
                        '処理は空
                    Case tblDratatiaAgency.sCol1
                        ' 処理なし
                    Case tblDratatiaAgency.sCol2
                        ' 処理なし
                    Case tblDratatiaAgency.sCol3
                        ' 処理なし
                    Case tblDratatiaAgency.sCol4
                        ' 処理なし
                    Case tblDratatiaAgency.sCol5
                        ' 処理なし
                    Case tblDratatiaAgency.sCol6
                        ' 処理なし
                    Case Else
                        ' 追加可能
                        Continue For
                End Select
                hd(item) = True
            Next

            For Each b In hd.Values()
                If Not b Then
                    bolRslt = False
                    Exit For
                End If
            Next

        Else
            ' An empty header list fails at once.
            bolRslt = False
        End If

        rtRSLT = bolRslt
        Return rtRSLT
    End Function

    ''' <summary>
    ''' deleteデータチェックリスト作成
    ''' </summary>
    ''' <param name="dbList"></param>
    ''' <param name="ErrMSG"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)),
                                              ByRef ErrMSG As String,
                                              ByRef ErrCsv As String,
                                              ByRef DBConnection As clsDBConnection) As Boolean
        ' No rule applies to deletion: True is returned and no argument is changed.
        Return True
    End Function
End Class
