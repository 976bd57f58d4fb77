' Builds QR code images for one record held in a string dictionary, saves each as a 600-pixel JPEG
' in the work directory and returns the file path. makeQRCode first copies an ADM table value into
' dictionary columns named by configuration, when that setting is on. It then takes one of two
' routes: the pattern-file route, or makeQRCode_V5 when the V5 setting is "1". The pattern-file
' route reads the shared qr_format.xml layouts and a per-pattern data file split into three lists;
' makeQRCode_ValueMake matches one list to a layout and makeQRCode_GenkoColConv turns each entry
' into dictionary text. makeQRCode_MakeQR renders the text with ZXing, recolors the dark modules
' and writes the JPEG, and both routes share the character filters and escape helpers.
Imports System.Xml
Imports System.Text
Imports System.Drawing
Imports ZXing
Imports ZXing.QrCode

Partial Public Class clsQRCode
#Region "public type"
    Public Structure QRF_FormatHeader
        Public sFormat As String
        Public sVersion As String
        Public sCopyright As String
        Public sDate As String
    End Structure

    ''' <summary>
    ''' One layout entry from qr_format.xml. makeQRCode_ValueMake uses an entry only when sQRType
    ''' equals the data row's sType and sCareer equals the data row's sQRType.
    ''' </summary>
    Public Structure QRF_FormatData
        Public sNo As String
        ''' <summary>
        ''' Compared with a data row's sQRType. It is also tested for "docomo" (escaping),
        ''' "vodafone"/"softbank" (empty values kept) and "LINE" (no default line break).
        ''' </summary>
        Public sCareer As String
        Public sQRType As String
        ''' <summary>
        ''' Start text of the built value; each matched column's prefix and value is appended after
        ''' it.
        ''' </summary>
        Public sFormat As String
        Public sEndStr As String '各フォーマット情報の最後に付ける１個の文字列を設定する()
        ''' <summary>
        ''' Column definitions in file order. This array is set to an empty array before filling, so
        ''' UBound gives -1 and the column loop is skipped when an entry has no col elements.
        ''' </summary>
        Public tColData() As QRF_FormatColData
    End Structure

    ''' <summary>
    ''' One col element of a layout entry. Its sName links it to data rows with the same sName.
    ''' </summary>
    Public Structure QRF_FormatColData
        Public sNo As String
        Public sName As String
        Public sInit As String
        ''' <summary>
        ''' Prefix written in front of this column's value.
        ''' </summary>
        Public sFormat As String
        Public sMultiLine As String
        ''' <summary>
        ''' Chooses the character filter in makeQRCode_GenkoColConv through the QRF_COLTYPE_
        ''' constants; any other value leaves the text as is.
        ''' </summary>
        Public sType As String
        ''' <summary>
        ''' Parsed with Val. Zero or non-numeric text means no length cap.
        ''' </summary>
        Public sMaxLen As String
    End Structure

    ''' <summary>
    ''' Header of a per-pattern data file. makeQRCode_FormatHeadToDataHead can also derive it from a
    ''' format header.
    ''' </summary>
    Public Structure QRD_DataHeader
        Public sFormat As String
        Public sVersion As String
        Public sCopyright As String
        Public sDate As String
    End Structure

    ''' <summary>
    ''' One child of the data element in a per-pattern data file, read by makeQRCode_QRDataLoad.
    ''' </summary>
    Public Structure QRD_DataData
        Public sPatternID As String
        Public sPrintSide As String
        Public sGenkoID As String
        ''' <summary>
        ''' Either the label to look up, when sSelValue is "固定", or a template in which "%" is
        ''' replaced by the looked-up text.
        ''' </summary>
        Public sValue As String
        Public sQRType As String
        ''' <summary>
        ''' "固定" selects sValue as the label. Any other text is itself the label, and sValue becomes
        ''' the template.
        ''' </summary>
        Public sSelValue As String
        ''' <summary>
        ''' "2" and "3" route the row to the second and third list. Every other value, including a
        ''' missing element, routes it to the first list.
        ''' </summary>
        Public sNo As String
        Public sName As String
        ''' <summary>
        ''' Numeric color text decoded by LngColorToRGB. It is taken from the last matched row.
        ''' </summary>
        Public sColor As String
        Public sType As String
    End Structure
    ''' <summary>
    ''' The three lists a data file is split into, chosen by the iNo argument of makeQRCode. A list
    ''' stays Nothing when no row was routed to it.
    ''' </summary>
    Public Structure QRD_GenkoData
        Public tQRD_DataData1() As QRD_DataData
        Public tQRD_DataData2() As QRD_DataData
        Public tQRD_DataData3() As QRD_DataData
    End Structure
#End Region

#Region "public_const"
    ''' <summary>
    ''' Values of QRF_FormatColData.sType. They select makeQRCode_AllConv, makeQRCode_AlphaConv,
    ''' makeQRCode_TelConv or makeQRCode_KanaConv in makeQRCode_GenkoColConv.
    ''' </summary>
    Public Const QRF_COLTYPE_ALL As String = "all"
    Public Const QRF_COLTYPE_ALPHA As String = "alpha"
    Public Const QRF_COLTYPE_TEL As String = "tel"
    Public Const QRF_COLTYPE_KANA As String = "kana"
#End Region
    ''' <summary>
    ''' Returns "" in three cases: the ADM step is on and finds no row (this also skips the V5
    ''' route), no PTM row matches, or the data file yields no entries. Otherwise returns
    ''' work\&lt;sBaseFileName&gt;.jpg. iNo picks list 1, 2 or 3. Any other iNo, or an empty chosen
    ''' list, writes no image but still returns the path.
    ''' </summary>
    Public Shared Function makeQRCode(ByVal dcMSD As Dictionary(Of String, String), _
                      ByVal sBaseFileName As String, _
                      ByVal iNo As Integer) As String
        Dim sQRFull As String

        Dim tQRF_FormatHeader As QRF_FormatHeader
        Dim tQRF_FormatData() As QRF_FormatData
        Dim tQRD_DataHeader As QRD_DataHeader
        Dim tQRD_DataData() As QRD_DataData
        Dim tQRD_GenkoData As QRD_GenkoData

        Dim sWorkDir As String
        Dim sPatternDir As String
        Dim sQRPatternDir As String
        Dim sPatternQRDir As String
        Dim sQRDataFile As String
        Dim dcWhere As Dictionary(Of String, String)
        Dim sQRFile As String

        Dim sQRValue As String
        Dim bRet As Boolean
        Dim lOneColCount As Long
        Dim lTwoColCount As Long
        Dim lThreeColCount As Long

        Dim tblPTM As clsDataTable

        Dim iRed, iGreen, iBlue As Integer

        Dim tblADM As clsDataTable
        Dim dcADM As Dictionary(Of String, String)
        Dim sQRCode As String   'ADM_QRCode

        clsLog.Debug("sBaseFileName=" & sBaseFileName)
        clsLog.Debug("iNo=" & iNo)
        makeQRCode = ""
        ' The ADM step runs before the route choice, so any column it overwrites in dcMSD is seen
        ' by both routes.
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCode).Equals("1") Then
            'デフォルト設定ロード
            tblADM = New clsDataTable(ADM.tableName)
            dcADM = New Dictionary(Of String, String)
            '------------------------------------------------------------------------------
            'ADMテーブルから該当情報取得
            '------------------------------------------------------------------------------
            dcADM.Add(ADM.sOrgaID, dcMSD(MSD.sOrgaID))
            dcADM.Add(ADM.sSyainNo, dcMSD(MSD.sSyainNo))
            ' The row is matched on the record's sOrgaID and sSyainNo.
            tblADM.DBSelect(tblADM.createWhere(dcADM, , , , False), , , Nothing)
            ' No ADM row ends the call with "", before the V5 check is reached.
            If tblADM.TableValue.Rows.Count = 0 Then
                GoTo makeQRCode_END
            End If

            ' A DBNull sQRCode leaves dcMSD unchanged. Otherwise MSDSetADMQRCode writes the value
            ' into each column configured for the record's print side.
            If Not (IsDBNull(tblADM.TableValue.Rows(0).Item(ADM.sQRCode))) Then
                sQRCode = tblADM.TableValue.Rows(0).Item(ADM.sQRCode)
                'MSDのgenko情報に上書きする
                MSDSetADMQRCode(CInt(dcMSD(MSD.lPrintSide)), dcMSD, sQRCode)
            End If
        End If
        '------------------------------------------------------------------------------
        'QRコード生成URL直接設定の場合は、フォーマットファイルが必要ない為、終了する
        'http://.../BassCard_plainFormat.dll/?f=siteForNote&qr=|MSD.... という形式で
        'ひとつのQRコードを作る場合に用いる(最大７１ｔｙｐｅ)
        '------------------------------------------------------------------------------
        If Not (clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCodeModeV5).Equals("1")) Then
            ' All layout and data structures start empty, so Nothing checks on the three lists
            ' mean "no rows of that kind".
            tQRF_FormatHeader = Nothing
            tQRF_FormatData = Nothing
            tQRD_DataHeader = Nothing
            tQRD_DataData = Nothing
            tQRD_GenkoData = Nothing

            sWorkDir = clsCommon.getBaseDirectory() & "work\"

            sPatternDir = clsCommon.getBaseDirectory() & "cgi\pattern\"
            ' Pattern data lives in a per-organisation folder named after dcMSD's sOrgaID.
            sPatternQRDir = clsCommon.getBaseDirectory() & "cgi\patternstd\" & dcMSD(MSD.sOrgaID) & "\"

            sQRPatternDir = sPatternQRDir & "qr" & "\"

            tblPTM = New clsDataTable(PTM.tableName)

            dcWhere = New Dictionary(Of String, String)
            dcWhere.Add(PTM.sOrgaID, dcMSD(MSD.sOrgaID))
            dcWhere.Add(PTM.lID, dcMSD(MSD.lPatternID))
            dcWhere.Add(PTM.iSide, dcMSD(MSD.lPrintSide))

            ' The PTM row is matched on organisation, pattern ID and print side. Its lIDSeisaku
            ' names the data file.
            tblPTM.DBSelect(tblPTM.createWhere(dcWhere, , , , False), , , Nothing)
            If tblPTM.TableValue.Rows.Count = 0 Then
                GoTo makeQRCode_END
            End If
            '------------------------------------------------------------------------------
            'パターン読込
            '------------------------------------------------------------------------------
            sQRDataFile = sPatternQRDir & "qr" & "\" & Format(Val(tblPTM.TableValue.Rows(0).Item(PTM.lIDSeisaku).ToString), "qr_pattern_0000000000") & ".xml"
            ' The data file path built above pads lIDSeisaku to ten digits inside the qr_pattern_
            ' name. For example, an ID of 42 gives qr_pattern_0000000042.xml in the qr subfolder.
            ' The image path is fixed here, before any image exists.
            sQRFile = sBaseFileName & ".jpg"
            sQRFull = sWorkDir & sQRFile

            bRet = False

#Region "QRフォーマットファイル読み込み"
            ' Layouts must be loaded before values are built. The data file load then fills
            ' tQRD_DataHeader and the three lists.
            bRet = makeQRCode_QRFormatLoad(tQRF_FormatHeader, tQRF_FormatData, tQRD_DataHeader)
            bRet = (makeQRCode_QRDataLoad(sQRDataFile, tQRD_DataHeader, tQRD_GenkoData) <> 0)
#End Region

            ' -1 marks a list that is Nothing. A list that exists always has at least one element,
            ' because makeQRCode_QRDataLoad creates it with ReDim Preserve at index 0.
            lOneColCount = -1
            lTwoColCount = -1
            lThreeColCount = -1

            If Not (IsNothing(tQRD_GenkoData.tQRD_DataData1)) Then
                lOneColCount = tQRD_GenkoData.tQRD_DataData1.Count
            End If
            If Not (IsNothing(tQRD_GenkoData.tQRD_DataData2)) Then
                lTwoColCount = tQRD_GenkoData.tQRD_DataData2.Count
            End If
            If Not (IsNothing(tQRD_GenkoData.tQRD_DataData3)) Then
                lThreeColCount = tQRD_GenkoData.tQRD_DataData3.Count
            End If

            ' Ends with "" only when all three lists are absent. A missing list for the requested
            ' iNo just skips image creation.
            If lOneColCount = -1 And lTwoColCount = -1 And lThreeColCount = -1 Then
                GoTo makeQRCode_END
            End If

            sQRValue = ""
            iRed = 0
            iGreen = 0
            iBlue = 0

            ' makeQRCode_ValueMake also returns the color through iRed, iGreen and iBlue, which
            ' makeQRCode_MakeQR then uses for the dark modules.
            If lOneColCount > -1 And iNo = 1 Then
                sQRValue = makeQRCode_ValueMake(tQRD_GenkoData.tQRD_DataData1, _
                                                dcMSD, _
                                                1, _
                                                tQRF_FormatData, _
                                                iRed, _
                                                iGreen, _
                                                iBlue)
                bRet = makeQRCode_MakeQR(sBaseFileName, sQRValue, iRed, iGreen, iBlue)
            End If
            If lTwoColCount > -1 And iNo = 2 Then
                sQRValue = makeQRCode_ValueMake(tQRD_GenkoData.tQRD_DataData2, _
                                                dcMSD, _
                                                2, _
                                                tQRF_FormatData, _
                                                iRed, _
                                                iGreen, _
                                                iBlue)
                bRet = makeQRCode_MakeQR(sBaseFileName, sQRValue, iRed, iGreen, iBlue)
            End If
            If lThreeColCount > -1 And iNo = 3 Then
                sQRValue = makeQRCode_ValueMake(tQRD_GenkoData.tQRD_DataData3, _
                                                dcMSD, _
                                                3, _
                                                tQRF_FormatData, _
                                                iRed, _
                                                iGreen, _
                                                iBlue)
                bRet = makeQRCode_MakeQR(sBaseFileName, sQRValue, iRed, iGreen, iBlue)
            End If
            clsLog.Debug("sQRFull=" & sQRFull)

            ' The path is returned whether or not one of the three branches above wrote an image.
            makeQRCode = sQRFull

            Return makeQRCode
        Else
            ' In V5 mode the QR settings come from the PTM row itself, so no XML layout or data
            ' file is read.
            Return makeQRCode_V5(dcMSD, sBaseFileName, iNo)
        End If


makeQRCode_END:
        Return makeQRCode
    End Function
    ''' <summary>
    ''' Loads the localized string set whose texts name the QR kinds in makeQRCode_V5. A
    ''' Resouce_Language of "ja" gives resource\LocalizedText.ja.resx; an empty setting gives
    ''' LocalizedText.resx.
    ''' </summary>
    Private Shared Sub resourceInit(ByRef stringResources As Resources.ResXResourceSet)
        Dim ext As String

        ext = ""
        If Not clsSettingXML._dcXMLValue(ConfigKeys.Resouce_Language).Equals("") Then
            ext = ext & "." & clsSettingXML._dcXMLValue(ConfigKeys.Resouce_Language)
        End If
        Dim sLocalizedFile As String = clsCommon.getBaseDirectory() & "resource\LocalizedText" & ext & ".resx"
        stringResources = New Resources.ResXResourceSet(sLocalizedFile)

    End Sub
    ''' <summary>
    ''' V5 route: reads the kind, memo, color and column for QR number iNo from the PTM row and
    ''' builds the text without XML files. It returns "" when no PTM row matches or the kind is
    ''' unknown, and otherwise returns work\&lt;sBaseFileName&gt;.jpg.
    ''' </summary>
    Private Shared Function makeQRCode_V5(ByVal dcMSD As Dictionary(Of String, String), _
                      ByVal sBaseFileName As String, _
                      ByVal iNo As Integer) As String
        Dim sQRFull As String
        Dim sWorkDir As String
        Dim sQRFile As String

        Dim sQRValue As String
        Dim bRet As Boolean
        Dim iRed, iGreen, iBlue As Integer

        Dim tblPTM As clsDataTable
        Dim dcWhere As Dictionary(Of String, String)
        Dim sQRKbn As String
        Dim sQrMemo As String
        Dim sQRColor As String
        Dim sQRColumn As String
        Dim stringResources As Resources.ResXResourceSet
        Dim sQRTypeMecard As String

        clsLog.Debug("sBaseFileName=" & sBaseFileName)
        clsLog.Debug("iNo=" & iNo)
        makeQRCode_V5 = ""

        '------------------------------------------------------------------------------
        'パターン読込
        '------------------------------------------------------------------------------
        tblPTM = New clsDataTable(PTM.tableName)

        ' The keys match makeQRCode's PTM lookup, though they are added in a different order.
        dcWhere = New Dictionary(Of String, String)
        dcWhere.Add(PTM.sOrgaID, dcMSD(MSD.sOrgaID))
        dcWhere.Add(PTM.iSide, dcMSD(MSD.lPrintSide))
        dcWhere.Add(PTM.lID, dcMSD(MSD.lPatternID))
        tblPTM.DBSelect(tblPTM.createWhere(dcWhere, , , , False), , , Nothing)
        ' No PTM row means no image and an empty result.
        If tblPTM.TableValue.Rows.Count = 0 Then
            GoTo makeQRCode_END
        End If


        sWorkDir = clsCommon.getBaseDirectory() & "work\"
        sQRFile = sBaseFileName & ".jpg"
        sQRFull = sWorkDir & sQRFile

        ' Column names are built from iNo, so iNo 2 reads sQR2, sQRMemo2, sQRColor2 and
        ' sQRColumn2. The row must carry these columns for the given iNo.
        sQRKbn = tblPTM.TableValue.Rows(0).Item("sQR" & iNo)
        sQrMemo = tblPTM.TableValue.Rows(0).Item("sQRMemo" & iNo)
        sQRColor = tblPTM.TableValue.Rows(0).Item("sQRColor" & iNo)
        sQRColumn = tblPTM.TableValue.Rows(0).Item("sQRColumn" & iNo)

        '種類別の対処
        stringResources = Nothing
        ' The kind names compared below come from this resource set, so the text stored in
        ' sQR<iNo> must match the localized strings.
        resourceInit(stringResources)

        sQRTypeMecard = stringResources.GetString("Column_QRType_Contact")

        sQRValue = ""
        ' Each Case compares sQRKbn with a localized text. The first equal text wins.
        Select Case sQRKbn
            Case stringResources.GetString("Column_QRType_Contact")
                ' Contact kind: a MECARD text with the name as family,given. It has three TEL
                ' fields filtered to digits and tabs by makeQRCode_TelConv, and three EMAIL
                ' fields. Empty source values still produce their empty fields.
                sQRValue = sQRValue & "MECARD:"
                sQRValue = sQRValue & "N:" & dcMSD(MSD.sNameSei) & "," & dcMSD(MSD.sNameMei) & ";"
                sQRValue = sQRValue & "TEL:" & makeQRCode_TelConv(dcMSD(MSD.sTelA1).ToString) & ";"
                sQRValue = sQRValue & "TEL:" & makeQRCode_TelConv(dcMSD(MSD.sTelB1).ToString) & ";"
                sQRValue = sQRValue & "TEL:" & makeQRCode_TelConv(dcMSD(MSD.sFax1).ToString) & ";"
                sQRValue = sQRValue & "EMAIL:" & dcMSD(MSD.sEmail) & ";"
                sQRValue = sQRValue & "EMAIL:" & dcMSD(MSD.sEmail2) & ";"
                sQRValue = sQRValue & "EMAIL:" & dcMSD(MSD.sEmail3)
            ' URL kind: a column name takes priority over the memo. With neither, the value stays
            ' empty but an image is still written.
            Case stringResources.GetString("Column_QRType_URL")
                If sQRColumn = "" Then
                    If sQrMemo <> "" Then
                        sQRValue = sQRValue & "URL:" & sQrMemo
                    End If
                Else
                    sQRValue = sQRValue & "URL:" & dcMSD(sQRColumn)
                End If
            ' Memo kind: the raw column value or memo, with no prefix and no filtering.
            Case stringResources.GetString("Column_QRType_Memo")
                If sQRColumn = "" Then
                    If sQrMemo <> "" Then
                        sQRValue = sQRValue & sQrMemo
                    End If
                Else
                    sQRValue = sQRValue & dcMSD(sQRColumn)
                End If
            ' LINE kind: the memo is a template, and each "%" is replaced by the column value, or
            ' by nothing when no column is set. An empty memo leaves the value empty.
            Case stringResources.GetString("Column_QRType_LINE")
                If sQrMemo <> "" Then
                    Dim strTmp As String = ""
                    Dim sQrMemoTmp As String = sQrMemo
                    If sQRColumn <> "" Then
                        strTmp = dcMSD(sQRColumn)
                    End If
                    sQrMemoTmp = sQrMemoTmp.Replace("%", strTmp)
                    sQRValue = sQRValue & sQrMemoTmp
                End If
            ' vCard kind: jumps straight to rendering with an empty value.
            Case stringResources.GetString("Column_QRType_vCard")
                GoTo ok
            ' An unknown kind returns "" and writes no image.
            Case Else
                GoTo makeQRCode_END
        End Select
ok:
        iRed = 0
        iGreen = 0
        iBlue = 0
        ' sQRColor is decoded like the data-file colors, so empty or non-numeric text gives black.
        LngColorToRGB(sQRColor, iRed, iGreen, iBlue)
        bRet = False
        bRet = makeQRCode_MakeQR(sBaseFileName, sQRValue, iRed, iGreen, iBlue)

        clsLog.Debug("sQRFull=" & sQRFull)

        ' The path is returned whatever makeQRCode_MakeQR reported.
        makeQRCode_V5 = sQRFull

        Return makeQRCode_V5

makeQRCode_END:
        Return makeQRCode_V5

    End Function
#Region "QRFormatLoad"
    ''' <summary>
    ''' Reads cgi\pattern\qr_format.xml into the header and layout array. tQRD_DataHeader is not
    ''' touched here, and the outcome is only written to the log through lRtn.
    ''' </summary>
    Private Shared Function makeQRCode_QRFormatLoad(ByRef tQRF_FormatHeader As QRF_FormatHeader, _
                                                    ByRef tQRF_FormatData() As QRF_FormatData, _
                                                    ByRef tQRD_DataHeader As QRD_DataHeader _
                                                    ) As Boolean
        makeQRCode_QRFormatLoad = False
        Dim sPatternDir As String
        Dim sQRFormatFile As String
        Dim lRtn As Long

        sPatternDir = clsCommon.getBaseDirectory() & "cgi\pattern\"


        sQRFormatFile = sPatternDir & "qr_format.xml"
        clsLog.Debug("sQRFormatFile=" & sQRFormatFile)
        ' On a load failure tQRF_FormatData is an empty array, so makeQRCode_ValueMake finds no
        ' layout and returns "".
        lRtn = makeQRCode_QRFormatXMLLeadToStruct(sQRFormatFile, tQRF_FormatHeader, tQRF_FormatData)
        clsLog.Debug("lRtn=" & lRtn)

        Return makeQRCode_QRFormatLoad
    End Function

    ''' <summary>
    ''' Reads the format file: the header from the root's children (format, version, copyright,
    ''' date, as in the pattern files) and one format entry per child of the data element (no,
    ''' career, qrtype, format, endstr), with its columns from the entry's col elements (no, name,
    ''' init, format, multiline, type, maxlen). Missing elements stay Nothing. Returns the index of
    ''' the last entry, -1 for none, or 0 when the file cannot be loaded.
    ''' </summary>
    Private Shared Function makeQRCode_QRFormatXMLLeadToStruct(ByVal sFile As String, _
                                                               ByRef tQRF_FormatHeader As QRF_FormatHeader, _
                                                               ByRef tQRF_FormatData() As QRF_FormatData) As Long
        makeQRCode_QRFormatXMLLeadToStruct = 0
        ' Starts from an empty array so callers never see Nothing, even when the file cannot be
        ' loaded.
        tQRF_FormatData = New QRF_FormatData() {}

        Dim xmlDoc As New XmlDocument
        Try
            xmlDoc.Load(sFile)
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            Return makeQRCode_QRFormatXMLLeadToStruct
        End Try

        Dim xmlRoot As XmlNode = xmlDoc.DocumentElement
        ' Every child of the root is tried as a header. A child missing an element throws when
        ' InnerText is read on Nothing, and the exception is swallowed. Fields set before the
        ' failing one are kept, and a later complete child overwrites earlier ones.
        For Each xmlChildNode As XmlNode In xmlRoot.ChildNodes
            Try
                tQRF_FormatHeader.sFormat = xmlChildNode.Item("format").InnerText
                tQRF_FormatHeader.sVersion = xmlChildNode.Item("version").InnerText
                tQRF_FormatHeader.sCopyright = xmlChildNode.Item("copyright").InnerText
                tQRF_FormatHeader.sDate = xmlChildNode.Item("date").InnerText
            Catch ex As Exception

            End Try
        Next

        Dim lValue As Long = -1
        ' Each child of the data element becomes one layout entry, in document order.
        For Each xmlFormatNode As XmlNode In xmlRoot.Item("data").ChildNodes
            lValue = lValue + 1
            ' The array grows by one per entry, so lValue always equals its last index.
            ReDim Preserve tQRF_FormatData(lValue)
            ' An empty column array lets UBound return -1 when the entry has no col elements.
            tQRF_FormatData(lValue).tColData = New QRF_FormatColData() {}
            ' Fields are read in order until the first missing element. Later fields of that entry
            ' stay Nothing.
            Try
                tQRF_FormatData(lValue).sNo = xmlFormatNode.Item("no").InnerText
                tQRF_FormatData(lValue).sCareer = xmlFormatNode.Item("career").InnerText
                tQRF_FormatData(lValue).sQRType = xmlFormatNode.Item("qrtype").InnerText
                tQRF_FormatData(lValue).sFormat = xmlFormatNode.Item("format").InnerText
                tQRF_FormatData(lValue).sEndStr = xmlFormatNode.Item("endstr").InnerText
            Catch ex As Exception

            End Try

            Dim lCol As Long = -1
            ' Only direct col children are read. Each keeps the fields read before any missing
            ' element.
            For Each xmlColNode As XmlNode In xmlFormatNode.SelectNodes("col")
                lCol = lCol + 1
                ReDim Preserve tQRF_FormatData(lValue).tColData(lCol)
                Try
                    tQRF_FormatData(lValue).tColData(lCol).sNo = xmlColNode.Item("no").InnerText
                    tQRF_FormatData(lValue).tColData(lCol).sName = xmlColNode.Item("name").InnerText
                    tQRF_FormatData(lValue).tColData(lCol).sInit = xmlColNode.Item("init").InnerText
                    tQRF_FormatData(lValue).tColData(lCol).sFormat = xmlColNode.Item("format").InnerText
                    tQRF_FormatData(lValue).tColData(lCol).sMultiLine = xmlColNode.Item("multiline").InnerText
                    tQRF_FormatData(lValue).tColData(lCol).sType = xmlColNode.Item("type").InnerText
                    tQRF_FormatData(lValue).tColData(lCol).sMaxLen = xmlColNode.Item("maxlen").InnerText
                Catch ex As Exception

                End Try
            Next
        Next

        makeQRCode_QRFormatXMLLeadToStruct = lValue
        Return makeQRCode_QRFormatXMLLeadToStruct
    End Function

    ''' <summary>
    ''' Derives a data header from a format header. The format text is split on single spaces and
    ''' rejoined with one trailing space each, then "Data" is appended. For example, "A B" gives "A
    ''' B Data" and "A  B" keeps its double space as "A  B Data".
    ''' </summary>
    Private Shared Sub makeQRCode_FormatHeadToDataHead(ByRef tQRF_FormatHeader As QRF_FormatHeader, _
                                                       ByRef tQRD_DataHeader As QRD_DataHeader)
        Dim sWork() As String
        Dim sFormat As String
        Dim lCount As Long

        sWork = Nothing
        sFormat = ""
        lCount = 0
        sWork = Split(tQRF_FormatHeader.sFormat, Space(1))
        For lCount = 0 To sWork.Count - 1
            sFormat = sFormat & sWork(lCount) & Space(1)
        Next
        sFormat = sFormat & "Data"
        tQRD_DataHeader.sFormat = sFormat
        tQRD_DataHeader.sCopyright = tQRF_FormatHeader.sCopyright
        tQRD_DataHeader.sVersion = tQRF_FormatHeader.sVersion
        tQRD_DataHeader.sDate = tQRF_FormatHeader.sDate
    End Sub

#End Region

#Region "QRDataLoad"
    ''' <summary>
    ''' Reads a per-pattern data file. The header goes to tQRD_DataHeader, and each data child goes
    ''' into one of the three lists by its no element. Returns the index of the last data child, -1
    ''' when there are none, and 0 when the file cannot be loaded. In that last case the lists stay
    ''' as passed in.
    ''' </summary>
    Private Shared Function makeQRCode_QRDataLoad(ByVal sFile As String, _
                                                  ByRef tQRD_DataHeader As QRD_DataHeader, _
                                                  ByRef tQRD_GenkoData As QRD_GenkoData) As Long
        makeQRCode_QRDataLoad = 0

        clsLog.Debug("sFile=" & sFile)

        Dim xmlDoc As XmlDocument

        Dim xmlRoot As XmlNode
        Dim xmlChildNode As XmlNode

        Dim xmlDataNode As XmlNode
        Dim xmlGenkoNode As XmlNode

        Dim lNodeCount As Long
        Dim lChildNodeCount As Long
        Dim tQRD_DataData As QRD_DataData

        Dim iCol1 As Integer
        Dim iCol2 As Integer
        Dim iCol3 As Integer

        Dim lValue As Long

        xmlDoc = New XmlDocument
        Try
            xmlDoc.Load(sFile)
        Catch ex As Exception

            ' A file that cannot be loaded is not logged here. The caller sees 0 and lists that
            ' are still Nothing.
            GoTo LoadEnd
        End Try


        xmlRoot = xmlDoc.DocumentElement
        lNodeCount = 0
        lChildNodeCount = 0

        ' Same header rule as the format file: each root child is tried, missing elements are
        ' swallowed, and the last complete child wins.
        For Each xmlChildNode In xmlRoot.ChildNodes
            Try
                xmlDataNode = xmlChildNode
                tQRD_DataHeader.sFormat = xmlDataNode.Item("format").InnerText
                tQRD_DataHeader.sVersion = xmlDataNode.Item("version").InnerText
                tQRD_DataHeader.sCopyright = xmlDataNode.Item("copyright").InnerText
                tQRD_DataHeader.sDate = xmlDataNode.Item("date").InnerText
            Catch ex As Exception

            End Try
        Next

        tQRD_DataData = Nothing
        lValue = -1
        iCol1 = -1
        iCol2 = -1
        iCol3 = -1
        For Each xmlGenkoNode In xmlRoot.Item("data").ChildNodes
            lValue = lValue + 1
            ' Clearing the row first stops values of the previous child from carrying into a child
            ' that lacks some elements.
            tQRD_DataData = Nothing

            Try
                tQRD_DataData.sPrintSide = xmlGenkoNode.Item("printside").InnerText
                tQRD_DataData.sPatternID = xmlGenkoNode.Item("patternid").InnerText
                tQRD_DataData.sGenkoID = xmlGenkoNode.Item("genkoid").InnerText
                tQRD_DataData.sValue = xmlGenkoNode.Item("value").InnerText
                tQRD_DataData.sQRType = xmlGenkoNode.Item("qrtype").InnerText
                tQRD_DataData.sSelValue = xmlGenkoNode.Item("selvalue").InnerText
                tQRD_DataData.sNo = xmlGenkoNode.Item("no").InnerText
                tQRD_DataData.sName = xmlGenkoNode.Item("name").InnerText
                tQRD_DataData.sColor = xmlGenkoNode.Item("color").InnerText
                tQRD_DataData.sType = xmlGenkoNode.Item("type").InnerText
            Catch ex As Exception

            End Try
            ' Routing example: rows with no "1", "2", "1", "3" in that order give list 1 two rows,
            ' list 2 one row and list 3 one row, each list keeping file order.
            Select Case tQRD_DataData.sNo
                Case "2"
                    iCol2 = iCol2 + 1
                    ReDim Preserve tQRD_GenkoData.tQRD_DataData2(iCol2)
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sPrintSide = tQRD_DataData.sPrintSide
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sPatternID = tQRD_DataData.sPatternID
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sGenkoID = tQRD_DataData.sGenkoID
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sValue = tQRD_DataData.sValue
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sQRType = tQRD_DataData.sQRType
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sSelValue = tQRD_DataData.sSelValue
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sNo = tQRD_DataData.sNo
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sName = tQRD_DataData.sName
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sColor = tQRD_DataData.sColor
                    tQRD_GenkoData.tQRD_DataData2(iCol2).sType = tQRD_DataData.sType
                    GoTo loopnext
                Case "3"
                    iCol3 = iCol3 + 1
                    ReDim Preserve tQRD_GenkoData.tQRD_DataData3(iCol3)
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sPrintSide = tQRD_DataData.sPrintSide
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sPatternID = tQRD_DataData.sPatternID
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sGenkoID = tQRD_DataData.sGenkoID
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sValue = tQRD_DataData.sValue
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sQRType = tQRD_DataData.sQRType
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sSelValue = tQRD_DataData.sSelValue
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sNo = tQRD_DataData.sNo
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sName = tQRD_DataData.sName
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sColor = tQRD_DataData.sColor
                    tQRD_GenkoData.tQRD_DataData3(iCol3).sType = tQRD_DataData.sType
                    GoTo loopnext
                ' Any no other than "2" or "3", including Nothing, goes to the first list.
                Case Else
                    iCol1 = iCol1 + 1
                    ReDim Preserve tQRD_GenkoData.tQRD_DataData1(iCol1)
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sPrintSide = tQRD_DataData.sPrintSide
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sPatternID = tQRD_DataData.sPatternID
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sGenkoID = tQRD_DataData.sGenkoID
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sValue = tQRD_DataData.sValue
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sQRType = tQRD_DataData.sQRType
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sSelValue = tQRD_DataData.sSelValue
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sNo = tQRD_DataData.sNo
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sName = tQRD_DataData.sName
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sColor = tQRD_DataData.sColor
                    tQRD_GenkoData.tQRD_DataData1(iCol1).sType = tQRD_DataData.sType
            End Select
loopnext:
        Next

        ' Reached only after a successful load. The failure path jumps past it and keeps 0.
        makeQRCode_QRDataLoad = lValue
LoadEnd:
        Return makeQRCode_QRDataLoad
    End Function
#End Region

#Region "QRValueMake"
    ''' <summary>
    ''' Builds the QR text for one list. It finds every layout whose sQRType equals the list's first
    ''' row sType and whose sCareer equals that row's sQRType; the last matching layout's text is
    ''' returned. Each layout column takes the first row with the same sName. The first row must
    ''' exist, and the layouts array must not be Nothing. Returns "" when no layout matches.
    ''' </summary>
    Private Shared Function makeQRCode_ValueMake(ByVal ltQRD_Data() As QRD_DataData, _
                                                 ByVal dcMSD As Dictionary(Of String, String), _
                                                 ByVal iNo As Integer, _
                                                 ByVal tQRF_FormatData() As QRF_FormatData, _
                                                 ByRef iRed As Integer, _
                                                 ByRef iGreen As Integer, _
                                                 ByRef iBlue As Integer) As String
        makeQRCode_ValueMake = ""
        Dim sFormat As String
        Dim lColCount As Long
        Dim lQRColCount As Long
        Dim lCopy As Long
        Dim lColCount2 As Long

        Dim sValue As String
        Dim sColor As String
        Dim bCopy As Boolean

        sFormat = ""
        lColCount = 0
        lQRColCount = 0
        lCopy = 0
        lColCount2 = 0

        sValue = ""
        sColor = ""
        bCopy = False
        lCopy = 0

        ' A later matching layout restarts sFormat from its own start text, discarding what
        ' earlier matches built.
        For lColCount = 0 To tQRF_FormatData.Count - 1
            If (ltQRD_Data(0).sType = tQRF_FormatData(lColCount).sQRType) And _
                (ltQRD_Data(0).sQRType = tQRF_FormatData(lColCount).sCareer) Then
                sFormat = tQRF_FormatData(lColCount).sFormat
                ' Layout column order, not data row order, decides the order of fields in the
                ' result.
                For lQRColCount = 0 To UBound(tQRF_FormatData(lColCount).tColData)
                    For lColCount2 = 0 To UBound(ltQRD_Data)
                        ' Exit For below means only the first data row with this name is used.
                        If tQRF_FormatData(lColCount).tColData(lQRColCount).sName = ltQRD_Data(lColCount2).sName Then
                            ' A "固定" row uses its sValue as the label with no template. Otherwise
                            ' sSelValue is the label and sValue is the template passed on.
                            If ltQRD_Data(lColCount2).sSelValue = "固定" Then
                                sValue = makeQRCode_GenkoColConv(ltQRD_Data(lColCount2).sValue, _
                                                                 dcMSD, _
                                                                 tQRF_FormatData(lColCount).sCareer, _
                                                                 tQRF_FormatData(lColCount).tColData(lQRColCount), _
                                                                 "", _
                                                                 tQRF_FormatData(lColCount).sQRType)
                            Else
                                sValue = makeQRCode_GenkoColConv(ltQRD_Data(lColCount2).sSelValue, _
                                                                 dcMSD, _
                                                                 tQRF_FormatData(lColCount).sCareer, _
                                                                 tQRF_FormatData(lColCount).tColData(lQRColCount), _
                                                                 ltQRD_Data(lColCount2).sValue, _
                                                                 tQRF_FormatData(lColCount).sQRType)
                            End If
                            ' For "vodafone" and "softbank" rows every matched column is written,
                            ' even an empty one, with its prefix and end text.
                            If (ltQRD_Data(0).sQRType = "vodafone") Or _
                                (ltQRD_Data(0).sQRType = "softbank") Then
                                sFormat = sFormat & tQRF_FormatData(lColCount).tColData(lQRColCount).sFormat & sValue
                                sFormat = sFormat & IIf(tQRF_FormatData(lColCount).sEndStr = "", ChrW(13) & ChrW(10), tQRF_FormatData(lColCount).sEndStr)
                                lCopy = lCopy + 1
                            Else
                                ' For other rows, a blank or whitespace-only value drops the
                                ' column and its prefix entirely.
                                If Len(Trim(sValue)) <> 0 Then
                                    '２行出力対応
                                    If tQRF_FormatData(lColCount).sCareer = "LINE" Then
                                        ' LINE layouts get only sEndStr after the value. An empty
                                        ' sEndStr adds nothing, where other layouts fall back to
                                        ' CR LF.
                                        sFormat = sFormat & tQRF_FormatData(lColCount).tColData(lQRColCount).sFormat & sValue & _
                                            tQRF_FormatData(lColCount).sEndStr
                                    Else
                                        ' Example: start text "P", prefix "N:", value "X", sEndStr
                                        ' ";" appends "N:X;". After the column loop one more ";"
                                        ' is added, giving "PN:X;;". With an empty sEndStr the
                                        ' result is "PN:X" followed by CR LF.
                                        sFormat = sFormat & tQRF_FormatData(lColCount).tColData(lQRColCount).sFormat & sValue
                                        sFormat = sFormat & IIf(tQRF_FormatData(lColCount).sEndStr = "", ChrW(13) & ChrW(10), tQRF_FormatData(lColCount).sEndStr)
                                    End If
                                    lCopy = lCopy + 1
                                End If
                            End If
                            ' The color of the last matched row is used for the whole code.
                            sColor = ltQRD_Data(lColCount2).sColor
                            Exit For
                        End If
                    Next
                Next
                '２行出力対応
                sFormat = sFormat & tQRF_FormatData(lColCount).sEndStr
                ' lCopy counts written columns across all matching layouts. When none were written
                ' the text becomes a single space.
                If lCopy = 0 Then
                    sFormat = " "
                End If
            End If
        Next

        clsLog.Debug("sValue=" & sFormat)

        ' With no match sColor stays "", so the color is black.
        LngColorToRGB(sColor, iRed, iGreen, iBlue)
        clsLog.Debug("iRed=" & iRed & _
                     ":iGreen=" & iGreen & _
                     ":iBlue=" & iBlue)

        makeQRCode_ValueMake = sFormat

        Return makeQRCode_ValueMake
    End Function

    ''' <summary>
    ''' Splits a packed color number into its three low bytes, read from lowest to highest as red,
    ''' green and blue. For example, "16711935" (hex FF00FF) gives red 255, green 0 and blue 255.
    ''' Val turns non-numeric or empty text into 0, which gives black.
    ''' </summary>
    Public Shared Sub LngColorToRGB(ByVal sColor As String, _
                                  ByRef iRed As Integer, _
                                  ByRef iGreen As Integer, _
                                  ByRef iBlue As Integer)
        Dim lColor As Long
        Dim sBackSpace As String

        lColor = CLng(Val(sColor))
        sBackSpace = vbNewLine

        ' Masks keep one byte each, so any bits above the third byte are ignored.
        iRed = lColor And &HFF&
        iGreen = (lColor And &HFF00&) \ 256
        iBlue = (lColor And &HFF0000) \ &H10000
    End Sub
#End Region

    ''' <summary>
    ''' Turns one data row into text. It looks up the label in sStr in dcMSD, applies the column's
    ''' character filter and, for "docomo", escaping. It then fills the optional "%" template in
    ''' sValue and caps the length at ltCol.sMaxLen, or at 18 for docomo names. A label that is not
    ''' recognized is used as literal text. A recognized label whose key is missing from dcMSD
    ''' throws.
    ''' </summary>
    Public Shared Function makeQRCode_GenkoColConv(ByVal sStr As String, _
                                                    ByVal dcMSD As Dictionary(Of String, String), _
                                                    ByVal sCarrer As String, _
                                                    ByVal ltCol As QRF_FormatColData, _
                                                    Optional ByVal sValue As String = "", _
                                                    Optional ByVal sType As String = "") As String
        makeQRCode_GenkoColConv = ""
        Dim sRtn As String
        Dim lLen As Long
        Dim sRubiSei As String
        Dim sRubiMei As String
        Dim bConvStr As Boolean
        lLen = 0
        sRubiSei = ""
        sRubiMei = ""
        bConvStr = False
        sRtn = Nothing
        ' Val gives 0 for empty or non-numeric sMaxLen, and 0 later disables the cap.
        lLen = Val(ltCol.sMaxLen)   'ltCol.lColLen

        ' The first Select covers name, organisation, phone, mail and free fields. Its Case Else
        ' keeps sStr itself as the text.
        Select Case sStr
            Case "企業名"
                sRtn = dcMSD(MSD.sKaisyaNm).ToString
            Case "組織名"
                sRtn = dcMSD(MSD.sSosikiNm).ToString
            Case "部署名１"
                sRtn = dcMSD(MSD.sBusyoNm1).ToString
            Case "部署名２"
                sRtn = dcMSD(MSD.sBusyoNm2).ToString
            Case "部署名３"
                sRtn = dcMSD(MSD.sBusyoNm3).ToString
            Case "役職名１"
                sRtn = dcMSD(MSD.sYakuNm1).ToString
            Case "役職名２"
                sRtn = dcMSD(MSD.sYakuNm2).ToString
            Case "資格名１"
                sRtn = dcMSD(MSD.sSikakuNm1).ToString
            Case "資格名２"
                sRtn = dcMSD(MSD.sSikakuNm2).ToString
            Case "姓＋名"
                ' Family and given name are joined by a tab. Only the docomo branch turns that tab
                ' into a comma.
                sRtn = dcMSD(MSD.sNameSei).ToString & ChrW(9) & dcMSD(MSD.sNameMei).ToString
            Case "姓"
                sRtn = dcMSD(MSD.sNameSei).ToString
            Case "名"
                sRtn = dcMSD(MSD.sNameMei).ToString
            Case "ルビ姓＋名"
                ' Reading texts are passed through clsCommon's rubi helpers before use.
                sRubiSei = clsCommon.unFormatRubi(clsCommon.isMonoRubi(dcMSD(MSD.sRubiSei)), dcMSD(MSD.sRubiSei))
                sRubiMei = clsCommon.unFormatRubi(clsCommon.isMonoRubi(dcMSD(MSD.sRubiMei)), dcMSD(MSD.sRubiMei))
                sRtn = sRubiSei & ChrW(9) & sRubiMei
            Case "ルビ姓"
                sRubiSei = clsCommon.unFormatRubi(clsCommon.isMonoRubi(dcMSD(MSD.sRubiSei)), dcMSD(MSD.sRubiSei))
                sRtn = sRubiSei
            Case "ルビ名"
                sRubiMei = clsCommon.unFormatRubi(clsCommon.isMonoRubi(dcMSD(MSD.sRubiMei)), dcMSD(MSD.sRubiMei))
                sRtn = sRubiMei
            Case "携帯電話１"
                ' Phone labels are reduced to digits and tabs at once, through makeQRCode_TelConv.
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sKeitai).ToString)
            Case "携帯電話２"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sKeitai2).ToString)
            Case "携帯電話３"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sKeitai3).ToString)
            Case "URL"
                sRtn = dcMSD(MSD.sURL).ToString
            Case "EMail1"
                sRtn = dcMSD(MSD.sEmail).ToString
            Case "EMail2"
                sRtn = dcMSD(MSD.sEmail2).ToString
            Case "EMail3"
                sRtn = dcMSD(MSD.sEmail3).ToString
            Case "ﾊﾟｿ通 ID"
                sRtn = dcMSD(MSD.sPasoID).ToString
            Case "社員番号"
                sRtn = dcMSD(MSD.sSyainNo).ToString
            Case "名刺番号"
                sRtn = dcMSD(MSD.sMeishiNo).ToString
            Case "ﾎﾞｲｽMailNo"
                sRtn = dcMSD(MSD.sVmail).ToString
            Case "自由定義１"
                sRtn = dcMSD(MSD.sFree1).ToString
            Case "自由定義２"
                sRtn = dcMSD(MSD.sFree2).ToString
            Case "自由定義３"
                sRtn = dcMSD(MSD.sFree3).ToString
            Case "自由定義４"
                sRtn = dcMSD(MSD.sFree4).ToString
            Case "自由定義５"
                sRtn = dcMSD(MSD.sFree5).ToString
            Case "自由定義６"
                sRtn = dcMSD(MSD.sFree6).ToString
            Case "自由定義７"
                sRtn = dcMSD(MSD.sFree7).ToString
            Case "自由定義８"
                sRtn = dcMSD(MSD.sFree8).ToString
            Case "自由定義９"
                sRtn = dcMSD(MSD.sFree9).ToString
            Case "自由定義１０"
                sRtn = dcMSD(MSD.sFree10).ToString
            Case Else
                sRtn = sStr
        End Select

        ' The second Select covers address and TEL/FAX labels. Its empty Case Else keeps the
        ' result of the first Select, so a label appears in only one of the two.
        Select Case sStr
            Case "住所名称1"
                sRtn = dcMSD(MSD.sAddressNm1).ToString
            Case "郵便番号1"
                sRtn = dcMSD(MSD.sYubin1).ToString
            Case "住所 1-1"
                sRtn = dcMSD(MSD.sAddressA1).ToString
            Case "住所 1-2"
                sRtn = dcMSD(MSD.sAddressB1).ToString
            Case "住所 1-3"
                sRtn = dcMSD(MSD.sAddressC1).ToString
            Case "TEL/FAX1-1"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelA1))
            Case "TEL/FAX1-2"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelB1))
            Case "TEL/FAX1-3"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sFax1))
            Case "TEL/FAX1-4"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxD1))
            Case "TEL/FAX1-5"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxE1))
            Case "TEL/FAX1-6"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxF1))
            Case "住所名称2"
                sRtn = dcMSD(MSD.sAddressNm2).ToString
            Case "郵便番号2"
                sRtn = dcMSD(MSD.sYubin2).ToString
            Case "住所 2-1"
                sRtn = dcMSD(MSD.sAddressA2).ToString
            Case "住所 2-2"
                sRtn = dcMSD(MSD.sAddressB2).ToString
            Case "住所 2-3"
                sRtn = dcMSD(MSD.sAddressC2).ToString
            Case "TEL/FAX2-1"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelA2))
            Case "TEL/FAX2-2"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelB2))
            Case "TEL/FAX2-3"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sFax2))
            Case "TEL/FAX2-4"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxD2))
            Case "TEL/FAX2-5"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxE2))
            Case "TEL/FAX2-6"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxF2))
            Case "住所名称3"
                sRtn = dcMSD(MSD.sAddressNm3).ToString
            Case "郵便番号3"
                sRtn = dcMSD(MSD.sYubin3).ToString
            Case "住所 3-1"
                sRtn = dcMSD(MSD.sAddressA3).ToString
            Case "住所 3-2"
                sRtn = dcMSD(MSD.sAddressB3).ToString
            Case "住所 3-3"
                sRtn = dcMSD(MSD.sAddressC3).ToString
            Case "TEL/FAX3-1"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelA3))
            Case "TEL/FAX3-2"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelB3))
            Case "TEL/FAX3-3"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sFax3))
            Case "TEL/FAX3-4"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxD3))
            Case "TEL/FAX3-5"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxE3))
            Case "TEL/FAX3-6"
                sRtn = makeQRCode_TelConv(dcMSD(MSD.sTelFaxF3))
            Case Else
        End Select

        '列の種類に応じて文字を変換する
        Select Case ltCol.sType
            ' The filter runs on the looked-up text, before escaping and before the template is
            ' applied.
            Case QRF_COLTYPE_ALL
                sRtn = makeQRCode_AllConv(sRtn)
            Case QRF_COLTYPE_ALPHA
                sRtn = makeQRCode_AlphaConv(sRtn)
            Case QRF_COLTYPE_TEL
                sRtn = makeQRCode_TelConv(sRtn)
            Case QRF_COLTYPE_KANA
                sRtn = makeQRCode_KanaConv(sRtn)
        End Select

        ' docomo escaping runs after the type filter. A type of "メモ" skips escaping but not the
        ' name handling below.
        If sCarrer = "docomo" Then
            '20130514 "メモ"は変換しない
            If (sType <> "メモ") Then
                sRtn = makeQRCode_DocomoConv(sRtn)
            End If
            Select Case sStr
                Case "姓＋名"
                    sRtn = Replace(sRtn, vbTab, ",")
                    ' For both name labels the cap becomes 18 characters. It applies only when
                    ' sMaxLen is non-zero. Example: "X<Tab>Y" becomes "X,Y" and stays within 18.
                    lLen = 18
                Case "ルビ姓＋名"
                    sRtn = Replace(sRtn, vbTab, ",")
                    lLen = 18
                Case Else
                    'うしろへ進む
            End Select
        End If


        ' The template is used only when sValue is not blank and has a "%" after its first
        ' character. A "%" at position 0 alone is not found by IndexOf(...) > 0.
        If Len(Trim(sValue)) <> 0 Then
            If sValue.IndexOf("%") > 0 Then
                ' Every "%" is replaced. Example: template "TEL:%" and text "0312345678" give
                ' "TEL:0312345678".
                sRtn = sValue.Replace("%", sRtn)

                ' For phone and TEL/FAX labels the filled template is filtered again to digits and
                ' tabs. The example above then becomes "0312345678", because the template's other
                ' characters are dropped.
                Select Case sStr
                    Case "携帯電話１"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "携帯電話２"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "携帯電話３"
                        sRtn = makeQRCode_TelConv(sRtn)

                    Case "TEL/FAX1-1"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX1-2"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX1-3"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX1-4"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX1-5"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX1-6"
                        sRtn = makeQRCode_TelConv(sRtn)

                    Case "TEL/FAX2-1"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX2-2"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX2-3"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX2-4"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX2-5"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX2-6"
                        sRtn = makeQRCode_TelConv(sRtn)

                    Case "TEL/FAX3-1"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX3-2"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX3-3"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX3-4"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX3-5"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case "TEL/FAX3-6"
                        sRtn = makeQRCode_TelConv(sRtn)
                    Case Else
                        'Do Nothing
                End Select
            End If
        End If
        ' Truncation comes last, so prefixes and template text count toward the cap.
        If Val(ltCol.sMaxLen) <> 0 Then
            sRtn = makeQRCode_StrLenChange(sRtn, lLen)
        End If


        makeQRCode_GenkoColConv = sRtn

        Return makeQRCode_GenkoColConv
    End Function
    ''' <summary>
    ''' Keeps the first lLen characters of sStr through Mid. For example, "ABCDEFG" with 3 gives
    ''' "ABC", and a string shorter than lLen is returned whole.
    ''' </summary>
    Public Shared Function makeQRCode_StrLenChange(ByVal sStr As String, ByVal lLen As Long) As String
        makeQRCode_StrLenChange = ""
        Return Mid(sStr, 1, CInt(lLen))
    End Function

    ''' <summary>
    ''' Encodes sQRText as a 600 by 600 QR bitmap in UTF-8 with error correction level L. The margin
    ''' is 1 unless QR_Margin is set. Dark modules are painted in the given color and the result is
    ''' saved as work\&lt;sBaseFileName&gt;.jpg. Returns True only when the save succeeded, and a
    ''' failure is written to the debug log.
    ''' </summary>
    Private Shared Function makeQRCode_MakeQR(ByVal sBaseFileName As String, _
                                              ByVal sQRText As String, _
                                              ByVal iRed As Integer, _
                                              ByVal iGreen As Integer, _
                                              ByVal iBlue As Integer) As Boolean
        clsLog.Debug("sBaseFileName=" & sBaseFileName)
        clsLog.Debug("sQRText      =" & sQRText)
        clsLog.Debug("iRed         =" & iRed)
        clsLog.Debug("iGreen       =" & iGreen)
        clsLog.Debug("iBlue        =" & iBlue)
        makeQRCode_MakeQR = False
        Dim sMSG As String
        Dim bcWriter As BarcodeWriter

        Dim bm As Bitmap
        Dim ntColor As Color
        Dim bpColor As Color
        Dim lTate As Integer
        Dim lYoko As Integer
        Dim sWorkDir As String
        Dim sQRFile As String

        bcWriter = New BarcodeWriter
        bcWriter.Format = BarcodeFormat.QR_CODE
        bcWriter.Options.Height = 600
        bcWriter.Options.Width = 600
        ' The default margin of 1 is replaced by QR_Margin when that setting is not empty.
        bcWriter.Options.Margin = 1   '外部パラメータで制御する
        If clsSettingXML._dcXMLValue(ConfigKeys.QR_Margin) <> "" Then
            bcWriter.Options.Margin = clsSettingXML._dcXMLValue(ConfigKeys.QR_Margin)
        End If

        bcWriter.Options.Hints(EncodeHintType.CHARACTER_SET) = "UTF-8"
        bcWriter.Options.Hints(EncodeHintType.ERROR_CORRECTION) = QrCode.Internal.ErrorCorrectionLevel.L
        ' The ZXing writer produces a bitmap with dark modules on a light background. The
        ' recoloring below relies on those dark pixels being opaque black.
        bm = bcWriter.Write(sQRText)

        ' FromArgb with three values gives an opaque color. Passing 0, 0, 0 leaves the image
        ' black.
        ntColor = Color.FromArgb(iRed, iGreen, iBlue)
        For lYoko = 0 To bm.Width - 1
            For lTate = 0 To bm.Height - 1
                bpColor = bm.GetPixel(lYoko, lTate)
                ' Color.Name gives the ARGB hex text for colors that have no name, so only pixels
                ' that are exactly opaque black are repainted.
                If bpColor.Name = "ff000000" Then
                    bm.SetPixel(lYoko, lTate, ntColor)
                End If
            Next
        Next

        sWorkDir = clsCommon.getBaseDirectory() & "work\"
        sQRFile = sWorkDir & sBaseFileName & ".jpg"
        Try
            ' Backslashes in the path are replaced with the platform separator before saving, so
            ' the same path string also works where the separator differs.
            bm.Save(sQRFile.Replace("\", IO.Path.DirectorySeparatorChar), Imaging.ImageFormat.Jpeg)
            sMSG = "vCard用QRコードファイル[" & sQRFile & "]の生成に成功しました。"
            clsLog.Debug(sMSG)
        Catch ex As Exception
            sMSG = "vCard用QRコードファイル[" & sQRFile & "]の生成に失敗しました。"
            sMSG = sMSG & ex.Message
            clsLog.Debug(sMSG)
            GoTo EndLine
        Finally
            ' The bitmap is disposed on both the success and the failure path.
            bm.Dispose()
        End Try
        makeQRCode_MakeQR = True
EndLine:
        Return makeQRCode_MakeQR
    End Function

    ''' <summary>
    ''' Filter for the "all" column type. A character is kept when its Asc value is zero or
    ''' positive, or is negative and not greater than -5468. Other negative values are dropped.
    ''' </summary>
    Private Shared Function makeQRCode_AllConv(ByVal sOrgStr As String) As String
        Dim lLen As Long
        Dim sStr As String
        Dim sChr As String
        Dim sValue As String

        lLen = 0
        sStr = ""
        sChr = ""
        sValue = ""

        sStr = sOrgStr
        For lLen = 0 To Len(sStr) - 1
            sChr = Mid(sStr, (lLen + 1), 1)
            If Asc(sChr) < 0 Then
                If Asc(sChr) > -5468 Then
                Else
                    sValue = sValue & sChr
                End If
            Else
                sValue = sValue & sChr
            End If
        Next
        Return sValue
    End Function

    ''' <summary>
    ''' Filter for phone numbers. It narrows full-width characters first, then keeps only tabs and
    ''' the digits 0 to 9. For example, "０３-1234" becomes "03-1234" and then "031234".
    ''' </summary>
    Public Shared Function makeQRCode_TelConv(ByVal sOrgStr As String) As String
        Dim lLen As Long
        Dim sStr As String
        Dim sChr As String
        Dim sValue As String

        lLen = 0
        sStr = ""
        sChr = ""
        sValue = ""

        sStr = sOrgStr
        sStr = StrConv(sStr, VbStrConv.Narrow)

        For lLen = 0 To Len(sStr) - 1
            sChr = Mid(sStr, (lLen + 1), 1)
            Select Case Asc(sChr)
                ' Asc 9 is tab and 48 to 57 are the digits, so hyphens, spaces, brackets and
                ' letters are removed.
                Case 9, 48 To 57
                    sValue = sValue & sChr
                Case Else
            End Select
        Next
        Return sValue
    End Function

    ''' <summary>
    ''' Filter for the "alpha" type. It narrows the text, then keeps tab, space and printable ASCII
    ''' 33 to 126. Every other character, such as one that stays wide after narrowing, is dropped.
    ''' </summary>
    Private Shared Function makeQRCode_AlphaConv(ByVal sOrgStr As String) As String
        Dim lLen As Long
        Dim sStr As String
        Dim sChr As String
        Dim sValue As String

        lLen = 0
        sStr = ""
        sChr = ""
        sValue = ""

        sStr = sOrgStr
        sStr = StrConv(sStr, VbStrConv.Narrow)

        For lLen = 0 To Len(sStr) - 1
            sChr = Mid(sStr, (lLen + 1), 1)
            Select Case Asc(sChr)
                Case 9, 32, 33 To 126
                    sValue = sValue & sChr
                Case Else
            End Select
        Next

        Return sValue
    End Function

    ''' <summary>
    ''' Filter for the "kana" type. It converts to katakana and then to narrow form, and keeps tab,
    ''' printable ASCII and characters whose Asc value is in 166 to 233.
    ''' </summary>
    Private Shared Function makeQRCode_KanaConv(ByVal sOrgStr As String) As String
        Dim lLen As Long
        Dim sStr As String
        Dim sChr As String
        Dim sValue As String

        lLen = 0
        sStr = ""
        sChr = ""
        sValue = ""

        sStr = sOrgStr
        ' The katakana step must come before narrowing, so hiragana can end up as narrow katakana
        ' and pass the range check.
        sStr = StrConv(sStr, VbStrConv.Katakana)
        sStr = StrConv(sStr, VbStrConv.Narrow)

        For lLen = 0 To Len(sStr) - 1
            sChr = Mid(sStr, (lLen + 1), 1)
            Select Case Asc(sChr)
                Case 9, 32, 33 To 126, 166 To 233
                    sValue = sValue & sChr
                Case Else
            End Select
        Next

        Return sValue
    End Function
    ''' <summary>
    ''' Docomoの場合は、特定の文字（\:;,）を変換する必要がある
    ''' </summary>
    ''' <param name="sValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function makeQRCode_DocomoConv(ByVal sValue As String) As String
        Dim lCount As Long
        Dim sWork As String
        Dim sRtn As String

        lCount = 0
        sWork = ""
        sRtn = ""
        makeQRCode_DocomoConv = sValue

        For lCount = 0 To Len(sValue) - 1
            sWork = Mid(sValue, (lCount + 1), 1)
            Select Case Asc(sWork)
                Case 92 '¥
                    sRtn = sRtn & "\\"
                Case 58 ':
                    sRtn = sRtn & "\:"
                Case 59 ';
                    sRtn = sRtn & "\;"
                Case 44 ',
                    sRtn = sRtn & "\,"
                Case Else
                    sRtn = sRtn & sWork
            End Select
        Next
        makeQRCode_DocomoConv = sRtn
    End Function

    ''' <summary>
    ''' One configured target: the print side it applies to and the dcMSD key to write.
    ''' </summary>
    Public Structure tMSDSetADM
        Public iSide As Integer
        Public sDBCol As String
    End Structure

    ''' <summary>
    ''' Parses the ADM_QRCodeSetCol setting into targets. Lines are split on "|" and fields on a
    ''' tab. For example, "0&lt;Tab&gt;sFree1|1&lt;Tab&gt;sFree2" gives side 0 with sFree1 and side
    ''' 1 with sFree2. Returns False and leaves the array Nothing when the setting is empty.
    ''' </summary>
    Private Shared Function MSDSetADMQRCode_Init(ByRef ltMSDSetADM() As tMSDSetADM) As Boolean

        MSDSetADMQRCode_Init = False
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCodeSetCol)=" & clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCodeSetCol))
        If clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCodeSetCol).Length = 0 Then
            GoTo aaa
        End If
        'データベース列設定対応
        'ファイルフォーマット表示形式を以下とする
        '例：表面（１）の読取委領域-4（名刺住所１の住所２：住所名称１）を企業名に設定
        '1      住所名称１      企業名 | -->、この形式を前提に、列情報を読む
        Dim sLines() As String
        Dim lCount As Long
        Dim sRows() As String
        sLines = Nothing

        sLines = Split(clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCodeSetCol), "|")
        For lCount = 0 To sLines.Count - 1
            ' Only the first two fields are read. Any further fields on a line are ignored.
            sRows = Split(sLines(lCount), vbTab)
            ReDim Preserve ltMSDSetADM(lCount)
            With ltMSDSetADM(lCount)
                ' A line without a tab fails on sRows(1) and keeps sDBCol Nothing, and callers
                ' skip such entries. Non-numeric side text becomes 0 through Val.
                On Error Resume Next
                .iSide = Val(sRows(0))
                .sDBCol = sRows(1)
                On Error GoTo 0
            End With
        Next

        MSDSetADMQRCode_Init = True
aaa:
        Return MSDSetADMQRCode_Init
    End Function

    ''' <summary>
    ''' Writes sQRCode into each dcMSD key configured for iSide. The dictionary indexer adds the key
    ''' or replaces its value. Returns False when nothing is configured.
    ''' </summary>
    Public Shared Function MSDSetADMQRCode(ByVal iSide As Integer, _
                                           ByRef dcMSD As Dictionary(Of String, String), _
                                           ByVal sQRCode As String) As Boolean

        MSDSetADMQRCode = False
        Dim ltMSDSetADM() As tMSDSetADM
        ltMSDSetADM = Nothing

        If MSDSetADMQRCode_Init(ltMSDSetADM) = False Then
            GoTo fff
        End If

        Dim i As Long
        For i = 0 To ltMSDSetADM.Count - 1
            ' Entries for other sides, and entries whose column could not be parsed, are skipped.
            If iSide = ltMSDSetADM(i).iSide AndAlso ltMSDSetADM(i).sDBCol IsNot Nothing Then
                dcMSD(ltMSDSetADM(i).sDBCol) = sQRCode
            End If
        Next

        MSDSetADMQRCode = True

fff:
        Return MSDSetADMQRCode
    End Function
    ''' <summary>
    ''' RuleXmlにデータ設定用
    ''' </summary>
    ''' <param name="iSide"></param>
    ''' <param name="dcRRK"></param>
    ''' <param name="sQRCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RRKEXSetADMQRCode(ByVal iSide As Integer, _
                                           ByRef dcRRK As Dictionary(Of String, String), _
                                           ByVal sQRCode As String) As Boolean

        RRKEXSetADMQRCode = False
        Dim ltMSDSetADM() As tMSDSetADM
        ltMSDSetADM = Nothing

        If MSDSetADMQRCode_Init(ltMSDSetADM) = False Then
            GoTo fff
        End If

        Dim i As Long
        For i = 0 To ltMSDSetADM.Count - 1
            If iSide = ltMSDSetADM(i).iSide AndAlso ltMSDSetADM(i).sDBCol IsNot Nothing Then
                ' Side 0 writes the configured name. Any other side writes the name with an "ura_"
                ' prefix, so side 1 with sFree1 writes "ura_sFree1".
                If iSide = 0 Then
                    dcRRK(ltMSDSetADM(i).sDBCol) = sQRCode
                Else
                    dcRRK("ura_" & ltMSDSetADM(i).sDBCol) = sQRCode
                End If
            End If
        Next

        RRKEXSetADMQRCode = True

fff:
        Return RRKEXSetADMQRCode
    End Function

End Class
