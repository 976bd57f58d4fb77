Imports System.IO
Imports System.Text

''' <summary>
''' Handles the agency-master import page and, through the makeDratatiaAgencyJS override,
''' regenerates a per-organisation script from the agency table. makeDratatiaAgencyJS selects the
''' login organisation's agency rows and reads the js\_DratatiaAgency.js template.
''' MakeDratatiaAgencySetScript fills that template's %...% placeholders, calling
''' MakeDratatiaAgencySetScript_ColSet once per column setting. The result is written to
''' js\&lt;sOrgaID&gt;\&lt;sOrgaID&gt;_DratatiaAgency0.js. The competence check and page-data setup
''' follow the export page, with the import title.
''' </summary>
Public Class DratatiaAgencyADM_Import
    Inherits Import_PageBase

    ''' <summary>
    ''' アップロードファイルを読み込み領域にコピーする前の処理
    ''' <para>true:読込領域にコピーする、falseコピーしない</para>
    ''' </summary>
    ''' <returns>true:読込領域にコピーする、falseコピーしない</returns>
    ''' <remarks></remarks>
    Protected Overrides Function checkFile() As Boolean
        ' Returning True unconditionally means every uploaded file is copied to the read area; no
        ' content check happens here.
        Return True
    End Function


    ''' <summary>
    ''' 画面表示前の初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub result_initProc()
        '携帯からのアクセスの場合
        If isMobile() Then
            mobileError()
            Return
        End If
        Dim nCompetence As Integer
        Dim bCompetence As Boolean = False

        Try
            ' A competence that fails to parse goes to the Catch and is treated like the listed
            ' values 0, 1, 2, 4 and 5, all of which lead to notCompetenceError below.
            nCompetence = Integer.Parse(Me.dc_loginADM(ADM.iCompetence))
            '権限設定(0：営業、1：＊代理店、2：会社全体、4：会社)全員(0～4)
            Select Case nCompetence
                Case 0, 1, 2, 5, 4
                    bCompetence = True
            End Select
        Catch ex As Exception
            bCompetence = True
        End Try

        '対象外の権限の場合
        If bCompetence Then
            notCompetenceError()
        End If
        set_PageDataProc("DratatiaAgencyADM_Search.aspx", "", "%DratatiaAgencyADM_Master_Title%", "")
        setTitle("%DratatiaAgencyADM_Import_Title%")

    End Sub

    ''' <summary>
    ''' テーブル名を設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setTableName()
        Me.tableName = tblDratatiaAgency.tablename
    End Sub

    ''' <summary>
    ''' 代理店マスタ専用JS作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub makeDratatiaAgencyJS()
        Dim cReader As StreamReader
        Dim cWriter As StreamWriter
        Dim sTemplateJS As String
        Dim sCreateJS As String
        Dim sCreateFilePath As String
        Dim sOrgaID As String
        Dim sJSStr As String = String.Empty
        Dim cDratatiaAgency As clsDataTable
        Dim dcWhereCondition As New Dictionary(Of String, String)

        Try
            ' 会社指定でそれぞれに作成
            clsLog.Debug("代理店マスタ専用JS作成")

            cDratatiaAgency = New clsDataTable(tblDratatiaAgency.tablename)

            ' 一覧
            dcWhereCondition = New Dictionary(Of String, String)
            ' Only rows whose sOrgaID equals the logged-in organisation's are selected, so each
            ' organisation's script lists only its own agencies.
            dcWhereCondition.Add(tblDratatiaAgency.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            cDratatiaAgency.DBSelect(cDratatiaAgency.createWhere(dcWhereCondition))

            sOrgaID = _dc_loginOGM(OGM.sOrgaID)

            ' UTF8Encoding(False) is reused for the writer, so the generated file is written
            ' without a byte-order mark.
            Dim sEncode As New UTF8Encoding(False)
            cReader = New StreamReader(clsCommon.getBaseDirectory.ToString & "js\_DratatiaAgency.js", sEncode)
            sTemplateJS = cReader.ReadToEnd()

            ' 代理店一覧出力
            sJSStr = MakeDratatiaAgencySetScript(sTemplateJS, sOrgaID, cDratatiaAgency)

            sCreateFilePath = clsCommon.getBaseDirectory.ToString & "js\" & sOrgaID & "\" & sOrgaID & "_DratatiaAgency0.js"
            Dim sJSBaseDir As String = Path.GetFullPath(clsCommon.getBaseDirectory.ToString & "js\")
            ' Both paths are resolved with GetFullPath, so segments such as '..' inside sOrgaID
            ' are collapsed. If the output would fall outside the js folder, the reader is closed,
            ' an error is logged and nothing is written.
            If Not Path.GetFullPath(sCreateFilePath).StartsWith(sJSBaseDir, StringComparison.OrdinalIgnoreCase) Then
                cReader.Close()
                clsLog.Err("[sOrgaID=" & sOrgaID & "]JS作成に失敗")
                Return
            End If
            sCreateJS = sJSStr
            ' CreateDirectory does nothing when the organisation folder already exists, and the
            ' False append flag on the writer replaces any earlier script.
            Directory.CreateDirectory(clsCommon.getBaseDirectory.ToString & "js\" & sOrgaID & "\")
            cWriter = New StreamWriter(sCreateFilePath, False, sEncode)
            cWriter.Write(sCreateJS)

            ' Close
            cReader.Close()
            cWriter.Close()
            clsLog.Debug("[" & sCreateFilePath & "]作成終了")
        Catch ex As Exception
            ' Any failure, such as a missing template or a failed select, is only logged with the
            ' organisation ID, and the exception does not leave this method.
            clsLog.Err("[sOrgaID=" & _dc_loginOGM(OGM.sOrgaID) & "]JS作成に失敗")
        End Try
    End Sub

    ' 代理店マスタJS内容作成
    Private Function MakeDratatiaAgencySetScript(sTemplateJS As String, sOrgaID As String, cDratatiaAgency As clsDataTable) As String
        Dim sListJS As String

        Dim sJS As String = sTemplateJS
        Dim sShareCode As String
        Dim sCol1 As String
        Dim sCol2 As String
        Dim sCol3 As String
        Dim sCol4 As String
        Dim sCol5 As String
        Dim sCol6 As String
        Dim dr As DataRow

        ' 取得先が違う場合一旦ここにあらかじめ格納する
        sShareCode = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_ShareCode)
        sCol1 = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_Col1)
        sCol2 = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_Col2)
        sCol3 = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_Col3)
        sCol4 = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_Col4)
        sCol5 = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_Col5)
        sCol6 = clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency_Col6)

        ' With no agency rows, every %COLn_DEL% marker becomes '//' so those template lines are
        ' commented out, and the case list is emptied; the %COLn% markers themselves are left
        ' unreplaced.
        If cDratatiaAgency.TableValue.Rows.Count > 0 Then
        Else
            ' 代理店一覧が0件の場合デフォルトのsharecodeをscriptに埋め込む
            clsLog.Debug("[sOrgaID=" & sOrgaID & "]マスタ登録がないためSharecode入力機能を無効にする")
            sJS = sJS.Replace("%SHARE_CODE%", sShareCode)
            sJS = sJS.Replace("%SWITH_LIST%", "")
            sJS = sJS.Replace("%COL1_DEL%", "//")
            sJS = sJS.Replace("%COL2_DEL%", "//")
            sJS = sJS.Replace("%COL3_DEL%", "//")
            sJS = sJS.Replace("%COL4_DEL%", "//")
            sJS = sJS.Replace("%COL5_DEL%", "//")
            sJS = sJS.Replace("%COL6_DEL%", "//")

            Return sJS
        End If
        ' マスターが存在する場合マスター情報をscriptに埋め込む

        sJS = sJS.Replace("%SHARE_CODE%", sShareCode)
        ' sJS is passed ByRef, so each call rewrites the template in place for one column.
        MakeDratatiaAgencySetScript_ColSet(sJS, sCol1, "COL1")
        MakeDratatiaAgencySetScript_ColSet(sJS, sCol2, "COL2")
        MakeDratatiaAgencySetScript_ColSet(sJS, sCol3, "COL3")
        MakeDratatiaAgencySetScript_ColSet(sJS, sCol4, "COL4")
        MakeDratatiaAgencySetScript_ColSet(sJS, sCol5, "COL5")
        MakeDratatiaAgencySetScript_ColSet(sJS, sCol6, "COL6")


        ' テーブルを回してcase数分のスクリプトを作成
        sListJS = ""
        ' Each row becomes one case clause on its share code that assigns sCol1 to sCol6 and ends
        ' in break. JavaScriptStringEncode escapes quotes and backslashes, so a value such as It's
        ' is emitted as sCol1='It\'s' and cannot end the literal early.
        For Each dr In cDratatiaAgency.TableValue.Rows
            sListJS &= clsCommon.gTab(2) & "case """ & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sShareCode).ToString) & """:" & vbCrLf
            sListJS &= clsCommon.gTab(3) & "sCol1='" & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sCol1).ToString) & "';" & vbCrLf
            sListJS &= clsCommon.gTab(3) & "sCol2='" & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sCol2).ToString) & "';" & vbCrLf
            sListJS &= clsCommon.gTab(3) & "sCol3='" & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sCol3).ToString) & "';" & vbCrLf
            sListJS &= clsCommon.gTab(3) & "sCol4='" & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sCol4).ToString) & "';" & vbCrLf
            sListJS &= clsCommon.gTab(3) & "sCol5='" & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sCol5).ToString) & "';" & vbCrLf
            sListJS &= clsCommon.gTab(3) & "sCol6='" & HttpUtility.JavaScriptStringEncode(dr(tblDratatiaAgency.sCol6).ToString) & "';" & vbCrLf
            sListJS &= clsCommon.gTab(2) & "break;" & vbCrLf
        Next

        sJS = sJS.Replace("%SWITH_LIST%", sListJS)
        Return sJS
    End Function

    ' 列の存在によって処理を分岐
    Private Sub MakeDratatiaAgencySetScript_ColSet(ByRef sJS As String, sCol As String, sRepStr As String)
        ' A setting that is empty or only spaces counts as absent. Example: sCol "Name" with COL1
        ' turns %COL1% into Name and clears %COL1_DEL%, while a blank sCol turns %COL1_DEL% into
        ' '//' and leaves %COL1% as it is.
        If Len(Trim(sCol)) <> 0 Then
            sJS = sJS.Replace("%" & sRepStr & "%", sCol)
            sJS = sJS.Replace("%" & sRepStr & "_DEL%", "")
        Else
            sJS = sJS.Replace("%" & sRepStr & "_DEL%", "//")
        End If
    End Sub

End Class
