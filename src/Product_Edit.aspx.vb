' Builds the product master edit page by filling tokens in the Product_Edit.html template, and
' rejects mobile access and users without product master rights. mainProc runs the steps in a
' fixed order. GetInputValues reads the request and sets editMode and the product key. MakeHTML
' loads the product row into EditProduct, then builds the per-side list or colour controls, the
' product code field and the price table. set_HaisoType shows or hides the delivery-type block,
' and Value_Set fills the remaining value tokens, reading editMode, EditProduct and the fields
' that MakeHTML set.
Imports BizCardCommon.clsCommon
Imports BizCardCommon.clsWebCommon
Imports BizCardDB
Imports BizCardLog

''' <summary>
''' 商品マスタ編集処理
''' </summary>
''' <remarks></remarks>
Public Class Product_Edit
    Inherits Edit_PageBase

#Region "クラス内変数定義"
    ' 入力パラメータ
    Private paramIsFirstTime As String = String.Empty
    ''' <summary>
    ''' Search-screen conditions taken from the request; Value_Set echoes them back HTML-encoded
    ''' into the %KEY...% tokens.
    ''' </summary>
    Private paramKeyProductCode As String = String.Empty
    Private paramKeyName As String = String.Empty
    Private paramKeyPrintSide As String = String.Empty

    ' 対象キー
    Private paramProductCode As String = String.Empty
    ''' <summary>
    ''' "I" when the posted Edit_Mode is empty, otherwise the posted value as is; only "U" reads the
    ''' product from the database and pre-fills it in Value_Set.
    ''' </summary>
    Private editMode As String = String.Empty
    ''' <summary>
    ''' Holds the edited product as row 0 of its table; MakeHTML_Color and Value_Set read that row,
    ''' so they rely on MakeHTML having loaded it outside insert mode.
    ''' </summary>
    Private EditProduct As clsDataTable
    ''' <summary>
    ''' Set only when the base page is not in insert mode; MakeHTML_PTMTable uses it as the key for
    ''' the product's saved selections.
    ''' </summary>
    Private targetProductCode As String = String.Empty
    Private targetName As String = String.Empty
    Protected BACK_URL As String = String.Empty

#End Region

#Region "メイン処理"

    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub mainProc()
        ' Access is checked first, then input is read, then the HTML is built, because each later
        ' step reads fields that an earlier step set.
        clsLog.Debug("mainProc start")

        'テンプレート設定
        HTMLFileName = "Product_Edit.html"

        'モバイル画面でのアクセスでない場合の処理
        If Not isMobile() Then

            '権限のチェック
            Dim bError As Boolean = False
            Try
                ' A competence value that is not a number makes Integer.Parse throw, and the Catch
                ' below turns that into a denial.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    ' The ippan, shonin and dairiShinsei competences are denied outright.
                    Case clsCommon.iCompetence.ippan
                        bError = True

                    Case clsCommon.iCompetence.shonin
                        bError = True

                    ' The kanri and dairiKanri competences pass only when the login organization's
                    ' product master flag is "1".
                    Case clsCommon.iCompetence.kanri, _
                         clsCommon.iCompetence.dairiKanri
                        ' The flag test here matches the one after the Select, so for these
                        ' competences it decides nothing that the later check would not.
                        If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                            bError = True
                        End If

                    Case clsCommon.iCompetence.dairiShinsei
                        bError = True

                End Select

                '部署以上
                If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                    ' This applies to every competence, including values not listed in the Select.
                    ' For example, a kanri user in an organization whose flag is "0" is denied.
                    bError = True
                End If

            Catch ex As Exception
                bError = True
            End Try
            '商品マスタ編集画面へのアクセスでない場合の処理
            If bError Then
                ' The steps after this call are not skipped by any code here.
                notCompetenceError()
            End If

            ' Must run before MakeHTML, which branches on editMode and keys its database reads on
            ' paramProductCode.
            GetInputValues()

            MakeHTML()

            '配送区分の表示設定
            set_HaisoType()

            ' Runs last because it fills %HINMEICODEVALUE% and %TANKAVALUE%, which MakeHTML and
            ' MakeHTML_PriceTable wrote into the generated HTML.
            Value_Set()

            clsLog.Debug("mainProc end")
        Else
            '携帯の場合
            mobileError()
        End If
    End Sub
#End Region

#Region "入力値処理"

    ''' <summary>
    ''' 入力値処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetInputValues()
        clsLog.Debug("GetInputValues start")

        ' 検索画面パラメータを取得
        paramIsFirstTime = Me("IsFirstTime")
        ' Each of these values is only logged here and later echoed back to the page; none of them
        ' takes part in the product lookup.
        paramKeyProductCode = Me("keyProductCode")
        paramKeyName = Me("keyName")
        paramKeyPrintSide = Me("keyPrintSide")

        ' 検索画面パラメータログ出力
        clsLog.Debug("IsFirstTime = " & paramIsFirstTime)
        clsLog.Debug("keyProductCode = " & paramKeyProductCode)
        clsLog.Debug("keyName = " & paramKeyName)
        clsLog.Debug("keyPrintSide = " & paramKeyPrintSide)

        ' 対象キーを取得
        paramProductCode = Me("sProductCode")

        '対象キーログ出力
        clsLog.Debug("sProductCode = " & paramProductCode)

        '編集モードを取得
        editMode = CStr(IIf(Me("Edit_Mode").Equals(""), "I", Me("Edit_Mode")))

        ' This logs the raw request value, not the defaulted editMode.
        clsLog.Debug("Edit_Mode = " & Me("Edit_Mode"))

        clsLog.Debug("GetInputValues end")
    End Sub
#End Region

#Region "HTML生成処理"

    ''' <summary>
    ''' HTML生成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeHTML()
        clsLog.Debug("MakeHTML start")

        Dim sHinmeiCode_html As String = String.Empty
        Dim sPTM_script As String = String.Empty
        Dim sOColor_html As String = String.Empty
        Dim sUColor_html As String = String.Empty
        Dim sWhere As String = String.Empty
        Dim htKeys As New Dictionary(Of String, String)

        ' The table starts empty and stays empty in insert mode; later reads of row 0 depend on
        ' one of the branches below adding a row.
        EditProduct = New clsDataTable(tblProduct.tableName, DBConnection)

        'Edit_Modeの値によって処理切り分け
        If Not Me.isMode_I Then

            'Sessionに商品マスタがある場合
            If (Me.sessionFlg = True) Then
                ' Builds one row from same-named request values for each column, so a redisplayed
                ' form shows what was posted rather than what is stored.
                Dim drProduct As DataRow = EditProduct.TableValue.NewRow
                For Each sCol As String In EditProduct.GetColumns
                    drProduct(sCol) = Me(sCol)
                Next
                EditProduct.TableValue.Rows.Add(drProduct)
            Else
                ' 商品テーブルの読込み
                If editMode = "U" Then
                    clsLog.Debug("tblProductテーブル読み込み start")

                    ' Where条件の作成
                    htKeys.Add(tblProduct.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
                    htKeys.Add(tblProduct.sProductCode, paramProductCode)
                    sWhere = EditProduct.createWhere(htKeys, False, True, True, False)

                    ' データの検索
                    EditProduct.DBSelect(sWhere, "", "", Nothing, 0, True)

                    ' 件数チェック
                    If EditProduct.TableValue.Rows.Count < 1 Then
                        ' No matching product (a wrong code, or another organization's code) sends
                        ' the user to the error page, which links back to Product_Search.aspx.
                        clsLog.Debug("tblProductテーブル読み込み(対象データなし) end")
                        ' 対象データが取得できませんでした。
                        Response.Redirect(clsWebCommon.SendErrPage("%Product_Edit_Msg_Error001%", "Product_Search.aspx", Nothing, Nothing, "", ""))
                        ' Keeps execution from reading row 0 of the empty table below.
                        Return
                    End If
                    clsLog.Debug("tblProductテーブル読み込み end")
                End If
            End If
            ' Row 0 is read unconditionally here, so a row must already exist by this point.
            targetProductCode = CStr(EditProduct.TableValue.Rows(0)(tblProduct.sProductCode))
            targetName = CStr(EditProduct.TableValue.Rows(0)(tblProduct.sName))

        End If

        ' PTMテーブルHTML生成
        sOColor_html = MakeHTML_PTMTable(clsCommon.PrintSide.Omote)
        sUColor_html = MakeHTML_PTMTable(clsCommon.PrintSide.Ura)
        '色用のPTMテーブルを表示する場合はスクリプトを差し替える
        sPTM_script = MakeHTML_PTMTableScript()

        'カスタマイズ 2016/04/05
        If (clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON")) Then
            'PTM入力をカラーに差し替え
            sOColor_html = MakeHTML_Color(clsCommon.PrintSide.Omote, editMode)
            sUColor_html = MakeHTML_Color(clsCommon.PrintSide.Ura, editMode)
            ' The generated script requires lTanka, checks it as a number of up to 9 digits, and
            ' rejects a value whose parseInt is 0. For example, "0" shows alert001 and refocuses
            ' the field.
            sPTM_script = "if ( rtn ){" & vbCrLf
            sPTM_script = sPTM_script & gTab(1) & "rtn = InputCheck( document.frm.lTanka, ""%Product_str_Tanka%"");" & vbCrLf
            sPTM_script = sPTM_script & "}" & vbCrLf
            sPTM_script = sPTM_script & "if ( rtn ){" & vbTab & "//数値チェック" & vbCrLf
            sPTM_script = sPTM_script & gTab(1) & "rtn = InputNumChk( document.frm.lTanka, ""%Product_str_Tanka%"", 9);" & vbCrLf
            sPTM_script = sPTM_script & "}" & vbCrLf
            sPTM_script = sPTM_script & "if ( rtn ){ //0不可チェック" & vbCrLf
            sPTM_script = sPTM_script & gTab(1) & "if ( parseInt(document.frm.lTanka.value) == 0){" & vbCrLf
            sPTM_script = sPTM_script & gTab(2) & "alert(""%Product_Edit_Msg_alert001%"");" & vbCrLf
            sPTM_script = sPTM_script & gTab(2) & "document.frm.lTanka.focus();" & vbCrLf
            sPTM_script = sPTM_script & gTab(2) & "rtn = false;" & vbCrLf
            sPTM_script = sPTM_script & gTab(2) & "}" & vbCrLf
            sPTM_script = sPTM_script & "}" & vbCrLf

        End If

        ' Each side's HTML and the submit-check script go into their template tokens.
        setReplace_Value("%OCOLOR%", sOColor_html)
        setReplace_Value("%UCOLOR%", sUColor_html)
        setReplace_Value("%PTMTABLE_SCRIPT%", sPTM_script)

        Dim vHinmeicode As String = String.Empty
        Dim vHinmeicodeClass As String = String.Empty
        '商品コード
        If editMode = "I" Then
            sHinmeiCode_html = "<INPUT class=""form-control ime_off short"" TYPE=""text"" MAXLENGTH=""16"" SIZE=""4"" NAME=""sProductCode"" VALUE=""%HINMEICODEVALUE%"">" & vbCrLf
        Else
            ' vHinmeicode stays empty in insert mode, which makes MakeHTML_PriceTable skip the
            ' price read.
            vHinmeicode = targetProductCode
            sHinmeiCode_html = sHinmeiCode_html & System.Net.WebUtility.HtmlEncode(vHinmeicode) & vbCrLf
            sHinmeiCode_html = sHinmeiCode_html & "<INPUT TYPE=""hidden"" NAME=""sProductCode"" VALUE=""%HINMEICODEVALUE%"">" & vbCrLf
            ' The read-only class is added only when the code cannot be edited.
            vHinmeicodeClass = " read-only"
        End If

        setReplace_Value("%READONLY_CLASS%", vHinmeicodeClass)
        setReplace_Value("%HINMEICODE%", sHinmeiCode_html)
        MakeHTML_PriceTable(vHinmeicode)

        clsLog.Debug("MakeHTML end")

    End Sub

    ''' <summary>
    ''' Builds two radio groups for one side: colour, with values 4 and 1, and language, with values
    ''' 0 and 1. The field names lOColor/lOLanguage or lUColor/lULanguage are also the column names
    ''' read from EditProduct.
    ''' </summary>
    Private Function MakeHTML_Color(ByVal iPrintSide As Integer, ByVal sMode As String) As String
        Dim sf_Html As String = ""
        Dim sColorType As String = ""
        Dim sLanguageType As String = ""
        Dim gsHanni As String = ""
        Dim sColorValue As String = ""
        Dim color4Checked As String = ""
        Dim language0Checked As String = ""
        Dim language1Checked As String = ""

        ' Any side other than Omote is treated as the back.
        If iPrintSide = clsCommon.PrintSide.Omote Then
            sColorType = "lOColor"
            sLanguageType = "lOLanguage"
        Else
            sColorType = "lUColor"
            sLanguageType = "lULanguage"
        End If

        ' A new product starts with the value-1 colour radio and the value-0 language radio
        ' checked. Despite its name, color4Checked marks the value-1 radio, and gsHanni marks the
        ' value-4 radio.
        If sMode = "I" Then
            gsHanni = ""
            color4Checked = "checked"
            language0Checked = "checked"
            language1Checked = ""
        Else
            ' This needs EditProduct row 0, so it is valid only after MakeHTML has loaded a
            ' product.
            sColorValue = CStr(EditProduct.TableValue.Rows(0)(sColorType))
            ' A stored 0 is shown as 4. For example, a stored "0" or "4" checks the value-4 radio,
            ' "1" checks the value-1 radio, and any other value checks neither.
            If sColorValue = "0" Then sColorValue = "4"
            gsHanni = CStr(IIf(sColorValue = "4", "checked", ""))
            color4Checked = CStr(IIf(sColorValue = "1", "checked", ""))
            ' A language value other than "0" or "1" leaves both language radios unchecked.
            language0Checked = CStr(IIf(EditProduct.TableValue.Rows(0)(sLanguageType) = "0", "checked", ""))
            language1Checked = CStr(IIf(EditProduct.TableValue.Rows(0)(sLanguageType) = "1", "checked", ""))
        End If

        sf_Html = sf_Html & "<div class=""formbox-radio-inline"" >" & vbCrLf
        ' Ids get the side prefix plus the radio value (rdoOColor4, rdoUColor1 and so on), so each
        ' label's for= attribute matches its input.
        sf_Html = sf_Html & "<label class=""label-radio"" for=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOColor", "rdoUColor") & "4""><input type=""radio"" name=""" & sColorType & """ id=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOColor", "rdoUColor") & "4"" value=""4"" " & gsHanni & ">%PTM_str_Color04%</label>" & vbCrLf
        sf_Html = sf_Html & "<label class=""label-radio"" for=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOColor", "rdoUColor") & "1""><input type=""radio"" name=""" & sColorType & """ id=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOColor", "rdoUColor") & "1"" value=""1"" " & color4Checked & ">%PTM_str_Color01%</label>" & vbCrLf

        sf_Html = sf_Html & "</div>" & vbCrLf

        sf_Html = sf_Html & "<div class=""formbox-radio-inline"" >" & vbCrLf
        sf_Html = sf_Html & "<label class=""label-radio"" for=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOLanguage", "rdoULanguage") & "0""><input type=""radio"" name=""" & sLanguageType & """ id=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOLanguage", "rdoULanguage") & "0"" value=""0"" " & language0Checked & ">%PTM_str_Language00%</label>" & vbCrLf
        sf_Html = sf_Html & "<label class=""label-radio"" for=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOLanguage", "rdoULanguage") & "1""><input type=""radio"" name=""" & sLanguageType & """ id=""" & IIf(iPrintSide = clsCommon.PrintSide.Omote, "rdoOLanguage", "rdoULanguage") & "1"" value=""1"" " & language1Checked & ">%PTM_str_Language01%</label>" & vbCrLf
        sf_Html = sf_Html & "</div>" & vbCrLf

        Return sf_Html

    End Function

    ''' <summary>
    ''' PTMテーブル読込み処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeHTML_PTMTable(lPrintSide As Long) As String
        clsLog.Debug("MakeHTML_PTMTable start")
        clsLog.Debug("引数 = " & lPrintSide)

        Dim sHtml As String
        Dim htKeys As New Dictionary(Of String, String)
        Dim dtPTM As clsDataTable
        Dim dtProductPTM As clsDataTable
        Dim sWhere As String
        Dim lPTMCount As Long
        Dim lTablePTMCount As Long

        ' 対象キー
        ' 対象キーは上のモジュールに記述

        ' インスタンスの作成
        dtPTM = New clsDataTable(BizCardDB.PTM.tableName, DBConnection)
        dtProductPTM = New clsDataTable(BizCardDB.tblProductPTM.tableName, DBConnection)

        ' ***** PTMテーブル読込み start *****
        clsLog.Debug("PTMテーブル読み込み start")

        ' Whereの作成(PTMテーブル用)
        htKeys.Add(BizCardDB.PTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
        ' The side number becomes the iSide key, so the front and back lists come from separate
        ' rows.
        htKeys.Add(BizCardDB.PTM.iSide, CStr(lPrintSide))

        sWhere = dtPTM.createWhere(htKeys, False, True, True, False)

        ' データ取得
        dtPTM.DBSelect(sWhere, "", "", Nothing, 0, True)

        lPTMCount = dtPTM.TableValue.Rows.Count

        clsLog.Debug("PTMテーブル読み込み件数 = [" & lPTMCount & "]")
        clsLog.Debug("PTMテーブル読み込み end")
        ' ***** PTMテーブル読込み end *****

        If editMode = "I" Then
            ' A new product has no saved selections, so below the "all" checkbox starts checked
            ' and no option is selected.
            lTablePTMCount = 0
        Else
            Dim sProductCode As String = targetProductCode
            ' ***** tblProductPTMテーブル読込み start *****
            clsLog.Debug("tblProductPTMテーブル読み込み start")

            ' Whereの作成(tblProductPTMテーブル用)
            htKeys.Clear()
            htKeys.Add(BizCardDB.tblProductPTM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            htKeys.Add(BizCardDB.tblProductPTM.sProductCode, sProductCode)
            htKeys.Add(BizCardDB.tblProductPTM.lPrintSide, CStr(lPrintSide))

            sWhere = dtProductPTM.createWhere(htKeys, False, True, True, False)

            ' データ取得
            dtProductPTM.DBSelect(sWhere, "", "", Nothing, 0, True)

            ' Zero saved rows means the product uses all entries, which checks the "all" checkbox.
            lTablePTMCount = dtProductPTM.TableValue.Rows.Count

            clsLog.Debug("tblProductPTMテーブル読み込み件数 = [" & lTablePTMCount & "]")
            clsLog.Debug("tblProductPTMテーブル読み込み end")
        End If

        ' チェックボックスコントロールHTML生成
        Dim sChkName As String = "chkOAll"
        If lPrintSide <> clsCommon.PrintSide.Omote Then
            sChkName = "chkUAll"
        End If
        ' The checkbox is checked exactly when no saved rows exist. Its click handler receives the
        ' side number so the page script can tell front from back.
        sHtml = "<INPUT TYPE=""checkbox"" onclick=""JavaScript:PTMAllProc(" & lPrintSide.ToString & ");"" name=""" & sChkName & """" & IIf(lTablePTMCount = 0, " checked", "") & ">" & IIf(lPrintSide = clsCommon.PrintSide.Omote, "%Product_Edit_str_PrintSide0%", "%Product_Edit_str_PrintSide1%") & "%Product_Edit_str_AllCheckBoxText%<BR/>" & vbCrLf

        ' 領域開始
        Dim sSelName As String = "selOPTM"
        If lPrintSide <> clsCommon.PrintSide.Omote Then
            sSelName = "selUPTM"
        End If
        sHtml = sHtml & "<SELECT name=""" & sSelName & """ size=""10"" onclick=""JavaScript:PTMSelectProc(" & lPrintSide.ToString & ");"" multiple style=""width:400px;height:150px""><BR/>" & vbCrLf

        ' For example, with PTM IDs 1, 2 and 3 and one saved row with ID 2, only option 2 gets
        ' SELECTED. The inner loop stops at the first match.
        For i As Long = 0 To lPTMCount - 1
            Dim lChkID As Integer
            Dim hinmei As String
            Dim sSelected As String

            sSelected = ""

            lChkID = CInt(dtPTM.TableValue.Rows(CInt(i))(BizCardDB.PTM.lID))
            hinmei = CStr(dtPTM.TableValue.Rows(CInt(i))(BizCardDB.PTM.T))

            For j As Long = 0 To lTablePTMCount - 1
                Dim lTableID As Integer = CInt(dtProductPTM.TableValue.Rows(CInt(j))(BizCardDB.PTM.lID))
                If lChkID = lTableID Then
                    sSelected = " SELECTED"
                    Exit For
                End If
            Next

            ' Names are HTML-encoded; the values are integer IDs converted to text.
            sHtml = sHtml & clsCommon.gTab(1) & "<OPTION value=""" & CStr(lChkID) & """" & sSelected & ">" & System.Net.WebUtility.HtmlEncode(hinmei) & "</OPTION>" & vbCrLf
        Next

        ' 領域終了
        sHtml = sHtml & "</SELECT><BR/>" & vbCrLf

        sSelName = "hdnSelectOmotePTM"
        If lPrintSide <> clsCommon.PrintSide.Omote Then
            sSelName = "hdnSelectUraPTM"
        End If

        ' The hidden field is left empty here; the script from MakeHTML_PTMTableScript writes the
        ' joined selection into it on submit.
        sHtml = sHtml & "<INPUT TYPE=""hidden"" name=""" & sSelName & """>" & vbCrLf

        sHtml = sHtml & "<Font size=""2"">%Product_Edit_Msg_MultiSelect%</Font>" & vbCrLf

        clsLog.Debug("MakeHTML_PTMTable end")

        Return sHtml
    End Function

    ''' <summary>
    ''' PTMテーブルのJavascriptを得る
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeHTML_PTMTableScript() As String
        clsLog.Debug("MakeHTML_PTMTable start")
        Dim sScript As String = ""
        '----------------------------------------------------
        '   表面PTM入力チェック
        '----------------------------------------------------
        sScript = sScript & "var sel;" & vbCrLf
        sScript = sScript & "sel = """";" & vbCrLf
        ' The script reads selOPTM, selUPTM, chkOAll and chkUAll by name, so it depends on both
        ' MakeHTML_PTMTable outputs being on the page.
        sScript = sScript & "for ( i = 0; i < document.frm.selOPTM.length; i++ ){" & vbCrLf
        sScript = sScript & gTab(1) & "if ( document.frm.selOPTM.options[i].selected ){" & vbCrLf
        sScript = sScript & gTab(2) & "if ( sel != """" ){" & vbCrLf
        sScript = sScript & gTab(3) & "sel = sel + ""|"";" & vbCrLf
        sScript = sScript & gTab(2) & "}" & vbCrLf
        sScript = sScript & gTab(2) & "sel = sel + document.frm.selOPTM.options[i].value;" & vbCrLf
        sScript = sScript & gTab(1) & "}" & vbCrLf
        sScript = sScript & "}" & vbCrLf
        sScript = sScript & "document.frm.hdnSelectOmotePTM.value = sel;" & vbCrLf

        sScript = sScript & "if(!document.frm.chkOAll.checked && sel==""""){" & vbCrLf
        ' The message text is inserted inside a JavaScript string literal, so it must not contain
        ' an unescaped double quote.
        sScript = sScript & gTab(1) & "alert(""" & getMessage("Product_Edit_Msg_alert002") & """);" & vbCrLf
        sScript = sScript & gTab(1) & "return;" & vbCrLf
        sScript = sScript & "}" & vbCrLf
        '----------------------------------------------------
        '   裏面PTM入力チェック
        '   →印刷面が裏印刷でない場合、表面の選択のみ判断
        '----------------------------------------------------
        sScript = sScript & "sel = """";" & vbCrLf
        ' The back hidden field is always filled, but the empty-selection check below applies only
        ' when the page's rdoPrintSide1 radio is checked.
        sScript = sScript & "for ( i = 0; i < document.frm.selUPTM.length; i++ ){" & vbCrLf
        sScript = sScript & gTab(1) & "if ( document.frm.selUPTM.options[i].selected ){" & vbCrLf
        sScript = sScript & gTab(2) & "if ( sel != """" ){" & vbCrLf
        sScript = sScript & gTab(3) & "sel = sel + ""|"";" & vbCrLf
        sScript = sScript & gTab(2) & "}" & vbCrLf
        sScript = sScript & gTab(2) & "sel = sel + document.frm.selUPTM.options[i].value;" & vbCrLf
        sScript = sScript & gTab(1) & "}" & vbCrLf
        sScript = sScript & "}" & vbCrLf
        sScript = sScript & "document.frm.hdnSelectUraPTM.value = sel;" & vbCrLf

        sScript = sScript & "if(document.frm.rdoPrintSide1.checked){" & vbCrLf
        sScript = sScript & gTab(1) & "if(!document.frm.chkUAll.checked && sel==""""){" & vbCrLf
        sScript = sScript & gTab(2) & "alert(""" & getMessage("Product_Edit_Msg_alert003") & """);" & vbCrLf
        sScript = sScript & gTab(2) & "return;" & vbCrLf
        sScript = sScript & gTab(1) & "}" & vbCrLf
        sScript = sScript & "}" & vbCrLf

        clsLog.Debug("MakeHTML_PTMTable end")
        Return sScript
    End Function
    ''' <summary>
    ''' 価格テーブル表示
    ''' </summary>
    ''' <param name="sProductCode"></param>
    ''' <remarks></remarks>
    Private Sub MakeHTML_PriceTable(sProductCode As String)
        clsLog.Debug("MakeHTML_PriceTable start")

        Dim sHtml As String = String.Empty
        Dim dtKGM As clsDataTable
        Dim dtPriceTable As clsDataTable
        Dim lKgmCount As Long
        Dim lTablePriceCount As Long

        ' インスタンス
        dtKGM = New clsDataTable(BizCardDB.KGM.tableName, DBConnection)
        dtPriceTable = New clsDataTable(BizCardDB.tblPriceTable.tableName, DBConnection)
        Dim sWhere As String = String.Empty
        Dim htKeys As New Dictionary(Of String, String)

        ' ***** KGMテーブル読込み start *****
        clsLog.Debug("KGMテーブル読み込み start")

        ' Whereの作成(KGMテーブル用)
        htKeys.Add(BizCardDB.KGM.sOrgaID, _dc_loginOGM(OGM.sOrgaID))

        sWhere = dtKGM.createWhere(htKeys, False, True, True, False)

        ' データ取得
        dtKGM.DBSelect(sWhere, "", "", Nothing, 0, True)

        lKgmCount = dtKGM.TableValue.Rows.Count

        clsLog.Debug("KGMテーブル読み込み件数 = [" & lKgmCount & "]")
        clsLog.Debug("KGMテーブル読み込み end")
        ' ***** KGMテーブル読込み end *****

        If sProductCode <> "" Then
            ' ***** tblPriceTableテーブル読込み start *****
            clsLog.Debug("tblPriceTableテーブル読み込み start")

            ' Whereの作成(tblPriceTableテーブル用)
            htKeys.Clear()
            htKeys.Add(BizCardDB.tblPriceTable.sOrgaID, _dc_loginOGM(OGM.sOrgaID))
            htKeys.Add(BizCardDB.tblPriceTable.sProductCode, sProductCode)

            sWhere = dtPriceTable.createWhere(htKeys, False, True, True, False)

            ' データ取得
            dtPriceTable.DBSelect(sWhere, "", "", Nothing, 0, True)

            lTablePriceCount = dtPriceTable.TableValue.Rows.Count

            clsLog.Debug("tblPriceTableテーブル読み込み件数 = [" & lTablePriceCount & "]")
            clsLog.Debug("tblPriceTableテーブル読み込み end")
        Else
            lTablePriceCount = 0
        End If

        ' 7/16 追加
        Dim sPriceCheck As String = ""

        'hidden付加
        sHtml = sHtml & "<INPUT TYPE=""hidden"" NAME=""lTanka"" VALUE=""0"">" & vbCrLf

        sHtml = sHtml & "<div class=""form-group"">" & vbCrLf
        sHtml = sHtml & clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%Product_str_Price%</label>" & vbCrLf
        sHtml = sHtml & clsCommon.gTab(1) & "<div class=""col-md-3"">" & vbCrLf
        '価格データのある分ループ
        sHtml = sHtml & clsCommon.gTab(2) & "<TABLE>" & vbCrLf
        sHtml = sHtml & clsCommon.gTab(3) & "<TR>" & vbCrLf
        sHtml = sHtml & clsCommon.gTab(4) & "<TH>%Product_str_OrderCount%</TH>" & vbCrLf
        sHtml = sHtml & clsCommon.gTab(4) & "<TH>%Product_str_Kakaku%</TH>" & vbCrLf
        ' For example, KGM counts 100 and 200 with one stored price of 5000 for 200 give
        ' txtPrice100 = "0" and txtPrice200 = "5000".
        For iKGMcount As Long = 0 To lKgmCount - 1
            sHtml = sHtml & clsCommon.gTab(3) & "<TR>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(4) & "<TD align=""right"">" & CStr(dtKGM.TableValue.Rows(CInt(iKGMcount)).Item(BizCardDB.KGM.lHakoNum)) & "</TD>" & vbCrLf
            ' The field name is built from the count, so each KGM lHakoNum must be unique to keep
            ' the input names distinct.
            Dim sPricename As String = "txtPrice" & CStr(dtKGM.TableValue.Rows(CInt(iKGMcount)).Item(BizCardDB.KGM.lHakoNum))
            Dim sPrice As String = "0"
            '価格データがあればすり込み
            For iTblPricecount As Long = 0 To lTablePriceCount - 1
                If dtKGM.TableValue.Rows(CInt(iKGMcount)).Item(BizCardDB.KGM.lHakoNum) = dtPriceTable.TableValue.Rows(CInt(iTblPricecount)).Item(BizCardDB.KGM.lHakoNum) Then
                    sPrice = CStr(dtPriceTable.TableValue.Rows(CInt(iTblPricecount)).Item("lPrice"))
                End If
            Next
            sHtml = sHtml & clsCommon.gTab(4) & "<TD><INPUT class=""form-control ime_off veryshort"" TYPE=""text"" MAXLENGTH=""10"" SIZE=""5"" NAME=""" & sPricename & """ VALUE=""" & sPrice & """></TD>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(3) & "</TR>" & vbCrLf
            ' Each box gets three chained checks: required, numeric up to 9 digits, and greater
            ' than 0. Because the default is "0", a new product must have every price entered.
            sPriceCheck = sPriceCheck & "//必須チェック" & vbCrLf
            sPriceCheck = sPriceCheck & "if ( rtn )" & vbCrLf
            sPriceCheck = sPriceCheck & "{" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(1) & "rtn = InputCheck( document.frm." & sPricename & ", ""%Product_str_Kakaku%"");" & vbCrLf
            sPriceCheck = sPriceCheck & "}" & vbCrLf
            sPriceCheck = sPriceCheck & "//数値チェック" & vbCrLf
            sPriceCheck = sPriceCheck & "if ( rtn )" & vbCrLf
            sPriceCheck = sPriceCheck & "{" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(1) & "rtn = InputNumChk( document.frm." & sPricename & ", ""%Product_str_Kakaku%"", 9);" & vbCrLf
            sPriceCheck = sPriceCheck & "}" & vbCrLf
            '0より大きいかチェック
            sPriceCheck = sPriceCheck & "//0より大きいかチェック" & vbCrLf
            sPriceCheck = sPriceCheck & "if ( rtn )" & vbCrLf
            sPriceCheck = sPriceCheck & "{" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(1) & "var kakakuValue = parseInt( document.frm." & sPricename & ".value , 10); " & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(1) & "if( kakakuValue <= 0 ){" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(2) & "alert(""%Product_Edit_Msg_alert001%"");" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(2) & "document.frm." & sPricename & ".focus();" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(2) & "rtn = false;" & vbCrLf
            sPriceCheck = sPriceCheck & clsCommon.gTab(1) & "}" & vbCrLf
            sPriceCheck = sPriceCheck & "}" & vbCrLf

        Next
        sHtml = sHtml & clsCommon.gTab(2) & "</TABLE>" & vbCrLf
        sHtml = sHtml & clsCommon.gTab(1) & "</div>" & vbCrLf
        sHtml = sHtml & "</div>" & vbCrLf

        ' In this mode the price table and its checks are discarded, and only one lTanka input is
        ' emitted. Its value comes from %TANKAVALUE%, and it is validated by the script built in
        ' MakeHTML.
        If (clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON")) Then
            sHtml = ""
            sHtml = sHtml & "<div class=""form-group"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "<label class=""col-md-3 control-label"">%Product_str_Tanka%</label>" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "<div class=""col-md-9"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(2) & "<INPUT class=""form-control ime_off short"" TYPE=""text"" MAXLENGTH=""9"" SIZE=""4"" NAME=""lTanka"" VALUE=""%TANKAVALUE%"">" & vbCrLf
            sHtml = sHtml & clsCommon.gTab(1) & "</div>" & vbCrLf
            sHtml = sHtml & "</div>" & vbCrLf
            sPriceCheck = ""
        End If

        ' 置換処理
        setReplace_Value("%PRICETABLE%", sHtml)
        setReplace_Value("%PRICETABLE_SCRIPT%", sPriceCheck)

        clsLog.Debug("MakeHTML_PriceTable end")
    End Sub
#End Region

#Region "入力値設定処理"

    ''' <summary>
    ''' Fills the value tokens, using defaults of blank code and name, the Omote side, unit price
    ''' "0" and delivery type 0. Only in "U" mode are these overwritten from EditProduct row 0.
    ''' </summary>
    Private Sub Value_Set()

        clsLog.Debug("Value_Set start")

        Dim targetProductCodeView As String = String.Empty
        Dim targetNameView As String = String.Empty
        Dim setPrintSideVal As Integer = PrintSide.Omote
        Dim targetTankaVal As String = "0"
        Dim targetHaisoKbnVal As Long = 0

        '選択された商品設定を描画

        '新規モードでない場合読込んでいる商品があれば描画
        If editMode = "U" Then
            clsLog.Debug("読み込んだ商品マスタの設定")
            '印刷面の値設定
            setReplace_Value("%SURIMENVALUE%", System.Net.WebUtility.HtmlEncode(CStr(EditProduct.TableValue.Rows(0)(tblProduct.lPrintSide))))
            targetProductCodeView = System.Net.WebUtility.HtmlEncode(targetProductCode)
            targetNameView = System.Net.WebUtility.HtmlEncode(targetName)
            ' A null print side becomes 0 before it is compared with the side values below.
            setPrintSideVal = CInt(IIf(DBNull.Value.Equals(EditProduct.TableValue.Rows(0)(tblProduct.lPrintSide)), 0, EditProduct.TableValue.Rows(0)(tblProduct.lPrintSide)))
            ' The delivery type is read only when the ProductMaster_HaisoType setting is "1"; a
            ' null becomes 0.
            If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
                targetHaisoKbnVal = CLng(IIf(DBNull.Value.Equals(EditProduct.TableValue.Rows(0)(tblProduct.lHaisoType)), 0, EditProduct.TableValue.Rows(0)(tblProduct.lHaisoType)))
            End If
            If clsSettingXML._dcXMLValue(ConfigKeys.FennevanProduct).Equals("ON") Then
                ' The stored unit price is used only in FennevanProduct mode, because only that
                ' mode renders the %TANKAVALUE% input.
                targetTankaVal = CStr(EditProduct.TableValue.Rows(0)(tblProduct.lTanka))
            End If

        End If

        setReplace_Value("%HINMEICODEVALUE%", targetProductCodeView)
        setReplace_Value("%NAMEVALUE%", targetNameView)
        setReplace_Value("%ORGAID%", _dc_loginOGM(OGM.sOrgaID))
        ' Exactly one print-side radio is checked when the value matches Omote or Ura; any other
        ' value leaves both unchecked.
        setReplace_Value("%printsidevalue_0%", CStr(IIf(setPrintSideVal = PrintSide.Omote, "CHECKED", "")))
        setReplace_Value("%printsidevalue_1%", CStr(IIf(setPrintSideVal = PrintSide.Ura, "CHECKED", "")))
        If clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1") Then
            ' These tokens are filled only while set_HaisoType has un-commented the delivery-type
            ' block.
            setReplace_Value("%HaisoType_value_0%", CStr(IIf(targetHaisoKbnVal = BizCardDB.tblProduct.HaisoType.Normal, "CHECKED", "")))
            setReplace_Value("%HaisoType_value_1%", CStr(IIf(targetHaisoKbnVal = BizCardDB.tblProduct.HaisoType.Urgent1, "CHECKED", "")))
            setReplace_Value("%HaisoType_value_2%", CStr(IIf(targetHaisoKbnVal = BizCardDB.tblProduct.HaisoType.Urgent2, "CHECKED", "")))
        End If
        setReplace_Value("%TANKAVALUE%", System.Net.WebUtility.HtmlEncode(targetTankaVal))
        '新規モードの場合商品コードにフォーカス
        If editMode = "I" Then
            ' The focus target is a field name: the code box for a new product, the name box
            ' otherwise.
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", BizCardDB.tblProduct.sProductCode)
        Else
            setReplace_Value("%OBJECT_SETFOCUS_ONLOAD%", BizCardDB.tblProduct.sName)
        End If
        ' IsFirstTime、KeyHinmeiCode、KeyProductCode、KeyPrintSide
        setReplace_Value("%KEYISFIRSTTIME%", System.Net.WebUtility.HtmlEncode(paramIsFirstTime))
        setReplace_Value("%KEYHINMEICODE%", System.Net.WebUtility.HtmlEncode(paramKeyProductCode))
        setReplace_Value("%KEYNAME%", System.Net.WebUtility.HtmlEncode(paramKeyName))
        setReplace_Value("%KEYPRINTSIDE%", System.Net.WebUtility.HtmlEncode(paramKeyPrintSide))

        setReplace_Value("%MODE%", System.Net.WebUtility.HtmlEncode(editMode))

        clsLog.Debug("Value_Set end")
    End Sub
#End Region

#Region "BACKURL設定処理"

    ''' <summary>
    ''' BACKURL設定処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BACKURL_set()

        clsLog.Debug("BACKURL_set start")

        ' ヘッダBACKURL設定
        setReplace_Value("%BACK_URL%", "Product_List.aspx")

        clsLog.Debug("BACKURL_set end")
    End Sub
#End Region

#Region "HaisoType"
    ' ソースコメント追加開始 2013/10/07
    ''' <summary>HaisoType設定</summary>
    Protected Sub set_HaisoType()
        Dim Comment_Start As String = "<!--"
        Dim Comment_End As String = "-->"
        ' Holds three tab-separated labels, used when the ProductMaster_HaisoTypeStr setting is
        ' empty.
        Const DEFAULT_SHAISOTYPESTR As String = "通常" & vbTab _
                                              & "至急" & vbTab _
                                              & "至急"
        Dim sHaisoTypeStr As String = DEFAULT_SHAISOTYPESTR

        '配送区分文字列
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr)=" & clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr))

        ' 配送区分文字定義がある場合
        If (clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr).Length > 0) Then
            sHaisoTypeStr = clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoTypeStr)
        End If
        clsLog.Debug("sDispStr=" & sHaisoTypeStr)

        ' 配送区分設定があれば上書き
        clsLog.Debug("clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType)=" & clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType))
        If (clsSettingXML._dcXMLValue(ConfigKeys.ProductMaster_HaisoType).Equals("1")) Then
            Comment_Start = ""
            Comment_End = ""
            ' Labels are picked by their HaisoType index. If the string has too few tab-separated
            ' entries, the index throws and the empty Catch swallows it, leaving that label and
            ' any later ones unfilled.
            Dim DispStr() As String = Split(sHaisoTypeStr, vbTab)
            Try
                setReplace_Value("%HaisoType0_Str%", DispStr(PCA.HaisoType.Normal))
                setReplace_Value("%HaisoType1_Str%", DispStr(PCA.HaisoType.Urgent1))
                setReplace_Value("%HaisoType2_Str%", DispStr(PCA.HaisoType.Urgent2))
            Catch ex As Exception
            End Try
        End If
        ' These are replaced in every case: with empty strings when the block is shown, with
        ' comment markers when it is hidden.
        setReplace_Value("%HaisoType_S%", Comment_Start)
        setReplace_Value("%HaisoType_E%", Comment_End)
    End Sub

    ' ソースコメント追加終了 2013/10/07
#End Region

End Class
