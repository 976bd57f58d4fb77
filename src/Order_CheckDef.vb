' Builds an HTML table that compares the latest change-history row (RRK_EX) for the logged-in
' organization, employee and card number with the card's current data (MSD), front and back. Only
' differing values get a row, and the result is put into the page template's %LIST% placeholder.
' mainProc finds the newest history row number and passes it to MakeHTML. MakeHTML loads
' tMakeInputForm before its column loop, so getViewName must only run after that load.
' validColumnList sets the order of columns walked. MakeEmptyRow supplies a placeholder back-side
' row when there is no real one to compare against.
Option Strict Off

Public Class Order_CheckDef
    Inherits Master_PageBase
    ''' <summary>
    ''' Front columns come first, then their "ura_" back-side counterparts. Stripping the "ura_"
    ''' prefix gives the MSD column to compare against. lPAPR_MODE must stay first: a paper-mode row
    ''' sets isURADataMade, and every later "ura_" column is then skipped. MakeEmptyRow reuses the
    ''' front names of this list to shape its placeholder row.
    ''' </summary>
    Private validColumnList() As String = New String() {
        GlobalConst.RRK_EX.lPAPR_MODE _
      , GlobalConst.RRK_EX.lPatternID _
      , GlobalConst.RRK_EX.sKaisyaNm _
      , GlobalConst.RRK_EX.sSosikiNm _
      , GlobalConst.RRK_EX.sBusyoNm1 _
      , GlobalConst.RRK_EX.sBusyoNm2 _
      , GlobalConst.RRK_EX.sBusyoNm3 _
      , GlobalConst.RRK_EX.sYakuNm1 _
      , GlobalConst.RRK_EX.sYakuNm2 _
      , GlobalConst.RRK_EX.sSikakuNm1 _
      , GlobalConst.RRK_EX.sSikakuNm2 _
      , GlobalConst.RRK_EX.sRubiSei _
      , GlobalConst.RRK_EX.sNameSei _
      , GlobalConst.RRK_EX.sNameMei _
      , GlobalConst.RRK_EX.sKeitai _
      , GlobalConst.RRK_EX.sKeitai2 _
      , GlobalConst.RRK_EX.sKeitai3 _
        , GlobalConst.RRK_EX.sPasoID _
      , GlobalConst.RRK_EX.sEmail _
      , GlobalConst.RRK_EX.sEmail2 _
      , GlobalConst.RRK_EX.sEmail3 _
      , GlobalConst.RRK_EX.sVmail _
      , GlobalConst.RRK_EX.sUrl _
      , GlobalConst.RRK_EX.sFree1 _
      , GlobalConst.RRK_EX.sFree2 _
      , GlobalConst.RRK_EX.sFree3 _
      , GlobalConst.RRK_EX.sFree4 _
      , GlobalConst.RRK_EX.sFree5 _
      , GlobalConst.RRK_EX.sFree6 _
      , GlobalConst.RRK_EX.sFree7 _
      , GlobalConst.RRK_EX.sFree8 _
      , GlobalConst.RRK_EX.sFree9 _
      , GlobalConst.RRK_EX.sFree10 _
      , GlobalConst.RRK_EX.sGaiji _
      , GlobalConst.RRK_EX.sJidori _
      , GlobalConst.RRK_EX.sAddressNm1 _
      , GlobalConst.RRK_EX.sYubin1 _
      , GlobalConst.RRK_EX.sAddressA1 _
      , GlobalConst.RRK_EX.sAddressB1 _
      , GlobalConst.RRK_EX.sAddressC1 _
      , GlobalConst.RRK_EX.sTelA1 _
      , GlobalConst.RRK_EX.sTelB1 _
      , GlobalConst.RRK_EX.sFax1 _
        , GlobalConst.RRK_EX.sTelFaxD1 _
        , GlobalConst.RRK_EX.sTelFaxE1 _
        , GlobalConst.RRK_EX.sTelFaxF1 _
      , GlobalConst.RRK_EX.sAddressNm2 _
      , GlobalConst.RRK_EX.sYubin2 _
      , GlobalConst.RRK_EX.sAddressA2 _
      , GlobalConst.RRK_EX.sAddressB2 _
      , GlobalConst.RRK_EX.sAddressC2 _
      , GlobalConst.RRK_EX.sTelA2 _
      , GlobalConst.RRK_EX.sTelB2 _
      , GlobalConst.RRK_EX.sFax2 _
        , GlobalConst.RRK_EX.sTelFaxD2 _
        , GlobalConst.RRK_EX.sTelFaxE2 _
        , GlobalConst.RRK_EX.sTelFaxF2 _
      , GlobalConst.RRK_EX.sAddressNm3 _
      , GlobalConst.RRK_EX.sYubin3 _
      , GlobalConst.RRK_EX.sAddressA3 _
      , GlobalConst.RRK_EX.sAddressB3 _
      , GlobalConst.RRK_EX.sAddressC3 _
      , GlobalConst.RRK_EX.sTelA3 _
      , GlobalConst.RRK_EX.sTelB3 _
      , GlobalConst.RRK_EX.sFax3 _
        , GlobalConst.RRK_EX.sTelFaxD3 _
        , GlobalConst.RRK_EX.sTelFaxE3 _
        , GlobalConst.RRK_EX.sTelFaxF3 _
      , GlobalConst.RRK_EX.sPartsSentaku1 _
      , GlobalConst.RRK_EX.sPartsSentaku2 _
      , GlobalConst.RRK_EX.sPartsSentaku3 _
      , GlobalConst.RRK_EX.sPartsSentaku4 _
        , GlobalConst.RRK_EX.ura_lPatternID _
      , GlobalConst.RRK_EX.ura_sKaisyaNm _
      , GlobalConst.RRK_EX.ura_sSosikiNm _
      , GlobalConst.RRK_EX.ura_sBusyoNm1 _
      , GlobalConst.RRK_EX.ura_sBusyoNm2 _
      , GlobalConst.RRK_EX.ura_sBusyoNm3 _
      , GlobalConst.RRK_EX.ura_sYakuNm1 _
      , GlobalConst.RRK_EX.ura_sYakuNm2 _
      , GlobalConst.RRK_EX.ura_sSikakuNm1 _
      , GlobalConst.RRK_EX.ura_sSikakuNm2 _
      , GlobalConst.RRK_EX.ura_sRubiSei _
      , GlobalConst.RRK_EX.ura_sNameSei _
      , GlobalConst.RRK_EX.ura_sNameMei _
      , GlobalConst.RRK_EX.ura_sKeitai _
      , GlobalConst.RRK_EX.ura_sKeitai2 _
        , GlobalConst.RRK_EX.ura_sKeitai3 _
        , GlobalConst.RRK_EX.ura_sPasoID _
      , GlobalConst.RRK_EX.ura_sEmail _
      , GlobalConst.RRK_EX.ura_sEmail2 _
        , GlobalConst.RRK_EX.ura_sEmail3 _
      , GlobalConst.RRK_EX.ura_sVmail _
      , GlobalConst.RRK_EX.ura_sURL _
      , GlobalConst.RRK_EX.ura_sFree1 _
      , GlobalConst.RRK_EX.ura_sFree2 _
      , GlobalConst.RRK_EX.ura_sFree3 _
      , GlobalConst.RRK_EX.ura_sFree4 _
      , GlobalConst.RRK_EX.ura_sFree5 _
      , GlobalConst.RRK_EX.ura_sFree6 _
      , GlobalConst.RRK_EX.ura_sFree7 _
      , GlobalConst.RRK_EX.ura_sFree8 _
      , GlobalConst.RRK_EX.ura_sFree9 _
      , GlobalConst.RRK_EX.ura_sFree10 _
      , GlobalConst.RRK_EX.ura_sGaiji _
      , GlobalConst.RRK_EX.ura_sJidori _
      , GlobalConst.RRK_EX.ura_sAddressNm1 _
      , GlobalConst.RRK_EX.ura_sYubin1 _
      , GlobalConst.RRK_EX.ura_sAddressA1 _
      , GlobalConst.RRK_EX.ura_sAddressB1 _
      , GlobalConst.RRK_EX.ura_sAddressC1 _
      , GlobalConst.RRK_EX.ura_sTelA1 _
      , GlobalConst.RRK_EX.ura_sTelB1 _
      , GlobalConst.RRK_EX.ura_sFax1 _
        , GlobalConst.RRK_EX.ura_sTelFaxD1 _
        , GlobalConst.RRK_EX.ura_sTelFaxE1 _
        , GlobalConst.RRK_EX.ura_sTelFaxF1 _
      , GlobalConst.RRK_EX.ura_sAddressNm2 _
      , GlobalConst.RRK_EX.ura_sYubin2 _
      , GlobalConst.RRK_EX.ura_sAddressA2 _
      , GlobalConst.RRK_EX.ura_sAddressB2 _
      , GlobalConst.RRK_EX.ura_sAddressC2 _
      , GlobalConst.RRK_EX.ura_sTelA2 _
      , GlobalConst.RRK_EX.ura_sTelB2 _
      , GlobalConst.RRK_EX.ura_sFax2 _
        , GlobalConst.RRK_EX.ura_sTelFaxD2 _
        , GlobalConst.RRK_EX.ura_sTelFaxE2 _
        , GlobalConst.RRK_EX.ura_sTelFaxF2 _
      , GlobalConst.RRK_EX.ura_sAddressNm3 _
      , GlobalConst.RRK_EX.ura_sYubin3 _
      , GlobalConst.RRK_EX.ura_sAddressA3 _
      , GlobalConst.RRK_EX.ura_sAddressB3 _
      , GlobalConst.RRK_EX.ura_sAddressC3 _
      , GlobalConst.RRK_EX.ura_sTelA3 _
      , GlobalConst.RRK_EX.ura_sTelB3 _
      , GlobalConst.RRK_EX.ura_sFax3 _
        , GlobalConst.RRK_EX.ura_sTelFaxD3 _
        , GlobalConst.RRK_EX.ura_sTelFaxE3 _
        , GlobalConst.RRK_EX.ura_sTelFaxF3 _
      , GlobalConst.RRK_EX.ura_sPartsSentaku1 _
      , GlobalConst.RRK_EX.ura_sPartsSentaku2 _
      , GlobalConst.RRK_EX.ura_sPartsSentaku3 _
      , GlobalConst.RRK_EX.ura_sPartsSentaku4}

    ''' <summary>
    ''' MakeInputFormをさらに優先するtable
    ''' </summary>
    Private tMakeInputForm As clsDataTable

    Public Overrides Sub mainProc()
        Me.HTMLFileName = "Order_CheckDef.html"

        ' Only the table object is created here; its rows are loaded in MakeHTML, and getViewName
        ' filters those rows.
        Me.tMakeInputForm = New clsDataTable(GlobalConst.MakeInputForm.tableName, DBConnection)

        Dim lRowNo As Long
        Dim sWhere As String

        Dim tRRK As New clsDataTable(GlobalConst.RRK_EX.tableName, DBConnection)

        sWhere = String.Empty
        ' Single quotes are doubled so each value stays inside its SQL string literal; for
        ' example, O'Neil becomes O''Neil.
        sWhere &= "sOrgaID = '" & Replace(dc_loginOGM(GlobalConst.OGM.sOrgaID), "'", "''") & "'"
        sWhere &= " AND  sSyainNo = '" & Replace(Me(GlobalConst.RRK_EX.sSyainNo), "'", "''") & "'"
        sWhere &= " AND  sMeishiNo = '" & Replace(Me(GlobalConst.RRK_EX.sMeishiNo), "'", "''") & "'"
        ' Takes the highest nRowNo among history rows for this organization, employee and card
        ' number. The -1 passed last is the value MakeHTML tests for before showing the no-history
        ' message instead of a comparison.
        lRowNo = tRRK.DBSelectMaxColumnValue(GlobalConst.RRK_EX.nRowNo, sWhere, -1)

        Call MakeHTML(lRowNo)
    End Sub

    ''' <summary>
    ''' 指定されたフォーマットとなっているルビ文字を分解する
    ''' </summary>
    Public Sub UnformatRubiString(ByVal iMode As Integer, ByVal sFmtSei As String, ByVal sFmtMei As String, ByVal iSizeSei As Integer, ByVal iSizeMei As Integer, ByRef sRubiSei As String, ByRef sRubiMei As String)
        ' The formatted reading strings keep a size marker, and removing it lets two readings be
        ' compared by text alone. The marker is taken from the size argument, so a size of 8
        ' removes "{8}" in mode 2 or "[8]" in mode 4.
        clsLog.Debug("UnformatRubiString() iMode = " & iMode, Nothing)
        clsLog.Debug("UnformatRubiString() sFmtSei = " & sFmtSei, Nothing)
        clsLog.Debug("UnformatRubiString() sFmtMei = " & sFmtMei, Nothing)
        clsLog.Debug("UnformatRubiString() iSizeSei = " & iSizeSei, Nothing)
        clsLog.Debug("UnformatRubiString() iSizeMei = " & iSizeMei, Nothing)

        clsLog.Debug("UnformatRubiString() sFmtSei = " & sFmtSei, Nothing)
        ' Every occurrence is removed, from position 1, using case-insensitive text compare. For
        ' example, "{8}ヤマダ" with size 8 in mode 2 gives "ヤマダ". Modes 1 and 3 never reach here from
        ' MakeHTML. Any other mode leaves both ByRef outputs exactly as the caller passed them.
        Select Case iMode
            Case 2
                sRubiSei = Replace(sFmtSei, "{" & iSizeSei & "}", "", 1, , vbTextCompare)
                sRubiMei = Replace(sFmtMei, "{" & iSizeMei & "}", "", 1, , vbTextCompare)
            Case 4
                sRubiSei = Replace(sFmtSei, "[" & iSizeSei & "]", "", 1, , vbTextCompare)
                sRubiMei = Replace(sFmtMei, "[" & iSizeMei & "]", "", 1, , vbTextCompare)
            Case 5
                sRubiSei = Replace(sFmtSei, "<>", "", 1, , vbTextCompare)
                sRubiMei = Replace(sFmtMei, "<>", "", 1, , vbTextCompare)
        End Select
        clsLog.Debug("UnformatRubiString() sRubiSei = " & sRubiSei, Nothing)
        clsLog.Debug("UnformatRubiString() sRubiMei = " & sRubiMei, Nothing)
    End Sub

    ''' <summary>
    ''' 指定されたカラムに対応する画面上の表示名を取得する
    ''' </summary>
    Public Function getViewName(ByVal colName As String, Optional ByVal printSide As Integer = 0) As String
        Dim tResult As String = ""
        ' Matches on both column and print side, so the same column can carry different labels for
        ' front (0) and back (1). Only the first matching row's sViewName is used.
        Dim tSelect As DataRow() = Me.tMakeInputForm.TableValue.Select("sColumn='" & colName & "' AND lPrintSide=" & printSide)
        If tSelect.Count > 0 Then
            tResult = tSelect(0)("sViewName")
        Else
            ' With no configured label, name columns fall back to template placeholders and every
            ' other column shows its raw name. For example, getViewName("sEmail", 1) with no match
            ' returns "sEmail".
            Select Case colName
                Case "sNameSei"
                    tResult = "%Order_str_NameSei%"
                Case "sNameMei"
                    tResult = "%Order_str_NameMei%"
                Case Else
                    tResult = colName
            End Select
        End If

        Return tResult

    End Function


    ''' <summary>
    ''' lRowNo is the history row number found by mainProc, or -1 when none exists. Each emitted row
    ''' has a header cell, a cell for the history value and a cell for the current value.
    ''' </summary>
    Private Sub MakeHTML(ByVal lRowNo As Double)
        Dim sWhere As String


        Dim tRRK As New clsDataTable(GlobalConst.RRK_EX.tableName, DBConnection)
        Dim tMSD As New clsMSDTable("", DBConnection)
        Dim tMSD_URA As New clsMSDTable("", DBConnection)
        Dim tPattern As New clsDataTable(GlobalConst.PTM.tableName, DBConnection)
        Dim tPattern_URA As New clsDataTable(GlobalConst.PTM.tableName, DBConnection)

        Dim sHTML As String = String.Empty

        Dim sColumn As String = String.Empty

        sWhere = String.Empty
        sWhere &= "sOrgaID = '" & Replace(dc_loginOGM(GlobalConst.OGM.sOrgaID), "'", "''") & "'"
        ' Must run before the column loop, because getViewName filters the rows loaded here.
        Me.tMakeInputForm.DBSelect(sWhere, "", "", Nothing, 0, True)

        Dim tOGM As New clsDataTable(GlobalConst.OGM.tableName, DBConnection)
        Dim iModeOfRubi As Integer = 0
        ' The organization row supplies the reading (rubi) mode and, further down, the reading
        ' size. Rows(0) requires that this row exists.
        tOGM.DBSelect("sOrgaID = '" & Replace(dc_loginOGM(GlobalConst.OGM.sOrgaID), "'", "''") & "'", "", "", Nothing, 0, True)
        iModeOfRubi = tOGM.TableValue.Rows(0).Item(GlobalConst.OGM.iModeOfRubi)

        ' -1 means no history row was found, so the page shows only the error row below.
        If lRowNo <> -1 Then
            sWhere = " nRowNo = " & lRowNo

            tRRK.DBSelect(sWhere, "", "", Nothing, 0, True)
            ' A front-only history row must not report back-side differences against real data.
            ' Its back columns are therefore reset to neutral values: -1 for the back pattern ID
            ' and "ura_lJidori", "" for "ura_s" strings, and 0 for other "ura_l" numbers. The
            ' pattern-ID test must come before the "ura_l" test, since that column also starts
            ' with "ura_l".
            If tRRK.TableValue.Rows(0).Item(GlobalConst.RRK_EX.lPAPR_MODE) = GlobalConst.PAPR_MODE.OmoteOfly Then
                For Each sColumn In tRRK.GetColumns
                    If sColumn = GlobalConst.RRK_EX.ura_lPatternID Or _
                        sColumn = "ura_lJidori" Then
                        tRRK.TableValue.Rows(0).Item(sColumn) = -1
                    ElseIf sColumn.IndexOf("ura_s") = 0 Then
                        tRRK.TableValue.Rows(0).Item(sColumn) = ""
                    ElseIf sColumn.IndexOf("ura_l") = 0 Then
                        tRRK.TableValue.Rows(0).Item(sColumn) = 0
                    End If
                Next
            End If

            Dim sBaseMSD As String = String.Empty

            '基本
            sBaseMSD &= " MSD." & GlobalConst.OGM.sOrgaID & "=" & _
                                "ADM." & GlobalConst.ADM.sOrgaID & " AND " & _
                                "MSD." & GlobalConst.MSD.sSyainNo & "=" & _
                                "ADM." & GlobalConst.ADM.sSyainNo & " And "

            sBaseMSD = sBaseMSD & " MSD." & GlobalConst.OGM.sOrgaID & "='" & Replace(dc_loginOGM.Item(GlobalConst.OGM.sOrgaID), "'", "''") & "' And MSD." & GlobalConst.MSD.sSyainNo & "='" & Replace(Me(GlobalConst.MSD.sSyainNo), "'", "''") & "' And MSD." & GlobalConst.MSD.sMeishiNo & "='" & Replace(Me(GlobalConst.MSD.sMeishiNo), "'", "''") & "' And MSD." & GlobalConst.MSD.lPrintSide & "=0 And MSD." & GlobalConst.MSD.lKigawari & "=0"
            Call tMSD.DBSelect(sBaseMSD, "", "", Nothing, 0, True)
            Dim isURADataMade As Boolean = False
            ' Order status and paper mode come from the front row, so a current front row is
            ' required here.
            Dim iOrderStatus As Long = CLng(tMSD.TableValue.Rows(0).Item(GlobalConst.MSD.lOrderStatus))
            Dim iPaperMode As Long = CLng(tMSD.TableValue.Rows(0).Item(GlobalConst.MSD.lPAPR_MODE))
            Dim iPaperModeUra As Long

            '裏
            If iPaperMode = GlobalConst.PAPR_MODE.UraOmote Then
                sBaseMSD = String.Empty
                sBaseMSD &= " MSD." & GlobalConst.OGM.sOrgaID & "=" & _
                                     "ADM." & GlobalConst.ADM.sOrgaID & " AND " & _
                                     "MSD." & GlobalConst.MSD.sSyainNo & "=" & _
                                     "ADM." & GlobalConst.ADM.sSyainNo & " And "

                sBaseMSD = sBaseMSD & " MSD." & GlobalConst.OGM.sOrgaID & "='" & Replace(dc_loginOGM.Item(GlobalConst.OGM.sOrgaID), "'", "''") & "' And MSD." & GlobalConst.MSD.sSyainNo & "='" & Replace(Me(GlobalConst.MSD.sSyainNo), "'", "''") & "' And MSD." & GlobalConst.MSD.sMeishiNo & "='" & Replace(Me(GlobalConst.MSD.sMeishiNo), "'", "''") & "' And MSD." & GlobalConst.MSD.lPrintSide & "=1 And MSD." & GlobalConst.MSD.lKigawari & "=0"
                Call tMSD_URA.DBSelect(sBaseMSD, "", "", Nothing, 0, True)
                ' iPaperModeUra becomes UraOmote only when a back row exists and the order status
                ' is 0. Otherwise it keeps its default of 0.
                If tMSD_URA.TableValue.Rows.Count > 0 And iOrderStatus = 0 Then
                    iPaperModeUra = GlobalConst.PAPR_MODE.UraOmote
                End If

            End If

            ' In every other case a placeholder row is appended, so back-side comparisons always
            ' have a Rows(0) to read. If a real back row was loaded, it stays at Rows(0) and the
            ' placeholder follows it.
            If iPaperModeUra <> GlobalConst.PAPR_MODE.UraOmote Then
                tMSD_URA.TableValue.NewRow()
                MakeEmptyRow(tMSD_URA)
            End If

            sHTML = String.Empty
            ' A history date that formats to 1900/01/01 00:00:00 is shown as a full-width space
            ' instead of a date.
            sHTML = sHTML &
                "<TR><TH>%Order_str_UpdateDate%</TH><TD>" &
                    IIf(Format(tRRK.TableValue.Rows(0).Item(GlobalConst.RRK_EX.dSCDAY), "yyyy/MM/dd HH:mm:ss") = "1900/01/01 00:00:00", "　", Format(tRRK.TableValue.Rows(0).Item(GlobalConst.RRK_EX.dSCDAY), "yyyy/MM/dd HH:mm:ss")) &
                    "</TD>" &
                "<TD>" &
                Format(tMSD.TableValue.Rows(0).Item(GlobalConst.MSD.dSCDAY), "yyyy/MM/dd HH:mm:ss") &
                "</TD></TR>" & vbNewLine

            ' Indexed by prnSide, which relies on front being 0 and back being 1. The pattern and
            ' Jidori branches below test the same two values.
            Dim aTitle() As String = New String() {"（%Order_str_PrintSide0%）", "（%Order_str_PrintSide1%）"}


            For Each sColumn In Me.validColumnList
                clsLog.Debug(sColumn, Nothing)

                Dim prnSide As Integer = clsCommon.PrintSide.Omote
                Dim taisyoColumn As String = String.Copy(sColumn)
                Dim targetTable As clsMSDTable = tMSD
                Dim tempTxtSize As Integer = sHTML.ToString.Length

                ' A back column such as "ura_sEmail" is compared as "sEmail" against the back-side
                ' table. Once a paper-mode row has been emitted, all back columns are skipped.
                If sColumn.IndexOf("ura_") = 0 Then
                    If isURADataMade = True Then
                        Continue For
                    End If
                    taisyoColumn = taisyoColumn.Replace("ura_", "")
                    prnSide = clsCommon.PrintSide.Ura
                    targetTable = tMSD_URA
                End If
                Select Case taisyoColumn
                    ' With order status 1, the history paper mode is compared with the current
                    ' front paper mode. Otherwise it is compared with iPaperModeUra, which is
                    ' UraOmote or 0. The right-hand cell's suffix shows which order status
                    ' applied. Emitting this row suppresses every back-side row that follows.
                    Case GlobalConst.MSD.lPAPR_MODE
                        If iOrderStatus = 1 Then
                            If tRRK.TableValue.Rows(0).Item(GlobalConst.RRK_EX.lPAPR_MODE) <> iPaperMode Then
                                sHTML = sHTML &
                                    "<TR><TH>%Order_str_PaperMode%</TH><TD>" &
                                    IIf(tRRK.TableValue.Rows(0).Item(GlobalConst.RRK_EX.lPAPR_MODE) = GlobalConst.PAPR_MODE.OmoteOfly, "%Order_str_PaperMode1%", "%Order_str_PaperMode2%") &
                                    "</TD><TD>" &
                                    IIf(iPaperMode = GlobalConst.PAPR_MODE.OmoteOfly, "%Order_str_PaperMode1%（%Order_str_OrderStatus1%）", "%Order_str_PaperMode2%（%Order_str_OrderStatus1%）") &
                                    "</TD></TR>" & vbNewLine
                                isURADataMade = True
                            End If
                        Else
                            If tRRK.TableValue.Rows(0).Item("lPAPR_MODE") <> iPaperModeUra Then
                                sHTML = sHTML &
                                    "<TR><TH>%Order_str_PaperMode%</TH><TD>" &
                                    IIf(tRRK.TableValue.Rows(0).Item("lPAPR_MODE") = GlobalConst.PAPR_MODE.OmoteOfly, "%Order_str_PaperMode1%", "%Order_str_PaperMode2%") &
                                    "</TD><TD>" &
                                    IIf(iPaperModeUra = GlobalConst.PAPR_MODE.OmoteOfly, "%Order_str_PaperMode1%（%Order_str_OrderStatus0%）", "%Order_str_PaperMode2%（%Order_str_OrderStatus0%）") &
                                    "</TD></TR>" & vbNewLine
                                isURADataMade = True
                            End If
                        End If
                    Case GlobalConst.MSD.lPatternID
                        ' A history pattern ID of 0 produces no row, even when it differs. On the
                        ' back side, a history value of -1 is shown as a full-width space.
                        If tRRK.TableValue.Rows(0).Item(sColumn) <> targetTable.TableValue.Rows(0).Item(taisyoColumn) Then
                            If tRRK.TableValue.Rows(0).Item(sColumn) <> 0 Then
                                Dim new_tPattern As String = tRRK.TableValue.Rows(0).Item(sColumn)
                                If prnSide = 1 And new_tPattern = "-1" Then
                                    new_tPattern = "　"
                                End If
                                sHTML = sHTML &
                                        "<TR><TH>" & aTitle(prnSide) & getViewName(taisyoColumn, prnSide) & "</TH><TD>" &
                                        new_tPattern & "</TD><TD>" &
                                        targetTable.TableValue.Rows(0).Item(taisyoColumn) & "</TD></TR>" & vbNewLine

                                ' Looks up the pattern record by the current side's pattern ID.
                                ' The history's stored pattern name is then shown beside column
                                ' "t" of that record. Rows(0) requires that the pattern exists for
                                ' this organization.
                                Dim sPtnWhere As String
                                Dim tTargetPattern As clsDataTable
                                If prnSide = 0 Then
                                    sPtnWhere = String.Empty
                                    sPtnWhere = "sOrgaID = '" & Replace(dc_loginOGM(GlobalConst.OGM.sOrgaID), "'", "''") & "' AND lID = " & targetTable.TableValue.Rows(0).Item(taisyoColumn)
                                    tPattern.DBSelect(sPtnWhere, "", "", Nothing, 0, True)
                                    tTargetPattern = tPattern
                                Else
                                    sPtnWhere = String.Empty
                                    sPtnWhere = "sOrgaID = '" & Replace(dc_loginOGM(GlobalConst.OGM.sOrgaID), "'", "''") & "' AND lID = " & tMSD_URA.TableValue.Rows(0).Item(taisyoColumn)
                                    tPattern_URA.DBSelect(sPtnWhere, "", "", Nothing, 0, True)
                                    tTargetPattern = tPattern_URA
                                End If
                                Dim sPatternNameItem As Object = IIf(prnSide = 0, GlobalConst.RRK_EX.sPatternName, GlobalConst.RRK_EX.ura_sPatternName)
                                sHTML = sHTML &
                                        "<TR><TH>" & aTitle(prnSide) & "%Order_str_PatternName%</TH><TD>" &
                                        System.Net.WebUtility.HtmlEncode(CStr(tRRK.TableValue.Rows(0).Item(sPatternNameItem))) & "</TD><TD>" &
                                        System.Net.WebUtility.HtmlEncode(CStr(tTargetPattern.TableValue.Rows(0).Item("t"))) & "</TD></TR>" & vbNewLine
                            End If
                        End If
                    ' Pattern names are emitted together with the pattern-ID row above, so no
                    ' separate row is produced for them.
                    Case GlobalConst.RRK_EX.sPatternName
                        Continue For
                    ' Only the surname column triggers this branch, and it handles both surname
                    ' and given-name readings. The "_RRK" variables receive the current-card
                    ' values shown in the right-hand cell.
                    Case GlobalConst.RRK_EX.sRubiSei
                        Dim sRubiSei As String = String.Empty
                        Dim sRubiMei As String = String.Empty
                        Dim sRubiSei_RRK As String = String.Empty
                        Dim sRubiMei_RRK As String = String.Empty

                        Dim sFullNameItem As String = IIf(prnSide = 0, "sRubiSei", "ura_sRubiSei")
                        Dim sFullNameItemMei As String = IIf(prnSide = 0, "sRubiMei", "ura_sRubiMei")

                        ' Modes other than 1 and 3 strip the size marker from both sides, using
                        ' the organization's iSizeOfRubi for surname and given name. Mode 3
                        ' compares the raw stored strings. Empty (DBNull) current values are
                        ' compared as "".
                        If iModeOfRubi <> 1 Then
                            If iModeOfRubi <> 3 Then
                                Dim iSizeSei As Integer = tOGM.TableValue.Rows(0).Item(GlobalConst.OGM.iSizeOfRubi)
                                Dim iSizeMei As Integer = tOGM.TableValue.Rows(0).Item(GlobalConst.OGM.iSizeOfRubi)
                                clsLog.Debug("MakeHTML() iSizeSei=" & iSizeSei, Nothing)
                                clsLog.Debug("MakeHTML() iSizeMei=" & iSizeMei, Nothing)


                                Call UnformatRubiString(iModeOfRubi, CStr(tRRK.TableValue.Rows(0).Item(sFullNameItem)), CStr(tRRK.TableValue.Rows(0).Item(sFullNameItemMei)), iSizeSei, iSizeMei, sRubiSei, sRubiMei)

                                Dim sRubiSei_MSD As String = ""
                                Dim sRubiMei_MSD As String = ""

                                If Not IsDBNull(targetTable.TableValue.Rows(0).Item(GlobalConst.MSD.sRubiSei)) Then sRubiSei_MSD = targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiSei)
                                If Not IsDBNull(targetTable.TableValue.Rows(0).Item(GlobalConst.MSD.sRubiMei)) Then sRubiMei_MSD = targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiMei)

                                Call UnformatRubiString(iModeOfRubi, sRubiSei_MSD, sRubiMei_MSD, iSizeSei, iSizeMei, sRubiSei_RRK, sRubiMei_RRK)
                            Else
                                sRubiSei = CStr(tRRK.TableValue.Rows(0).Item(sFullNameItem))
                                sRubiMei = CStr(tRRK.TableValue.Rows(0).Item(sFullNameItemMei))
                                If Not IsDBNull(targetTable.TableValue.Rows(0).Item(GlobalConst.MSD.sRubiSei)) Then sRubiSei_RRK = targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiSei)
                                If Not IsDBNull(targetTable.TableValue.Rows(0).Item(GlobalConst.MSD.sRubiMei)) Then sRubiMei_RRK = targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiMei)

                            End If

                            If sRubiSei <> sRubiSei_RRK Then
                                sHTML = sHTML &
                                    "<TR><TH>" & aTitle(prnSide) & "%Order_str_RubiSei%</TH><TD>" & System.Net.WebUtility.HtmlEncode(sRubiSei) & "</TD><TD>" &
                                    System.Net.WebUtility.HtmlEncode(sRubiSei_RRK) & "</TD></TR>" & vbNewLine
                            End If
                            If sRubiMei <> sRubiMei_RRK Then
                                sHTML = sHTML &
                                    "<TR><TH>" & aTitle(prnSide) & "%Order_str_RubiMei%</TH><TD>" & System.Net.WebUtility.HtmlEncode(sRubiMei) & "</TD><TD>" &
                                    System.Net.WebUtility.HtmlEncode(sRubiMei_RRK) & "</TD></TR>" & vbNewLine
                            End If
                        End If

                        ' Mode 1 joins surname and given name, turns commas into spaces and trims.
                        ' For example, "A," plus "B" becomes "A B". Only when the joined strings
                        ' differ is a single row shown, rebuilt as surname,given name with every
                        ' "@\" removed.
                        If iModeOfRubi = 1 Then
                            Dim sRubiStr As String = tRRK.TableValue.Rows(0).Item(sFullNameItem) & tRRK.TableValue.Rows(0).Item(sFullNameItemMei)
                            Dim sRubiStr_RRK As String = targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiSei) & targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiMei)
                            sRubiStr = sRubiStr.Replace(",", " ").Trim
                            sRubiStr_RRK = sRubiStr_RRK.Replace(",", " ").Trim
                            If sRubiStr <> sRubiStr_RRK Then
                                sRubiStr = tRRK.TableValue.Rows(0).Item(sFullNameItem) & "," & tRRK.TableValue.Rows(0).Item(sFullNameItemMei)
                                sRubiStr = sRubiStr.Replace("@\", "")
                                sRubiStr_RRK = targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiSei) & "," & targetTable.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sRubiMei)
                                sRubiStr_RRK = sRubiStr_RRK.Replace("@\", "")
                                sHTML = sHTML &
                               "<TR><TH>" & aTitle(prnSide) & "%Order_str_RubiStr%</TH><TD>" & System.Net.WebUtility.HtmlEncode(sRubiStr) & "</TD><TD>" &
                               System.Net.WebUtility.HtmlEncode(sRubiStr_RRK) & "</TD></TR>" & vbNewLine
                            End If
                        End If
                    Case GlobalConst.RRK_EX.sJidori
                        ' Each raw value is mapped to a label before display. "-1" means the true
                        ' label on the front and an empty cell on the back; "" means the true
                        ' label; anything else means the false label. The comparison itself uses
                        ' the raw values.
                        If tRRK.TableValue.Rows(0).Item(sColumn) <> targetTable.TableValue.Rows(0).Item("sJidori") Then
                            Dim sOldjidori As String
                            Dim sNewjidori As String

                            Select Case tRRK.TableValue.Rows(0).Item(sColumn)
                                Case "-1"
                                    sOldjidori = IIf(prnSide = 1, "", "%Order_str_Jidori_True%")
                                Case ""
                                    sOldjidori = "%Order_str_Jidori_True%"
                                Case Else
                                    sOldjidori = "%Order_str_Jidori_False%"
                            End Select

                            Select Case targetTable.TableValue.Rows(0).Item("sJidori")
                                Case "-1"
                                    sNewjidori = IIf(prnSide = 1, "", "%Order_str_Jidori_True%")
                                Case ""
                                    sNewjidori = "%Order_str_Jidori_True%"
                                Case Else
                                    sNewjidori = "%Order_str_Jidori_False%"
                            End Select

                            sHTML = sHTML & _
                                "<TR><TH>" & aTitle(prnSide) & "%Order_str_JidoriHelp%</TH><TD>" & _
                                sOldjidori & _
                                "</TD><TD>" & _
                                sNewjidori & _
                                "</TD></TR>" & vbNewLine
                        End If
                    Case GlobalConst.RRK_EX.sGaiji
                        ' Both cells are built by clsCommon.set_Gaiji from the value,
                        ' organization, print side and the organization's gaiji font type. That
                        ' markup is inserted as-is, unlike the HtmlEncode'd cells elsewhere.
                        If tRRK.TableValue.Rows(0).Item(sColumn) <> targetTable.TableValue.Rows(0).Item(taisyoColumn) Then

                            Dim sColumnNameSei As String = IIf(prnSide = clsCommon.PrintSide.Omote, GlobalConst.RRK_EX.sNameSei, GlobalConst.RRK_EX.ura_sNameSei)

                            sHTML = sHTML &
                                    "<TR><TH>" & aTitle(prnSide) & getViewName(taisyoColumn, prnSide) & "</TH><TD><div style=""display: table;"">" &
                                            clsCommon.set_Gaiji(tRRK.TableValue.Rows(0).Item(sColumn), tRRK.TableValue.Rows(0).Item(GlobalConst.RRK_EX.sOrgaID), prnSide, _dc_loginOGM(GlobalConst.OGM.iGaijiFontType), DBConnection) & "</TD><TD><div style=""display: table;"">" &
                                            clsCommon.set_Gaiji(targetTable.TableValue.Rows(0).Item(taisyoColumn), targetTable.TableValue.Rows(0).Item(GlobalConst.MSD.sOrgaID), prnSide, _dc_loginOGM(GlobalConst.OGM.iGaijiFontType), DBConnection) & "</TD></TR>" & vbNewLine

                        End If
                    Case Else
                        ' Plain columns show both values HTML-encoded, and a row appears only when
                        ' the values differ.
                        If tRRK.TableValue.Rows(0).Item(sColumn) <> targetTable.TableValue.Rows(0).Item(taisyoColumn) Then
                            sHTML = sHTML &
                                    "<TR><TH>" & aTitle(prnSide) & getViewName(taisyoColumn, prnSide) & "</TH><TD>" &
                                            System.Net.WebUtility.HtmlEncode(tRRK.TableValue.Rows(0).Item(sColumn)) & "</TD><TD>" &
                                            System.Net.WebUtility.HtmlEncode(targetTable.TableValue.Rows(0).Item(taisyoColumn)) & "</TD></TR>" & vbNewLine

                        End If
                End Select

            Next

        Else
            ' A single row spans all three columns and carries the no-history message.
            sHTML = "<TR><TD COLSPAN=""3"">%Order_CheckDef_Msg_Err001%</TD></TR>" & vbNewLine

        End If


        ' Whichever branch ran, the built rows replace the %LIST% placeholder in
        ' Order_CheckDef.html.
        Call Me.setReplace_Value("%LIST%", sHTML)
    End Sub

    ''' <summary>
    ''' Builds the placeholder back-side row from the front column names, because MSD columns carry
    ''' no "ura_" prefix. Strings become "" and 16/32-bit integers become -1, while other types keep
    ''' the new row's defaults. Fixed dummy identity values are then set: print side -1, lKigawari 0
    ''' and order status 0.
    ''' </summary>
    Private Sub MakeEmptyRow(ByRef tMSD As clsMSDTable)
        Dim dr As DataRow = tMSD.TableValue.NewRow

        Dim sColumn As String
        For Each sColumn In Me.validColumnList
            If sColumn.IndexOf("ura_") = 0 Then
                Continue For
            Else
                Select Case tMSD.TableValue.Columns(sColumn).DataType.ToString
                    Case "System.String"
                        dr.Item(sColumn) = ""
                    Case "System.Int16", "System.Int32"
                        dr.Item(sColumn) = -1
                End Select
            End If
        Next
        dr.Item(GlobalConst.MSD.sOrgaID) = "Dummy"
        dr.Item(GlobalConst.MSD.lPatternID) = -1
        dr.Item(GlobalConst.MSD.sSyainNo) = "Dummy"
        dr.Item(GlobalConst.MSD.sMeishiNo) = -1
        dr.Item(GlobalConst.MSD.lPrintSide) = -1
        dr.Item(GlobalConst.MSD.lKigawari) = 0
        dr.Item(GlobalConst.MSD.lOrderStatus) = 0
        tMSD.TableValue.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Overrides the base page hook with an empty string.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function
End Class
