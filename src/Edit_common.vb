' Fills template placeholders of the Edit page through setReplace_Value and appends script
' variable text to builders supplied by the caller. It builds the preview HTML and zoom script, an
' image map from a preview map file (sizes converted with mm2dot), gaiji images with default and
' check variables per slot, name-reading variables, a flag for whether back-side patterns exist,
' and the edit token. set_EditToken stores a random token for the session and renders it as a
' hidden field. check_EditToken must later find the posted field equal to that stored value;
' otherwise Edit_SendErrPage redirects to the error page.
Imports System.Text
Imports System.IO
Imports System.Web
Partial Public Class Edit
    Inherits Master_PageBase

#Region "プレビューに関する処理"

    ''' <summary>
    ''' プレビュー画像パス・HTML出力　(主に＠＼処理)
    ''' </summary>
    ''' <param name="dbMSD"></param>
    Protected Sub setPreview_HTML(ByVal dbMSD As clsMSDTable)

        ' Any failure is logged, and only %PREVIEWPATH% receives the failure message; the other
        ' preview placeholders are then not set by this method.
        Try

            Dim c_Prev As New clsPreview

            Dim dcMSDValue As Dictionary(Of String, String) = dbMSD.getRow2dc(Nothing)

            clsLog.Debug("プレビューPathの置換", Nothing)
            Dim sImagePath As String = ""
            Dim sHtml As String = ""
            Dim bForceOmozaFlg As Boolean = False
            '変更前がTemp画像(白紙)の場合omozaプレビュー
            Dim sEditMode = Me("Edit_Mode")
            ' Edit_Mode "0" or "14" passes True for the force-omoza argument; every other mode
            ' passes False.
            Select Case sEditMode
                Case "0",
                        "14"

                    bForceOmozaFlg = True
            End Select

            ' sImagePath and sHtml are both read after this call, and either may contain the
            ' %baseURL% tag that is replaced next.
            sHtml = c_Prev.setPreviewHtml(dcMSDValue, Nothing, Me.dc_loginADM, dc_loginOGM, bForceOmozaFlg, _
                                          sImagePath, _
                                          Me.DBConnection _
                                          , Session.SessionID.ToString(), -1)

            '古いTAG置換処理 ※項目追加時には修正
            sImagePath = sImagePath.Replace("%baseURL%", baseURL)
            sHtml = sHtml.Replace("%baseURL%", baseURL)
            If clsSettingXML._dcXMLValue(ConfigKeys.Mode_PDF).Equals("ON") Then
                '＜プレビュー確認の表示を変更＞ ※イメージの縮尺率で拡大率を指定する
                Dim imagescale As Double
                ' An ImageScale setting that cannot be parsed falls back to 1.
                Try
                    imagescale = Double.Parse(clsSettingXML._dcXMLValue(ConfigKeys.ImageScale))
                Catch ex As Exception
                    imagescale = 1
                End Try
                ' The zoom fragment is rebuilt from the scale: ImageScale 1.5 gives "#zoom=150"
                ' and 1 gives "#zoom=100". That exact text in the path is replaced by "#zoom=175"
                ' before the path opens in a new window. A path without it opens unchanged.
                Dim zoom As String = "#zoom=" & (imagescale * 100.0).ToString
                setReplace_Value("%ZOOM_JS%", "window.open('" & sImagePath.Replace(zoom, "#zoom=175") & "','_target');")
            Else
                ' Without PDF mode, zooming is done by triggering a click on the #PrvImage
                ' element.
                setReplace_Value("%ZOOM_JS%", "$('#PrvImage').trigger('click');")
            End If

            setReplace_Value("%PREVIEWIMAGE%", sHtml)

            ' Only the last "/" segment is written, so "img/work/abc.png" gives "abc.png"; a path
            ' with no "/" is written whole.
            Dim sImageFileName As String = sImagePath.Split("/")(sImagePath.Split("/").Length - 1)
            setReplace_Value("%PREVIEWPATH%", sImageFileName)
            setReplace_Value("%previewpagepath%", "PreviewPage.aspx")

        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
            setReplace_Value("%PREVIEWPATH%", "プレビュー画像の生成に失敗しました。")
        End Try

    End Sub

    ''' <summary>
    ''' プレビューマップ挿入
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub setPrevewMap(ByVal previewMapName As String, ByVal dScale As Double)

        ' Reads the named preview map file from the work folder under the base directory and turns
        ' its item rectangles into an HTML image map whose areas focus matching form fields. Every
        ' size read is multiplied by dScale.
        Dim sbPMap As New StringBuilder
        Dim sFilePath As String = clsCommon.getBaseDirectory & "work\"
        Dim sFile As String = sFilePath & previewMapName
        'ファイルをロックしない
        Dim FileShareValue As Integer = CInt(FileShare.ReadWrite)
        ' ReadWrite sharing lets the file be read while another process has it open for writing.
        Dim sr As String = clsCommon.OpenFile_getString(sFile, FileShareValue, Nothing, True)

        sr = sr.Replace(">", "")

        Dim preMapWidth As Double = 0
        Dim preMapHeight As Double = 0

        Dim dcItemInfo As New Dictionary(Of String, List(Of Double))
        Try

            ' Lines are split on carriage return only, so any line feed stays at the start of the
            ' next piece. The Contains checks below still match.
            For Each s As String In sr.Split(Chr(13))
                '値取得
                Dim val As String = s.Remove(0, s.IndexOf("=") + 1)
                Dim vals = val.Split(",")
                If s.Contains("PSIZE=") Then
                    preMapWidth = Double.Parse(vals(0)) * dScale
                    preMapHeight = Double.Parse(vals(1)) * dScale
                ElseIf s.Contains("ITEMINF") Then
                    ' The first ITEMINF value names a column, and columns with no MSD mapping are
                    ' skipped. A column seen twice makes Add throw; the error is logged and
                    ' rethrown below.
                    Dim msdColumn As String = clsLofCommon.lofColumn2MSDColumn(vals(0))
                    If msdColumn.Equals("") Then
                        Continue For
                    End If

                    dcItemInfo.Add(msdColumn, New List(Of Double))

                    ' The map below reads indices 0, 1, 3 and 4, so each item needs at least five
                    ' numbers after its name.
                    For i As Integer = 1 To vals.Length - 1
                        dcItemInfo(msdColumn).Add(Double.Parse(vals(i)) * dScale)
                    Next
                End If
            Next

            sbPMap.AppendLine("<MAP NAME=""map"">")

            For Each itemName As String In dcItemInfo.Keys
                ' Y values are subtracted from the page height to give top-based pixels. Example:
                ' with height 55 and values 10, 5, 0, 40, 20, the results are x1 = mm2dot(10) =
                ' 38, y1 = mm2dot(35) = 132, x2 = mm2dot(40) = 151 and y2 = mm2dot(50) = 189.
                Dim px1 As String = mm2dot(dcItemInfo(itemName)(0)).ToString
                Dim py1 As String = mm2dot(preMapHeight - dcItemInfo(itemName)(4)).ToString
                Dim px2 As String = mm2dot(dcItemInfo(itemName)(3)).ToString
                Dim py2 As String = mm2dot(preMapHeight - dcItemInfo(itemName)(1)).ToString
                Dim coords As String = px1 & "," & py1 & "," & px2 & "," & py2 & ""
                ' Clicking an area selects and focuses the form field named after the MSD column,
                ' then jumps to the anchor with the same name.
                sbPMap.AppendLine("<AREA SHAPE=RECT COORDS=""" & coords & """ HREF=""JavaScript:document.frm." & itemName & ".select();document.frm." & itemName & ".focus()""  OnClick=""location.href='#" & itemName & "';"">")
            Next

            sbPMap.AppendLine("</MAP>")

        Catch ex As Exception
            ' Because the error is rethrown, %PREVIEWMAP_LINK% stays unset and the caller sees the
            ' failure.
            clsLog.Debug(ex.Message, ex)
            Throw ex
        End Try

        setReplace_Value("%PREVIEWMAP_LINK%", sbPMap.ToString)

    End Sub

#End Region

#Region "外字に関する処理"

    ''' <summary>
    ''' For each slot from 1 to GaijiMax, writes default_gaijiN from the saved row and check_gaijiN
    ''' from checkMSD, empty when the slot has no code. It also sets %IMAGE_GAIJIN% to that code's
    ''' image, or to the blank image.
    ''' </summary>
    Protected Sub setGaijiImage(ByVal dbMSD As clsMSDTable, ByVal rowMSD As DataRow, ByVal checkMSD As Dictionary(Of String, String), ByRef sbDefaultValue As System.Text.StringBuilder, ByRef sbDBCheckValue As System.Text.StringBuilder)

        Dim dcDefaultGaiji As New Dictionary(Of Integer, String)
        ' The row's codes are used only when both sGaiji and sNameSei are non-null; otherwise
        ' every default slot is empty.
        If rowMSD.Item(MSD.sGaiji) IsNot DBNull.Value And rowMSD.Item(MSD.sNameSei) IsNot DBNull.Value Then
            dcDefaultGaiji = nameGaijiSet(rowMSD.Item(MSD.sGaiji).ToString, rowMSD.Item(MSD.sNameSei).length)
        End If
        ' checkMSD must hold both sGaiji and sNameSei keys, or the Item lookups throw.
        Dim dcDBCheckGaiji As Dictionary(Of Integer, String) = nameGaijiSet(checkMSD.Item(MSD.sGaiji), checkMSD.Item(MSD.sNameSei).Length)

        Dim GaijiMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.GaijiMax))
        For i As Integer = 1 To GaijiMax
            sbDefaultValue.Append("var default_gaiji" & i.ToString & " = """)
            If dcDefaultGaiji.Keys.Contains(i) Then
                sbDefaultValue.Append(dcDefaultGaiji.Item(i))
            End If
            sbDefaultValue.AppendLine("""" & ";")
            sbDBCheckValue.Append("var check_gaiji" & i.ToString & " = """)
            If dcDBCheckGaiji.Keys.Contains(i) Then
                sbDBCheckValue.Append(dcDBCheckGaiji.Item(i))
            End If
            sbDBCheckValue.AppendLine("""" & ";")

            Dim imgPath As String = "../images/GaijiBlank.gif"
            If dcDefaultGaiji.Keys.Contains(i) Then

                Dim gaiji1 As String = dcDefaultGaiji.Item(i)
                Dim dir = clsWebCommon.getGaijiImagePath(_dc_loginOGM(OGM.iGaijiFontType), gaiji1)
                ' The image sits under the font type folder and a subfolder named after the code's
                ' first two characters, so code "ABCD" with font type 1 gives
                ' "../GaijiImg/1/AB/ABCD.jpg". A code shorter than two characters throws here.
                imgPath = "../GaijiImg/" & _dc_loginOGM(OGM.iGaijiFontType) & "/" & gaiji1.Substring(0, 2) & "/" & gaiji1 & ".jpg"

            End If

            setReplace_Value("%IMAGE_GAIJI" & i.ToString & "%", imgPath)
        Next

    End Sub

    ''' <summary>
    ''' Merges surname and given-name gaiji entries into one position numbering over the full name,
    ''' and ignores other columns. With surname length 2, a given-name entry at position 1 becomes
    ''' key 3.
    ''' </summary>
    Protected Function nameGaijiSet(ByVal sGaiji As String, ByVal nameSeiLength As Integer) As Dictionary(Of Integer, String)

        Dim dcGaiji As New Dictionary(Of Integer, String)

        Dim gaijiList As Dictionary(Of String, Dictionary(Of Integer, String)) = clsCommon.splitGaiji(sGaiji)


        For Each name As String In gaijiList.Keys
            Select Case name
                Case MSD.sNameSei
                    For Each key As Integer In gaijiList(name).Keys
                        ' Surname positions beyond its length are dropped. Given-name keys of 1 or
                        ' more therefore start at nameSeiLength + 1 and cannot collide with kept
                        ' surname keys.
                        If key <= nameSeiLength Then
                            Dim value As String = gaijiList(name).Item(key)
                            dcGaiji.Add(key, value)
                        End If
                    Next
                Case MSD.sNameMei
                    For Each key As Integer In gaijiList(name).Keys
                        Dim value As String = gaijiList(name).Item(key)
                        dcGaiji.Add(key + nameSeiLength, value)
                    Next
                Case Else

            End Select
        Next

        Return dcGaiji
    End Function

#End Region

#Region "ルビに関する関数"
    ''' <summary>
    ''' Modes other than 1 write separate sei and mei readings. Mode 1 joins sei and mei with a comma,
    ''' strips "@\" and writes one value per comma-separated part into Rubi1 to RubiMax.
    ''' </summary>
    Protected Sub setRubiValue(ByVal dbMSD As clsMSDTable, ByVal rowMSD As DataRow, ByVal checkMSD As Dictionary(Of String, String), ByRef sbDefaultValue As System.Text.StringBuilder, ByRef sbDBCheckValue As System.Text.StringBuilder)


        ' iModeOfRubi from the login organization data must parse as an integer, or this throws.
        Dim ModeOfRubi As Integer = Integer.Parse(_dc_loginOGM(OGM.iModeOfRubi))
        If ModeOfRubi <> 1 Then
            Dim setRubiSei As String = rowMSD.Item(MSD.sRubiSei).ToString
            Dim setRubiMei As String = rowMSD.Item(MSD.sRubiMei).ToString
            ' HtmlEncode turns any double quote into &quot;, so the value does not end the script
            ' string literal it is written into.
            clsCommon.unFormatRubi(False, setRubiSei, setRubiMei, dbMSD.getRow2dc(rowMSD))
            sbDefaultValue.AppendLine("var default_sRubiSei = """ & HttpUtility.HtmlEncode(setRubiSei) & """;")
            sbDefaultValue.AppendLine("var default_sRubiMei = """ & HttpUtility.HtmlEncode(setRubiMei) & """;")

            setRubiSei = checkMSD.Item(MSD.sRubiSei)
            setRubiMei = checkMSD.Item(MSD.sRubiMei)
            clsCommon.unFormatRubi(False, setRubiSei, setRubiMei, checkMSD)
            sbDBCheckValue.AppendLine("var check_sRubiSei = """ & HttpUtility.HtmlEncode(setRubiSei) & """;")
            sbDBCheckValue.AppendLine("var check_sRubiMei = """ & HttpUtility.HtmlEncode(setRubiMei) & """;")
        ElseIf ModeOfRubi = 1 Then
            Dim sDefaultRubi As String = rowMSD(MSD.sRubiSei) & "," & rowMSD(MSD.sRubiMei)    '名前ルビ項目(守る読込)
            sDefaultRubi = sDefaultRubi.Replace("@\", "")

            Dim lsDefaultRubi As New List(Of String)
            lsDefaultRubi.AddRange(sDefaultRubi.Split(","))

            Dim sDBCheckRubi As String = checkMSD.Item(MSD.sRubiSei) & "," & checkMSD.Item(MSD.sRubiMei)    '名前ルビ項目(DBcheck読込)
            sDBCheckRubi = sDBCheckRubi.Replace("@\", "")

            Dim lsDBCheckRubi As New List(Of String)
            lsDBCheckRubi.AddRange(sDBCheckRubi.Split(","))

            Dim RubiMax As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RubiMax))
            ' Example: sei "A,B" and mei "C" give the parts A, B and C. With RubiMax 5, slots 4
            ' and 5 get empty strings, and parts beyond RubiMax are not written.
            For i As Integer = 1 To RubiMax
                Dim defaultRubi As String = ""
                If Not i > lsDefaultRubi.Count Then
                    defaultRubi = lsDefaultRubi(i - 1)
                Else
                    '指定より少ない場合ブランクをセット
                End If

                sbDefaultValue.AppendLine("var default_Rubi" & i.ToString & " = """ & HttpUtility.HtmlEncode(defaultRubi) & """;")

                Dim dBCheckRubi As String = ""
                If Not i > lsDBCheckRubi.Count Then
                    dBCheckRubi = lsDBCheckRubi(i - 1)
                Else
                    '指定より少ない場合ブランクをセット
                End If

                sbDBCheckValue.AppendLine("var check_Rubi" & i.ToString & " = """ & HttpUtility.HtmlEncode(dBCheckRubi) & """;")

            Next


        End If

    End Sub

#End Region

#Region "裏面が存在するか"

    ''' <summary>
    ''' Writes "true" or "false" to %URAMENEXIST%. PTM is checked only when the side is "0", where
    ''' "false" means the organization has no pattern with iSide 1; any other side always gives
    ''' "true".
    ''' </summary>
    Protected Sub set_NoUramenExist(ByVal sOrgaID As String, ByVal sPrintSide As String)

        Dim sIsUramenExist As String = "true"
        If sPrintSide.Equals("0") Then

            Dim cPTM As New clsDataTable(PTM.tableName, DBConnection)
            Dim dcPTMWhere As New Dictionary(Of String, String)
            dcPTMWhere.Add(PTM.sOrgaID, sOrgaID)
            dcPTMWhere.Add(PTM.iSide, "1")
            Dim iCount As Integer = cPTM.DBSelectCount( _
                                    cPTM.createWhere(dcPTMWhere, False _
                                                     , True, True, False), True)
            If iCount = 0 Then
                sIsUramenExist = "false"
            End If
        End If

        setReplace_Value("%URAMENEXIST%", sIsUramenExist)

    End Sub

#End Region

#Region "編集トークン取得処理"
    ''' <summary>
    ''' 編集用トークンをHTMLに出力
    ''' </summary>
    Protected Sub set_EditToken()
        '========
        'キー取得
        '========
        Dim dbSession As New clsDataTable(tableNameList.tblSession, DBConnection)
        Dim dtSession As DataTable = dbSession.TableValue
        Dim drSession As DataRow = dtSession.NewRow
        ' Each call makes a new 12-character random token and stores it as the "Token" value of a
        ' session row for this session ID. check_EditToken later compares the posted hidden field
        ' with it.
        Dim sSessionToken As String = clsCommon.createRandomStr(12)
        Dim sToken As String
        '===============
        '新しい行欄に代入
        '===============
        drSession = dtSession.NewRow
        drSession.Item(tblSession.sSessionID) = Session.SessionID.ToString
        drSession.Item(tblSession.sKey) = "Token"
        drSession.Item(tblSession.sValue) = sSessionToken
        drSession.Item(tblSession.LastDate) = DateTime.Now
        dtSession.Rows.Add(drSession)
        dbSession.TableValue = dtSession
        '============
        'DBにセッション格納
        '============
        dbSession.DBBeginTransaction()

        ' The hidden field is written only when the save is committed.
        If dbSession.DBUpsert(False, False, Nothing) Then
            dbSession.DBCommit()
        Else
            dbSession.DBRollBack()
            Throw New ApplicationException("Session token could not be saved.")
        End If

        sToken = "<INPUT TYPE=""hidden"" name=""Token"" value=""" & sSessionToken & """>"
        setReplace_Value("%TOKEN%", sToken)
    End Sub

    ''' <summary>
    ''' トークンの検証
    ''' </summary>
    Protected Overridable Sub check_EditToken()


        ' If the tokens differ, or any exception occurs (such as a missing stored token making
        ' Equals fail on Nothing), the user is sent to the error page with back mode 1.
        Try
            ' Only whether a token is stored is logged, never its value.
            clsLog.Debug("sessionToken : " & If(Me.DBsessionData("Token") Is Nothing, "(none)", "(set)"), Nothing)

            Dim isToken As Boolean = Me.DBsessionData("Token").Equals(Me("Token"))

            clsLog.Debug("isToken : " & isToken, Nothing)

            If isToken Then
                'OK
            Else
                Edit_SendErrPage("%Register_PageBase_Msg_Error003%", 1)
            End If
        Catch ex As Exception
            Edit_SendErrPage("%Register_PageBase_Msg_Error003%", 1)
        End Try

    End Sub

    ''' <summary>
    ''' エラーページへ遷移
    ''' </summary>
    Protected Sub Edit_SendErrPage(ByVal msg As String, ByVal backMode As Integer)

        Dim sBackURL As String = ""
        ' The order search page is chosen when clsCommon.CheckStringInUrl reports "/Order_" in
        ' searchListURL; otherwise the edit search page is used.
        Dim searchPage As Object = IIf(clsCommon.CheckStringInUrl(searchListURL, "/Order_"), "Order_SearchMSD.aspx", "Edit_SearchMSD.aspx")

        Select Case backMode
            Case 0
                sBackURL = searchPage
            Case 1
                ' Mode 1 returns to the escaped search list URL, or to MenuOrderSystem.aspx when
                ' that URL is empty. Modes 0 and 2 use the search page, and any other mode leaves
                ' the back URL empty.
                sBackURL = IIf(searchListURL = "", "MenuOrderSystem.aspx", Uri.EscapeDataString(searchListURL))
            Case 2
                sBackURL = searchPage
        End Select

        Response.Redirect(clsWebCommon.SendErrPage(msg, sBackURL, Nothing, Nothing, "", ""))

    End Sub

#End Region

End Class
