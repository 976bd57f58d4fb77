Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Web

'####################################################################################################
' 機能      : パターン選択可能画像リスト取得クラス
'             Edit_PatternImageList.aspxのコードビハインド
' 備考      : 
' 引数      : --- 
' 戻り値    : --- 
'####################################################################################################
Public Class Edit_PatternImageList
    Inherits Master_PageBase

    '####################################################################################################
    ' 機能      : 毎回動くメイン
    ' 備考      : 
    '####################################################################################################
    Public Overrides Sub mainProc()
        HTMLFileName = "Edit_PatternImageList.html"

        ' Either page value being empty ends in a redirect to the error page. Response.Redirect
        ' with a single argument ends the response, so MakeHTML is not reached with empty keys.
        If (Me(MSD.sOrgaID).Equals("") Or Me(MSD.lPrintSide).Equals("")) Then
            clsLog.Debug("PTM検索に必要な情報が取得できない")
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing))
        End If

        ' パターンプレビュー機能がONでない場合
        If (clsSettingXML._dcXMLValue(ConfigKeys.PATTERN_LIST_IMAGE) <> "ON") Then
            clsLog.Debug("パターンプレビュー機能がONでない")
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing))
        End If

        Me.MakeHTML()

    End Sub

    ' 一覧HTML作成
    Private Sub MakeHTML()
        Dim iCnt As Integer
        Dim sHTML As String = String.Empty
        Dim lCnt As Long
        Dim cPTM As New clsDataTable(tableNameList.PTM, DBConnection)

        Dim dcPTMWhere As New Dictionary(Of String, String)
        ' Both page values are passed through cKey.DecryptString before serving as the PTM filter
        ' on organisation and side.
        dcPTMWhere.Add(PTM.sOrgaID, cKey.DecryptString(Me(MSD.sOrgaID)))
        dcPTMWhere.Add(PTM.iSide, cKey.DecryptString(Me(MSD.lPrintSide)))

        cPTM.DBSelect(cPTM.createWhere(dcPTMWhere))
        lCnt = cPTM.TableValue.Rows.Count

        ' セルの高さ
        Dim sCellHeight As String = String.Empty
        Dim sHeight As String = clsSettingXML._dcXMLValue(ConfigKeys.PATTERN_LIST_HEIGHT)
        If Val(sHeight) > 0 Then
        End If

        ' lCnt is the row count, so zero rows skip the loop and %PATTERNLIST% is replaced with an
        ' empty string.
        For iCnt = 0 To lCnt - 1
            Dim sImg As String = String.Empty
            ' The thumbnail path uses the login organisation from dc_loginOGM rather than the
            ' decrypted page value, plus the row's lID. For example, organisation 12 and lID 7
            ' give PatternSTD\12\7.jpg on disk and ./PatternSTD/12/7.jpg in the img tag.
            Dim sImagePath As String = HttpContext.Current.Server.MapPath("./PatternSTD") & "\" & dc_loginOGM(OGM.sOrgaID) & "\" & CStr(cPTM.TableValue.Rows(iCnt)(PTM.lID)) & ".jpg"

            ' Without a matching .jpg the thumbnail cell is left empty, but the row and its select
            ' button are still output.
            If File.Exists(sImagePath) Then
                sImg = "<div class=""thumbnail-box""><img src='./PatternSTD/" & dc_loginOGM(OGM.sOrgaID) & "/" & CStr(cPTM.TableValue.Rows(iCnt)(PTM.lID)) & ".jpg'></div>"
            End If
            sHTML &= "<TR>" & vbCrLf
            ' The button hands the row's lID to the page script OnSelectPattern; only the name in
            ' column t is HTML-encoded.
            sHTML &= vbTab & "<TD class=""btn-td""><input type=""button"" class=""btn btn-small btn-sub"" name=""btnSelect" & cPTM.TableValue.Rows(iCnt)("lID") & """ value=""選択"" OnClick=""javascript:OnSelectPattern('" & cPTM.TableValue.Rows(iCnt)(PTM.lID) & "')"" ></TD>" & vbCrLf
            sHTML &= vbTab & "<TD class=""pattern-name-td"">" & HttpUtility.HtmlEncode(cPTM.TableValue.Rows(iCnt)("t")) & "</TD>" & vbCrLf
            sHTML &= vbTab & "<TD class=""thumbnail-td"">" & sImg & "</TD>" & vbCrLf
            sHTML &= "</TR>" & vbCrLf
        Next

        Me.setReplace_Value("%PATTERNLIST%", sHTML)
    End Sub

    ' 不要だが抽象メソッドの為
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function
End Class
