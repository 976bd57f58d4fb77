''' <summary>
''' Renders the year-selection page for holiday data. mainProc runs in a fixed order: it checks the
''' production-side URL against the login organization ID, picks the HTML template, reads the posted
''' values, and then fills the year dropdown. GetInputValues stores Edit_Mode and targetYear in the
''' two fields and writes them to the debug log. MakeHTML builds the option list from the server
''' clock and puts it in place of the %YEAR_OPTIONS% placeholder.
''' </summary>
Public Class Holiday_SelectYear
    Inherits Edit_PageBase

    ''' <summary>
    ''' モード
    ''' </summary>
    Private paramEditMode As String = String.Empty

    '年度
    Private paramTargetYear As String = String.Empty


    ''' <summary>
    ''' 画面処理メイン
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        clsLog.Debug("mainProc start")

        '本番側URLかのチェック
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)

        'HTMLテンプレート読込
        HTMLFileName = "Holiday_SelectYear.html"

        '入力値取得
        GetInputValues()

        'HTML設定
        MakeHTML()

        clsLog.Debug("mainProc end")
    End Sub

    ''' <summary>
    ''' 入力値取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetInputValues()
        clsLog.Debug("GetInputValues start")
        paramEditMode = Me("Edit_Mode")
        paramTargetYear = Me("targetYear")
        clsLog.Debug("Edit_Mode" & " = " & paramEditMode)
        clsLog.Debug("targetYear" & " = " & paramTargetYear)
        clsLog.Debug("GetInputValues end")
    End Sub

    ''' <summary>
    ''' HTML設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeHTML()
        Dim sHtml As String = String.Empty

        clsLog.Debug("MakeHTML start")

        '次年
        sHtml &= "<OPTION value=""" & DateAndTime.Year(Now) + 1 & """ selected>" &
                 StrConv(CStr(DateAndTime.Year(Now) + 1), VbStrConv.Wide, 0) & "</OPTION>" & vbCrLf

        '今年
        sHtml &= "<OPTION value=""" & DateAndTime.Year(Now) & """ >" &
                 StrConv(CStr(DateAndTime.Year(Now)), VbStrConv.Wide, 0) & "</OPTION>" & vbCrLf

        ' The list holds exactly two options: next year, listed first and preselected, then the
        ' current year. Each value attribute holds half-width digits, and StrConv with
        ' VbStrConv.Wide turns the visible text into full-width digits. For current year N, the
        ' value is "N+1" but the displayed text is the same number in full-width form.
        setReplace_Value("%YEAR_OPTIONS%", sHtml)
        clsLog.Debug("MakeHTML end")
    End Sub

End Class
