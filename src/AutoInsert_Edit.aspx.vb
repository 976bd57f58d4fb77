Option Strict Off
Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsWebCommon
''' <summary>
''' Edit form for one auto-insertion rule. mainProc checks the login's competence, then set_No and
''' setValue register placeholder replacements for the HTML template. The form is filled from posted
''' values, from blank defaults or from the stored row.
''' </summary>
Public Class AutoInsert_Edit
    Inherits Edit_PageBase
    '------------------------------------------------------------------------------------------------------
    ' プロパティ定義
    '------------------------------------------------------------------------------------------------------
    Private dc_Edit As Dictionary(Of String, String)

    '------------------------------------------------------------------------------------------------------
    ' メイン処理
    '------------------------------------------------------------------------------------------------------
    Public Overrides Sub mainProc()
        HTMLFileName = "AutoInsert_Edit.html"
        If isMobile() Then : mobileError()
        Else
            '--------------------------------------------------------------
            'ログインOGM権利チェック
            '--------------------------------------------------------------
            Dim bError As Boolean = False
            Try
                ' Competence 0, 1 and 4 are refused. 2 and 5 pass only when the organisation's
                ' auto-insert flag is "1". 3 and any other number fall through with no error. A
                ' missing or non-numeric value makes Parse throw, and the Catch below turns that
                ' into a refusal.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        bError = True
                    Case 2, 5
                        If Not _dc_loginOGM(OGM.iAutoInsertFlg).Equals("1") Then
                            bError = True
                        End If
                    Case 1
                        bError = True
                    Case 4
                        bError = True
                End Select
            Catch ex As Exception
                bError = True
            End Try

            If bError Then : notCompetenceError()
            End If

            ' The hidden lNo input carries its own %NOVALUE% placeholder, which setValue fills
            ' with the HTML-encoded record number.
            set_No()

            setValue()

        End If

    End Sub


    Private Sub set_No()
        Dim No As String
        No = "<INPUT TYPE=""hidden"" NAME=""" & "lNo" & """ VALUE=""%NOVALUE%"">"

        setReplace_Value("%No%", No)

    End Sub

    '------------------------------------------------------------------------------------------------------
    ' 内容定義
    '------------------------------------------------------------------------------------------------------
    Protected Sub setValue()
        dc_Edit = New Dictionary(Of String, String)
        Dim Table As New clsDataTable(AutoInsert.tableName, DBConnection)

        ' There are three sources: values posted back from the previous screen (one entry per
        ' table column), blank defaults for a new record, or the stored row found by organisation
        ' and number.
        If sessionFlg Then '前の画面から登録情報を持ってきた場合
            For Each sColumnName As String In Table.GetColumns
                dc_Edit.Add(sColumnName, Me.Item(sColumnName))
            Next
        Else
            If Me.isMode_I Then '登録画面から来た場合
                ' The new number is the current maximum lNo plus one; for example, a maximum of 7
                ' gives "8".
                Dim imax As Integer = Table.DBSelectMaxColumnValue("lNo", "", 0)
                dc_Edit.Add(AutoInsert.lNo, CStr(imax + 1))
                dc_Edit.Add(AutoInsert.lMode, "") '空をセットし、SELECTで選択されたもの
                ' The blank entries keep every key that the replacements below read, so a new
                ' record's text boxes and dropdowns start empty instead of the lookups throwing.
                dc_Edit.Add(AutoInsert.sDBName, "")
                dc_Edit.Add(AutoInsert.sDBName2, "")
                dc_Edit.Add(AutoInsert.sDBName3, "")
                dc_Edit.Add(AutoInsert.sUpdateDBName, "")
                dc_Edit.Add(AutoInsert.sUpdateDBName2, "")
                dc_Edit.Add(AutoInsert.sUpdateDBName3, "")
                dc_Edit.Add(AutoInsert.sBeforeConvert, "")
                dc_Edit.Add(AutoInsert.sBeforeConvert2, "")
                dc_Edit.Add(AutoInsert.sBeforeConvert3, "")
                dc_Edit.Add(AutoInsert.sAfterConvert, "")
                dc_Edit.Add(AutoInsert.sAfterConvert2, "")
                dc_Edit.Add(AutoInsert.sAfterConvert3, "")
            Else '一覧から編集モードで来た場合
                Dim dc_Where As New Dictionary(Of String, String)
                dc_Where.Add(AutoInsert.sOrgaID, dc_loginOGM(OGM.sOrgaID))
                dc_Where.Add(AutoInsert.lNo, Me.Item(AutoInsert.lNo))
                ' The where clause combines the login's organisation ID with the posted lNo, and
                ' getRow2dc then replaces the whole dictionary with the selected row.
                Table.DBSelect(Table.createWhere(dc_Where, False, True, True, False), "", "", Nothing, 0, True)
                dc_Edit = Table.getRow2dc(Nothing)
            End If
        End If

        setReplace_Value("%sOrgaID%", dc_loginOGM(OGM.sOrgaID))
        ' Each free-text value is HTML-encoded before it goes into the template, so quotes or
        ' angle brackets typed by a user stay literal inside the value attributes.
        setReplace_Value("%NOVALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.lNo)))

        setReplace_Value("%sBeforeConvertVALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.sBeforeConvert)))
        setReplace_Value("%sBeforeConvert2VALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.sBeforeConvert2)))
        setReplace_Value("%sBeforeConvert3VALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.sBeforeConvert3)))
        setReplace_Value("%sAfterConvertVALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.sAfterConvert)))
        setReplace_Value("%sAfterConvert2VALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.sAfterConvert2)))
        setReplace_Value("%sAfterConvert3VALUE%", HttpUtility.HtmlEncode(dc_Edit(AutoInsert.sAfterConvert3)))

        Dim DBNAME As String
        Dim sVal As String

        Dim AddPatternFlg As Boolean = False
        ' The setting must be exactly "ON"; any other text leaves the flag false. The same flag is
        ' passed to all six Make_DDL calls below.
        If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsertAddPattern).Equals("ON") Then
            AddPatternFlg = True
        End If


        sVal = dc_Edit(AutoInsert.sDBName)
        ' Each of the six name columns gets its own dropdown markup, built from its stored value
        ' with the same arguments.
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%DBNAME%", DBNAME)
        sVal = dc_Edit(AutoInsert.sDBName2)
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%DBNAME2%", DBNAME)
        sVal = dc_Edit(AutoInsert.sDBName3)
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%DBNAME3%", DBNAME)
        sVal = dc_Edit(AutoInsert.sUpdateDBName)
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%UPDATEDBNAME%", DBNAME)
        sVal = dc_Edit(AutoInsert.sUpdateDBName2)
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%UPDATEDBNAME2%", DBNAME)
        sVal = dc_Edit(AutoInsert.sUpdateDBName3)
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%UPDATEDBNAME3%", DBNAME)

        ' An empty mode, as set for a new record, equals no option value, so no option is marked
        ' SELECTED.
        set_Mode(dc_Edit(AutoInsert.lMode))

        setReplace_Value("%Edit_Mode%", Me.Item("Edit_Mode"))

    End Sub
    ''' <summary>
    ''' Builds the options for modes 1 to 3. Only the option whose value equals sSel exactly gets
    ''' SELECTED, so "2" marks the second. Unlike the search page, there is no empty choice.
    ''' </summary>
    Protected Sub set_Mode(ByVal sSel As String)
        '区分のリストを入れるタグを生成(1:AND複合 2:OR複合)
        Dim Mode As String = ""
        Mode &= gTab(6) & "<option value=""1"" " & IIf(sSel.Equals("1"), "SELECTED", "") & ">%AutoInsert_str_Mode1%</option>" & vbCrLf
        Mode &= gTab(6) & "<option value=""2"" " & IIf(sSel.Equals("2"), "SELECTED", "") & ">%AutoInsert_str_Mode2%</option>" & vbCrLf
        Mode &= gTab(6) & "<option value=""3"" " & IIf(sSel.Equals("3"), "SELECTED", "") & ">%AutoInsert_str_Mode3%</option>" & vbCrLf

        '区分の文字列の入ったタグを置き換え
        setReplace_Value("%MODE%", Mode)

    End Sub

End Class
