' Renders a read-only view of one order-history record and fills the RRK_View.html template
' through setReplace_Value. mainProc loads the RRK_EX row named by the nRowNo value, then resolves
' the organisation settings that govern that row into dcOGM. Template sections are switched on or
' off by replacing paired _S/_E placeholders with empty strings or with "<!--" and "-->", so a
' hidden section is still sent, but as an HTML comment. createTableFromMakeInputForm emits cells
' holding %column% placeholders, and the loop in setValue registers a replacement for every column
' key of dcRRK, so both sides must use the same column names. setRRK must run before setOGM, and
' both must run before anything that reads dcRRK or dcOGM.
Imports System.Text
Imports System.Web

Public Class RRK_View
    Inherits Master_PageBase

    ''' <summary>
    ''' Compared as exact strings against date columns of the record. A match is shown as a
    ''' full-width blank instead of a date, so any other formatting of the same moment would be
    ''' displayed as a date.
    ''' </summary>
    Const DATE_INT As String = "1899/12/30 0:00:00"
    Const DATE_INT2 As String = "1900/01/01 0:00:00"
    ''' <summary>
    ''' Loads the record in setRRK. setOGM also reuses it to build its where clause.
    ''' </summary>
    Protected dbRRK As clsDataTable
    ''' <summary>
    ''' The single record as column name to string value. Its keys drive the placeholder loop in
    ''' setValue.
    ''' </summary>
    Protected dcRRK As Dictionary(Of String, String)
    ''' <summary>
    ''' Organisation settings for the record. It is either a row read in setOGM or the same
    ''' dictionary object as dc_loginOGM.
    ''' </summary>
    Protected dcOGM As Dictionary(Of String, String)
    ''' <summary>
    ''' Set in mainProc from dcOGM and passed to clsCommon.unFormatRubi for every ruby column.
    ''' </summary>
    Protected monoRubiFlg As Boolean = False

    ''' <summary>
    ''' Entry point. It validates the row number, loads data, and then registers every template
    ''' replacement. The order below matters because each step reads state that the previous step
    ''' set.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "RRK_View.html"
        ' An empty row number sends the user to the error page, carrying the windowStatus value
        ' along.
        If Me(RRK_EX.nRowNo).Equals("") Then
            clsLog.Debug("注文番号が未指定")
            Response.Redirect(clsWebCommon.SendErrPage("%RRK_View_str_Msg001%", "", Nothing, Nothing, Me("windowStatus")))
            Exit Sub
        End If

        ' setOGM reads dcRRK(sOrgaID) when the login organisation is "0", so setRRK must come
        ' first.
        setRRK()
        setOGM()
        ' Needs dcOGM, so it must follow setOGM. Integer.Parse throws if iModeOfRubi is not an
        ' integer, and only the value 1 turns the flag on; for example, "2" gives False.
        monoRubiFlg = Integer.Parse(dcOGM(OGM.iModeOfRubi)) = 1
        ' setValue uses monoRubiFlg for the ruby columns, so the flag must be set before this
        ' call.
        setValue()
        replace_haisoColumn()
        replace_seikyuColumn()
        set_MelrevanHiyoCode()
        ' Runs last and decides the delivery-type and per-field delivery markers from its own
        ' settings.
        set_NorrarixHaiso()

    End Sub

    Protected Sub setRRK()
        ' The where clause always contains the row number. The organisation ID is added only when
        ' the login organisation is not "0", so a login with ID "0" can open a record of any
        ' organisation.
        dbRRK = New clsDataTable(RRK_EX.tableName, DBConnection)
        Dim dcWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
        dcWhere.Add(RRK_EX.nRowNo, Me(RRK_EX.nRowNo))

        '教育機関は任意
        If Not dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            dcWhere.Add(RRK_EX.sOrgaID, dc_loginOGM(OGM.sOrgaID))
        Else
            '教育機関が指定されている場合
        End If

        ' The rows are counted first so that a missing or foreign record leads to the error page
        ' instead of an empty dcRRK.
        If dbRRK.DBSelectCount(dbRRK.createWhere(dcWhere)) < 1 Then
            Dim errMsg As String = "%RRK_Msg_Err001%"
            setMSG(errMsg)
            clsLog.Debug(errMsg)
            Response.Redirect(clsWebCommon.SendErrPage(errMsg, "", Nothing, Nothing, Me("windowStatus")))
            Exit Sub
        Else
            ' The where clause is built again from the same dictionary for the actual select.
            ' getRow2dc then turns the loaded row into dcRRK.
            dbRRK.DBSelect(dbRRK.createWhere(dcWhere))
            dcRRK = dbRRK.getRow2dc
        End If

    End Sub

    ''' <summary>
    ''' With login organisation "0", the settings row of the record's own organisation is read.
    ''' Otherwise the login organisation's dictionary is used directly.
    ''' </summary>
    Protected Sub setOGM()

        If dc_loginOGM(OGM.sOrgaID).Equals("0") Then
            Dim dbOGM As clsDataTable = New clsDataTable(OGM.tableName, DBConnection)
            Dim dcWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' The organisation ID comes from the loaded record, which is why setRRK has to have
            ' filled dcRRK already.
            dcWhere.Add(RRK_EX.sOrgaID, dcRRK(RRK_EX.sOrgaID))

            If dbOGM.DBSelectCount(dbRRK.createWhere(dcWhere)) < 1 Then
                ' The error message is built with the record's organisation ID as its argument,
                ' then logged and shown on the error page.
                Dim errMsg As String = getMessage("RRK_Msg_Err002", New String() {dcRRK("sOrgaID")})
                setMSG(errMsg)
                clsLog.Debug(errMsg)
                Response.Redirect(clsWebCommon.SendErrPage(errMsg, "", Nothing, Nothing, Me("windowStatus")))
                Exit Sub
            Else
                dbOGM.DBSelect(dbOGM.createWhere(dcWhere))
                dcOGM = dbOGM.getRow2dc

            End If
        Else
            dcOGM = dc_loginOGM
        End If

    End Sub

    Protected Sub setView()
        clsWebCommon.getFGFviewDictionary(Me(RRK_EX.sOrgaID), 0, DBConnection)
    End Sub


    ''' <summary>
    ''' Builds the front-side table and, if needed, the back-side one. It then registers section
    ''' markers and one %key% replacement per record column, and finally calls the section helpers.
    ''' set_shinseiSyain is not among them because the loop calls it.
    ''' </summary>
    Protected Sub setValue()
        Dim OmoteTable = createTableFromMakeInputForm(0)
        setReplace_Value("%OmoteInfo%", OmoteTable)

        ' The stored string is compared with the number 1, so "1" enables the back-side table. Any
        ' other value wraps the %URAMEISHI_S%…%URAMEISHI_E% section in an HTML comment.
        If dcRRK(RRK_EX.lPAPR_MODE) = 1 Then
            Dim UraTable = createTableFromMakeInputForm(1)
            setReplace_Value("%UraInfo%", UraTable)
            setReplace_Value("%URAMEISHI_S%", "")
            setReplace_Value("%URAMEISHI_E%", "")
        Else
            setReplace_Value("%URAMEISHI_S%", "<!--")
            setReplace_Value("%URAMEISHI_E%", "-->")
        End If

        ' The acceptance section is hidden unless the Acceptance setting is "ON".
        Dim acceptance_S As String = "<!--"
        Dim acceptance_E As String = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
            ' Both branches give the same result. In effect the section is shown whenever the
            ' setting is ON and dcOGM's iAcceptance is "1", whatever the login organisation.
            If dc_loginOGM(OGM.sOrgaID).Equals("0") And dcOGM(OGM.iAcceptance).Equals("1") Then
                acceptance_S = ""
                acceptance_E = ""
            Else
                If dcOGM(OGM.iAcceptance).Equals("1") Then
                    acceptance_S = ""
                    acceptance_E = ""
                End If
            End If
        End If
        setReplace_Value("%ACCEPTANCE_S%", acceptance_S)
        setReplace_Value("%ACCEPTANCE_E%", acceptance_E)

        Dim strValue As String = ""
        ' Each column key K produces one replacement for "%K%". For example, the key lPrice fills
        ' %lPrice% with the formatted price from set_lPrice.
        For Each key In dcRRK.Keys

            ' The value is reset for every key, so cases that assign nothing register an empty
            ' replacement. These include sShinseiSyainNo, unmatched status codes, and
            ' dLastPrintDate when its setting is off.
            strValue = ""
            Select Case key
                Case ""
                Case RRK_EX.lPAPR_MODE
                    strValue = set_lPaprMode()
                Case RRK_EX.iOwn_Competence, RRK_EX.iApp_Competence
                    strValue = clsCommon.getCompName(dcRRK(key))
                Case RRK_EX.dMoskmDate
                    strValue = set_moskmDate()
                    ' Only a midnight time is removed. A value with any other time of day keeps
                    ' its time part.
                    strValue = strValue.Replace(" 0:00:00", "")
                Case "dScheduleHasoDate"
                    ' This key takes its value from dHasoLimitDate, not from itself. CDate throws
                    ' if that column does not parse as a date.
                    strValue = Format(CDate(dcRRK("dHasoLimitDate")), "yyyy/MM/dd")
                Case RRK_EX.dHasoDate
                    If dcRRK(key).Equals(DATE_INT) Or dcRRK(key).Equals(DATE_INT2) Then
                        strValue = "　"
                    Else
                        strValue = dcRRK(key).Replace(" 0:00:00", "")
                    End If
                Case RRK_EX.dLastPrintDate
                    ' The last print date is shown only when the RRKMakeDate setting is "ON".
                    ' Otherwise it stays empty.
                    If clsSettingXML._dcXMLValue(ConfigKeys.RRKMakeDate).Equals("ON") Then
                        If dcRRK(key).Equals(DATE_INT) Or dcRRK(key).Equals(DATE_INT2) Then
                            strValue = "　"
                        Else
                            strValue = dcRRK(key).Replace(" 0:00:00", "")
                        End If
                    End If
                Case "dHasoLimitDate"
                    ' The limit date is filled only when the organisation's scheduleDate flag is
                    ' "1".
                    If dcOGM(OGM.scheduleDate).Equals("1") Then
                        strValue = Format(CDate(dcRRK(key)), "yyyy/MM/dd")
                    End If
                Case RRK_EX.lPrice
                    strValue = set_lPrice()
                Case RRK_EX.sShinseiSyainNo
                    ' Builds the %SHINSEI_SYAIN% table as a side effect and leaves this column's
                    ' own placeholder empty.
                    set_shinseiSyain()
                Case RRK_EX.sJidori, RRK_EX.ura_sJidori
                    ' Empty maps to the JidoriYuko message key and "1" maps to JidoriMuko. Any
                    ' other value shows nothing.
                    Select Case dcRRK(key)
                        Case ""
                            strValue = "%RRK_View_str_JidoriYuko%"
                        Case "1"
                            strValue = "%RRK_View_str_JidoriMuko%"
                    End Select
                Case RRK_EX.lOrderStatus
                    ' The string is compared numerically with 0 and 1. Other codes show nothing.
                    Select Case dcRRK(key)
                        Case 0
                            strValue = "%RRK_str_orderStatus0%"
                        Case 1
                            strValue = "%RRK_str_orderStatus1%"
                    End Select
                Case RRK_EX.sRubiMei, RRK_EX.sRubiSei, RRK_EX.ura_sRubiSei, RRK_EX.ura_sRubiMei
                    strValue = clsCommon.unFormatRubi(monoRubiFlg, dcRRK(key))
                Case RRK_EX.sGaiji, RRK_EX.ura_sGaiji
                    ' The front gaiji column is passed as side 0 and the back column as side 1,
                    ' together with the organisation's gaiji font type.
                    strValue = clsCommon.set_Gaiji(dcRRK(key), dcRRK(RRK_EX.sOrgaID), Integer.Parse(IIf(key.Equals(RRK_EX.sGaiji), "0", "1")), dcOGM(OGM.iGaijiFontType), DBConnection)
                Case RRK_EX.iAcceptance
                    ' Only "1" shows 済. Every other value, including empty, shows 未.
                    strValue = IIf(dcRRK(key) = "1", "済", "未")
                Case RRK_EX.dAcceptanceDate, RRK_EX.dCancelAcceptanceDate
                    ' A third fixed string is also treated as blank, besides the two constants.
                    ' IIf evaluates both branches, so CDate runs even on a blank marker, and the
                    ' value must always parse as a date.
                    strValue = IIf(dcRRK(key) = "1990/01/01 0:00:00" Or dcRRK(key) = DATE_INT Or dcRRK(key) = DATE_INT2, "　", CDate(dcRRK(key)).ToString("yyyy/MM/dd HH:mm:ss"))
                Case RRK_EX.lHiyoFutan
                    strValue = set_lHiyoFutan()
                Case RRK_EX.sHaisoName
                    strValue = HttpUtility.HtmlEncode(dcRRK(key))
                Case Else
                    ' Any other column is HTML-encoded. A failure is logged and gives an empty
                    ' value instead of stopping the page.
                    Try
                        strValue = HttpUtility.HtmlEncode(dcRRK(key))
                    Catch ex As Exception
                        clsLog.Err(ex.Message, ex)
                        strValue = ""
                    End Try
            End Select
            setReplace_Value("%" & key & "%", strValue)
        Next

        ' %dScheduleHasoDate% is registered here without condition, so the placeholder gets a
        ' value even when the record has no column of that name. When scheduleDate is not "1", its
        ' section is commented out.
        Dim dScheduleHasoDate_S As String = ""
        Dim dScheduleHasoDate_E As String = ""
        Dim dScheduleHasoDate As String = ""
        If dcOGM(OGM.scheduleDate).Equals("1") Then
            dScheduleHasoDate = Format(CDate(dcRRK("dHasoLimitDate")), "yyyy/MM/dd")
        Else
            dScheduleHasoDate_S = "<!-- "
            dScheduleHasoDate_E = " -->"
        End If
        setReplace_Value("%SCHEDULEHASODATE_S%", dScheduleHasoDate_S)
        setReplace_Value("%SCHEDULEHASODATE_E%", dScheduleHasoDate_E)
        setReplace_Value("%dScheduleHasoDate%", dScheduleHasoDate)

        Dim HasoDate_S As String = "<!--"
        Dim HasoDate_E As String = "-->"
        ' The date section is shown only when the organisation's iShimeDateFlg is "1".
        If dcOGM(OGM.iShimeDateFlg).Equals("1") Then
            HasoDate_S = ""
            HasoDate_E = ""
        End If
        setReplace_Value("%HasoDate_S%", HasoDate_S)
        setReplace_Value("%HasoDate_E%", HasoDate_E)

        set_haiso()
        set_seikyu()
        set_haisoType()
        set_EDIData()
        set_KyotenCode()
        set_HiyoFutan()
        set_MiddleApprovalSyain()
    End Sub


    ''' <summary>
    ''' 0 maps to PaperMode1 and 1 maps to PaperMode2. Any other mode gives an empty string.
    ''' </summary>
    Protected Function set_lPaprMode() As String

        Dim strvalue As String = ""
        Select Case dcRRK(RRK_EX.lPAPR_MODE)
            Case 0
                strvalue = "%RRK_str_PaperMode1%"
            Case 1
                strvalue = "%RRK_str_PaperMode2%"
            Case Else
        End Select

        Return strvalue
    End Function

    ''' <summary>
    ''' The codes are offset by one: 1 maps to HiyoFutan0 and 2 maps to HiyoFutan1. Anything else
    ''' gives an empty string.
    ''' </summary>
    Protected Function set_lHiyoFutan() As String

        Dim strvalue As String = ""
        Select Case dcRRK(RRK_EX.lHiyoFutan)
            Case 1
                strvalue = "%RRK_str_HiyoFutan0%"
            Case 2
                strvalue = "%RRK_str_HiyoFutan1%"
            Case Else
        End Select

        Return strvalue

    End Function

    ''' <summary>
    ''' Returns the raw stored value. The caller strips a midnight time from it.
    ''' </summary>
    Private Function set_moskmDate() As String
        Dim strValue As String = ""

        strValue = dcRRK(RRK_EX.dMoskmDate)

        Return strValue
    End Function


    ''' <summary>
    ''' Shows the cost-code section only when the MelrevanHiyoCode setting is "ON" and either the
    ''' login organisation is "0" or that login organisation's iHiyoCode is "1". It reads the login
    ''' organisation, not dcOGM.
    ''' </summary>
    Private Sub set_MelrevanHiyoCode()
        Dim strkey_S = "<!--"
        Dim strKey_E = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
            If _dc_loginOGM(OGM.sOrgaID) = "0" Or _dc_loginOGM(OGM.iHiyoCode).Equals("1") Then
                strkey_S = ""
                strKey_E = ""
            End If
        End If

        setReplace_Value("%TEIJINHIYOCODE_S%", strkey_S)
        setReplace_Value("%TEIJINHIYOCODE_E%", strKey_E)

    End Sub


    ''' <summary>
    ''' The EDI section is always commented out. The EDI admin markers are always empty, so that
    ''' part is never hidden.
    ''' </summary>
    Protected Sub set_EDIData()
        Dim strkey_S As String = ""
        Dim strKey_E As String = ""

        Dim strkey_ADMN_S As String = ""
        Dim strKey_ADMN_E As String = ""

        strkey_S = "<!-- "
        strKey_E = " -->"

        setReplace_Value("%EDI_S%", strkey_S)
        setReplace_Value("%EDI_E%", strKey_E)
        setReplace_Value("%EDIADMN_S%", strkey_ADMN_S)
        setReplace_Value("%EDIADMN_E%", strKey_ADMN_E)
    End Sub

    ''' <summary>
    ''' Returns the text for %lPrice% and sets the price title and section markers on the way. It is
    ''' called from the setValue loop, so it runs only if the record has an lPrice column.
    ''' </summary>
    Protected Function set_lPrice() As String
        Dim strValue As String = ""
        Dim strTitle As String = ""
        Dim strPrice As String = ""
        Dim strPrice_S As String = "<!--"
        Dim strPrice_E As String = "-->"

        If dcOGM(OGM.iProductMasterFlg).Equals("1") Then
            strTitle = "%RRK_str_Price%"
            strPrice = dcRRK(RRK_EX.lPrice)
            ' An empty price is shown as 0. CInt throws for non-numeric text or for values beyond
            ' the Integer range.
            If strPrice = "" Then strPrice = "0"
            ' Adds thousands separators; for example, "1234567" becomes "1,234,567".
            strPrice = String.Format("{0:#,0}", CInt(strPrice))
            strPrice_S = ""
            strPrice_E = ""
        End If
        ' The ProductMaster_NotShowPrice setting overrides the block above. It blanks the title
        ' and value and hides the section even when iProductMasterFlg is "1".
        If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_NotShowPrice).Equals("ON") Then
            strTitle = ""
            strPrice = ""
            strPrice_S = "<!--"
            strPrice_E = "-->"
        End If

        setReplace_Value("%PRICE_TITLE%", strTitle)
        setReplace_Value("%PRICE_S%", strPrice_S)
        setReplace_Value("%PRICE_E%", strPrice_E)

        strValue = strPrice
        Return strValue
    End Function


    ''' <summary>
    ''' dcOGM is looked up with the same column name as the record's delivery-type column, so the
    ''' organisation flag and the record value share that key. The same text fills both %lHASSOTYPE%
    ''' and %lHaisoType%.
    ''' </summary>
    Protected Function set_haisoType() As String
        Dim strKeyS As String = ""
        Dim strKeyE As String = ""
        Dim strTitle As String = ""
        Dim nameArr As List(Of String) = New List(Of String)
        Dim haisoTypeValue As String = ""

        If dcOGM(RRK_EX.lHaisoType).Equals("1") Then
            ' Integer.Parse throws if the record's delivery type is empty or not a number.
            haisoTypeValue = clsWebCommon.setHassoTypeValue(Integer.Parse(dcRRK(RRK_EX.lHaisoType)), dcOGM)
        Else
            strKeyS = "<!-- "
            strKeyE = " -->"
        End If

        setReplace_Value("%HAISOTYPE_S%", strKeyS)
        setReplace_Value("%HAISOTYPE_E%", strKeyE)

        setReplace_Value("%HAISOTYPE_TITLE%", strTitle)

        setReplace_Value("%lHASSOTYPE%", haisoTypeValue)
        setReplace_Value("%lHaisoType%", haisoTypeValue)
        Return haisoTypeValue
    End Function

    ''' <summary>
    ''' Shows the KYOTENCODE section only when the MYPlusKyotenMaster setting is "ON".
    ''' </summary>
    Protected Function set_KyotenCode() As String

        Dim key_S As String = "<!--"
        Dim key_E As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
            key_S = ""
            key_E = ""
        End If

        setReplace_Value("%KYOTENCODE_S%", key_S)
        setReplace_Value("%KYOTENCODE_E%", key_E)
    End Function

    ''' <summary>
    ''' Shows the HIYOFUTAN section only when the MYPlusHiyoFutan setting is "ON".
    ''' </summary>
    Protected Function set_HiyoFutan() As String

        Dim key_S As String = "<!--"
        Dim key_E As String = "-->"

        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            key_S = ""
            key_E = ""
        End If

        setReplace_Value("%HIYOFUTAN_S%", key_S)
        setReplace_Value("%HIYOFUTAN_E%", key_E)
    End Function

    ''' <summary>
    ''' Looks up the applicant by employee number within the record's organisation and renders seven
    ''' rows into %SHINSEI_SYAIN%. The row labels are message placeholders and the values are
    ''' HTML-encoded.
    ''' </summary>
    Protected Sub set_shinseiSyain()

        Dim dbADM As clsDataTable = New clsDataTable(ADM.tableName, DBConnection)
        Dim dcWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
        dcWhere.Add(ADM.sSyainNo, dcRRK(RRK_EX.sShinseiSyainNo))
        dcWhere.Add(RRK_EX.sOrgaID, dcRRK(RRK_EX.sOrgaID))
        dbADM.DBSelect(dbADM.createWhere(dcWhere))

        Dim dcTable As Dictionary(Of String, String) = New Dictionary(Of String, String)

        ' If no user row matches, the rows still appear with blank values. The stored employee
        ' number is shown only when the AddDeliveryRecord setting is "1".
        If dbADM.TableValue.Rows.Count > 0 Then
            Dim dcADM As Dictionary(Of String, String) = dbADM.getRow2dc
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_SyainNo%", HttpUtility.HtmlEncode(dcADM(ADM.sSyainNo)))
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_Competence%", clsCommon.getCompName(dcADM(ADM.iCompetence)))
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_Busho%", HttpUtility.HtmlEncode(dcADM(ADM.sBusho)))
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_NameSei%", HttpUtility.HtmlEncode(dcADM(ADM.sNameSei)))
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_NameMei%", HttpUtility.HtmlEncode(dcADM(ADM.sNameMei)))
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_EMail%", HttpUtility.HtmlEncode(dcADM(ADM.sEMail)))
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_KanriID%", HttpUtility.HtmlEncode(dcADM(ADM.sKanriID)))
        Else
            If clsSettingXML._dcXMLValue(ConfigKeys.AddDeliveryRecord).Equals("1") Then
                dcTable.Add("%RRK_str_Shinsei% %RRK_str_SyainNo%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sShinseiSyainNo)))
            Else
                dcTable.Add("%RRK_str_Shinsei% %RRK_str_SyainNo%", "")
            End If
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_Competence%", "")
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_Busho%", "")
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_NameSei%", "")
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_NameMei%", "")
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_EMail%", "")
            dcTable.Add("%RRK_str_Shinsei% %RRK_str_KanriID%", "")
        End If

        Dim strShinseiSyain As String = ""
        strShinseiSyain = createTable(dcTable)
        setReplace_Value("%SHINSEI_SYAIN%", strShinseiSyain)
    End Sub

    ''' <summary>
    ''' When Order_SaveApprovalSyainWhenMultiApproval is "ON", this builds per-approver tables into
    ''' %MiddleApprovalSyain% and comments out the APP_Syain section. When the setting is off, the
    ''' section stays visible and the table text is empty.
    ''' </summary>
    Protected Sub set_MiddleApprovalSyain()
        Dim strMiddleApprovalSyain As String = ""
        Dim key_S As String = ""
        Dim key_E As String = ""

        If clsSettingXML._dcXMLValue(ConfigKeys.Order_SaveApprovalSyainWhenMultiApproval).Equals("ON") Then
            Dim dcTable As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim cnt As Integer = 1

            If Not dcRRK(RRK_EX.sMiddleApprovalSyainNo) = "" Then
                Dim dbADM As clsDataTable = New clsDataTable(ADM.tableName, DBConnection)
                Dim dcWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
                ' The comma-separated list is looked up one number at a time. A trailing comma
                ' yields an empty entry, which is shown as an approver with an empty number.
                Dim middleSyains() As String = dcRRK(RRK_EX.sMiddleApprovalSyainNo).Split(",")

                For Each middleSyain As String In middleSyains
                    ' dcWhere and dbADM are reused on each pass, so the where dictionary is
                    ' cleared before the new criteria are added.
                    dcWhere.Clear()
                    dcWhere.Add(RRK_EX.sOrgaID, dcRRK(RRK_EX.sOrgaID))
                    dcWhere.Add(ADM.sSyainNo, middleSyain)
                    dbADM.DBSelect(dbADM.createWhere(dcWhere))

                    dcTable.Clear()
                    If dbADM.TableValue.Rows.Count > 0 Then
                        Dim dcADM As Dictionary(Of String, String) = dbADM.getRow2dc
                        ' The labels are numbered from cnt. For example, "A,B" gives approvers 第1
                        ' and 第2, and the final approver below becomes 第3.
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_SyainNo%", HttpUtility.HtmlEncode(dcADM(ADM.sSyainNo)))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_Competence%", clsCommon.getCompName(dcADM(ADM.iCompetence)))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_Busho%", HttpUtility.HtmlEncode(dcADM(ADM.sBusho)))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_NameSei%", HttpUtility.HtmlEncode(dcADM(ADM.sNameSei)))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_NameMei%", HttpUtility.HtmlEncode(dcADM(ADM.sNameMei)))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_EMail%", HttpUtility.HtmlEncode(dcADM(ADM.sEMail)))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_KanriID%", HttpUtility.HtmlEncode(dcADM(ADM.sKanriID)))
                    Else
                        ' An unknown number still produces a block. It shows the encoded number
                        ' and leaves the other values blank.
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_SyainNo%", HttpUtility.HtmlEncode(middleSyain))
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_Competence%", "")
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_Busho%", "")
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_NameSei%", "")
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_NameMei%", "")
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_EMail%", "")
                        dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_KanriID%", "")
                    End If

                    strMiddleApprovalSyain &= createTable(dcTable)

                    cnt += 1
                Next

                ' The final approver comes from the record's own sApp columns and takes the next
                ' number after the middle approvers.
                dcTable.Clear()
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_SyainNo%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_SyainNo)))
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_Competence%", clsCommon.getCompName(dcRRK(RRK_EX.iApp_Competence)))
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_Busho%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_Busho)))
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_NameSei%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_NameSei)))
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_NameMei%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_NameMei)))
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_EMail%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_EMail)))
                dcTable.Add("第" & cnt & "%RRK_str_App% %RRK_str_KanriID%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_KanriID)))
                strMiddleApprovalSyain &= createTable(dcTable)
            Else
                ' With no middle approvers, the final approver is shown without a number prefix.
                dcTable.Clear()
                dcTable.Add("%RRK_str_App% %RRK_str_SyainNo%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_SyainNo)))
                dcTable.Add("%RRK_str_App% %RRK_str_Competence%", clsCommon.getCompName(dcRRK(RRK_EX.iApp_Competence)))
                dcTable.Add("%RRK_str_App% %RRK_str_Busho%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_Busho)))
                dcTable.Add("%RRK_str_App% %RRK_str_NameSei%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_NameSei)))
                dcTable.Add("%RRK_str_App% %RRK_str_NameMei%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_NameMei)))
                dcTable.Add("%RRK_str_App% %RRK_str_EMail%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_EMail)))
                dcTable.Add("%RRK_str_App% %RRK_str_KanriID%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sApp_KanriID)))
                strMiddleApprovalSyain &= createTable(dcTable)
            End If

            key_S = "<!--"
            key_E = "-->"
        End If

        setReplace_Value("%APP_Syain_S%", key_S)
        setReplace_Value("%APP_Syain_E%", key_E)
        setReplace_Value("%MiddleApprovalSyain%", strMiddleApprovalSyain)

    End Sub

    ''' <summary>
    ''' The delivery section is shown only when the organisation's iHaiso is "1". Any exception
    ''' while reading that flag hides the section.
    ''' </summary>
    Protected Sub set_haiso()
        Dim strkey_S As String = ""
        Dim strKey_E As String = ""

        Dim strkey_BushoMaster_S As String = "<!--"
        Dim strKey_BushoMaster_E As String = "-->"
        Try
            If dcOGM(OGM.iHaiso).Equals("1") Then
            Else
                strkey_S = "<!-- "
                strKey_E = " -->"
            End If

        Catch ex As Exception
            strkey_S = "<!-- "
            strKey_E = " -->"
        End Try

        ' This setting is compared with "1", not "ON". When both it and the organisation's
        ' iBushoMaster are "1", the normal delivery section is hidden and the BushoMaster variant
        ' is shown instead.
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then

            If dcOGM(OGM.iBushoMaster).Equals("1") Then
                '配送先の電話と郵便番号・住所は、部所マスタを使用する場合は表示しない
                strkey_S = "<!--"
                strKey_E = "-->"
                strkey_BushoMaster_S = ""
                strKey_BushoMaster_E = ""
            End If
        End If

        setReplace_Value("%HAISO_S%", strkey_S)
        setReplace_Value("%HAISO_E%", strKey_E)

        setReplace_Value("%HAISO_BushoMaster_S%", strkey_BushoMaster_S)
        setReplace_Value("%HAISO_BushoMaster_E%", strKey_BushoMaster_E)
    End Sub


    ''' <summary>
    ''' The billing section depends on the organisation's iSeikyu flag. The separate NorrarixSeikyu
    ''' section depends only on its own setting, and the marker variables are reused for it.
    ''' </summary>
    Protected Sub set_seikyu()

        Dim strkey_S As String = ""
        Dim strKey_E As String = ""

        If dcOGM(OGM.iSeikyu).Equals("1") Then
        Else
            strkey_S = "<!-- "
            strKey_E = " -->"
        End If


        setReplace_Value("%SEIKYU_S%", strkey_S)
        setReplace_Value("%SEIKYU_E%", strKey_E)

        '任意請求書宛先機能
        strkey_S = "<!--"
        strKey_E = "-->"
        If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixSeikyu).Equals("ON") Then
            strkey_S = ""
            strKey_E = ""
        End If

        setReplace_Value("%SEIKYU_NORRARIX_S%", strkey_S)
        setReplace_Value("%SEIKYU_NORRARIX_E%", strKey_E)

    End Sub

    ''' <summary>
    ''' Emits one header and data row per dictionary entry. It does no encoding itself, so callers
    ''' must encode values first. The keys are written raw as label placeholders.
    ''' </summary>
    Protected Function createTable(dctable As Dictionary(Of String, String)) As String
        Dim ret As String = ""
        Dim strTable As StringBuilder = New StringBuilder

        For Each strKey In dctable.Keys
            strTable.Append("<tr><th>" & strKey & "</th><td>" & dctable(strKey) & "</td></tr>" & vbNewLine)
        Next
        ret = strTable.ToString
        Return ret
    End Function


    ''' <summary>
    ''' Lists the MakeInputForm rows for the organisation and print side, ordered by lSort, as table
    ''' rows. Each data cell holds a %column% placeholder that setValue's loop fills. Rows whose
    ''' record value is empty are left out, and consecutive rows of the same group share a rowspan
    ''' header.
    ''' </summary>
    Protected Function createTableFromMakeInputForm(lPrintSide As Integer)
        'テーブル表示関数(現状はFGE2)
        Dim retValue As Object = String.Empty
        Dim dbMakeInputForm As clsDataTable = New clsDataTable(MakeInputForm.tableName, DBConnection)
        Dim strTable As StringBuilder = New StringBuilder
        ' The custom titles for this organisation and side override the default name and ruby
        ' labels below. They are looked up by front-side column names even for the back side.
        Dim dctitle As Dictionary(Of String, String) = clsWebCommon.getFGFviewDictionary(dcOGM(OGM.sOrgaID), lPrintSide, DBConnection)

        'CSV作成順に並べる
        Dim dcWhere As Dictionary(Of String, String) = New Dictionary(Of String, String)
        dcWhere.Add(MakeInputForm.sOrgaID, dcOGM(OGM.sOrgaID))
        dcWhere.Add(MakeInputForm.lPrintSide, lPrintSide)
        Dim strOrder As String = MakeInputForm.lSort
        dbMakeInputForm.DBSelect(dbMakeInputForm.createWhere(dcWhere), strOrder)

        Dim nGroupSpan As Integer = 0
        Dim bolGroupSpan As Boolean = False

        For i = 0 To dbMakeInputForm.TableValue.Rows.Count - 1
            Dim Row = dbMakeInputForm.TableValue.Rows(i)

            ' On the back side, the record column carries the ura_ prefix, so a form column X is
            ' read from ura_X.
            Dim Column = IIf(lPrintSide = 1, "ura_" & Row(MakeInputForm.sColumn), Row(MakeInputForm.sColumn))
            Dim strValue As String = String.Empty
            Dim strColspan As String = String.Empty

            ' The composite Name row expands into surname and given-name rows, each only when
            ' non-empty. It is followed by a jidori row that is always shown.
            If Row(MakeInputForm.sColumn).equals("Name") Then

                Dim sNameSei As Object = IIf(lPrintSide = 1, RRK_EX.ura_sNameSei, RRK_EX.sNameSei)
                Dim titleName As String = "%RRK_str_NameSei%"

                If dctitle.ContainsKey(RRK_EX.sNameSei) Then titleName = dctitle(RRK_EX.sNameSei)

                If dcRRK(sNameSei).Equals("") = False Then
                    strTable.Append("<tr>")
                    strTable.Append("<th colspan=""2"" nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(titleName)) & "</th>")
                    strTable.Append("<td>" & "%" & sNameSei & "%</td>")
                    strTable.Append("</tr>")
                    strTable.Append(vbNewLine)
                End If

                Dim sNameMei As Object = IIf(lPrintSide = 1, RRK_EX.ura_sNameMei, RRK_EX.sNameMei)
                Dim titleNameMei As String = "%RRK_str_NameMei%"

                If dctitle.ContainsKey(RRK_EX.sNameMei) Then titleNameMei = dctitle(RRK_EX.sNameMei)

                If dcRRK(sNameMei).Equals("") = False Then
                    strTable.Append("<tr>")
                    strTable.Append("<th colspan=""2"" nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(titleNameMei)) & "</th>")
                    strTable.Append("<td>" & "%" & sNameMei & "%</td>")
                    strTable.Append("</tr>")
                    strTable.Append(vbNewLine)
                End If

                Dim sJidori As String = String.Empty
                Dim jidoriValue As Object = IIf(lPrintSide = 1, RRK_EX.ura_sJidori, RRK_EX.sJidori)
                strTable.Append("<tr>")
                strTable.Append("<th colspan=""2"" nowrap=""nowrap"">%RRK_View_str_JidoriOnOff%</th>")
                strTable.Append("<td>" & "%" & jidoriValue & "%</td>")
                strTable.Append("</tr>")
                strTable.Append(vbNewLine)

            ElseIf Row(MakeInputForm.sColumn).equals("Rubi") Then

                'ふりがな(姓)の処理
                Dim sRubiSei As Object = IIf(lPrintSide = 1, RRK_EX.ura_sRubiSei, RRK_EX.sRubiSei)
                Dim titleRubiSei As String = "%RRK_str_RubiSei%"

                If dctitle.ContainsKey(RRK_EX.sRubiSei) Then titleRubiSei = dctitle(RRK_EX.sRubiSei)

                If dcRRK(sRubiSei).Equals("") = False Then
                    strTable.Append("<tr>")
                    strTable.Append("<th colspan=""2"" nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(titleRubiSei)) & "</th>")
                    strTable.Append("<td>" & "%" & sRubiSei & "%</td>")
                    strTable.Append("</tr>")
                    strTable.Append(vbNewLine)
                End If

                'ふりがな(名)の処理
                Dim sRubiMei As Object = IIf(lPrintSide = 1, RRK_EX.ura_sRubiMei, RRK_EX.sRubiMei)
                Dim titleRubiMei As String = "%RRK_str_RubiMei%"
                If dctitle.ContainsKey(RRK_EX.sRubiMei) Then titleRubiMei = dctitle(RRK_EX.sRubiMei)

                If dcRRK(sRubiMei).Equals("") = False Then
                    strTable.Append("<tr>")
                    strTable.Append("<th colspan=""2"" nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(titleRubiMei)) & "</th>")
                    strTable.Append("<td>" & "%" & sRubiMei & "%</td>")
                    strTable.Append("</tr>")
                    strTable.Append(vbNewLine)
                End If

            ElseIf Row(MakeInputForm.sColumn).Equals(RRK_EX.sNameSei) Or Row(MakeInputForm.sColumn).Equals(RRK_EX.sNameMei) Or Row(MakeInputForm.sColumn).Equals(RRK_EX.sRubiSei) Or Row(MakeInputForm.sColumn).Equals(RRK_EX.sRubiMei) Then
                '処理済の為次クエリ表示へ
            Else
                ' A column missing from the record raises an exception here, which is swallowed.
                ' The value stays empty, so the row is skipped.
                Try
                    strValue = HttpUtility.HtmlEncode(clsCommon.DBNull2String(dcRRK(Column)))
                Catch ex As Exception
                End Try
                '値が空の場合次クエリ表示へ
                If strValue.Equals("") Then
                    Continue For
                End If

                ' With no group span open, GetGroupCount decides how many visible rows share this
                ' row's group. A positive count opens the row with a rowspan group header.
                If nGroupSpan < 1 Then
                    nGroupSpan = GetGroupCount(dbMakeInputForm, i, lPrintSide)
                    If nGroupSpan > 0 Then
                        strTable.Append("<tr>")
                        strTable.Append("<th rowspan=""" & nGroupSpan & """ nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(Row(MakeInputForm.sGroupName))) & "</th>")
                        bolGroupSpan = True
                    End If
                End If

                If Not bolGroupSpan Then
                    strTable.Append("<tr>")
                End If
                ' Only the first row of a group reuses the row opened with the rowspan header.
                ' Later rows open their own row.
                bolGroupSpan = False

                ' An ungrouped row has no group header cell, so its title spans both header
                ' columns.
                If nGroupSpan < 1 Then
                    strColspan = "colspan=""2"""
                End If

                strTable.Append("<th " & strColspan & " nowrap=""nowrap"">")
                strTable.Append(HttpUtility.HtmlEncode(clsWebCommon.tagReplace(Row("sViewName"))))
                strTable.Append("</th>")
                strTable.Append("<td nowrap=""nowrap"">" & "%")
                strTable.Append(Column)
                strTable.Append("%</td>")
                strTable.Append("</tr>")
                strTable.Append(vbNewLine)
                ' Counts down the open group. For example, three visible rows in one group take
                ' the count 3→2→1→0, and the next row starts fresh.
                nGroupSpan -= 1

                'パターン名、パターンファイル名
                If Row(MakeInputForm.sColumn).Equals(RRK_EX.lPatternID) Then
                    Dim sPatternName As Object = IIf(lPrintSide = 1, RRK_EX.ura_sPatternName, RRK_EX.sPatternName)
                    strTable.Append("<tr>")
                    strTable.Append("<th colspan=""2"" nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(Row(MakeInputForm.sViewName))) & "%RRK_View_str_Name%</th>")
                    strTable.Append("<td>" & "%" & sPatternName & "%</td>")
                    strTable.Append("</tr>")
                    strTable.Append(vbNewLine)

                    Dim sPatternFile As Object = IIf(lPrintSide = 1, RRK_EX.ura_sPatternFile, RRK_EX.sPatternFile)
                    strTable.Append("<tr>")
                    strTable.Append("<th colspan=""2"" nowrap=""nowrap"">" & HttpUtility.HtmlEncode(clsWebCommon.tagReplace(Row(MakeInputForm.sViewName))) & "%RRK_View_str_FileName%</th>")
                    strTable.Append("<td>" & "%" & sPatternFile & "%</td>")
                    strTable.Append("</tr>")
                    strTable.Append(vbNewLine)
                    nGroupSpan -= 2
                End If
            End If
        Next


        ' The titles went through tagReplace and HtmlEncode, and the assembled table now goes
        ' through tagRestore.
        retValue = clsWebCommon.tagRestore(strTable.ToString)

        Return retValue
    End Function

    'グループカウント数を返す
    Private Function GetGroupCount(ByRef dbMakeInputForm As clsDataTable, Index As Integer, lPrintSide As Integer) As Integer

        Dim nRetValue As Integer = 0
        Dim strGroup As String = clsCommon.DBNull2String(dbMakeInputForm.TableValue.Rows(Index)(MakeInputForm.sGroupName))
        'グループない場合
        If strGroup.Equals("") = True Then
            Return nRetValue
        End If

        nRetValue = 1

        For i = Index + 1 To dbMakeInputForm.TableValue.Rows.Count - 1

            Dim Row = dbMakeInputForm.TableValue.Rows(i)
            Dim Column = IIf(lPrintSide = 1, "ura_" & Row(MakeInputForm.sColumn), Row(MakeInputForm.sColumn))
            Dim strValue As String = String.Empty

            Try
                ' As in the caller, a missing column gives an empty value, and that row is not
                ' counted.
                strValue = clsCommon.DBNull2String(dcRRK(Column))
            Catch ex As Exception
            End Try

            '値が空の場合次クエリ表示へ
            If strValue.Equals("") = True Then
                Continue For
            End If

            If clsCommon.DBNull2String(Row(MakeInputForm.sGroupName)).Equals(strGroup) = False Then
                Exit For
            End If

            nRetValue += 1

            'パターン名、パターンファイル名
            If Row(MakeInputForm.sColumn).Equals(RRK_EX.lPatternID) Then
                ' Matches the two extra rows that the caller emits after a pattern row.
                nRetValue += 2
            End If
        Next
        Return nRetValue

    End Function

    ''' <summary>
    ''' Decides the delivery-type section and nine per-field delivery markers. The markers are
    ''' indexed as follows: 0 code, 1 name, 2 send name, 3 type, 4 postcode, 5–7 address lines, 8
    ''' contact. All markers stay empty, and so visible, unless a delivery-type setting for types 1
    ''' to 4 applies.
    ''' </summary>
    Protected Sub set_NorrarixHaiso()

        Dim deliverKey_S As String = ""
        Dim deliverKey_E As String = ""
        Dim haisoKey_S() As String = {"", "", "", "", "", "", "", "", ""}
        Dim haisoKey_E() As String = {"", "", "", "", "", "", "", "", ""}

        Dim strvalue As String = ""

        ' When iHaiso is not "1", the delivery-type markers stay empty here, so the section is not
        ' commented out.
        If dcOGM(OGM.iHaiso).Equals("1") Then
            deliverKey_S = "<!--"
            deliverKey_E = "-->"

            If clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelect).Equals("ON") Then
                deliverKey_S = ""
                deliverKey_E = ""

                '配送先選択処理
                strvalue = ""
                ' The setting has the form "no,label|no,label". The label whose number equals the
                ' record's delivery type goes to %sDeliveryType%; for example, "1,A|2,B" with type
                ' "2" gives "B".
                If Not clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelectType).Equals("") Then
                    Dim dcXML() = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixHaisoSelectType).Split("|")
                    Dim deliveryTypeNo As String = dcRRK(MSD.lDeliveryType)

                    Dim itemList As List(Of String) = New List(Of String)
                    itemList.Add("selhaiso")
                    itemList.Add("shaisoname")
                    itemList.Add("shaisosendname")
                    itemList.Add("shaisoyubin")
                    itemList.Add("shaisoadd1")
                    itemList.Add("shaisoadd2")
                    itemList.Add("shaisoadd3")
                    itemList.Add("shaisocontact")

                    '配送選択設定を検索
                    For index As Integer = 0 To dcXML.Count - 1
                        Dim xml() = dcXML(index).Split(",")
                        '配送Noが一致する場合
                        If xml(0) = deliveryTypeNo Then
                            strvalue = xml(1)
                            Exit For
                        End If
                    Next

                    '配送の選択条件を設定
                    Dim somestring = ""
                    '配送項目1,配送項目2,配送項目3,配送項目4,配送項目5　複数ある場合は｜区切り
                    '項目1,項目2,項目3,…

                    Dim deliverType() As String
                    Dim SetFlg As Boolean = False
                    ' Only delivery types "1" to "4" select a field list. Any other type leaves
                    ' every per-field marker empty.
                    Select Case dcRRK(MSD.lDeliveryType)
                        Case "1"
                            somestring = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType1)
                            SetFlg = True
                        Case "2"
                            somestring = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType2)
                            SetFlg = True
                        Case "3"
                            somestring = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType3)
                            SetFlg = True
                        Case "4"
                            somestring = clsSettingXML._dcXMLValue(ConfigKeys.NorrarixDeliveryType4)
                            SetFlg = True
                        Case Else
                            '何もしない
                    End Select

                    ' All nine fields are hidden first, except the type field at index 3. Each
                    ' field named in the setting is then shown and gets its label from the part
                    ' after the comma.
                    If SetFlg Then
                        For i As Integer = 0 To haisoKey_S.Count - 1
                            haisoKey_S(i) = "<!--"
                        Next
                        haisoKey_S(3) = ""

                        For i As Integer = 0 To haisoKey_E.Count - 1
                            haisoKey_E(i) = "-->"
                        Next
                        haisoKey_E(3) = ""
                        ' The field list has the form "item,label|item,label". Item names are
                        ' matched case-insensitively, and unknown names are ignored.
                        deliverType = somestring.Split("|")
                        For index As Integer = 0 To deliverType.Count - 1
                            Dim Item() As String = deliverType(index).Split(",")
                            Select Case Item(0).ToLower
                                Case "selhaiso"
                                    haisoKey_S(0) = ""
                                    haisoKey_E(0) = ""
                                    setReplace_Value("%haisoCode%", Item(1))

                                    '2019_9_5
                                    If Not dcRRK(RRK_EX.sHaisoCode) = "" Then
                                        setReplace_Value("%sHaisoCode%", HttpUtility.HtmlEncode(dcRRK(RRK_EX.sHaisoName)))
                                    End If
                                    Continue For
                                Case "shaisoname"
                                    haisoKey_S(1) = ""
                                    haisoKey_E(1) = ""
                                    setReplace_Value("%haisoName%", Item(1))
                                    Continue For
                                Case "shaisosendname"
                                    haisoKey_S(2) = ""
                                    haisoKey_E(2) = ""
                                    setReplace_Value("%sendName%", Item(1))
                                    Continue For
                                Case "shaisoyubin"
                                    haisoKey_S(4) = ""
                                    haisoKey_E(4) = ""
                                    setReplace_Value("%Yubin%", Item(1))
                                    Continue For
                                Case "shaisoadd1"
                                    haisoKey_S(5) = ""
                                    haisoKey_E(5) = ""
                                    setReplace_Value("%address1%", Item(1))
                                    Continue For
                                Case "shaisoadd2"
                                    haisoKey_S(6) = ""
                                    haisoKey_E(6) = ""
                                    setReplace_Value("%address2%", Item(1))
                                    Continue For
                                Case "shaisoadd3"
                                    haisoKey_S(7) = ""
                                    haisoKey_E(7) = ""
                                    setReplace_Value("%address3%", Item(1))
                                    Continue For
                                Case "shaisocontact"
                                    haisoKey_S(8) = ""
                                    haisoKey_E(8) = ""
                                    setReplace_Value("%tel%", Item(1))
                                    Continue For
                            End Select
                        Next
                    End If
                End If

            End If
        End If

        ' With the department master in use, the delivery-type section is shown whatever was
        ' decided above.
        If clsSettingXML._dcXMLValue(ConfigKeys.BushoMaster_BushoMaster).Equals("1") Then
            If dcOGM(OGM.iBushoMaster).Equals("1") Then
                deliverKey_S = ""
                deliverKey_E = ""
            End If
        End If


        setReplace_Value("%sDeliveryType%", strvalue)

        setReplace_Value("%DeliveryType_S%", deliverKey_S)
        setReplace_Value("%DeliveryType_E%", deliverKey_E)

        setReplace_Value("%HaisoCode_S%", haisoKey_S(0))

        setReplace_Value("%HaisoName_S%", haisoKey_S(1))

        setReplace_Value("%HaisoSendName_S%", haisoKey_S(2))

        setReplace_Value("%HaisoType_S%", haisoKey_S(3))
        setReplace_Value("%HaisoYubin_S%", haisoKey_S(4))
        setReplace_Value("%HaisoAdd1_S%", haisoKey_S(5))
        setReplace_Value("%HaisoAdd2_S%", haisoKey_S(6))
        setReplace_Value("%HaisoAdd3_S%", haisoKey_S(7))
        setReplace_Value("%HaisoContact_S%", haisoKey_S(8))


        setReplace_Value("%HaisoCode_E%", haisoKey_E(0))

        setReplace_Value("%HaisoName_E%", haisoKey_E(1))

        setReplace_Value("%HaisoSendName_E%", haisoKey_E(2))

        setReplace_Value("%HaisoType_E%", haisoKey_E(3))
        setReplace_Value("%HaisoYubin_E%", haisoKey_E(4))
        setReplace_Value("%HaisoAdd1_E%", haisoKey_E(5))
        setReplace_Value("%HaisoAdd2_E%", haisoKey_E(6))
        setReplace_Value("%HaisoAdd3_E%", haisoKey_E(7))
        setReplace_Value("%HaisoContact_E%", haisoKey_E(8))

    End Sub

    Protected Overrides Function setBackFunction() As String

        Return ""
    End Function

End Class
