Option Strict Off
Option Explicit On

'------------------------------------------------------------------------------------------------------------------------
'機能：      外字マスター登録
'------------------------------------------------------------------------------------------------------------------------

Public Class Gaiji_Edit
    Inherits Edit_PageBase
#Region "変数宣言"
    ''' <summary>
    ''' Holds one display value per table column, keyed by column name.
    ''' </summary>
    Private dc_EditGaiji As Dictionary(Of String, String) '編集情報用 Dictionary
#End Region

    ''' <summary> メインルーチン </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        'ログインした組織IDが都設定で運用しているとき、処理をストップする     2008/08/19 START
        CheckProductionSide(_dc_loginADM(ADM.sOrgaID), Me.Response)
        ' 2008/08/19 END

        Me.HTMLFileName = "Gaiji_Edit.html"

        ' Focus, ID markup and values are set in this order. The %IDVALUE% tokens written by
        ' set_lID are the ones setValue supplies a value for.
        set_FocusOnload()

        set_lID()

        setValue()

    End Sub

    ''' <summary> フォーカス設定 </summary>
    ''' <remarks></remarks>
    Protected Sub set_FocusOnload()
        ' Insert mode focuses the ID field; edit mode focuses the reading field.
        If isMode_I Then
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblGaiji.lID)
            Exit Sub
        End If

        setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", tblGaiji.sYomi)
    End Sub

    ''' <summary>ID設定</summary>
    ''' <remarks></remarks>
    Private Sub set_lID()
        Dim strID As String = ""

        ' The ID is shown as text and also posted back as the hidden lID field.
        strID &= "%IDVALUE%" &
                 "<INPUT TYPE=""hidden"" NAME=""lID"" VALUE=""%IDVALUE%"">" & vbNewLine

        setReplace_Value("%ID%", strID)
    End Sub

    ''' <summary> Mode別Value設定 </summary>
    ''' <remarks></remarks>
    Protected Sub setValue()
        Dim dtGaiji As New clsDataTable(tableNameList.tblGaiji, DBConnection)

        dc_EditGaiji = New Dictionary(Of String, String)

        'sessionに格納された情報がある場合、それを使用する一括登録修正の場合もsessionにデータがある。
        If sessionFlg Then
            ' When session data exists, every column of the table is re-read from the request.
            ' This covers returns from bulk registration/correction.
            For Each strColumn As String In dtGaiji.GetColumns
                dc_EditGaiji.Add(strColumn, Me(strColumn))
            Next
        Else
            '登録の場合
            If isMode_I Then
                '一段目の番号は1で最大lID番号+1のため 2009/01/13 START
                Dim nowID As String = dtGaiji.DBSelectAutoNumberValue + 1.ToString
                '2009/01/13 END
                dc_EditGaiji.Add(tblGaiji.lID, nowID)
                ' In insert mode the proposed ID comes from the table's auto-number value, and
                ' every other field starts empty.
                dc_EditGaiji.Add(tblGaiji.sYomi, "")
                dc_EditGaiji.Add(tblGaiji.sOyamoji, "")
                dc_EditGaiji.Add(tblGaiji.lKakuNum, "")
                dc_EditGaiji.Add(tblGaiji.lGaijiType, "")
                dc_EditGaiji.Add(tblGaiji.sConvFontCode, "")
            Else
                '編集の場合
                Dim dc_wherevalue As Dictionary(Of String, String) = New Dictionary(Of String, String)
                ' Edit mode loads the row whose lID matches the request and takes its column
                ' values from getRow2dc.
                dc_wherevalue.Add(tblGaiji.lID, Me(tblGaiji.lID))
                dtGaiji.DBSelect(dtGaiji.createWhere(dc_wherevalue))

                dc_EditGaiji = dtGaiji.getRow2dc()
            End If
        End If

        ' Each placeholder takes its value from the dictionary filled by whichever branch ran
        ' above.
        setReplace_Value("%IDVALUE%", dc_EditGaiji(tblGaiji.lID))
        setReplace_Value("%sYomi_Value%", dc_EditGaiji(tblGaiji.sYomi))
        setReplace_Value("%sOyamoji_Value%", dc_EditGaiji(tblGaiji.sOyamoji))
        setReplace_Value("%lKakuNum_Value%", dc_EditGaiji(tblGaiji.lKakuNum))
        setReplace_Value("%lGaijiType_Value%", dc_EditGaiji(tblGaiji.lGaijiType))
        setReplace_Value("%sConvFontCode_Value%", dc_EditGaiji(tblGaiji.sConvFontCode))
        ' The edit mode is echoed so the submitted form keeps it.
        setReplace_Value("%Edit_Mode%", Me("Edit_Mode"))

    End Sub

End Class
