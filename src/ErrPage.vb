Option Strict Off
Option Explicit On
Imports System
Imports System.Web.HttpUtility
Imports System.Diagnostics
Imports System.Math

''' <summary>
''' Error display page that re-posts the remaining request data back to a filtered return URL.
''' </summary>
Public Class ErrPage
    Inherits PageBase
    ''' <summary>
    ''' These fields collect the hidden-input markup, the form method and the back URL, which are
    ''' substituted together at the end of mainProc.
    ''' </summary>
    Protected SINPUT As String = String.Empty
    Protected SMETHOD As String = String.Empty
    Protected BACKURL As String = String.Empty

    Protected Overrides Sub startProc()
        HTMLFileName = "ErrPage.html"
    End Sub

    Public Overrides Sub mainProc()


        'XSS対応　％ msg でXSSをされた場合、POSTでscript読み込みができてしまう可能性があるので、削除する 2015/10/15 Start
        Dim HtmlList As New List(Of String)
        ' These substrings are matched against the lowercased back URL; any hit replaces the whole
        ' URL with login.aspx.
        HtmlList.Add("script")
        HtmlList.Add("onmouseover")
        HtmlList.Add("alert")

        ' The message is read from _browserData2 and HTML-encoded before display.
        setMSG(HtmlEncode(_browserData2("msg")))
        'XSS対応 2015/10/15 End

        '***************************************************************
        'XSS対応　％ backURL でXSSをされた場合、POSTでscript読み込みができてしまう可能性があるので、削除する 2015/10/15 Start
        If Me("backURL").Equals("") Then
            ' With no backURL the page falls back to the login page.
            BACKURL = "login.aspx"
        Else
            BACKURL = Me("backURL")
            ' Trim affects only the checked copy; BACKURL keeps its original spacing when it
            ' passes.
            Dim CheckPoint As String = BACKURL.Trim
            For i As Integer = 0 To HtmlList.Count - 1
                If (CheckPoint.ToLower.Contains(HtmlList(i))) Then
                    clsLog.Debug("XSSの可能性のある文字列の削除 [" & BACKURL & "]")
                    BACKURL = "login.aspx"
                    Exit For
                End If
            Next
        End If
        'XSS対応 2015/10/15 End

        If (Me("m").Equals("1")) Then
            ' m=1 replaces the template chosen in startProc with one that has no back button.
            HTMLFileName = "ErrPageNoBack.html"
        End If


        'リンク元が別ウィンドウか否かのフラグがセットされている場合（0:同一ウィンドウ、1:別ウィンドウ）
        '同ウィンド・別ウィンドウで、表示を変える必要がある。2008/08/04 START
        If Me("windowStatus").Equals("1") Then
            setReplace_Value("%NORMAL_WINDOW_S%", "<!--")
            setReplace_Value("%NORMAL_WINDOW_E%", "-->")
            setReplace_Value("%POPUP_WINDOW_S%", "")
            setReplace_Value("%POPUP_WINDOW_E%", "")
        Else
            setReplace_Value("%NORMAL_WINDOW_S%", "")
            setReplace_Value("%NORMAL_WINDOW_E%", "")
            setReplace_Value("%POPUP_WINDOW_S%", "<!--")
            setReplace_Value("%POPUP_WINDOW_E%", "-->")
        End If
        '同ウィンド・別ウィンドウで、表示を変える必要がある。2008/08/04 END

        'ここで消さないと、XSSチェックにかかって this(input) がstring.emptyに書き換えられてしまうため、「都道府県もURL補完」の無限復活できているかたちとなる^^
        browserData.Remove("msg")
        ' Removing these keys before the loop keeps them out of the hidden fields that are posted
        ' back.
        browserData.Remove("backURL")
        browserData.Remove("windowStatus")

        SMETHOD = "POST"

        SINPUT = ""
        '2014/04/03 Get to Post Render Start
        For Each strKey As String In browserData.Keys
            ' Every remaining request key becomes a hidden input, so the back form can POST the
            ' original data; each value goes through createHiddenValue's filter.
            SINPUT &= createHiddenValue(strKey, Me(strKey)) & vbNewLine

        Next
        '2014/04/03 Get to Post Render End

        setReplace_Value("%SINPUT%", SINPUT)
        setReplace_Value("%SMETHOD%", SMETHOD)
        ' The back URL is encoded because it is written into the page markup.
        setReplace_Value("%BACKURL%", HtmlEncode(BACKURL))


    End Sub

    ''' <summary>
    ''' HiddenValueを設定
    ''' </summary>
    ''' <param name="Name">フィールド名</param>
    ''' <param name="Value">表示する値</param>
    ''' <returns>hidden文字列</returns>
    ''' <remarks></remarks>
    Private Function createHiddenValue(Name As String, Value As String)

        'XSS対応　ブラウザデータをHiddenに置いてる先でXSSをされた場合、POSTでscript読み込みができてしまう可能性があるので、削除する 2015/10/15 Start
        Dim HtmlList As New List(Of String)
        HtmlList.Add("script")
        HtmlList.Add("onmouseover")
        HtmlList.Add("alert")

        ' This is the same case-insensitive substring check as for backURL. A matching value is
        ' blanked but its field is still emitted, e.g. "Alert" is lowercased to "alert", matches,
        ' and becomes "".
        For i As Integer = 0 To HtmlList.Count - 1
            If (Value.ToLower.Contains(HtmlList(i))) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & Value & "]")
                Value = ""
                Exit For
            End If
        Next
        'XSS対応 2015/10/15 End

        Return "<INPUT TYPE=""" & "hidden" & """ NAME=""" & HtmlEncode(Name) & """ VALUE=""" & HtmlEncode(Value) & """>"
    End Function

    ''' <summary>
    ''' 戻るボタンのAction
    ''' </summary>
    ''' <returns>戻るための処理</returns>
    ''' <remarks></remarks>
    Protected Overrides Function setBackFunction() As String
        ' A popup closes itself; a same-window error submits the form named Back to return.
        If Me("windowStatus").Equals("1") Then
            Return "window.close()"
        Else
            Return "document.Back.submit()"
        End If

    End Function
End Class
