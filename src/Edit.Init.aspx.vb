' Prepares the business-card edit page. initProc resolves the card's key, loads pattern rows,
' finds the manager record that owns the card, loads or creates the card row, and fills page
' placeholders with script tags, button ids, gaiji data and dropdown setup script. It sets
' dcMSDKey, dbPTM and dcmsdADM. initProc_CopyMSD, which initProc calls, reads dcMSDKey and
' dcmsdADM, and isPatternFileValid reads dbPTM, so both depend on initProc having run.
' initDropDownList turns a "type_level:id" list into client script. Failures go through
' Edit_SendErrPage.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.IO

Partial Public Class Edit
    Inherits Master_PageBase

    '管理職DC

    '名刺のキー情報

    'パターンマスタDB
    'パターンマスタ情報

    'パターンマスタのファイルパス


    Protected Sub initProc(ByRef dbMSD As clsMSDTable, ByRef rowMSD As DataRow)
        ' A fresh dictionary is needed because the key columns are added with Add below, which
        ' throws on a key already present.
        dcMSDKey = New Dictionary(Of String, String)

        clsLog.Debug("Edit_Mode : " & Me.item("Edit_Mode"))

        ' Collects the names of key columns that could not be resolved, comma-separated; any text
        ' left in it leads to the error page below.
        Dim sError As String = ""
        Dim sOrgaID As String
        Dim sOrgaID2 As String
        Dim lSort As String
        Dim msdCount As Integer

        'キー項目設定
        ' 新規登録のため「基本情報」の「部署ID」,「個人ID」,「個人名漢字（姓、名）」は未入力であることが判断
        If Me.item("Edit_Mode").Equals("0") Then
            ' Mode 0 takes encrypted keys from the request. Other modes, 14 among them (whose
            ' request keys name the reference card), take the plain keys saved in the session
            ' under "edit_" names.
            For Each sKey As String In dbMSD.GetTableKey
                ' An empty request value is recorded as missing instead of being decrypted.
                If Me.item(sKey).Equals("") Then
                    If Not sError.Equals("") Then sError &= ","
                    sError &= sKey
                Else
                    dcMSDKey.Add(sKey, cKey.DecryptString(Me.item(sKey), ""))
                End If
            Next
        Else
            For Each sKey As String In dbMSD.GetTableKey
                ' The session holds the plain key values under the column name prefixed with
                ' "edit_", so no decryption is needed here.
                If DBsessionData.Keys.Contains("edit_" & sKey) Then
                    dcMSDKey.Add(sKey, DBsessionData("edit_" & sKey))
                    clsLog.Debug("edit_" & sKey & " : " & DBsessionData("edit_" & sKey))
                Else
                    If Not sError.Equals("") Then sError &= ","
                    sError &= sKey
                End If
            Next
        End If
        ' In mode 0 a missing card number is not an error when organization and employee keys are
        ' known. A new number is taken from the front-side (lPrintSide 0), lKigawari 0 records of
        ' that employee. All four conditions are evaluated, since And does not short-circuit.
        If Me.item("Edit_Mode").Equals("0") And sError.Contains("sMeishiNo") And dcMSDKey.ContainsKey(MSD.sOrgaID) And dcMSDKey.ContainsKey(MSD.sSyainNo) Then
            Dim wherePairs As New Dictionary(Of String, String)
            wherePairs.Add(MSD.sOrgaID, dcMSDKey.Item(MSD.sOrgaID))
            wherePairs.Add(MSD.sSyainNo, dcMSDKey.Item(MSD.sSyainNo))
            wherePairs.Add(MSD.lPrintSide, "0")
            wherePairs.Add(MSD.lKigawari, "0")
            Dim dbGNK As New clsDataTable("GNK", DBConnection)
            ' The number comes from getUnusedNum for the sMeishiNo column, limited to the employee
            ' filter built above.
            Dim meishiNo As Integer = dbGNK.getUnusedNum(dbGNK.createWhere(wherePairs, , True, True), MSD.sMeishiNo)

            dcMSDKey.Add("sMeishiNo", meishiNo)
            ' Only the name is removed, so commas stay. "sMeishiNo" alone becomes empty and
            ' passes, while "lKigawari,sMeishiNo" becomes "lKigawari," and still fails.
            sError = sError.Replace("sMeishiNo", "")
        End If

        ' Reports every key column that could not be resolved, appended to the message key.
        If Not sError.Equals("") Then
            Call Edit_SendErrPage("%Edit_Msg_Error003%" & sError, 1)
        End If

        'AddBy230314 For 部署で対象従業員を自動追加 ----------------------------------------------------------------------------------------------------- Start --
        'sOrgaIDチェック!!

        sOrgaID = clsCommon.sqlStrFilter(_dc_loginOGM(OGM.sOrgaID), False)
        ' The login organization ID has already been filtered once. If filtering it again still
        ' changes it, the value is rejected and the error page is sent.
        sOrgaID2 = clsCommon.sqlStrFilter(sOrgaID, False)
        If sOrgaID <> sOrgaID2 Then
            clsLog.Debug("SQLインジェクションの可能性があるため処理をしない [" & sOrgaID & "]")
            Call Edit_SendErrPage("%Edit_Msg_Error003%" & sOrgaID, 1)
        End If
        'AddBy230314 For 部署で対象従業員を自動追加 ----------------------------------------------------------------------------------------------------- End --

        dbPTM = New clsDataTable(PTM.tableName, DBConnection)
        ' Pattern rows are read with the card key and ordered by lSort; isPatternFileValid later
        ' looks up the card's pattern in this table.
        lSort = PTM.lSort

        Call dbPTM.DBSelect(dbPTM.createWhere(dcMSDKey, , True, True), lSort)

        'DB : MSD
        '管理職のDCがあり、その従業員が自身でないものとする
        If (Not _dc_loginADM(ADM.sSyainNo).Equals(dcMSDKey(MSD.sSyainNo))) Then
            Dim dbADM As New clsDataTable(ADM.tableName, DBConnection)

            ' The count is checked first so that getRow2dc runs only when a row exists. With no
            ' match, only a log entry is written and dcmsdADM keeps its earlier value.
            If (dbADM.DBSelectCount(dbADM.createWhere(dcMSDKey, , True, True)) > 0) Then
                Call dbADM.DBSelect(dbADM.createWhere(dcMSDKey, , True, True))
                'Key条件で検索に引っかかった対象名刺データの管理者情報である
                dcmsdADM = dbADM.getRow2dc(Nothing)
            Else
                Dim strErrMsg = "開こうとしている名刺データの社員データが存在しません。"
                clsLog.Err(strErrMsg)
            End If
        Else
            dcmsdADM = dc_loginADM
        End If

        ' The same key filter decides whether the card already exists or must be created.
        msdCount = dbMSD.DBSelectCount(dbMSD.createWhere(dcMSDKey, , True, True))
        clsLog.Debug("msdCount : " & msdCount.ToString)

        If msdCount > 0 Then
            clsLog.Debug("既にDBに登録済の名刺データが存在するため、取得した値をセット")
            Call dbMSD.DBSelect(dbMSD.createWhere(dcMSDKey, , True, True))

            ' Only the first matching row is used.
            rowMSD = dbMSD.TableValue.Rows(0)

        Else
            '登録されていないデータの場合

            isNewMSD = True

            '"編集"からの遷移ではない　且つ　複製データがない場合
            If Not initProc_CopyMSD(dbMSD, rowMSD) Then
                clsLog.Debug("DBに名刺データが存在しないため、新規名刺データをセット")
                Call insertMSDValue(dbMSD, rowMSD)
            End If

        End If

        '履歴追記2015/07/02
        If Not (isNewGNK Or Me.item("Edit_Mode").Equals("0") Or Me.item("Edit_Mode").Equals("14")) Then
            ' Browser-supplied values are applied only when GNK is not new and the mode is neither
            ' 0 nor 14.
            Call getBrowserDataMSDValue(dbMSD, rowMSD)    ' 2015.9.24
        End If

        '対象の名刺データが編集権限を持つDCではない場合、エラー画面に遷移
        If (Not clsWebCommon.isManagedADM(dc_loginADM, dcmsdADM)) Then

            Call Edit_SendErrPage("%Edit_Msg_Error004%", 1)

        End If

        '2015.10.16
        Dim KyotenMasterjs As String = ""
        '2016.07.13
        If clsSettingXML._dcXMLValue(ConfigKeys.KyotenMasterMode).Equals("ON") Then
            ' The tag keeps the %sOrgaID% and %JSrandom% placeholders and picks the per-side
            ' script by the card's lPrintSide.
            KyotenMasterjs = "<script src=""../js/%sOrgaID%/%sOrgaID%_KyotenMaster" & rowMSD(MSD.lPrintSide) & ".js?%JSrandom%""></script>"
            ' The site pages write the script when the sites change; an organization whose sites were never changed has none yet.
            If Not System.IO.File.Exists(clsCommon.getBaseDirectory() & "js\" & rowMSD(MSD.sOrgaID) & "\" & rowMSD(MSD.sOrgaID) & "_KyotenMaster" & rowMSD(MSD.lPrintSide) & ".js") Then clsCommon.lf_MakeKyotenMasterJS(rowMSD(MSD.sOrgaID), DBConnection)
        End If
        ' With the mode off, an empty value is set, so the placeholder is still cleared.
        Call setReplace_Value("%KYOTENMASTERJS%", KyotenMasterjs)

        '2021.11.02
        Dim DairitenMasterjs As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaAgency).Equals("ON") Then
            ' The agency script is added only for iGaikinFlg 3 or 4 and only for the front side
            ' (lPrintSide "0").
            If (_dc_loginOGM(OGM.iGaikinFlg) = "3" Or _dc_loginOGM(OGM.iGaikinFlg) = "4") And rowMSD(MSD.lPrintSide) = "0" Then
                DairitenMasterjs = "<script src=""../js/%sOrgaID%/%sOrgaID%_DratatiaAgency0.js?%JSrandom%""></script>"
            End If
        End If

        Call setReplace_Value("%DAIRITENMASTERJS%", DairitenMasterjs)

        '2023.01.13
        Dim DratatiaFutoSelect As String = ""
        If clsSettingXML._dcXMLValue(ConfigKeys.DratatiaFuto).Equals("ON") And clsSettingXML._dcXMLValue(ConfigKeys.OGMGaikinAdd).Equals("ON") Then
            ' Both settings must be ON and the organization's iGaikinFlg must be "4".
            If _dc_loginOGM(OGM.iGaikinFlg) = "4" Then
                DratatiaFutoSelect = "<script src=""../js/selectpattern.js?%JSrandom%""></script>"
            End If
        End If

        Call setReplace_Value("%DRATATIA_FUTO_PATTERNSELECT%", DratatiaFutoSelect)

        ' The employee number is HTML-encoded; the card number and organization ID below are
        ' inserted as stored.
        Call setReplace_Value("%sSyainNo%", HttpUtility.HtmlEncode(rowMSD(MSD.sSyainNo)))

        Call setReplace_Value("%sMeishiNo%", rowMSD(MSD.sMeishiNo))

        '部署ID追加
        Call setReplace_Value("%sOrgaID%", rowMSD(MSD.sOrgaID))

        'addBy20180515 外字を入れた時の処理 -------------------------------------------------------------------------------------------------------- Start --
        Call setReplace_Value("%GAIJI%", clsCommon.DBNull2String(rowMSD(MSD.sGaiji)))
        'addBy20180515 外字を入れた時の処理 -------------------------------------------------------------------------------------------------------- End --

        '申請ボタン/発注ボタン/処理無し
        Dim sApplyOrder As String = "btnApply"
        ' The default is the apply button; the branches below switch it to the order button.
        Dim sApplyValue As String = "%Edit_OrderApply%"

        ' With the apply flow enabled, only a login with iCompetence "0" and iApplyFlow "1" orders
        ' directly.
        If clsCommon.EnableApplyFlow(_dc_loginOGM(OGM.iDirectOrder), _dc_loginOGM(OGM.lMultiApproval)) Then

            If _dc_loginADM(ADM.iCompetence).Equals("0") _
                And _dc_loginADM(ADM.iApplyFlow).Equals("1") Then

                sApplyOrder = "btnOrder"
                sApplyValue = "%Edit_Order%"

            End If
        Else
            ' Without the apply flow, iDirectOrder "2" gives every login the order button, and "1"
            ' gives it only to iCompetence "0". For example, iDirectOrder "1" with iCompetence "1"
            ' keeps the apply button.
            If (_dc_loginOGM(OGM.iDirectOrder).Equals("1") And _dc_loginADM(ADM.iCompetence).Equals("0")) _
                    Or (_dc_loginOGM(OGM.iDirectOrder).Equals("2")) Then

                sApplyOrder = "btnOrder"
                sApplyValue = "%Edit_Order%"

            End If

        End If

        'ボタン　表示制御 (リセットボタン/申請-発注)
        Call setReplace_Value("%BTN_APPLY%", sApplyOrder)
        Call setReplace_Value("%BTN_APPLY_VALUE%", sApplyValue)

        'Add Start 2017/11/01
        '外字使用数を表示
        Dim icount = 0
        ' Gaiji entries are separated by "|". Splitting an empty string still yields one element,
        ' so the next line forces the count to 0 in that case; "a,1|b,2" counts 2.
        Dim arrGaiji() As String = rowMSD(MSD.sGaiji).ToString().Split("|")
        icount = IIf(rowMSD(MSD.sGaiji).ToString.Equals(""), 0, arrGaiji.Count)
        Dim htmlGaiji As String = ""
        If (icount > 0) Then
            ' The count is wrapped in a span with id gaiji-count and passed into the message text.
            htmlGaiji = getMessage("Edit_str_GaijiCount", New String() {"<span id=""gaiji-count"" >" & icount.ToString() & "</span>"})
        End If
        'caption & TEXT & END-SPAN
        ' dbl-click の文字列 selectGaiji を selectGaiji(%jsParmPrintSide%) に変更
        Call setReplace_Value("%GAIJI_COUNT%", icount.ToString())
        ' %jsParmPrintSide% and @@GAIJI_DISABLE@@ stay in the markup for later substitution.
        Call setReplace_Value("%GAIJI_COUNT_DISPLAY%", "<div class = ""gaiji"" onclick=""JavaScript:selectGaiji(%jsParmPrintSide%);"" @@GAIJI_DISABLE@@>" & htmlGaiji & "</div>")
        'Add End 2017/11/01

        'ドロップダウンリストの初期値を設定
        Dim sQuotation As String = ""
        ' A stored quotation string is used as is; otherwise a default list is built from the
        ' organization's visible input-form items for this side.
        If rowMSD(MSD.sQuotation).ToString.Length > 0 Then
            sQuotation = initDropDownList(rowMSD.Item(MSD.sQuotation))
        Else
            Dim dbGNK As New clsDataTable(tableNameList.MakeInputForm, DBConnection)
            Dim wherePairs As New Dictionary(Of String, String)
            Dim sGenkoinitValue As String = ""

            wherePairs.Add(MakeInputForm.sOrgaID, _dc_loginADM(ADM.sOrgaID))
            wherePairs.Add(MakeInputForm.lPrintSide, rowMSD.Item(MSD.lPrintSide))
            wherePairs.Add(MakeInputForm.isHidden, "0")
            Call dbGNK.DBSelect(dbGNK.createWhere(wherePairs, , True, False))
            For Each dr As DataRow In dbGNK.TableValue.Rows
                ' Only genkoType 1 or 6 items get an entry, each at level 1 with an empty id. For
                ' columns sPost and sTitle the result is "sPost_1:,sTitle_1:", which
                ' initDropDownList turns into default-text matching.
                If (dr.Item(MakeInputForm.genkoType) = "1" Or dr.Item(MakeInputForm.genkoType) = "6") Then
                    If Not sGenkoinitValue = "" Then
                        sGenkoinitValue = sGenkoinitValue & ","
                    End If
                    sGenkoinitValue = sGenkoinitValue & dr.Item(MakeInputForm.sColumn) & "_1" & ":"
                End If
            Next
            If Not sGenkoinitValue = "" Then
                sQuotation = initDropDownList(sGenkoinitValue)
            End If
        End If

        Call setReplace_Value("%INITDLLITEM%", sQuotation)
        ' 初期起動直後に、sGaiji=0|1 になっていた場合は、@@GAIJI_LIST@@ に css の addClass('selectGaijiform') 情報を入れる
        ' @@GAIJI_ADDCLASS@@ は、<style></style> の外側に置くこと。
        Dim sbGaiji_addClass As New System.Text.StringBuilder()
        ' Leading line break so the generated statements start on their own line.
        sbGaiji_addClass.AppendLine()
        If rowMSD(MSD.sGaiji).ToString().Length > 0 Then
            Dim w_arrGaiji() As String = rowMSD(MSD.sGaiji).ToString().Split("|")
            For Each iArg As String In w_arrGaiji
                Dim w_arrGaijiLine() As String = iArg.Split(",")
                ' The first comma field of each gaiji entry names the element suffix; it is
                ' JavaScript-escaped before being placed in the selector.
                sbGaiji_addClass.AppendLine("$('#ID_" & HttpUtility.JavaScriptStringEncode(w_arrGaijiLine(0)) & "').addClass('selectGaijiform');")
            Next
        End If
        Call setReplace_Value("%GAIJI_ADDCLASS%", sbGaiji_addClass.ToString())

    End Sub


    ''' <summary>
    ''' Rules in the setting are separated by "|". Each rule is
    ''' "columns;length;pattern;replacement", with the columns comma-separated. All rules are
    ''' applied in turn, so a later rule sees a value already changed by an earlier one.
    ''' </summary>
    Protected Sub AutoAdjustNumber(ByVal sColumn As String, ByRef sValue As String)
        Dim w_autoEditKeys() As String = clsSettingXML._dcXMLValue(ConfigKeys.EditForm_AutoAdjustNumber).Split("|")
        Dim w_autoEditKeyAndNum() As String
        Dim w_flagMatched As Boolean
        ' For a rule such as "sTel;11;(\d{3})(\d{4})(\d{4});$1-$2-$3", the value "09012345678" for
        ' column sTel becomes "090-1234-5678".
        For i = 0 To w_autoEditKeys.Count - 1
            w_autoEditKeyAndNum = w_autoEditKeys(i).Split(";")
            w_flagMatched = False
            For Each w_autoEditKey As String In w_autoEditKeyAndNum(0).Split(",")
                If w_autoEditKey = sColumn Then
                    clsLog.Debug("sColumn:" & sColumn & " 整形対象")
                    w_flagMatched = True
                    Exit For
                End If
            Next
            If w_flagMatched Then
                ' The rule applies only when the value has exactly the rule's length and is
                ' numeric.
                If Len(sValue) = w_autoEditKeyAndNum(1) And IsNumeric(sValue) Then
                    ' The value must already be narrow (half-width): converting it to narrow must
                    ' leave it unchanged.
                    If StrConv(sValue, VbStrConv.Narrow, 0) = sValue Then
                        clsLog.Debug("桁数一致、数値一致、半角一致")
                        sValue = Regex.Replace(sValue, w_autoEditKeyAndNum(2), w_autoEditKeyAndNum(3))
                    End If
                End If
            End If
        Next
    End Sub


    '複製可能なレコードがあるか判定してセットする
    Protected Function initProc_CopyMSD(ByRef dbMSD As clsMSDTable, ByRef rowMSD As DataRow) As Boolean
        ' Returns True only when a source card was found and copied; initProc then skips
        ' insertMSDValue.
        Dim setData As Boolean = False

        '新規設定の場合、選択した名刺の情報をコピーして設定したい、という要求に応える
        If clsSettingXML._dcXMLValue(ConfigKeys.EditFormCopyNew).Equals("ON") Then
            ' Copying applies only to new cards (mode 0) whose key is for the front side.
            If (Me.item("Edit_Mode") = "0") And dcMSDKey.Item(MSD.lPrintSide).Equals("0") Then
                If (_dc_loginOGM(OGM.iMSDListCopyNew) = "1") Then
                    '一覧で複製をしていなかった場合のみ、さらに追加の場合ONにする
                    If (Me.item("Copy_sOrgaID") <> "") And (Me.item("Copy_sSyainNo") <> "") And (Me.item("Copy_sMeishiNo") <> "") And (Me.item("Copy_lKigawari") <> "") Then

                        Dim whereDic As New Dictionary(Of String, String)

                        Call whereDic.Add(MSD.sOrgaID, cKey.DecryptString(Me.item("Copy_sOrgaID"), ""))
                        Call whereDic.Add(MSD.sSyainNo, cKey.DecryptString(Me.item("Copy_sSyainNo"), ""))
                        Call whereDic.Add(MSD.sMeishiNo, cKey.DecryptString(Me.item("Copy_sMeishiNo"), ""))
                        ' The source is always read from its front side.
                        Call whereDic.Add(MSD.lPrintSide, "0")
                        Call whereDic.Add(MSD.lKigawari, cKey.DecryptString(Me.item("Copy_lKigawari"), ""))

                        If dbMSD.DBSelectCount(dbMSD.createWhere(whereDic, , True, True)) > 0 Then
                            clsLog.Debug("コピー元情報があるため、名刺データをコピーして新規")
                            Call dbMSD.DBSelect(dbMSD.createWhere(whereDic, , True, True))

                            '名刺データをもとに、新規情報を設定
                            rowMSD = dbMSD.TableValue.Rows(0)

                            ' The new card's key values replace the source's key columns, so the
                            ' copy is saved under the new key.
                            For Each sKey As String In Me.dcMSDKey.Keys
                                rowMSD(sKey) = Me.dcMSDKey(sKey)
                            Next
                            ' Names come from the owning manager record resolved in initProc, and
                            ' rubi is cleared, since they belong to the new person.
                            rowMSD(MSD.sNameSei) = dcmsdADM(ADM.sNameSei)
                            rowMSD(MSD.sNameMei) = dcmsdADM(ADM.sNameMei)

                            rowMSD(MSD.sRubiSei) = ""
                            rowMSD(MSD.sRubiMei) = ""

                            setData = True
                        End If
                    End If

                End If
            End If
        End If



        Return setData
    End Function

    '初期起動時の値をセット
    Protected Function initDropDownList(ByVal sQuotation As String) As String
        ' The input is "type_level:id" items separated by commas. Each item needs both ":" and
        ' "_", and only the first two "_" parts are read. "sPost_1:12,sTitle_2:" gives (sPost, 1,
        ' "12") and (sTitle, 2, "").
        Dim strValues As List(Of String) = sQuotation.Split(",").ToList
        Dim lsGNKQuotation As New List(Of GNKQuotation)

        For Each strValue As String In strValues
            Dim arr1() As String = strValue.Split(":")
            Dim arr2() As String = arr1(0).Split("_")
            Dim item As GNKQuotation = Nothing
            item.lID = arr1(1)
            item.sType = arr2(0)
            item.level = arr2(1)
            lsGNKQuotation.Add(item)
        Next

        Dim sbInput As New System.Text.StringBuilder()
        sbInput.AppendLine()

        For Each item As GNKQuotation In lsGNKQuotation
            ' With an id, combo_sPost_1 is set to "12" and OnChangeGenko('sPost',1) runs. Each
            ' statement is wrapped in try so a missing control does not stop the rest.
            If Not item.lID = "" Then
                sbInput.AppendLine(clsCommon.gTab(2) & "try{ document.frm.combo_" & item.sType & "_" & item.level & ".value =""" & item.lID & """; } catch(e){}")
                sbInput.AppendLine(clsCommon.gTab(2) & "try{ OnChangeGenko('" & item.sType & "'," & item.level & "); } catch(e){}")
            Else
                ' Without an id, the option whose text equals default_<type> is selected, but only
                ' when that default is non-empty.
                sbInput.AppendLine(clsCommon.gTab(2) & "if ( default_" & item.sType & " != '' ){")
                sbInput.AppendLine(clsCommon.gTab(3) & "var options = document.getElementsByName('combo_" & item.sType & "_" & item.level & "')[0];")
                ' visible 属性が不都合になるため、ドロップダウンリスト制御項目は webControl を残す方法をとった。
                sbInput.AppendLine(clsCommon.gTab(3) & "if ( typeof options === 'undefined' ){")
                sbInput.AppendLine(clsCommon.gTab(3) & "}else {")
                sbInput.AppendLine(clsCommon.gTab(3) & "for(var i = 0; i < options.length; i++){")
                ' htmlspecialchars_decode により、　、＆、＆＃１００７３;(祇) 等を比較対象にする
                sbInput.AppendLine(clsCommon.gTab(4) & "if(htmlspecialchars_decode(options[i].text) === htmlspecialchars_decode(default_" & item.sType & ")){")
                sbInput.AppendLine(clsCommon.gTab(5) & "options[i].selected = true;")
                sbInput.AppendLine(clsCommon.gTab(5) & "try{ OnChangeGenko('" & item.sType & "'," & item.level & "); } catch(e){}")
                ' The loop stops at the first matching option.
                sbInput.AppendLine(clsCommon.gTab(5) & "break;")
                sbInput.AppendLine(clsCommon.gTab(4) & "}")
                sbInput.AppendLine(clsCommon.gTab(3) & "}")
                sbInput.AppendLine(clsCommon.gTab(3) & "}")
                sbInput.AppendLine(clsCommon.gTab(2) & "}")
            End If

        Next

        Return sbInput.ToString
    End Function

    ''' <summary>
    ''' パターンファイルの存在チェック
    ''' </summary><type>個別</type>
    Protected Function isPatternFileValid(ByVal dbMSD As clsMSDTable, ByRef rowMSD As DataRow, ByRef jtfList As List(Of List(Of String))) As String

        Dim result As String = ""
        ' The filter expression is used with DataTable.Select on the pattern rows loaded in
        ' initProc, and the first match becomes dcPTM.
        Dim lID As String = "lID=" & rowMSD(MSD.lPatternID)

        Dim w_V As DataTable = Me.dbPTM.TableValue

        dcPTM = Me.dbPTM.getRow2dc(w_V.Select(lID)(0))

        '--20170419 add
        Dim sReturnStr As String = ""
        ' Pattern files live under the login organization's folder in cgi\patternstd.
        PTMFilePath = clsCommon.getBaseDirectory() & "cgi\patternstd\" & _dc_loginADM(ADM.sOrgaID) & "\"
        ' Pattern type "2" is a conditional pattern: the layout name is chosen by a .jtf file
        ' instead of being fixed.
        Dim jtfPattern As Boolean = dcPTM(PTM.lPatternType).Equals("2")

        clsLog.Debug("パターンマスタの種別が条件分岐 :" & jtfPattern.ToString())

        If jtfPattern Then
            '条件分岐
            If File.Exists(PTMFilePath & dcPTM(PTM.F) & ".jtf") Then
                Dim jtf As New clsAutoPS(PTMFilePath & dcPTM(PTM.F) & ".jtf")
                ' The .jtf file picks the layout name from the card's values and print side. Its
                ' two condition lists are appended to jtfList in that order.
                sReturnStr = jtf.GetPatternFromJTF(dbMSD.getRow2dc(rowMSD), rowMSD(MSD.lPrintSide))
                jtfList.Add(New List(Of String)(jtf.Condition1))
                jtfList.Add(New List(Of String)(jtf.Condition2))
                Call setReplace_Value("%JTFPATTERN%", sReturnStr)

            Else
                ' The ".LOF" text is removed from the message before the error page is sent.
                Call Edit_SendErrPage(getMessage("Edit_Msg_Error005", dcPTM(PTM.F) & ".jtf").Replace(".LOF", ""), 2)
            End If

        Else
            ' A fixed pattern uses the F column directly, and the JTF placeholder is cleared.
            sReturnStr = dcPTM("F")
            Call setReplace_Value("%JTFPATTERN%", "")
        End If

        clsLog.Debug("lofName : " & sReturnStr)


        ' Either way, the chosen layout must exist as a .lof file. Otherwise the error page is
        ' sent and an empty string is returned.
        If File.Exists(PTMFilePath & sReturnStr & ".lof") Then
            result = sReturnStr
        Else
            Call Edit_SendErrPage(getMessage("Edit_Msg_Error005", sReturnStr), 2)
        End If

        Return result

    End Function


    ''' <summary>
    ''' 入力された現行データが存在する場合はTrueを返す (見還も含む)
    ''' </summary><type>個別</type>
    Protected Function checkInputGenkoValues() As Boolean
        Dim dbGNK As New clsDataTable(tableNameList.GNK, DBConnection)
        Dim sSql As String = ""

        ' Request values of all non-key GNK columns are concatenated.
        Dim w_GNKcolumns = dbGNK.GetDataColumns
        For Each c In w_GNKcolumns
            If Not dbGNK.GetTableKey().Contains(c.ToString) Then
                sSql = sSql & item(c.ToString)
            End If
        Next

        ' Any non-empty value makes the length positive; for example, a filled title field alone
        ' gives True.
        Return sSql.Length > 0

    End Function

End Class
