''' <summary>
''' Lists employee records from the MSD table for a change-of-employee edit flow. mainProc first
''' applies three redirects to the error page, with the order menu as the return page. It then
''' checks competence, restores the previous screen, builds the apply button and five list columns,
''' and renders the list.
''' </summary>
Public Class Edit_ChangeSyainList
    Inherits ListMSD_PageBase


    '------------------------------------------------------------------------------------------------------
    ' メイン処理
    '------------------------------------------------------------------------------------------------------
    Public Overrides Sub mainProc()
        HTMLFileName = "Edit_ChangeSyainList.html"

        'テンプレート指定、課金フラグにより転送先を定義
        If Not clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        If Not _dc_loginOGM(OGM.lEditChangeSyain).Equals("1") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        ' And evaluates both sides, so the redirect happens only when the flag is neither "1" nor
        ' "2".
        If Not _dc_loginOGM(OGM.iGaikinFlg).Equals("1") And Not _dc_loginOGM(OGM.iGaikinFlg).Equals("2") Then
            Response.Redirect(clsWebCommon.SendErrPage("%Common_Msg_Err003%", "MenuOrderSystem.aspx", Nothing, Nothing, "", ""))
        End If
        '--------------------------------------------------------------
        'ログインGM権利チェック
        '--------------------------------------------------------------
        Dim bError As Boolean = False

        ' Competence 1 to 4 pass, while 0, 5 and any other number are refused. Parse is not inside
        ' a Try here, so a non-numeric value raises an exception instead of setting bError.
        Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
            Case 0
                bError = True
            Case 1, 2, 4
            Case 3
            Case 5
                bError = True
            Case Else
                bError = True
        End Select

        If bError Then : notCompetenceError()
        End If

        '前の画面への復元処理
        reURL()
        setBackValue()

        '追加ボタンの設定
        set_button()
        set_copyInputTag()

        Dim v As New List(Of String)
        Dim dcl As New List(Of List(Of String))

        '表示の際指定した順番に表示
        v.Clear()
        v.AddRange({MSD.sSyainNo, "%Edit_str_SyainNo%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        dcl.Add(New List(Of String)(v))
        v.Clear()
        v.AddRange({MSD.sNameSei, "%Edit_str_Name%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
        dcl.Add(New List(Of String)(v))
        v.Clear()
        v.AddRange({MSD.lPrintSide, "%Edit_ListMSD_str_PrintSideType%", clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.center})
        dcl.Add(New List(Of String)(v))
        v.Clear()
        ' The last two entries are action columns, not table fields: a preview action and a hidden
        ' edit action.
        v.AddRange({"action_Preview", "%Edit_ListMSD_str_PreView%", clsCommon.ListFlg.noAction, clsCommon.htmlPosition.center})
        dcl.Add(New List(Of String)(v))
        v.Clear()
        v.AddRange({"action_Edit", "%Common_Button_Edit%", clsCommon.ListFlg.hidden_noAction, clsCommon.htmlPosition.center})
        dcl.Add(New List(Of String)(v))
        ' The back-to-search link points to the start page of this flow, while %BACKURL% points to
        ' the MSD list.
        Dim sBackSearchURL As String = "Edit_ChangeSyainStart.aspx"
        Me.setReplace_Value("%BACK_SEARCHURL%", sBackSearchURL)
        '現物DBPのテーブル情報取得
        setReplace_Value("%BACKURL%", "Edit_ListMSD.aspx")
        Dim Table As New clsDataTable(MSD.tableName, DBConnection)
        '一覧表示の作成
        Make_ListHTML(MSD.tableName, dcl, Nothing, 1, 0)

    End Sub

    Protected Sub set_button()
        Dim sButtonVal As String = ""
        '本番環境　or Demo（イベント）
        If Not clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then
            sButtonVal &= "<input id=""btnApply"" class=""btn btn-primary btn-main disabled"" type=""button"" value=""%Edit_ListMSD_str_OrderApply%"" name=""btnApply"" OnClick=""JavaScript:EditProcMulti('A');"" />"
        End If
        setReplace_Value("%BUTTON%", sButtonVal)

    End Sub
End Class
