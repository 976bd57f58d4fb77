' Checks an uploaded Seikyu CSV and sets up the import page's back link and title. checkFile saves
' the upload under a unique name in the work folder and parses it into one dictionary per row. It
' rejects the file at the first row whose organization ID differs, ignoring case, from the page's
' sOrgaID. Once the check starts, the saved file is deleted on every way out.
Imports System.Web

Public Class Seikyu_Import
    Inherits Import_PageBase

    Protected Overrides Function checkFile() As Boolean

        '関数名     :checkFile
        '機能       :取込データのチェック
        '返り値     :True - 正常/False - エラー

        'ローカル変数宣言
        Dim bReturn As Boolean  '戻り値
        bReturn = False

        Dim objFile As HttpPostedFile = Request.Files("userfile")
        Dim FolderPath As String = HttpContext.Current.Server.MapPath("../") & "work" & "\"
        Dim FileName As String = "SeikyuImport_" & Guid.NewGuid().ToString & ".csv"
        Dim Path As String = FolderPath & FileName
        objFile.SaveAs(Path)
        Try
        Dim ReadFileName As String = FolderPath & FileName
        Dim objErr As Exception = Nothing
        Dim dc_File As String = clsCommon.OpenFile_getString(ReadFileName, IO.FileShare.ReadWrite, objErr, True)
        Dim lst_Dic As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(FileName, FolderPath, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), "")
        Dim iCounter As Integer = 0
        For Each lstData In lst_Dic
            iCounter += 1
            ' If the organization column is missing, this placeholder is compared instead of a
            ' real value.
            Dim _OrgaID As String = "<ダミー>"  'フォーマットにある項目がなかったときの初期値
            If lstData.Keys.Contains(tblSeikyu.sOrgaID) Then
                '項目があるならその値を格納
                _OrgaID = lstData(tblSeikyu.sOrgaID)
            End If
            'データ妥当性チェック
            If Not _OrgaID.ToUpper.Equals(Me.Item(tblSeikyu.sOrgaID).ToUpper) Then
                ' The message is prefixed with the running row count, so a mismatch on the third
                ' parsed row puts "3" before the message placeholder.
                setMSG(iCounter & "%Seikyu_Import_Msg_Err001%")
                ' Returns False, and Finally still deletes the saved file.
                Exit Function   '今は、エラーならここまで
            End If
        Next lstData

        bReturn = True  '戻り値

        Finally
            IO.File.Delete(Path)
        End Try

        Return bReturn
    End Function


    'Web画面初期化
    Public Overrides Sub result_initProc()

        Dim LoginID As String = _dc_loginADM(ADM.sOrgaID)

        '本番・開発の切り分け
        CheckProductionSide(LoginID, Response)

        'データ持ち（セッション）
        set_PageDataProc("Seikyu_Search.aspx" & "?" & tblSeikyu.sOrgaID & "=" & System.Web.HttpUtility.UrlEncode(Me.Item(tblSeikyu.sOrgaID)), "", "%Seikyu_Master_Title%", "")

        'タイトル名書き換え
        setTitle("%Seikyu_Import_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSeikyu.tableName
    End Sub
End Class
