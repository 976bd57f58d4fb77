''' <summary>
''' import/export の対象テーブルの情報と、ログインプロバイダの情報を持ち、
''' 各クラスを行うための処理をおこなうクラス
''' </summary>
Public Class DataCheck_Product
    Inherits DataCheck_base


    ''' <summary>
    ''' The constructor is protected, so only this class or a derived class can create instances; it
    ''' only runs the base constructor.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Validates every row of dbList against the product rules and appends a numbered detail block
    ''' to ErrMSG for each failing row. It returns True only when ErrMSG is still empty after all
    ''' rows are checked. A row whose lPrintSide is "2" adds a block that starts
    ''' "2%DataCheck_str_RowNum%" and carries the Err059 message.
    ''' </summary>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)) _
                , ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection _
                , ByRef cKey As clsCipher_Decording) As Boolean

        'エラーが無かった場合はTrue
        Dim bIsNotError As Boolean = True

        clsLog.info("registerDataChecklist start")

        Dim clsImportLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        clsLog.info("渡されたリスト内のデータのチェックを行います。")

        Try
            Dim strColumnList As String = ""
            Dim strMsgDetail As String = ""

            Dim i_Cnt As Integer = 0
            ' checkDataCommon uses this table object for the checks that apply to every column.
            Dim dt As New clsDataTable(tblProduct.tableName, DBConnection)
            Dim index = 0
            Dim newList As New List(Of Dictionary(Of String, String))

            ' The loops walk copies of the rows. Anything written back into the dbList rows, such
            ' as by setOrgaIDFromDatabaseValue, then cannot change the keys being enumerated in
            ' the inner loop.
            For Each dic As Dictionary(Of String, String) In dbList
                newList.Add(New Dictionary(Of String, String)(dic))
            Next

            For Each dic As Dictionary(Of String, String) In newList

                ' i_Cnt is the 1-based row number shown in messages, and i_Cnt - 1 is the matching
                ' index into dbList.
                i_Cnt += 1

                strMsgDetail = ""

                For Each itemName In dic.Keys
                    ' Each column starts clean. A Select Case branch below may replace the result
                    ' of checkDataCommon, so a column-specific message takes precedence over the
                    ' common one.
                    strColumnList = ""

                    '全てのカラムでチェックする項目
                    strColumnList = checkDataCommon(dic(itemName), itemName, dt)

                    Select Case itemName
                        Case tblProduct.sOrgaID
                            ' The organisation ID must match the logged-in admin's value, ignoring
                            ' case. A mismatch reports the expected value in brackets.
                            If dic(itemName).ToLower.Equals(dc_loginADM(itemName).ToLower) = False Then
                                strColumnList = "%DataCheck_Msg_Err005%" & "(" & dc_loginADM(itemName) & ")"
                            Else
                                'DBへのアクセスはシングルトンクラスだけしかいけない
                                'ここで設定情報を上書きする
                                setOrgaIDFromDatabaseValue(dbList, i_Cnt - 1, itemName)
                            End If
                            Exit Select

                        Case tblProduct.sProductCode
                            ' An empty product code gets no product-specific error here. The
                            ' ElseIf chain reports only the first rule that fails, so "A B;" gives
                            ' Err004 for the semicolon and not Err015 for the space.
                            If dic(itemName).Equals("") Then
                            ElseIf clsCommon.isString_Hankaku(dic(itemName)) = False Then
                                strColumnList = "%DataCheck_Msg_Err016%"
                            ElseIf clsCommon.isInStr_Semicolon(dic(itemName)) Then
                                strColumnList = "%DataCheck_Msg_Err004%"
                            ElseIf clsCommon.isInStr_Space(dic(itemName)) Then
                                strColumnList = "%DataCheck_Msg_Err015%"
                            ElseIf clsCommon.isInStr_Comma(dic(itemName)) Then
                                strColumnList = "%DataCheck_Msg_Err104%"
                            End If
                            Exit Select

                        Case tblProduct.sName
                            If dic(itemName).Equals("") Then
                                strColumnList = "%DataCheck_Msg_Err006%"
                            End If
                            Exit Select
                        Case tblProduct.lPrintSide
                            '必須・数値である・(0～1)でない場合は、エラー
                            If dic(itemName).Equals("") Then
                                strColumnList = "%DataCheck_Msg_Err006%"
                            ElseIf _
                               IsNumeric(dic(itemName)) = False _
                               Or (Not Val(dic(itemName)) = 0 And Not Val(dic(itemName)) = 1) Then
                                strColumnList = "%DataCheck_Msg_Err059%"
                            End If
                            Exit Select
                    End Select

                    ' The detail block lists the message, the column name, its logical name and
                    ' the value. The value is HTML-encoded before commas are converted.
                    If Not strColumnList.Equals("") Then
                        strMsgDetail &= vbNewLine
                        strMsgDetail &= clsCommon.gTab(0) + clsCommon.convertCommaToHtmlString(strColumnList) + vbNewLine
                        strMsgDetail &= clsCommon.gTab(0) + "%DataCheck_str_ColumnTitle%" & itemName + vbNewLine
                        strMsgDetail &= clsCommon.gTab(0) + "%DataCheck_str_ColumnLogicalTitle%" + clsCommon.getLogicalName(tblProduct.tableName, itemName) + vbNewLine
                        strMsgDetail &= clsCommon.gTab(0) + "%DataCheck_str_ValueTitle%" + clsCommon.convertCommaToHtmlString(System.Web.HttpUtility.HtmlEncode(dic(itemName))) + vbNewLine
                    End If
                Next

                ' Only rows without any column message log DataCheck002.
                If strMsgDetail.Length > 0 Then
                    ErrMSG += i_Cnt.ToString & "%DataCheck_str_RowNum%" & strMsgDetail
                    bIsNotError = False
                Else
                    clsImportLog.importLog("%ImportLog_msg_DataCheck002%", 0, True)
                    clsLog.Debug("ImportDataのチェックを行っています。", Nothing)
                End If
            Next

            ' On a String, Count counts its characters. Any text already in the ByRef ErrMSG when
            ' the call begins therefore also makes the result False.
            If ErrMSG.Count > 0 Then
                bIsNotError = False
                clsLog.Err("ErrMSG = " & ErrMSG, Nothing)
                clsImportLog.importLog(ErrMSG, 2, False)
                Return bIsNotError
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)

            ' An exception replaces ErrMSG entirely, which discards any row messages gathered
            ' before it.
            ErrMSG = ex.Message

            clsImportLog.importLog(ErrMSG, 2, False)

            bIsNotError = False
        Finally
            clsLog.info("registerDataChecklist end")
        End Try

        Return bIsNotError
    End Function

    ''' <summary>
    ''' Product一覧表示用 where文生成
    ''' 識別をll形式ではなく、label形式で受け取る
    ''' </summary>
    Public Overrides Function createPageWhere(ByVal dbList As clsDataTable) As String

        ' Builds the WHERE text for the product list from the search values read through the
        ' object's default indexer. Empty inputs and "-1" (no selection) add no condition.
        clsLog.info("createPageWhere start")
        Dim ret As String = ""


        ' Without login data, an empty string is returned and no organisation filter is applied.
        If IsNothing(dc_loginADM) Then
            clsLog.Err("WEB用の初期化処理がされずに関数が呼ばれています。")
            Return ret
        End If

        Dim where As String = String.Empty

        '機能権限下位のorgaIDを設定
        Dim sOrgaID As String = dc_loginOGM(OGM.sOrgaID)

        'テキスト入力の値
        Dim sProductCode As String = Me(tblProduct.sProductCode)
        Dim sName As String = Me(tblProduct.sName)

        'セレクトボックスとラジオボタンの値
        Dim lPrintSide As String = Me(tblProduct.lPrintSide)

        clsLog.Debug("sOrgaID = " & dc_loginOGM(OGM.sOrgaID))
        clsLog.Debug("sProductCode = " & Me(tblProduct.sProductCode))
        clsLog.Debug("sName = " & Me(tblProduct.sName))
        clsLog.Debug("lPrintSide = " & Me(tblProduct.lPrintSide))


        ' dic holds only the optional filters that were actually chosen. It is turned into one
        ' condition string further down.
        Dim dic As New Dictionary(Of String, String)
        If Not sProductCode = "" Then dic.Add(tblProduct.sProductCode, sProductCode)
        If Not sName = "" Then dic.Add(tblProduct.sName, sName)

        '"指定なし"以外なら
        If Not lPrintSide = "-1" And Not lPrintSide = "" Then dic.Add(tblProduct.lPrintSide, lPrintSide)

        'オプション設定がONなら追加条件
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct) = "ON" Then

            'セレクトボックスの値を取得
            Dim lOColor As String = Me(tblProduct.lOColor)
            Dim lUColor As String = Me(tblProduct.lUColor)
            Dim lOLanguage As String = Me(tblProduct.lOLanguage)
            Dim lULanguage As String = Me(tblProduct.lULanguage)

            clsLog.Debug("lOColor = " & Me(tblProduct.lOColor))
            clsLog.Debug("lUColor = " & Me(tblProduct.lUColor))
            clsLog.Debug("lOLanguage = " & Me(tblProduct.lOLanguage))
            clsLog.Debug("lULanguage = " & Me(tblProduct.lULanguage))

            '"指定なし"以外なら
            If Not lOColor = "-1" And Not lOColor = "" Then dic.Add(tblProduct.lOColor, lOColor)
            If Not lOLanguage = "-1" And Not lOLanguage = "" Then dic.Add(tblProduct.lOLanguage, lOLanguage)
            ' The lUColor and lULanguage filters are added only when lPrintSide is "1". With any
            ' other print side they are ignored even if selected.
            If lPrintSide = "1" Then
                If Not lUColor = "-1" And Not lUColor = "" Then dic.Add(tblProduct.lUColor, lUColor)
                If Not lULanguage = "-1" And Not lULanguage = "" Then dic.Add(tblProduct.lULanguage, lULanguage)
            End If

        End If

        ' The optional filters are built first. dic is then reused for the organisation filter,
        ' which is always appended. If only sName "abc" is given, the result is the name
        ' condition, then " AND ", then the organisation condition. With no filters, it is the
        ' organisation condition alone.
        where = dbList.createWhere(dic, True)

        dic.Clear()
        dic.Add(tblProduct.sOrgaID, sOrgaID)

        If Not where.Equals("") Then
            where &= " AND "
        End If
        ' The log line calls createWhere a second time to show the final text.
        clsLog.Debug("createPageWhere " + where + dbList.createWhere(dic, False))

        clsLog.info("createPageWhere end")
        Return where & dbList.createWhere(dic, False)

    End Function

    ''' <summary>
    ''' The order is fixed: organisation first, then product code. The leading space lets the caller
    ''' concatenate the text directly, and dbList is not used.
    ''' </summary>
    Public Overrides Function createPageOrderBy(ByVal dbList As clsDataTable) As String
        Return " sOrgaID,sProductCode"
    End Function

    ''' <summary>
    ''' Checks rows intended for deletion. Each row that gets column messages is removed from dbList
    ''' in place and copied into ErrCsv, so the caller is left holding only the rows that passed.
    ''' </summary>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)) _
                                              , ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean

        clsLog.info("deleteDataCheck start")

        'エラーが無かった場合はTrue
        Dim bIsNotError As Boolean = True

        Dim clsImportLog As clsImportLog = AbstractSingletonClass(Of clsImportLog).GetInstance()

        clsImportLog.importLog("%ImportLog_msg_DataCheck001%", 0, False)
        clsLog.Debug("deleteDataChek開始")
        clsLog.info("渡されたリスト内のデータのチェックを行います。")
        Try
            ' An empty list fails at once with Err001, and the Finally block still logs the end.
            If dbList.Count < 1 Then
                ErrMSG = "%DataCheck_Msg_Err001%"
                Return False
            End If

            Dim strColumnList As String = ""
            Dim strMsgDetail As String = ""
            Dim i_Cnt As Integer = 0
            Dim newList As New List(Of Dictionary(Of String, String))
            For Each dic As Dictionary(Of String, String) In dbList
                newList.Add(New Dictionary(Of String, String)(dic))
            Next


            Dim errList As New List(Of Dictionary(Of String, String))
            Dim errIndexList As New List(Of Integer)
            Dim dt As New clsDataTable(tblProduct.tableName, DBConnection)

            For Each dic As Dictionary(Of String, String) In newList

                i_Cnt += 1

                strMsgDetail = ""

                'まず、全カラムでnullとブランクはNG
                For Each col In dt.GetTableKey
                    ' Key-column errors go straight into ErrMSG without a row number, and only the
                    ' first blank key per row is reported. A row that fails only this check makes
                    ' the result False but is not added to errList, so it stays in dbList.
                    If IsNothing(dic(col)) OrElse dic(col).Equals("") Then
                        ErrMSG &= "%DataCheck_Msg_Err002_0%" & col & "%DataCheck_Msg_Err002_1%"
                        bIsNotError = False
                        Exit For
                    End If
                Next

                For Each itemName In dic.Keys
                    'それぞれのパラメータに対するすべてのチェック

                    strColumnList = ""
                    Select Case itemName
                        Case tblProduct.sOrgaID
                            ' Unlike registration, the expected organisation value is not shown in
                            ' this message.
                            If dic(itemName).ToLower.Equals(dc_loginADM(itemName).ToLower) = False Then
                                strColumnList &= clsCommon.gTab(1) & "%DataCheck_Msg_Err005%" & vbNewLine
                            End If
                            Exit Select
                        Case tblProduct.sProductCode
                            ' Unlike the ElseIf chain in registerDataChecklist, every rule runs
                            ' here and all messages accumulate. "AB C;" gets both Err004 and
                            ' Err015.
                            If dic(itemName).Equals("") Then
                                strColumnList &= clsCommon.gTab(1) & "%DataCheck_Msg_Err006%" & vbNewLine
                            End If
                            If clsCommon.isString_Hankaku(dic(itemName)) = False Then
                                strColumnList &= "%DataCheck_Msg_Err016%" & vbNewLine
                            End If
                            If clsCommon.isInStr_Semicolon(dic(itemName)) Then
                                strColumnList &= clsCommon.gTab(1) & "%DataCheck_Msg_Err004%" & vbNewLine
                            End If
                            If clsCommon.isInStr_Space(dic(itemName)) Then
                                '3.2.19. 「ProductCode」内に、半角スペースが存在する場合、エラー 該当業務：C
                                strColumnList &= clsCommon.gTab(1) & "%DataCheck_Msg_Err015%" & vbNewLine
                                bIsNotError = False
                            End If
                            ' Codes longer than 16 characters fail. A 17-character code gets
                            ' Err017.
                            If dic(itemName).Length > 16 Then
                                strColumnList &= clsCommon.gTab(1) & "%DataCheck_Msg_Err017%" & vbNewLine
                            End If
                    End Select

                    If Not strColumnList.Equals("") Then
                        strMsgDetail &= vbNewLine
                        strMsgDetail &= clsCommon.gTab(0) + "%DataCheck_str_Column%：" + itemName + vbNewLine
                        strMsgDetail &= strColumnList
                    End If
                Next

                ' This progress entry is logged for every row, whether or not it failed.
                clsImportLog.importLog("%ImportLog_msg_DataCheck003%", 0, True)
                clsLog.Debug("DelImportDataのチェックを行っています。")
                If strMsgDetail.Length > 0 Then
                    ' errList keeps a copy of the failing row for the CSV, and errIndexList keeps
                    ' its 0-based position in dbList.
                    ErrMSG &= i_Cnt.ToString & "%DataCheck_str_RowNum%" & strMsgDetail
                    errList.Add(New Dictionary(Of String, String)(dic))
                    errIndexList.Add(i_Cnt - 1)
                End If


            Next
            ' Any text in ErrMSG counts here, including key-column errors and text the caller
            ' passed in.
            If ErrMSG.Length > 0 Then
                bIsNotError = False

                'リストの後ろからエラーのあったAUTを削除する
                'インデックスの小さいほうから削除すると、インデックス番号がずれる
                errIndexList.Sort()
                ' The indexes end up in descending order. With failures at 1 and 4, index 4 is
                ' removed first. Removing 1 first would shift the old index 4 down to 3.
                errIndexList.Reverse()
                For Each rmIndex As Integer In errIndexList
                    dbList.RemoveAt(rmIndex)
                Next

                ' The rejected rows are written as CSV using the separator from the settings.
                ErrCsv = clsAboutCSV.ListDictionary2ExportCSV(errList, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR))


                clsLog.Err("ErrMSG = " & ErrMSG)
                clsImportLog.importLog(ErrMSG, 0, False)

                Return bIsNotError
            End If

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)

            ' As in registration, the exception message replaces any accumulated row messages.
            ErrMSG = ex.Message
            clsImportLog.importLog(ErrMSG, 2)

            bIsNotError = False
        Finally
            clsLog.info("deleteDataCheck end")
        End Try

        ' Reached with True only when no row or key check added text to ErrMSG and no exception
        ' occurred.
        Return bIsNotError
    End Function

End Class
