' Builds a vCard text file and a matching QR code image from one business-card data row.
' makevCard_make first loads a template text, trying up to three locations. It then replaces
' placeholders with each non-null column value of the row and writes the text to sFolder & sGUID &
' ".vcf". The same text goes to ZXing_MakeQRCode, which saves a QR image beside the file. The
' constructor runs this whole sequence at once. The instance encoding field is used both to read
' the template and to write the file.
Imports BizCardWEB.clsConst
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports ZXing
Imports ZXing.QrCode
Imports ZXing.Aztec
Imports ZXing.QrCode.Internal

Public Class clsMakeVCard

    Private Const VCARD_EXP As String = ".vcf"          'vCard拡張子
    Private Const VCARD_FMT_EXP As String = ".vfm"      'vCardフォーマット拡張子
    Private Const VCARD_QR_EXP As String = "_vc.jpg"    'vCard用QRコード拡張子
    ''' <summary>
    ''' Used as the directory separator when the template paths are built in makevCard_make.
    ''' </summary>
    Private Const YEN As String = "\"                   'yen記号

    ''' <summary>
    ''' UTF8Encoding(False) writes no byte-order mark. makevCard_make replaces this field with
    ''' Shift_JIS when the setting is ON. The replacement stays, so a later call on the same
    ''' instance also reads its template as Shift_JIS.
    ''' </summary>
    Private enc As System.Text.Encoding = New UTF8Encoding(False)   'エンコード

    ''' <summary>
    ''' The Boolean result of makevCard_make is not kept, so constructing the object gives no sign
    ''' of success. The row is passed ByRef but is never reassigned.
    ''' </summary>
    Public Sub New(ByRef dRRKExRow As DataRow, _
                   ByVal sGUID As String, ByVal sFolder As String)
        '' 初期処理
        '' vCardの生成
        makevCard_make(dRRKExRow, sGUID, sFolder)
    End Sub

    ''' <summary>
    ''' Returns True only when a template was read, the .vcf file was written and the QR image was
    ''' saved. If no template can be read, nothing is written and the result is False.
    ''' </summary>
    Public Function makevCard_make(ByRef dRRKExRow As DataRow, _
                                   ByVal sGUID As String, ByVal sFolder As String) As Boolean
        Const METHOD_NAME As String = clsCommon.METHOD_NAME_BASE + "makevCard_make"

        makevCard_make = False

        Dim fileStr As String = ""
        Dim readflg As Boolean = True
        Dim bMade As Boolean = False

        Const MAX_RETRY_CNT As Integer = 2  'リトライ回数
        Dim sFmtfile As String
        Dim sFmtpath As String = ""

        ' Tries up to three templates in order and stops at the first one that reads. For
        ' sPatternFile "A" and sOrgaID "X", it tries base & "cgi\patternstd\X\A.vfm", then base &
        ' "cgi\patternstd\X\default.vfm", then base & "cgi\patternstd\default.vfm".
        For i = 0 To MAX_RETRY_CNT
            Select Case i

                Case 0
                    sFmtfile = CType(dRRKExRow("sPatternFile") & VCARD_FMT_EXP, String)
                    sFmtpath = clsCommon.getBaseDirectory() & "cgi\patternstd" & YEN & dRRKExRow("sOrgaID") & YEN & sFmtfile

                Case 1
                    sFmtfile = "default" & VCARD_FMT_EXP
                    sFmtpath = clsCommon.getBaseDirectory() & "cgi\patternstd" & YEN & dRRKExRow("sOrgaID") & YEN & sFmtfile

                Case 2
                    sFmtfile = "default" & VCARD_FMT_EXP
                    sFmtpath = clsCommon.getBaseDirectory() & "cgi\patternstd" & YEN & sFmtfile

            End Select
            ' Every attempted path is logged before the read, so a fallback shows up as several
            ' log lines.
            clsLog.Debug("vmfフォーマットファイル:" & sFmtpath)

            Try
                ' The template is read with the current enc, which is UTF-8 unless an earlier call
                ' on this instance switched it.
                Dim sr As StreamReader = New StreamReader(sFmtpath, enc)

                fileStr = sr.ReadToEnd()
                sr.Close()

                readflg = True

            Catch ex As Exception
                clsLog.Debug("vCard用設定ファイル[" & sFmtpath & "]の読み込みに失敗")
                readflg = False
            End Try
            ' If all three reads fail, readflg is left False and the whole generation block below
            ' is skipped.
            If readflg = True Then Exit For

        Next

        If readflg = True Then

            ' Walks every column of the row's table, not a fixed list. Columns holding DBNull are
            ' skipped, so their placeholders remain in the output unchanged.
            For Each clm As DataColumn In dRRKExRow.Table.Columns

                If IsDBNull(dRRKExRow(clm.ColumnName)) = False Then

                    ' Any non-string column value is converted with VB string conversion before it
                    ' is substituted.
                    Dim borgStr As String = CType(dRRKExRow(clm.ColumnName), String)
                    'ルビ項目であれば内容を修正
                    Select Case clm.ColumnName
                        ' The ruby name columns go through clsCommon.unFormatRubi twice, first
                        ' with False and then with True, and borgStr is both input and output. The
                        ' adjusted value is then used for both the %column% and the V4
                        ' replacements.
                        Case "sRubiSei", "sRubiMei", "ura_sRubiSei", "ura_sRubiMei"
                            clsCommon.unFormatRubi(False, borgStr, borgStr, Nothing)
                            clsCommon.unFormatRubi(True, borgStr, borgStr, Nothing)
                    End Select

                    'パラメータをカラム名に置換
                    Dim fromStr As String = "%" & clm.ColumnName & "%"
                    ' The % delimiters keep similar names apart. "%sFree1%" does not match inside
                    ' "%sFree10%". String.Replace replaces every occurrence and is case-sensitive.
                    ' Substitution follows column order, so a value inserted earlier that contains
                    ' another column's placeholder text is replaced again when that later column
                    ' is processed.
                    fileStr = fileStr.Replace(fromStr, borgStr)

                    'V4カラム名を取得
                    Dim strV4 As String = GetV4RRKExColumnName(clm.ColumnName)
                    ' The V4 name appears bare in the template, with no % around it. The (?![0-9])
                    ' lookahead keeps "sOmt_Free1" from matching the start of "sOmt_Free10". For
                    ' example, with sFree1 = "ABC", "sOmt_Free1,sOmt_Free10" becomes
                    ' "ABC,sOmt_Free10". The lambda evaluator inserts the value literally, so a
                    ' "$1" inside the data is not read as a group reference.
                    If strV4 <> "" Then

                        'V4カラム名をパラメータに置換
                        fileStr = Regex.Replace(fileStr, Regex.Escape(strV4) & "(?![0-9])", Function(m As Match) borgStr)

                    End If

                End If
            Next                                        'Columnsループの終端

            '' ファイルの作成
            Dim sVCardPathFileName As String = sFolder & sGUID & VCARD_EXP

            ' Any exception from the setting lookup also falls into the catch below and leaves
            ' bMade False.
            Try
                ' The comparison is case-sensitive, so only exactly "ON" switches the output to
                ' Shift_JIS. The template has already been read by this point, so the switch
                ' affects only the file written here.
                If clsSettingXML._dcXMLValue(ConfigKeys.vCard_ShiftJIS).Equals("ON") = True Then
                    enc = System.Text.Encoding.GetEncoding("Shift_JIS")
                End If

                ' Append is False, so an existing file with the same GUID name is overwritten.
                Dim sw As StreamWriter = New StreamWriter(sVCardPathFileName, False, enc)

                sw.Write(fileStr)
                sw.Close()
                ' Set only after the whole text has been written and the writer closed.
                bMade = True

            Catch ex As Exception
                ' A write failure is logged and the result stays False. The QR image is still made from the same text.
                clsLog.Debug("vCard用ファイル[" & sVCardPathFileName & "]の生成に失敗")
            End Try

            ' The paths are built by plain concatenation, so sFolder must already end with a
            ' separator. For example, "out\" & "abc" gives "out\abc.vcf" and "out\abc_vc.jpg". The
            ' QR step encodes fileStr as UTF-8 whatever encoding the .vcf used, and a QR failure
            ' forces the result to False even when the file was written.
            Dim sVCardQrPathFileName As String = sFolder & sGUID & VCARD_QR_EXP
            'QRコードの生成
            If ZXing_MakeQRCode(fileStr, sVCardQrPathFileName, System.Drawing.Imaging.ImageFormat.Jpeg) = False Then bMade = False

        End If

        makevCard_make = bMade

    End Function

    '----------------------------------------
    '名刺データベースのカラム名に対応するV4カラム名を取得する
    '----------------------------------------
    Private Function GetV4RRKExColumnName(ByVal sCol As String) As String

        ' An empty result means the column has no V4 counterpart, and the caller then skips the
        ' regex replacement.
        GetV4RRKExColumnName = ""

        ' Front-side columns map to "sOmt_" plus the name without its leading "s". Back-side
        ' "ura_" columns map to "sUra_" in the same way. A name not listed falls through and keeps
        ' the empty result.
        Select Case sCol
            Case "sKaisyaNm"
                GetV4RRKExColumnName = "sOmt_KaisyaNm"
            Case "sSosikiNm"
                GetV4RRKExColumnName = "sOmt_SosikiNm"
            Case "sBusyoNm1"
                GetV4RRKExColumnName = "sOmt_BusyoNm1"
            Case "sBusyoNm2"
                GetV4RRKExColumnName = "sOmt_BusyoNm2"
            Case "sBusyoNm3"
                GetV4RRKExColumnName = "sOmt_BusyoNm3"
            Case "sYakuNm1"
                GetV4RRKExColumnName = "sOmt_YakuNm1"
            Case "sYakuNm2"
                GetV4RRKExColumnName = "sOmt_YakuNm2"
            Case "sSikakuNm1"
                GetV4RRKExColumnName = "sOmt_SikakuNm1"
            Case "sSikakuNm2"
                GetV4RRKExColumnName = "sOmt_SikakuNm2"
            Case "sRubiSei"
                GetV4RRKExColumnName = "sOmt_RubiSei"
            Case "sRubiMei"
                GetV4RRKExColumnName = "sOmt_RubiMei"
            Case "sNameSei"
                GetV4RRKExColumnName = "sOmt_NameSei"
            Case "sNameMei"
                GetV4RRKExColumnName = "sOmt_NameMei"
            Case "sKeitai"
                GetV4RRKExColumnName = "sOmt_Keitai"
            Case "sKeitai2"
                GetV4RRKExColumnName = "sOmt_Keitai2"
            Case "sKeitai3"
                GetV4RRKExColumnName = "sOmt_Keitai3"
            Case "sPasoID"
                GetV4RRKExColumnName = "sOmt_PasoID"
            Case "sEmail"
                GetV4RRKExColumnName = "sOmt_Email"
            Case "sEmail2"
                GetV4RRKExColumnName = "sOmt_Email2"
            Case "sEmail3"
                GetV4RRKExColumnName = "sOmt_Email3"
            ' This pair does not follow the usual pattern: sVmail maps to "sOmt_Bmail", and
            ' ura_sVmail likewise maps to "sUra_Bmail".
            Case "sVmail"
                GetV4RRKExColumnName = "sOmt_Bmail"
            Case "sURL"
                GetV4RRKExColumnName = "sOmt_URL"
            Case "sFree1"
                GetV4RRKExColumnName = "sOmt_Free1"
            Case "sFree2"
                GetV4RRKExColumnName = "sOmt_Free2"
            Case "sFree3"
                GetV4RRKExColumnName = "sOmt_Free3"
            Case "sFree4"
                GetV4RRKExColumnName = "sOmt_Free4"
            Case "sFree5"
                GetV4RRKExColumnName = "sOmt_Free5"
            Case "sFree6"
                GetV4RRKExColumnName = "sOmt_Free6"
            Case "sFree7"
                GetV4RRKExColumnName = "sOmt_Free7"
            Case "sFree8"
                GetV4RRKExColumnName = "sOmt_Free8"
            Case "sFree9"
                GetV4RRKExColumnName = "sOmt_Free9"
            Case "sFree10"
                GetV4RRKExColumnName = "sOmt_Free10"
            Case "sRubiStsSei"
                GetV4RRKExColumnName = "sOmt_RubiStsSei"
            Case "sGaiji"
                GetV4RRKExColumnName = "sOmt_Gaiji"
            Case "sAddressNm1"
                GetV4RRKExColumnName = "sOmt_AddressNm1"
            Case "sYubin1"
                GetV4RRKExColumnName = "sOmt_Yubin1"
            Case "sAddressA1"
                GetV4RRKExColumnName = "sOmt_AddressA1"
            Case "sAddressB1"
                GetV4RRKExColumnName = "sOmt_AddressB1"
            Case "sAddressC1"
                GetV4RRKExColumnName = "sOmt_AddressC1"
            Case "sTelA1"
                GetV4RRKExColumnName = "sOmt_TelA1"
            Case "sTelB1"
                GetV4RRKExColumnName = "sOmt_TelB1"
            Case "sFax1"
                GetV4RRKExColumnName = "sOmt_Fax1"
            Case "sTelFaxD1"
                GetV4RRKExColumnName = "sOmt_TelFaxD1"
            Case "sTelFaxE1"
                GetV4RRKExColumnName = "sOmt_TelFaxE1"
            Case "sTelFaxF1"
                GetV4RRKExColumnName = "sOmt_TelFaxF1"

            Case "sAddressNm2"
                GetV4RRKExColumnName = "sOmt_AddressNm2"
            Case "sYubin2"
                GetV4RRKExColumnName = "sOmt_Yubin2"
            Case "sAddressA2"
                GetV4RRKExColumnName = "sOmt_AddressA2"
            Case "sAddressB2"
                GetV4RRKExColumnName = "sOmt_AddressB2"
            Case "sAddressC2"
                GetV4RRKExColumnName = "sOmt_AddressC2"
            Case "sTelA2"
                GetV4RRKExColumnName = "sOmt_TelA2"
            Case "sTelB2"
                GetV4RRKExColumnName = "sOmt_TelB2"
            Case "sFax2"
                GetV4RRKExColumnName = "sOmt_Fax2"
            Case "sTelFaxD2"
                GetV4RRKExColumnName = "sOmt_TelFaxD2"
            Case "sTelFaxE2"
                GetV4RRKExColumnName = "sOmt_TelFaxE2"
            Case "sTelFaxF2"
                GetV4RRKExColumnName = "sOmt_TelFaxF2"

            Case "sAddressNm3"
                GetV4RRKExColumnName = "sOmt_AddressNm3"
            Case "sYubin3"
                GetV4RRKExColumnName = "sOmt_Yubin3"
            Case "sAddressA3"
                GetV4RRKExColumnName = "sOmt_AddressA3"
            Case "sAddressB3"
                GetV4RRKExColumnName = "sOmt_AddressB3"
            Case "sAddressC3"
                GetV4RRKExColumnName = "sOmt_AddressC3"
            Case "sTelA3"
                GetV4RRKExColumnName = "sOmt_TelA3"
            Case "sTelB3"
                GetV4RRKExColumnName = "sOmt_TelB3"
            Case "sFax3"
                GetV4RRKExColumnName = "sOmt_Fax3"
            Case "sTelFaxD3"
                GetV4RRKExColumnName = "sOmt_TelFaxD3"
            Case "sTelFaxE3"
                GetV4RRKExColumnName = "sOmt_TelFaxE3"
            Case "sTelFaxF3"
                GetV4RRKExColumnName = "sOmt_TelFaxF3"




            ' The back-side entries repeat the front-side list one for one, with the ura_ prefix
            ' in and the sUra_ prefix out.
            Case "ura_sKaisyaNm"
                GetV4RRKExColumnName = "sUra_KaisyaNm"
            Case "ura_sSosikiNm"
                GetV4RRKExColumnName = "sUra_SosikiNm"
            Case "ura_sBusyoNm1"
                GetV4RRKExColumnName = "sUra_BusyoNm1"
            Case "ura_sBusyoNm2"
                GetV4RRKExColumnName = "sUra_BusyoNm2"
            Case "ura_sBusyoNm3"
                GetV4RRKExColumnName = "sUra_BusyoNm3"
            Case "ura_sYakuNm1"
                GetV4RRKExColumnName = "sUra_YakuNm1"
            Case "ura_sYakuNm2"
                GetV4RRKExColumnName = "sUra_YakuNm2"
            Case "ura_sSikakuNm1"
                GetV4RRKExColumnName = "sUra_SikakuNm1"
            Case "ura_sSikakuNm2"
                GetV4RRKExColumnName = "sUra_SikakuNm2"
            Case "ura_sRubiSei"
                GetV4RRKExColumnName = "sUra_RubiSei"
            Case "ura_sRubiMei"
                GetV4RRKExColumnName = "sUra_RubiMei"
            Case "ura_sNameSei"
                GetV4RRKExColumnName = "sUra_NameSei"
            Case "ura_sNameMei"
                GetV4RRKExColumnName = "sUra_NameMei"
            Case "ura_sKeitai"
                GetV4RRKExColumnName = "sUra_Keitai"
            Case "ura_sKeitai2"
                GetV4RRKExColumnName = "sUra_Keitai2"
            Case "ura_sKeitai3"
                GetV4RRKExColumnName = "sUra_Keitai3"
            Case "ura_sPasoID"
                GetV4RRKExColumnName = "sUra_PasoID"
            Case "ura_sEmail"
                GetV4RRKExColumnName = "sUra_Email"
            Case "ura_sEmail2"
                GetV4RRKExColumnName = "sUra_Email2"
            Case "ura_sEmail3"
                GetV4RRKExColumnName = "sUra_Email3"
            Case "ura_sVmail"
                GetV4RRKExColumnName = "sUra_Bmail"
            Case "ura_sURL"
                GetV4RRKExColumnName = "sUra_URL"
            Case "ura_sFree1"
                GetV4RRKExColumnName = "sUra_Free1"
            Case "ura_sFree2"
                GetV4RRKExColumnName = "sUra_Free2"
            Case "ura_sFree3"
                GetV4RRKExColumnName = "sUra_Free3"
            Case "ura_sFree4"
                GetV4RRKExColumnName = "sUra_Free4"
            Case "ura_sFree5"
                GetV4RRKExColumnName = "sUra_Free5"
            Case "ura_sFree6"
                GetV4RRKExColumnName = "sUra_Free6"
            Case "ura_sFree7"
                GetV4RRKExColumnName = "sUra_Free7"
            Case "ura_sFree8"
                GetV4RRKExColumnName = "sUra_Free8"
            Case "ura_sFree9"
                GetV4RRKExColumnName = "sUra_Free9"
            Case "ura_sFree10"
                GetV4RRKExColumnName = "sUra_Free10"
            Case "ura_sRubiStsSei"
                GetV4RRKExColumnName = "sUra_RubiStsSei"
            Case "ura_sGaiji"
                GetV4RRKExColumnName = "sUra_Gaiji"
            Case "ura_sAddressNm1"
                GetV4RRKExColumnName = "sUra_AddressNm1"
            Case "ura_sYubin1"
                GetV4RRKExColumnName = "sUra_Yubin1"
            Case "ura_sAddressA1"
                GetV4RRKExColumnName = "sUra_AddressA1"
            Case "ura_sAddressB1"
                GetV4RRKExColumnName = "sUra_AddressB1"
            Case "ura_sAddressC1"
                GetV4RRKExColumnName = "sUra_AddressC1"
            Case "ura_sTelA1"
                GetV4RRKExColumnName = "sUra_TelA1"
            Case "ura_sTelB1"
                GetV4RRKExColumnName = "sUra_TelB1"
            Case "ura_sFax1"
                GetV4RRKExColumnName = "sUra_Fax1"
            Case "ura_sTelFaxD1"
                GetV4RRKExColumnName = "sUra_TelFaxD1"
            Case "ura_sTelFaxE1"
                GetV4RRKExColumnName = "sUra_TelFaxE1"
            Case "ura_sTelFaxF1"
                GetV4RRKExColumnName = "sUra_TelFaxF1"

            Case "ura_sAddressNm2"
                GetV4RRKExColumnName = "sUra_AddressNm2"
            Case "ura_sYubin2"
                GetV4RRKExColumnName = "sUra_Yubin2"
            Case "ura_sAddressA2"
                GetV4RRKExColumnName = "sUra_AddressA2"
            Case "ura_sAddressB2"
                GetV4RRKExColumnName = "sUra_AddressB2"
            Case "ura_sAddressC2"
                GetV4RRKExColumnName = "sUra_AddressC2"
            Case "ura_sTelA2"
                GetV4RRKExColumnName = "sUra_TelA2"
            Case "ura_sTelB2"
                GetV4RRKExColumnName = "sUra_TelB2"
            Case "ura_sFax2"
                GetV4RRKExColumnName = "sUra_Fax2"
            Case "ura_sTelFaxD2"
                GetV4RRKExColumnName = "sUra_TelFaxD2"
            Case "ura_sTelFaxE2"
                GetV4RRKExColumnName = "sUra_TelFaxE2"
            Case "ura_sTelFaxF2"
                GetV4RRKExColumnName = "sUra_TelFaxF2"

            Case "ura_sAddressNm3"
                GetV4RRKExColumnName = "sUra_AddressNm3"
            Case "ura_sYubin3"
                GetV4RRKExColumnName = "sUra_Yubin3"
            Case "ura_sAddressA3"
                GetV4RRKExColumnName = "sUra_AddressA3"
            Case "ura_sAddressB3"
                GetV4RRKExColumnName = "sUra_AddressB3"
            Case "ura_sAddressC3"
                GetV4RRKExColumnName = "sUra_AddressC3"
            Case "ura_sTelA3"
                GetV4RRKExColumnName = "sUra_TelA3"
            Case "ura_sTelB3"
                GetV4RRKExColumnName = "sUra_TelB3"
            Case "ura_sFax3"
                GetV4RRKExColumnName = "sUra_Fax3"
            Case "ura_sTelFaxD3"
                GetV4RRKExColumnName = "sUra_TelFaxD3"
            Case "ura_sTelFaxE3"
                GetV4RRKExColumnName = "sUra_TelFaxE3"
            Case "ura_sTelFaxF3"
                GetV4RRKExColumnName = "sUra_TelFaxF3"
        End Select

    End Function

    ''' <summary>
    ''' This method is Shared, so it can be called without building a vCard. It returns True only
    ''' when the image file was saved, and the imgFmt argument chooses the file format.
    ''' </summary>
    Public Shared Function ZXing_MakeQRCode(ByVal sMakeText As String, ByVal sOutFile As String, ByVal imgFmt As System.Drawing.Imaging.ImageFormat) As Boolean

        Const METHOD_NAME As String = clsCommon.METHOD_NAME_BASE & "makevCard_QRCode"
        Dim msg As String

        ZXing_MakeQRCode = False

        '' QRコードWriter
        Dim wtr = New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE}
        ' The image is 600 by 600 pixels with a one-unit margin around the symbol.
        wtr.Options.Height = 600
        wtr.Options.Width = 600
        wtr.Options.Margin = 1
        ' The UTF-8 hint encodes Japanese text as UTF-8 bytes. Level L is the lowest error
        ' correction, which leaves the most room for long vCard text.
        wtr.Options.Hints(EncodeHintType.CHARACTER_SET) = "UTF-8"
        wtr.Options.Hints(EncodeHintType.ERROR_CORRECTION) = ErrorCorrectionLevel.L

        ' Encoding happens outside the Try. An exception here, such as text too long for a QR
        ' code, reaches the caller instead of producing False.
        Dim bmp As System.Drawing.Bitmap = wtr.Write(sMakeText)

        Try
            ' Backslashes are swapped for the platform separator. On Windows the path is
            ' unchanged.
            bmp.Save(sOutFile.Replace("\", IO.Path.DirectorySeparatorChar), imgFmt)
        Catch ex As Exception
            msg = "vCard用QRコードファイル[" & sOutFile & "]の生成に失敗しました。"
            msg &= ex.Message
            clsLog.Debug(msg)
            ' Leaving from the catch still runs the Finally block, so the bitmap is disposed and
            ' the result stays False.
            Exit Function
        Finally
            ' Runs on both success and failure and releases the bitmap's handle.
            bmp.Dispose()
        End Try
        ' Reached only when Save completed without throwing.
        ZXing_MakeQRCode = True

    End Function
End Class
