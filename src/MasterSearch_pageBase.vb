' Builds generated search-form HTML for master-search pages and fills the page's placeholders with
' it. startProc runs the inherited start processing, puts a hidden Search field holding appName
' into %search_tag%, and then calls setSession2BrowserData. Derived pages call set_SearchDataMSD
' to emit five search-item rows, and set_SearchKigawariFlg to emit either the Kigawari radio group
' or its hidden default. Both methods read posted values through the default indexer, so a
' redisplayed form keeps the user's choices, and both write their output through setReplace_Value.
Imports System.Text
Imports System.Web

Public MustInherit Class MasterSearch_pageBase
    Inherits Master_PageBase

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' 開始処理
    ''' </summary>
    Protected Overrides Sub startProc()
        MyBase.startProc()

        '検索時にサジェストを不許可とする
        Dim txt = "<input type=""hidden"" name=""Search"" value=""" & Me.appName & """ />"
        Me.setReplace_Value("%search_tag%", txt)

        Me.setSession2BrowserData(True, "")
    End Sub

    ''' <summary>
    ''' MSDタグ用の表示文字列
    ''' </summary>
    Protected Sub set_SearchDataMSD()
        Dim searchInputMSD As New StringBuilder
        Dim cntMSD As Integer
        ' Fetched once for the login organization and reused for all five rows, so every select
        ' lists the same options in the dictionary's key order.
        Dim dic_Msd = clsWebCommon.getFGFviewDictionary(dc_loginOGM("sOrgaID"), 0, DBConnection)

        ' Field names count from 1: cntMSD 0 to 4 gives selMSD1 to selMSD5 and txtMSD1 to txtMSD5.
        For cntMSD = 0 To 4

            Dim dispTagList As String = ""
            ' Each select starts with an empty-valued option, so a row left unset posts an empty
            ' string.
            dispTagList = "<option value = """" >--------------------</option>" & vbNewLine

            Dim selectedTag As String
            ' This row's previously posted choice; the option whose value equals it gets the
            ' selected attribute, which keeps the choice on redisplay.
            selectedTag = Me("selMSD" & cntMSD + 1)

            For Each key In dic_Msd.Keys


                '標準仕様タグ以外はオーナーごとのタグの並びを使用
                Select Case key
                    ' One Name entry becomes two options, sNameSei and sNameMei, both labeled with
                    ' the dictionary text plus a suffix placeholder.
                    Case "Name"

                        '姓
                        dispTagList = dispTagList & gTab(9) & "<option value = ""sNameSei"" "
                        If selectedTag.Equals("sNameSei") Then dispTagList = dispTagList + "selected"
                        dispTagList = dispTagList & ">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(dic_Msd(key))) & "%MasterSearch_pageBase_str_Sei%</option>" & vbNewLine
                        '名
                        dispTagList = dispTagList & gTab(9) & "<option value = ""sNameMei"" "
                        If selectedTag.Equals("sNameMei") Then dispTagList = dispTagList + "selected"
                        dispTagList = dispTagList & ">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(dic_Msd(key))) & "%MasterSearch_pageBase_str_Mei%</option>" & vbNewLine

                    ' Rubi is split the same way into sRubiSei and sRubiMei.
                    Case "Rubi"
                        '姓
                        dispTagList = dispTagList & gTab(9) & "<option value = ""sRubiSei"" "
                        If selectedTag.Equals("sRubiSei") Then dispTagList = dispTagList + "selected"
                        dispTagList = dispTagList & ">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(dic_Msd(key))) & "%MasterSearch_pageBase_str_Sei%</option>" & vbNewLine
                        '名
                        dispTagList = dispTagList & gTab(9) & "<option value = ""sRubiMei"" "
                        If selectedTag.Equals("sRubiMei") Then dispTagList = dispTagList + "selected"
                        dispTagList = dispTagList & ">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(dic_Msd(key))) & "%MasterSearch_pageBase_str_Mei%</option>" & vbNewLine

                    ' Gaiji entries produce no option.
                    Case MSD.sGaiji

                    Case Else
                        ' Any other key is used directly as the option value.
                        dispTagList = dispTagList & gTab(9) & "<option value = """ & key & """ "
                        If selectedTag.Equals(key) Then dispTagList = dispTagList + "selected"
                        dispTagList = dispTagList & ">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(dic_Msd(key))) & "</option>" & vbNewLine


                End Select
            Next


            searchInputMSD.Append(gTab(6) & "<div class=""form-group"">" & vbNewLine)
            searchInputMSD.Append(gTab(7) & "<label class=""col-md-3 control-label"">" & vbNewLine)
            ' Because + binds tighter than &, cntMSD + 1 is added before the join, so the first
            ' row reads %MasterSearch_pageBase_str_SearchItem%1.
            searchInputMSD.Append(gTab(7) & "%MasterSearch_pageBase_str_SearchItem%" & cntMSD + 1)       '検索項目
            searchInputMSD.Append(gTab(7) & "</label>" & vbNewLine)
            searchInputMSD.Append(gTab(7) & "<label class=""col-md-3"">" & vbNewLine)
            searchInputMSD.Append(gTab(8) & "<select class=""form-control"" name=""selMSD" & cntMSD + 1 & """>" & vbNewLine)
            searchInputMSD.Append(gTab(8) & dispTagList)
            searchInputMSD.Append(gTab(8) & "</select>" & vbNewLine)
            searchInputMSD.Append(gTab(7) & "</label>" & vbNewLine)
            searchInputMSD.Append(gTab(7) & "<div class=""col-md-4"">" & vbNewLine)
            ' The posted text is HTML-encoded before it goes back into the value attribute.
            searchInputMSD.Append(gTab(8) & "<input class=""text ime_on form-control""  type=""text"" maxlength=""100"" size=""12"" name=""txtMSD" & cntMSD + 1 & """ value=""" & HttpUtility.HtmlEncode(Me("txtMSD" & cntMSD + 1)) & """>" & vbNewLine)
            searchInputMSD.Append(gTab(7) & "</div>" & vbNewLine)
            searchInputMSD.Append(gTab(6) & "</div>" & vbNewLine)

        Next

        ' The whole markup passes through tagRestore, after each label went through tagReplace and
        ' HTML encoding.
        Me.setReplace_Value("%SEARCH_INPUT_MSD%", clsWebCommon.tagRestore(searchInputMSD.ToString))
        Me.setReplace_Value("%HELP_INPUT_MSD%", "%Search_MSD_Help%")         '標準検索項目と左スインの位置を合わせるためダミー表示
    End Sub


    ''' <summary>
    ''' 検索用名刺区分
    ''' </summary>
    Protected Sub set_SearchKigawariFlg()
        Dim searchInputKigawari As New StringBuilder
        Dim Reset_Kigawari As String = ""
        ' One slot per radio, in the order All, not-Kigawari, Kigawari.
        Dim checked() As String = {"", "", ""}
        Dim selected As Integer = 0
        ' With no posted value, selected stays 0.
        If Not Me.Item("lKigawari").Equals("") Then selected = Integer.Parse(Me("lKigawari"))
        ' Adding one maps the radio values -1, 0 and 1 onto slots 0, 1 and 2; an empty post gives
        ' 0 + 1 = 1, the slot read by the value-0 radio.
        clsWebCommon.set_checked(selected + 1, checked)


        '管理者または統括本部
        If clsWebCommon.isKanri(Integer.Parse(Me._dc_loginADM("iCompetence"))) And (_dc_loginOGM(OGM.iKigawariFlg).Equals("1") Or _dc_loginOGM(OGM.sOrgaID).Equals("0")) Then
            searchInputKigawari.Append(gTab(6) & "<div class=""form-group"">" & vbNewLine)
            searchInputKigawari.Append(gTab(7) & "<label class=""col-md-3 control-label"">%MasterSearch_pageBase_str_KigawariMeishi%</label>" & vbNewLine)
            searchInputKigawari.Append(gTab(7) & "<div class=""col-md-9"">" & vbNewLine)
            searchInputKigawari.Append(gTab(8) & "<div class=""formbox-radio-inline"">" & vbNewLine)
            searchInputKigawari.Append(gTab(9) & "<label class=""label-radio"" for=""rdoKigawari1""><input type=""radio"" name=""lKigawari"" id=""rdoKigawari1"" value=""-1"" " & checked(0) & ">%MasterSearch_pageBase_str_All%</label>" & vbNewLine)
            searchInputKigawari.Append(gTab(9) & "<label class=""label-radio"" for=""rdoKigawari2""><input type=""radio"" name=""lKigawari"" id=""rdoKigawari2"" value=""0"" " & checked(1) & ">%MasterSearch_pageBase_str_NotKigawariData%</label>" & vbNewLine)
            searchInputKigawari.Append(gTab(9) & "<label class=""label-radio"" for=""rdoKigawari3""><input type=""radio"" name=""lKigawari"" id=""rdoKigawari3"" value=""1"" " & checked(2) & ">%MasterSearch_pageBase_str_KigawariData%</label>" & vbNewLine)
            searchInputKigawari.Append(gTab(8) & "</div>" & vbNewLine)
            searchInputKigawari.Append(gTab(7) & "</div>" & vbNewLine)
            searchInputKigawari.Append(gTab(6) & "</div>" & vbNewLine)
            ' The reset script checks the second radio (value 0), the same choice an empty post
            ' selects.
            Reset_Kigawari = "document.frm.lKigawari[1].checked=true;"
        Else
            ' Other users get a fixed 0 and an empty reset script, so they see no control for this
            ' filter.
            searchInputKigawari.Append("<input type=""hidden"" name=""lKigawari"" value=""0"">")
        End If

        Me.setReplace_Value("%SEARCH_INPUT_KIGAWARI%", searchInputKigawari.ToString)
        Me.setReplace_Value("%RESET_KIGAWARI%", Reset_Kigawari)
    End Sub

    Protected Overrides Function setBackFunction() As String
        ' Script call the page uses as its back action.
        Return "BackProc()"
    End Function

End Class
