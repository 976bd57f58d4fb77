' Shared helpers for the web screens. They build redirect URLs and mail bodies from templates.
' They write per-organization JavaScript files from database rows and template files. They render
' the organization select list and the side menu for the login competence. They turn history rows
' into an encrypted CSV order file or a fixed-layout transfer file, and compute order and delivery
' dates against tblHoliday. Every member is Shared, and the only shared state is the two date
' format fields. Behaviour is steered by clsSettingXML._dcXMLValue lookups on ConfigKeys, usually
' compared with "ON" or "1". Rows travel as Dictionary(Of String, String) keyed by column name,
' loaded through clsDataTable.DBSelect, createWhere and getRow2dc, and RRK2bwdPath chains
' setLogoAddPath, getOfficeCodeValues and StringCharReplace on each row before export.
Imports System.IO
Imports System.Resources
Imports System.Globalization
Imports System.Reflection

''' <summary>
''' Inherits clsCommon, but its helpers are still called qualified as clsCommon.xxx. Every member is
''' Shared, so callers never need an instance.
''' </summary>
Public Class clsWebCommon
    Inherits clsCommon
    ''' <summary>
    ''' Slash-separated date pattern. The date routines build date-time text with it and parse it
    ''' back with Date.Parse. They also turn it into a dDayOff filter for DataTable.Select by
    ''' replacing each '/' with '-'.
    ''' </summary>
    Public Shared dateFormat As String = "yyyy/MM/dd"
    ''' <summary>
    ''' Built once from dateFormat by the shared field initializer when the class is first touched.
    ''' Assigning a new dateFormat later does not change this value.
    ''' </summary>
    Public Shared dateTimeFormat As String = dateFormat + " hh:mm:ss"

    Public Enum BoxState
        radio
        check
        hidden
    End Enum

    ''' <summary>
    ''' Member order matches the comma-separated fields of one gaiji setting entry as
    ''' lofColumn2MSDValue reads them by literal index: column name at 0, character position at 1,
    ''' hex font code at 2.
    ''' </summary>
    Public Enum gaijiIndex
        dbColumn
        index
        fontCode
    End Enum


    ''' <summary>
    ''' Marks one slot of a radio or checkbox state array with "checked". The value is parsed as an
    ''' integer and used as the index. Any failure (non-numeric text, Nothing, or an index outside
    ''' the array) falls back to marking slot 0. Example: value "2" on a three-element array sets
    ''' checked(2); value "x" sets checked(0).
    ''' </summary>
    Public Shared Sub set_checked(value As String, ByRef checked() As String)
        Try
            ' The parsed Integer is stored back into the String parameter and converted again when
            ' indexing. Text such as "02" therefore indexes slot 2.
            value = Integer.Parse(value)
            checked(value) = "checked"
        Catch e As Exception
            checked(0) = "checked"
        End Try
    End Sub

    ''' <summary>
    ''' Same parse-and-mark as set_checked, but a failed parse or an out-of-range index leaves the
    ''' array untouched. No default option ends up checked.
    ''' </summary>
    Public Shared Sub set_checked_returnEmpty(value As String, ByRef checked() As String)
        Try
            value = Integer.Parse(value)
            checked(value) = "checked"
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts form text to an Integer and yields 0 for an empty string or non-numeric text. Only
    ''' FormatException is caught: Nothing throws from value.Equals, and digits beyond the Integer
    ''' range raise OverflowException, and both reach the caller.
    ''' </summary>
    Public Shared Function string2int(value As String) As Integer
        Dim ret As Integer = 0
        Try
            If Not value.Equals("") Then
                ret = Integer.Parse(value)
            End If

        Catch ex As FormatException
            ret = 0
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Builds, but does not perform, a relative redirect URL to ErrPage.aspx. Only msg is
    ''' URL-encoded; backURL, windowStatus, mode and the sendDcValue pairs are appended verbatim, so
    ''' callers pass values that are already URL-safe. Example: msg "a b" with backURL "X.aspx"
    ''' gives "ErrPage.aspx?msg=a+b&amp;backURL=X.aspx&amp;windowStatus=".
    ''' </summary>
    Public Shared Function SendErrPage(msg As String, Optional ByVal backURL As String = "",
                                       Optional ByVal sendDcValue As Dictionary(Of String, String) = Nothing,
                                       Optional ByVal backDcValue As Dictionary(Of String, String) = Nothing,
                                       Optional ByVal windowStatus As String = "",
                                       Optional ByVal mode As String = "") As String
        Dim errPage As String = "ErrPage.aspx"
        msg = System.Web.HttpUtility.UrlEncode(msg)
        Dim ret As String = errPage + "?msg=" + msg + "&backURL=" + backURL + "&windowStatus=" + windowStatus
        ' The m parameter appears only for a non-empty mode. windowStatus is always emitted, even
        ' when empty.
        If Not mode = "" Then
            ret += "&m=" + mode
        End If
        If Not IsNothing(sendDcValue) Then
            ' Extra query parameters follow the dictionary's enumeration order, one "&key=value"
            ' each, without any encoding.
            For Each key As String In sendDcValue.Keys()
                ret += "&" + key + "=" + sendDcValue(key)
            Next

        End If
        clsLog.Debug("遷移先 : " + ret)
        Return ret
    End Function

    ''' <summary>
    ''' Loads cgi\MailTemplate\&lt;mode&gt;.txt under the application base directory. The text
    ''' before the first line break becomes the subject, prefixed with the configured subject tag
    ''' and returned through ByRef subject. The function returns the rest of the file.
    ''' </summary>
    Public Shared Function getMailTemplate(mode As String, Optional ByRef subject As String = "") As String
        Dim strTemplatePath As String = clsCommon.getBaseDirectory() & "cgi\MailTemplate\" & mode & ".txt"
        Dim strData As String = clsCommon.OpenFile_getString(strTemplatePath)
        ' A template with no line break turns entirely into the subject and leaves an empty body.
        ' An empty file gives just the subject tag and "".
        subject = clsSettingXML._dcXMLValue(ConfigKeys.MAIL_SUBUJECTTAG) + strData.Split(vbCrLf)(0)
        ' Remove strips exactly as many characters as the subject line has. The returned body
        ' therefore still starts with the line break that ended the subject line.
        strData = strData.Remove(0, strData.Split(vbCrLf)(0).Length)
        Return strData
    End Function

    ''' <summary>
    ''' Variant that first swaps every %key% token for the matching value from a resource set, then
    ''' splits off the subject the same way. Although declared Optional, stringResources is
    ''' enumerated without a check, so callers must pass a resource set.
    ''' </summary>
    Public Shared Function getMailTemplate(mode As String,
                                           Optional ByVal stringResources As ResXResourceSet = Nothing,
                                           Optional ByRef subject As String = "") As String
        Dim strTemplatePath As String = clsCommon.getBaseDirectory() & "cgi\MailTemplate\" & mode & ".txt"
        Dim strData As String = clsCommon.OpenFile_getString(strTemplatePath)
        For Each entry As DictionaryEntry In stringResources
            ' Substitution runs before the subject is cut, so tokens in the first line are
            ' replaced in the subject too. Each resource key is wrapped in percent signs for the
            ' search.
            If strData.Contains("%" & entry.Key & "%") Then
                strData = strData.Replace("%" & entry.Key & "%", entry.Value)
            End If
        Next
        subject = clsSettingXML._dcXMLValue(ConfigKeys.MAIL_SUBUJECTTAG) + strData.Split(vbCrLf)(0)
        strData = strData.Remove(0, strData.Split(vbCrLf)(0).Length)
        Return strData
    End Function

    ''' <summary>
    ''' autoPostBackで選択番号1～3を元に、
    ''' セレクトリストを構成するか
    ''' true  : 成功
    ''' false : 失敗(fileの生成に失敗した時等)
    ''' </summary>
    ''' <param name="orgaID"></param>
    ''' <param name="printSide">0 or 1</param>
    ''' <returns></returns>
    Public Shared Function create_js_AddMaster(orgaID As String, printSide As String) As Boolean
        ' Writes js\<orgaID>\<orgaID>_AddressMaster<printSide>.js with three functions,
        ' OnChangeAddMaster1 to OnChangeAddMaster3. Each reads the value of select selAddMaster<n>
        ' and, for the tblAddMaster row of lType n whose sOfficeID matches, copies address values
        ' into form fields. Returns True once the file is written; any exception (query, data
        ' conversion, file IO) returns False and nothing is logged.
        Dim ret As Boolean = False

        Try
            Dim dbADD As New clsDataTable("tblAddMaster")
            Dim addWhere As New Dictionary(Of String, String)
            addWhere.Add("sOrgaID", orgaID)
            addWhere.Add("lPrintSide", printSide)

            ' One query fetches the rows of every type for this organization and side. They are
            ' split by lType in memory below.
            Dim dtADD As DataTable = dbADD.DBSelect(dbADD.createWhere(addWhere))

            'MASTER
            Dim strJS As New System.Text.StringBuilder
            Dim lstChangeColumn As New List(Of String)
            ' Base names of the target form fields. The generated script writes to <name><n>,
            ' while the source value always comes from the column <name>1. Every one of the three
            ' selects therefore fills its fields from the first address block of the chosen master
            ' row.
            lstChangeColumn.AddRange({"sAddressNm", "sYubin", "sAddressA", "sAddressB", "sAddressC" _
                              , "sTelA", "sTelB", "sFax" _
                              , "sTelFaxD", "sTelFaxE", "sTelFaxF"})

            ' idx serves three purposes at once: the function name suffix, the select element
            ' suffix and the lType filter value.
            For idx As Integer = 1 To 3
                strJS.Append("function OnChangeAddMaster" & idx & "() {" + vbCrLf)
                strJS.Append(clsCommon.gTab(0) & "var index;" + vbCrLf)
                strJS.Append(clsCommon.gTab(0) & "index = document.frm.selAddMaster" & idx & ".value;" + vbCrLf)

                'indexを未設定 -> lstChangeColumnのカラムを初期化
                If clsSettingXML._dcXMLValue(ConfigKeys.AddMasterSelectNonClear).Equals("ON") Then
                    strJS.Append(clsCommon.gTab(0) & "if(index == """"){" + vbCrLf)
                    For Each column As String In lstChangeColumn
                        ' Each assignment sits in its own try/catch. A page that lacks some of
                        ' these fields still gets the remaining ones filled.
                        strJS.Append(clsCommon.gTab(1) & "try{document.frm." & column & idx & ".value="""";}catch(e){}" + vbCrLf)
                    Next
                    strJS.Append(clsCommon.gTab(0) & "}" + vbCrLf)
                End If


                ' DataTable.Select filters the preloaded rows by lType and sorts them by lSort.
                ' The generated if-blocks follow that display order, and rows of other lType
                ' values are never emitted.
                Dim foundRows() As DataRow = dtADD.Select("lType = '" & idx & "'", "lSort")
                For Each foundRow As DataRow In foundRows
                    ' escapeJavascriptString doubles backslashes and escapes both quote
                    ' characters, so the value can sit inside a double-quoted JS literal. The
                    ' parameter is String, so a DBNull value fails the conversion and the whole
                    ' method returns False through the Catch.
                    strJS.Append(clsCommon.gTab(0) & "if(index == """ & escapeJavascriptString(foundRow("sOfficeID")) & """){" + vbCrLf)
                    For Each column As String In lstChangeColumn
                        strJS.Append(clsCommon.gTab(1) & "try{document.frm." & column & idx & ".value=""" & escapeJavascriptString(foundRow(column & "1")) & """;}catch(e){}" + vbCrLf)
                    Next
                    strJS.Append(clsCommon.gTab(0) & "}" + vbCrLf)
                Next

                strJS.Append("}" + vbCrLf)

            Next

            'js\(企業ID)の下に生成
            Dim strFolderPath As String = clsCommon.getBaseDirectory() & "js\" & orgaID & "\"
            ' Creates the per-organization folder on first use. Later calls reuse it.
            If Not Directory.Exists(strFolderPath) Then
                Directory.CreateDirectory(strFolderPath)
            End If
            Dim jsFileName As String = orgaID & "_AddressMaster" & printSide & ".js"
            clsLog.Debug(strFolderPath + jsFileName)
            ' Append False overwrites any earlier file. The encoding from GetEncoding("utf-8")
            ' writes a byte order mark at the start of the file.
            Dim sw As New StreamWriter(strFolderPath & jsFileName, False, System.Text.Encoding.GetEncoding("utf-8"))
            sw.Write(strJS.ToString())
            sw.Close()

            ret = True
        Catch ex As Exception
            ret = False
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' _Haiso.js用のJavascript配列を作る
    ''' False     : 作成なし or 作成失敗
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function create_js_Haiso(orgaID As String, Optional bMakeFolder As Boolean = True) As Boolean
        ' Builds js\<orgaID>\<orgaID>_Haiso.js from the shared template js\_Haiso.js by replacing
        ' its placeholders. %HAISO_CASE% becomes one switch case per tblHaiso row. %HaisoName%
        ' becomes "" or "//" to enable or comment out a template line. %HaisoType_arr% and
        ' %HaisoType% receive code that sets the delivery type. Returns True after writing;
        ' failures are logged and return False.
        Dim ret As Boolean = False

        Try
            Dim dcData As New Dictionary(Of String, String)
            dcData.Add("sOrgaID", orgaID)

            Dim dbHaiso As New clsDataTable("tblHaiso")
            ' The delivery rows stay in dbHaiso.TableValue and are enumerated when the case block
            ' is built.
            dbHaiso.DBSelect(dbHaiso.createWhere(dcData))

            Dim dbOGM As New clsDataTable(OGM.tableName)
            Dim dcOGM As New Dictionary(Of String, String)
            dbOGM.DBSelect(dbOGM.createWhere(dcData))

            ' The organization row is read only for its lHaisoType. Together with a setting, that
            ' value decides whether per-destination delivery types go into the script.
            dcOGM = dbOGM.getRow2dc()

            Dim bHaisoTypeSelect As Boolean = False
            ' Delivery type code is generated only when the organization's lHaisoType is "1" and
            ' SelectHaisoTypeOnHaisoMaster is ON. The same flag also fills the two HaisoType
            ' placeholders further down.
            If dcOGM(OGM.lHaisoType).Equals("1") Then
                If (clsSettingXML._dcXMLValue(ConfigKeys.SelectHaisoTypeOnHaisoMaster).Equals("ON")) Then
                    bHaisoTypeSelect = True
                End If
            End If

            'SELECT文の内容を書き出す
            Dim strCase As New System.Text.StringBuilder
            ' iTab is reset for every row, so case labels sit at tab level 2 and their assignments
            ' at level 3, matching the template's indentation.
            Dim iTab As Integer = 2
            For Each dr As DataRow In dbHaiso.TableValue.Rows
                iTab = 2
                strCase.AppendLine(clsCommon.gTab(iTab) & "case """ & escapeJavascriptString(dr("sHaisoCode")) & """:")
                iTab += 1
                ' The IIf returns either "" or the converted value itself, so the emitted literal
                ' is always the DBNull2String result. It is escaped for a double-quoted JS string.
                ' IIf evaluates both branches each time.
                strCase.AppendLine(clsCommon.gTab(iTab) & "haisoCode = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sHaisoCode")).Equals(""), "", clsCommon.DBNull2String(dr("sHaisoCode")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "haisoName = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sHaisoName")).Equals(""), "", clsCommon.DBNull2String(dr("sHaisoName")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "sendName = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sSendName")).Equals(""), "", clsCommon.DBNull2String(dr("sSendName")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "yubin = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sYubin")).Equals(""), "", clsCommon.DBNull2String(dr("sYubin")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "add1 = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sAdd1")).Equals(""), "", clsCommon.DBNull2String(dr("sAdd1")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "add2 = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sAdd2")).Equals(""), "", clsCommon.DBNull2String(dr("sAdd2")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "add3 = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sAdd3")).Equals(""), "", clsCommon.DBNull2String(dr("sAdd3")))) & """;")
                strCase.AppendLine(clsCommon.gTab(iTab) & "tel = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("sTel")).Equals(""), "", clsCommon.DBNull2String(dr("sTel")))) & """;")

                If bHaisoTypeSelect Then
                    ' lHaisoType is numeric in the table but is emitted as a quoted string. The
                    ' template code compares it with option values, which are strings.
                    strCase.AppendLine(clsCommon.gTab(iTab) & "haisoType = """ & escapeJavascriptString(IIf(clsCommon.DBNull2String(dr("lHaisoType")).Equals(""), "", clsCommon.DBNull2String(dr("lHaisoType")))) & """;")
                End If
                strCase.AppendLine(clsCommon.gTab(iTab) & "break;")
            Next

            ' The template is read fresh on every call. The per-organization file is always
            ' rebuilt from it rather than edited in place.
            Dim haisoPath As String = clsCommon.getBaseDirectory() & "js\_Haiso.js"

            Dim strHaiso As String = clsCommon.OpenFile_getString(haisoPath)
            strHaiso = strHaiso.Replace("%HAISO_CASE%", strCase.ToString())

            'setHaisoValueOnHaisoSelectで、HaisoNameを表示するか
            '表示設定がONで、コンボ選択時にHaisoNameを設定しない設定がONでない場合のみ表示する
            If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") And Not clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_WhenComboSelNotSetHaisoName).Equals("ON") Then
                strHaiso = strHaiso.Replace("%HaisoName%", "")
            Else
                strHaiso = strHaiso.Replace("%HaisoName%", "//")
            End If

            'haisotype

            If bHaisoTypeSelect Then

                'array用
                Dim sb_array As New System.Text.StringBuilder
                'arrayでない時用
                Dim sb_func As New System.Text.StringBuilder

                ' sb_array serves forms where lHaisoType repeats per row and is indexed by index;
                ' sb_func serves a single field. With HaisoDDLHidden ON, the value is assigned to
                ' a hidden input. Otherwise the option whose value equals haisoType is selected.
                ' The try/catch keeps a missing field or option from raising in the browser.
                sb_array.AppendLine("try{")
                If clsSettingXML._dcXMLValue(ConfigKeys.HaisoDDLHidden).Equals("ON") Then
                    '配送方法がComboからHiddenになった場合
                    sb_array.AppendLine(clsCommon.gTab(1) & "document.frm.lHaisoType[index].value = haisoType;")
                Else
                    ' The selector text is concatenated in the browser at run time, so haisoType
                    ' must match an option value literally for the assignment to succeed.
                    sb_array.AppendLine(clsCommon.gTab(1) & "document.frm.lHaisoType[index].querySelector(""option[value='"" + haisoType + ""']"").selected = true;")
                End If
                sb_array.AppendLine("}")
                sb_array.AppendLine("catch(e){")
                sb_array.AppendLine("}")

                '---

                sb_func.AppendLine("try{")
                If clsSettingXML._dcXMLValue(ConfigKeys.HaisoDDLHidden).Equals("ON") Then
                    '配送方法がComboからHiddenになった場合
                    sb_func.AppendLine(clsCommon.gTab(1) & "document.frm.lHaisoType.value = haisoType;")
                Else
                    sb_func.AppendLine(clsCommon.gTab(1) & "document.frm.lHaisoType.querySelector(""option[value='"" + haisoType + ""']"").selected = true;")
                End If
                sb_func.AppendLine("}")
                sb_func.AppendLine("catch(e){")
                sb_func.AppendLine("}")

                strHaiso = strHaiso.Replace("%HaisoType_arr%", sb_array.ToString)
                strHaiso = strHaiso.Replace("%HaisoType%", sb_func.ToString)
            Else
                ' Without delivery type support both placeholders are emptied, so no literal %...%
                ' tokens remain in the generated script.
                strHaiso = strHaiso.Replace("%HaisoType_arr%", "")
                strHaiso = strHaiso.Replace("%HaisoType%", "")

            End If
            'js\(企業ID)の下に生成
            Dim strFolderPath As String = clsCommon.getBaseDirectory() & "js\" & orgaID & "\"
            ' With bMakeFolder False the folder is not created. The writer below then needs it to
            ' exist already, or the exception is logged and False returned.
            If bMakeFolder Then
                If Not Directory.Exists(strFolderPath) Then
                    Directory.CreateDirectory(strFolderPath)
                End If

            End If

            Dim jsFileName As String = orgaID & "_Haiso.js"
            ' Overwrites any earlier file for this organization, written as UTF-8.
            Dim sw As New StreamWriter(strFolderPath & jsFileName, False, System.Text.Encoding.GetEncoding("utf-8"))
            sw.Write(strHaiso)
            sw.Close()

            ret = True
        Catch ex As Exception
            clsLog.Err("Haiso.jsの生成に失敗しました。", ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 企業セレクトリストのHTMLを作成する
    ''' 各画面の、先頭の<form>の下に下記を記載
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function makeOrgaList(emptyColumn As Boolean, selectOrga As String, ByRef DBConnection As clsDBConnection, Optional iMakeType As Integer = 0) As String
        ' Returns HTML for the organization select named selOrga, listing every OGM row except
        ' sOrgaID "0". With iMakeType 1 it returns a plain ID string instead. A selectOrga of "0"
        ' counts as no selection, so no option is marked selected for it.
        If selectOrga.Equals("0") Then
            selectOrga = ""
        End If

        Dim ret As New System.Text.StringBuilder

        Dim dt As New clsDataTable("OGM", DBConnection)
        ' The row with sOrgaID "0" is excluded from both the list and the row count.
        Dim strWhere As String = "sOrgaID <> '0'"    '本体企業は抜く
        Dim orgaRowCount As Integer
        dt.DBSelect(strWhere)
        orgaRowCount = dt.TableValue.Rows.Count
        clsLog.Debug("企業選択リスト行数 : " & orgaRowCount)

        ' iMakeType 1 returns the IDs joined by the two characters backslash and t. VB string
        ' literals have no escapes, so "\t" is literal text, not a tab character. Example: IDs A
        ' and B give "A\tB\t".
        Select Case iMakeType
            Case 1
                Dim oMakeList As String = ""
                For Each dr As DataRow In dt.TableValue.Rows
                    oMakeList &= dr("sOrgaID") & "\t"
                Next
                Return oMakeList

            Case Else
        End Select
        ' The onchange handler passes the chosen value to a CompanySelect function that the
        ' hosting page must define.
        ret.Append("<select id=""radius"" class=""form-control"" NAME=""selOrga"" onchange=""CompanySelect(frm.selOrga.options[frm.selOrga.selectedIndex].value);"">" + vbCrLf)
        ' emptyColumn True prepends an empty-valued first option whose label is a %...% resource
        ' placeholder, substituted later.
        If emptyColumn Then
            '先頭列を空にする場合
            ret.Append("<OPTION VALUE="""">%makeOrgaList_str_notSelect%</OPTION>" + vbCrLf)
        Else
            '先頭列を空にしない場合は、選択リストの行数を数え、
            '0件ならエラー画面のURLを作成する
            If orgaRowCount < 1 Then
                SendErrPage("<br>%makeOrgaList_Msg_Err001%", "MenuOrderSystem.aspx")
            End If
        End If

        For Each dr As DataRow In dt.TableValue.Rows
            ' sOrgaID and sName are HTML-encoded. The selected mark comes from an exact,
            ' case-sensitive comparison of the boxed sOrgaID with selectOrga.
            ret.Append("<OPTION VALUE=""" & System.Web.HttpUtility.HtmlEncode(dr("sOrgaID")) & """" &
                       IIf(dr("sOrgaID").Equals(selectOrga), "selected", "") &
                       ">" &
                       System.Web.HttpUtility.HtmlEncode(dr("sName")) &
                       "</OPTION>" & vbCrLf)
        Next
        ret.Append("</SELECT>" + vbCrLf)

        Return ret.ToString()
    End Function

    ''' <summary>
    ''' 画面に表示する付加項目のDictionary返す
    ''' </summary>
    ''' <param name="orgaID">orgaID</param>
    ''' <param name="printSide">0 or 1</param>
    ''' <returns></returns>
    Public Shared Function getFGFviewDictionary(orgaID As String, printSide As Integer, ByRef DBConnection As clsDBConnection) As Dictionary(Of String, String)
        ' Maps each visible (isHidden 0) MakeInputForm column of one organization and side to its
        ' display label, in lSort order. The label is sViewName, or sGroupName, a space and
        ' sViewName when a group name is set. A duplicate sColumn makes Dictionary.Add throw.
        Dim dcFGF As New Dictionary(Of String, String)
        Dim dbFGF As New clsDataTable("MakeInputForm", DBConnection)
        Dim dcFGFWhere As New Dictionary(Of String, String)
        dcFGFWhere.Add("sOrgaID", orgaID)
        ' printSide and the literal 0 are Integers that become strings on insertion into the
        ' String dictionary.
        dcFGFWhere.Add("lPrintSide", printSide)
        dcFGFWhere.Add("isHidden", 0) 'hiddenでない項目のみ

        dbFGF.DBSelect(dbFGF.createWhere(dcFGFWhere), "lSort")
        For Each dr As DataRow In dbFGF.TableValue.Rows
            If dr("sGroupName").Equals("") Then
                ' Example: group "Office" with view name "Tel" gives the label "Office Tel"; an
                ' empty group gives just "Tel".
                dcFGF.Add(dr("sColumn"), dr("sViewName"))
            Else
                dcFGF.Add(dr("sColumn"), dr("sGroupName") & " " & dr("sViewName"))
            End If
        Next

        Return dcFGF
    End Function

    ''' <summary>
    ''' 履歴から注文データを作成し、暗号化したファイルとして出力する
    ''' </summary>
    ''' <param name="dbRRK">注文データにしたい履歴</param>
    ''' <param name="dc_loginADM">ログインした人</param>
    ''' <param name="dc_loginOGM">ログインした企業</param>
    ''' <returns>暗号化した注文データファイルのパス</returns>
    Public Shared Function RRK2bwdPath(dbRRK As clsDataTable, dc_loginADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String), ByRef cKey As clsCipher_Decording) As String
        ' Converts each history row into a dictionary, enriches it according to settings, writes
        ' all rows as one CSV to a temporary file under work\, and encrypts that file with cKey
        ' into work\order\<yyyy>\<yyyyMM>\. It then deletes the temporary file and returns the
        ' encrypted path. dbPTM shares the history table's connection and is re-queried per row.
        Dim dbPTM As New clsDataTable("PTM", dbRRK.dbconnect)

        '履歴件数分のDictionary
        Dim lstMSDData As New List(Of Dictionary(Of String, String))

        Dim tblOGM As clsDataTable = Nothing
        ' Only a login under organization "0" needs the whole organization table, because its
        ' history rows can belong to many organizations. Other logins use the flag of their own
        ' organization.
        If clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
            If dc_loginOGM(OGM.sOrgaID) = "0" Then
                '履歴データの所属企業ごとの外人フラグを調べる為必要
                tblOGM = New clsDataTable("OGM", dbRRK.dbconnect)
                tblOGM.DBSelect("sOrgaID <> '0'")
            End If
        End If

        For Each drRRK In dbRRK.TableValue.Rows
            Dim dcRRK = dbRRK.getRow2dc(drRRK)
            Dim dcPTM As New Dictionary(Of String, String)
            dcPTM.Add("sOrgaID", dcRRK("sOrgaID"))
            dcPTM.Add("lID", dcRRK("lPatternID"))
            ' Replaces the front pattern ID with the matching PTM row's lIDSeisaku. When no PTM
            ' row matches, the original lPatternID stays in place.
            dbPTM.DBSelect(dbPTM.createWhere(dcPTM))
            If dbPTM.TableValue.Rows.Count > 0 Then
                dcRRK("lPatternID") = dbPTM.TableValue.Rows(0)("lIDSeisaku")
            End If
            'うらパターンも同様にパターン制作番号を取得
            If Not dcRRK("ura_lPatternID").Equals("") And Not dcRRK("ura_lPatternID").Equals("0") Then
                dcPTM.Clear()
                dcPTM.Add("sOrgaID", dcRRK("sOrgaID"))
                dcPTM.Add("lID", drRRK("ura_lPatternID"))
                dbPTM.DBSelect(dbPTM.createWhere(dcPTM))
                If dbPTM.TableValue.Rows.Count > 0 Then
                    dcRRK("ura_lPatternID") = dbPTM.TableValue.Rows(0)("lIDSeisaku")
                End If
            End If

            ' Double-line conversion applies to a row when the relevant iGaikinFlg is "1" or "2".
            ' Under organization "0" the flag comes from the row's own organization in the
            ' preloaded table; otherwise it comes from the login organization. A login
            ' organization dictionary without iGaikinFlg skips the conversion entirely.
            If clsSettingXML._dcXMLValue(ConfigKeys.DoubleLine).Equals("ON") Then
                If dc_loginOGM.ContainsKey(OGM.iGaikinFlg) Then
                    Dim chMack As Boolean = False
                    If dc_loginOGM(OGM.sOrgaID) = "0" Then
                        ' The preloaded OGM rows are filtered in memory instead of issuing one
                        ' query per history row.
                        Dim dtOGM As DataRow() = tblOGM.TableValue.Select("sOrgaID='" & dcRRK(RRK_EX.sOrgaID) & "'")
                        If dtOGM.Count > 0 Then
                            Dim NewGaikinFlg As Object = dtOGM(0)(OGM.iGaikinFlg)
                            If NewGaikinFlg = "1" OrElse NewGaikinFlg = "2" Then
                                chMack = True
                            End If
                        End If
                    Else
                        Select Case dc_loginOGM(OGM.iGaikinFlg)
                            Case "1", "2"
                                chMack = True
                            Case Else
                        End Select
                    End If

                    If chMack = True Then
                        Call clsDratatia.Dratatia_ShikakuDoubleLine(dcRRK)
                    End If
                End If
            End If

            ' Loads the card's front MSD row and, if present, its back row, and lets
            ' setLogoAddPath write logo file names into the history's parts selection. The front
            ' row is passed twice for the front call because it is both the side being processed
            ' and the reference.
            If clsSettingXML._dcXMLValue(ConfigKeys.LogoAdd).Equals("ON") Then
                Dim dcADDPatternMSD_Omote As New Dictionary(Of String, String)
                Dim dcADDPatternMSD_Ura As New Dictionary(Of String, String)

                Dim dbMSD As New clsMSDTable("")
                Dim dcMSDWhere As New Dictionary(Of String, String)
                dcMSDWhere.Add(MSD.sOrgaID, dcRRK(MSD.sOrgaID))
                dcMSDWhere.Add(MSD.sSyainNo, dcRRK(MSD.sSyainNo))
                dcMSDWhere.Add(MSD.lKigawari, dcRRK(MSD.lKigawari))
                dcMSDWhere.Add(MSD.sMeishiNo, dcRRK(MSD.sMeishiNo))

                dcMSDWhere.Add(MSD.lPrintSide, "0")

                dbMSD.DBSelect(dbMSD.createWhere(dcMSDWhere))
                dcADDPatternMSD_Omote = dbMSD.getRow2dc()

                setLogoAddPath(dcRRK, dcADDPatternMSD_Omote, dcADDPatternMSD_Omote, dbPTM)

                ' The same where dictionary is reused with only the print side switched to "1".
                dcMSDWhere(MSD.lPrintSide) = "1"
                dbMSD.DBSelect(dbMSD.createWhere(dcMSDWhere))
                ' The back side is processed only when a back MSD row exists. setLogoAddPath reads
                ' the back side's selection texts from the front MSD passed alongside it.
                If dbMSD.TableValue.Rows.Count > 0 Then
                    'うら面はおもて面のMSDも使って判定する
                    dcADDPatternMSD_Ura = dbMSD.getRow2dc()
                    setLogoAddPath(dcRRK, dcADDPatternMSD_Ura, dcADDPatternMSD_Omote, dbPTM)
                End If
            End If

            ' Keys are copied to a list first, so values can be reassigned during the loop without
            ' enumerating the dictionary being changed.
            Dim ListDcKey As New List(Of String)(dcRRK.Keys)
            For Each key As String In ListDcKey
                ' Doubles every double quote in each value, the CSV convention for quotes inside
                ' quoted fields. Example: a"b becomes a""b.
                dcRRK(key) = dcRRK(key).Replace("""", """""")
                Select Case key
                    Case "sPartsSentaku1",
                         "sPartsSentaku2",
                         "sPartsSentaku3",
                         "sPartsSentaku4",
                         "ura_sPartsSentaku1",
                         "ura_sPartsSentaku2",
                         "ura_sPartsSentaku3",
                         "ura_sPartsSentaku4"

                        ' Parts selections stored with a .png name are exported with .pdf. Replace
                        ' changes every occurrence, e.g. logo.png becomes logo.pdf.
                        dcRRK(key) = dcRRK(key).Replace(".png", ".pdf")

                End Select

                ' When sSeikyuCode has the form code<TAB>name, only the text after the first tab
                ' is kept. A value without a tab splits into one element, so index 1 throws and
                ' the Catch leaves the value unchanged. Example: "C01<TAB>Shop" becomes "Shop".
                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    If key = MSD.sSeikyuCode Then
                        '「取引先コード TAB 取引先名」から取引先名を取り出して保持する
                        Dim strSplitedData() As String = Nothing
                        strSplitedData = Split(dcRRK("sSeikyuCode"), vbTab)
                        Try
                            dcRRK("sSeikyuCode") = strSplitedData(1)
                        Catch ex As Exception
                            'TAB区切りではないデータの場合はそのまま
                        End Try
                    End If
                End If
            Next

            If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
                ' Overwrites address fields with the data linked to the employee's office code;
                ' the called routine checks the same setting again.
                Call getOfficeCodeValues(dcRRK)
            End If

            ' These four keys are added, not assigned. A history row that already carries one of
            ' them makes Add raise ArgumentException.
            If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                dcRRK.Add("sSeikyuTanto", dcRRK("sSeikyuSyainNo"))
                dcRRK.Add("sTorihikiCode", dcRRK("sSeikyuCode") + vbTab + dcRRK("sSeikyuName"))
                dcRRK.Add("lTanka", dcRRK("lPrice"))
                dcRRK.Add("sHinmeiCode", dcRRK("sProductCode"))
            End If

            ' Expects an ADM row for the history row's organization and employee, since Rows(0) is
            ' read directly. The same QR code value is applied to side 0 and side 1.
            If clsSettingXML._dcXMLValue(ConfigKeys.ADM_QRCode).Equals("1") Then
                Dim dbADM As New clsDataTable(ADM.tableName)
                Dim dcWhereADM As New Dictionary(Of String, String)
                dcWhereADM.Add(ADM.sOrgaID, dcRRK(RRK_EX.sOrgaID))
                dcWhereADM.Add(ADM.sSyainNo, dcRRK(RRK_EX.sSyainNo))
                dbADM.DBSelect(dbADM.createWhere(dcWhereADM))

                clsQRCode.RRKEXSetADMQRCode(0, dcRRK, dbADM.TableValue.Rows(0)(ADM.sQRCode).ToString)
                clsQRCode.RRKEXSetADMQRCode(1, dcRRK, dbADM.TableValue.Rows(0)(ADM.sQRCode).ToString)
            End If

            ' With history data (bRRK True), configured side "1" entries target the ura_ prefixed
            ' columns of the same dictionary.
            If Not clsSettingXML._dcXMLValue(ConfigKeys.StringCharReplace) = "" Then
                StringCharReplace(clsSettingXML._dcXMLValue(ConfigKeys.StringCharReplace), dcRRK, True)
            End If

            ' With both settings on, the shipping date column is overwritten with the shipping
            ' limit date before export.
            If clsSettingXML._dcXMLValue(ConfigKeys.BELNEZA_TokureiShinsei).Equals("1") Then
                If clsSettingXML._dcXMLValue(ConfigKeys.Haiso_HaisoTypeExpAndExtraExp).Equals("ON") Then
                    dcRRK(RRK_EX.dHasoDate) = dcRRK(RRK_EX.dHasoLimitDate)
                End If
            End If

            lstMSDData.Add(dcRRK)
        Next
        '暗号化前データ出力

        Dim strEncryptBefore As String = clsAboutCSV.ListDictionary2ExportCSV(lstMSDData)
        clsLog.Debug("履歴から吐き出される注文データ(暗号化前)" + vbCrLf + strEncryptBefore)

        Dim strBaseWork As String = clsCommon.getBaseDirectory() & "\work\"
        ' A GUID file name keeps concurrent calls from sharing the temporary file. AppendAllText
        ' creates the file, and a trailing line break is added.
        Dim strThisFileName As String = Guid.NewGuid.ToString()
        IO.File.AppendAllText(strBaseWork + strThisFileName, strEncryptBefore + vbCrLf, System.Text.Encoding.GetEncoding("utf-8"))

        ' Output folders are bucketed by the year and year-month of the current time.
        ' CreateDirectory does nothing when they already exist.
        Dim strMkDir As String = clsCommon.getBaseDirectory() & "\work\order\" & Format(Now, "yyyy") & "\" & Format(Now, "yyyyMM") & "\"
        Dim strEncryptFileName As String = ""
        IO.Directory.CreateDirectory(strMkDir)
        ' The name joins the login organization, the login employee, a minute timestamp and a
        ' second GUID, so two exports in the same minute still get different names.
        strEncryptFileName = dc_loginADM("sOrgaID") + "_" + dc_loginADM("sSyainNo") + "_" + Format(Now, "yyyyMMdd_HHmm") + Guid.NewGuid.ToString() + ".bwd"
        ' cKey reads the temporary file and writes the encrypted copy. The temporary file is
        ' deleted only after EncryptFile returns.
        cKey.EncryptFile(strBaseWork + strThisFileName, strMkDir + strEncryptFileName)
        File.Delete(strBaseWork + strThisFileName)
        Return strMkDir + strEncryptFileName
    End Function

    ''' <summary>
    '''  sReplaceSetting　に設定されている文字変換のリスト
    '''  カラム名,面,置換前文字,16進数の文字コード　の形式でカンマで指定する
    '''  複数設定したい場合は、|で区切ること
    ''' </summary>
    ''' <param name="sReplaceSetting">File.configより取得した設定値</param>
    ''' <param name="dcMSD">対象データ</param>
    ''' <param name="bRRK">履歴か?</param>
    ''' <remarks></remarks>
    Public Shared Sub StringCharReplace(sReplaceSetting As String, ByRef dcMSD As Dictionary(Of String, String), bRRK As Boolean)
        ' Setting format: entries separated by "|", each "column,side,search,hexcode". Every
        ' occurrence of search in the column is replaced by the character whose Unicode code point
        ' is hexcode. Example: "sNameSei,0,~,3000" replaces each "~" in sNameSei with the
        ' character at U+3000.
        Dim sSide As String
        ' sSide is needed only for single-side MSD data, where each entry's side field is compared
        ' with the row's lPrintSide.
        If bRRK = False Then
            sSide = dcMSD("lPrintSide")
        End If

        Dim setting() As String = sReplaceSetting.Split("|")
        Dim settingcols() As String
        Dim sColumnName As String
        For i As Integer = 0 To setting.Count - 1
            settingcols = setting(i).Split(",")

            ' History data keeps both sides in one dictionary, with back columns prefixed "ura_".
            ' A side "1" entry therefore edits ura_<column>, and any other side value edits the
            ' plain column.
            If bRRK = True Then
                sColumnName = settingcols(0)
                If settingcols(1) = "1" Then
                    sColumnName = "ura_" + settingcols(0)
                End If
                If dcMSD.ContainsKey(sColumnName) Then
                    ' Columns absent from the dictionary are skipped silently. An entry with fewer
                    ' than four fields or an invalid hex code throws out of this method.
                    dcMSD(sColumnName) = dcMSD(sColumnName).Replace(settingcols(2), Convert.ToString(Char.ConvertFromUtf32(Convert.ToInt32(settingcols(3), 16))))
                End If
            Else
                ' MSD data holds one side, so only entries whose side field equals that row's
                ' lPrintSide apply.
                If settingcols(1) = sSide Then
                    sColumnName = settingcols(0)
                    If dcMSD.ContainsKey(sColumnName) Then
                        dcMSD(sColumnName) = dcMSD(sColumnName).Replace(settingcols(2), Convert.ToString(Char.ConvertFromUtf32(Convert.ToInt32(settingcols(3), 16))))
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    '''  オフィスコードを使用する設定の場合に、オフィスコードに所属するデータを取得
    ''' </summary>
    ''' <param name="dcOfficeCodeMasterRRK">itemValcode使用する場合は、予め呼び出し元でセットしておく必要あり</param>
    ''' <remarks></remarks>
    Public Shared Sub getOfficeCodeValues(ByRef dcOfficeCodeMasterRRK As Dictionary(Of String, String))
        ' When ADMNewAddLink is ON and the row's organization has lADMNewADDLink 1, it reads the
        ' employee's sOfficeCode from ADM, then the tblADMlinkADR row for that organization and
        ' office code. Address data from that row is copied into the passed dictionary: front
        ' columns under their own names, sU_ columns mapped to ura_ names. It returns early,
        ' leaving the dictionary untouched, when the organization is missing or linking is off.
        Dim socOfficeCode As String
        Dim dcRRK As Dictionary(Of String, String)

        If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") Then
            '新住所リンク使用時

            clsLog.Debug("オフィスコードから住所情報を取得")
            socOfficeCode = String.Empty
            ' dcRRK refers to the same dictionary object as the parameter. Reads go through dcRRK
            ' and writes through the parameter, but both hit one object.
            dcRRK = dcOfficeCodeMasterRRK

            '企業の設定を取得
            Dim dtOGM As New clsDataTable(OGM.tableName)
            Dim dcOGMWhere As New Dictionary(Of String, String)
            dcOGMWhere.Add(RRK_EX.sOrgaID, dcRRK(RRK_EX.sOrgaID))

            ' The count query comes first, so a missing organization is logged and skipped before
            ' Rows(0) would be read.
            If dtOGM.DBSelectCount(dtOGM.createWhere(dcOGMWhere)) = 0 Then
                clsLog.Err("対象企業が存在しない")
                Exit Sub
            End If
            dtOGM.DBSelect(dtOGM.createWhere(dcOGMWhere))

            ' A DBNull link setting is checked before Val, so a NULL column simply disables
            ' linking.
            If IsDBNull(dtOGM.TableValue.Rows(0)(OGM.lADMNewADDLink)) Then
                'ADMとtblADMlinkADRの住所を紐づける設定をしていない
                Exit Sub
            End If

            ' Val reads only a leading number and yields 0 for non-numeric text. Example: "1"
            ' enables linking, while "", "2" or "x" disable it.
            If Not Val(dtOGM.TableValue.Rows(0)(OGM.lADMNewADDLink)) = 1 Then
                'ADMとtblADMlinkADRの住所を紐づける設定をしていない
                Exit Sub
            End If


            'オフィスコードを取得
            Dim dtADM As New clsDataTable(ADM.tableName)
            Dim dcADM As New Dictionary(Of String, String)

            Dim dcADMWhere As New Dictionary(Of String, String)
            dcADMWhere.Add(ADM.sOrgaID, dcRRK(RRK_EX.sOrgaID))
            dcADMWhere.Add(ADM.sSyainNo, dcRRK(RRK_EX.sSyainNo))

            dtADM.DBSelect(dtADM.createWhere(dcADMWhere))
            dcADM = dtADM.getRow2dc()

            ' An unknown employee is logged and leaves the office code empty. The link lookup
            ' below then searches for an empty office code.
            If dcADM.Count > 0 Then
                socOfficeCode = dcADM(ADM.sOfficeCode)
            Else
                clsLog.Warn("[sOrgaID：" & dcRRK(ADM.sOrgaID) & " sSyainNo：" & dcRRK(ADM.sSyainNo) & "]　企業ID、社員番号に対応する社員が存在しない")
                socOfficeCode = ""
            End If

            Dim dtADMlinkADR As New clsDataTable(tblADMlinkADR.tableName)
            Dim dcADMlinkADR As New Dictionary(Of String, String)

            Dim dcADMlinkADRWhere As New Dictionary(Of String, String)
            dcADMlinkADRWhere.Add(tblADMlinkADR.sOrgaID, dcRRK(MSD.sOrgaID))
            dcADMlinkADRWhere.Add(tblADMlinkADR.sOfficeCode, socOfficeCode)
            ' The where text is built once and reused for both the count and the select.
            Dim strDBColumnValue As String = dtADMlinkADR.createWhere(dcADMlinkADRWhere, , , , True)

            ' With no link row, dcADMlinkADR stays empty, which routes the code below to the
            ' blanking branch.
            If dtADMlinkADR.DBSelectCount(strDBColumnValue) > 0 Then
                dtADMlinkADR.DBSelect(strDBColumnValue)
                dcADMlinkADR = dtADMlinkADR.getRow2dc()
            Else
                clsLog.Warn("[sOrgaID：" & dcRRK(ADM.sOrgaID) & " sSyainNo：" & dcRRK(ADM.sSyainNo) & "]　オフィスコードに対応するデータがtblADMlinkADRに存在しない")
            End If


            'dcRRKの要素作成
            Dim strtargetColumun As String = String.Empty
            ' Maps back-side link columns (sU_ prefix) to the history's ura_ column names.
            ' Front-side columns need no entry because their names are identical in both tables.
            Dim dcADMlinkADREXcolumn As New Dictionary(Of String, String) From {{tblADMlinkADR.sU_AddressA1, RRK_EX.ura_sAddressA1},
                                                                                {tblADMlinkADR.sU_AddressB1, RRK_EX.ura_sAddressB1},
                                                                                {tblADMlinkADR.sU_AddressC1, RRK_EX.ura_sAddressC1},
                                                                                {tblADMlinkADR.sU_AddressNm1, RRK_EX.ura_sAddressNm1},
                                                                                {tblADMlinkADR.sU_TelA1, RRK_EX.ura_sTelA1},
                                                                                {tblADMlinkADR.sU_TelB1, RRK_EX.ura_sTelB1},
                                                                                {tblADMlinkADR.sU_Yubin1, RRK_EX.ura_sYubin1},
                                                                                {tblADMlinkADR.sU_AddressA2, RRK_EX.ura_sAddressA2},
                                                                                {tblADMlinkADR.sU_AddressB2, RRK_EX.ura_sAddressB2},
                                                                                {tblADMlinkADR.sU_AddressC2, RRK_EX.ura_sAddressC2},
                                                                                {tblADMlinkADR.sU_AddressA3, RRK_EX.ura_sAddressA3},
                                                                                {tblADMlinkADR.sU_AddressB3, RRK_EX.ura_sAddressB3},
                                                                                {tblADMlinkADR.sU_AddressNm2, RRK_EX.ura_sAddressNm2},
                                                                                {tblADMlinkADR.sU_AddressNm3, RRK_EX.ura_sAddressNm3},
                                                                                {tblADMlinkADR.sU_Fax1, RRK_EX.ura_sFax1},
                                                                                {tblADMlinkADR.sU_Fax2, RRK_EX.ura_sFax2},
                                                                                {tblADMlinkADR.sU_Fax3, RRK_EX.ura_sFax3},
                                                                                {tblADMlinkADR.sU_TelA2, RRK_EX.ura_sTelA2},
                                                                                {tblADMlinkADR.sU_TelA3, RRK_EX.ura_sTelA3},
                                                                                {tblADMlinkADR.sU_TelB2, RRK_EX.ura_sTelB2},
                                                                                {tblADMlinkADR.sU_TelB3, RRK_EX.ura_sTelB3},
                                                                                {tblADMlinkADR.sU_TelFaxD1, RRK_EX.ura_sTelFaxD1},
                                                                                {tblADMlinkADR.sU_TelFaxD2, RRK_EX.ura_sTelFaxD2},
                                                                                {tblADMlinkADR.sU_TelFaxD3, RRK_EX.ura_sTelFaxD3},
                                                                                {tblADMlinkADR.sU_TelFaxE1, RRK_EX.ura_sTelFaxE1},
                                                                                {tblADMlinkADR.sU_TelFaxE2, RRK_EX.ura_sTelFaxE2},
                                                                                {tblADMlinkADR.sU_TelFaxE3, RRK_EX.ura_sTelFaxE3},
                                                                                {tblADMlinkADR.sU_TelFaxF1, RRK_EX.ura_sTelFaxF1},
                                                                                {tblADMlinkADR.sU_TelFaxF2, RRK_EX.ura_sTelFaxF2},
                                                                                {tblADMlinkADR.sU_TelFaxF3, RRK_EX.ura_sTelFaxF3},
                                                                                {tblADMlinkADR.sU_Yubin2, RRK_EX.ura_sYubin2},
                                                                                {tblADMlinkADR.sU_Yubin3, RRK_EX.ura_sYubin3},
                                                                                {tblADMlinkADR.sU_AddressC3, RRK_EX.ura_sAddressC3}}
            clsLog.Debug("sOfficeCode：" & socOfficeCode)
            ' Link row found: only the name, post code, address A–C and telephone A–B columns of
            ' block 1, front and back, are copied. Every other link column is ignored.
            If dcADMlinkADR.Count > 0 Then
                For Each columnADMlinkADR As String In dtADMlinkADR.GetColumns()
                    Select Case columnADMlinkADR
                        Case tblADMlinkADR.lPrintSide, tblADMlinkADR.sOfficeCode, tblADMlinkADR.sOrgaID
                            '無処理

                        Case tblADMlinkADR.sAddressNm1, tblADMlinkADR.sYubin1, tblADMlinkADR.sAddressA1, tblADMlinkADR.sAddressB1, tblADMlinkADR.sAddressC1, tblADMlinkADR.sTelA1, tblADMlinkADR.sTelB1,
                      tblADMlinkADR.sU_AddressNm1, tblADMlinkADR.sU_Yubin1, tblADMlinkADR.sU_AddressA1, tblADMlinkADR.sU_AddressB1, tblADMlinkADR.sU_AddressC1, tblADMlinkADR.sU_TelA1, tblADMlinkADR.sU_TelB1
                            ' Column names containing "sU_" go through the map; all others are
                            ' used as they are.
                            If Not columnADMlinkADR.Contains("sU_") Then
                                strtargetColumun = columnADMlinkADR
                            Else
                                strtargetColumun = dcADMlinkADREXcolumn.Item(columnADMlinkADR)
                            End If

                            ' Existing keys are overwritten and missing ones are added, so the
                            ' dictionary always ends up holding these columns.
                            If dcOfficeCodeMasterRRK.ContainsKey(strtargetColumun) Then
                                'あり
                                dcOfficeCodeMasterRRK(strtargetColumun) = dcADMlinkADR(columnADMlinkADR)
                            Else
                                'なし
                                dcOfficeCodeMasterRRK.Add(strtargetColumun, dcADMlinkADR(columnADMlinkADR))
                            End If
                            clsLog.Debug(columnADMlinkADR & "：" & dcADMlinkADR(columnADMlinkADR))

                        Case Else
                            '無処理
                    End Select
                Next
            Else
                ' No link row: unlike the found branch, every non-key column of the link table is
                ' set to "", including blocks 2 and 3. Every sU_ column in the table must appear
                ' in the map, or Item throws KeyNotFoundException.
                For Each columnADMlinkADR As String In dtADMlinkADR.GetColumns()
                    Select Case columnADMlinkADR
                        Case tblADMlinkADR.lPrintSide, tblADMlinkADR.sOfficeCode, tblADMlinkADR.sOrgaID
                            Continue For

                        Case Else
                            '無処理
                    End Select

                    If Not columnADMlinkADR.Contains("sU_") Then
                        strtargetColumun = columnADMlinkADR
                    Else
                        strtargetColumun = dcADMlinkADREXcolumn.Item(columnADMlinkADR)
                    End If

                    If dcOfficeCodeMasterRRK.ContainsKey(strtargetColumun) Then
                        'あり
                        dcOfficeCodeMasterRRK(strtargetColumun) = ""
                    Else
                        'なし
                        dcOfficeCodeMasterRRK.Add(strtargetColumun, "")
                    End If
                    clsLog.Debug(columnADMlinkADR & "：")
                Next

            End If


        End If

    End Sub

    ''' <summary>
    ''' Builds one fixed-layout record per history row and writes them all in code page 932 to
    ''' sSaveFilePath, or to work\MDKC750S under the base directory when the path is empty. Returns
    ''' the path used. Fields come from settings, the order date, sSeikyuCode, the applicant number,
    ''' the quantity and the unit price. Records end with LF.
    ''' </summary>
    Public Shared Function RRK2TransferData(dbRRK As clsDataTable, sSaveFilePath As String) As String
        Dim strRet As String = ""
        Dim strWork As String = ""
        Dim bMeishi As Boolean

        For Each dr In dbRRK.TableValue.Rows
            Dim dtRRK As Dictionary(Of String, String) = dbRRK.getRow2dc(dr)
            bMeishi = True

            '借方区分
            strRet = strRet + clsSettingXML._dcXMLValue(ConfigKeys.KashikataKamoku)

            '複合経費振替勘定科目
            strWork = clsSettingXML._dcXMLValue(ConfigKeys.FukugouKeihiFurikaeKanjou_Meishi)
            ' An sOrderNo ending in "S" switches both the account code and the job code to their
            ' _Soryo settings. bMeishi records which set was chosen.
            If dtRRK.ContainsKey("sOrderNo") Then
                If dtRRK("sOrderNo") <> "" Then
                    If dtRRK("sOrderNo").Substring(dtRRK("sOrderNo").Length - 1) = "S" Then
                        'SORYO
                        strWork = clsSettingXML._dcXMLValue(ConfigKeys.FukugouKeihiFurikaeKanjou_Soryo)
                        bMeishi = False
                    End If
                End If
            End If

            ' Padded to at least 8 characters. Longer values are kept whole, which shifts every
            ' later field of the record.
            strRet = strRet + AddSpaceEnd(strWork, 8)

            '月、日
            strWork = CDate(dtRRK("dMoskmDate")).Month
            Select Case strWork
                Case 10
                    strWork = "X"
                Case 11
                    strWork = "Y"
                Case 12
                    strWork = "Z"
                Case Else

            End Select
            strWork = strWork + CDate(dtRRK("dMoskmDate")).Day.ToString("00")
            strRet = strRet + strWork


            '仮払債権コード
            strRet = strRet + AddSpaceEnd(dtRRK("sSeikyuCode"), 8)

            '仮払債権仕丁
            If bMeishi Then
                strWork = clsSettingXML._dcXMLValue(ConfigKeys.KarikataJob_Meishi)
            Else
                strWork = clsSettingXML._dcXMLValue(ConfigKeys.KarikataJob_Soryo)
            End If
            strRet = strRet + AddSpaceEnd(strWork, 8)

            '口座ＩＤ
            strRet = strRet + "2"

            '先方仕様
            strRet = strRet + AddSpaceEnd(dtRRK("sShinseiSyainNo").ToString.ToUpper, 16)

            '単位
            strRet = strRet + clsSettingXML._dcXMLValue(ConfigKeys.Tanni)

            '数量
            strRet = strRet + CInt(dtRRK("lMoskmNum")).ToString("0000")


            '単価
            strRet = strRet + CDec(CType(dtRRK("lPrice"), Double) / CType(dtRRK("lMoskmNum"), Integer)).ToString("000000000000.00").Replace(".", "")

            '発注番号（プロジェクトコード）
            strRet = strRet + AddSpaceEnd("", 8)
            ' Records end with a bare LF, not CRLF.
            strRet = strRet + vbLf


        Next


        If sSaveFilePath = "" Then
            Dim strPath As String = clsCommon.getBaseDirectory() & "work\"
            Dim strFileName As String = "MDKC750S"
            sSaveFilePath = (strPath + strFileName)
        End If
        clsLog.Debug("保存ファイル名：" + sSaveFilePath)
        clsLog.Debug(vbLf + strRet)

        ' WriteAllText replaces any existing file at the path.
        System.IO.File.WriteAllText(sSaveFilePath, strRet, System.Text.Encoding.GetEncoding(932))
        Return sSaveFilePath

    End Function

    ''' <summary>
    ''' Right-pads with spaces to iLength and never truncates. Example: ("AB", 5) gives "AB   ";
    ''' ("ABCDEF", 5) is returned unchanged.
    ''' </summary>
    Private Shared Function AddSpaceEnd(sStr As String, iLength As Integer) As String
        For i As Integer = sStr.Length To iLength - 1
            sStr = sStr + " "
        Next
        Return sStr
    End Function

    ''' <summary>
    ''' 管理者権限(名刺持ち主管理者、企業管理者、システム管理者)の判定を行う
    ''' (システム管理者、企業管理者、名刺区分持ち主管理者の場合:True)
    ''' </summary>
    ''' <param name="iCompetence">権限ID</param>
    ''' <returns>True:管理者Flag</returns>
    ''' <remarks>ログインした人の権限ID</remarks>
    Public Shared Function isKanri(iCompetence As Integer) As Boolean
        ' Competence IDs 2, 3 and 5 count as manager level; every other ID returns False.
        Dim ret As Boolean = False
        Select Case iCompetence
            Case 2, 3, 5

                ret = True
        End Select

        Return ret
    End Function
    ''' <summary>
    ''' ログインUserのCompetenceに応じたSideMenuを生成する
    ''' mobileFlg:モバイル用か？
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function getSideBarHtml(ByRef dc_loginADM As Dictionary(Of String, String),
                                          dc_loginOGM As Dictionary(Of String, String),
                                          mobileFlg As Boolean,
                                          appName As String) As String
        ' Builds the side menu as <ul> list items from a Dictionary keyed by URL. A URL can appear
        ' only once: a second Add of the same key throws, and the Catch logs an error and returns
        ' "". Labels come from the organization's sMenuString columns, %...% placeholders or fixed
        ' text. Organization "0" supports only competence 3; other organizations branch on
        ' competences 0, 1, 2/3/5 and 4.
        Dim iCompetence As Integer = CType(dc_loginADM(ADM.iCompetence), Integer)
        Dim sOrgaID As String = dc_loginADM(ADM.sOrgaID)
        Dim ret As String = ""
        Dim strTarget As String
        Dim sHideChangePassword As String = clsSettingXML._dcXMLValue(ConfigKeys.HideChangePassword)
        ' -1 means the setting could not be read. Only a value of 1 shows the link-address menu.
        Dim iADMNewADDLink As Integer = -1
        Try
            iADMNewADDLink = CType(dc_loginOGM(OGM.lADMNewADDLink), Integer)
        Catch ex As Exception

        End Try
        ' Every label taken from the organization passes through replaceEscapeBR before use.
        Dim label_Edit_SearchMSD As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringA))
        Dim label_Order_SearchMSD As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringB))
        Dim label_RRK_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringC))
        Dim label_MSD_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringD))
        Dim label_ADM_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringE))
        Dim label_PTM_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringF))
        Dim label_Product_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringG))
        Dim label_ADD_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringH))
        Dim label_ItemChange_search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringI))
        Dim label_Kigawari_Menu As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringJ))
        Dim label_ChangePassword_Menu As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringK))
        Dim label_Quotation_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringL))
        Dim label_AutoInsert_Search As String = clsCommon.replaceEscapeBR(dc_loginOGM(OGM.sMenuStringM))

        Try
            Dim sb As New System.Text.StringBuilder
            Dim dc As New Dictionary(Of String, String)
            sb.Append("<ul>" & vbCrLf)
            'Admin
            If sOrgaID.Equals("0") Then
                ' The system organization recognises only competence 3. Any other competence there
                ' logs an error and yields an empty list.
                If iCompetence.Equals(3) Then
                    dc.Add("RRK_Search.aspx", "%MenuMakeSide_str_RRK_Title%")
                    If clsSettingXML._dcXMLValue(ConfigKeys.Acceptance).Equals("ON") Then
                        dc.Add("Delivered_Search.aspx", "%MenuMakeSide_str_Delivered_Title%")
                    End If
                    dc.Add("OGM_Search.aspx", "%MenuMakeSide_str_OGM_Title%")
                    dc.Add("Gaiji_Search.aspx", "%MenuMakeSide_str_Gaiji_Title%")
                    If clsSettingXML._dcXMLValue(ConfigKeys.ADM_AutoInport).Equals("ON") Then
                        dc.Add("ADM_Upload.aspx", "%MenuMakeSide_str_SyainUpload_Title%")
                    End If
                    ' The md query value makes each selectorga.aspx entry a distinct dictionary
                    ' key while pointing to the same page.
                    dc.Add("selectorga.aspx?md=7", "%MenuMakeSide_str_MakeInputForm_Title%")
                    dc.Add("ChangePassword_Edit.aspx", "%MenuMakeSide_str_ChangePassword_Title%")
                    dc.Add("selectorga.aspx?md=3", "%MenuMakeSide_str_Haiso_Title%")
                    ' SeikyuOFF ON hides the billing menu; any other value shows it.
                    If clsSettingXML._dcXMLValue(ConfigKeys.SeikyuOFF).Equals("ON") Then
                        '請求メニューを表示しない
                    Else
                        dc.Add("selectorga.aspx?md=4", "%MenuMakeSide_str_Seikyu_Title%")
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.Holiday).Equals("ON") Then
                        dc.Add("Holiday_SelectYear.aspx", "%MenuMakeSide_str_Holiday_Title%")
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideMSDMente).Equals("ON") Then
                        dc.Add("MSD_Search.aspx", "%MenuMakeSide_str_MSD_Title%")
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADMMente).Equals("ON") Then
                        dc.Add("ADM_Search.aspx", "%MenuMakeSide_str_ADM_Title%")
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSidePTMMente).Equals("ON") Then
                        dc.Add("PTM_Search.aspx", "%MenuMakeSide_str_PTM_Title%")
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.MakeSideADDMente).Equals("ON") Then
                        dc.Add("ADD_Search.aspx", "%MenuMakeSide_str_ADD_Title%")
                    End If
                    If clsSettingXML._dcXMLValue(ConfigKeys.LorsaraSAPUser).Equals("1") Then
                        dc.Add("selectorga.aspx?md=8", "%MenuMakeSide_str_SAPUser_Title%")
                    End If
                    dc.Add("LoginInfo_Edit.aspx", "%MenuMakeSide_str_LoginInfo_Title%")
                Else
                    clsLog.Err("指定できない権限が指定されています。")
                End If
            Else
                '一般の方
                Select Case iCompetence
                    Case 0
                        ' When a configured organization ID equals the login organization, the
                        ' edit link becomes a javascript: submit of the hidden EditList form
                        ' emitted after the menu switch.
                        strTarget = "Edit_SearchMSD.aspx"
                        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = dc_loginOGM(OGM.sOrgaID) Then
                            strTarget = "javascript:document.EditList.submit();"
                        End If
                        dc.Add(strTarget, label_Edit_SearchMSD)
                        dc.Add("RRK_Search.aspx", label_RRK_Search)
                        ' HideChangePassword "1" removes the password entry. Otherwise
                        ' LoginUserEdit ON replaces it with a javascript: submit of the hidden
                        ' Edit form.
                        If sHideChangePassword.Equals("1") Then
                            'パスワード変更を表示しない
                        Else
                            If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
                                dc.Add("javascript:document.Edit.submit();", "◆ユーザー情報変更")
                            Else
                                dc.Add("ChangePassword_Edit.aspx", label_ChangePassword_Menu)
                            End If
                        End If
                    Case 1
                        ' And does not short-circuit, so all three conditions are evaluated. The
                        ' inner lookups still run only after both keys are known to exist.
                        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") And
                            dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) And
                            dc_loginOGM.ContainsKey(OGM.iGaikinFlg) Then
                            If dc_loginOGM(OGM.lEditChangeSyain).Equals("1") And
                            (dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then
                                dc.Add("Edit_ChangeSyainStart.aspx", "◆名刺連続編集・申請")
                            End If
                        End If
                        strTarget = "Edit_SearchMSD.aspx"
                        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = dc_loginOGM(OGM.sOrgaID) Then
                            strTarget = "javascript:document.EditList.submit();"
                        End If
                        dc.Add(strTarget, label_Edit_SearchMSD)

                        ' The order link is added for direct ordering ("0") or when
                        ' EnableApplyFlow allows it. The ContainsKey guard keeps the second path
                        ' from adding a duplicate key.
                        If dc_loginOGM("iDirectOrder").Equals("0") Then
                            '直接注文
                            dc.Add("Order_SearchMSD.aspx", label_Order_SearchMSD)
                        End If
                        If clsCommon.EnableApplyFlow(dc_loginOGM(OGM.iDirectOrder), dc_loginOGM(OGM.lMultiApproval)) Then
                            If Not dc.ContainsKey("Order_SearchMSD.aspx") Then
                                dc.Add("Order_SearchMSD.aspx", label_Order_SearchMSD)
                            End If
                        End If

                        dc.Add("RRK_Search.aspx", label_RRK_Search)
                        ' On mobile the approval maintenance links are left out. Otherwise they
                        ' appear only when the organization's approval check value is "1" or "2".
                        If Not mobileFlg Then
                            '承認者の設定がされている場合のみ表示する
                            If dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2") Then
                                dc.Add("MSD_Search.aspx", label_MSD_Search)
                            End If
                            If dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                                dc.Add("ADM_Search.aspx", label_ADM_Search)
                            End If
                        End If

                        If sHideChangePassword.Equals("1") Then
                            'パスワード変更を表示しない
                        Else
                            If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
                                dc.Add("javascript:document.Edit.submit();", "◆ユーザー情報変更")
                            Else
                                dc.Add("ChangePassword_Edit.aspx", label_ChangePassword_Menu)
                            End If
                        End If
                    ' Competence 5 never gets the consecutive edit link, the direct-order link or
                    ' the link-address menu. Competence 3 gets the full maintenance set, while 2
                    ' and 5 get entries gated by the organization's i...Flg columns.
                    Case 2, 3, 5
                        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") And
                            dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) And
                            dc_loginOGM.ContainsKey(OGM.iGaikinFlg) Then
                            If Not iCompetence = 5 Then
                                If dc_loginOGM(OGM.lEditChangeSyain).Equals("1") And
                                (dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then
                                    dc.Add("Edit_ChangeSyainStart.aspx", "◆名刺連続編集・申請")
                                End If
                            End If
                        End If

                        strTarget = "Edit_SearchMSD.aspx"
                        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = dc_loginOGM(OGM.sOrgaID) Then
                            strTarget = "javascript:document.EditList.submit();"
                        End If
                        dc.Add(strTarget, label_Edit_SearchMSD)
                        If dc_loginOGM("iDirectOrder").Equals("0") And Not iCompetence = 5 Then
                            '直接注文で、権限5でなければメニュー表示
                            dc.Add("Order_SearchMSD.aspx", label_Order_SearchMSD)
                        End If
                        If clsCommon.EnableApplyFlow(dc_loginOGM(OGM.iDirectOrder), dc_loginOGM(OGM.lMultiApproval)) Then
                            If Not dc.ContainsKey("Order_SearchMSD.aspx") Then
                                dc.Add("Order_SearchMSD.aspx", label_Order_SearchMSD)
                            End If
                        End If

                        dc.Add("RRK_Search.aspx", label_RRK_Search)

                        ' Competence 3 links are unconditional apart from the settings checked
                        ' inside. The branch below gates each link on an organization flag.
                        If iCompetence = 3 Then
                            '管理者
                            If Not mobileFlg Then
                                dc.Add("MSD_Search.aspx", label_MSD_Search)
                                dc.Add("ADM_Search.aspx", label_ADM_Search)
                                If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") And iADMNewADDLink = 1 Then
                                    dc.Add("ADMlinkADR_Search.aspx", clsCommon.replaceEscapeBR(dc_loginOGM("sMenuStringO")))
                                End If
                                dc.Add("PTM_Search.aspx", label_PTM_Search)
                                dc.Add("ADD_Search.aspx", label_ADD_Search)
                                dc.Add("Quotation_Search.aspx", label_Quotation_Search)

                                If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsert).Equals("ON") Then
                                    If dc_loginOGM("iAutoInsertFlg").Equals("1") Then
                                        dc.Add("AutoInsert_Search.aspx", label_AutoInsert_Search)
                                    End If
                                End If

                                If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
                                    dc.Add("KyotenMaster_Search.aspx", clsCommon.replaceEscapeBR(dc_loginOGM("sMenuStringN")))
                                End If

                                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                                    dc.Add("KyotenMasterMY_Search.aspx", "◆拠点マスタ管理")
                                End If

                                If clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_PaymentMaster).Equals("ON") Then
                                    dc.Add("PaymentMaster_Search.aspx", "◆決済番号制限マスタ")
                                End If

                                If dc_loginOGM("iProductMasterFlg").Equals("1") Then
                                    dc.Add("Product_Search.aspx", label_Product_Search)
                                End If
                                dc.Add("ItemChange_Search.aspx", label_ItemChange_search)
                                dc.Add("Kigawari_Menu.aspx", label_Kigawari_Menu)
                            End If
                            ' Manager competences always get the plain password page. The
                            ' LoginUserEdit swap applies only to competences 0, 1 and 4.
                            If sHideChangePassword.Equals("1") Then
                                'パスワード変更を表示しない
                            Else
                                dc.Add("ChangePassword_Edit.aspx", label_ChangePassword_Menu)
                            End If
                        Else
                            If Not mobileFlg Then
                                If dc_loginOGM("iGenkoFlg").Equals("1") Then
                                    dc.Add("MSD_Search.aspx", label_MSD_Search)
                                End If
                                If dc_loginOGM("iSyainFlg").Equals("1") Then
                                    dc.Add("ADM_Search.aspx", label_ADM_Search)
                                End If
                                If Not iCompetence = 5 Then
                                    If clsSettingXML._dcXMLValue(ConfigKeys.ADMNewAddLink).Equals("ON") And iADMNewADDLink = 1 Then
                                        dc.Add("ADMlinkADR_Search.aspx", clsCommon.replaceEscapeBR(dc_loginOGM("sMenuStringO")))
                                    End If
                                End If
                                If dc_loginOGM("iPatternFlg").Equals("1") Then
                                    dc.Add("PTM_Search.aspx", label_PTM_Search)
                                End If
                                If dc_loginOGM("iAddMasterFlg").Equals("1") Then
                                    dc.Add("ADD_Search.aspx", label_ADD_Search)
                                End If
                                If dc_loginOGM("iQuotationFlg").Equals("1") Then
                                    dc.Add("Quotation_Search.aspx", label_Quotation_Search)
                                End If
                                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSelectPartsPermission).Equals("ON") Then
                                    dc.Add("SelectPartsPermission_Search.aspx", "◆ロゴ選択許可リスト")
                                End If
                                If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsert).Equals("ON") Then
                                    If dc_loginOGM("iAutoInsertFlg").Equals("1") Then
                                        dc.Add("AutoInsert_Search.aspx", label_AutoInsert_Search)
                                    End If
                                End If

                                If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
                                    If dc_loginOGM("iKyotenMasterFlg").Equals("1") Then
                                        dc.Add("KyotenMaster_Search.aspx", clsCommon.replaceEscapeBR(dc_loginOGM("sMenuStringN")))
                                    End If
                                End If
                                If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusKyotenMaster).Equals("ON") Then
                                    dc.Add("KyotenMasterMY_Search.aspx", "◆拠点マスタ管理")
                                End If

                                If clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_PaymentMaster).Equals("ON") Then
                                    dc.Add("PaymentMaster_Search.aspx", "◆決済番号制限マスタ")
                                End If

                                If dc_loginOGM("iProductMasterFlg").Equals("1") Then
                                    dc.Add("Product_Search.aspx", label_Product_Search)
                                End If
                                If dc_loginOGM("iItemChangeFlg").Equals("1") Then
                                    dc.Add("ItemChange_Search.aspx", label_ItemChange_search)
                                End If
                                If dc_loginOGM("iKigawariFlg").Equals("1") Then
                                    dc.Add("Kigawari_Menu.aspx", label_Kigawari_Menu)
                                End If
                            End If

                            If sHideChangePassword.Equals("1") Then
                                'パスワード変更を表示しない
                            Else
                                dc.Add("ChangePassword_Edit.aspx", label_ChangePassword_Menu)
                            End If
                        End If
                    ' Competence 4 mirrors competence 0, plus the consecutive edit link, approval
                    ' maintenance and the parts permission list.
                    Case 4
                        If clsSettingXML._dcXMLValue(ConfigKeys.EditChangeSyain).Equals("ON") And
                            dc_loginOGM.ContainsKey(OGM.lEditChangeSyain) And
                            dc_loginOGM.ContainsKey(OGM.iGaikinFlg) Then
                            If dc_loginOGM(OGM.lEditChangeSyain).Equals("1") And
                            (dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or dc_loginOGM(OGM.iGaikinFlg).Equals("2")) Then
                                dc.Add("Edit_ChangeSyainStart.aspx", "◆名刺連続編集・申請")
                            End If
                        End If

                        strTarget = "Edit_SearchMSD.aspx"
                        If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = dc_loginOGM(OGM.sOrgaID) Then
                            strTarget = "javascript:document.EditList.submit();"
                        End If
                        dc.Add(strTarget, label_Edit_SearchMSD)
                        dc.Add("RRK_Search.aspx", label_RRK_Search)
                        If Not mobileFlg Then
                            '承認者の設定がされている場合のみ表示する
                            If dc_loginOGM(OGM.ShoninCheck_MSD).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_MSD).Equals("2") Then
                                dc.Add("MSD_Search.aspx", label_MSD_Search)
                            End If
                            If dc_loginOGM(OGM.ShoninCheck_ADM).Equals("1") Or dc_loginOGM(OGM.ShoninCheck_ADM).Equals("2") Then
                                dc.Add("ADM_Search.aspx", label_ADM_Search)
                            End If
                            If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusSelectPartsPermission).Equals("ON") Then
                                dc.Add("SelectPartsPermission_Search.aspx", "◆ロゴ選択許可リスト")
                            End If
                        End If

                        If sHideChangePassword.Equals("1") Then
                            'パスワード変更を表示しない
                        Else
                            If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
                                dc.Add("javascript:document.Edit.submit();", "◆ユーザー情報変更")
                            Else
                                dc.Add("ChangePassword_Edit.aspx", label_ChangePassword_Menu)
                            End If
                        End If
                    Case Else
                        clsLog.Err("指定できない権限が指定されています。")
                End Select
                '企業毎のカスタマイズ
                If clsSettingXML._dcXMLValue(ConfigKeys.brimelixEditInput) = dc_loginOGM(OGM.sOrgaID) Then
                    sb.Append("<form method=""POST"" name=""EditList"" action=""Edit_ListMSD.aspx"">" & vbCrLf)
                    sb.Append("<input type=""hidden"" name=""sSyainNo"" value=""" + System.Web.HttpUtility.HtmlEncode(dc_loginADM("sSyainNo")) + """>" & vbCrLf)
                    sb.Append("<input type=""hidden"" name=""rdoOrderStatus"" value=""-1"">" & vbCrLf)
                    sb.Append("<input type=""hidden"" name=""lPrintSide"" value=""0"">" & vbCrLf)
                    sb.Append("<input type=""hidden"" name=""backPage"" value=""MenuOrderSystem.aspx"">" & vbCrLf)
                    sb.Append("<input type=""hidden"" name=""Search"" value=""" & System.Web.HttpUtility.HtmlEncode(appName) & """>" & vbCrLf)
                    sb.Append("</form>" & vbCrLf)
                End If
                'ユーザー情報変更
                If clsSettingXML._dcXMLValue(ConfigKeys.LoginUserEdit).Equals("ON") Then
                    ' The Edit form is emitted only for competences 0, 1 and 4, the only branches
                    ' that can add the javascript:document.Edit.submit() link.
                    If (iCompetence = 0 Or iCompetence = 1 Or iCompetence = 4) Then
                        sb.Append("<form method=""POST"" name=""Edit"" action=""ADM_Edit.aspx"">" & vbCrLf)
                        sb.Append("<input type=""hidden"" name=""sOrgaID"" value=""" + System.Web.HttpUtility.HtmlEncode(dc_loginADM("sOrgaID")) + """>" & vbCrLf)
                        sb.Append("<input type=""hidden"" name=""sSyainNo"" value=""" + System.Web.HttpUtility.HtmlEncode(dc_loginADM("sSyainNo")) + """>" & vbCrLf)
                        sb.Append("<input type=""hidden"" name=""Edit_Mode"" value=""U"">" & vbCrLf)
                        sb.Append("<input type=""hidden"" name=""backPage"" value=""MenuOrderSystem.aspx"">" & vbCrLf)
                        sb.Append("</form>" & vbCrLf)
                    End If
                End If
            End If

            ' Links are written in the order they were added. Both the key and the label are
            ' inserted as they stand.
            For Each key As String In dc.Keys
                sb.Append("<li><a href=""" & key & """>" & dc(key) & "</a></li>" & vbCrLf)
            Next
            sb.Append("</ul>" & vbCrLf)
            ret = sb.ToString
        Catch ex As Exception
            clsLog.Err("指定できない権限が指定されています。")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Maps delivery method "0" and "1" to resource placeholders; any other value shows "-".
    ''' </summary>
    Public Shared Function setHaisoTypeValue(lHaisoType As String) As String
        Select Case lHaisoType
            Case "0"
                Return "%Haiso_Search_str_type0%"
            Case "1"
                Return "%Haiso_Search_str_type1%"
            Case Else
                Return "-"
        End Select
    End Function

    Public Shared Function setHassoTypeValue(lHassoType As Integer, Optional dc_loginOGM As Dictionary(Of String, String) = Nothing) As String
        ' Builds the label list, either the three default placeholders or the comma-separated
        ' HaisoTypeStr setting. Returns the entry at lHassoType, falling back to entry 0 when the
        ' index is out of range. Example: the default list with lHassoType 5 returns the first
        ' (normal) label.
        Dim haisoList As New List(Of String)
        Dim sHaisoTypeStr As String = clsSettingXML._dcXMLValue(ConfigKeys.HaisoTypeStr)
        If sHaisoTypeStr.Equals("") Then
            haisoList.Add("%Edit_str_DeliveryNormal%")   '通常
            haisoList.Add("%Edit_str_DeliveryUrgent%")   '至急
            haisoList.Add("%Edit_str_DeliveryExpress%")  '特急
        Else
            For Each strType As String In Split(sHaisoTypeStr, ",")
                haisoList.Add(strType)
            Next

        End If

        ' With OGMGaikinAdd ON the list is replaced according to the organization's iGaikinFlg, so
        ' dc_loginOGM must then be supplied. "0" leaves one label; "1", "2" and "3" leave two;
        ' other values keep the configured list.
        If clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            If dc_loginOGM(OGM.iGaikinFlg).Equals("0") Then
                haisoList.Clear()
                haisoList.Add("通常")
            End If

            If dc_loginOGM(OGM.iGaikinFlg).Equals("1") Or
               dc_loginOGM(OGM.iGaikinFlg).Equals("2") Or
               dc_loginOGM(OGM.iGaikinFlg).Equals("3") Then
                haisoList.Clear()
                haisoList.Add("通常")
                haisoList.Add("点字")
            End If
        End If

        Dim sHaisoTypeValue As String
        Try
            sHaisoTypeValue = haisoList(lHassoType)
        Catch ex As Exception
            sHaisoTypeValue = haisoList(0)
        End Try


        Return sHaisoTypeValue
    End Function

    Public Shared Function set_orderStatus(lOrderStatus As String) As String
        ' Returns the placeholder for status "0" to "4" unless EDI is ON, which always yields "".
        ' Unknown statuses also yield "".
        Dim retStatus As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.EDI).Equals("ON") Then
            'EDIなら文言は入れない
        Else
            'EDIで無ければ、ステータスの文言を返す
            Select Case lOrderStatus
                Case "0"
                    retStatus = "%RRK_str_orderStatus0%"
                Case "1"
                    retStatus = "%RRK_str_orderStatus1%"
                Case "2"
                    retStatus = "%RRK_str_orderStatus2%"
                Case "3"
                    retStatus = "%RRK_str_orderStatus3%"
                Case "4"
                    retStatus = "%RRK_str_orderStatus4%"
            End Select
        End If

        Return retStatus
    End Function

    Public Shared Function getProductRow(sOrgaID As String, omoteP As Integer, uraP As Integer, dbProduct As clsDataTable, dbProductPTM As clsDataTable, ByRef DBConnection As clsDBConnection) As Dictionary(Of String, String)
        ' Finds the product row for a card with front pattern omoteP and back pattern uraP, where
        ' 0 means single-sided. Without a match it returns the dictionary of an empty new row, so
        ' callers get the column keys either way. Passed tables are reused; Nothing creates new
        ' ones on DBConnection. The parameters are ByVal, so the caller's variables stay Nothing.
        Dim dcProduct As New Dictionary(Of String, String)
        If IsNothing(dbProduct) Then
            dbProduct = New clsDataTable("tblProduct", DBConnection)
        End If
        If IsNothing(dbProductPTM) Then
            dbProductPTM = New clsDataTable("tblProductPTM", DBConnection)
        End If

        Dim bURA As Boolean = False
        If Not uraP.Equals(0) Then
            bURA = True
        End If

        clsLog.Debug("商品マスタより商品を取得　sOrgaID [" & sOrgaID & "] おもてパターンID [" & omoteP & "] うらパターンID [" & uraP & "] " & " 両面 [" & bURA & "]")

        ' When this product setting is ON, the product is chosen by organization, side count and
        ' the color and language of the front and back patterns, instead of by pattern
        ' restrictions.
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct) = "ON" Then
            Dim dcADRWhere As New Dictionary(Of String, String)
            Dim dbADR As New clsDataTable("PTM")
            dcProduct.Add("sOrgaID", sOrgaID)
            ' lPrintSide "1" here means double-sided, derived from a non-zero uraP.
            dcProduct.Add("lPrintSide", IIf(bURA, "1", "0"))

            dcADRWhere.Add("sOrgaID", sOrgaID)
            dcADRWhere.Add("lID", omoteP)
            dcADRWhere.Add("iSide", "0")

            dbADR.DBSelect(dbADR.createWhere(dcADRWhere))
            If dbADR.TableValue.Rows.Count > 0 Then
                ' A missing pattern row puts "-1" for color and language. Those values still join
                ' the product where clause below.
                dcProduct.Add("lOColor", dbADR.TableValue.Rows(0)("lColor"))
                dcProduct.Add("lOLanguage", dbADR.TableValue.Rows(0)("lLanguage"))
            Else
                dcProduct.Add("lOColor", "-1")
                dcProduct.Add("lOLanguage", "-1")
            End If

            If bURA Then
                dcADRWhere.Clear()
                dcADRWhere.Add("sOrgaID", sOrgaID)
                dcADRWhere.Add("lID", uraP)
                dcADRWhere.Add("iSide", "1")
                dbADR.DBSelect(dbADR.createWhere(dcADRWhere))
                If dbADR.TableValue.Rows.Count > 0 Then
                    dcProduct.Add("lUColor", dbADR.TableValue.Rows(0)("lColor"))
                    dcProduct.Add("lULanguage", dbADR.TableValue.Rows(0)("lLanguage"))
                Else
                    dcProduct.Add("lUColor", "-1")
                    dcProduct.Add("lULanguage", "-1")
                End If
            End If


            ' The first product matching organization, sides, colors and languages is returned;
            ' with none, an empty new row is converted.
            dbProduct.DBSelect(dbProduct.createWhere(dcProduct))
            If dbProduct.TableValue.Rows.Count > 0 Then
                Return dbProduct.getRow2dc(dbProduct.TableValue.Rows(0))
            Else
                Return dbProduct.getRow2dc(dbProduct.TableValue.NewRow)
            End If
        End If

        dcProduct.Add("sOrgaID", sOrgaID)
        dcProduct.Add("lPrintSide", IIf(bURA, "1", "0"))
        dbProduct.DBSelect(dbProduct.createWhere(dcProduct))

        Dim dcPTM As New Dictionary(Of String, String)
        dcPTM.Add("sOrgaID", sOrgaID)
        ' Every pattern restriction of the organization is loaded once. Each product is then
        ' checked in memory with DataTable.Select.
        dbProductPTM.DBSelect(dbProductPTM.createWhere(dcPTM))

        Dim dtPTM As DataTable = dbProductPTM.TableValue
        Dim strWhere As String = ""
        Dim productCode As String = ""
        Dim foundRow() As DataRow
        For Each drProduct As DataRow In dbProduct.TableValue.Rows
            'PTM作成等で「特定のパターン」を選択した時(lID→一意)

            Dim bOmote As Boolean = False
            Dim bUraMatch As Boolean = False
            dcPTM = New Dictionary(Of String, String)
            dcPTM.Add("sOrgaID", sOrgaID)
            dcPTM.Add("sProductCode", drProduct("sProductCode"))
            dcPTM.Add("lPrintSide", "0")
            strWhere = dbProductPTM.createWhere(dcPTM, , , False)
            clsLog.Debug("where=" & strWhere)
            foundRow = dtPTM.Select(strWhere)
            ' A product without any restriction rows for the front side matches every front
            ' pattern. With restrictions, one row must carry the front pattern's lID.
            If foundRow.Length = 0 Then
                ' "全パターン"の場合
                bOmote = True
            Else
                ' "特定のパターン"でヒットした場合
                dcPTM = New Dictionary(Of String, String)
                dcPTM.Add("sOrgaiD", sOrgaID)
                dcPTM.Add("sProductCode", drProduct("sProductCode"))
                dcPTM.Add("lPrintSide", "0")
                dcPTM.Add("lID", omoteP)
                strWhere = dbProductPTM.createWhere(dcPTM, , , False)
                clsLog.Debug("where=" & strWhere)
                foundRow = dtPTM.Select(strWhere)
                If foundRow.Length > 0 Then
                    bOmote = True
                End If

            End If


            ' The back side follows the same rule, and only for double-sided cards; bUraMatch
            ' stays False otherwise.
            If bURA Then
                dcPTM = New Dictionary(Of String, String)
                dcPTM.Add("sOrgaiD", sOrgaID)
                dcPTM.Add("sProductCode", drProduct("sProductCode"))
                dcPTM.Add("lPrintSide", "1")
                strWhere = dbProductPTM.createWhere(dcPTM, , , False)
                clsLog.Debug("where=" & strWhere)
                foundRow = dtPTM.Select(strWhere)
                If foundRow.Length = 0 Then
                    ' "全パターン"の場合
                    bUraMatch = True
                Else
                    ' "特定のパターン"でヒットした場合
                    dcPTM = New Dictionary(Of String, String)
                    dcPTM.Add("sOrgaiD", sOrgaID)
                    dcPTM.Add("sProductCode", drProduct("sProductCode"))
                    dcPTM.Add("lPrintSide", "1")
                    dcPTM.Add("lID", uraP)
                    strWhere = dbProductPTM.createWhere(dcPTM, , , False)
                    clsLog.Debug("where=" & strWhere)
                    foundRow = dtPTM.Select(strWhere)
                    If foundRow.Length > 0 Then
                        bUraMatch = True
                    End If
                End If
            End If

            clsLog.Debug("商品コード:[" & drProduct("sProductCode") & "]" & "  おもて面が該当したか [" & bOmote & "]" & "  うら面が該当したか[" & bUraMatch & "]")
            ' Single-sided cards need only a front match; double-sided cards need both. The first
            ' qualifying product in query order wins.
            If Not bURA And bOmote Then
                productCode = drProduct("sProductCode")
                Exit For
            End If
            If bURA And bOmote And bUraMatch Then
                productCode = drProduct("sProductCode")
                Exit For
            End If
        Next

        dcProduct.Clear()
        If Not productCode.Equals("") Then
            dcProduct.Add("sProductCode", productCode)
            ' The chosen product is found again among the already loaded rows by product code
            ' alone, and its first row is returned.
            foundRow = dbProduct.TableValue.Select(dbProduct.createWhere(dcProduct, , , False))
            Return dbProduct.getRow2dc(foundRow(0))
        Else
            Return dbProduct.getRow2dc(dbProduct.TableValue.NewRow)
        End If
    End Function

    ''' <summary>
    ''' 画面上での日付チェック&取得
    ''' </summary>
    ''' <param name="dc_loginADM">AdminUser情報</param>
    ''' <param name="dc_loginOGM">所属OrgaMaster情報</param>
    ''' <param name="orderDate">注文日(その後、納品予定日に変換してから返す)</param>
    ''' <param name="lHaisoType">配送方法</param>
    ''' <returns></returns>
    Public Shared Function make_ScheduleHassoDate(
        dc_loginADM As Dictionary(Of String, String),
        dc_loginOGM As Dictionary(Of String, String),
        orderDate As Date,
        lHaisoType As Long,
        Holiday As clsDataTable,
        ByRef DBConnection As clsDBConnection) As Date

        '締め日時
        Dim shimeDate As Date = Date.Parse(Format(orderDate, dateFormat) + " " + dc_loginOGM("sShimeHour") + ":" + dc_loginOGM("sShimeMinute") + ":00")
        ' The cutoff is the order's calendar day at the organization's sShimeHour:sShimeMinute.
        ' Non-numeric hour or minute text makes Date.Parse throw.
        clsLog.Debug("shimeDate : " + shimeDate.ToString)

        Dim i As Double '営業日
        Dim d As Date = orderDate 'order date

        clsLog.Debug("orderDate : " + orderDate.ToString)

        ' An order placed after the cutoff starts counting from the next day. The time of day
        ' stays in d and so in the returned date.
        If Date.Compare(shimeDate, d) < 0 Then
            d = d.AddDays(1)
        End If

        Dim dateCheck As Date
        Dim checkFlag As Boolean = False

        'tblHoliday 休日カレンダー
        Dim dtHoliday As New clsDataTable("tblHoliday", DBConnection)
        Dim holidayList As New List(Of Dictionary(Of String, String))
        Dim whereHolidayDic As New Dictionary(Of String, String)
        Dim whereHoliday As String = ""

        '今年
        whereHolidayDic.Add("dDayOff", Format(d, "yyyy"))
        whereHoliday = dtHoliday.createWhere(whereHolidayDic, True)
        whereHolidayDic.Clear()

        '来年
        whereHolidayDic.Add("dDayOff", Integer.Parse(Format(d, "yyyy") + 1).ToString)
        whereHoliday = whereHoliday + " or " + dtHoliday.createWhere(whereHolidayDic, True)

        'SELECT
        If IsNothing(Holiday) Then
            dtHoliday.DBSelect(whereHoliday)
        Else
            dtHoliday = Holiday
        End If

        whereHoliday = ""
        Dim dtHoliday_Value As DataTable = dtHoliday.TableValue()
        Dim drHoliday As DataRow()

        checkFlag = True
        ' Moves the start day forward past consecutive holidays, so counting begins on a working
        ' day.
        While checkFlag
            '検索条件string作成
            whereHoliday = "dDayOff = '" + Format(d, dateFormat).Replace("/", "-") + "'"

            'Select
            drHoliday = dtHoliday_Value.Select(whereHoliday)

            If drHoliday.Count > 0 Then
                checkFlag = True
                d = d.AddDays(1)
            Else
                checkFlag = False
            End If
        End While

        '営業日数分スキップ
        dateCheck = d
        clsLog.Debug("dStartDate = " + dateCheck.ToString)

        ' sEigyoDate is the organization's lead time in working days. Delivery type 1 subtracts 1
        ' and type 2 subtracts 2; type 0 and other values keep it.
        i = Double.Parse(dc_loginOGM("sEigyoDate"))
        Select Case lHaisoType
            Case 0

            Case 1
                '次の営業日に納品
                i -= 1
            Case 2
                '次の次の営業日に納品
                i -= 2
        End Select

        ' Counts working days with the start day as the first: each non-holiday decrements i, and
        ' d advances until i goes negative. Example: lead 2, type 0, no holidays: i goes 2→1, d+1,
        ' 1→0, d+1, 0→-1, stop, so the result is start+2. A negative starting i returns the start
        ' day.
        While Not i < 0
            '検索条件string作成
            whereHoliday = "dDayOff = '" + Format(d, dateFormat).Replace("/", "-") + "'"

            'Select
            drHoliday = dtHoliday_Value.Select(whereHoliday)

            If drHoliday.Length > 0 Then
                '休日の場合カウントしない
            Else
                i -= 1
            End If

            If Not (i < 0) Then
                d = d.AddDays(1)
            End If
        End While
        clsLog.Debug("納品予定日 : " + d.ToString)

        Return d
    End Function

    ''' <summary>
    ''' 締め日時を過ぎていた場合、注文日を翌営業日に振り替える
    ''' </summary>
    ''' <param name="dc_loginOGM">使用する企業マスタ情報</param>
    ''' <param name="orderDate">振り替え前注文日</param>
    ''' <returns>振り替え後注文日</returns>
    Public Shared Function make_OrderDateFurikae(dc_loginOGM As Dictionary(Of String, String),
                                          orderDate As Date,
                                          ByRef DBConnection As clsDBConnection) As Date
        ' Only with iShimeDateFlg "1" and an order time past the cutoff is the date moved, to the
        ' next non-holiday day at midnight. In every other case the original date and time come
        ' back unchanged.
        Dim ordDate As Date = orderDate

        If Not dc_loginOGM(OGM.iShimeDateFlg).Equals("1") Then
            Return ordDate
        End If

        '締め日時
        Dim shimeDate As Date = Date.Parse(Format(orderDate, dateFormat) + " " + dc_loginOGM("sShimeHour") + ":" + dc_loginOGM("sShimeMinute") + ":00")
        clsLog.Debug("shimeDate : " + shimeDate.ToString)

        Dim d As Date = orderDate 'order date

        clsLog.Debug("orderDate : " + orderDate.ToString)

        ' Date.Compare is negative when the cutoff lies before the order time; an order exactly at
        ' the cutoff stays on its day.
        If Date.Compare(shimeDate, d) < 0 Then
            '締め日時を過ぎていた場合翌日へ
            d = d.AddDays(1)
        Else
            Return ordDate
        End If


        'HolidayのSELECTは1回のみ
        Dim checkFlag As Boolean = False

        'tblHoliday 休日カレンダー
        Dim dtHoliday As New clsDataTable("tblHoliday", DBConnection)
        Dim holidayList As New List(Of Dictionary(Of String, String))
        Dim whereHolidayDic As New Dictionary(Of String, String)
        Dim whereHoliday As String = ""

        '今年
        whereHolidayDic.Add("dDayOff", Format(d, "yyyy"))
        whereHoliday = dtHoliday.createWhere(whereHolidayDic, True)
        whereHolidayDic.Clear()

        '来年
        whereHolidayDic.Add("dDayOff", Integer.Parse(Format(d, "yyyy") + 1).ToString)
        whereHoliday = whereHoliday + " or " + dtHoliday.createWhere(whereHolidayDic, True)

        'SELECT
        dtHoliday.DBSelect(whereHoliday)
        whereHoliday = ""
        Dim dtHoliday_Value As DataTable = dtHoliday.TableValue()
        Dim drHoliday As DataRow()

        checkFlag = True
        While checkFlag
            '検索条件string作成
            whereHoliday = "dDayOff = '" + Format(d, dateFormat).Replace("/", "-") + "'"
            clsLog.Debug("休日検索 : " + whereHoliday)
            'Select
            drHoliday = dtHoliday_Value.Select(whereHoliday)
            If drHoliday.Count > 0 Then
                checkFlag = True
                d = d.AddDays(1)
            Else
                checkFlag = False
            End If

        End While

        ' The time is cut to 00:00:00 through a format and parse round trip, so every moved order
        ' starts its day at midnight.
        d = Date.Parse(Format(d, dateFormat) + " 00:00:00")

        clsLog.Debug("振替注文日 : " + d.ToString)

        ordDate = d
        Return ordDate
    End Function

    Public Shared Function getBaseDirectory()
        ' Returns the AppDomain base directory as an Object, since no return type is declared. The
        ' call sites here use clsCommon.getBaseDirectory instead.
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' 姓名の合計桁数 > ConfigのListNameFurikaeLength　の場合、氏名を1カラムへ変換
    ''' 例 ConfigのListNameFurikaeLength = 50の場合、合計60桁なら氏名をConfigのListNameFurikaeColumnへ転送
    '''   50以下の場合は何もしない
    ''' </summary>
    ''' <param name="dcMSD"></param>
    Public Shared Sub furikaeName2Column(ByRef dcMSD As Dictionary(Of String, String))
        ' Counts the characters of surname plus given name with String.Length, so a surrogate pair
        ' counts as two. If ListNameFurikaeLength is numeric and the total exceeds it, "sei mei"
        ' moves into the column named by ListNameFurikaeColumn. Both name fields and their output
        ' flags are then blanked. A non-numeric or empty setting leaves everything as it was.
        Dim colCount As Integer = dcMSD("sNameSei").Length + dcMSD("sNameMei").Length

        Dim sNameFurikaeLength As String = clsSettingXML._dcXMLValue(ConfigKeys.ListNameFurikaeLength)
        If IsNumeric(sNameFurikaeLength) Then
            If colCount > Integer.Parse(sNameFurikaeLength) Then
                Dim sFuriName As String = dcMSD("sNameSei") + " " + dcMSD("sNameMei")
                Dim sFuriTo As String = clsSettingXML._dcXMLValue(ConfigKeys.ListNameFurikaeColumn)
                dcMSD(sFuriTo) = sFuriName
                dcMSD("sNameSei") = ""
                dcMSD("sNameMei") = ""
                dcMSD("lSeiOut") = "0"
                dcMSD("lMeiOut") = "0"
            End If

        End If

    End Sub

    ''' <summary>
    ''' lofカラムをMSDのカラムの値に変換する
    ''' 外字を変換する
    ''' </summary>
    ''' <param name="lofColumn"></param>
    ''' <param name="dcMSD"></param>
    Public Shared Function lofColumn2MSDValue(lofColumn As String, dcMSD As Dictionary(Of String, String)) As String
        'lofのカラム名をMSDに変換するものを取得
        Dim MSDColumn As String = clsLofCommon.lofColumn2MSDColumn(lofColumn)
        ' Returns the MSD value behind a layout column. Post-code columns take the first 3 or last
        ' 4 characters, e.g. "1234567" gives "123" and "4567". Other columns use the MSD column
        ' that clsLofCommon maps to. With gaijiPreview ON, gaiji entries for that column replace
        ' one character each with the character of their hex code.
        Dim ret As String = ""

        'Column特殊対応
        '郵便番号前3桁
        '郵便番号後ろ4桁
        Select Case lofColumn
            Case "d_zip_po1"
                'A2は郵便番号前3桁
                ret = Left(dcMSD("sYubin1"), 3)
            Case "d_zip_po2"
                'A3は郵便番号前3桁
                ret = Left(dcMSD("sYubin2"), 3)
            Case "d_zip_po3"
                'A4は郵便番号前3桁
                ret = Left(dcMSD("sYubin3"), 3)
            Case "d_zip_twn1"
                'A2は郵便番号後ろ4桁
                ret = Right(dcMSD("sYubin1"), 4)
            Case "d_zip_twn2"
                'A3は郵便番号後ろ4桁
                ret = Right(dcMSD("sYubin2"), 4)
            Case "d_zip_twn3"
                'A4は郵便番号後ろ4桁
                ret = Right(dcMSD("sYubin3"), 4)
            Case Else
                ' An unmapped layout column yields "" without touching the dictionary.
                ret = If(MSDColumn.Equals(""), "", dcMSD(MSDColumn))
                If clsSettingXML._dcXMLValue(ConfigKeys.gaijiPreview).Equals("ON") Then
                    Dim sGaiji As String = dcMSD(MSD.sGaiji)
                    ' The Contains test on the raw setting is a quick substring filter. The exact
                    ' column comparison happens per entry below.
                    If sGaiji.Length > 0 And sGaiji.Contains(MSDColumn) Then
                        ' Gaiji setting format: entries separated by "|", each
                        ' "column,position,hexcode", with the position 1-based in text elements.
                        Dim sGaijis() As String = sGaiji.Split("|")
                        For Each preGaiji As String In sGaijis
                            '外字設定を分割
                            Dim oneGaiji As New List(Of String)
                            oneGaiji.AddRange(preGaiji.Split(","))
                            If oneGaiji(0).Equals(MSDColumn) Then
                                Dim insertIndex As Integer = CType(oneGaiji(1), Integer)
                                If MSDColumn = "sNameSei" Or MSDColumn = "sNameMei" Then
                                    '姓や名前にルビが含まれているかチェック
                                    If ret.Contains("{") And ret.Contains("}") Then
                                        '存在する場合、文字位置に調整を入れる
                                        Dim rubiCount As Integer = 1
                                        Dim lenCheck As New StringInfo(ret)
                                        For i As Integer = 0 To lenCheck.LengthInTextElements - 1
                                            If lenCheck.SubstringByTextElements(i, 1) = "!" Then
                                                If insertIndex = rubiCount Then
                                                    insertIndex = i
                                                    Exit For
                                                End If
                                                rubiCount += 1
                                            End If
                                        Next
                                    End If

                                End If

                                clsLog.Debug("外字Column：" & MSDColumn)
                                clsLog.Debug("外字変換前：" & ret)
                                ' An empty hex code leaves the value unchanged.
                                If Not oneGaiji(2).Equals("") Then
                                    '当該文字が置き換え対象
                                    Dim sFaceCode As String = GaijiCode2Str(oneGaiji(2))
                                    '文字を分割
                                    Dim len As New StringInfo(ret)
                                    Dim str1 As String = ""
                                    Dim str2 As String = ""
                                    Dim iMaxLen As Integer
                                    iMaxLen = len.LengthInTextElements
                                    ' Replaces the element at 1-based position insertIndex by
                                    ' keeping the elements before it and those after it. Example:
                                    ' "ABCD" at position 2 gives "A?CD", where ? is the gaiji
                                    ' character. A position past the end changes nothing, and
                                    ' position 0 prepends.
                                    If Not iMaxLen < insertIndex Then
                                        If insertIndex - 1 > 0 Then
                                            str1 = len.SubstringByTextElements(0, (insertIndex - 1))
                                        End If
                                        If insertIndex < iMaxLen Then
                                            str2 = len.SubstringByTextElements(insertIndex)
                                        End If
                                        ret = str1 + sFaceCode + str2
                                    End If
                                    clsLog.Debug("外字変換後：" & ret)

                                End If

                            End If
                        Next

                    End If

                End If
        End Select

        Return ret
    End Function
    Public Shared Function GaijiCode2Str(GaijiCode As String) As String
        Dim ret As String
        Try
            ' Turns a hex code point string into its UTF-16 text, two chars for code points above
            ' U+FFFF. Example: "3042" gives the single character at U+3042. Invalid hex or an
            ' out-of-range value logs the error and returns "".
            Dim face2Code As Integer = CType("&H" & GaijiCode, Integer)
            Dim unicodebytes() As Byte = BitConverter.GetBytes(face2Code)
            ret = Convert.ToString(Char.ConvertFromUtf32(Convert.ToInt32(GaijiCode, 16)))
        Catch ex As Exception
            clsLog.Err(ex.Message)
            ret = ""
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' ログインしているADMが操作可能かどうか
    ''' False:操作不可
    ''' True :操作可
    ''' </summary>
    ''' <param name="loginADM">ログイン者のADM</param>
    ''' <param name="msdADM">操作対象のADM</param>
    ''' <returns></returns>
    Public Shared Function isManagedADM(loginADM As Dictionary(Of String, String), msdADM As Dictionary(Of String, String)) As Boolean
        ' Decides whether the login user may act on the owner's data. A different organization
        ' (case-insensitive) gives False. An owner competence outside getOperatableCompList gives
        ' False. Manager competences give True. Competence 1 or 4 depends on the exclusion setting
        ' or shared management IDs. Anyone else passes only for their own sSyainNo. Exceptions
        ' (missing keys, non-numeric competence) are logged and return False.
        Dim ret As Boolean = False
        Try
            'Admin
            If Not msdADM("sOrgaID").ToUpper.Equals(loginADM("sOrgaID").ToUpper) Then
                '異企業はNG
                clsLog.Debug("企業IDが異なる　名刺企業ID：" + msdADM("sOrgaID").ToUpper + " ログイン企業ID：" + loginADM("sOrgaID").ToUpper)
            ElseIf Not clsCommon.getOperatableCompList(Integer.Parse(loginADM("iCompetence"))).Contains(Integer.Parse(msdADM("iCompetence"))) Then
                '管轄外権限者はNG
                clsLog.Debug("参照できない権限　名刺持ち主権限：" + msdADM("iCompetence") + " ログイン者権限：" + loginADM("iCompetence"))
            ElseIf isKanri(loginADM("iCompetence")) Then
                '企業管理者、システム管理者、利用者管理者であれば誰の名刺も見れる
                ret = True
            ElseIf loginADM("iCompetence").Equals("1") Or loginADM("iCompetence").Equals("4") Then
                '一般
                clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID)=" & clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID))
                ' This setting at "1" lets general users act on every card of their organization.
                If clsSettingXML._dcXMLValue(ConfigKeys.Solnero_ExclusionKanriID).Equals("1") Then
                    '一般権限者も全員分見える(1)
                    ret = True
                Else
                    '一般権限者は管理IDが一致する名刺のみ見れる
                    Dim logKanriID() As String
                    Dim msdKanriID() As String
                    Dim logKanriIDStr As String
                    ' NOHIKANRIIDMODE ON compares against the owner's sKanriID; otherwise the
                    ' owner's sHiKanriID is used.
                    If clsSettingXML._dcXMLValue(ConfigKeys.NOHIKANRIIDMODE) = "ON" Then
                        logKanriIDStr = msdADM("sKanriID")
                    Else
                        logKanriIDStr = msdADM("sHiKanriID")
                    End If

                    logKanriID = loginADM("sKanriID").Split("|")
                    msdKanriID = logKanriIDStr.Split("|")
                    clsLog.Debug("管理IDチェック　名刺持ち主管理ID：" + logKanriIDStr + " ログイン者管理ID：" + loginADM("sKanriID"))
                    ' One equal pair in the two "|"-separated lists is enough, and the comparison
                    ' is exact and case-sensitive. Example: "A|B" against "C|B" matches on "B".
                    ' Two empty strings also match, because splitting "" yields one empty element.
                    For i As Integer = 0 To logKanriID.Count - 1
                        For j As Integer = 0 To msdKanriID.Count - 1
                            If logKanriID(i) = msdKanriID(j) Then
                                ret = True
                                Return ret
                            End If
                        Next
                    Next
                End If
            Else
                If loginADM("sSyainNo").Equals(msdADM("sSyainNo")) Then
                    '名刺と持ち主が一緒
                    ret = True
                End If
            End If
        Catch ex As Exception
            clsLog.Debug(ex.Message)
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' 箱番号の一覧を返す
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function getHakoNumList(orgaID As String) As List(Of String)
        ' Returns lHakoNum of every KGM row of the organization, converted to String, in query
        ' order. An unknown organization yields an empty list.
        Dim retList As New List(Of String)
        Dim dt As New clsDataTable("KGM")
        Dim dc As New Dictionary(Of String, String)
        dc.Add("sOrgaID", orgaID)

        dt.DBSelect(dt.createWhere(dc))

        For Each dr As DataRow In dt.TableValue.Rows
            retList.Add(dr("lHakoNum"))
        Next

        Return retList
    End Function

    ''' <summary>
    ''' メール送信の管理依頼者分設定があるか?(true:あり)
    ''' </summary>
    ''' <param name="dctoMailADM">メール送信先ADMデータ</param>
    ''' <param name="dc_loginOGM">操作した人の所属するOGMデータ</param>
    ''' <returns></returns>
    Public Shared Function isSendMailADM(dctoMailADM As Dictionary(Of String, String), dc_loginOGM As Dictionary(Of String, String)) As Boolean
        ' With ret fixed at True, the result depends only on sEMail being non-empty. The
        ' dictionary still needs an iRecvAplyMail key because that value is read first.
        Dim ret As Boolean = True '事務局以外であれば送信する為Trueを返す
        If (dctoMailADM("iRecvAplyMail").Equals("1") Or ret) And Not dctoMailADM("sEMail").Equals("") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 2つのlist(Of Dictionary)の中身が等しいかチェック。順番、key名は同じであると仮定
    ''' </summary>
    ''' <param name="lstdcObj1"></param>
    ''' <param name="lstdcObj2"></param>
    ''' <returns></returns>
    Public Shared Function EqualListDictionary(lstdcObj1 As List(Of Dictionary(Of String, String)), lstdcObj2 As List(Of Dictionary(Of String, String))) As Boolean
        ' True only when both lists have the same count and, position by position, each dictionary
        ' pair has the same count, the same key at each enumeration position and equal values. Key
        ' order counts: the same pairs inserted in a different order compare unequal. Exit
        ' Function returns the default False.
        Dim ret As Boolean = False
        Dim count As Integer = 0

        If lstdcObj1.Count = lstdcObj2.Count Then
            count = lstdcObj1.Count
        Else
            Exit Function
        End If

        For i As Integer = 0 To count - 1
            If lstdcObj1(i).Count = lstdcObj2(i).Count Then
                For j As Integer = 0 To lstdcObj1(i).Count - 1
                    If lstdcObj1(i).Keys(j).Equals(lstdcObj2(i).Keys(j)) Then
                        Dim key As String = lstdcObj1(i).Keys(j)
                        If Not lstdcObj1(i)(key).Equals(lstdcObj2(i)(key)) Then
                            Exit Function
                        End If
                    Else
                        Exit Function
                    End If
                Next
            Else
                Exit Function
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' 配列の要素番号ごとにDictionaryにするメソッド
    ''' </summary>
    ''' <param name="dbMSD">カラム名を取得するだけに使うclsMSDTable</param>
    ''' <param name="browserData">ブラウザから受け取ったデータ(クラス内でdecode予定)</param>
    ''' <param name="cKey">暗号解除オブジェクト</param>
    ''' <returns></returns>
    Public Shared Function getSplitBrowserData(dbMSD As clsMSDTable, browserData As Dictionary(Of String, String), ByRef cKey As clsCipher_Decording) As List(Of Dictionary(Of String, String))
        ' Turns posted form data into one dictionary per item. Values containing a comma are split
        ' and their parts distributed by position. Only keys that are tblMSD columns, or that a
        ' setting whitelists, are kept. Primary-key values are decrypted with cKey part by part.
        Dim lstdicRet As New List(Of Dictionary(Of String, String))
        Dim dctmp As New Dictionary(Of String, String) '読み込んだ値を入れるDictionary
        Dim bSkip As Boolean

        Dim bSplitFlg As Boolean = False

        '複数同時処理を行う場合に、依頼者負担金額をカンマ区切りにまとめる
        If clsSettingXML._dcXMLValue(ConfigKeys.MYPlusHiyoFutan).Equals("ON") Then
            If browserData.ContainsKey("lHiyoFutan0") Then
                Dim sTotalHiyoFutan As String = ""
                Dim sDelList As New List(Of String)
                For Each sKey As String In browserData.Keys
                    If sKey.Contains(MSD.lHiyoFutan) Then
                        If sTotalHiyoFutan <> "" Then
                            sTotalHiyoFutan &= ","
                        End If
                        sTotalHiyoFutan &= browserData(sKey)
                        sDelList.Add(sKey)
                    End If
                Next
                browserData.Add(MSD.lHiyoFutan, sTotalHiyoFutan)
                For Each sDel As String In sDelList
                    browserData.Remove(sDel)
                Next
            End If
        End If

        For Each key As String In browserData.Keys
            'tblMSDに一致するカラムでないなら無視
            If Not dbMSD.GetColumns().Contains(key) Then
                '設定により対象とするカラムを追加
                bSkip = True

                If clsSettingXML._dcXMLValue(ConfigKeys.EditInputApply_DispHaisoName).Equals("ON") Then
                    If key = "sHaisoName_text" Then
                        bSkip = False
                    End If
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.FennevanMode).Equals("ON") Then
                    If key = "sOrderNo" Or key = "sNoki" Or key = "sTollNo" Then
                        bSkip = False
                    End If
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.SAPUserSelectMode).Equals("ON") Then
                    If key = "sGenkaCode" Or key = "sSeikyuSyainNo" Then
                        bSkip = False
                    End If
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.Welbetor_SelectShonin).Equals("1") Then
                    If key = "selHikanriID" Or key = "selYosanCode" Or key = "txtYosanCode" Then
                        bSkip = False
                    End If
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.MelrevanHiyoCode).Equals("ON") Then
                    If key = "sBumonCode" Or key = "sTantouNo" Or key = "sKanriCode" Or key = "sKakariCode" Then
                        bSkip = False
                    End If
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
                    If key = "lPrice" Or key = "dHaisoDate" Then
                        bSkip = False
                    End If
                End If

                If clsSettingXML._dcXMLValue(ConfigKeys.RennotecLife_Payment).Equals("ON") Then
                    If key = "sBikoHacchu" Then
                        bSkip = False
                    End If
                End If
                If clsSettingXML._dcXMLValue(ConfigKeys.Order_InputTempFile).Equals("1") Then
                    If key = "upload_tempfile" Or key = "hdnUploadFlg" Or key = "hdnUploadFile" Then
                        bSkip = False
                    End If
                End If
                If bSkip Then
                    Continue For
                End If

            End If

            ' bSplitFlg is never reset. Once a value contains a comma, every later value goes
            ' through the split branch, and one without a comma then lands only in the first
            ' dictionary. Example: A="1", B="x,y", C="2" in that order give [{A:1, B:x, C:2},
            ' {B:y}].
            If browserData(key).Contains(",") Then
                bSplitFlg = True
            End If
            Dim idx As Integer = 0

            ' Guarantees at least one dictionary exists before either branch writes into it.
            If lstdicRet.Count <= idx Then
                '追加が必要
                lstdicRet.Add(New Dictionary(Of String, String))
            End If

            If bSplitFlg Then
                idx = 0
                For Each value As String In Split(browserData(key), ",")

                    ' A new dictionary is appended whenever a value has more parts than there are
                    ' items so far.
                    If lstdicRet.Count <= idx Then
                        '追加が必要
                        lstdicRet.Add(New Dictionary(Of String, String))
                    End If

                    Dim work_Value As String = value
                    ' Key columns are decrypted per part, so each item gets its own decrypted key
                    ' value.
                    If dbMSD.GetTableKey.Contains(key) Then
                        'table主キーによる暗号解除
                        work_Value = cKey.DecryptString(work_Value)
                    End If
                    lstdicRet(idx).Add(key, work_Value)

                    idx += 1
                Next

            Else
                'データを追加
                For i As Integer = 0 To lstdicRet.Count - 1
                    Dim work_Value As String = browserData(key)
                    If dbMSD.GetTableKey.Contains(key) Then
                        'table主キーによる暗号解除
                        work_Value = cKey.DecryptString(work_Value)
                    End If
                    lstdicRet(i).Add(key, work_Value)
                Next
            End If
        Next
        clsLog.Debug("複数件同時処理 = " & bSplitFlg.ToString())
        Return lstdicRet
    End Function

    ''' <summary>
    ''' javascript化
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function make_HaisoCheckScript()
        ' Returns, as an Object, a JS fragment that reads the delivery fields from row rowNum of
        ' repeated form fields when arrFlg is true, or from single fields otherwise. It then
        ' appends the result of check_Haiso to errMSG. arrFlg, rowNum, errMSG and check_Haiso must
        ' exist in the surrounding script.
        Dim strErrCheckScript As Object = ""
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var haisoCode = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var sendName = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var yubin = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var address1 = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var address2 = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var address3 = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var tel = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "if(arrFlg){" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "haisoCode =document.frm.sHaisoCode[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "sendName = document.frm.sHaisoSendName[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "yubin = document.frm.sHaisoYubin[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "address1 = document.frm.sHaisoAdd1[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "address2 = document.frm.sHaisoAdd2[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "address3 = document.frm.sHaisoAdd3[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "tel = document.frm.sHaisoContact[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "}else{" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "haisoCode =document.frm.sHaisoCode.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "sendName = document.frm.sHaisoSendName.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "yubin = document.frm.sHaisoYubin.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "address1 = document.frm.sHaisoAdd1.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "address2 = document.frm.sHaisoAdd2.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "address3 = document.frm.sHaisoAdd3.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "tel = document.frm.sHaisoContact.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "}" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "errMSG += check_Haiso(haisoCode,sendName,yubin,address1,address2,address3,tel)" & vbCrLf
        Return strErrCheckScript
    End Function

    ''' <summary>
    ''' javascript化
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function make_SeikyuCheckScript()
        ' Same pattern as make_HaisoCheckScript for the billing code: it reads sSeikyuCode by row
        ' or as a single field and appends check_Seikyu's result to errMSG.
        Dim strErrCheckScript As Object = ""
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "var seikyu = """";" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "if(arrFlg){" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuCode[rowNum].value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "}else{" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(3) & "seikyu = document.frm.sSeikyuCode.value;" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "}" & vbCrLf
        strErrCheckScript = strErrCheckScript & clsCommon.gTab(2) & "errMSG += check_Seikyu(seikyu)" & vbCrLf
        Return strErrCheckScript
    End Function

    ''' <summary>
    ''' MSDのカラムをEditToolで使用する形のカラムに置き換える
    ''' </summary>
    ''' <param name="rows"></param>
    ''' <param name="rubiMode">
    ''' 0:sRubiSeiのみ
    ''' 1:Rubi1からRubiMaxまで
    ''' </param>
    ''' <returns></returns>
    Public Shared Function makeEditColumns(rows() As DataRow, rubiMode As Integer) As List(Of String)
        ' Expands rows of sColumn names into the field list used by the edit tool. "Name" becomes
        ' sNameSei and sNameMei. "Rubi" becomes Rubi1..RubiMax in mode 1, else sRubiSei and
        ' sRubiMei. "sGaiji" adds gaiji1..GaijiMax after itself. The four listed name columns are
        ' dropped and everything else passes through. Example: rows Name, Rubi, sTel in mode 0
        ' give sNameSei, sNameMei, sRubiSei, sRubiMei, sTel.
        Dim ret As New List(Of String)

        For Each dr As DataRow In rows
            Select Case dr("sColumn")
                Case "Name"
                    ret.Add("sNameSei")
                    ret.Add("sNameMei")
                Case "Rubi"
                    Select Case rubiMode
                        Case 1
                            ' RubiMax and GaijiMax must be numeric settings, otherwise
                            ' Integer.Parse throws.
                            Dim rubiCount As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.RubiMax))
                            For i As Integer = 1 To rubiCount
                                ret.Add("Rubi" + i.ToString())
                            Next
                        Case Else
                            'sRubiSei
                            ret.Add("sRubiSei")
                            ret.Add("sRubiMei")
                    End Select
                Case "sGaiji"
                    ret.Add("sGaiji")
                    Dim gaijiCount As Integer = Integer.Parse(clsSettingXML._dcXMLValue(ConfigKeys.GaijiMax))
                    For i As Integer = 1 To gaijiCount
                        ret.Add("gaiji" + i.ToString())
                    Next
                Case "sNameSei",
                     "sNameMei",
                     "sRubiStsSei",
                     "sRubiStsMei"
                    '無処理

                Case Else
                    ret.Add(dr("sColumn"))

            End Select
        Next
        Return ret
    End Function

    ''' <summary>
    ''' 親文字の存在チェックのSQLを返す
    ''' 主に、MSDのデータチェック関数を呼ぶ時、呼び出し元にてテーブル定義を行う時使用
    ''' </summary>
    ''' <param name="oyamojiList"></param>
    ''' <returns></returns>
    Public Shared Function makeOyamojiWhere(oyamojiList As String) As String
        ' Builds an SQL condition that ORs one sOyamoji equality per text element of the input,
        ' doubling single quotes. Example: "ab" gives "sOyamoji = 'a' OR sOyamoji = 'b'". An empty
        ' input returns "".
        Dim oyamojiWhere As String = ""

        Dim len As New StringInfo(oyamojiList)
        For i As Integer = 0 To len.LengthInTextElements - 1

            If Not oyamojiWhere.Equals("") Then
                oyamojiWhere = oyamojiWhere + " OR "
            End If
            ' Elements that take more than one UTF-16 unit use an N'' Unicode literal with a
            ' binary collation. The comparison then matches that exact character, not one judged
            ' equal by the default collation.
            If ContainSurrogatePair(len.SubstringByTextElements(i, 1)) Then
                'sOyamoji = N'𠮟' COLLATE Japanese_90_BIN2
                oyamojiWhere = oyamojiWhere + "sOyamoji = N'" + len.SubstringByTextElements(i, 1).Replace("'", "''") + "' COLLATE Japanese_90_BIN2"
            Else
                oyamojiWhere = oyamojiWhere + "sOyamoji = '" + len.SubstringByTextElements(i, 1).Replace("'", "''") + "'"
            End If
        Next

        Return oyamojiWhere
    End Function

    ''' <summary>
    ''' 引数の文字列内にサロゲートペアを含むか？
    ''' ペア文字の後の文字も含む
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    Public Shared Function ContainSurrogatePair(s As String) As Boolean
        ' True when the string has fewer text elements than UTF-16 chars. That holds for surrogate
        ' pairs and also for combining sequences grouped into one element. Example: a single
        ' character above U+FFFF has Length 2 and one element, so True. Nothing equals "" in VB
        ' and returns False.
        Dim ret As Boolean = False
        If s = "" Then
            Return ret
        End If
        Dim len As New StringInfo(s)
        If len.LengthInTextElements < s.Length Then
            ret = True
        End If
        Return ret
    End Function

    Public Shared Function getGaijiImagePath(gaijiTypeNo As String, fontCode As String) As String
        Dim ret As String = ""
        ' Codes shorter than 4 characters return "" without touching the disk.
        If fontCode.Length < 4 Then
            Return ret
        End If

        ' Images are stored by type number and the code's first two characters. Example: type 1
        ' with code ABCD maps to GaijiImg\1\AB\ABCD.jpg under the base directory.
        ret = clsCommon.getBaseDirectory() & "GaijiImg\" & gaijiTypeNo & "\" & fontCode.Substring(0, 2) & "\" & fontCode & ".jpg"
        clsLog.Debug("外字画像のパスを返す：" & ret)

        If Not File.Exists(ret) Then
            ret = ""
        Else
            ' For an existing file the relative URL ../GaijiImg/<type>/<first two>/<code>.jpg is
            ' returned instead of the disk path; a missing file yields "".
            ret = "../GaijiImg/" & gaijiTypeNo & "/" & fontCode.Substring(0, 2) & "/" & fontCode & ".jpg"
        End If

        clsLog.Debug("外字画像のパスを返す：" & ret)
        Return ret
    End Function

    Public Shared Function escapeJavascriptString(str As String) As String
        ' Prepares text for a quoted JS literal. Backslashes are doubled first, so the backslashes
        ' added for quotes are not doubled again. Example: a"b becomes a\"b and a\b becomes a\\b.
        Dim ret As String = str
        Dim work As String = str
        work = work.Replace("\", "\\")
        work = work.Replace("""", "\""")
        work = work.Replace("'", "\'")

        ret = work
        Return ret
    End Function

    'lofファイルのパスを渡し、SIZE行から幅と高さを返す
    '例: SIZE=93.50,8.21
    Public Shared Sub getLofSize(lofPath As String, ByRef width As Double, ByRef height As Double)
        ' Reads the layout file and takes the first line containing "SIZE" in any case. The part
        ' after the first "=" is parsed as "width,height". Example: SIZE=93.50,8.21 gives 93.5 and
        ' 8.21.
        Dim lofStr As String = clsCommon.OpenFile_getString(lofPath)
        Try

            For Each LofRow As String In lofStr.Split(vbCrLf)
                If LofRow.ToUpper.Contains("SIZE") Then
                    Dim sSize As String = LofRow.Split("=")(1)
                    Dim oSize As New List(Of String)
                    oSize.AddRange(sSize.Split(","))
                    ' A non-numeric part leaves its ByRef value untouched. Every other error is
                    ' swallowed, so callers preset width and height with their defaults.
                    If IsNumeric(oSize(0)) Then
                        '普通に数値
                        width = Double.Parse(oSize(0).Replace(" ", ""))
                    End If
                    If IsNumeric(oSize(1)) Then
                        '普通に数値
                        height = Double.Parse(oSize(1).Replace(" ", ""))
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Millimetres to pixels at 96 DPI: mm / 25.4 × 96. CType to Long rounds to the nearest
    ''' integer, ties to even. Example: 93.5 mm gives 353.38… and returns 353.
    ''' </summary>
    Public Shared Function mm2dot(mm As Double) As Long
        Dim ret As Long
        Dim work As Double
        Dim inch As Double
        Dim dpi As Double = Double.Parse(96)
        inch = mm / 25.4
        work = inch * dpi
        ret = CType(work, Long)
        Return ret
    End Function

    '一覧に表示する項目を設定値から追加する
    Public Shared Sub ShowListGNK(sListGNK As String, ByRef lstMSDDisp As List(Of List(Of String)))
        ' Setting format: entries separated by "|", each at least "a,b". Each entry appends a
        ' four-item list [a, b, hidden marker, left position] to lstMSDDisp.
        Dim colList() As String = sListGNK.Split("|")
        Dim row() As String
        Dim oneCol As New List(Of String)
        For i As Integer = 0 To colList.Count - 1
            row = colList(i).Split(",")
            oneCol.Clear()
            oneCol.AddRange({row(0), row(1), clsCommon.ListFlg.spHidden, clsCommon.htmlPosition.left})
            ' oneCol is cleared and reused, so a new copy is added each time instead of the shared
            ' list.
            lstMSDDisp.Add(New List(Of String)(oneCol))
        Next
    End Sub

    ''' <summary>
    ''' sLoginOrgaIDがsSettingに含まれるかの判定
    ''' </summary>
    ''' <param name="sSetting"></param>
    ''' <param name="sLoginOrgaID"></param>
    ''' <returns></returns>
    Public Shared Function gf_FlagCheck(sSetting As String, sLoginOrgaID As String) As Boolean
        ' Case-insensitive test of whether sLoginOrgaID appears in a comma-separated list, without
        ' trimming. Example: "A,B" matches "b", but "A, B" does not match "B". An empty setting
        ' returns False.
        Dim ret As Boolean = False

        If Not sSetting = "" Then
            For Each strOrgaID As String In sSetting.Split(",")
                If strOrgaID.ToLower = sLoginOrgaID.ToLower Then
                    ret = True
                    Exit For
                End If
            Next
        End If

        Return ret
    End Function

    ''' <summary>
    ''' ロゴ追加設定に従い、履歴のパーツ選択欄にロゴのファイル名を設定する
    ''' </summary>
    ''' <param name="dcRRK">設定先の履歴データ</param>
    ''' <param name="dcMSD">対象面のMSD</param>
    ''' <param name="dcOmoteMSD">おもて面のMSD(うら面の判定にも使用する)</param>
    ''' <param name="dbPTM">パターンテーブル</param>
    Protected Shared Sub setLogoAddPath(ByRef dcRRK As Dictionary(Of String, String),
                                        dcMSD As Dictionary(Of String, String),
                                        dcOmoteMSD As Dictionary(Of String, String),
                                        dbPTM As clsDataTable)
        ' Picks logo files from QuotationTable rows whose condition text matches this card, then
        ' writes the result to sPartsSentaku1 or ura_sPartsSentaku1. The history row's sOrgaID
        ' scopes the query.
        Dim sPartsSentaku As String = ""
        Dim sPartsSenOrgaImage As String = ""
        Dim sPartsLogo As String = ""
        Dim sExt As String = ".tif"
        Dim dcPrintSideMSD As New Dictionary(Of String, String)
        ' A back-side call uses the front MSD's lPatternID for the pattern match; a front-side
        ' call uses its own.
        dcPrintSideMSD = IIf(dcMSD(MSD.lPrintSide) = "1", dcOmoteMSD, dcMSD)
        Dim MSDDefaultLogoPath As String = dcMSD(MSD.sPartsSentaku1)

        Dim bVisible As Boolean = True

        ' An existing parts image on the MSD is split at its last dot into base name and
        ' extension. Example: "logo.v2.png" gives "logo.v2" and ".png". A name without a dot
        ' leaves the base empty and makes the extension "." plus the whole name. Without a name
        ' the extension stays ".tif".
        If MSDDefaultLogoPath <> "" Then
            Dim ary As String() = MSDDefaultLogoPath.Split(".")
            Dim cnt As Integer = ary.Length - 1
            For j As Integer = 0 To cnt - 1
                If j <> 0 Then
                    sPartsSenOrgaImage += "."
                End If
                sPartsSenOrgaImage += ary(j)
            Next
            sExt = "." & ary(cnt)
        End If

        Dim dbPTM_Patter As New clsDataTable(QuotationTable.tableName)
        Dim dcPTM_Patter As New Dictionary(Of String, String)

        Dim dcPTM_Patter_order As New Dictionary(Of String, String)
        Dim strWork As String = ""
        Dim setColumn(3) As String
        setColumn(0) = MSD.sSikakuNm1
        setColumn(1) = MSD.sSikakuNm2
        setColumn(2) = MSD.sYakuNm1
        setColumn(3) = MSD.sYakuNm2

        Dim updateColumn() As String
        '設定により対象カラムを変更
        If clsSettingXML._dcXMLValue(ConfigKeys.LogoAddColumn) <> "" Then
            updateColumn = Split(clsSettingXML._dcXMLValue(ConfigKeys.LogoAddColumn), "|")
            If updateColumn.Length = 4 Then
                setColumn(0) = updateColumn(0)
                setColumn(1) = updateColumn(1)
                setColumn(2) = updateColumn(2)
                setColumn(3) = updateColumn(3)
            End If
        End If

        Dim iCount As Integer = 1
        '順番変更
        For Each column As String In setColumn
            If strWork <> "" Then strWork = strWork + ","
            strWork = strWork + "CASE sType WHEN '" + column + "' THEN " + iCount.ToString + " ELSE 5 END"
            iCount += 1
        Next

        dcPTM_Patter.Add(QuotationTable.sOrgaID, dcRRK(RRK_EX.sOrgaID))
        dcPTM_Patter.Add(QuotationTable.iSide, "0")
        Dim strWhere As String
        strWhere = dbPTM_Patter.createWhere(dcPTM_Patter)
        If strWhere <> "" Then strWhere = strWhere + " AND "
        If dcMSD(MSD.lPrintSide) = "1" Then
            ' Only rows with a logo file for the side being processed are fetched.
            strWhere = strWhere + "sULogoFileAdd <> ''"
        Else
            strWhere = strWhere + "sLogoFileAdd <> ''"
        End If
        dbPTM_Patter.DBSelect(strWhere, strWork)
        Dim sTarget As String = ""
        Dim sBunki As String = ""
        Dim sFileName As String = ""
        Dim sImageFile() As String
        Dim bExist As Boolean = False
        Dim iArreCount As Integer = 0
        Dim bTarget As Boolean
        For Each drPattern As DataRow In dbPTM_Patter.TableValue.Rows
            sTarget = drPattern(QuotationTable.sType).ToString
            Select Case sTarget
                Case "sSikakuNm1", "sSikakuNm2", "sYakuNm1", "sYakuNm2",
                     "sBusyoNm1", "sBusyoNm2", "sBusyoNm3",
                     "sKaisyaNm", "sSosikiNm",
                     "sFree1", "sFree2", "sFree3", "sFree4", "sFree5", "sFree6", "sFree7", "sFree8", "sFree9", "sFree10"
                    ' For the listed text columns, sBunki is the card's value in that column.
                    ' Back-side calls read the front MSD.
                    If dcMSD(MSD.lPrintSide) = "1" Then
                        'うら面
                        sBunki = CType(IIf(dcOmoteMSD.ContainsKey(sTarget), dcOmoteMSD(sTarget), ""), String)
                    Else
                        sBunki = CType(IIf(dcMSD.ContainsKey(sTarget), dcMSD(sTarget), ""), String)
                    End If
            End Select
            bTarget = False
            Dim sPatternID() As String
            ' An empty sPatternID applies the row to every pattern. Otherwise its "|"-separated
            ' IDs must include the side's pattern ID.
            If drPattern(QuotationTable.sPatternID) <> "" Then
                sPatternID = drPattern(QuotationTable.sPatternID).ToString.Split("|")
            Else
                bTarget = True
            End If
            If Not bTarget Then
                For Each sCode As String In sPatternID
                    If sCode = dcPrintSideMSD(MSD.lPatternID) Then
                        bTarget = True
                        Exit For
                    End If
                Next
            End If
            ' A row applies only when the card's text equals the row's sText exactly.
            If bTarget And Not sBunki = "" Then
                If sBunki = drPattern(QuotationTable.sText).ToString Then
                    sFileName = drPattern(QuotationTable.sLogoFileAdd).ToString
                    If dcMSD(MSD.lPrintSide) = "1" Then
                        sFileName = drPattern(QuotationTable.sULogoFileAdd).ToString
                    End If

                    '同一ファイルはカットする
                    bExist = False
                    ' Files already collected are skipped, so each logo appears once in the joined
                    ' name.
                    For i As Integer = 0 To iArreCount - 1
                        If sImageFile(i) = sFileName Then
                            sFileName = ""
                            bExist = True
                            Exit For
                        End If
                    Next
                    If Not bExist Then
                        ReDim Preserve sImageFile(iArreCount)
                        sImageFile(iArreCount) = sFileName
                        iArreCount += 1
                    End If
                    If sFileName <> "" Then
                        ' Matching logo names are joined with "_" in query order.
                        If sPartsLogo <> "" Then sPartsLogo += "_"
                        If dcMSD(MSD.lPrintSide) = "1" Then
                            sPartsLogo += drPattern(QuotationTable.sULogoFileAdd).ToString
                        Else
                            sPartsLogo += drPattern(QuotationTable.sLogoFileAdd).ToString
                        End If
                    End If
                End If
            End If
        Next

        ' An existing MSD image name takes precedence over matched logos whenever present. Matched
        ' logos are used only without it. Example: matches "a" and "b" with no existing image give
        ' "a_b.tif".
        If Not sPartsLogo = "" Then
            If sPartsSenOrgaImage <> "" Then
                sPartsSentaku = sPartsSenOrgaImage & sExt
            Else
                sPartsSentaku = sPartsLogo & sExt
            End If
        Else
            If Not sPartsSenOrgaImage = "" Then
                sPartsSentaku = sPartsSenOrgaImage & sExt
            End If
        End If

        ' Nothing is written when no name results, so the history keeps its own parts selection.
        If sPartsSentaku <> "" Then
            If dcMSD(MSD.lPrintSide) = "0" Then
                '印刷面がおもての場合
                dcRRK(RRK_EX.sPartsSentaku1) = sPartsSentaku
            Else
                dcRRK(RRK_EX.ura_sPartsSentaku1) = sPartsSentaku
            End If
        End If
    End Sub

    ''' <summary>
    ''' 履歴1件分のデータをおもて面・うら面のMSDデータに変換する
    ''' </summary>
    ''' <param name="dcRRK"></param>
    ''' <param name="dcMSD_Omt"></param>
    ''' <param name="dcMSD_Ura"></param>
    Public Shared Sub dcRRK2dcMSD(dcRRK As Dictionary(Of String, String),
                           ByRef dcMSD_Omt As Dictionary(Of String, String),
                           ByRef dcMSD_Ura As Dictionary(Of String, String))

        'おもて面
        dcMSD_Omt.Add(MSD.sOrgaID, dcRRK(RRK_EX.sOrgaID))
        ' Fills the front dictionary from the history row, and for double-sided rows the back
        ' dictionary from the ura_ columns. Order, billing and delivery fields go to both sides.
        ' Approval, approver, application date and sQuotation are reset, and lPrintSide is fixed
        ' to "0" and "1". Both dictionaries must start without these keys, since Add throws on an
        ' existing key.
        dcMSD_Omt.Add(MSD.sSyainNo, dcRRK(RRK_EX.sSyainNo))
        dcMSD_Omt.Add(MSD.sMeishiNo, dcRRK(RRK_EX.sMeishiNo))
        dcMSD_Omt.Add(MSD.lKigawari, dcRRK(RRK_EX.lKigawari))
        dcMSD_Omt.Add(MSD.lPrintSide, "0")

        dcMSD_Omt.Add(MSD.lPatternID, dcRRK(RRK_EX.lPatternID))
        dcMSD_Omt.Add(MSD.lOrderStatus, dcRRK(RRK_EX.lOrderStatus))
        dcMSD_Omt.Add(MSD.sMoskmKaisyaNm, dcRRK(RRK_EX.sMoskmKaisyaNm))
        dcMSD_Omt.Add(MSD.sMoskmKaisyaBusyo, dcRRK(RRK_EX.sMoskmKaisyaBusyo))
        dcMSD_Omt.Add(MSD.sMoskmNameSei, dcRRK(RRK_EX.sMoskmNameSei))
        dcMSD_Omt.Add(MSD.sMoskmNameMei, dcRRK(RRK_EX.sMoskmNameMei))
        dcMSD_Omt.Add(MSD.sBiko, dcRRK(RRK_EX.sBiko))
        dcMSD_Omt.Add(MSD.sHaisoCode, dcRRK(RRK_EX.sHaisoCode))
        dcMSD_Omt.Add(MSD.lMoskmNum, dcRRK(RRK_EX.lMoskmNum))
        dcMSD_Omt.Add(MSD.sBusho, dcRRK(RRK_EX.sBusho))
        dcMSD_Omt.Add(MSD.sBikoHacchu, dcRRK(RRK_EX.sBikoHacchu))
        dcMSD_Omt.Add(MSD.lApproval, "0")
        dcMSD_Omt.Add(MSD.sShoninSyainNo, "")
        dcMSD_Omt.Add(MSD.sHaisoName, dcRRK(RRK_EX.sHaisoName))
        dcMSD_Omt.Add(MSD.sSeikyuCode, dcRRK(RRK_EX.sSeikyuCode))
        dcMSD_Omt.Add(MSD.dSCDAY, dcRRK(RRK_EX.dSCDAY))
        dcMSD_Omt.Add(MSD.dMoskmDate, dcRRK(RRK_EX.dMoskmDate))
        dcMSD_Omt.Add(MSD.dShinseiDate, "")
        dcMSD_Omt.Add(MSD.sApprovalSyainNo, "")
        dcMSD_Omt.Add(MSD.lPAPR_MODE, dcRRK(RRK_EX.lPAPR_MODE))
        dcMSD_Omt.Add(MSD.sShinseiSyainNo, dcRRK(RRK_EX.sShinseiSyainNo))
        dcMSD_Omt.Add(MSD.sHaisoYubin, dcRRK(RRK_EX.sHaisoYubin))
        dcMSD_Omt.Add(MSD.sHaisoSendName, dcRRK(RRK_EX.sHaisoSendName))
        dcMSD_Omt.Add(MSD.sHaisoContact, dcRRK(RRK_EX.sHaisoContact))
        dcMSD_Omt.Add(MSD.sHaisoAdd1, dcRRK(RRK_EX.sHaisoAdd1))
        dcMSD_Omt.Add(MSD.sHaisoAdd2, dcRRK(RRK_EX.sHaisoAdd2))
        dcMSD_Omt.Add(MSD.sHaisoAdd3, dcRRK(RRK_EX.sHaisoAdd3))
        dcMSD_Omt.Add(MSD.lHaisoType, dcRRK(RRK_EX.lHaisoType))
        dcMSD_Omt.Add(MSD.sKaisyaNm, dcRRK(RRK_EX.sKaisyaNm))
        dcMSD_Omt.Add(MSD.sSosikiNm, dcRRK(RRK_EX.sSosikiNm))
        dcMSD_Omt.Add(MSD.sBusyoNm1, dcRRK(RRK_EX.sBusyoNm1))
        dcMSD_Omt.Add(MSD.sBusyoNm2, dcRRK(RRK_EX.sBusyoNm2))
        dcMSD_Omt.Add(MSD.sBusyoNm3, dcRRK(RRK_EX.sBusyoNm3))
        dcMSD_Omt.Add(MSD.sSikakuNm1, dcRRK(RRK_EX.sSikakuNm1))
        dcMSD_Omt.Add(MSD.sSikakuNm2, dcRRK(RRK_EX.sSikakuNm2))
        dcMSD_Omt.Add(MSD.sYakuNm1, dcRRK(RRK_EX.sYakuNm1))
        dcMSD_Omt.Add(MSD.sYakuNm2, dcRRK(RRK_EX.sYakuNm2))
        dcMSD_Omt.Add(MSD.sRubiSei, dcRRK(RRK_EX.sRubiSei))
        dcMSD_Omt.Add(MSD.sRubiMei, dcRRK(RRK_EX.sRubiMei))
        dcMSD_Omt.Add(MSD.sNameSei, dcRRK(RRK_EX.sNameSei))
        dcMSD_Omt.Add(MSD.sNameMei, dcRRK(RRK_EX.sNameMei))
        dcMSD_Omt.Add(MSD.sGaiji, dcRRK(RRK_EX.sGaiji))
        dcMSD_Omt.Add(MSD.sJidori, dcRRK(RRK_EX.sJidori))
        ' The name output flags are read with literal key names, so the history dictionary must
        ' contain lSeiOut and lMeiOut.
        dcMSD_Omt.Add(MSD.lSeiOut, dcRRK("lSeiOut"))
        dcMSD_Omt.Add(MSD.lMeiOut, dcRRK("lMeiOut"))
        dcMSD_Omt.Add(MSD.sQuotation, "")
        dcMSD_Omt.Add(MSD.sKeitai, dcRRK(RRK_EX.sKeitai))
        dcMSD_Omt.Add(MSD.sKeitai2, dcRRK(RRK_EX.sKeitai2))
        dcMSD_Omt.Add(MSD.sKeitai3, dcRRK(RRK_EX.sKeitai3))
        dcMSD_Omt.Add(MSD.sPasoID, dcRRK(RRK_EX.sPasoID))
        dcMSD_Omt.Add(MSD.sEmail, dcRRK(RRK_EX.sEmail))
        dcMSD_Omt.Add(MSD.sEmail2, dcRRK(RRK_EX.sEmail2))
        dcMSD_Omt.Add(MSD.sEmail3, dcRRK(RRK_EX.sEmail3))
        dcMSD_Omt.Add(MSD.sURL, dcRRK(RRK_EX.sURL))
        dcMSD_Omt.Add(MSD.sVmail, dcRRK(RRK_EX.sVmail))
        dcMSD_Omt.Add(MSD.sFree1, dcRRK(RRK_EX.sFree1))
        dcMSD_Omt.Add(MSD.sFree2, dcRRK(RRK_EX.sFree2))
        dcMSD_Omt.Add(MSD.sFree3, dcRRK(RRK_EX.sFree3))
        dcMSD_Omt.Add(MSD.sFree4, dcRRK(RRK_EX.sFree4))
        dcMSD_Omt.Add(MSD.sFree5, dcRRK(RRK_EX.sFree5))
        dcMSD_Omt.Add(MSD.sFree6, dcRRK(RRK_EX.sFree6))
        dcMSD_Omt.Add(MSD.sFree7, dcRRK(RRK_EX.sFree7))
        dcMSD_Omt.Add(MSD.sFree8, dcRRK(RRK_EX.sFree8))
        dcMSD_Omt.Add(MSD.sFree9, dcRRK(RRK_EX.sFree9))
        dcMSD_Omt.Add(MSD.sFree10, dcRRK(RRK_EX.sFree10))

        dcMSD_Omt.Add(MSD.sAddressNm1, dcRRK(RRK_EX.sAddressNm1))
        dcMSD_Omt.Add(MSD.sYubin1, dcRRK(RRK_EX.sYubin1))
        dcMSD_Omt.Add(MSD.sAddressA1, dcRRK(RRK_EX.sAddressA1))
        dcMSD_Omt.Add(MSD.sAddressB1, dcRRK(RRK_EX.sAddressB1))
        dcMSD_Omt.Add(MSD.sAddressC1, dcRRK(RRK_EX.sAddressC1))
        dcMSD_Omt.Add(MSD.sTelA1, dcRRK(RRK_EX.sTelA1))
        dcMSD_Omt.Add(MSD.sTelB1, dcRRK(RRK_EX.sTelB1))
        dcMSD_Omt.Add(MSD.sFax1, dcRRK(RRK_EX.sFax1))
        dcMSD_Omt.Add(MSD.sTelFaxD1, dcRRK(RRK_EX.sTelFaxD1))
        dcMSD_Omt.Add(MSD.sTelFaxE1, dcRRK(RRK_EX.sTelFaxE1))
        dcMSD_Omt.Add(MSD.sTelFaxF1, dcRRK(RRK_EX.sTelFaxF1))

        dcMSD_Omt.Add(MSD.sAddressNm2, dcRRK(RRK_EX.sAddressNm2))
        dcMSD_Omt.Add(MSD.sYubin2, dcRRK(RRK_EX.sYubin2))
        dcMSD_Omt.Add(MSD.sAddressA2, dcRRK(RRK_EX.sAddressA2))
        dcMSD_Omt.Add(MSD.sAddressB2, dcRRK(RRK_EX.sAddressB2))
        dcMSD_Omt.Add(MSD.sAddressC2, dcRRK(RRK_EX.sAddressC2))
        dcMSD_Omt.Add(MSD.sTelA2, dcRRK(RRK_EX.sTelA2))
        dcMSD_Omt.Add(MSD.sTelB2, dcRRK(RRK_EX.sTelB2))
        dcMSD_Omt.Add(MSD.sFax2, dcRRK(RRK_EX.sFax2))
        dcMSD_Omt.Add(MSD.sTelFaxD2, dcRRK(RRK_EX.sTelFaxD2))
        dcMSD_Omt.Add(MSD.sTelFaxE2, dcRRK(RRK_EX.sTelFaxE2))
        dcMSD_Omt.Add(MSD.sTelFaxF2, dcRRK(RRK_EX.sTelFaxF2))

        dcMSD_Omt.Add(MSD.sAddressNm3, dcRRK(RRK_EX.sAddressNm3))
        dcMSD_Omt.Add(MSD.sYubin3, dcRRK(RRK_EX.sYubin3))
        dcMSD_Omt.Add(MSD.sAddressA3, dcRRK(RRK_EX.sAddressA3))
        dcMSD_Omt.Add(MSD.sAddressB3, dcRRK(RRK_EX.sAddressB3))
        dcMSD_Omt.Add(MSD.sAddressC3, dcRRK(RRK_EX.sAddressC3))
        dcMSD_Omt.Add(MSD.sTelA3, dcRRK(RRK_EX.sTelA3))
        dcMSD_Omt.Add(MSD.sTelB3, dcRRK(RRK_EX.sTelB3))
        dcMSD_Omt.Add(MSD.sFax3, dcRRK(RRK_EX.sFax3))
        dcMSD_Omt.Add(MSD.sTelFaxD3, dcRRK(RRK_EX.sTelFaxD3))
        dcMSD_Omt.Add(MSD.sTelFaxE3, dcRRK(RRK_EX.sTelFaxE3))
        dcMSD_Omt.Add(MSD.sTelFaxF3, dcRRK(RRK_EX.sTelFaxF3))

        dcMSD_Omt.Add(MSD.sPartsSentaku1, dcRRK(RRK_EX.sPartsSentaku1))
        dcMSD_Omt.Add(MSD.sPartsSentaku2, dcRRK(RRK_EX.sPartsSentaku2))
        dcMSD_Omt.Add(MSD.sPartsSentaku3, dcRRK(RRK_EX.sPartsSentaku3))
        dcMSD_Omt.Add(MSD.sPartsSentaku4, dcRRK(RRK_EX.sPartsSentaku4))

        ' lPAPR_MODE goes through a Double conversion, so any numeric text equal to 1 counts as
        ' double-sided. Otherwise the caller's back dictionary is set to Nothing through ByRef.
        If CType(dcRRK(RRK_EX.lPAPR_MODE), Double) = 1 Then
            '両面の場合、うら面
            dcMSD_Ura.Add(MSD.sOrgaID, dcRRK(RRK_EX.sOrgaID))
            dcMSD_Ura.Add(MSD.sSyainNo, dcRRK(RRK_EX.sSyainNo))
            dcMSD_Ura.Add(MSD.sMeishiNo, dcRRK(RRK_EX.sMeishiNo))
            dcMSD_Ura.Add(MSD.lKigawari, dcRRK(RRK_EX.lKigawari))
            dcMSD_Ura.Add(MSD.lPrintSide, "1")
            ' The back side takes its own pattern and card text columns from the ura_ fields.
            ' Order and delivery data are shared with the front.
            dcMSD_Ura.Add(MSD.lPatternID, dcRRK(RRK_EX.ura_lPatternID))
            dcMSD_Ura.Add(MSD.lOrderStatus, dcRRK(RRK_EX.lOrderStatus))
            dcMSD_Ura.Add(MSD.sMoskmKaisyaNm, dcRRK(RRK_EX.sMoskmKaisyaNm))
            dcMSD_Ura.Add(MSD.sMoskmKaisyaBusyo, dcRRK(RRK_EX.sMoskmKaisyaBusyo))
            dcMSD_Ura.Add(MSD.sMoskmNameSei, dcRRK(RRK_EX.sMoskmNameSei))
            dcMSD_Ura.Add(MSD.sMoskmNameMei, dcRRK(RRK_EX.sMoskmNameMei))
            dcMSD_Ura.Add(MSD.sBiko, dcRRK(RRK_EX.sBiko))
            dcMSD_Ura.Add(MSD.sHaisoCode, dcRRK(RRK_EX.sHaisoCode))
            dcMSD_Ura.Add(MSD.lMoskmNum, dcRRK(RRK_EX.lMoskmNum))
            dcMSD_Ura.Add(MSD.sBusho, dcRRK(RRK_EX.sBusho))
            dcMSD_Ura.Add(MSD.sBikoHacchu, dcRRK(RRK_EX.sBikoHacchu))
            dcMSD_Ura.Add(MSD.lApproval, "0")
            dcMSD_Ura.Add(MSD.sShoninSyainNo, "")
            dcMSD_Ura.Add(MSD.sHaisoName, dcRRK(RRK_EX.sHaisoName))
            dcMSD_Ura.Add(MSD.sSeikyuCode, dcRRK(RRK_EX.sSeikyuCode))
            dcMSD_Ura.Add(MSD.dSCDAY, dcRRK(RRK_EX.dSCDAY))
            dcMSD_Ura.Add(MSD.dMoskmDate, dcRRK(RRK_EX.dMoskmDate))
            dcMSD_Ura.Add(MSD.dShinseiDate, "")
            dcMSD_Ura.Add(MSD.sApprovalSyainNo, "")
            dcMSD_Ura.Add(MSD.lPAPR_MODE, dcRRK(RRK_EX.lPAPR_MODE))
            dcMSD_Ura.Add(MSD.sShinseiSyainNo, dcRRK(RRK_EX.sShinseiSyainNo))
            dcMSD_Ura.Add(MSD.sHaisoYubin, dcRRK(RRK_EX.sHaisoYubin))
            dcMSD_Ura.Add(MSD.sHaisoSendName, dcRRK(RRK_EX.sHaisoSendName))
            dcMSD_Ura.Add(MSD.sHaisoContact, dcRRK(RRK_EX.sHaisoContact))
            dcMSD_Ura.Add(MSD.sHaisoAdd1, dcRRK(RRK_EX.sHaisoAdd1))
            dcMSD_Ura.Add(MSD.sHaisoAdd2, dcRRK(RRK_EX.sHaisoAdd2))
            dcMSD_Ura.Add(MSD.sHaisoAdd3, dcRRK(RRK_EX.sHaisoAdd3))
            dcMSD_Ura.Add(MSD.lHaisoType, dcRRK(RRK_EX.lHaisoType))
            dcMSD_Ura.Add(MSD.sKaisyaNm, dcRRK(RRK_EX.ura_sKaisyaNm))
            dcMSD_Ura.Add(MSD.sSosikiNm, dcRRK(RRK_EX.ura_sSosikiNm))
            dcMSD_Ura.Add(MSD.sBusyoNm1, dcRRK(RRK_EX.ura_sBusyoNm1))
            dcMSD_Ura.Add(MSD.sBusyoNm2, dcRRK(RRK_EX.ura_sBusyoNm2))
            dcMSD_Ura.Add(MSD.sBusyoNm3, dcRRK(RRK_EX.ura_sBusyoNm3))
            dcMSD_Ura.Add(MSD.sSikakuNm1, dcRRK(RRK_EX.ura_sSikakuNm1))
            dcMSD_Ura.Add(MSD.sSikakuNm2, dcRRK(RRK_EX.ura_sSikakuNm2))
            dcMSD_Ura.Add(MSD.sYakuNm1, dcRRK(RRK_EX.ura_sYakuNm1))
            dcMSD_Ura.Add(MSD.sYakuNm2, dcRRK(RRK_EX.ura_sYakuNm2))
            dcMSD_Ura.Add(MSD.sRubiSei, dcRRK(RRK_EX.ura_sRubiSei))
            dcMSD_Ura.Add(MSD.sRubiMei, dcRRK(RRK_EX.ura_sRubiMei))
            dcMSD_Ura.Add(MSD.sNameSei, dcRRK(RRK_EX.ura_sNameSei))
            dcMSD_Ura.Add(MSD.sNameMei, dcRRK(RRK_EX.ura_sNameMei))
            dcMSD_Ura.Add(MSD.sGaiji, dcRRK(RRK_EX.ura_sGaiji))
            dcMSD_Ura.Add(MSD.sJidori, dcRRK(RRK_EX.ura_sJidori))
            dcMSD_Ura.Add(MSD.lSeiOut, dcRRK("ura_lSeiOut"))
            dcMSD_Ura.Add(MSD.lMeiOut, dcRRK("ura_lMeiOut"))
            dcMSD_Ura.Add(MSD.sQuotation, "")
            dcMSD_Ura.Add(MSD.sKeitai, dcRRK(RRK_EX.ura_sKeitai))
            dcMSD_Ura.Add(MSD.sKeitai2, dcRRK(RRK_EX.ura_sKeitai2))
            dcMSD_Ura.Add(MSD.sKeitai3, dcRRK(RRK_EX.ura_sKeitai3))
            dcMSD_Ura.Add(MSD.sPasoID, dcRRK(RRK_EX.ura_sPasoID))
            dcMSD_Ura.Add(MSD.sEmail, dcRRK(RRK_EX.ura_sEmail))
            dcMSD_Ura.Add(MSD.sEmail2, dcRRK(RRK_EX.ura_sEmail2))
            dcMSD_Ura.Add(MSD.sEmail3, dcRRK(RRK_EX.ura_sEmail3))
            dcMSD_Ura.Add(MSD.sURL, dcRRK(RRK_EX.ura_sURL))
            dcMSD_Ura.Add(MSD.sVmail, dcRRK(RRK_EX.ura_sVmail))
            dcMSD_Ura.Add(MSD.sFree1, dcRRK(RRK_EX.ura_sFree1))
            dcMSD_Ura.Add(MSD.sFree2, dcRRK(RRK_EX.ura_sFree2))
            dcMSD_Ura.Add(MSD.sFree3, dcRRK(RRK_EX.ura_sFree3))
            dcMSD_Ura.Add(MSD.sFree4, dcRRK(RRK_EX.ura_sFree4))
            dcMSD_Ura.Add(MSD.sFree5, dcRRK(RRK_EX.ura_sFree5))
            dcMSD_Ura.Add(MSD.sFree6, dcRRK(RRK_EX.ura_sFree6))
            dcMSD_Ura.Add(MSD.sFree7, dcRRK(RRK_EX.ura_sFree7))
            dcMSD_Ura.Add(MSD.sFree8, dcRRK(RRK_EX.ura_sFree8))
            dcMSD_Ura.Add(MSD.sFree9, dcRRK(RRK_EX.ura_sFree9))
            dcMSD_Ura.Add(MSD.sFree10, dcRRK(RRK_EX.ura_sFree10))

            dcMSD_Ura.Add(MSD.sAddressNm1, dcRRK(RRK_EX.ura_sAddressNm1))
            dcMSD_Ura.Add(MSD.sYubin1, dcRRK(RRK_EX.ura_sYubin1))
            dcMSD_Ura.Add(MSD.sAddressA1, dcRRK(RRK_EX.ura_sAddressA1))
            dcMSD_Ura.Add(MSD.sAddressB1, dcRRK(RRK_EX.ura_sAddressB1))
            dcMSD_Ura.Add(MSD.sAddressC1, dcRRK(RRK_EX.ura_sAddressC1))
            dcMSD_Ura.Add(MSD.sTelA1, dcRRK(RRK_EX.ura_sTelA1))
            dcMSD_Ura.Add(MSD.sTelB1, dcRRK(RRK_EX.ura_sTelB1))
            dcMSD_Ura.Add(MSD.sFax1, dcRRK(RRK_EX.ura_sFax1))
            dcMSD_Ura.Add(MSD.sTelFaxD1, dcRRK(RRK_EX.ura_sTelFaxD1))
            dcMSD_Ura.Add(MSD.sTelFaxE1, dcRRK(RRK_EX.ura_sTelFaxE1))
            dcMSD_Ura.Add(MSD.sTelFaxF1, dcRRK(RRK_EX.ura_sTelFaxF1))

            dcMSD_Ura.Add(MSD.sAddressNm2, dcRRK(RRK_EX.ura_sAddressNm2))
            dcMSD_Ura.Add(MSD.sYubin2, dcRRK(RRK_EX.ura_sYubin2))
            dcMSD_Ura.Add(MSD.sAddressA2, dcRRK(RRK_EX.ura_sAddressA2))
            dcMSD_Ura.Add(MSD.sAddressB2, dcRRK(RRK_EX.ura_sAddressB2))
            dcMSD_Ura.Add(MSD.sAddressC2, dcRRK(RRK_EX.ura_sAddressC2))
            dcMSD_Ura.Add(MSD.sTelA2, dcRRK(RRK_EX.ura_sTelA2))
            dcMSD_Ura.Add(MSD.sTelB2, dcRRK(RRK_EX.ura_sTelB2))
            dcMSD_Ura.Add(MSD.sFax2, dcRRK(RRK_EX.ura_sFax2))
            dcMSD_Ura.Add(MSD.sTelFaxD2, dcRRK(RRK_EX.ura_sTelFaxD2))
            dcMSD_Ura.Add(MSD.sTelFaxE2, dcRRK(RRK_EX.ura_sTelFaxE2))
            dcMSD_Ura.Add(MSD.sTelFaxF2, dcRRK(RRK_EX.ura_sTelFaxF2))

            dcMSD_Ura.Add(MSD.sAddressNm3, dcRRK(RRK_EX.ura_sAddressNm3))
            dcMSD_Ura.Add(MSD.sYubin3, dcRRK(RRK_EX.ura_sYubin3))
            dcMSD_Ura.Add(MSD.sAddressA3, dcRRK(RRK_EX.ura_sAddressA3))
            dcMSD_Ura.Add(MSD.sAddressB3, dcRRK(RRK_EX.ura_sAddressB3))
            dcMSD_Ura.Add(MSD.sAddressC3, dcRRK(RRK_EX.ura_sAddressC3))
            dcMSD_Ura.Add(MSD.sTelA3, dcRRK(RRK_EX.ura_sTelA3))
            dcMSD_Ura.Add(MSD.sTelB3, dcRRK(RRK_EX.ura_sTelB3))
            dcMSD_Ura.Add(MSD.sFax3, dcRRK(RRK_EX.ura_sFax3))
            dcMSD_Ura.Add(MSD.sTelFaxD3, dcRRK(RRK_EX.ura_sTelFaxD3))
            dcMSD_Ura.Add(MSD.sTelFaxE3, dcRRK(RRK_EX.ura_sTelFaxE3))
            dcMSD_Ura.Add(MSD.sTelFaxF3, dcRRK(RRK_EX.ura_sTelFaxF3))

            dcMSD_Ura.Add(MSD.sPartsSentaku1, dcRRK(RRK_EX.ura_sPartsSentaku1))
            dcMSD_Ura.Add(MSD.sPartsSentaku2, dcRRK(RRK_EX.ura_sPartsSentaku2))
            dcMSD_Ura.Add(MSD.sPartsSentaku3, dcRRK(RRK_EX.ura_sPartsSentaku3))
            dcMSD_Ura.Add(MSD.sPartsSentaku4, dcRRK(RRK_EX.ura_sPartsSentaku4))
        Else
            dcMSD_Ura = Nothing
        End If

    End Sub

    Public Shared Function libPDFtoJPG(sCopyTo As String) As String
        Dim sExe As String = ""
        Dim sArguments As String = ""
        Dim sJPGFilePath As String = ""
        Dim sRetry As String = ""
        Dim sRetryInterval As String = ""

        ' Runs the configured converter with %JPGPATH% and %PDFPATH% substituted in the argument
        ' template. It tries up to JPGConvertRetry times (default 1) and sleeps
        ' JPGConvertRetryInterval ms (default 100) after each attempt that left no JPG. Returns
        ' the expected JPG path whether or not it was produced, so callers check that it exists.
        libPDFtoJPG = ""

        ' ToLower applies to the whole path, so the returned JPG path is all lower case. Example:
        ' Work\A.PDF becomes work\a.jpg.
        sJPGFilePath = sCopyTo.ToLower.Replace(".pdf", ".jpg")
        sExe = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertEXE)
        sArguments = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertArguments)
        sRetry = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertRetry)
        sRetryInterval = clsSettingXML._dcXMLValue(ConfigKeys.JPGConvertRetryInterval)

        If sRetry = "" Then
            'デフォルトリトライ数設定
            sRetry = "1"
        End If

        If sRetryInterval = "" Then
            'デフォルトリトライ間隔設定
            sRetryInterval = "100"
        End If

        sArguments = sArguments.Replace("%JPGPATH%", sJPGFilePath)
        sArguments = sArguments.Replace("%PDFPATH%", sCopyTo)
        clsLog.Debug("Exe:" & sExe)
        clsLog.Debug("Arguments:" & sArguments)

        ' Non-numeric retry settings make the CType conversions throw out of this function.
        For i As Integer = 1 To CType(sRetry, Integer)
            libStart_Shell(sExe, sArguments)
            If IO.File.Exists(sJPGFilePath) = True Then
                '出来た
                Exit For
            Else
                Threading.Thread.Sleep(CType(sRetryInterval, Integer))
            End If
        Next

        libPDFtoJPG = sJPGFilePath
    End Function

    Public Shared Function libStart_Shell(sEXE As String,
                            sArg As String,
                            Optional ByVal sWorkingDir As String = "") As Boolean

        ' Starts the executable directly (no shell, no window) and blocks until it exits. Returns
        ' Process.Start's result; start failures are logged and return False. The exit code is not
        ' examined.
        Dim bRet As Boolean = False

        Try
            Using objProc As New Process()

            objProc.StartInfo.ErrorDialog = True
            objProc.StartInfo.FileName = sEXE
            objProc.StartInfo.CreateNoWindow = True
            objProc.StartInfo.UseShellExecute = False
            objProc.StartInfo.Arguments = sArg
            If sWorkingDir.Length > 0 Then
                objProc.StartInfo.WorkingDirectory = sWorkingDir
            End If

            Dim fRet As Boolean = objProc.Start()
            objProc.WaitForExit()

            clsLog.Debug("Start_Shell:" & fRet.ToString)
            bRet = fRet
            End Using
        Catch ex As Exception
            clsLog.Err(ex.Message, ex)
        End Try

        Return bRet
    End Function


    ''' <summary>
    ''' オンラインモード設定値によって必要なStringを返す
    ''' </summary>
    ''' <param name="lOnlineMode"></param>
    ''' <param name="sReplaseStr"></param>
    ''' <param name="sStr"></param>
    Public Shared Sub GetOnlineModeStr(lOnlineMode As Integer, ByRef sReplaseStr As String, ByRef sStr As String)

        ' Mode 1 and 2 map to their resource keys, and any other value maps to the Meishi key. The
        ' %key% placeholder and its localized text come back through the ByRef parameters.
        Dim sRes As String = ""
        Select Case lOnlineMode
            Case 1
                sRes = "OnlineMode_Mode_Online"
            Case 2
                sRes = "OnlineMode_Mode_MeishiAndOnline"
            Case Else
                sRes = "OnlineMode_Mode_Meishi"
        End Select

        Dim sResJ As String = GetOnlineModeStrJ(sRes)

        sReplaseStr = "%" & sRes & "%"
        sStr = sResJ
    End Sub

    ''' <summary>
    ''' Resourceから値を取得する
    ''' </summary>
    ''' <param name="sOnlineOption"></param>
    ''' <returns></returns>
    Public Shared Function GetOnlineModeStrJ(sOnlineOption As String) As String

        ' Looks the key up in the embedded <AssemblyName>.LocalizedText resources for the current
        ' UI culture. A missing key returns Nothing. A new ResourceManager is built on every call.
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim rm As New ResourceManager(asm.GetName().Name + ".LocalizedText", asm)

        Return rm.GetString(sOnlineOption)
    End Function

    ''' <summary>
    ''' パスワード変更メニューを権限ごとに表示するか
    ''' </summary>
    ''' <param name="sValue">変換前の値</param>
    ''' <param name="iCompetence">現在のLoginUserのCompetence</param>
    ''' <returns></returns>
    Public Shared Function ChangePass_ShowMenu_EachCompetence(sValue As String, iCompetence As Integer) As String
        ' Treats sValue as a bit mask. It is converted to binary, left-padded to six digits, and
        ' the digit at index iCompetence (0 = leftmost) is returned. Example: "5" gives "000101",
        ' so competence 3 returns "1" and competence 0 returns "0". Failures such as non-numeric
        ' text or an index past the end return "1".
        Dim ret As String = "1"

        Try
            Dim work As String = Convert.ToString(CType(sValue, Integer), 2)
            ' Values needing more than six binary digits are not padded, so their positions shift
            ' left.
            If work.Length < 6 Then
                For i As Integer = work.Length + 1 To 6
                    work = "0" + work
                Next
            End If
            ret = CType(work(iCompetence), String)
        Catch ex As Exception
            clsLog.Debug(ex.Message)
        End Try

        Return ret
    End Function

    Public Shared Function tagReplace(sStr As String) As String
        ' Hides bold tags and font tags from later processing as %-tokens that tagRestore turns
        ' back. Inside a font tag "<" becomes %S%, ">" becomes %E% and a double quote becomes
        ' %DQ%. Example: <font color="red">x</font> becomes %S%font color=%DQ%red%DQ%%E%x%/font%.
        ' Only the three casings listed are handled.
        sStr = sStr.Replace("<B>", "%B%")
        sStr = sStr.Replace("<b>", "%b%")
        sStr = sStr.Replace("</B>", "%/B%")
        sStr = sStr.Replace("</b>", "%/b%")
        sStr = sStr.Replace("</Font>", "%/Font%")
        sStr = sStr.Replace("</font>", "%/font%")
        sStr = sStr.Replace("</FONT>", "%/FONT%")

        Dim idx As Integer
        Dim work As Boolean
        Dim faceString As String
        Dim ret As New List(Of String)
        ret.Add("<Font")
        ret.Add("<font")
        ret.Add("<FONT")
        For Each strFont As String In ret
            ' Repeats until no more opening tags of this casing remain. A tag with no closing ">"
            ' leaves work False, ends the loop and stays unchanged.
            Do
                work = False
                idx = sStr.IndexOf(strFont)

                If 0 <= idx Then
                    '<font -> %S%Font
                    ' > -> %E%
                    ' " -> %DQ%
                    faceString = ""
                    Dim num As Integer = idx
                    For i As Integer = num To sStr.Length - 1
                        Select Case sStr(i)
                            Case """"
                                faceString = faceString + "%DQ%"
                            Case "<"
                                faceString = faceString + "%S%"
                            Case ">"
                                faceString = faceString + "%E%"
                                ' The tag text from idx to its ">" is swapped for the token form,
                                ' so the next IndexOf no longer finds this tag.
                                sStr = sStr.Substring(0, idx) + faceString + sStr.Substring(i + 1)
                                '<font は1行に複数存在するケースがある
                                '置き換えたら次のループでも検索する
                                work = True
                                Exit For

                            Case Else
                                faceString = faceString + sStr(i)

                        End Select
                    Next
                End If
            Loop While work = True
        Next

        Return sStr
    End Function

    Public Shared Function tagRestore(sStr As String) As String
        ' Reverses tagReplace. %S% is restored only when followed by Font, font or FONT, before
        ' %E% and %DQ% are turned back. Text that already contained these tokens before tagReplace
        ' is converted as well.
        sStr = sStr.Replace("%B%", "<B>")
        sStr = sStr.Replace("%b%", "<b>")
        sStr = sStr.Replace("%/B%", "</B>")
        sStr = sStr.Replace("%/b%", "</b>")
        sStr = sStr.Replace("%/Font%", "</Font>")
        sStr = sStr.Replace("%/font%", "</font>")
        sStr = sStr.Replace("%/FONT%", "</FONT>")

        sStr = sStr.Replace("%S%Font", "<Font")
        sStr = sStr.Replace("%S%font", "<font")
        sStr = sStr.Replace("%S%FONT", "<FONT")

        sStr = sStr.Replace("%E%", ">")
        sStr = sStr.Replace("%DQ%", """")

        Return sStr
    End Function
End Class
