''' <summary>
''' Builds the order-history search form by filling placeholders in the RRK_Search.html template
''' with HTML fragments, client-side validation snippets and the values the user last submitted.
''' mainProc is the entry point. It names the template, then calls one builder per form section.
''' Most builders read a switch from clsSettingXML and then either emit markup or emit comment
''' markers that hide a section of the template. Login data in dc_loginOGM and dc_loginADM decides
''' which fields a user may edit and which are pinned to their own values. Many fragments embed
''' further placeholders, such as %ORGAIDVALUE% or %sortchecked2%, which set_backValue supplies at
''' the end of mainProc.
''' </summary>
Public Class RRK_Search
    Inherits MasterSearch_pageBase

    Sub New()
    End Sub

    ''' <summary>
    ''' Calls the section builders in a fixed sequence and ends with set_backValue. That last call
    ''' supplies the values for placeholders such as %ORGAIDVALUE%, %SYAINNOVALUE% and the
    ''' radio-check markers that the earlier builders leave inside their fragments.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "RRK_Search.html"

        set_focus()

        set_Orga()
        set_orderDate()
        sel_OrderDate()
        set_backurl()

        set_LastPrintDate()

        set_SearchDataMSD()
        set_ippanRRK()
        ' set_maxLen supplies %SYAINNO_LENGTH%, which set_ippanRRK, called just before it, embeds
        ' in both the employee-number input and its validation snippet.
        set_maxLen()
        set_state()

        set_SearchKigawariFlg()

        ' On the isMobile layout the %EXP_VISIBLE_S% and %EXP_VISIBLE_E% pair wraps that template
        ' section in an HTML comment so it is not rendered. On any other layout both markers are
        ' empty and the section shows.
        If Me.isMobile = True Then
            Me.setReplace_Value("%EXP_VISIBLE_S%", "<!--")
            Me.setReplace_Value("%EXP_VISIBLE_E%", "-->")
        Else
            Me.setReplace_Value("%EXP_VISIBLE_S%", "")
            Me.setReplace_Value("%EXP_VISIBLE_E%", "")

        End If

        ' set_DeliveryRecord only toggles the section's visibility. The %deliveryrecordcheckedN%
        ' radio markers inside it are filled by set_backValue from the submitted iDeliveryRecord.
        set_DeliveryRecord()

        set_HiyoFutan()


        set_KyotenCode()


        ' The builders from here to set_OrderBiko each test their own Rireki_Search... setting for
        ' exactly "1". When it is off they replace their placeholders with empty strings, so the
        ' field disappears rather than being commented out.
        set_MoskmNum()
        set_HaisoLimitDate()
        sel_HaisoLimitDate()
        set_UketsukeTanto()

        set_HaisoType()
        set_TempFile()
        set_SentakuParts()
        set_OrderBiko()


        ' set_Sort emits the optional sort radios with their %sortchecked2% and %sortchecked6%
        ' markers still unresolved; set_backValue fills those markers later under the same
        ' settings.
        set_Sort()

        set_BikoHacchu()


        ' By default the markers wrap the %SHINSEISYAINNO_S%/%SHINSEISYAINNO_E% section in an HTML
        ' comment. Only the exact value ON for RirekiShinseiSyainNo clears them, which is the same
        ' test set_backValue uses before filling %SHINSEISYAINNOVALUE%.
        Dim sSS As String = "<!--"
        Dim sSE As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiShinseiSyainNo).Equals("ON") Then
            sSS = ""
            sSE = ""
        End If

        Me.setReplace_Value("%SHINSEISYAINNO_S%", sSS)
        Me.setReplace_Value("%SHINSEISYAINNO_E%", sSE)

        Me.set_backValue()

    End Sub

    ''' <summary>
    ''' Chooses the on-load focus script. A login whose organization ID is "0" starts in the sOrgaID
    ''' field, which set_Orga renders as an editable input only for that login. Any other login
    ''' starts in the order-number field.
    ''' </summary>
    Protected Sub set_focus()
        Dim sFocus As String = ""
        If Me.dc_loginOGM.Item(OGM.sOrgaID).Equals("0") Then

            sFocus = "document.frm.sOrgaID.focus();"
        Else
            sFocus = "document.frm.sOrderNo.focus();"
        End If

        Me.setReplace_Value("%LOADSETFOCUS%", sFocus)
    End Sub

    ''' <summary>
    ''' Builds the organization criterion in one of two forms, depending on whether the login
    ''' organization ID is "0". It fills four placeholders: the validation snippet, the input
    ''' markup, the organization sort radio, and a JavaScript comment prefix used when that sort
    ''' option is absent.
    ''' </summary>
    Protected Sub set_Orga()
        Dim sOrgaID As String = ""
        Dim sScript As String = ""
        Dim sOrgaRadio As String = ""
        Dim sSortClear As String = ""


        If Me.dc_loginOGM.Item(OGM.sOrgaID).Equals("0") Then


            ' The snippet is spliced into a chain of client-side checks. Each step runs only while
            ' rtn is still true, so the first failing field stops the later checks. The limit of
            ' 16 matches the maxlength of the sOrgaID text box below.
            sScript = sScript & clsCommon.gTab(0) & "if ( rtn )" & vbCrLf

            sScript = sScript & clsCommon.gTab(0) & "{" & vbCrLf
            sScript = sScript & clsCommon.gTab(1) & "rtn = InputStrAlNumChk( document.frm.sOrgaID, ""%RRK_str_OrgaID%"", 16);" & vbCrLf
            sScript = sScript & clsCommon.gTab(0) & "}" & vbCrLf

            ' Two form rows are built. The first holds the list from clsWebCommon.makeOrgaList,
            ' which receives the submitted organization ID and the page's DB connection. The
            ' second holds a free-text ID box of up to 16 characters, filled from %ORGAIDVALUE%.
            sOrgaID = sOrgaID & clsCommon.gTab(5) & "<div class=""form-group"">" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(6) & "<label class=""col-md-3 control-label"">%RRK_str_OrgaID%</label>" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(6) & "<div class=""col-md-9"">" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(7) & clsWebCommon.makeOrgaList(True, Me.Item(RRK_EX.sOrgaID), Me.DBConnection, 0) & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(6) & "</div>" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(5) & "</div>" & vbCrLf

            sOrgaID = sOrgaID & clsCommon.gTab(5) & "<div class=""form-group"">" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(6) & "<label class=""col-md-3 control-label""></label>" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(6) & "<div class=""col-md-9"">" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(7) & "<input type=""text"" class=""form-control ime_off"" maxlength=""16"" name=""sOrgaID"" value=""%ORGAIDVALUE%""onFocus=""JavaScript:OrgaIDTextOnProc();"">" & vbCrLf
            ' The exclude checkbox is emitted only when RirekiExceptOrgaID is ON. set_backValue
            ' checks the same key before filling %EXCEPTORGAIDCHECK%, so the placeholder and its
            ' value always appear together.
            If clsSettingXML._dcXMLValue(ConfigKeys.RirekiExceptOrgaID).Equals("ON") Then
                sOrgaID = sOrgaID & clsCommon.gTab(7) & "<input type=""checkbox"" name=""chkExceptOrgaID"" id=""chkExceptOrgaID"" value=""1"" %EXCEPTORGAIDCHECK%> 除く" & vbCrLf
            End If
            sOrgaID = sOrgaID & clsCommon.gTab(6) & "</div>" & vbCrLf
            sOrgaID = sOrgaID & clsCommon.gTab(5) & "</div>" & vbCrLf

            ' Sort option 3 is offered only to this login. set_backValue likewise fills
            ' %sortchecked3% only when the login organization is "0".
            sOrgaRadio = sOrgaRadio & "<label class=""label-radio"" for=""rdoSort3""><input type=""radio"" name=""rdoSort"" id=""rdoSort3"" value=""3"" %sortchecked3%>%RRK_str_OrgaID%</label>"


        Else
            ' Any other login cannot choose an organization. A hidden field submits the login's
            ' own organization ID, and no validation snippet or sort radio is produced.
            ' %OrgaSortClear% becomes "//", which turns whatever template JavaScript follows it on
            ' that line into a comment.
            sOrgaID = sOrgaID & "<input type=""hidden"" name=""sOrgaID"" value=""" & Me.dc_loginOGM.Item(OGM.sOrgaID) & """>"
            sSortClear = "//"
        End If

        Me.setReplace_Value("%ORGACHECK%", sScript)
        Me.setReplace_Value("%ORGAIDINPUT%", sOrgaID)
        Me.setReplace_Value("%ORGACHECKED%", sOrgaRadio)
        Me.setReplace_Value("%OrgaSortClear%", sSortClear)

    End Sub

    ''' <summary>
    ''' Builds the order-date range inputs. A non-empty RirekiOrderDateAddTime setting adds hour and
    ''' minute selects through set_OrderDateTime. Two other settings can pre-fill the range when the
    ''' page is first shown.
    ''' </summary>
    Protected Sub set_orderDate()
        Dim bTime As Boolean = False
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiOrderDateAddTime) <> "" Then
            bTime = True
        End If

        ' These are plain request keys. They must match the input names generated below and the
        ' names that sel_OrderDate's script selects.
        Dim sDateS As String = Me.Item("selOrderDateS")
        Dim sDateE As String = Me.Item("selOrderDateE")

        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiOrderDateSetToday).Equals("ON") Then
            ' Defaults apply only to a request that is not a postback (bPost False) and has both
            ' ends blank, so a user who clears both dates and submits keeps them blank. With
            ' SetToday ON the range runs from yesterday to today; for example, opened on the 10th,
            ' it covers the 9th to the 10th.
            If sDateS = "" And sDateE = "" And bPost = False Then
                Dim tmpDate As DateTime = DateTime.Now()
                sDateS = tmpDate.AddDays(-1).ToString("yyyy/MM/dd")
                sDateE = tmpDate.ToString("yyyy/MM/dd")
            End If
        End If

        ' The SetToday block above has already filled both dates when it is ON, so this
        ' month-start default takes effect only without it. For example, opened on the 10th, the
        ' range runs from the 1st to the 10th of the current month.
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiOrderDateSetDay1ToToday).Equals("ON") Then
            If sDateS = "" And sDateE = "" And bPost = False Then
                Dim tmpDate As DateTime = DateTime.Now()
                Dim beforeDate As New DateTime(tmpDate.Year, tmpDate.Month, 1)
                sDateS = beforeDate.ToString("yyyy/MM/dd")
                sDateE = tmpDate.ToString("yyyy/MM/dd")
            End If
        End If


        ' Encoding happens after the defaults are set, so both request text and generated dates
        ' are escaped before they go inside value="..." attributes.
        sDateS = System.Web.HttpUtility.HtmlEncode(sDateS)
        sDateE = System.Web.HttpUtility.HtmlEncode(sDateE)

        Dim sScript As String = ""
        Dim sOrderDate As String = ""

        ' The isMobile layout uses unlabelled native date inputs with no calendar icon and no time
        ' selects, even when bTime is set.
        If Me.isMobile Then
            sOrderDate &= clsCommon.gTab(0) & "<div class=""form-group"" id=""group-type-date"">" + vbCrLf
            sOrderDate &= clsCommon.gTab(1) & "<div class=""col-md-9"">" + vbCrLf
            sOrderDate &= clsCommon.gTab(2) & "<div class=""input-date-range"">" + vbCrLf
            sOrderDate &= clsCommon.gTab(3) & "<input type=""date"" class=""form-control"" name=""selOrderDateS"" value=""" & sDateS & """/>"
            sOrderDate &= clsCommon.gTab(3) & "<span>～</span>" + vbCrLf
            sOrderDate &= clsCommon.gTab(3) & "<input type=""date"" class=""form-control"" name=""selOrderDateE"" value=""" & sDateE & """/>"
            sOrderDate &= clsCommon.gTab(2) & "</div>" + vbCrLf
            sOrderDate &= clsCommon.gTab(1) & "</div>" + vbCrLf
            sOrderDate &= clsCommon.gTab(0) & "</div>" + vbCrLf
        Else
            ' Layout for when isMobile is off: a labelled row with a calendar-icon wrapper around
            ' each end of the range.
            sOrderDate &= clsCommon.gTab(0) & "<div class=""form-group"" id=""group-datepicker"">" & vbCrLf
            sOrderDate &= clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%RRK_str_OrderDate%</label>" & vbCrLf

            sOrderDate &= clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
            sOrderDate &= clsCommon.gTab(2) & "<div class=""input-date-range"">" & vbCrLf
            sOrderDate &= clsCommon.gTab(3) & "<div class=""has-feedback"">" & vbCrLf
            ' Even outside the isMobile layout, isMobileDevice() switches each end to a native
            ' date input without the datepicker class. The icon and the time selects are still
            ' added.
            If isMobileDevice() Then
                sOrderDate &= clsCommon.gTab(4) & "<input type=""date"" id=""input-completion-date"" name=""selOrderDateS"" value=""" & sDateS & """> " & vbCrLf
            Else
                ' With time selects, the input takes the extra shortdate class, paired with the
                ' form-control-feedback-shortdate icon wrapper below instead of
                ' form-control-feedback.
                If bTime = True Then
                    sOrderDate &= clsCommon.gTab(4) & "<input type=""text"" name=""selOrderDateS"" class=""form-control datepicker shortdate""  autocomplete=""off"" value=""" & sDateS & """>" & vbCrLf
                Else
                    sOrderDate &= clsCommon.gTab(4) & "<input type=""text"" name=""selOrderDateS"" class=""form-control datepicker""  autocomplete=""off"" value=""" & sDateS & """>" & vbCrLf
                End If
            End If
            If bTime = True Then
                sOrderDate &= clsCommon.gTab(4) & "<div class=""form-control-feedback-shortdate""><span class=""icon-calendar""></span></div>" & vbCrLf
            Else
                sOrderDate &= clsCommon.gTab(4) & "<div class=""form-control-feedback""><span class=""icon-calendar""></span></div>" & vbCrLf
            End If
            If bTime = True Then
                ' Start side. Argument 0 makes set_OrderDateTime take its fallback time from the
                ' first comma-separated part of RirekiOrderDateAddTime.
                sOrderDate &= Me.set_OrderDateTime("selHourS", "selMinuteS", 0)
            End If
            sOrderDate &= clsCommon.gTab(3) & "</div>" & vbCrLf

            Dim iStartYear As Integer = Val(Format(Now(), "yyyy"))
            iStartYear = iStartYear - 5 + 1

            sOrderDate &= clsCommon.gTab(3) & "<span>～</span>" & vbCrLf
            sOrderDate &= clsCommon.gTab(3) & "<div class=""has-feedback"">" & vbCrLf
            If isMobileDevice() Then
                sOrderDate &= clsCommon.gTab(4) & "<input type=""date"" id=""input-completion-date"" name=""selOrderDateE"" value=""" & sDateE & """> " & vbCrLf
            Else
                If bTime = True Then
                    sOrderDate &= clsCommon.gTab(4) & "<input type=""text"" name=""selOrderDateE"" class=""form-control datepicker shortdate"" autocomplete=""off"" value=""" & sDateE & """>" & vbCrLf
                Else
                    sOrderDate &= clsCommon.gTab(4) & "<input type=""text"" name=""selOrderDateE"" class=""form-control datepicker"" autocomplete=""off"" value=""" & sDateE & """>" & vbCrLf
                End If
            End If
            If bTime = True Then
                sOrderDate &= clsCommon.gTab(4) & "<div class=""form-control-feedback-shortdate""><span class=""icon-calendar""></span></div>" & vbCrLf
            Else
                sOrderDate &= clsCommon.gTab(4) & "<div class=""form-control-feedback""><span class=""icon-calendar""></span></div>" & vbCrLf
            End If
            If bTime = True Then
                ' End side. Argument 1 selects the second part of the setting for the fallback
                ' time.
                sOrderDate &= Me.set_OrderDateTime("selHourE", "selMinuteE", 1)
            End If
            sOrderDate &= clsCommon.gTab(3) & "</div>" & vbCrLf

            sOrderDate &= clsCommon.gTab(2) & "</div>" & vbCrLf
            sOrderDate &= clsCommon.gTab(1) & "</div>" & vbCrLf
            sOrderDate &= clsCommon.gTab(0) & "</div>" & vbCrLf
        End If

        Me.setReplace_Value("%ORDERDATE_SCRIPT%", sScript)
        Me.setReplace_Value("%ORDERDATE%", sOrderDate)

    End Sub

    Protected Sub set_LastPrintDate()
        Dim sScript As String = ""
        Dim sS As String = "/*"
        Dim sE As String = "*/"
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchLastPrintDate).Equals("ON") AndAlso Me.dc_loginADM.Item(ADM.iCompetence).Equals("3") Then
            sS = ""
            sE = ""
            ' Same row structure as the order-date range, but always datepicker text inputs, with
            ' no native-date or time-select variants. The submitted values are HTML-encoded
            ' inline.
            sScript &= clsCommon.gTab(0) & "<div class=""form-group"" id=""group-datepicker"">" & vbCrLf
            sScript &= clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%RRK_str_MakeDate%</label>" & vbCrLf

            sScript &= clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
            sScript &= clsCommon.gTab(2) & "<div class=""input-date-range"">" & vbCrLf
            sScript &= clsCommon.gTab(3) & "<div class=""has-feedback"">" & vbCrLf
            sScript &= clsCommon.gTab(4) & "<input type=""text"" name=""selLastPrintDateS"" class=""form-control datepicker""  autocomplete=""off"" value=""" & System.Web.HttpUtility.HtmlEncode(Me.Item("selLastPrintDateS")) & """>" & vbCrLf
            sScript &= clsCommon.gTab(4) & "<div class=""form-control-feedback""><span class=""icon-calendar""></span></div>" & vbCrLf
            sScript &= clsCommon.gTab(3) & "</div>" & vbCrLf
            sScript &= clsCommon.gTab(3) & "<span>～</span>" & vbCrLf
            sScript &= clsCommon.gTab(3) & "<div class=""has-feedback"">" & vbCrLf
            sScript &= clsCommon.gTab(4) & "<input type=""text"" name=""selLastPrintDateE"" class=""form-control datepicker"" autocomplete=""off"" value=""" & System.Web.HttpUtility.HtmlEncode(Me.Item("selLastPrintDateE")) & """>" & vbCrLf
            sScript &= clsCommon.gTab(4) & "<div class=""form-control-feedback""><span class=""icon-calendar""></span></div>" & vbCrLf
            sScript &= clsCommon.gTab(3) & "</div>" & vbCrLf
            sScript &= clsCommon.gTab(2) & "</div>" & vbCrLf
            sScript &= clsCommon.gTab(1) & "</div>" & vbCrLf
            sScript &= clsCommon.gTab(0) & "</div>" & vbCrLf
        End If

        Me.setReplace_Value("%LASTPRINTDATE%", sScript)
        Me.setReplace_Value("%LastPrintDate_S%", sS)
        Me.setReplace_Value("%LastPrintDate_E%", sE)
    End Sub

    ''' <summary>
    ''' Returns two select boxes, hours 00-23 and minutes 00-59, named by sHour and sMinute, with
    ''' the submitted values preselected. A missing value falls back to RirekiOrderDateAddTime, read
    ''' as start,end with each part in hour:minute form. For example, a setting of 09:00,18:30 gives
    ''' 09 and 00 when iStart is 0, and 18 and 30 for any other iStart.
    ''' </summary>
    Protected Function set_OrderDateTime(ByVal sHour As String, ByVal sMinute As String, ByVal iStart As Integer) As String
        Dim sHtml As String = ""
        Dim iHour As String = Me.Item(sHour)
        Dim iMin As String = Me.Item(sMinute)

        ' The setting must contain a comma, and each used part must contain a colon. Index 1 of
        ' both arrays is read without a length check.
        Dim sStartEnd As String() = clsSettingXML._dcXMLValue(ConfigKeys.RirekiOrderDateAddTime).Split(",")
        Dim sDate As String()
        If iStart = 0 Then
            sDate = sStartEnd(0).Split(":")
        Else
            sDate = sStartEnd(1).Split(":")
        End If

        ' The fallback applies to each box separately, so a submitted hour with a blank minute
        ' keeps the hour and takes only the minute from the setting.
        If iHour = "" Then
            iHour = sDate(0)
        End If
        If iMin = "" Then
            iMin = sDate(1)
        End If

        sHtml = sHtml & clsCommon.gTab(4) & "<select name=""" & sHour & """ class=""form-control time"">" & vbCrLf
        ' CInt turns the chosen hour into a number, so "09" matches i = 9. A value that is not
        ' numeric raises an exception here. Option values and labels are zero-padded by Format(i,
        ' "00").
        For i = 0 To 23
            sHtml = sHtml & clsCommon.gTab(5) & "<Option value=""" & Format(i, "00") & """" &
                IIf(CInt(iHour) = i, " selected", "") &
                ">" & Format(i, "00") & "</Option>" &
                vbCrLf
        Next
        sHtml = sHtml & clsCommon.gTab(4) & "</select>" & vbCrLf

        sHtml = sHtml & clsCommon.gTab(4) & "<select name=""" & sMinute & """ class=""form-control time"">" & vbCrLf
        ' Same matching for minutes. For example, a fallback of "30" selects the option whose
        ' value is "30".
        For i = 0 To 59
            sHtml = sHtml & clsCommon.gTab(5) & "<Option value=""" & Format(i, "00") & """" &
                IIf(CInt(iMin) = i, " selected", "") &
                ">" & Format(i, "00") & "</Option>" &
                vbCrLf
        Next
        sHtml = sHtml & clsCommon.gTab(4) & "</select>" & vbCrLf

        set_OrderDateTime = sHtml
    End Function


    ''' <summary>
    ''' Emits browser script for %ORDERDATE_INI% that fills empty order-date datepickers. The value
    ''' OFF, an unknown value and an empty setting all leave the placeholder empty. The blank test
    ''' uses the submitted values, not the defaults set_orderDate may have added, so both mechanisms
    ''' can be active together.
    ''' </summary>
    Protected Sub sel_OrderDate()
        Dim sScript As String = String.Empty

        If clsSettingXML._dcXMLValue(ConfigKeys.OrderDateIni).Equals("OFF") Then
            Me.setReplace_Value("%ORDERDATE_INI%", sScript)
        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.OrderDateIni).Equals("Type1") Then
            sScript &= clsCommon.gTab(0) & vbCrLf
            sScript &= clsCommon.gTab(3) & "try{" & vbCrLf
            ' Only fields submitted blank get the setDate call, so a date the user entered
            ' survives redisplay.
            If Me.Item("selOrderDateS") = "" Then
                sScript &= clsCommon.gTab(4) & "$(""*[name=selOrderDateS]"").datepicker(""setDate"", ""today"");" & vbCrLf
            End If
            If Me.Item("selOrderDateE") = "" Then
                sScript &= clsCommon.gTab(4) & "$(""*[name=selOrderDateE]"").datepicker(""setDate"", ""today"");" & vbCrLf
            End If
            sScript &= clsCommon.gTab(3) & "}" & vbCrLf
            ' The empty catch lets the rest of the page script continue if a datepicker call
            ' throws.
            sScript &= clsCommon.gTab(3) & "catch(e){" & vbCrLf
            sScript &= clsCommon.gTab(3) & "}" & vbCrLf
            Me.setReplace_Value("%ORDERDATE_INI%", sScript)
        ElseIf clsSettingXML._dcXMLValue(ConfigKeys.OrderDateIni).Equals("Type2") Then

            sScript &= clsCommon.gTab(0) & vbCrLf
            ' Type2 builds the first day of the current month as text in yyyy/MM/dd form. For
            ' example, month 3 becomes "3", is padded to "03", and gives the year followed by
            ' /03/01. Months 10-12 already have two digits and are used as they are.
            sScript &= clsCommon.gTab(3) & "var NowDate=new Date();" & vbCrLf
            sScript &= clsCommon.gTab(3) & "var NowYear=NowDate.getFullYear();" & vbCrLf
            sScript &= clsCommon.gTab(3) & "var NowMonth=NowDate.getMonth()+1;" & vbCrLf
            sScript &= clsCommon.gTab(3) & "var strFirstDate = NowYear;" & vbCrLf
            ' Appending an empty string turns the month number into a string, so its length can be
            ' tested for padding.
            sScript &= clsCommon.gTab(3) & "NowMonth += """";" & vbCrLf
            sScript &= clsCommon.gTab(3) & "if(NowMonth.length != 2){" & vbCrLf
            sScript &= clsCommon.gTab(4) & "strFirstDate = strFirstDate + ""/"" + ""0"" + NowMonth;" & vbCrLf
            sScript &= clsCommon.gTab(3) & "}" & vbCrLf
            sScript &= clsCommon.gTab(3) & "else{" & vbCrLf
            sScript &= clsCommon.gTab(4) & "strFirstDate = strFirstDate + ""/"" + NowMonth;" & vbCrLf
            sScript &= clsCommon.gTab(3) & "}" & vbCrLf
            sScript &= clsCommon.gTab(4) & "strFirstDate = strFirstDate + ""/"" + ""01""" & vbCrLf
            sScript &= clsCommon.gTab(3) & "try{" & vbCrLf
            If Me.Item("selOrderDateS") = String.Empty Then
                sScript &= clsCommon.gTab(4) & "$(""*[name=selOrderDateS]"").datepicker(""setDate"", strFirstDate);" & vbCrLf
            End If
            If Me.Item("selOrderDateE") = String.Empty Then
                sScript &= clsCommon.gTab(4) & "$(""*[name=selOrderDateE]"").datepicker(""setDate"", ""today"");" & vbCrLf
            End If

            sScript &= clsCommon.gTab(3) & "}" & vbCrLf
            sScript &= clsCommon.gTab(3) & "catch(e){" & vbCrLf
            sScript &= clsCommon.gTab(3) & "}" & vbCrLf
            Me.setReplace_Value("%ORDERDATE_INI%", sScript)
        Else
            Me.setReplace_Value("%ORDERDATE_INI%", sScript)
        End If

    End Sub

    ''' <summary>
    ''' Supplies %MODORU% with a link back to MenuOrderSystem.aspx, labelled by the
    ''' %Common_str_Menu% placeholder.
    ''' </summary>
    Protected Sub set_backurl()
        Dim sScript As String = "<ul><li><a href=""MenuOrderSystem.aspx"">戻る</a></li><li><a href=""MenuOrderSystem.aspx"">%Common_Button_Back%</a></li><li></li></ul>"
        sScript = "<div id=""backBtnBox""><a href=""MenuOrderSystem.aspx"" id=""rollover01"" class=""png_bg"">%Common_str_Menu%</a></div>"
        Me.setReplace_Value("%MODORU%", sScript)

    End Sub

    ''' <summary>
    ''' Decides whether the employee-number criterion is editable. Competence "0" logins, and
    ''' approvers matching the bPatchPQ condition, get only a hidden sSyainNo holding their own
    ''' encoded number, so the form submits that number. Everyone else gets a visible field and a
    ''' validation step. The method also sets the hidden sHiKanriID.
    ''' </summary>
    Protected Sub set_ippanRRK()
        Dim sSyainNo As String = ""
        Dim sSyainNoHidden As String = ""
        Dim bPatchPQ = False


        'Field値　承認者 = 1 and 一般者 = 1 and 複数承認機能有り
        If clsSettingXML._dcXMLValue(ConfigKeys.Lorsara_ShoninSyainLevel1_RirekiSearchMyselfOnly).Equals("ON") Then
            ' bPatchPQ requires all three conditions together: competence "1", approval flag "1"
            ' and multi-approval "1" on the login organization. The setting must also be ON.
            If _dc_loginADM(ADM.iCompetence) = "1" And
                    _dc_loginADM(ADM.lApproval) = "1" And
                    (Me.dc_loginOGM.Item(OGM.lMultiApproval) = "1") Then
                bPatchPQ = True

            End If
        End If


        ' Integer.Parse throws if the stored competence is not numeric, so the login record must
        ' hold a number here.
        If Integer.Parse(_dc_loginADM(ADM.iCompetence)).Equals(0) Then

            sSyainNo = ""
            sSyainNoHidden = "<INPUT TYPE=""hidden"" NAME=""sSyainNo"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me.dc_loginADM(ADM.sSyainNo)) & """>"
        Else
            If bPatchPQ = True Then

                sSyainNo = ""
                sSyainNoHidden = "<INPUT TYPE=""hidden"" NAME=""sSyainNo"" VALUE=""" & System.Web.HttpUtility.HtmlEncode(Me.dc_loginADM(ADM.sSyainNo)) & """>"
            Else
                ' In the visible case the script joins the same rtn check chain as the other
                ' fields. %SYAINNO_LENGTH% in both the script and maxlength is filled by
                ' set_maxLen, and %SYAINNOVALUE% by set_backValue.
                sSyainNo = sSyainNo & "  //社員番号アルファニューメリックチェック" & vbCrLf
                sSyainNo = sSyainNo & "  if ( rtn )" & vbCrLf
                sSyainNo = sSyainNo & "  {" & vbCrLf
                sSyainNo = sSyainNo & "    rtn = InputStrAlNumChk( document.frm.sSyainNo, ""%RRK_str_SyainNo%"", %SYAINNO_LENGTH%);" & vbCrLf
                sSyainNo = sSyainNo & "  }" & vbCrLf

                sSyainNoHidden = sSyainNoHidden & clsCommon.gTab(5) & "<div class=""form-group"">" & vbCrLf
                sSyainNoHidden = sSyainNoHidden & clsCommon.gTab(6) & "<label class=""col-md-3 control-label"">%RRK_str_SyainNo%</label>" & vbCrLf
                sSyainNoHidden = sSyainNoHidden & clsCommon.gTab(6) & "<div class=""col-md-9"">" & vbCrLf
                sSyainNoHidden = sSyainNoHidden & clsCommon.gTab(7) & "<input type=""text"" class=""form-control ime_off"" maxlength=""%SYAINNO_LENGTH%"" size=""22"" name=""sSyainNo"" value=""%SYAINNOVALUE%"">" & vbCrLf
                sSyainNoHidden = sSyainNoHidden & clsCommon.gTab(6) & "</div>" & vbCrLf
                sSyainNoHidden = sSyainNoHidden & clsCommon.gTab(5) & "</div>" & vbCrLf
            End If
        End If

        Dim sKanriIDHidden As String = ""

        ' Competence 1 or 4 submits the login's own KanriID in sHiKanriID. Every other competence
        ' submits an empty value.
        If Integer.Parse(Me.dc_loginADM(ADM.iCompetence)).Equals(1) Or
            Integer.Parse(Me.dc_loginADM(ADM.iCompetence)).Equals(4) Then

            sKanriIDHidden = "<INPUT TYPE=""hidden"" NAME=""sHiKanriID"" VALUE=""" & Me.dc_loginADM(ADM.sKanriID) & """>"
        Else

            sKanriIDHidden = "<INPUT TYPE=""hidden"" NAME=""sHiKanriID"" VALUE="""">"
        End If

        Me.setReplace_Value("%SYAINNO_CHECK%", sSyainNo)
        Me.setReplace_Value("%SYAINNO_INPUT%", sSyainNoHidden)
        Me.setReplace_Value("%KANRIID_INPUT%", sKanriIDHidden)

    End Sub

    ''' <summary>
    ''' The family-name and given-name inputs share one NAMEMAXLEN limit. SYAINNO_LENGTH feeds both
    ''' the employee-number input and its check.
    ''' </summary>
    Protected Sub set_maxLen()
        Me.setReplace_Value("%NAMESEI_MAXLEN%", clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        Me.setReplace_Value("%NAMEMEI_MAXLEN%", clsSettingXML._dcXMLValue(ConfigKeys.NAMEMAXLEN))
        Me.setReplace_Value("%SYAINNO_LENGTH%", clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH))
    End Sub

    ''' <summary>
    ''' Echoes the submitted criteria back into the form. Text values are HTML-encoded into their
    ''' %...VALUE% placeholders. Numeric radio choices are passed to clsWebCommon.set_checked
    ''' together with an array of empty strings, and the array entries fill the matching check
    ''' markers. Integer.Parse is used on each non-blank radio value, so a non-numeric submission
    ''' throws instead of falling back to the default.
    ''' </summary>
    Protected Sub set_backValue()

        ' Reads the submitted sOrgaID, not the login's. An ID of "0" is shown as a blank box, the
        ' same "0" that set_Orga tests on the login organization.
        Me.setReplace_Value("%ORGAIDVALUE%", IIf(Me.Item(OGM.sOrgaID).Equals("0"), "", System.Web.HttpUtility.HtmlEncode(Me.Item(OGM.sOrgaID))))
        Me.setReplace_Value("%ORDERNOVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sOrderNo)))

        Me.setReplace_Value("%BUSHOCODEVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item("sBushoCode")))
        Me.setReplace_Value("%BUSHOVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sBusho)))

        Me.setReplace_Value("%MEISHINOVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sMeishiNo)))
        Me.setReplace_Value("%SYAINNOVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sSyainNo)))

        Me.setReplace_Value("%NAMESEIVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sNameSei)))
        Me.setReplace_Value("%NAMEMEIVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sNameMei)))

        ' Three entries, one per print-side radio. A blank lPAPR_MODE is treated as 0 before
        ' set_checked is called.
        Dim sRdo(2) As String
        sRdo(0) = ""
        sRdo(1) = ""
        sRdo(2) = ""
        Dim lPAPR_MODE As Integer = 0
        If Not Me.Item(RRK_EX.lPAPR_MODE).Equals("") Then
            lPAPR_MODE = Integer.Parse(Me.Item(RRK_EX.lPAPR_MODE))
        End If
        clsWebCommon.set_checked(lPAPR_MODE, sRdo)
        Me.setReplace_Value("%printsidechecked0%", sRdo(0))
        Me.setReplace_Value("%printsidechecked1%", sRdo(1))
        Me.setReplace_Value("%printsidechecked2%", sRdo(2))


        ' Same pattern for the delivery-record radios. A blank iDeliveryRecord counts as 0.
        Dim sRdo2(2) As String
        sRdo2(0) = ""
        sRdo2(1) = ""
        sRdo2(2) = ""
        Dim iDeliveryRecord As Integer = 0
        If Not Me.Item(RRK_EX.iDeliveryRecord).Equals("") Then
            iDeliveryRecord = Integer.Parse(Me.Item(RRK_EX.iDeliveryRecord))
        End If
        clsWebCommon.set_checked(iDeliveryRecord, sRdo2)
        Me.setReplace_Value("%deliveryrecordchecked0%", sRdo2(0))
        Me.setReplace_Value("%deliveryrecordchecked1%", sRdo2(1))
        Me.setReplace_Value("%deliveryrecordchecked2%", sRdo2(2))


        ' Seven entries cover sort values 0-6, although only some markers are published below,
        ' depending on login and settings.
        Dim sSortRdo(6) As String
        sSortRdo(0) = ""
        sSortRdo(1) = ""
        sSortRdo(2) = ""
        sSortRdo(3) = ""
        sSortRdo(4) = ""
        sSortRdo(5) = ""
        sSortRdo(6) = ""
        ' The sort default is 0, or 6 when RirekiSortMoskmKaisyaNmHaiso is ON, so the extra option
        ' from set_Sort starts selected. A submitted rdoSort replaces either default. For example,
        ' a blank rdoSort with that setting ON gives iSort 6.
        Dim iSort As Integer = 0

        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiSortMoskmKaisyaNmHaiso).Equals("ON") Then
            iSort = 6
        End If
        If Not Me.Item("rdoSort").Equals("") Then
            iSort = Integer.Parse(Me.Item("rdoSort"))
        End If
        clsWebCommon.set_checked(iSort, sSortRdo)
        Me.setReplace_Value("%sortchecked0%", sSortRdo(0))
        Me.setReplace_Value("%sortchecked1%", sSortRdo(1))
        ' Each of these markers is filled only under the same condition that makes set_Orga or
        ' set_Sort emit the radio containing it.
        If Me.dc_loginOGM.Item(OGM.sOrgaID).Equals("0") Then
            Me.setReplace_Value("%sortchecked3%", sSortRdo(3))
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiSortBushoCode).Equals("ON") Then
            Me.setReplace_Value("%sortchecked2%", sSortRdo(2))
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiSortMoskmKaisyaNmHaiso).Equals("ON") Then
            Me.setReplace_Value("%sortchecked6%", sSortRdo(6))
        End If

        ' Each conditional value below tests the same setting key and value as the builder that
        ' emits its placeholder.
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchMoskmNum).Equals("1") Then
            Me.setReplace_Value("%lMoskmNum_Value%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.lMoskmNum)))
        End If


        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchHasoLimitDate).Equals("1") Then
        End If

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchUketsukeTanto).Equals("1") Then
            Me.setReplace_Value("%sUketsukeNameSei_Value%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sUketsukeNameSei)))
            Me.setReplace_Value("%sUketsukeNameMei_Value%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sUketsukeNameMei)))
        End If

        ' chkHaisoType is the sum built by set_HaisoType's script from checkboxes worth 1, 2 and
        ' 4. All three boxes start checked, and each case clears the boxes whose value is missing
        ' from the sum. For example, 3 = 1 + 2 keeps the first two boxes and clears the third. 0
        ' clears all three, while 7, blank or any other value leaves all three checked.
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchHaisoType).Equals("1") Then
            Dim sHaisoTypeChk() As String = {"checked", "checked", "checked"}
            Select Case System.Web.HttpUtility.HtmlEncode(Me.Item("chkHaisoType"))
                Case "0"
                    sHaisoTypeChk(0) = ""
                    sHaisoTypeChk(1) = ""
                    sHaisoTypeChk(2) = ""
                Case "1"
                    sHaisoTypeChk(1) = ""
                    sHaisoTypeChk(2) = ""
                Case "2"
                    sHaisoTypeChk(0) = ""
                    sHaisoTypeChk(2) = ""
                Case "4"
                    sHaisoTypeChk(0) = ""
                    sHaisoTypeChk(1) = ""
                Case "3"
                    sHaisoTypeChk(2) = ""
                Case "5"
                    sHaisoTypeChk(1) = ""
                Case "6"
                    sHaisoTypeChk(0) = ""
                Case "7"
                Case Else
            End Select
            Me.setReplace_Value("%HaisoTypeCheck0%", sHaisoTypeChk(0))
            Me.setReplace_Value("%HaisoTypeCheck1%", sHaisoTypeChk(1))
            Me.setReplace_Value("%HaisoTypeCheck2%", sHaisoTypeChk(2))
        End If

        ' rdoTempFile values 0, 1 and 2 map to the All, On and Off radios of set_TempFile. Blank
        ' counts as 0.
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchTempFile).Equals("1") Then
            Dim sRdo4(2) As String
            sRdo4(0) = ""
            sRdo4(1) = ""
            sRdo4(2) = ""
            Dim lTempFile As Integer = 0
            If Not Me.Item("rdoTempFile").Equals("") Then
                lTempFile = Integer.Parse(Me.Item("rdoTempFile"))
            End If
            clsWebCommon.set_checked(lTempFile, sRdo4)
            Me.setReplace_Value("%TmpeFileCheck0%", sRdo4(0))
            Me.setReplace_Value("%TmpeFileCheck1%", sRdo4(1))
            Me.setReplace_Value("%TmpeFileCheck2%", sRdo4(2))
        End If

        ' Same mapping for set_SentakuParts' rdoSentakuParts radios.
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchSentakuParts).Equals("1") Then
            Dim sRdo5(2) As String
            sRdo5(0) = ""
            sRdo5(1) = ""
            sRdo5(2) = ""
            Dim lSentakuParts As Integer = 0
            If Not Me.Item("rdoSentakuParts").Equals("") Then
                lSentakuParts = Integer.Parse(Me.Item("rdoSentakuParts"))
            End If
            clsWebCommon.set_checked(lSentakuParts, sRdo5)
            Me.setReplace_Value("%SentakuPartsCheck0%", sRdo5(0))
            Me.setReplace_Value("%SentakuPartsCheck1%", sRdo5(1))
            Me.setReplace_Value("%SentakuPartsCheck2%", sRdo5(2))
        End If

        ' Same mapping for set_OrderBiko's rdoBikoHacchu radios. It is keyed on
        ' Rireki_SearchOrderBiko, not on the AddRirekiSearchBikoHacchu switch used by
        ' set_BikoHacchu.
        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchOrderBiko).Equals("1") Then
            Dim sRdo5(2) As String
            sRdo5(0) = ""
            sRdo5(1) = ""
            sRdo5(2) = ""
            Dim lBikoHacchu As Integer = 0
            If Not Me.Item("rdoBikoHacchu").Equals("") Then
                lBikoHacchu = Integer.Parse(Me.Item("rdoBikoHacchu"))
            End If
            clsWebCommon.set_checked(lBikoHacchu, sRdo5)
            Me.setReplace_Value("%BikoHacchuCheck0%", sRdo5(0))
            Me.setReplace_Value("%BikoHacchuCheck1%", sRdo5(1))
            Me.setReplace_Value("%BikoHacchuCheck2%", sRdo5(2))
        End If

        ' Two entries for the two rdoSortOrder radios. Blank counts as 0.
        Dim sOrderDateRdo(1) As String
        sOrderDateRdo(0) = ""
        sOrderDateRdo(1) = ""
        Dim lOrderDateRdo As Integer = 0
        If Not Me.Item("rdoSortOrder").Equals("") Then
            lOrderDateRdo = Integer.Parse(Me.Item("rdoSortOrder"))
        End If
        clsWebCommon.set_checked(lOrderDateRdo, sOrderDateRdo)
        Me.setReplace_Value("%sortorderchecked0%", sOrderDateRdo(0))
        Me.setReplace_Value("%sortorderchecked1%", sOrderDateRdo(1))


        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiExceptOrgaID).Equals("ON") Then
            ' The checkbox submits "1" when ticked, so only that exact value re-checks it.
            Me.setReplace_Value("%EXCEPTORGAIDCHECK%", IIf(Me.Item("chkExceptOrgaID") = "1", "checked", ""))
        End If
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiShinseiSyainNo).Equals("ON") Then
            Me.setReplace_Value("%SHINSEISYAINNOVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sShinseiSyainNo)))
        End If

    End Sub

    Private Function SelectDateMake(ByVal iStart As Integer, ByVal iMax As Integer, ByVal sSetVal As String, ByVal iLen As Integer) As String
        Dim i As Integer
        Dim wStr As String
        Dim wLen As String
        Dim sOption As String

        Dim sHtml As String

        wLen = Replace$(Space$(iLen), Space(1), "0", 1, iLen)

        sOption = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab

        If iMax < 0 Then
            sHtml = ""
        Else
            sHtml = sOption & "<OPTION VALUE=""""" & ">" & vbCrLf
            For i = iStart To (iStart + (iMax - 1))
                wStr = Trim$(Str((i)))

                sHtml = (sHtml & sOption & "<OPTION VALUE=""" & wStr & """" & IIf(wStr = sSetVal, " SELECTED", "") & ">" & (Format((i), wLen)) & vbCrLf)
            Next

        End If

        SelectDateMake = sHtml
    End Function

    ''' <summary>
    ''' Builds the order-status filter and its reset script. lState is a bit set: bits 1, 2, 4, 8,
    ''' 16 and 32 mark slots 0, 1, 3, 4, 5 and 7 of sChk, and slot 6 is the All choice, used when
    ''' lState is blank or -1. For example, lState 5 = 1 + 4 checks slots 0 and 3. There are three
    ''' layouts: radios under LorsaraRRKStatus, radios under Rireki_StatausUketsukeModeOnly, and the
    ''' default checkboxes.
    ''' </summary>
    Private Sub set_state()
        Dim sHtml As String
        Dim sJS As String
        Dim sRes_Stasus As String
        Dim iState As Integer = 0
        sHtml = ""
        sJS = ""
        sRes_Stasus = ""
        Dim sChk() As String
        sChk = New String() {"", "", "", "", "", "", ""}
        ' Slot 7 is added only for the lState6 checkbox, which is emitted when
        ' RirekiNohinNotification is ON.
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiNohinNotification).Equals("ON") Then
            ReDim Preserve sChk(7)
            sChk(7) = ""
        End If
        If Me.Item(RRK_EX.lState).Equals("") Or Me.Item(RRK_EX.lState).Equals("-1") Then
            sChk(6) = "checked"
        Else
            ' The string is converted implicitly to Integer for the bit tests. iState stays 0 when
            ' lState is blank or -1, and that number is what the hidden lState field carries.
            iState = Me.Item(RRK_EX.lState)
            If (iState And 1) <> 0 Then sChk(0) = "checked"
            If (iState And 2) <> 0 Then sChk(1) = "checked"
            If (iState And 4) <> 0 Then sChk(3) = "checked"
            If (iState And 8) <> 0 Then sChk(4) = "checked"
            If (iState And 16) <> 0 Then sChk(5) = "checked"
            If (iState And 32) <> 0 Then sChk(7) = "checked"
        End If

        ' In this layout a blank lState selects the first status instead of All, and only an
        ' explicit -1 selects All. The radios share the name lState1, so a single value of 1, 4 or
        ' -1 is submitted.
        If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraRRKStatus).Equals("1") Then

            sChk(6) = ""

            If Me.Item(RRK_EX.lState).Equals("-1") Then sChk(6) = "checked"
            If Me.Item(RRK_EX.lState).Equals("") Then sChk(0) = "checked"

            sHtml = sHtml & clsCommon.gTab(0) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%RRK_str_OrderStatus%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""formbox-radio-inline"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""chkState1""><input type=""radio"" name=""lState1"" id=""chkState1"" value=""1"" " & sChk(0) & ">" & clsCommon.RRK_lStateStr(0) & "</label>"
            sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""chkState3""><input type=""radio"" name=""lState1"" id=""chkState3"" value=""4"" " & sChk(3) & ">" & clsCommon.RRK_lStateStr(3) & "</label>"
            sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""chkState_1""><input type=""radio"" name=""lState1"" id=""chkState_1"" value=""-1"" " & sChk(6) & ">%RRK_Search_str_All%</label>"
            sHtml = sHtml & clsCommon.gTab(2) & "</div>"
            sHtml = sHtml & clsCommon.gTab(1) & "</div>"
            sHtml = sHtml & clsCommon.gTab(0) & "</div>"


            sHtml = sHtml & "<input type=""hidden"" id=""lState"" name=""lState"" value=""" & iState & """>"

            ' The reset script ticks All and unticks the other status ids. Ids absent from this
            ' layout, such as chkState2, simply match nothing in jQuery.
            sJS = "$(""#chkState_1"").prop('checked',true);" & vbCrLf
            sJS &= "$(""#chkState1"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState2"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState3"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState4"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState5"").prop('checked',false);" & vbCrLf

            Me.setReplace_Value("%STATE_CHECK%", sHtml)
            Me.setReplace_Value("%RESET_STATE%", sJS)
        Else
            sHtml = sHtml & clsCommon.gTab(0) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%RRK_str_OrderStatus%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""formbox-radio-inline"">" & vbCrLf
            ' In the default layout each status is its own checkbox with the bit value as its
            ' value, so several statuses can be ticked together alongside All.
            sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""rdoState-1""><input type=""checkbox"" name=""lState_1"" id=""chkState_1"" value=""-1"" " & sChk(6) & ">%RRK_Search_str_All%</label>"
            sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""rdoState1""><input type=""checkbox"" name=""lState1"" id=""chkState1"" value=""1"" " & sChk(0) & ">" & clsCommon.RRK_lStateStr(0) & "</label>"
            sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""rdoState2""><input type=""checkbox"" name=""lState2"" id=""chkState2"" value=""2"" " & sChk(1) & ">" & clsCommon.RRK_lStateStr(1) & "</label>"
            ' The status-4 and status-16 checkboxes appear only when OrderDataDownloadMode is "1"
            ' or "2".
            If clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("1") Or clsSettingXML._dcXMLValue(ConfigKeys.OrderDataDownloadMode).Equals("2") Then
                sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""rdoState3""><input type=""checkbox"" name=""lState3"" id=""chkState3"" value=""4"" " & sChk(3) & ">" & clsCommon.RRK_lStateStr(3) & "</label>"
                sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""rdoState5""><input type=""checkbox"" name=""lState5"" id=""chkState5"" value=""16"" " & sChk(5) & ">" & clsCommon.RRK_lStateStr(5) & "</label>"
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.RirekiNohinNotification).Equals("ON") Then
                sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""rdoState6""><input type=""checkbox"" name=""lState6"" id=""chkState6"" value=""32"" " & sChk(7) & ">" & clsCommon.RRK_lStateStr(6) & "</label>"
            End If
            sHtml = sHtml & clsCommon.gTab(2) & "</div>"
            sHtml = sHtml & clsCommon.gTab(1) & "</div>"
            sHtml = sHtml & clsCommon.gTab(0) & "</div>"

            sHtml = sHtml & "<input type=""hidden"" id=""lState"" name=""lState"" value=""" & iState & """>"


            sJS = "$(""#chkState_1"").prop('checked',true);" & vbCrLf
            sJS &= "$(""#chkState1"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState2"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState3"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState4"").prop('checked',false);" & vbCrLf
            sJS &= "$(""#chkState5"").prop('checked',false);" & vbCrLf
            If clsSettingXML._dcXMLValue(ConfigKeys.RirekiNohinNotification).Equals("ON") Then
                sJS &= "$(""#chkState6"").prop('checked',false);" & vbCrLf
            End If

            ' This mode discards the checkbox markup built above and substitutes three radios
            ' named rdoState, with values -1, 1 and 2, reusing slots 6, 0 and 1. sRes_Stasus
            ' resets the form to the first radio, All. sJS keeps the checkbox reset lines.
            If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_StatausUketsukeModeOnly).Equals("1") Then
                sHtml = ""
                sHtml = sHtml & clsCommon.gTab(0) & "<div class=""form-group"">" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%RRK_str_OrderStatus%</label>" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(2) & "<div class=""formbox-radio-inline"">" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""iStatus0""><input type=""radio"" name=""rdoState"" id=""chkState0"" value=""-1"" " + sChk(6).ToString() + "><label for=""chkState0"">%RRK_Search_str_All%</label> </label>" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""iStatus1""><input type=""radio"" name=""rdoState"" id=""chkState1"" value=""1"" " + sChk(0).ToString() + "><label for=""chkState1"">%RRK_str_State6%</label></label>" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(3) & "<label class=""label-radio"" for=""iStatus2""><input type=""radio"" name=""rdoState"" id=""chkState2"" value=""2"" " + sChk(1).ToString() + "><label for=""chkState2"">%RRK_str_State3%</label></label>" & vbCrLf
                sHtml = sHtml & clsCommon.gTab(2) & "</div>"
                sHtml = sHtml & clsCommon.gTab(1) & "</div>"
                sHtml = sHtml & clsCommon.gTab(0) & "</div>"

                sHtml = sHtml & "<input type=""hidden"" id=""lState"" name=""lState"" value=""" & iState & """>"

                sRes_Stasus = "document.frm.rdoState[0].checked=true;"

            End If

            Me.setReplace_Value("%STATE_CHECK%", sHtml)
            Me.setReplace_Value("%RESET_STATE%", sJS)
            Me.setReplace_Value("%RESET_StatausUketsuke%", sRes_Stasus)
        End If
    End Sub

    ''' <summary>
    ''' Shows the delivery-record section only when AddDeliveryRecord is "1" and the login
    ''' organization is "0". Otherwise HTML comment markers hide it, and %DeliveryRecordClear%
    ''' becomes "//", commenting out the template JavaScript that follows it.
    ''' </summary>
    Protected Sub set_DeliveryRecord()
        Dim sS As String = "<!-- "
        Dim sE As String = " -->"
        Dim sClear As String = "//"

        If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") Then
            If Me.dc_loginOGM.Item("sOrgaID").Equals("0") Then
                sS = ""
                sE = ""
                sClear = ""
            End If
        End If

        Me.setReplace_Value("%DELIVERYRECORD_S%", sS)
        Me.setReplace_Value("%DELIVERYRECORD_E%", sE)
        Me.setReplace_Value("%DeliveryRecordClear%", sClear)

    End Sub

    ''' <summary>
    ''' The section is wrapped in comment markers unless MYPlusHiyoFutan is ON. Only then are its
    ''' three radio markers derived from the submitted lHiyoFutan, where blank counts as 0.
    ''' </summary>
    Protected Sub set_HiyoFutan()
        Dim sS As String = "<!--"
        Dim sE As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            sS = ""
            sE = ""

            Dim sRdo(2) As String
            sRdo(0) = ""
            sRdo(1) = ""
            sRdo(2) = ""
            Dim lHiyoFutan As Integer = 0
            If Not Me.Item(RRK_EX.lHiyoFutan).Equals("") Then
                lHiyoFutan = Integer.Parse(Me.Item(RRK_EX.lHiyoFutan))
            End If
            clsWebCommon.set_checked(lHiyoFutan, sRdo)
            Me.setReplace_Value("%hiyofutancheck0%", sRdo(0))
            Me.setReplace_Value("%hiyofutancheck1%", sRdo(1))
            Me.setReplace_Value("%hiyofutancheck2%", sRdo(2))

        End If

        Me.setReplace_Value("%HiyoFutan_S%", sS)
        Me.setReplace_Value("%HiyoFutan_E%", sE)

    End Sub

    ''' <summary>
    ''' The section is wrapped in comment markers unless MYPlusKyotenMaster is ON. Only then is the
    ''' encoded sKyotenCode supplied for %KYOTENCODEVALUE%.
    ''' </summary>
    Protected Sub set_KyotenCode()
        Dim sS As String = "<!--"
        Dim sE As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
            sS = ""
            sE = ""
            Me.setReplace_Value("%KYOTENCODEVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sKyotenCode)))
        End If

        Me.setReplace_Value("%KyotenCode_S%", sS)
        Me.setReplace_Value("%KyotenCode_E%", sE)

    End Sub

    ''' <summary>
    ''' When a setting is off, its placeholder receives an empty string, so the radio is absent.
    ''' set_backValue leaves the matching check marker unfilled in that case too.
    ''' </summary>
    Protected Sub set_Sort()
        Dim sRadio As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiSortBushoCode).Equals("ON") Then
            sRadio = "<label class=""label-radio"" for=""rdoSort2""><input type=""radio"" name=""rdoSort"" id=""rdoSort2"" value=""2"" %sortchecked2%>%RRK_str_BusyoCode%</label>"
        End If
        Me.setReplace_Value("%SORT_BushoCode%", sRadio)

        sRadio = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.RirekiSortMoskmKaisyaNmHaiso).Equals("ON") Then
            sRadio = "<label class=""label-radio"" for=""rdoSort6""><input type=""radio"" name=""rdoSort"" id=""rdoSort6"" value=""6"" %sortchecked6%>Pro納品書と同じ※申込会社＋配送先</label>"
        End If
        Me.setReplace_Value("%SORT_MoskmKaisyaNm_Haiso%", sRadio)

    End Sub

    ''' <summary>
    ''' The free-text field is hidden by comment markers unless AddRirekiSearchBikoHacchu is ON, and
    ''' only then does it receive the encoded sBikoHacchu.
    ''' </summary>
    Protected Sub set_BikoHacchu()
        Dim sS As String = "<!--"
        Dim sE As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.AddRirekiSearchBikoHacchu).Equals("ON") Then
            sS = ""
            sE = ""
            Me.setReplace_Value("%BIKOHACCHUVALUE%", System.Web.HttpUtility.HtmlEncode(Me.Item(RRK_EX.sBikoHacchu)))
        End If

        Me.setReplace_Value("%BIKOHACCHU_S%", sS)
        Me.setReplace_Value("%BIKOHACCHU_E%", sE)

    End Sub

    ''' <summary>
    ''' Adds a numeric field of up to 5 characters and a matching InputNumChk step in the rtn chain.
    ''' Its value comes from %lMoskmNum_Value%, which set_backValue fills under the same setting.
    ''' </summary>
    Protected Sub set_MoskmNum()
        Dim sHtml As String = ""
        Dim sScript As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchMoskmNum).Equals("1") Then
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <label class=""col-md-3 control-label"">%Order_str_MoskmNum%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <div class=""col-md-2"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        <input type=""text"" class=""form-control ime_off"" maxlength=""5"" size=""12"" name=""lMoskmNum"" value=""%lMoskmNum_Value%"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "</div>" & vbCrLf

            sScript = sScript & clsCommon.gTab(2) & "        if (rtn)" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "        {" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "            rtn = InputNumChk( document.frm.lMoskmNum, ""%Order_str_MoskmNum%"", 5);" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "        }" & vbCrLf
        End If

        Me.setReplace_Value("%MoskmNum%", sHtml)
        Me.setReplace_Value("%MoskmNum_Script%", sScript)

    End Sub

    ''' <summary>
    ''' Builds the limit-date range, shown only when Rireki_SearchHasoLimitDate is "1". Submitted
    ''' values are HTML-encoded before use. The request keys and the script both use the name
    ''' selHasoLimitDate, so the inputs, the script and these reads stay in step.
    ''' </summary>
    Protected Sub set_HaisoLimitDate()
        Dim sDateS As String = System.Web.HttpUtility.HtmlEncode(Me.Item("selHasoLimitDateS"))
        Dim sDateE As String = System.Web.HttpUtility.HtmlEncode(Me.Item("selHasoLimitDateE"))
        Dim sScript As String = ""
        Dim sHaisoLimitDate As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchHasoLimitDate).Equals("1") Then
            ' isMobile gets unlabelled native date inputs, as in set_orderDate.
            If Me.isMobile Then
                sHaisoLimitDate &= clsCommon.gTab(0) & "<div class=""form-group"" id=""group-type-date"">" + vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(1) & "<div class=""col-md-9"">" + vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(2) & "<div class=""input-date-range"">" + vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(3) & "<input type=""date"" class=""form-control"" name=""selHasoLimitDateS"" value=""" & sDateS & """/>"
                sHaisoLimitDate &= clsCommon.gTab(3) & "<span>～</span>" + vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(3) & "<input type=""date"" class=""form-control"" name=""selHasoLimitDateE"" value=""" & sDateE & """/>"
                sHaisoLimitDate &= clsCommon.gTab(2) & "</div>" + vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(1) & "</div>" + vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(0) & "</div>" + vbCrLf
            Else
                sHaisoLimitDate &= clsCommon.gTab(0) & "<div class=""form-group"" id=""group-datepicker"">" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%RRK_str_HasoLimitDate%</label>" & vbCrLf

                sHaisoLimitDate &= clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(2) & "<div class=""input-date-range"">" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(3) & "<div class=""has-feedback"">" & vbCrLf
                ' Outside the isMobile layout, isMobileDevice() picks native date inputs over
                ' datepicker text boxes for each end.
                If isMobileDevice() Then
                    sHaisoLimitDate &= clsCommon.gTab(4) & "<input type=""date"" id=""input-completion-date"" name=""selHasoLimitDateS"" value=""" & sDateS & """> " & vbCrLf
                Else
                    sHaisoLimitDate &= clsCommon.gTab(4) & "<input type=""text"" name=""selHasoLimitDateS"" class=""form-control datepicker""  autocomplete=""off"" value=""" & sDateS & """>" & vbCrLf
                End If
                sHaisoLimitDate &= clsCommon.gTab(4) & "<div class=""form-control-feedback""><span class=""icon-calendar""></span></div>" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(3) & "</div>" & vbCrLf

                Dim iStartYear As Integer = Val(Format(Now(), "yyyy"))
                iStartYear = iStartYear - 5 + 1

                sHaisoLimitDate &= clsCommon.gTab(3) & "<span>～</span>" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(3) & "<div class=""has-feedback"">" & vbCrLf
                If isMobileDevice() Then
                    sHaisoLimitDate &= clsCommon.gTab(4) & "<input type=""date"" id=""input-completion-date"" name=""selHasoLimitDateE"" value=""" & sDateE & """> " & vbCrLf
                Else
                    sHaisoLimitDate &= clsCommon.gTab(4) & "<input type=""text"" name=""selHasoLimitDateE"" class=""form-control datepicker"" autocomplete=""off"" value=""" & sDateE & """>" & vbCrLf
                End If
                sHaisoLimitDate &= clsCommon.gTab(4) & "<div class=""form-control-feedback""><span class=""icon-calendar""></span></div>" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(3) & "</div>" & vbCrLf

                sHaisoLimitDate &= clsCommon.gTab(2) & "</div>" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(1) & "</div>" & vbCrLf
                sHaisoLimitDate &= clsCommon.gTab(0) & "</div>" & vbCrLf

                ' The validation snippet is emitted only outside the isMobile layout. On isMobile,
                ' %HaisoLimitDate_Script% stays empty.
                sScript = ""
                sScript = sScript & clsCommon.gTab(2) & "        if (rtn)" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "        {" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "            sHaisoLimitDateS = document.frm.selHasoLimitDateS.value;" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "            sHaisoLimitDateE = document.frm.selHasoLimitDateE.value;" & vbCrLf
                ' An invalid date shows an alert, focuses the field and returns from the enclosing
                ' script function at once, without setting rtn, so no later check runs.
                sScript = sScript & clsCommon.gTab(2) & "            if( !isDate(sHaisoLimitDateS) ){" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                alert( ""%RRK_str_HasoLimitDate%開始日の日付が不正です。yyyy/MM/dd形式で入力してください。"" );" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                document.frm.selHasoLimitDateS.focus();" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                return;" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "            }" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "            if( !isDate(sHaisoLimitDateE) ){" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                alert( ""%RRK_str_HasoLimitDate%終了日の日付が不正です。yyyy/MM/dd形式で入力してください。"" );" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                document.frm.selHasoLimitDateE.focus();" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                return;" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "            }" & vbCrLf
                ' The start-after-end check runs only when both ends are filled, and it compares
                ' strings. With zero-padded yyyy/MM/dd text, string order matches date order; for
                ' example, month 09 sorts before month 10.
                sScript = sScript & clsCommon.gTab(2) & "            if ( sHaisoLimitDateS.length !=0 && sHaisoLimitDateE.length !=0 ){" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                if ( sHaisoLimitDateS > sHaisoLimitDateE ){" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                    alert( ""%RRK_str_HasoLimitDate%開始日に%RRK_str_HasoLimitDate%終了日より後の日付は指定できません。"" );" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                    rtn = false;" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "                }" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "            }" & vbCrLf
                sScript = sScript & clsCommon.gTab(2) & "         }" & vbCrLf
            End If
        End If

        Me.setReplace_Value("%HaisoLimitDate%", sHaisoLimitDate)
        Me.setReplace_Value("%HaisoLimitDate_Script%", sScript)

    End Sub

    Protected Sub sel_HaisoLimitDate()
        Dim sScript As String = String.Empty


    End Sub

    ''' <summary>
    ''' Adds family-name and given-name boxes for the receiving staff criterion, each limited to 20
    ''' characters. Their values come from placeholders that set_backValue fills under the same
    ''' setting.
    ''' </summary>
    Protected Sub set_UketsukeTanto()
        Dim sHtml As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchUketsukeTanto).Equals("1") Then
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <label class=""col-md-3 control-label"">%RRK_str_Uketsuke%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <div class=""col-md-3"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        <input type=""text"" class=""form-control ime_on"" maxlength=""20"" size=""20"" name=""sUketsukeNameSei"" value=""%sUketsukeNameSei_Value%"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <div class=""col-md-3"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        <input type=""text"" class=""form-control ime_on"" maxlength=""20"" size=""20"" name=""sUketsukeNameMei"" value=""%sUketsukeNameMei_Value%"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "</div>" & vbCrLf
        End If

        Me.setReplace_Value("%UketsukeTanto%", sHtml)

    End Sub

    ''' <summary>
    ''' Emits three checkboxes with values 1, 2 and 4, plus a hidden chkHaisoType. The script adds
    ''' the values of the ticked boxes and writes the sum to the hidden field. For example, ticking
    ''' the first and third gives 5, which set_backValue's Select Case maps back to those two boxes.
    ''' </summary>
    Protected Sub set_HaisoType()
        Dim sHtml As String = ""
        Dim sScript As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchHaisoType).Equals("1") Then
            Dim sHaisoType = New String() {"%Edit_str_DeliveryNormal%", "%Edit_str_DeliveryUrgent%", "%Edit_str_DeliveryExpress%"}
            ' A non-empty HaisoTypeStr replaces the three default label placeholders with its
            ' comma-separated parts, used in order for the 1, 2 and 4 boxes.
            If (clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr).Length > 0) Then
                sHaisoType = Split(clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr), ",")
            End If
            If sHaisoType.Count = 0 Then
                sHaisoType = New String() {"%Edit_str_DeliveryNormal%", "%Edit_str_DeliveryUrgent%", "%Edit_str_DeliveryExpress%"}
            End If
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <label class=""col-md-3 control-label"">%RRK_str_HaisoType%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "     <div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "         <div class=""formbox-radio-inline"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "             <label class=""label-radio"" for=""rdoHaisoType1""><input type=""checkbox"" name=""lHaisoType1"" id=""chkHaisoType1"" value=""1"" %HaisoTypeCheck0%><label for=""chkHaisoType1"">" & sHaisoType(0) & "</label></label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "             <label class=""label-radio"" for=""rdoHaisoType2""><input type=""checkbox"" name=""lHaisoType2"" id=""chkHaisoType2"" value=""2"" %HaisoTypeCheck1%><label for=""chkHaisoType2"">" & sHaisoType(1) & "</label></label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "             <label class=""label-radio"" for=""rdoHaisoType3""><input type=""checkbox"" name=""lHaisoType3"" id=""chkHaisoType3"" value=""4"" %HaisoTypeCheck2%><label for=""chkHaisoType3"">" & sHaisoType(2) & "</label></label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "         </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "</div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "<input type=""hidden"" id=""chkHaisoType"" name=""chkHaisoType"" value="""">" & vbCrLf

            sScript = sScript & clsCommon.gTab(2) & "var HaisoType=0;" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "if ( document.frm.lHaisoType1.checked){" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "    HaisoType +=parseInt(document.frm.lHaisoType1.value);" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "}" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "if ( document.frm.lHaisoType2.checked){" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "    HaisoType +=parseInt(document.frm.lHaisoType2.value);" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "}" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "if ( document.frm.lHaisoType3.checked){" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "    HaisoType +=parseInt(document.frm.lHaisoType3.value);" & vbCrLf
            sScript = sScript & clsCommon.gTab(2) & "}" & vbCrLf

            ' The sum is written even when it is 0. A submission with nothing ticked therefore
            ' sends 0, which set_backValue turns into all boxes unchecked.
            sScript = sScript & clsCommon.gTab(2) & "document.frm.chkHaisoType.value=HaisoType;" & vbCrLf
        End If

        Me.setReplace_Value("%HaisoType%", sHtml)
        Me.setReplace_Value("%HaisoType_Script%", sScript)
    End Sub

    ''' <summary>
    ''' Builds a three-way radio named rdoTempFile: All 0, On 1, Off 2. Its check markers come from
    ''' set_backValue. %RESET_TempFile% holds a script line that selects the first radio, All.
    ''' </summary>
    Protected Sub set_TempFile()
        Dim sHtml As String = ""
        Dim sReset As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchTempFile).Equals("1") Then
            Dim sRdo(2) As String
            sRdo(0) = "checked"
            sRdo(1) = ""
            sRdo(2) = ""
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <label class=""col-md-3 control-label"">%RRK_str_TempFile%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        <div class=""formbox-radio-inline"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoTempFileFlg0""><input type=""radio"" name=""rdoTempFile"" id=""rdoTempFileFlg0"" value=""0"" %TmpeFileCheck0%>%RRK_Search_str_All%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoTempFileFlg1""><input type=""radio"" name=""rdoTempFile"" id=""rdoTempFileFlg1"" value=""1"" %TmpeFileCheck1%>%RRK_Search_str_On%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoTempFileFlg2""><input type=""radio"" name=""rdoTempFile"" id=""rdoTempFileFlg2"" value=""2"" %TmpeFileCheck2%>%RRK_Search_str_Off%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "</div>" & vbCrLf

            sReset = "document.frm.rdoTempFile[0].checked=true;"
        End If

        Me.setReplace_Value("%TempFile%", sHtml)
        Me.setReplace_Value("%RESET_TempFile%", sReset)
    End Sub

    ''' <summary>
    ''' Same three-way radio pattern for rdoSentakuParts, controlled by Rireki_SearchSentakuParts.
    ''' </summary>
    Protected Sub set_SentakuParts()
        Dim sHtml As String = ""
        Dim sReset As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchSentakuParts).Equals("1") Then
            Dim sRdo(2) As String
            sRdo(0) = "checked"
            sRdo(1) = ""
            sRdo(2) = ""
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <label class=""col-md-3 control-label"">%RRK_str_Sentaku%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        <div class=""formbox-radio-inline"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoSentakuParts0""><input type=""radio"" name=""rdoSentakuParts"" id=""rdoSentakuParts0"" value=""0"" %SentakuPartsCheck0%>%RRK_Search_str_All%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoSentakuParts1""><input type=""radio"" name=""rdoSentakuParts"" id=""rdoSentakuParts1"" value=""1"" %SentakuPartsCheck1%>%RRK_Search_str_On%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoSentakuParts2""><input type=""radio"" name=""rdoSentakuParts"" id=""rdoSentakuParts2"" value=""2"" %SentakuPartsCheck2%>%RRK_Search_str_Off%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "</div>" & vbCrLf

            ' 初期表示の[切り替え]の設定用処理
            sReset = "document.frm.rdoSentakuParts[0].checked=true;"
        End If

        Me.setReplace_Value("%SentakuParts%", sHtml)
        Me.setReplace_Value("%RESET_SentakuParts%", sReset)
    End Sub

    ''' <summary>
    ''' Same three-way radio pattern for rdoBikoHacchu, controlled by Rireki_SearchOrderBiko. It is
    ''' separate from the free-text field that set_BikoHacchu shows under a different setting.
    ''' </summary>
    Protected Sub set_OrderBiko()
        Dim sHtml As String = ""
        Dim sReset As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Rireki_SearchOrderBiko).Equals("1") Then
            Dim sRdo(2) As String
            sRdo(0) = "checked"
            sRdo(1) = ""
            sRdo(2) = ""
            sHtml = sHtml & clsCommon.gTab(2) & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <label class=""col-md-3 control-label"">%RRK_str_BikoHacchu%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    <div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        <div class=""formbox-radio-inline"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoBikoHacchu0""><input type=""radio"" name=""rdoBikoHacchu"" id=""rdoBikoHacchu0"" value=""0"" %BikoHacchuCheck0%>%RRK_Search_str_All%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoBikoHacchu1""><input type=""radio"" name=""rdoBikoHacchu"" id=""rdoBikoHacchu1"" value=""1"" %BikoHacchuCheck1%>%RRK_Search_str_On%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "            <label class=""label-radio"" for=""rdoBikoHacchu2""><input type=""radio"" name=""rdoBikoHacchu"" id=""rdoBikoHacchu2"" value=""2"" %BikoHacchuCheck2%>%RRK_Search_str_Off%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "        </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "    </div>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "</div>" & vbCrLf

            ' 初期表示の[切り替え]の設定用処理
            sReset = "document.frm.rdoBikoHacchu[0].checked=true;"
        End If

        Me.setReplace_Value("%OrderBiko%", sHtml)
        Me.setReplace_Value("%RESET_OrderBiko%", sReset)
    End Sub

End Class
