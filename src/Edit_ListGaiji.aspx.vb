Option Strict On
Option Explicit On
Option Infer Off

Imports System.Text
Imports System.Globalization

''' <summary>
''' Lists gaiji records that match the search mode in "way" ("yomi", "kaku" or "oyamoji"). Each
''' match is laid out as a clickable image cell, with at most four cells per table row. The search
''' inputs are then written back into the template.
''' </summary>
Public Class Edit_ListGaiji
    Inherits Master_PageBase

#Region " protected Override "

    Protected Overrides Sub startProc()
        MyBase.startProc()

        ' sessionにキーがない場合は遷移画面以外から来たと判定
        If (Not SessionKeys_Contains(appName)) Then
            If (Not browserData.Keys.Contains("Search")) Then
            End If
        End If

        ' Copies session values into browserData and then browserData back into the session. Both
        ' calls run whether or not the appName session key exists.
        setSession2BrowserData(False, "")
        setBrowserData2Session("")
    End Sub

    Public Overrides Sub mainProc()
        ' An empty windowmode selects the full-page template. Any other value, even "0", selects
        ' the window template.
        If Me("windowmode").Equals("") Then
            HTMLFileName = "Edit_ListGaiji.html"
        Else
            HTMLFileName = "Edit_ListGaiji_window.html"
        End If

        ' makeHtml fills %GAIJINOSTR%, %WAYSTR%, %KEY% and %LIST_ROWS%, and setBackValue fills the
        ' echoed input placeholders, so the two never overwrite each other. If makeHtml redirects,
        ' setBackValue is not reached, because Response.Redirect ends the request.
        makeHtml()
        setBackValue()
    End Sub

#End Region

#Region " private "

    ''' <summary>
    ''' Checks GaijiNo, and in "kaku" mode both stroke bounds, as numeric, and redirects to the
    ''' error page otherwise. It then builds the WHERE clause, counts matches, and fills %LIST_ROWS%
    ''' with either a zero-results message or the grid of cells.
    ''' </summary>
    Public Sub makeHtml()
        Dim sGaijiNoStr As String = ""
        ' The info message appears only for a GaijiNo other than "" or "0". For example, "3"
        ' formats Edit_ListGaiji_Msg_Info001 with 3.
        If Me("GaijiNo").Equals("") = False And Me("GaijiNo").Equals("0") = False Then
            sGaijiNoStr = getMessage("Edit_ListGaiji_Msg_Info001", {Me("GaijiNo")})
        End If

        ' IsNumeric("") is False, so an empty GaijiNo also redirects here. Only numeric values
        ' reach the search.
        If Not IsNumeric(Me("GaijiNo")) Then
            clsLog.Debug("外字Noが数値でない [" & sGaijiNoStr & "]", Nothing)
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "", Nothing, Nothing, "", ""))
        Else
            ' The kakufrom and kakuto checks apply only in "kaku" mode, because makeWhereGaiji
            ' converts both with CDbl only in that mode.
            If Me("way") = "kaku" And Not IsNumeric(Me("kakufrom")) Then
                clsLog.Debug("画数（from）が数値でない [" & Me("kakufrom") & "]", Nothing)
                Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "", Nothing, Nothing, "", ""))
            Else
                If Me("way") = "kaku" And Not IsNumeric(Me("kakuto")) Then
                    clsLog.Debug("画数（to）が数値でない [" & Me("kakuto") & "]", Nothing)
                    Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err008%", "", Nothing, Nothing, "", ""))
                Else


                    setReplace_Value("%GAIJINOSTR%", sGaijiNoStr)

                    Dim sMode As String
                    sMode = Me("way")
                    clsLog.Debug("mode : " & sMode, Nothing)
                    ' Besides returning the WHERE text, makeWhereGaiji fills %WAYSTR% and %KEY%.
                    Dim tmpWhere As String = makeWhereGaiji(sMode)

                    '---------------------------
                    '結果一覧作成
                    '---------------------------
                    Dim tblGaijiList As New clsDataTable(tableNameList.tblGaiji, Nothing)
                    ' The count runs first, so an empty result shows a message instead of an empty
                    ' table. DBSelect loads rows only when at least one matches.
                    If 0 = tblGaijiList.DBSelectCount(tmpWhere, True) Then
                        clsLog.Debug("検索結果0件", Nothing)
                        setReplace_Value("%LIST_ROWS%", "<font color=""#a20000"">%List_PageBase_ResultZeroCount%</font>")
                    Else
                        tblGaijiList.DBSelect(tmpWhere, "", "", Nothing, 0, True)

                        Dim tmpString As New StringBuilder
                        tmpString.AppendLine("")

                        Dim iCount As Integer = 0       'カウンタ
                        ' A row holds at most INTmax cells. With 4, the fifth match closes the row
                        ' and opens a new one.
                        Dim INTmax As Integer = 4       '1行の最大表示数

                        '詳細ラインの作成
                        '検索条件：押し間違い
                        If sMode.Equals("oyamoji") Then

                            '表のタイトル作成
                            tmpString.AppendLine(clsCommon.gTab(5) & "<tr>")
                            tmpString.AppendLine(clsCommon.gTab(6) & "<th class=""title"">%Edit_ListGaiji_str_Oyamoji%</th>") '押し間違い
                            tmpString.AppendLine(clsCommon.gTab(6) & "<th class=""title"" colspan=""8"">%Edit_ListGaiji_str_KohoList%</th>") ' 候補一覧
                            tmpString.AppendLine(clsCommon.gTab(5) & "</tr>")

                            '外字Noの初期値はデフォルト値(1)か入力された値で始める
                            Dim iGaijiNoInNum As Integer = 1
                            ' In oyamoji mode each input character gets its own gaiji number,
                            ' counting up from GaijiNo, or from 1 when GaijiNo is "0". For
                            ' example, GaijiNo "3" with two input characters gives 3 and 4.
                            If Me("GaijiNo").Equals("0") = False And Me("GaijiNo").Equals("") = False Then
                                iGaijiNoInNum = CInt(Me("GaijiNo"))
                            End If

                            '押し間違いの文字数と同じ数だけループ
                            Dim oyamoji As New StringInfo(Me("oyamoji"))
                            ' StringInfo counts text elements, so a surrogate pair or a combining
                            ' sequence is treated as one keyword character rather than split into
                            ' separate chars.
                            For loopCnt As Integer = 0 To oyamoji.LengthInTextElements - 1
                                'キーワードを１文字づつ切り出し、該当検索レコードの抽出
                                Dim sOneOyamoji As String = oyamoji.SubstringByTextElements(loopCnt, 1)
                                ' Single quotes are doubled so the character can sit inside a
                                ' DataTable.Select string literal. The filter runs on rows already
                                ' loaded, not on the database.
                                Dim filters As String = "sOyamoji = '" & sOneOyamoji.Replace("'", "''") & "'"
                                Dim targetRows As DataRow() = tblGaijiList.TableValue.Select(filters)

                                '該当ヒットレコードのレイアウト作成
                                tmpString.AppendLine(clsCommon.gTab(5) & "<tr>")
                                tmpString.AppendLine(clsCommon.gTab(6) & "<th class=""oyamoji"">" & System.Web.HttpUtility.HtmlEncode(sOneOyamoji) & "</th>")
                                ' The counter resets for each character, so each character's
                                ' matches start on a fresh row.
                                iCount = 0
                                For Each foundItem As DataRow In targetRows
                                    If iCount >= INTmax Then
                                        tmpString.AppendLine(clsCommon.gTab(5) & "</tr>")
                                        tmpString.AppendLine(clsCommon.gTab(5) & "<tr>")
                                        ' Continuation rows get an empty header cell so their
                                        ' cells stay under the candidate columns rather than under
                                        ' the character column.
                                        tmpString.AppendLine(clsCommon.gTab(6) & "<th class=""oyamoji""></th>")
                                        iCount = 0
                                    End If
                                    tmpString.Append(makeLINEHtml(foundItem, iGaijiNoInNum.ToString))
                                    iCount += 1
                                Next
                                tmpString.AppendLine(clsCommon.gTab(5) & "</tr>")
                                ' The number advances for every input character, even one with no
                                ' matches. That character's row then holds only its header cell.
                                iGaijiNoInNum += 1
                            Next
                        Else
                            tmpString.AppendLine(clsCommon.gTab(5) & "<tr>")
                            ' The other modes lay out all loaded rows in one continuous grid, and
                            ' every cell gets the same unchanged GaijiNo.
                            For Each row As DataRow In tblGaijiList.TableValue.Rows
                                If iCount >= INTmax Then
                                    tmpString.AppendLine(clsCommon.gTab(5) & "</tr>")
                                    tmpString.AppendLine(clsCommon.gTab(5) & "<tr>")
                                    iCount = 0
                                End If
                                tmpString.Append(makeLINEHtml(row, Me("GaijiNo")))
                                iCount += 1
                            Next
                            tmpString.AppendLine(clsCommon.gTab(5) & "</tr>")
                        End If

                        setReplace_Value("%LIST_ROWS%", tmpString.ToString)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds one table cell whose image links to the client function SetGaijiProc. The call passes
    ''' the given gaiji number, the row's sConvFontCode and the image path.
    ''' clsWebCommon.getGaijiImagePath derives that path from the row's lGaijiType and
    ''' sConvFontCode.
    ''' </summary>
    Public Function makeLINEHtml(ByVal row As DataRow, ByVal gaijiNo As String) As String
        ' 外字情報
        Dim sConvFontCode As String = CStr(row(tblGaiji.sConvFontCode))
        Dim lGaijiType As String = CStr(row(tblGaiji.lGaijiType))
        ' 外字パスをシステムから取得
        Dim gaijiImagePath As String = clsWebCommon.getGaijiImagePath(lGaijiType, sConvFontCode)

        Dim tmpSB As New StringBuilder
        tmpSB.AppendLine(clsCommon.gTab(6) & "<td>")
        tmpSB.AppendLine(clsCommon.gTab(7) & "<a href=""javascript:SetGaijiProc('" & gaijiNo & "','" & sConvFontCode & "','" & gaijiImagePath & "');""><img src=""" & gaijiImagePath & """ align=""left"" border=""0""></a>")
        tmpSB.AppendLine(clsCommon.gTab(6) & "</td>")

        Return tmpSB.ToString
    End Function

    ''' <summary>
    ''' HTML-encodes each search input, then blanks any encoded value that contains one of the
    ''' listed words, ignoring case, before writing it to its placeholder. For example, a yomi of
    ''' "Alert" becomes "", while any value without those words is kept.
    ''' </summary>
    Public Sub setBackValue()
        Dim sGaijiNo As String = System.Web.HttpUtility.HtmlEncode(Me("GaijiNo"))
        Dim sWay As String = System.Web.HttpUtility.HtmlEncode(Me("way"))
        Dim sYomi As String = System.Web.HttpUtility.HtmlEncode(Me("yomi"))
        Dim sKakufrom As String = System.Web.HttpUtility.HtmlEncode(Me("kakufrom"))
        Dim sKakuto As String = System.Web.HttpUtility.HtmlEncode(Me("kakuto"))
        Dim sOyamoji As String = System.Web.HttpUtility.HtmlEncode(Me("oyamoji"))

        'valueにscriptが含まれていたら、削除
        Dim tmpList As New List(Of String)
        tmpList.Add("script")
        tmpList.Add("onmouseover")
        tmpList.Add("alert")
        For i As Integer = 0 To tmpList.Count - 1
            If sGaijiNo.ToLower.Contains(tmpList(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sGaijiNo & "]", Nothing)
                sGaijiNo = ""
            End If
            If sWay.ToLower.Contains(tmpList(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sWay & "]", Nothing)
                sWay = ""
            End If
            If sYomi.ToLower.Contains(tmpList(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sYomi & "]", Nothing)
                sYomi = ""
            End If
            If sKakufrom.ToLower.Contains(tmpList(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sKakufrom & "]", Nothing)
                sKakufrom = ""
            End If
            If sKakuto.ToLower.Contains(tmpList(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sKakuto & "]", Nothing)
                sKakuto = ""
            End If
            If sOyamoji.ToLower.Contains(tmpList(i)) Then
                clsLog.Debug("XSSの可能性のある文字列の削除 [" & sOyamoji & "]", Nothing)
                sOyamoji = ""
            End If
        Next

        setReplace_Value("%GAIJINO%", sGaijiNo)
        setReplace_Value("%WAY%", sWay)
        setReplace_Value("%YOMI%", sYomi)
        setReplace_Value("%KAKUFROM%", sKakufrom)
        setReplace_Value("%KAKUTO%", sKakuto)
        setReplace_Value("%OYAMOJI%", sOyamoji)
    End Sub

    ''' <summary>
    ''' modeによるwhere文の作成
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function makeWhereGaiji(ByVal mode As String) As String
        Dim tmpWhere As String = ""
        Dim sKeyName As String = ""
        Dim sKeyValue As String = ""
        ' Every query is limited to the login user's gaiji font type. Integer.Parse throws if that
        ' stored value is not an integer.
        Dim gaijiType As Integer = Integer.Parse(_dc_loginOGM(OGM.iGaijiFontType))

        tmpWhere = "lGaijiType = '" & gaijiType & "'"

        ' An unrecognised mode adds no condition, so every gaiji of that type matches and the key
        ' name stays empty.
        Select Case mode
            Case "yomi"
                tmpWhere &= " AND sYomi LIKE '" & clsCommon.sqlStrFilter(Me("yomi"), False) & "'"
                sKeyName = "%Edit_ListGaiji_str_Yomi%"                 'その他読み
                sKeyValue = Me("yomi")

            Case "kaku"
                ' CDbl does not fail here because makeHtml has already redirected on non-numeric
                ' bounds. The invariant culture keeps the decimal point: 5 and 12 give "BETWEEN 5
                ' AND 12". A lower bound above the upper matches nothing.
                Dim kakuFrom As Double = CDbl(Me("kakufrom"))
                Dim kakuTo As Double = CDbl(Me("kakuto"))
                tmpWhere &= " AND lKakuNum BETWEEN " & kakuFrom.ToString(CultureInfo.InvariantCulture) & " AND " & kakuTo.ToString(CultureInfo.InvariantCulture)
                sKeyName = "%Edit_ListGaiji_str_KakuSu%"                '画数
                sKeyValue = Me("kakufrom") & " ～ " & Me("kakuto")

            Case "oyamoji"
                Dim oyamoji As String = clsWebCommon.makeOyamojiWhere(Me("oyamoji"))
                ' When makeOyamojiWhere returns "", only the font-type filter remains. The
                ' per-character filter in makeHtml still picks which rows are shown.
                If Not oyamoji.Equals("") Then
                    tmpWhere &= " AND (" & oyamoji & ")"
                End If
                sKeyName = "%Edit_ListGaiji_str_Oyamoji%"          '押し間違い
                sKeyValue = Me("oyamoji")

        End Select
        makeWhereGaiji = tmpWhere

        setReplace_Value("%WAYSTR%", getMessage("Edit_ListGaiji_Msg_Info002", {sKeyName}))
        ' %KEY% shows the raw search input, encoded. For a stroke range this is, for example, "5 ～
        ' 12".
        setReplace_Value("%KEY%", System.Web.HttpUtility.HtmlEncode(sKeyValue))
    End Function

#End Region

#Region " オーバーライドされた関数 "
    ''' <summary>
    ''' Returns the fixed script call ReSearchProc(); to the base class in place of its own value.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return "ReSearchProc();"
    End Function

#End Region

End Class
