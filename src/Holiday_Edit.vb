' Renders one year's holiday calendar for editing. mainProc reads the targetYear parameter, and
' MakeHTML loads that year's tblHoliday rows into EditHoliday. MakeHTML then fills twelve month
' placeholders with HTML tables that hold one checkbox per day. Each checkbox is named CBmmdd and
' starts ticked either from the loaded rows or, when the year has no rows yet, on every Saturday
' and Sunday. Holiday_Register reads the posted boxes back under the same names, so both
' GetCheckBoxName functions must build identical names.
Imports BizCardWEB.Common

Public Class Holiday_Edit
    Inherits Edit_PageBase
    ' 対象年
    Private targetYear As String = String.Empty
    ' 編集休日データ
    Private EditHoliday As clsDataTable
    ' 休日カウント
    Private iHolidayCnt As Int32 = 0
    ' 戻り先URL
    Protected BACK_URL As String = String.Empty

    ''' <summary>
    ''' GetInputValues must run before MakeHTML, because MakeHTML and the month tables all read
    ''' targetYear.
    ''' </summary>
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")

        '本番稼働チェック（本番サーバーからは使用不可）
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        '表示するHTMLファイル名を設定
        HTMLFileName = "Holiday_Edit.html"

        'パラメータ取得
        GetInputValues()

        'HTML作成
        MakeHTML()

        'BACK_URLセット
        BACKURL_set()

        clsLog.Debug("mainProc end")
    End Sub

#Region "GetInputValues 入力パラメータ取得"
    ''' <summary>
    ''' 入力パラメータ取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetInputValues()
        clsLog.Debug("GetInputValues start")
        ' 対象年
        targetYear = Me.Item("targetYear")
        clsLog.Debug("targetYear = " & targetYear)

        clsLog.Debug("GetInputValues end")
    End Sub
#End Region

#Region "MakeHTML HTML作成"
    ''' <summary>
    ''' HTML作成
    ''' </summary>
    ''' <remarks>Paramを基にHTMLを作成する</remarks>
    Private Sub MakeHTML()
        clsLog.Debug("MakeHTML start")

        Dim iMonth As Int32
        Dim sMonthTbl As String     ' 月テーブル

        clsLog.Debug("tblHolidayテーブル読み込み start")

        ' データベース操作インスタンス生成
        EditHoliday = New clsDataTable("tblHoliday", DBConnection)

        ' DBから対象年の休日を読み込み
        Dim targetYearWhere = " year(dDayOff) = " & Val(targetYear) & " "
        ' Loads every tblHoliday row whose dDayOff falls in the target year. These rows stay in
        ' EditHoliday, and IsHoliday scans them for each day. Val turns a non-numeric year into 0.
        EditHoliday.DBSelect(targetYearWhere, "", "", Nothing, 0, True)

        iHolidayCnt = EditHoliday.TableValue.Rows.Count()
        clsLog.Debug("tblHolidayテーブル読み込み end")


        ' 表示年をセット
        setReplace_Value("%T_YEAR%", StrConv(targetYear, VbStrConv.Wide) & " %Holiday_Edit_str_Year%")

        Dim bIsNew As Boolean

        ' With no stored rows the year counts as new, and the calendar starts with the weekends
        ' ticked. A single stored row is enough to switch to showing the stored dates instead.
        If iHolidayCnt > 0 Then
            bIsNew = False
        Else
            bIsNew = True
        End If

        clsLog.Debug("bIsNew:[" & bIsNew & "]")

        ' Each month goes into its own template placeholder, %MONTH_01% to %MONTH_12%.
        For iMonth = 1 To 12
            ' 月テーブル作成
            sMonthTbl = MakeMonthTblTag(Val(targetYear), iMonth, bIsNew)

            ' %Month_nn_Calendar%セット
            setReplace_Value("%MONTH_" & Format(iMonth, "00") & "%", sMonthTbl)
        Next

        ' 対象年
        setReplace_Value("%TARGET_YEAR%", System.Web.HttpUtility.HtmlEncode(targetYear))

        clsLog.Debug("MakeHTML end")
    End Sub
#End Region

#Region "MakeMonthTblTag 月テーブル作成"
    ''' <summary>
    ''' カレンダー作成
    ''' </summary>
    ''' <param name="iYear">[in] 表示年</param>
    ''' <param name="iMonth">[in] 表示月</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeMonthTblTag(iYear As Int32, iMonth As Int32, bIsNew As Boolean) As String
        clsLog.Debug("MakeMonthTblTag start iMonth:[" & iMonth & "]")

        Dim sRet As String
        Dim iChkDay As Int32            ' チェック日
        Dim tDay As Date
        Dim iWeek As Int32              ' 曜日

        ' 1日の日付データ作成
        tDay = DateSerial(iYear, iMonth, 1)
        ' 月初の曜日を取得（０～６）
        iWeek = Weekday(tDay, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) - 1
        ' 月初の曜日の位置から日付を表示
        iChkDay = iWeek

        ' iChkDay is the first grid cell that shows a date. Weekday with Sunday first returns 1 to
        ' 7, so subtracting 1 gives the column. For a month that starts on a Wednesday, Weekday is
        ' 4 and iChkDay is 3, so cells 0 to 2 stay blank and day 1 sits in cell 3.
        Dim sTmp As String = ""

        sTmp &= "<TABLE bgcolor=""white"" border=""1"">"
        sTmp &= "<TBODY>"
        sTmp &= "<TR><TD align=""center"" bgcolor=""black"" colspan=""7""><FONT size=""-1""  color=""#ffffff"">" & StrConv(iMonth, VbStrConv.Wide) & "%Holiday_Edit_str_Month%</FONT></TD></TR>"

        sTmp &= "<TR align=""middle"">"
        sTmp &= "<TD align=""center"" bgcolor=""#eaeaea""><FONT size=""-1"" color=""#ff0000"">%Holiday_Edit_str_Sun%</FONT></TD>"
        sTmp &= "<TD align=""center"" ><FONT size=""-1"" color=""#000000"">%Holiday_Edit_str_Mon%</FONT></TD>"
        sTmp &= "<TD align=""center"" ><FONT size=""-1"" color=""#000000"">%Holiday_Edit_str_Tue%</FONT></TD>"
        sTmp &= "<TD align=""center"" ><FONT size=""-1"" color=""#000000"">%Holiday_Edit_str_Wed%</FONT></TD>"
        sTmp &= "<TD align=""center"" ><FONT size=""-1"" color=""#000000"">%Holiday_Edit_str_Thu%</FONT></TD>"
        sTmp &= "<TD align=""center"" ><FONT size=""-1"" color=""#000000"">%Holiday_Edit_str_Fri%</FONT></TD>"
        sTmp &= "<TD align=""center"" bgcolor=""#eaeaea""><FONT size=""-1"" color=""#0000ff"">%Holiday_Edit_str_Sat%</FONT></TD>"
        sTmp &= "</TR>"

        ' The 42 cells are six weeks of seven. The latest possible start column is 6 and the
        ' longest month has 31 days, so the last date lands at cell 36 at most. Every cell after
        ' it is drawn blank.
        For i As Int32 = 0 To 41
            Dim bgcolor As String
            Dim fontcolor As String
            ' The column, i Mod 7, chooses the colours. 0 is Sunday and also opens a new row, 6 is
            ' Saturday, and every other column is a weekday.
            Select Case i Mod 7
                Case 0
                    '日曜日
                    sTmp &= "<TR align=""middle"">" & vbCrLf
                    bgcolor = "#eaeaea"
                    fontcolor = "#ff0000"
                Case 6
                    '土曜日
                    bgcolor = "#eaeaea"
                    fontcolor = "#0000ff"
                Case Else
                    '月曜～金曜日
                    bgcolor = "#ffffff"
                    fontcolor = "#000000"
            End Select

            ' tDay moves forward one day for each filled cell, so Day(tDay) is always the date of
            ' the current cell.
            If i >= iChkDay Then
                Dim bIsChecked As Boolean = IsHoliday(iYear, iMonth, Day(tDay), bIsNew)
                Dim sChecked As String
                If bIsChecked Then
                    sChecked = "checked"
                Else
                    sChecked = ""
                End If

                Dim cbName As String
                cbName = GetCheckBoxName(iMonth, Day(tDay))

                ' Holiday_Register reads back value 1 as ticked. Browsers leave an unticked
                ' checkbox out of the post entirely.
                sTmp &= "<TD align=""center"" bgcolor=""" & bgcolor & """><FONT size=""-1"" color=""" & fontcolor & """>" & Day(tDay) & "<BR><INPUT type=""checkbox"" " & sChecked & " name=""" & cbName & """ value=""1""></FONT></TD>" & vbCrLf
                tDay = tDay.AddDays(1)
                ' When tDay rolls into the next month, iChkDay is set to 99, which is above every
                ' remaining index, so the rest of the grid becomes blank cells.
                If Month(tDay) <> iMonth Then
                    iChkDay = 99
                End If
            Else
                sTmp &= "<TD align=""center"" bgcolor=""" & bgcolor & """>　</TD>"
            End If
            If i Mod 7 = 6 Then
                '土曜日
                sTmp &= "</TR>"
            End If
        Next
        sTmp &= "</TBODY>"
        sTmp &= "</TABLE>"

        sRet = sTmp

        clsLog.Debug("MakeMonthTblTag end")
        Return sRet
    End Function
#End Region

#Region "GetCheckBoxName チェックボックス名取得"
    ''' <summary>
    ''' チェックボックス名取得
    ''' </summary>
    ''' <param name="iMonth">[in] 月</param>
    ''' <param name="iDay">[in] 日</param>
    ''' <returns>チェックボックス名</returns>
    ''' <remarks></remarks>
    Private Function GetCheckBoxName(iMonth As Int32, iDay As Int32) As String
        ' Month and day are zero-padded, so 5 March gives CB0305. Holiday_Register builds the same
        ' name to find the posted value.
        Return "CB" & Format(iMonth, "00") & Format(iDay, "00")
    End Function
#End Region

#Region "IsHoliday 引数日付が休日かを返す"
    ''' <summary>
    ''' 引数日付が休日かを返す
    ''' </summary>
    ''' <param name="iYear">[in] 年</param>
    ''' <param name="iMonth">[in] 月</param>
    ''' <param name="iDay">[in] 日</param>
    ''' <returns>休日ならTrue,日付は休日ではない場合False</returns>
    ''' <remarks>新規の場合は土日、それ以外はtblHolidayテーブルに登録されたものを休日と判定</remarks>
    Private Function IsHoliday(iYear As Int32, iMonth As Int32, iDay As Int32, Optional bIsNew As Boolean = False) As Boolean
        ' In new mode only the weekday matters: Weekday with Sunday first returns 1 for Sunday and
        ' 7 for Saturday. Otherwise the date is looked up among the rows MakeHTML loaded into
        ' EditHoliday, so this function depends on that load having happened.
        Dim tDate As Date
        tDate = DateSerial(iYear, iMonth, iDay)

        Dim iWeek As Int32

        Dim bRet As Boolean

        If bIsNew Then
            ' 新規の場合、土日を自動ON
            iWeek = Weekday(tDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
            Select Case iWeek
                Case 1, 7 '日（1）、土（7）の場合
                    bRet = True
                Case Else
                    bRet = False
            End Select
        Else
            ' Scans the loaded rows in order. A match returns True at once, and leaving the loop
            ' without a match means the day is not a holiday. This runs for every day of the year,
            ' so the cost grows with days times stored rows.
            bRet = True
            'interなし拡張メソッド使用不可のため一時対応
            For Each data As DataRow In EditHoliday.TableValue.Rows
                ' For Eachの中でReturnを実行すればFunction全体を抜けて戻り値を返す
                If data("dDayOff") = tDate Then Return bRet
            Next

            ' For Eachで検出されなかったらFalse（休日ではない）を返し、Function全体を抜ける
            bRet = False
        End If

        Return bRet
    End Function
#End Region

#Region "BACKURL_set URL Set"
    ''' <summary>
    ''' URL Set
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BACKURL_set()
        clsLog.Debug("BACKURL_set start")

        ' The back link goes to the year selection page.
        setReplace_Value("%BACK_URL%", "Holiday_SelectYear.aspx")

        clsLog.Debug("BACKURL_set end")
    End Sub
#End Region

End Class
