Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text

Public Class Edit_CheckOyamojiExist
    Inherits Master_PageBase

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected dbGaiji As clsDataTable
    ''' <summary>
    ''' The requested character position is checked against the length of the surname plus given
    ''' name. The character at that position is then used to count matching gaiji rows, and the
    ''' request is redirected to the list page or the search page.
    ''' </summary>
    Public Overrides Sub mainProc()

        ' Integer.Parse throws if sGaijiNo is missing or not numeric.
        Dim GaijiNo As Integer = Integer.Parse(Me.Item("sGaijiNo"))
        'Index入力してこない場合は-1
        Dim Index As Integer = -1
        If Not Me.Item("Index") = String.Empty Then
            Index = Integer.Parse(Me.Item("Index"))
        End If
        ' An Index value, when supplied, overrides GaijiNo as the position. For example, GaijiNo 2
        ' with no Index gives 2, while Index "3" gives 3.
        Dim OyamojiLength As Integer = CInt(IIf(Index = -1, GaijiNo, Index))

        Dim windowmodeFlg As Boolean = False
        ' Any non-empty windowmode value sets the flag, which is passed on to the next page as
        ' "&windowmode=1".
        If Not Me.Item("windowmode").Equals("") Then
            windowmodeFlg = True
        End If
        '親文字チェック

        Dim StrInfo As New StringInfo(Me.Item(MSD.sNameSei) & Me.Item(MSD.sNameMei))
        ' LengthInTextElements counts each text element as one character, so a surrogate pair or a
        ' combining sequence counts once. For example, 山田 + 太郎 gives 4.
        Dim nameLength As Integer = StrInfo.LengthInTextElements
        clsLog.Debug("nameLength : " & nameLength, Nothing)
        ' For example, a name 2 elements long with position 3 fails, and the message reports 3
        ' (nameLength + 1) as the limit.
        If nameLength < OyamojiLength Then
            Dim strMsg As New StringBuilder
            strMsg.Append(vbCrLf)
            strMsg.Append(Me.getMessage("Edit_CheckOyamojiExist_Error001"))  '例）"お名前には外字を２文字設定できません"
            strMsg.Append(vbCrLf)
            strMsg.Append(Me.getMessage("Edit_CheckOyamojiExist_Error002", New String() {Me.browserData(MSD.sNameSei) & Me.Item(MSD.sNameMei), (nameLength + 1).ToString}))  '例）"○○さまのお名前には３文字以上登録できません"
            Response.Redirect(clsWebCommon.SendErrPage(strMsg.ToString, "Edit_SearchGaiji.aspx", Nothing, Nothing, "", ""))  '例）"外字登録/編集後に戻る"
        End If

        Dim oyamoji As String = ""
        Dim strName As String = Me.Item(MSD.sNameSei) & Me.Item(MSD.sNameMei)
        ' Position 0 takes the whole name, and any other position is 1-based. For example,
        ' position 2 on 山田太郎 reads element index 1, which is 田.
        If OyamojiLength.Equals(0) = True Then
            oyamoji = strName
        Else
            Dim strInfo2 As New StringInfo(strName)
            oyamoji = strInfo2.SubstringByTextElements(OyamojiLength - 1, 1)
        End If
        oyamoji = clsCommon.sqlStrFilter(oyamoji, False) 'サニタイジング
        dbGaiji = New clsDataTable(tableNameList.tblGaiji, Me.DBConnection)
        Dim tmpWhere As String = makeOyamojiWhere(oyamoji)
        ' An empty WHERE clause is treated the same as no matching row. In that case GaijiNo 0
        ' goes to the list page and any other number goes to the search page, while a match always
        ' goes to the list page.
        If dbGaiji.DBSelectCount(tmpWhere, True) <= 0 Or tmpWhere.Equals("") Then
            '一文字目、外字登録：ListGaiji、２文字目、外字登録：SearchGaiji
            If GaijiNo = 0 Then
                ' Both query values are escaped with Uri.EscapeDataString, so the character
                ' survives in the URL.
                Response.Redirect("Edit_ListGaiji.aspx?way=oyamoji&oyamoji=" & Uri.EscapeDataString(oyamoji) & "&GaijiNo=" & Uri.EscapeDataString(GaijiNo.ToString) & IIf(windowmodeFlg, "&windowmode=1", ""))  '例）"外字登録/編集へ進む"
            Else
                Response.Redirect("Edit_SearchGaiji.aspx?way=oyamoji&oyamoji=" & Uri.EscapeDataString(oyamoji) & "&GaijiNo=" & Uri.EscapeDataString(GaijiNo.ToString) & IIf(windowmodeFlg, "&windowmode=1", ""))  '例）"外字登録/編集へ進む"
            End If
        Else
            '小文字・大文字両方のフォントで存在する外字を選択:ListGaiji
            Response.Redirect("Edit_ListGaiji.aspx?way=oyamoji&oyamoji=" & Uri.EscapeDataString(oyamoji) & "&GaijiNo=" & Uri.EscapeDataString(GaijiNo.ToString) & IIf(windowmodeFlg, "&windowmode=1", ""))  '例）"外字登録/編集へ進む"
        End If

    End Sub

    ''' <summary>
    ''' WHERE句の作成
    ''' </summary>
    ''' <param name="oyamoji">親文字</param>
    ''' <returns></returns>
    ''' <remarks>外字タイプ、親文字のWHERE句を作成する
    ''' </remarks>
    Protected Function makeOyamojiWhere(ByVal oyamoji As String) As String

        Dim whereStr As String = ""
        Try
            '外字タイプ
            Dim gaijiType As Integer = Integer.Parse(_dc_loginOGM(OGM.iGaijiFontType))
            whereStr = "lGaijiType = '" & gaijiType & "' AND "

            Dim oyamojiWhere As String = ""
            oyamojiWhere = clsWebCommon.makeOyamojiWhere(oyamoji)

            If oyamojiWhere.Equals("") = True Then
                whereStr = ""
            Else
                whereStr += oyamojiWhere
            End If

            clsLog.Debug("makeOyamojiWhere = " & whereStr, Nothing)

        Catch ex As Exception
            clsLog.Debug(ex.Message, ex)
        End Try

        Return whereStr

    End Function

    ''' <summary>
    ''' An empty string is returned because this page defines no back action.
    ''' </summary>
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

End Class
