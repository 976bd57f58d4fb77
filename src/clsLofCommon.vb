''' <summary>
''' Translates the item names declared in a LOF file into MSD column names. getLofItemList reads the
''' file as one string, splits it on CRLF, takes the value after the last "=" on each line
''' containing "NAME=", and passes it through lofColumn2MSDColumn, so the returned list follows the
''' order of those lines. Unknown names are kept as empty strings rather than dropped, so each such
''' line still yields one entry.
''' </summary>
Public Class clsLofCommon

    ''' <summary>
    ''' LOF列名をMSD列名に変換する
    ''' </summary>
    Public Shared Function lofColumn2MSDColumn(lofColumn As String) As String
        ' Matching is on the exact string, so a name with stray spaces falls to Case Else. The
        ' plain, B and C address forms map to blocks 1, 2 and 3, for example "d_jushoB2" gives
        ' "sAddressB2" and "d_telC1" gives "sTelA3".
        Select Case lofColumn
            Case "d_men"
                Return "lPrintSide"
            Case "d_pno"
                Return "lPatternID"
            Case "d_kaisha"
                Return "sKaisyaNm"
            Case "d_jusho-m"
                Return "sAddressNm1"
            Case "d_yubin"
                Return "sYubin1"
            Case "d_jusho1"
                Return "sAddressA1"
            Case "d_jusho2"
                Return "sAddressB1"
            Case "d_jusho3"
                Return "sAddressC1"
            Case "d_busho1"
                Return "sBusyoNm1"
            Case "d_busho2"
                Return "sBusyoNm2"
            Case "d_busho3"
                Return "sBusyoNm3"
            Case "d_yakushoku1"
                Return "sYakuNm1"
            Case "d_yakushoku2"
                Return "sYakuNm2"
            Case "d_shikaku1"
                Return "sSikakuNm1"
            Case "d_shikaku2"
                Return "sSikakuNm2"
            Case "d_sei"
                Return "sNameSei"
            Case "d_mei"
                Return "sNameMei"
            Case "d_rub1"
                Return "sRubiSei"
            Case "d_rub2"
                Return "sRubiMei"
            Case "d_tel1"
                Return "sTelA1"
            Case "d_tel2"
                Return "sTelB1"
            Case "d_fax"
                Return "sFax1"
            Case "d_keitai"
                Return "sKeitai"
            Case "d_paso"
                Return "sPasoID"
            Case "d_e_mail"
                Return "sEmail"
            Case "d_v_mail"
                Return "sVmail"
            Case "d_sosiki"
                Return "sSosikiNm"
            Case "d_URL"
                Return "sURL"
            Case "d_jushoB-m"
                Return "sAddressNm2"
            Case "d_yubinB"
                Return "sYubin2"
            Case "d_jushoB1"
                Return "sAddressA2"
            Case "d_jushoB2"
                Return "sAddressB2"
            Case "d_jushoB3"
                Return "sAddressC2"
            Case "d_telB1"
                Return "sTelA2"
            Case "d_telB2"
                Return "sTelB2"
            Case "d_faxB"
                Return "sFax2"
            Case "d_jushoC-m"
                Return "sAddressNm3"
            Case "d_yubinC"
                Return "sYubin3"
            Case "d_jushoC1"
                Return "sAddressA3"
            Case "d_jushoC2"
                Return "sAddressB3"
            Case "d_jushoC3"
                Return "sAddressC3"
            Case "d_telC1"
                Return "sTelA3"
            Case "d_telC2"
                Return "sTelB3"
            Case "d_faxC"
                Return "sFax3"
            Case "d_id"
                Return "sSyainNo"
            Case "d_k2"
                Return "sKeitai2"
            Case "d_k3"
                Return "sKeitai3"
            Case "d_m2"
                Return "sEmail2"
            Case "d_m3"
                Return "sEmail3"
            Case "d_teigi1"
                Return "sFree1"
            Case "d_teigi2"
                Return "sFree2"
            Case "d_teigi3"
                Return "sFree3"
            ' From d_j4 on, the free items continue the numbering of d_teigi1 to d_teigi3, so d_j4
            ' maps to sFree4 and d_j10 to sFree10.
            Case "d_j4"
                Return "sFree4"
            Case "d_j5"
                Return "sFree5"
            Case "d_j6"
                Return "sFree6"
            Case "d_j7"
                Return "sFree7"
            Case "d_j8"
                Return "sFree8"
            Case "d_j9"
                Return "sFree9"
            Case "d_j10"
                Return "sFree10"
            ' The ta, tb and tc groups map to address blocks 1, 2 and 3, and their digits 3 to 5
            ' become the letters D to F, for example "d_tb4" gives "sTelFaxE2".
            Case "d_ta3"
                Return "sTelFaxD1"
            Case "d_ta4"
                Return "sTelFaxE1"
            Case "d_ta5"
                Return "sTelFaxF1"
            Case "d_tb3"
                Return "sTelFaxD2"
            Case "d_tb4"
                Return "sTelFaxE2"

            Case "d_tb5"
                Return "sTelFaxF2"
            Case "d_tc3"
                Return "sTelFaxD3"
            Case "d_tc4"
                Return "sTelFaxE3"
            Case "d_tc5"
                Return "sTelFaxF3"
            Case "d_file1"
                Return "sParts1"
            Case "d_file2"
                Return "sParts2"
            Case "d_file3"
                Return "sParts3"
            Case "d_file4"
                Return "sParts4"
            Case "d_file5"
                Return "sParts5"
            Case "d_file6"
                Return "sParts6"
            Case "d_file7"
                Return "sParts7"
            Case "d_file8"
                Return "sParts8"
            Case "d_file9"
                Return "sParts9"
            Case "d_file10"
                Return "sParts10"
            Case "d_filekoyu"
                Return "sPartsKoyu"
            Case "d_filesentaku1"
                Return "sPartsSentaku1"
            Case "d_filesentaku2"
                Return "sPartsSentaku2"
            Case "d_filesentaku3"
                Return "sPartsSentaku3"
            Case "d_filesentaku4"
                Return "sPartsSentaku4"
            ' These zip names share the postal columns of d_yubin, d_yubinB and d_yubinC, so two
            ' different LOF names can resolve to the same MSD column, e.g. "d_zip_twn2" and
            ' "d_yubinB" both give "sYubin2".
            Case "d_zip_po1", "d_zip_twn1"
                Return "sYubin1"
            Case "d_zip_po2", "d_zip_twn2"
                Return "sYubin2"
            Case "d_zip_po3", "d_zip_twn3"
                Return "sYubin3"
            Case Else
                ' An empty result marks an unknown name; callers receive it instead of an
                ' exception.
                Return "" 'エラー
        End Select
    End Function

    Public Shared Function getLofItemList(lofFilePath As String) As List(Of String)
        Dim cTempLofColumns As New List(Of String)
        Dim lofLines As New List(Of String)
        ' The whole file is read first and split on CRLF only, so each line must end in CRLF to be
        ' examined on its own.
        lofLines.AddRange(Split(clsCommon.OpenFile_getString(lofFilePath, IO.FileShare.ReadWrite, Nothing, False), vbCrLf))
        For Each lofLine In lofLines
            ' Any line containing "NAME=" anywhere counts, including keys that merely end in NAME
            ' such as "FILENAME="; all other lines are skipped.
            If lofLine.Contains("NAME=") Then
                ' Taking the last piece means "NAME=d_tel1" yields "d_tel1", a line such as
                ' "A=NAME=d_fax" yields "d_fax", and a line ending in "=" yields an empty name,
                ' which maps to "".
                Dim lofColumn As String = lofLine.Split("=")(lofLine.Split("=").Length - 1)
                Try
                    cTempLofColumns.Add(lofColumn2MSDColumn(lofColumn))
                Catch ex As Exception
                    ' On failure the line adds no entry, so later entries move up one position.
                    clsLog.Err(ex.Message)
                End Try
            Else
                Continue For
            End If
        Next
        Return cTempLofColumns
    End Function




End Class
