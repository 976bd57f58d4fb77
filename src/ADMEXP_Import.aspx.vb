Imports System.Text.RegularExpressions

''' <summary>
''' Drives the EXP-format import into the ADM table. The first request saves and converts the
''' upload, then starts an external importer. Each later request with isSecond set to "true" only
''' checks for completion and refreshes the Import_Result.html placeholders.
''' </summary>
Public Class ADMExp_Import
    Inherits Import_PageBase

    Public Sub New()

    End Sub

    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()

        'Import_PageBase_Msg_Info001  取込ファイル名チェックOKの場合の帳票処理中メッセージ
        'Import_PageBase_Msg_Error001 取込ファイルがセットされていない場合のエラーメッセージ
        setMSG("%Import_PageBase_Msg_Info001%")

        ' Exceptions not handled further down land in the Catch below, which shows and logs the
        ' message and marks the run finished. The placeholder updates after the Try still run on
        ' both paths.
        Try

            '初期化処理---------------------------------------------------------------
            result_initProc()

            '初期処理（取込テーブル名・ログ書込間隔・取込ファイル名）
            setTableName()
            setRefreshTime()
            setImportFileName()

            '対象テンプレート
            Me.HTMLFileName = "Import_Result.html"

            'Dratatiaの場合の組織リビルド実行フラグ
            Dim bDratatiaAgencyRebild As Boolean = False

            'API取込用データ作成処理（定期処理）----------------------------------------------------
            If (Me("isSecond").Equals("true")) Then

                'Sessionにstart時に設定した値をセットする
                TIME = Me("StartTime")
                ' On polling requests the start time and file name come from the values sent back
                ' with the request, not recalculated, so the page keeps showing the original run.
                setReplace_Value("%TIME%", TIME)
                sFILENAME = Me("fileName")

                'データ取込終了チェック
                Select Case ImportEndCheck()
                    ' 0 keeps polling. 1 ends the run and calls completeProc. 2 ends it without
                    ' completeProc. 9 only clears the help text and leaves isEnd as it was. Any
                    ' other value changes nothing here.
                    Case 0
                        isEnd = "False"
                        setReplace_Value("%HelpMessage%", "")
                    Case 1
                        isEnd = "True"
                        completeProc()      '完了処理
                        setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
                        Dim dratatiaMode As String = clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd)
                        ' Only the exact setting "ON" enables the rebuild, and only on the
                        ' result-1 path. The rebuild runs after the Select but still inside the
                        ' Try.
                        If dratatiaMode.Equals("ON") Then
                            bDratatiaAgencyRebild = True
                        End If

                    Case 2
                        isEnd = "True"
                        setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")
                    Case 9
                        setReplace_Value("%HelpMessage%", "")
                End Select

            Else '初回のセットアップチェック処理-----------------------------------------------
                ' checkFile in this class returns True, so local_Start_Shell runs on every first
                ' request. That method sets isEnd to "True" itself if saving, converting or
                ' launching fails.
                If (checkFile) Then
                    'インポートチェックOK
                    isEnd = "False"
                    'インポート用インスタンス呼び出し（BASコード側）
                    local_Start_Shell("ADMEXP")
                Else
                    'インポートチェックNG
                    isEnd = "True"
                    Debug.Print(appName)
                    If appName = "Product_Import.aspx" Then
                        'ImportLog_msg_Error011	選択されたファイルは取り込み形式が異なる為、実行出来ません。
                        setMSG("%ImportLog_msg_Error011%")
                    End If
                End If
                setReplace_Value("%HelpMessage%", "")
            End If



            If bDratatiaAgencyRebild Then
                'Dratatia代理店拡張(ver2.6)
                makeDratatiaAgencyJS()
            End If


        Catch ex As Exception
            setMSG("%Import_PageBase_Msg_Error001%" + vbCrLf + "<pre>" + ex.Message + "</pre>")
            setReplace_Value("%HelpMessage%", "%Import_PageBase_Msg_Info004%")

            'エラーログ追加
            clsLog.Err(ex.Message, ex)
            isEnd = "True"
        End Try

        ' These are filled after the Try, so the template gets isEnd and the file name on success
        ' and error alike. The name is HTML-encoded because it is written into the page.
        setReplace_Value("%isEnd%", isEnd)
        setReplace_Value("%sFILENAME%", System.Web.HttpUtility.HtmlEncode(sFILENAME))

        'プログレスバー仮実装
        Dim progress As String = String.Empty
        ' Only the integer part of the progress value is shown, e.g. "37.5" becomes "37%" and "80"
        ' becomes "80%". An empty value or a finished run leaves the placeholder empty.
        If Not isEnd.Equals("True") Then
            Dim aryProgress As String() = Me.progress.Split("."c)
            If aryProgress.Length > 0 Then
                If Not aryProgress(0).Equals("") Then
                    progress = aryProgress(0) & "%"
                End If
            End If

        End If
        setReplace_Value("%progress%", progress)

    End Sub
    ''' <summary>
    ''' 追加チェック処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>追加チェック処理</remarks>
    Protected Overrides Function checkFile() As Boolean
        ' No extra validation is done for this format, so the check always passes.
        Dim checkflag = True
        Return checkflag
    End Function

    ''' <summary>サイド実行（アクセスチェック）</summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        ' Mobile access only gets mobileError and skips the title setup. Otherwise the login's
        ' competence decides whether notCompetenceError is shown, and the titles are set
        ' afterwards in both cases.
        If isMobile() = True Then
            'モバイルアクセスがされた場合
            Call mobileError()
        Else
            Dim bError = False
            '権限チェック
            Try
                ' 0 and 4 are refused. 1 needs ShoninCheck_ADM equal to "2". 2 and 5 need both
                ' iSyainFlg and iSyainImportFlg equal to "1". Any other number, such as 3, passes.
                ' A missing or non-numeric value is refused through the Catch.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0 '代理店
                        bError = True
                    Case 1 '所長
                        If Not _dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                            bError = True
                        End If
                    Case 2, 5 '一般
                        If Not _dc_loginOGM(OGM.iSyainFlg).Equals("1") Then
                            '_dc_loginOGM(OGM.iSyainFlg)=2は、退職者
                            bError = True
                        Else
                            If Not dc_loginOGM(OGM.iSyainImportFlg).Equals("1") Then
                                'iSyainImportFlg=0は、一括取込不可
                                bError = True
                            End If
                        End If
                    Case 4 '取込不可
                        bError = True
                End Select
            Catch ex As Exception
                bError = True
            End Try
            If (bError) Then
                '警告メッセージのみ
                Call notCompetenceError()
            End If
            ' フッターページタイトル設定
            set_PageDataProc("ADM_Search.aspx", "", "%ADM_Master_Title%", "")
            ' ヘッダータイトル設定
            setTitle("%ADM_Import_Title%")
        End If
    End Sub

    ''' <summary>
    ''' 取込テーブル名を設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        Me.tableName = ADM.tableName
    End Sub

    ''' <summary>
    ''' Saves the uploaded userfile in the Import folder under the base directory and converts it in
    ''' place with ADMEXPtoADM. Only then does it start importDos.exe from the site's parent folder,
    ''' with the bare file name as its only argument.
    ''' </summary>
    Protected Sub local_Start_Shell(ByVal importMaster As String)
        Dim batDir, filePath, baseDir As String


        baseDir = System.Web.HttpContext.Current.Server.MapPath("../")
        batDir = clsCommon.getBaseDirectory()

        filePath = baseDir & "importDos.exe"

        Try
            Using callexe As New System.Diagnostics.Process()
            callexe.StartInfo.ErrorDialog = True
            callexe.StartInfo.FileName = filePath
            callexe.StartInfo.CreateNoWindow = True
            callexe.StartInfo.UseShellExecute = False

            '設定ファイルをアップロードフォルダにコピー
            Dim userfile = Request.Files("userfile")

            'アップロードフォルダ
            Dim basePath = batDir & "Import\"

            Dim cmnfile = ""
            cmnfile += "ADM"

            'ファイル名
            cmnfile = cmnfile + "_" + Session.SessionID.ToString()
            ' The session ID plus a new GUID keep names apart between users and repeated uploads,
            ' e.g. ADM_<session>_<guid>_import.csv.
            Dim strImportFileName = cmnfile + "_" + System.Guid.NewGuid().ToString() + "_import.csv"
            userfile.SaveAs(basePath + strImportFileName)

            ' If conversion throws, for example on a row with too few fields, control jumps to the
            ' Catch before the importer starts, and the original file is not yet replaced.
            ADMEXPtoADM(basePath + strImportFileName)
            sFILENAME = strImportFileName

            'Dosのインポート起動引数の(ファイル名)をセット
            callexe.StartInfo.Arguments = strImportFileName

            '実行
            Dim flg As Boolean = callexe.Start()
            clsLog.Debug("startProcess:" + flg.ToString, Nothing)

            'TIMEセット
            Dim dtTime As System.DateTime
            dtTime = System.DateTime.Now
            ' The launch time is kept in TIME, and the %TIME% placeholder below is written on both
            ' the success and error paths.
            TIME = dtTime.ToString

            End Using
        Catch exp As Exception
            clsLog.Err(exp.Message, exp)
            setMSG(exp.Message)
            isEnd = "True"
        End Try
        setReplace_Value("%TIME%", TIME)


    End Sub
    ''' <summary>
    ''' EXPファイル形式を管理者マスタ取込ファイル形式に変換
    ''' </summary>
    ''' <param name="sADMEXPFile">EXPファイルフルパス</param>
    ''' <returns>True: OK, False: NG</returns>
    ''' <remarks> </remarks>
    Private Function ADMEXPtoADM(ByRef sADMEXPFile As String) As Boolean
        ' Reads the whole file and writes a 26-column header plus one 26-value row per input line
        ' into a tmp_ file beside it, then puts that file in place of the original. It returns
        ' False without writing anything when the file is empty.
        clsLog.Debug("sADMEXPFile=" & sADMEXPFile, Nothing)
        ' Splits on commas, trimming surrounding spaces, only where an even number of quotes
        ' follows. Commas inside quoted fields therefore survive and the quotes are kept, e.g.
        ' A001,"Ito, K",x gives A001 / "Ito, K" / x.
        Dim con_SepKey As String = "\s*,\s*(?=(?:[^""]*""[^""]*"")*[^""]*$)"
        ADMEXPtoADM = False
        Dim sOrgaID As String = "solnero"
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefOrgaID)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefOrgaID), Nothing)
        ' A non-empty Solnero_ImportDefOrgaID replaces the built-in organisation ID written as the
        ' first value of every row.
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefOrgaID).Length > 0 Then
            sOrgaID = clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefOrgaID)
        End If
        clsLog.Debug("sOrgaID=" & sOrgaID, Nothing)
        Dim sADMEXP As String
        sADMEXP = clsCommon.OpenFile_getString(sADMEXPFile, IO.FileShare.ReadWrite, Nothing, True)
        If sADMEXP.Length = 0 Then
            Exit Function
        End If
        Dim sDirectory As String = IO.Path.GetDirectoryName(sADMEXPFile)
        Dim sFileName As String = IO.Path.GetFileName(sADMEXPFile)
        Dim sWorkFileName As String
        sWorkFileName = sDirectory & "\tmp_" & sFileName
        clsLog.Debug("sWorkFileName=" & sWorkFileName, Nothing)
        Using sWork As System.IO.StreamWriter = New System.IO.StreamWriter(sWorkFileName, False)
        sWork.NewLine = vbCrLf
        Dim sWriteString As String
        sWriteString = "sOrgaID,sSyainNo,sPassword,iCompetence,sBusho,sNameSei,sNameMei,sEMail,sKanriID,iRecvAplyMail,lApproval,sFirstName,sLastName,sJigyosho,sBiko,sSoshiki2,sSoshiki4,sYakushoku,sKeitai,sTel,sFax,sDialIn,sYubin,sAddress1,sAddress2,sJyochoSyainNo"

        sWork.WriteLine(sWriteString)
        ' Records are separated by CR LF only, so a file with bare LF endings is read as a single
        ' record.
        Dim aADMEXP() As String = Split(sADMEXP, vbCrLf)
        Dim i As Long = 0
        Dim j As Long = 1
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportHeaderWith)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportHeaderWith), Nothing)
        ' The first line is skipped as a header only when Solnero_ImportHeaderWith is exactly "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportHeaderWith) <> "1" Then
            j = 0
        End If
        For i = j To aADMEXP.Count - 1
            ' The first empty line ends the conversion. A trailing CR LF is harmless, but rows
            ' after a blank line are dropped.
            If aADMEXP(i).Length = 0 Then
                Exit For
            End If

            ' A non-empty ImportRegSplitFmt replaces the default separator pattern, and it is
            ' re-read for each row.
            If clsSettingXML._dcXMLValue(ConfigKeys.ImportRegSplitFmt).Length > 0 Then
                con_SepKey = clsSettingXML._dcXMLValue(ConfigKeys.ImportRegSplitFmt)
            End If
            ' Each row needs at least 19 fields, indexes 0 to 18. A shorter row throws and stops
            ' the whole conversion.
            Dim aFld() As String = Regex.Split(aADMEXP(i), con_SepKey)
            sWriteString = sOrgaID
            sWriteString += "," & aFld(0)                                              '社員番号  sSyainNo
            sWriteString += "," & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefPassword)      'パスワード sPassword
            sWriteString += "," & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefCompetence)    '権限       iCompetence
            Dim sysyaNo As String = ""
            If aFld(8).Equals("") Then
                sysyaNo = "-"
            Else
                sysyaNo = aFld(8)
            End If

            sWriteString += "," & sysyaNo          ' 管理者IDsKanriID
            Dim aKawari() As String
            Dim fName As String = ""
            Dim lName As String = ""
            ' Field 1 is split on single spaces. "Sato Ichiro" gives Sato and Ichiro. "Sato" alone
            ' gives Sato and an empty second part through the swallowed exception. Any parts
            ' beyond the second are dropped.
            If aFld(1) <> "" Then
                aKawari = Split(aFld(1), " ")
                Try
                    fName = aKawari(0)
                    lName = aKawari(1)
                Catch ex As Exception
                    '姓のみの場合
                End Try
            End If
            sWriteString += "," & fName '姓 sNameSei
            sWriteString += "," & lName '名 sNameMei

            sWriteString += "," & aFld(10)                                             'メール  sEMail

            ' 国内
            sWriteString += "," & aFld(0)                                              ' sFirstName
            sWriteString += "," & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefRecvAplyMail)  ' iRecvAplyMail
            sWriteString += "," & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ImportDefApproval)      'lApproval
            sWriteString += "," & aFld(2)                                             ' sLastName
            sWriteString += "," & aFld(3)                                             ' sJigyosho
            sWriteString += "," & aFld(4)                                             ' sBiko
            sWriteString += "," & aFld(5)                                             ' sSoshiki2
            sWriteString += "," & aFld(6)                                             ' sSoshiki4
            sWriteString += "," & aFld(7)                                             '役職     sYakushoku
            sWriteString += "," & aFld(9)                                             '携帯     sKeitai
            sWriteString += "," & aFld(11)                                            '電話     sTel
            sWriteString += "," & aFld(12)                                            'FAX      sFax
            sWriteString += "," & aFld(13)                                            'ダイヤルイン sDialIn
            sWriteString += "," & aFld(14)                                            '郵便番号 sYubin
            sWriteString += "," & aFld(15)                                            '住所1     sAddress1
            sWriteString += "," & aFld(16)                                            '住所2     sAddress2
            ' With these two fields the row reaches 26 values, the same count as the header line.
            sWriteString += "," & aFld(17)
            sWriteString += "," & aFld(18)
            sWork.WriteLine(sWriteString)
        Next
        sWork.Close()
        End Using
        ' The upload is replaced by the converted copy under the same name, so the importer reads
        ' the converted layout. The tmp_ file stays in the folder.
        System.IO.File.Delete(sADMEXPFile)
        System.IO.File.Copy(sWorkFileName, sADMEXPFile, True)

        ADMEXPtoADM = True
    End Function

End Class
