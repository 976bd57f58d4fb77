Imports System.IO

Public Class MSD_Import
    Inherits Import_PageBase

    ''' <summary>
    ''' Reports every file as acceptable.
    ''' </summary>
    Protected Overrides Function checkFile() As Boolean
        Return True
    End Function

    Overrides Sub result_initProc()

        If isMobile Then
            mobileError()
        Else

            '2019.10.07 権限チェックの不備を修正 START
            Dim bErr As Boolean = False
            Try


                ' Competence 0 is rejected. Value 1 needs ShoninCheck_MSD "2". Values 2 and 5 need
                ' both iGenkoFlg and iGenkoImportFlg "1". Values 3 and 4 and unlisted values pass.
                ' A non-numeric value also sets bErr.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0 ' システム管理者
                        bErr = True
                    Case 1  ' 代理処理非承認者
                        If (dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2")) Then

                        Else
                            ' 非承認の方でログインの場合に、不許可のメッセージを表示
                            bErr = True
                        End If
                    Case 2, 5 '管理者
                        If (Not (dc_loginOGM(OGM.iGenkoFlg).Equals("1"))) Then
                            bErr = True
                        End If

                        If (dc_loginOGM(OGM.iGenkoImportFlg).Equals("1")) Then
                            ' 原香料インポート可能な場合は次に進む
                        Else
                            ' 原香料インポート不許可の場合
                            bErr = True
                        End If
                    Case 4 ' 代理処理実施者

                End Select



            Catch ex As Exception
                ' 変換失敗時
                bErr = True
            End Try
            If bErr Then
                notCompetenceError()
            End If
            '2019.10.07 権限チェックの不備を修正 END

            set_PageDataProc("MSD_Search.aspx", "", "%MSD_Master_Title%", "")

            setTitle("%MSD_Import_Title%")

        End If

    End Sub

    Public Overrides Sub setTableName()
        tableName = MSD.tableName
        ' When the setting is "ON", the literal name "MSD1Row" replaces MSD.tableName.
        If clsSettingXML._dcXMLValue(ConfigKeys.GenkoCSV1Row).Equals("ON") Then
            tableName = "MSD1Row"
        End If

    End Sub

    Public Overrides Sub completeProc()

        Dim strFilePath As String = clsCommon.getBaseDirectory() & "\export\"

        Dim aFilenames As New List(Of String)
        Dim strFileList As String

        ' The third "_"-separated piece of sFILENAME names the export: "a_b_123" gives
        ' ExportADM_123.csv. Fewer than three pieces makes aFilenames(2) throw.
        aFilenames.AddRange(sFILENAME.Split(New Char() {"_"}))

        Dim strExtension As String = clsSettingXML._dcXMLValue(ConfigKeys.ExportExtension)
        Dim exportFileName As String
        Dim lockFileName As String = ""
        ' For xlsx, the password is read from the first line of a .txt side file. Otherwise the
        ' CSV's own first line carries it.
        Select Case strExtension.ToLower
            Case "xlsx"
                exportFileName = "ExportADM_" & aFilenames(2) & ".xlsx"
                lockFileName = "ExportADM_" & aFilenames(2) & ".txt"
            Case Else
                exportFileName = "ExportADM_" & aFilenames(2) & ".csv"
        End Select
        clsLog.Debug("exportFileName : " & exportFileName, Nothing)
        Dim isExists As Boolean = File.Exists(strFilePath & exportFileName)
        clsLog.Debug("exportFileが存在するかどうか。 : " & isExists.ToString, Nothing)
        If (isExists) Then

            Dim aWork() As String
            Dim mailPass As String

            Select Case strExtension.ToLower
                Case "xlsx"
                    aWork = File.ReadAllLines(strFilePath & lockFileName)
                    mailPass = aWork(0)
                Case Else
                    aWork = File.ReadAllLines(strFilePath & exportFileName)

                    ' The first line is decrypted into mailPass, then dropped, and the CSV is
                    ' rewritten so the downloadable file holds only the data rows.
                    mailPass = cKey.DecryptString(aWork(0), "")
                    aWork = aWork.Skip(1).ToArray

                    'ヘッダーを削除したcsvをあらためてDL用に配置
                    File.WriteAllLines(strFilePath & exportFileName, aWork)
            End Select

            'ダウンロードフォルダに配置
            Dim strExportURL As String = getDownLoadBaseURL() & "Export\"


            strFileList = "<A HREF=" & Chr(34) & strExportURL & exportFileName & Chr(34) & ">" & exportFileName & "</A>" & vbCrLf

            ' mailPass is shown on the page together with the download link.
            setMSG("<p>" & vbCrLf & _
                gTab(1) & "%MSD_Import_Msg001%" & vbCrLf & _
                gTab(1) & "%MSD_Import_Msg002%" & vbCrLf & _
                gTab(1) & "%MSD_Import_Msg003%" & vbCrLf & _
                gTab(1) & "%MSD_Import_Msg004%" & vbCrLf & _
                "</p>%MSD_Import_Msg005%" & vbCrLf & _
                "%MSD_Import_Msg006% " & mailPass & "%MSD_Import_Msg007%" & vbCrLf & _
                "%MSD_Import_Msg008%" & vbCrLf & _
                strFileList)

        Else
            ' With no export file present, the base class's completion runs instead.
            MyBase.completeProc()
        End If

    End Sub


End Class
