' Builds the markup for one billing-user entry block at a given form index, plus the page-level
' JavaScript that goes with it. Nothing is rendered unless the login organization's iSeikyu flag
' is "1" and the settings value SAPUserSelectMode is "ON". The per-index element ids
' (txtGenkaCode_text, sGenkaCode, txtGenkaCodeMax, sSeikyuSyainNo, sSelectSeikyu,
' sSelectSeikyuButton) tie the markup to the lines appended to the ByRef
' changeSeikyu_DataSetScript and to the generated SeikyuChange calls. The script fragments are
' handed to setReplace_Value under five fixed placeholder keys on every call, whether or not the
' block was rendered.
Option Explicit On
Imports System.Web
Imports System.Web.HttpUtility
Imports Microsoft.VisualBasic

Partial Public Class Edit_InputApply
    Inherits Edit_PageBase

#Region "SAP入力フォーム"
    ''' <summary>
    ''' SAP入力フォームの作成
    ''' </summary>
    ''' <param name="dcMSD"></param>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function make_SAPInputForm(dcMSD As Dictionary(Of String, String), index As Integer, ByRef changeSeikyu_DataSetScript As String) As String
        ' The return value is only the block markup. changeSeikyu_DataSetScript is appended to and
        ' never reset, so a caller that passes the same string for several indexes collects
        ' assignment lines for all of them.
        Dim retHTML As String = ""
        Dim retBodyHTML As String = ""

        ' These script buffers stay empty when either switch is off, so their placeholders are
        ' then replaced with empty strings.
        Dim selectSeikyu As String = ""

        Dim selectSeikyuCheck As String = ""

        Dim seikyu_userSelect_mode As String = ""

        Dim insertJS As String = ""
        Dim getGenkaCodeJS As String = ""

        '**************************************************
        '請求選択（SAP用）
        If dc_loginOGM(OGM.iSeikyu).Equals("1") Then
            ' Both checks are exact, case-sensitive string comparisons, so a value such as "on"
            ' leaves the whole block and its scripts out.
            If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                '原価コード
                retBodyHTML += gTab(2) & "<div class=""form-group"">" & vbCrLf
                retBodyHTML += gTab(3) & "<label class=""col-md-3 control-label"" style=""text-align:left;"">原価コード：自動で表記される場合は操作不要です</label>" & vbCrLf
                retBodyHTML += gTab(3) & "<div class=""col-md-8"">" & vbCrLf
                retBodyHTML += gTab(4) & "<input type=""text"" class=""form-control"" maxlength=""4"" size=""50"" name=""txtGenkaCode_text"" id=""txtGenkaCode_text" & index & """ value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sGenkaCode", index)) & """ onInput=""InputRejectZenkaku(this)"">" & vbCrLf
                ' The hidden sGenkaCode must stay the first input after the text box, because the
                ' getGenkaCodeJS script finds it with $(this).next("input").
                retBodyHTML += gTab(4) & "<input type=""hidden"" name=""sGenkaCode"" id=""sGenkaCode" & index & """ value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sGenkaCode", index)) & """>" & vbCrLf
                ' With no stored cost code the max length is 5. Otherwise it is the length after
                ' HTML encoding: "1234" gives 4, but "&" counts as 5 because it becomes "&amp;".
                Dim genkaCodeLen As Integer = 5
                If HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sGenkaCode", index)).Length <> 0 Then
                    genkaCodeLen = HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sGenkaCode", index)).Length
                End If
                retBodyHTML += gTab(4) & "<INPUT TYPE=""hidden"" NAME=""txtGenkaCodeMax"" id=""txtGenkaCodeMax" & index & """ VALUE=""" & genkaCodeLen.ToString & """>"
                retBodyHTML += gTab(3) & "</div>" & vbCrLf
                retBodyHTML += gTab(2) & "</div>" & vbCrLf
                ' Each appended line is a JavaScript assignment with the HTML-encoded value inside
                ' single quotes, so the caller's script can set both cost-code fields of this
                ' index back to the stored value.
                changeSeikyu_DataSetScript += "document.getElementById(""txtGenkaCode_text" & index & """).value='" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sGenkaCode", index)) & "'" & vbCrLf
                changeSeikyu_DataSetScript += "document.getElementById(""sGenkaCode" & index & """).value='" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sGenkaCode", index)) & "'" & vbCrLf

                Dim sSelectSeikyu As String = ""
                '選択した請求先
                If browserData.ContainsKey("sSelectSeikyu") Then
                    sSelectSeikyu = HttpUtility.HtmlEncode(browserData.Item("sSelectSeikyu"))
                    Dim i() As String = sSelectSeikyu.Split(New Char() {","c})
                    If i.Length > 1 Then
                        If i.Length > index Then
                            sSelectSeikyu = i(index)
                        Else
                            sSelectSeikyu = ""
                        End If
                    End If
                Else
                    ' With no posted value, the display text comes from the stored record, so
                    ' dcMSD must contain sSeikyuSyainNo or Item throws. The three reserved codes
                    ' are shown as they are, and an empty number leaves the display blank.
                    If dcMSD.Item("sSeikyuSyainNo").Equals("XXXX") Then
                        '郵送納品
                        sSelectSeikyu = "XXXX"
                    ElseIf dcMSD.Item("sSeikyuSyainNo").Equals("YYYY") Then
                        '手入力
                        sSelectSeikyu = "YYYY"
                    ElseIf dcMSD.Item("sSeikyuSyainNo").Equals("ZZZZ") Then
                        '別の請求先
                        sSelectSeikyu = "ZZZZ"
                    Else
                        If Not dcMSD.Item("sSeikyuSyainNo").Equals("") Then
                            ' The user is looked up by the record's organization, billing code and
                            ' employee number, while the ADM checks below use the login
                            ' organization instead.
                            Dim objSAPUser As New clsDataTable(tblSAPUser.tableName)
                            Dim dcWhere As New Dictionary(Of String, String)
                            Dim dcResult As New Dictionary(Of String, String)

                            dcWhere.Add(tblSAPUser.sOrgaID, dcMSD(MSD.sOrgaID))
                            dcWhere.Add(tblSAPUser.sSeikyuCode, dcMSD(MSD.sSeikyuCode))
                            dcWhere.Add(tblSAPUser.sSyainNo, dcMSD(MSD.sSeikyuSyainNo))
                            objSAPUser.DBSelect(objSAPUser.createWhere(dcWhere))
                            If objSAPUser.TableValue.Rows.Count > 0 Then
                                dcResult = objSAPUser.getRow2dc()
                                ' Displays "number name" from the matched row, already
                                ' HTML-encoded for the attribute and the script line.
                                sSelectSeikyu = HttpUtility.HtmlEncode(dcResult(tblSAPUser.sSyainNo) & " " & dcResult(tblSAPUser.sName))

                                '管理者DBを参照する
                                Dim objADM As New clsDataTable(ADM.tableName)
                                Dim dcWhereADM As New Dictionary(Of String, String)
                                dcWhereADM.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                                dcWhereADM.Add(ADM.sSyainNo, dcMSD(MSD.sSeikyuSyainNo))
                                ' The name text is kept only when the employee number also counts
                                ' at least one ADM row in the login organization, and otherwise it
                                ' is cleared.
                                Dim i As Integer = objADM.DBSelectCount(objADM.createWhere(dcWhereADM))
                                If i > 0 Then
                                    '値を返す
                                Else
                                    sSelectSeikyu = ""
                                End If
                            Else
                                '管理者DBを参照する
                                Dim objADM As New clsDataTable(ADM.tableName)
                                Dim dcWhereADM As New Dictionary(Of String, String)
                                dcWhereADM.Add(ADM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                                dcWhereADM.Add(ADM.sSyainNo, dcMSD(MSD.sSeikyuSyainNo))
                                ' If the user table has no match, the bare employee number is
                                ' shown only when it exists in ADM for the login organization, and
                                ' otherwise the field is blank.
                                Dim i As Integer = objADM.DBSelectCount(objADM.createWhere(dcWhereADM))
                                If i > 0 Then
                                    sSelectSeikyu = HttpUtility.HtmlEncode(dcMSD(MSD.sSeikyuSyainNo))
                                Else
                                    sSelectSeikyu = ""
                                End If
                            End If
                        End If
                    End If
                End If
                retBodyHTML += gTab(2) & "<div class=""form-group"">" & vbCrLf
                retBodyHTML += gTab(2) & "<label class=""col-md-3 control-label"" style=""text-align:left;"">SAPユーザー氏名コード：自動で表記される場合は操作不要です</label>" & vbCrLf
                retBodyHTML += gTab(2) & "<div class=""col-md-8"">" & vbCrLf
                ' The hidden sSeikyuSyainNo carries the code that is posted, while sSelectSeikyu
                ' is only a readonly display text.
                retBodyHTML += gTab(2) & "<INPUT type=""hidden"" name=""sSeikyuSyainNo"" id=""sSeikyuSyainNo" & index & """ value=""" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sSeikyuSyainNo", index)) & """>" & vbCrLf
                retBodyHTML += gTab(2) & "<INPUT class=""form-control"" type=""text"" MAXLENGTH=""16"" SIZE=""30"" NAME=""sSelectSeikyu"" id=""sSelectSeikyu" & index & """VALUE=""" & sSelectSeikyu & """ readonly >" & vbCrLf
                ' The search button starts disabled. The generated SeikyuChange calls receive it
                ' as objSAPButton, and its onclick passes this index to clickSelectSeikyu.
                retBodyHTML += gTab(2) & "<input type=""button"" class=""btn btn-sub btn-SAPUser"" name=""sSelectSeikyuButton"" id=""sSelectSeikyuButton" & index & """ value=""検索"" onclick=""JavaScript:clickSelectSeikyu(" & index & ");"" disabled>" & vbCrLf
                retBodyHTML += gTab(2) & "</div>" & vbCrLf
                retBodyHTML += gTab(2) & "</div>" & vbCrLf
                changeSeikyu_DataSetScript += "document.getElementById(""sSeikyuSyainNo" & index & """).value='" & HttpUtility.HtmlEncode(backBrowserData(dcMSD, "sSeikyuSyainNo", index)) & "'" & vbCrLf
                ' sSelectSeikyu is already encoded wherever it came from data, so it is used here
                ' without encoding it again.
                changeSeikyu_DataSetScript += "document.getElementById(""sSelectSeikyu" & index & """).value='" & sSelectSeikyu & "'" & vbCrLf

                '請求選択JS取得
                selectSeikyu += "window.open('./SAPUserADM_Search.aspx?i=' + val + '&sOrgaID=" & dc_loginOGM(OGM.sOrgaID) & "&loginSyainNo=" & dc_loginADM(ADM.sSyainNo) & "&sSeikyuCode=' + $('[data-id=""sSeikyuCode' + val + '""]').val() + '&Token='+document.frm.Token.value, '', '');"
                ' With several forms, document.frm.txtGenkaCode_text is a collection, and values
                ' are copied to sGenkaCode by position, which assumes both collections have the
                ' same order. A single field has no numeric length, so it falls to the else
                ' branch.
                selectSeikyuCheck += "if(document.frm.txtGenkaCode_text.length > 1){" & vbCrLf
                selectSeikyuCheck += gTab(2) & "for (i = 0; i < document.frm.txtGenkaCode_text.length; i++) {" & vbCrLf
                selectSeikyuCheck += gTab(3) & "document.frm.sGenkaCode[i].value=document.frm.txtGenkaCode_text[i].value;" & vbCrLf
                selectSeikyuCheck += gTab(2) & "}" & vbCrLf
                selectSeikyuCheck += gTab(1) & "}else{" & vbCrLf
                selectSeikyuCheck += gTab(2) & "document.frm.sGenkaCode.value=document.frm.txtGenkaCode_text.value;" & vbCrLf
                selectSeikyuCheck += gTab(1) & "}" & vbCrLf

                '請求選択（開いている全ての請求フォームを更新する）

                insertJS += gTab(1) & "var chkCnt = new Array;" & vbCrLf

                ' With val given, only that form is refreshed. Otherwise the indexes of the forms
                ' with a non-empty sOrgaID are collected first.
                insertJS += gTab(1) & "if(val !== undefined){" & vbCrLf
                insertJS += gTab(3) & "var objSeikyu = document.querySelector('[data-id=""sSeikyuCode' + val + '""]');" & vbCrLf
                insertJS += gTab(3) & "var objGenkaCode = document.getElementById('txtGenkaCode_text' + val);" & vbCrLf
                insertJS += gTab(3) & "var objSeikyuTantoCode = document.getElementById('sSeikyuSyainNo' + val);" & vbCrLf
                insertJS += gTab(3) & "var objSeikyuTantoName = document.getElementById('sSelectSeikyu' + val);" & vbCrLf
                insertJS += gTab(3) & "var objGenkaCodeMax = document.getElementById('txtGenkaCodeMax' + val);" & vbCrLf
                insertJS += gTab(3) & "var objSAPButton = document.getElementById('sSelectSeikyuButton' + val);" & vbCrLf
                insertJS += gTab(3) & "SeikyuChange(objSeikyu,objGenkaCode,objSeikyuTantoCode,objSeikyuTantoName,objGenkaCodeMax,objSAPButton);" & vbCrLf
                insertJS += gTab(2) & "}else{" & vbCrLf
                insertJS += gTab(3) & "var arrFlg = true;" & vbCrLf
                ' A lone sOrgaID field has an undefined length, so arrFlg turns false and the
                ' fixed index-0 ids are used below. That form is refreshed even when its sOrgaID
                ' is empty, because chkCnt is not read in that branch.
                insertJS += gTab(3) & "if (document.frm.sOrgaID.length == undefined) {" & vbCrLf
                insertJS += gTab(4) & "arrFlg = false" & vbCrLf
                insertJS += gTab(4) & "if (document.frm.sOrgaID.value != """") {" & vbCrLf
                insertJS += gTab(5) & "chkCnt.push(0);" & vbCrLf
                insertJS += gTab(4) & "}" & vbCrLf
                insertJS += gTab(3) & "} else {" & vbCrLf
                ' Example: three forms whose sOrgaID values are "", "A1" and "B2" give chkCnt
                ' [1,2], so form 0 is skipped.
                insertJS += gTab(4) & "for (i = 0; i < document.frm.sOrgaID.length; i++) {" & vbCrLf
                insertJS += gTab(5) & "if (document.frm.sOrgaID[i].value != """") {" & vbCrLf
                insertJS += gTab(6) & "chkCnt.push(i);" & vbCrLf
                insertJS += gTab(5) & "}" & vbCrLf
                insertJS += gTab(4) & "}" & vbCrLf
                insertJS += gTab(3) & "}" & vbCrLf
                insertJS += gTab(3) & "if (arrFlg) {" & vbCrLf
                ' The id suffix is the collected index. So only the forms with a non-empty
                ' sOrgaID are refreshed.
                insertJS += gTab(3) & "for (i = 0; i < chkCnt.length; i++) {" & vbCrLf
                insertJS += gTab(4) & "var objSeikyu = document.querySelector('[data-id=""sSeikyuCode' + chkCnt[i] + '""]');" & vbCrLf
                insertJS += gTab(4) & "var objGenkaCode = document.getElementById('txtGenkaCode_text' + chkCnt[i]);" & vbCrLf
                insertJS += gTab(4) & "var objSeikyuTantoCode = document.getElementById('sSeikyuSyainNo' + chkCnt[i]);" & vbCrLf
                insertJS += gTab(4) & "var objSeikyuTantoName = document.getElementById('sSelectSeikyu' + chkCnt[i]);" & vbCrLf
                insertJS += gTab(4) & "var objGenkaCodeMax = document.getElementById('txtGenkaCodeMax' + chkCnt[i]);" & vbCrLf
                insertJS += gTab(4) & "var objSAPButton = document.getElementById('sSelectSeikyuButton' + chkCnt[i]);" & vbCrLf
                insertJS += gTab(4) & "SeikyuChange(objSeikyu,objGenkaCode,objSeikyuTantoCode,objSeikyuTantoName,objGenkaCodeMax,objSAPButton);" & vbCrLf
                insertJS += gTab(3) & "}" & vbCrLf
                insertJS += gTab(3) & "} else {" & vbCrLf
                insertJS += gTab(4) & "var objSeikyu = document.querySelector('[data-id=""sSeikyuCode0""]');" & vbCrLf
                insertJS += gTab(4) & "var objGenkaCode = document.getElementById('txtGenkaCode_text0');" & vbCrLf
                insertJS += gTab(4) & "var objSeikyuTantoCode = document.getElementById('sSeikyuSyainNo0');" & vbCrLf
                insertJS += gTab(4) & "var objSeikyuTantoName = document.getElementById('sSelectSeikyu0');" & vbCrLf
                insertJS += gTab(4) & "var objGenkaCodeMax = document.getElementById('txtGenkaCodeMax0');" & vbCrLf
                insertJS += gTab(4) & "var objSAPButton = document.getElementById('sSelectSeikyuButton0');" & vbCrLf
                insertJS += gTab(4) & "SeikyuChange(objSeikyu,objGenkaCode,objSeikyuTantoCode,objSeikyuTantoName,objGenkaCodeMax,objSAPButton);" & vbCrLf
                insertJS += gTab(3) & "}" & vbCrLf
                insertJS += gTab(2) & "}" & vbCrLf

                ' For every cost-code text box, the value is passed through escapeComma into the
                ' hidden field that follows it, and the box is then disabled. Disabled inputs are
                ' not submitted, so only the hidden sGenkaCode values are posted.
                getGenkaCodeJS += "$(""input[name='txtGenkaCode_text']"").each(function(){" & vbCrLf
                getGenkaCodeJS += gTab(1) & "var hiddenObj = $(this).next(""input"");" & vbCrLf
                getGenkaCodeJS += gTab(2) & "hiddenObj.val(escapeComma($(this).val()));" & vbCrLf
                getGenkaCodeJS += gTab(2) & "$(this).prop(""disabled"", true);" & vbCrLf
                getGenkaCodeJS += gTab(1) & "});" & vbCrLf

                ' The query string carries the current time to the second, so the script URL
                ' changes between requests and the browser does not reuse a cached copy.
                seikyu_userSelect_mode += "<script src=""../js/lorsara_seikyu.js?" & Format(Now, "yyyyMMddHHmmss") & """></script>"
            End If
        End If
        ' All five placeholders are registered on every call, so their markers are replaced with
        ' empty text when the block is not rendered.
        setReplace_Value("%GENKACODE_ESCAPE%", getGenkaCodeJS)
        setReplace_Value("%SELECT_SEIKYU_SCRIPT%", selectSeikyu)
        setReplace_Value("%CHANGE_SEIKYU_SCRIPT%", insertJS)
        setReplace_Value("%SELECTSEIKYUCHECKSCRIPT%", selectSeikyuCheck)
        setReplace_Value("%SAPUser_SeikyuJS%", seikyu_userSelect_mode)
        retHTML = retBodyHTML
        Return retHTML
    End Function
#End Region
End Class
