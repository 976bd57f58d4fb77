' Builds the order preview page by loading the selected rows of the table behind dbMSD, rendering
' each row as an HTML block, and substituting the joined blocks into the %PREVIEW_ROW% placeholder
' of Order_Preview.html. mainProc decides per request which row builder to use. The office-code
' builder is used only when both the ADMNewAddLink setting and the login's lADMNewADDLink flag are
' on, and the plain one otherwise. Both builders share getMSDOutputValue, which turns a key into
' display text. The office-code builder first calls getOfficeCodeValues to overlay address fields
' from tblADMlinkADR onto the row dictionary. The builders read the dbMSD field that mainProc
' creates, so mainProc must run before either of them.
Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsSession
Imports BizCardWEB.clsWebCommon


Partial Public Class Order_Preview
    Inherits Master_PageBase

    '***********************************************
    'メンバー変数
    '***********************************************
    Public dbMSD As clsMSDTable

    Public Sub New()

    End Sub

    ''' <summary>
    ''' メインプロセス
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()

        '******************************************
        'HTMLファイル指定
        '******************************************
        HTMLFileName = "Order_Preview.html"

        'ブラウザデータがない場合、エラーページへ
        If browserData Is Nothing OrElse browserData.Count = 0 Then Page.Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%"))

        '******************************************
        'データテーブル初期化
        '******************************************
        dbMSD = New clsMSDTable(, DBConnection)

        '******************************************
        'メニュー項目設定
        '******************************************
        Dim dcMSD As New Dictionary(Of String, String)
        'キーをtblMSDに存在するもののみに絞る
        For Each key As String In dbMSD.GetTableKey
            ' Only table keys that the page carries with a non-empty value enter the filter, each
            ' decrypted with cKey first; an empty value is dropped rather than matched as an empty
            ' string.
            If Not Me(key).Equals("") Then
                dcMSD.Add(key, cKey.DecryptString(Me(key)))
            End If
        Next
        Dim strWhere As String = dbMSD.createWhere(dcMSD)
        ' After this select, each row of TableValue becomes one preview block, in the order the
        ' select returns them.
        dbMSD.DBSelect(strWhere)

        Dim previewDict As New Dictionary(Of String, String)
        'プレビューの内容を入れる
        Dim previewRowsCode As String = ""


        'オフィスコード使用時と新規ADDリンクファイル仕様時でプレビュー作成関数を分ける
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            ' Both conditions must hold for the office-code builder: setting "ON" with flag "0",
            ' or any setting other than "ON", falls through to makePreviewRow.
            If _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then

                For Each drPreviewRow As DataRow In dbMSD.TableValue.Rows
                    previewRowsCode &= makePreviewRow_UseOfficeCodeMaster(drPreviewRow)
                Next

            Else
                For Each drPreviewRow As DataRow In dbMSD.TableValue.Rows
                    previewRowsCode &= makePreviewRow(drPreviewRow)
                Next
            End If
        Else
            For Each drPreviewRow As DataRow In dbMSD.TableValue.Rows
                previewRowsCode &= makePreviewRow(drPreviewRow)
            Next
        End If


        ' The concatenated blocks replace the placeholder as is; with no selected rows the
        ' placeholder becomes an empty string.
        setReplace_Value("%PREVIEW_ROW%", previewRowsCode)

    End Sub

    ''' <summary>
    ''' 注文プレビュー行作成
    ''' </summary>
    ''' <param name="PreviewRow"></param>
    ''' <returns></returns>
    Protected Function makePreviewRow(ByVal PreviewRow As DataRow) As String

        'defineDictionary
        Dim dcMSD As Dictionary(Of String, String) = dbMSD.getRow2dc(PreviewRow)

        Dim previewRowCode As String = ""

        ' Each block is a column div holding a two-row table: the first row carries the thumbnail
        ' and the second the label/value list.
        Dim sbPreviewRow As System.Text.StringBuilder = New System.Text.StringBuilder
        sbPreviewRow.AppendLine(gTab(7) & "<div class=""col-md-6 col-sm-12"">")
        sbPreviewRow.AppendLine(gTab(8) & "<table class=""prevbox"">")
        sbPreviewRow.AppendLine(gTab(9) & "<tbody>")
        sbPreviewRow.AppendLine(gTab(9) & "<tr>")
        sbPreviewRow.AppendLine(gTab(10) & "<td align=""center"">")

        Dim previewPath As String
        Dim previewData As Dictionary(Of String, String)

        '******************************************
        'プレビューPathの置換
        '******************************************
        clsLog.Debug("プレビューPathの置換", Nothing)

        '20210705スルー戻りに伴う修正
        Dim dummyPath As String = ""

        '画像選択用サムネイル画像を作る
        Dim sThumbnailImg As String = ""
        Dim thumbnailImg As New clsPreview
        ' clsPreview builds the thumbnail markup from the row dictionary, the logged-in ADM and
        ' OGM dictionaries, the connection and the session id.
        sThumbnailImg = thumbnailImg.setPreviewHtml(dcMSD, previewData, dc_loginADM, dc_loginOGM, True, dummyPath, DBConnection, Session.SessionID.ToString)

        'プレビュー出力用
        previewPath = dummyPath.Replace("%baseURL%", baseURL)
        ' The %baseURL% token in the returned markup is resolved against this page's baseURL, so
        ' image links point at the running site; this must come after setPreviewHtml.
        sThumbnailImg = sThumbnailImg.Replace("%baseURL%", baseURL)


        ' The thumbnail is emitted only when Mode_PDF is "ON"; otherwise the first cell stays
        ' empty but the table structure is kept.
        If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then

            Dim oPrev As New clsPreview
            Dim BaseFoldername As String = String.Empty

            sbPreviewRow.AppendLine(sThumbnailImg)

        Else

        End If

        sbPreviewRow.AppendLine(gTab(10) & "</td>")
        sbPreviewRow.AppendLine(gTab(9) & "</tr>")
        sbPreviewRow.AppendLine(gTab(9) & "<tr>")
        sbPreviewRow.AppendLine(gTab(10) & "<td valign=""top"">")


        sbPreviewRow.AppendLine(gTab(11) & "<div class=""prev-item in-row-pc in-line-sp""> ")
        sbPreviewRow.AppendLine(gTab(12) & "<h4>")
        ' Written as a %...% token in the same style as the other page tokens rather than as fixed
        ' heading text.
        sbPreviewRow.AppendLine(gTab(13) & "%Order_str_Genko%")
        sbPreviewRow.AppendLine(gTab(12) & "</h4>")

        '値の出力テンプレート設定
        Dim dcLines As Dictionary(Of String, String)
        ' The labels come per organisation and print side, and the list is written in this
        ' dictionary's key order. Integer.Parse throws if lPrintSide is not an integer string.
        dcLines = getFGFviewDictionary(dcMSD(MSD.sOrgaID), Integer.Parse(dcMSD(MSD.lPrintSide)), DBConnection)

        'dcLinesのキーのうち、値が存在するもののみを出力
        For Each Key As String In dcLines.Keys

            Dim value As String = getMSDOutputValue(Key, dcMSD)

            ' An empty result means the line is left out entirely, so keys with no value produce
            ' no dl element.
            If Not value.Equals("") Then
                sbPreviewRow.AppendLine(gTab(12) & "<dl>")
                sbPreviewRow.AppendLine(gTab(13) & "<dt>" & dcLines(Key) & "</dt>")
                ' The gaiji value is inserted unencoded because set_Gaiji returns markup. Every
                ' other value is HTML-encoded, so "A&B" is written as "A&amp;B"; the label from
                ' dcLines is written as is in both cases.
                If Key = "sGaiji" Then
                    sbPreviewRow.AppendLine(gTab(13) & "<dd>" & value & "</dd>")
                Else
                    sbPreviewRow.AppendLine(gTab(13) & "<dd>" & System.Net.WebUtility.HtmlEncode(value) & "</dd>")

                End If
                sbPreviewRow.AppendLine(gTab(12) & "</dl>")
            End If
        Next


        sbPreviewRow.AppendLine(gTab(11) & "</div>")
        sbPreviewRow.AppendLine(gTab(10) & "</td>")
        sbPreviewRow.AppendLine(gTab(9) & "</tr>")
        sbPreviewRow.AppendLine(gTab(9) & "</tbody>")

        sbPreviewRow.AppendLine(gTab(8) & "</table>")
        sbPreviewRow.AppendLine(gTab(7) & "</div>")


        previewRowCode = sbPreviewRow.ToString()

        Return previewRowCode
    End Function
    ''' <summary>
    ''' Joins five row fields with underscores under the base directory's work folder. For example,
    ''' orga "X1", syain "100", meishi "5", side "0" and kigawari "1" give ...work\X1_100_5_0_1.jpg.
    ''' Any missing key throws.
    ''' </summary>
    Protected Function getImgPreviewName(ByVal dcMSD As Dictionary(Of String, String)) As String

        Return clsCommon.getBaseDirectory() & "work\" & dcMSD(MSD.sOrgaID) & "_" & dcMSD(MSD.sSyainNo) & "_" & dcMSD(MSD.sMeishiNo) & "_" & dcMSD(MSD.lPrintSide) & "_" & dcMSD(MSD.lKigawari) & ".jpg"
    End Function
    ''' <summary>
    ''' Delegates to clsPreview.getPreviewPagePath with the same login dictionaries and session id
    ''' that the row builders pass, and Nothing as the second argument.
    ''' </summary>
    Protected Function getImgPreviewPath(ByVal dcMSD As Dictionary(Of String, String)) As String
        Dim prevObj As New clsPreview
        Dim imgFullPath As String
        imgFullPath = prevObj.getPreviewPagePath(dcMSD, Nothing, dc_loginADM, dc_loginOGM, True, DBConnection, Session.SessionID.ToString)
        Return imgFullPath
    End Function
    ''' <summary>
    ''' dcMSDを渡し、キーによって値を変化して返す（ガイジをimg変換するなど）
    ''' </summary>
    ''' <param name="outputKey"></param>
    ''' <param name="dcMSD"></param>
    ''' <returns></returns>
    Public Function getMSDOutputValue(ByVal outputKey As String, ByVal dcMSD As Dictionary(Of String, String)) As String

        ' Stays empty for unknown keys and for an empty gaiji value, which makes the row builders
        ' skip the line.
        Dim outputValue As String = ""

        ' Real columns are handled by the Select below. "Rubi" and "Name" are composite keys built
        ' from two columns each. Any other key missing from dcMSD gives an empty string.
        If dcMSD.Keys.Contains(outputKey) Then

            Select Case outputKey
                Case MSD.sGaiji
                    '外字対応にしてもらいます。
                    If Not dcMSD(outputKey).Equals("") Then
                        ' The gaiji text is converted using the row's organisation and print side
                        ' and the login's gaiji font type; the row builders emit the result
                        ' without encoding.
                        outputValue = set_Gaiji(dcMSD(MSD.sGaiji), dcMSD(MSD.sOrgaID), Integer.Parse(dcMSD(MSD.lPrintSide)), _dc_loginOGM(OGM.iGaijiFontType), DBConnection)
                    End If
                Case MSD.lPatternID
                    ' Looks up the pattern by organisation, pattern id and print side. When a row
                    ' is found the output is the id followed by " : " and that row's T column, for
                    ' example "12 : <T>".
                    Dim dbPTM As New clsDataTable(tableNameList.PTM, DBConnection)
                    Dim dcWhere As New Dictionary(Of String, String)
                    Dim dcPTM As Dictionary(Of String, String)
                    dcWhere.Add(PTM.sOrgaID, dcMSD(MSD.sOrgaID))
                    dcWhere.Add(PTM.lID, dcMSD(MSD.lPatternID))
                    dcWhere.Add(PTM.iSide, dcMSD(MSD.lPrintSide))
                    Dim strWhere As String = dbPTM.createWhere(dcWhere)
                    dbPTM.DBSelect(strWhere)
                    dcPTM = dbPTM.getRow2dc(Nothing)
                    If dcPTM.Count > 0 Then
                        outputValue = dcMSD(outputKey) & " : " & dcPTM(PTM.T)
                    Else
                        ' A missing pattern still yields a non-empty value, so the line is shown
                        ' with the %PatternNotFound% token instead of being skipped.
                        outputValue = "%PatternNotFound%"
                    End If
                Case Else
                    outputValue = dcMSD(outputKey)
            End Select

        ElseIf outputKey = "Rubi" Then
            Dim sSei As String = dcMSD(MSD.sRubiSei)
            Dim sMei As String = dcMSD(MSD.sRubiMei)
            Dim boldModeID As Integer = 1
            ' Bold mode is on only when the login's iModeOfRubi equals "1"; any other value,
            ' including an empty one, passes False to unFormatRubi.
            Dim setBoldFlag As Boolean = (boldModeID.ToString.Equals(_dc_loginOGM(OGM.iModeOfRubi)))
            clsCommon.unFormatRubi(setBoldFlag, sSei, sMei, dcMSD)

            ' Surname and given-name readings are joined with no separator, for example "やまだ" and
            ' "たろう" give "やまだたろう".
            outputValue = sSei & sMei

        ElseIf outputKey = "Name" Then
            ' Joined without a separator, like the reading above.
            outputValue = dcMSD(MSD.sNameSei) & dcMSD(MSD.sNameMei)

        End If

        Return outputValue
    End Function
    Protected Overrides Function setBackFunction() As String

        ' The base class member is overridden with an empty result for this page.
        Return ""

    End Function
    ''' <summary>
    ''' Overlays office address values onto the caller's row dictionary. The office code comes from
    ''' browserData, or else from the ADM row matching the card's organisation and employee number.
    ''' The address row is then looked up in tblADMlinkADR by organisation and office code, and its
    ''' columns are copied into dcOfficeCodeMasterMSD. When no address row exists, the same keys are
    ''' set to empty strings instead.
    ''' </summary>
    Protected Sub getOfficeCodeValues(ByVal dbMSD As clsMSDTable, ByRef dcOfficeCodeMasterMSD As Dictionary(Of String, String), ByVal PreviewRow As DataRow)

        Dim Navi As String = String.Empty

        ' Repeats mainProc's two conditions; when either is off the dictionary is left unchanged.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            If _dc_loginOGM(OGM.lADMNewADDLink).Equals("1") Then

                clsLog.Debug("オフィスコードから住所情報を取得", Nothing)


                'OfficeCode Master から情報を取得する

                Dim OfficeCode As String = String.Empty
                Dim dcMSDRow As Dictionary(Of String, String) = dbMSD.getRow2dc(PreviewRow)
                ' The print side is kept as a string. Below, "0" and "1" decide which columns are
                ' skipped, and the mapping step treats every value other than "0" like "1".
                Dim setlPrintSide As String = dcMSDRow(MSD.lPrintSide)


                'ブラウザデータからOfficeCodeが取得可能な場合
                If browserData.ContainsKey(tblADMlinkADR.sOfficeCode) Then
                    OfficeCode = browserData(tblADMlinkADR.sOfficeCode)
                Else
                    'ブラウザデータからOfficeCodeが取得不可能な場合
                    '1.tblADM(選択名刺のorgaid, syainNo)　よりOfficeCodeを取得
                    Dim dbADM As New clsDataTable(ADM.tableName)
                    Dim dcADM As New Dictionary(Of String, String)
                    Dim dcADMWhere As New Dictionary(Of String, String)
                    dcADMWhere.Add(ADM.sOrgaID, dcMSDRow(MSD.sOrgaID))
                    dcADMWhere.Add(ADM.sSyainNo, dcMSDRow(MSD.sSyainNo))
                    Dim strADMWhere As String = dbADM.createWhere(dcADMWhere)
                    dbADM.DBSelect(strADMWhere)
                    dcADM = dbADM.getRow2dc()

                    ' Without an ADM row there is no office code to look up, so the request is
                    ' sent to the error page.
                    If dcADM.Count > 0 Then
                        OfficeCode = dcADM(ADM.sOfficeCode)
                    Else
                        Response.Redirect(clsWebCommon.SendErrPage("%Edit_Msg_Error%"))
                    End If



                End If

                'OfficeCode取得後、OfficeCode Master より住所等情報のMasterValueを取得

                Dim dbADRMaster As New clsDataTable(tblADMlinkADR.tableName)
                Dim dcADRMastar As New Dictionary(Of String, String)
                Dim dcADRWhere As New Dictionary(Of String, String)
                dcADRWhere.Add(tblADMlinkADR.sOrgaID, dcMSDRow(MSD.sOrgaID))
                dcADRWhere.Add(tblADMlinkADR.sOfficeCode, OfficeCode)
                Dim strADRWhere As String = dbADRMaster.createWhere(dcADRWhere, , , , True)
                ' When the count is zero no select is run and dcADRMastar stays empty, which
                ' routes the copy below into the blanking branch.
                If dbADRMaster.DBSelectCount(strADRWhere) > 0 Then

                    dbADRMaster.DBSelect(strADRWhere)
                    dcADRMastar = dbADRMaster.getRow2dc()
                Else
                    clsLog.Warn("[sOrgaID：" &
                        dcMSDRow(ADM.sOrgaID) &
                        " sSyainNo：" &
                        dcMSDRow(ADM.sSyainNo) &
                        "]　オフィスコードに対応するデータがtblADMlinkADRに存在しない", Nothing)

                End If

                '使用部分

                Dim setFieldName As String = String.Empty

                ' Maps each sU_ column to its base column. For print side "1" the sU_ values are
                ' stored under the base names that the row builder's labels use; for example, the
                ' sU_TelA1 value lands in sTelA1. Every sU_ column that the table returns needs an
                ' entry here, or the lookup throws.
                Dim after_beforekey As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                    {tblADMlinkADR.sU_AddressA1, tblADMlinkADR.sAddressA1},
                    {tblADMlinkADR.sU_AddressB1, tblADMlinkADR.sAddressB1},
                    {tblADMlinkADR.sU_AddressC1, tblADMlinkADR.sAddressC1},
                    {tblADMlinkADR.sU_AddressNm1, tblADMlinkADR.sAddressNm1},
                    {tblADMlinkADR.sU_TelA1, tblADMlinkADR.sTelA1},
                    {tblADMlinkADR.sU_TelB1, tblADMlinkADR.sTelB1},
                    {tblADMlinkADR.sU_Yubin1, tblADMlinkADR.sYubin1},
                    {tblADMlinkADR.sU_AddressA2, tblADMlinkADR.sAddressA2},
                    {tblADMlinkADR.sU_AddressB2, tblADMlinkADR.sAddressB2},
                    {tblADMlinkADR.sU_AddressC2, tblADMlinkADR.sAddressC2},
                    {tblADMlinkADR.sU_AddressA3, tblADMlinkADR.sAddressA3},
                    {tblADMlinkADR.sU_AddressB3, tblADMlinkADR.sAddressB3},
                    {tblADMlinkADR.sU_AddressNm2, tblADMlinkADR.sAddressNm2},
                    {tblADMlinkADR.sU_AddressNm3, tblADMlinkADR.sAddressNm3},
                    {tblADMlinkADR.sU_Fax1, tblADMlinkADR.sFax1},
                    {tblADMlinkADR.sU_Fax2, tblADMlinkADR.sFax2},
                    {tblADMlinkADR.sU_Fax3, tblADMlinkADR.sFax3},
                    {tblADMlinkADR.sU_TelA2, tblADMlinkADR.sTelA2},
                    {tblADMlinkADR.sU_TelA3, tblADMlinkADR.sTelA3},
                    {tblADMlinkADR.sU_TelB2, tblADMlinkADR.sTelB2},
                    {tblADMlinkADR.sU_TelB3, tblADMlinkADR.sTelB3},
                    {tblADMlinkADR.sU_TelFaxD1, tblADMlinkADR.sTelFaxD1},
                    {tblADMlinkADR.sU_TelFaxD2, tblADMlinkADR.sTelFaxD2},
                    {tblADMlinkADR.sU_TelFaxD3, tblADMlinkADR.sTelFaxD3},
                    {tblADMlinkADR.sU_TelFaxE1, tblADMlinkADR.sTelFaxE1},
                    {tblADMlinkADR.sU_TelFaxE2, tblADMlinkADR.sTelFaxE2},
                    {tblADMlinkADR.sU_TelFaxE3, tblADMlinkADR.sTelFaxE3},
                    {tblADMlinkADR.sU_TelFaxF1, tblADMlinkADR.sTelFaxF1},
                    {tblADMlinkADR.sU_TelFaxF2, tblADMlinkADR.sTelFaxF2},
                    {tblADMlinkADR.sU_TelFaxF3, tblADMlinkADR.sTelFaxF3},
                    {tblADMlinkADR.sU_Yubin2, tblADMlinkADR.sYubin2},
                    {tblADMlinkADR.sU_Yubin3, tblADMlinkADR.sYubin3},
                    {tblADMlinkADR.sU_AddressC3, tblADMlinkADR.sAddressC3}
                }

                clsLog.Debug("sOfficeCode：" & OfficeCode, Nothing)

                If dcADRMastar.Count > 0 Then

                    For Each Key As String In dbADRMaster.GetColumns

                        ' Side "0" reads only the base columns and side "1" reads only the sU_
                        ' columns. For example, on side "1", sAddressA1 is skipped and
                        ' sU_AddressA1 is read.
                        If setlPrintSide = "0" And Key.Contains("sU_") Then
                            Continue For

                        ElseIf setlPrintSide = "1" And Not Key.Contains("sU_") Then
                            Continue For

                        End If

                        ' These identifying columns are never copied, so the row keeps its own
                        ' organisation, office code and print side values.
                        Select Case Key

                            '無視するキーワード
                            Case tblADMlinkADR.lPrintSide, tblADMlinkADR.sOfficeCode, tblADMlinkADR.sOrgaID
                                '何もしない

                            Case Else

                                If setlPrintSide = "0" Then
                                    setFieldName = Key
                                Else
                                    setFieldName = after_beforekey(Key)
                                End If

                                ' An existing key is overwritten, so office master values replace
                                ' whatever the row held for that field.
                                If dcOfficeCodeMasterMSD.ContainsKey(setFieldName) Then
                                    dcOfficeCodeMasterMSD(setFieldName) = dcADRMastar(Key)
                                Else
                                    dcOfficeCodeMasterMSD.Add(setFieldName, dcADRMastar(Key))
                                End If

                                clsLog.Debug(Key & "：" & dcADRMastar(Key), Nothing)
                        End Select

                    Next

                Else

                    ' Walks the same columns with the same filter as the branch above, so exactly
                    ' the same keys are affected.
                    For Each Key As String In dbADRMaster.GetColumns

                        If setlPrintSide = "0" And Key.Contains("sU_") Then
                            Continue For

                        ElseIf setlPrintSide = "1" And Not Key.Contains("sU_") Then
                            Continue For

                        End If

                        Select Case Key
                            '無視するキーワード
                            Case tblADMlinkADR.lPrintSide, tblADMlinkADR.sOfficeCode, tblADMlinkADR.sOrgaID
                                '何もしない
                            Case Else
                                If setlPrintSide = "0" Then
                                    setFieldName = Key
                                Else
                                    setFieldName = after_beforekey(Key)
                                End If

                                If dcOfficeCodeMasterMSD.ContainsKey(setFieldName) Then
                                    ' Blanking the fields makes getMSDOutputValue return an empty
                                    ' string for them, so the preview omits those address lines
                                    ' rather than showing the row's own values.
                                    dcOfficeCodeMasterMSD(setFieldName) = String.Empty
                                Else
                                    dcOfficeCodeMasterMSD.Add(setFieldName, String.Empty)
                                End If

                                clsLog.Debug(Key & "：", Nothing)
                        End Select

                    Next

                End If


            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like makePreviewRow, except that the row dictionary first receives the office-code
    ''' address values and the label list is extended with seven fixed address keys.
    ''' </summary>
    Protected Function makePreviewRow_UseOfficeCodeMaster(ByVal PreviewRow As DataRow) As String

        'defineDictionary
        Dim dcMSD As Dictionary(Of String, String) = dbMSD.getRow2dc(PreviewRow)

        Dim previewRowCode As String = ""

        Dim sbPreviewRow As System.Text.StringBuilder = New System.Text.StringBuilder

        sbPreviewRow.AppendLine(gTab(7) & "<div class=""col-md-6 col-sm-12"">")
        sbPreviewRow.AppendLine(gTab(8) & "<table class=""prevbox"">")
        sbPreviewRow.AppendLine(gTab(9) & "<tbody>")
        sbPreviewRow.AppendLine(gTab(9) & "<tr>")
        sbPreviewRow.AppendLine(gTab(10) & "<td align=""center"">")

        Dim previewPath As String
        Dim previewData As Dictionary(Of String, String)

        '******************************************
        'プレビューPathの置換
        '******************************************
        getOfficeCodeValues(dbMSD, dcMSD, PreviewRow)
        ' dcMSD already holds the office-code values at this point, so both the thumbnail below
        ' and the value list are built from the overlaid address.
        clsLog.Debug("プレビューPathの置換", Nothing)

        '備考：プレビュー画像を作ってWEB上に表示するロジックを実行
        'ここのパスもらってくる。

        '20210705スルー戻りに伴う修正
        Dim dummyPath As String = ""


        '画像選択用サムネイル画像を取得
        Dim sThumbnailImg As String = ""
        Dim thumbnailImg As New clsPreview
        ' Same thumbnail call as in makePreviewRow, but now with the overlaid dictionary.
        sThumbnailImg = thumbnailImg.setPreviewHtml(dcMSD, previewData, dc_loginADM, dc_loginOGM, True, dummyPath, DBConnection, Session.SessionID.ToString)

        'プレビュー出力用
        previewPath = dummyPath.Replace("%baseURL%", baseURL)
        ' Resolves %baseURL% after generation, as in makePreviewRow.
        sThumbnailImg = sThumbnailImg.Replace("%baseURL%", baseURL)


        ' As in makePreviewRow, the thumbnail is emitted only when Mode_PDF is "ON".
        If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then

            Dim oPrev As New clsPreview
            Dim BaseFoldername As String = String.Empty

            sbPreviewRow.AppendLine(sThumbnailImg)

        Else

        End If

        sbPreviewRow.AppendLine(gTab(10) & "</td>")
        sbPreviewRow.AppendLine(gTab(9) & "</tr>")
        sbPreviewRow.AppendLine(gTab(9) & "<tr>")
        sbPreviewRow.AppendLine(gTab(10) & "<td valign=""top"">")


        sbPreviewRow.AppendLine(gTab(11) & "<div class=""prev-item in-row-pc in-line-sp""> ")
        sbPreviewRow.AppendLine(gTab(12) & "<h4>")
        sbPreviewRow.AppendLine(gTab(13) & "%Order_str_Genko%")
        sbPreviewRow.AppendLine(gTab(12) & "</h4>")

        '値の出力テンプレート設定
        Dim dcLines As Dictionary(Of String, String)
        ' Templated labels come first; the address keys added below go after them only when the
        ' template lacks them.
        dcLines = getFGFviewDictionary(dcMSD(MSD.sOrgaID), Integer.Parse(dcMSD(MSD.lPrintSide)), DBConnection)

        'dcLinesの中に確認項目が入っていない場合入れてあげる
        If Not dcLines.ContainsKey(MSD.sAddressNm1) Then dcLines.Add(MSD.sAddressNm1, "住所名称")
        ' Each fixed label is added only when absent, so a template label for the same key wins.
        ' These lines still appear only when the overlaid value is non-empty.
        If Not dcLines.ContainsKey(MSD.sYubin1) Then dcLines.Add(MSD.sYubin1, "郵便番号")
        If Not dcLines.ContainsKey(MSD.sAddressA1) Then dcLines.Add(MSD.sAddressA1, "住所１")
        If Not dcLines.ContainsKey(MSD.sAddressB1) Then dcLines.Add(MSD.sAddressB1, "住所２")
        If Not dcLines.ContainsKey(MSD.sAddressC1) Then dcLines.Add(MSD.sAddressC1, "住所３")
        If Not dcLines.ContainsKey(MSD.sTelA1) Then dcLines.Add(MSD.sTelA1, "Tel/Fax1")
        If Not dcLines.ContainsKey(MSD.sTelB1) Then dcLines.Add(MSD.sTelB1, "Tel/Fax2")

        'dcLinesのキーのうち、値が存在するもののみを出力
        For Each Key As String In dcLines.Keys

            ' Values are resolved from the overlaid dictionary, so address keys show office master
            ' values or are omitted when they were blanked.
            Dim value As String = getMSDOutputValue(Key, dcMSD)

            If Not value.Equals("") Then
                sbPreviewRow.AppendLine(gTab(12) & "<dl>")
                sbPreviewRow.AppendLine(gTab(13) & "<dt>" & dcLines(Key) & "</dt>")
                ' Same encoding rule as in makePreviewRow: only the gaiji markup is inserted raw.
                If Key = "sGaiji" Then
                    sbPreviewRow.AppendLine(gTab(13) & "<dd>" & value & "</dd>")
                Else
                    sbPreviewRow.AppendLine(gTab(13) & "<dd>" & System.Net.WebUtility.HtmlEncode(value) & "</dd>")

                End If
                sbPreviewRow.AppendLine(gTab(12) & "</dl>")
            End If
        Next


        sbPreviewRow.AppendLine(gTab(11) & "</div>")
        sbPreviewRow.AppendLine(gTab(10) & "</td>")
        sbPreviewRow.AppendLine(gTab(9) & "</tr>")
        sbPreviewRow.AppendLine(gTab(9) & "</tbody>")

        sbPreviewRow.AppendLine(gTab(8) & "</table>")
        sbPreviewRow.AppendLine(gTab(7) & "</div>")


        ' Returned to mainProc, which concatenates the blocks in row order.
        previewRowCode = sbPreviewRow.ToString()

        Return previewRowCode
    End Function

End Class
