Option Explicit On
Imports System.Data.SqlClient
Public Class Haiso_Search
    Inherits MasterSearch_pageBase
    ''' <summary>
    ''' Each step only registers template placeholders. set_dispColumns emits hidden inputs that
    ''' contain the %...VALUE% placeholders, and setValue registers those placeholders afterwards.
    ''' </summary>
    Public Overrides Sub mainProc()
        CheckProductionSide(_dc_loginADM("sOrgaID"), Response)
        HTMLFileName = "Haiso_Search.html"

        replace_haisoColumn()

        EDI_Proc()  '追加20170710
        set_HaisoMax()

        setOrgaID()                                 '企業ID
        setBackURLPage()
        set_haisoType()
        set_dispColumns()
        setValue()

    End Sub

    Protected Sub setOrgaID()
        Dim sOrgaID As String = ""
        ' The organization ID is read from the request under the tblHaiso column name and is
        ' HTML-encoded before it goes into the template.
        sOrgaID = Me(tblHaiso.sOrgaID)
        clsLog.Debug("sOrgaID" & sOrgaID)
        '企業ID
        setReplace_Value("%ORGAIDVALUE%", Web.HttpUtility.HtmlEncode(sOrgaID))
    End Sub
    Protected Sub setValue()
        ' Each search criterion is echoed back HTML-encoded. This way a quote or angle bracket in
        ' the user's input cannot break out of the input's value attribute.
        setReplace_Value("%HAISOCODEVALUE%", Web.HttpUtility.HtmlEncode(Me("sHaisoCode")))
        setReplace_Value("%HAISONAMEVALUE%", Web.HttpUtility.HtmlEncode(Me("sHaisoName")))
        setReplace_Value("%SENDNAMEVALUE%", Web.HttpUtility.HtmlEncode(Me("sSendName")))
        setReplace_Value("%YUBINVALUE%", Web.HttpUtility.HtmlEncode(Me("sYubin")))
        setReplace_Value("%ADD1VALUE%", Web.HttpUtility.HtmlEncode(Me("sAdd1")))
        setReplace_Value("%ADD2VALUE%", Web.HttpUtility.HtmlEncode(Me("sAdd2")))
        setReplace_Value("%ADD3VALUE%", Web.HttpUtility.HtmlEncode(Me("sAdd3")))
        setReplace_Value("%TELVALUE%", Web.HttpUtility.HtmlEncode(Me("sTel")))
    End Sub
    ''' <summary>
    ''' EDID利用時の表示制御
    ''' </summary>
    Protected Sub EDI_Proc() '追加20170710
        ' EDI mode is enabled only by the exact string "ON". Any other setting, including an empty
        ' one, counts as off.
        Dim mode_EDI As Boolean = clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON")
        Dim noEDIStart = "", noEDIEnd = "", noEDIStart2 = "", noEDIEnd2 = ""
        Dim noEDIStart_js = "", noEDIEnd_js = ""
        ' Exactly one group of sections is hidden. With EDI on, the NOT_EDI markers become HTML
        ' and JavaScript comment delimiters. With EDI off, only the EDI markers become HTML
        ' comment delimiters. Every marker left unused is replaced with an empty string so it
        ' vanishes from the page.
        If mode_EDI Then
            noEDIStart = "<!-- "
            noEDIEnd = " -->"
            noEDIStart_js = "/* "
            noEDIEnd_js = " */"
        Else
            noEDIStart2 = "<!-- "
            noEDIEnd2 = " -->"
        End If
        setReplace_Value("%NOT_EDI_JS%", noEDIStart_js)
        setReplace_Value("%NOT_EDI_JE%", noEDIEnd_js)
        setReplace_Value("%NOT_EDI_S%", noEDIStart)
        setReplace_Value("%NOT_EDI_E%", noEDIEnd)
        setReplace_Value("%EDI_S%", noEDIStart2)
        setReplace_Value("%EDI_E%", noEDIEnd2)
    End Sub

    Protected Sub setBackURLPage()
        Dim value As String = "SelectOrga.aspx?md=3"
        setReplace_Value("%BACK_URL%", value)
    End Sub
    ''' <summary>
    ''' 配送種別の制御　20210827
    ''' </summary>
    Protected Sub set_haisoType()
        ' value stays empty, so the placeholder is simply removed, unless the organization's
        ' lHaisoType is "1" and SelectHaisoTypeOnHaisoMaster is "ON".
        Dim value As String = ""
        Dim targetTable = New clsDataTable(tableNameList.OGM, DBConnection)
        Dim sOrgaID As String = Me(ADM.sOrgaID)
        Dim sWhere As New Dictionary(Of String, String)
        Dim sData As New Dictionary(Of String, String)
        sWhere.Add(OGM.sOrgaID, sOrgaID)
        ' The OGM row for the requested organization is loaded. getRow2dc returns it as a
        ' column-to-value dictionary, and lHaisoType is read from that dictionary.
        targetTable.DBSelect(targetTable.createWhere(sWhere))
        sData = targetTable.getRow2dc
        If sData(OGM.lHaisoType).Equals("1") Then
            If clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON") Then
                value &= clsCommon.gTab(9) & "<div class=""form-group"">" & vbNewLine
                value &= clsCommon.gTab(8) & "<label class=""col-md-3 control-label"" for=""radius"">配送種別</label>" & vbNewLine
                value &= clsCommon.gTab(8) & "<div class=""col-md-9"">" & vbNewLine
                value &= clsCommon.gTab(7) & "<select id=""radius"" class=""form-control"" name=""lHaisoType"">" & vbNewLine
                Dim HaisoTypeName As New List(Of String)
                Dim HaisoType As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr)
                ' When no names are configured, three localized placeholders are used. Otherwise
                ' the setting is a comma-separated list, and each entry becomes one option, in the
                ' order given.
                If HaisoType.Equals("") Then
                    HaisoTypeName.Add("%Edit_str_DeliveryNormal%")
                    HaisoTypeName.Add("%Edit_str_DeliveryUrgent%")
                    HaisoTypeName.Add("%Edit_str_DeliveryExpress%")
                Else
                    Dim HaisoTypeArray() = Split(HaisoType, ",")
                    For Each Haibetsu In HaisoTypeArray
                        HaisoTypeName.Add(Haibetsu)
                    Next
                End If
                ' Option values are positional indices, not stored codes. For example, the setting
                ' "A,B" yields the options "" (not specified), "0" for A and "1" for B, and a
                ' request lHaisoType of "1" marks B as selected.
                Dim idx As Integer = 0
                Dim inputHaisoType As String = Web.HttpUtility.HtmlEncode(Me("lHaisoType"))
                Dim tempValue As String = ""
                For Each HaibetsuName In HaisoTypeName
                    If inputHaisoType.Equals(idx.ToString) Then
                        tempValue = "selected"
                    Else
                        tempValue = ""
                    End If
                    ' The "not specified" option with an empty value is written once, before the
                    ' first indexed option, so a search can leave the delivery type out.
                    If idx = 0 Then
                        value &= clsCommon.gTab(6) & "<OPTION value="""" " & tempValue & "  >（指定しない）</OPTION>" & vbNewLine
                    End If
                    value &= clsCommon.gTab(6) & "<OPTION value=""" & idx.ToString & """  " & tempValue & "  >" & HaibetsuName & "</OPTION>" & vbNewLine
                    idx += 1
                Next
                value &= clsCommon.gTab(7) & "</select>" & vbNewLine
                value &= clsCommon.gTab(8) & "</div>" & vbNewLine
                value &= clsCommon.gTab(9) & "</div>" & vbNewLine
            End If
        End If
        setReplace_Value("%HAISOTYPE_Search%", value)
    End Sub '<--- 追加 20210927

    ''' <summary>
    ''' 運賃区分による項目制御　20221117
    ''' </summary>
    Protected Sub set_dispColumns()
        Dim s_haisoName As String = ""
        Dim e_haisoName As String = ""
        Dim s_sendName As String = ""
        Dim e_sendName As String = ""
        Dim s_Yubin As String = ""
        Dim e_Yubin As String = ""
        Dim s_address1 As String = ""
        Dim e_address1 As String = ""
        Dim s_address2 As String = ""
        Dim e_address2 As String = ""
        Dim s_address3 As String = ""
        Dim e_address3 As String = ""
        Dim s_tel As String = ""
        Dim e_tel As String = ""
        Dim hidden_haisoName As String = ""
        Dim hidden_sendName As String = ""
        Dim hidden_Yubin As String = ""
        Dim hidden_address1 As String = ""
        Dim hidden_address2 As String = ""
        Dim hidden_address3 As String = ""
        Dim hidden_tel As String = ""
        ' Splitting an empty setting gives a one-element array holding "", so zenbuInclude is True
        ' and all seven columns stay visible. For example, "sTel,sAdd1" keeps only the phone and
        ' address1 fields and hides the other five.
        Dim includeColumns = Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoMasterDispColumn), ",")
        Dim zenbuInclude As Boolean = IIf(includeColumns.Count = 1 AndAlso includeColumns(0) = "", True, False)
        If zenbuInclude Or includeColumns.Contains("sHaisoName") Then
        Else
            ' A hidden column's template block is wrapped in HTML comment markers. A hidden input
            ' with the same field name and value placeholder is added, so the column's current
            ' search value still posts with the form.
            s_haisoName = "<!--"
            e_haisoName = "-->"
            hidden_haisoName = "<input type=""hidden"" name=""sHaisoName"" value=""%HAISONAMEVALUE%"">"
        End If
        If zenbuInclude Or includeColumns.Contains("sSendName") Then
        Else
            s_sendName = "<!--"
            e_sendName = "-->"
            hidden_sendName = "<input type=""hidden"" name=""sSendName"" value=""%SENDNAMEVALUE%"">"
        End If
        If zenbuInclude Or includeColumns.Contains("sYubin") Then
        Else
            s_Yubin = "<!--"
            e_Yubin = "-->"
            hidden_Yubin = "<input type=""hidden"" name=""sYubin"" value=""%YUBINVALUE%"">"
        End If
        If zenbuInclude Or includeColumns.Contains("sAdd1") Then
        Else
            s_address1 = "<!--"
            e_address1 = "-->"
            hidden_address1 = "<input type=""hidden"" name=""sAdd1"" value=""%ADD1VALUE%"">"
        End If
        If zenbuInclude Or includeColumns.Contains("sAdd2") Then
        Else
            s_address2 = "<!--"
            e_address2 = "-->"
            hidden_address2 = "<input type=""hidden"" name=""sAdd2"" value=""%ADD2VALUE%"">"
        End If
        If zenbuInclude Or includeColumns.Contains("sAdd3") Then
        Else
            s_address3 = "<!--"
            e_address3 = "-->"
            hidden_address3 = "<input type=""hidden"" name=""sAdd3"" value=""%ADD3VALUE%"">"
        End If
        If zenbuInclude Or includeColumns.Contains("sTel") Then
        Else
            s_tel = "<!--"
            e_tel = "-->"
            hidden_tel = "<input type=""hidden"" name=""sTel"" value=""%TELVALUE%"">"
        End If
        ' Every marker is registered in every case. Visible columns receive empty strings, so
        ' their markers disappear from the rendered template.
        setReplace_Value("%S_haisoName%", s_haisoName)
        setReplace_Value("%E_haisoName%", e_haisoName)
        setReplace_Value("%S_sendName%", s_sendName)
        setReplace_Value("%E_sendName%", e_sendName)
        setReplace_Value("%S_Yubin%", s_Yubin)
        setReplace_Value("%E_Yubin%", e_Yubin)
        setReplace_Value("%S_address1%", s_address1)
        setReplace_Value("%E_address1%", e_address1)
        setReplace_Value("%S_address2%", s_address2)
        setReplace_Value("%E_address2%", e_address2)
        setReplace_Value("%S_address3%", s_address3)
        setReplace_Value("%E_address3%", e_address3)
        setReplace_Value("%S_tel%", s_tel)
        setReplace_Value("%E_tel%", e_tel)
        setReplace_Value("%hidden_haisoName%", hidden_haisoName)
        setReplace_Value("%hidden_sendName%", hidden_sendName)
        setReplace_Value("%hidden_Yubin%", hidden_Yubin)
        setReplace_Value("%hidden_address1%", hidden_address1)
        setReplace_Value("%hidden_address2%", hidden_address2)
        setReplace_Value("%hidden_address3%", hidden_address3)
        setReplace_Value("%hidden_tel%", hidden_tel)
    End Sub
End Class
