' Checks an uploaded SAP user CSV before the import base page processes it, and sets the page's
' return path and title. checkFile saves the upload to a uniquely named file in the work folder
' and parses it into one dictionary per row. Every row's organization ID must match the page's
' sOrgaID, and the saved file is deleted once the check ends. result_initProc points the back link
' at the search page for that same organization, and setTableName binds the base page to the SAP
' user table.
Imports System.Web

Public Class SAPUser_Import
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
        ' A new GUID in the name keeps uploads that arrive at the same time from overwriting each
        ' other's work file.
        Dim FileName As String = "SAPUserImport_" & Guid.NewGuid().ToString & ".csv"
        Dim Path As String = FolderPath & FileName
        objFile.SaveAs(Path)
        ' Finally also runs on the early Exit Function below, so a rejected file is still deleted.
        Try
        Dim ReadFileName As String = FolderPath & FileName
        Dim objErr As Exception = Nothing
        Dim dc_File As String = clsCommon.OpenFile_getString(ReadFileName, IO.FileShare.ReadWrite, objErr, True)
        Dim lst_Dic As List(Of Dictionary(Of String, String)) = clsAboutCSV.csv2List_Dictionary(FileName, FolderPath, clsSettingXML._dcXMLValue(ConfigKeys.SEPARATE_STR), "")                         'Seikyu_Import_page_load参考
        Dim iCounter As Integer = 0
        For Each lstData In lst_Dic
            iCounter += 1
            Dim _OrgaID As String = "<ダミー>"  'フォーマットにある項目がなかったときの初期値
            If lstData.Keys.Contains(tblSAPUser.sOrgaID) Then
                '項目があるならその値を格納
                _OrgaID = lstData(tblSAPUser.sOrgaID)
            End If
            'データ妥当性チェック
            If Not _OrgaID.ToUpper.Equals(Me.Item(tblSAPUser.sOrgaID).ToUpper) Then
                setMSG("%SAPUser_Import_Msg_Err001%")
                ' Exit Function returns False here and stops at the first mismatching row without
                ' checking the rest.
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
        set_PageDataProc("SAPUser_Search.aspx" & "?" & tblSAPUser.sOrgaID & "=" & System.Web.HttpUtility.UrlEncode(Me.Item(tblSAPUser.sOrgaID)), "", "%SAPUser_Master_Title%", "")

        'タイトル名書き換え
        setTitle("%SAPUser_Import_Title%")
    End Sub

    Public Overrides Sub setTableName()
        tableName = tblSAPUser.tableName
    End Sub
End Class
