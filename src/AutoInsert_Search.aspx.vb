Imports System.Web
''' <summary>
''' Search form for auto-insertion rules. After the shared competence check, set_Value refills the
''' criteria fields from the request.
''' </summary>
Public Class AutoInsert_Search
    Inherits MasterSearch_pageBase
    '------------------------------------------------------------------------------------------------------
    ' メイン処理
    '------------------------------------------------------------------------------------------------------
    Public Overrides Sub mainProc()
        HTMLFileName = "AutoInsert_Search.html"
        If isMobile() Then : mobileError()
        Else
            '--------------------------------------------------------------
            'ログインOGM権利チェック
            '--------------------------------------------------------------
            Dim bError As Boolean = False
            Try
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

            set_Value()

        End If
    End Sub

    '------------------------------------------------------------------------------------------------------
    ' 内容定義
    '------------------------------------------------------------------------------------------------------
    Protected Sub set_Value()
        ' Mode and the two name values are passed raw to set_Mode and Make_DDL. Only the free-text
        ' conversion strings are HTML-encoded here, because they go straight into the template.
        Dim Str_lMode As String = Me.Item(AutoInsert.lMode)
        Dim Str_sDBName As String = Me.Item(AutoInsert.sDBName)
        Dim Str_sUpdateDBName As String = Me.Item(AutoInsert.sUpdateDBName)
        Dim Str_sBeforeConvert As String = HttpUtility.HtmlEncode(Me.Item(AutoInsert.sBeforeConvert))
        Dim Str_sAfterConvert As String = HttpUtility.HtmlEncode(Me.Item(AutoInsert.sAfterConvert))

        setReplace_Value("%sBeforeConvert%", Str_sBeforeConvert)
        setReplace_Value("%sAfterConvert%", Str_sAfterConvert)

        set_Mode(Str_lMode)

        Dim DBNAME As String
        Dim sVal As String

        Dim AddPatternFlg As Boolean = False
        ' Only the exact text "ON" enables the pattern variant, as on the edit page.
        If clsSettingXML._dcXMLValue(ConfigKeys.AutoInsertAddPattern).Equals("ON") Then
            AddPatternFlg = True
        End If

        sVal = Str_sDBName
        ' Only the first name and the first update name are offered as criteria, unlike the six
        ' dropdowns on the edit form.
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%DBNAME%", DBNAME)

        sVal = Str_sUpdateDBName
        DBNAME = clsCommon.Make_DDL(sVal, False, AddPatternFlg)
        setReplace_Value("%UPDATEDBNAME%", DBNAME)
    End Sub
    ''' <summary>
    ''' Adds a leading empty option so a search can leave mode unset. That option is SELECTED when
    ''' sSel is the empty string, and 1 to 3 work as on the edit page.
    ''' </summary>
    Protected Sub set_Mode(ByVal sSel As String)
        '区分のリストを入れるタグを生成(1:AND複合 2.OR複合)
        Dim Mode As String = ""
        Mode &= gTab(6) & "<option value="""" " & IIf(sSel.Equals(""), "SELECTED", "") & ">（指定しない）</option>" & vbCrLf
        Mode &= gTab(6) & "<option value=""1"" " & IIf(sSel.Equals("1"), "SELECTED", "") & ">%AutoInsert_str_Mode1%</option>" & vbCrLf
        Mode &= gTab(6) & "<option value=""2"" " & IIf(sSel.Equals("2"), "SELECTED", "") & ">%AutoInsert_str_Mode2%</option>" & vbCrLf
        Mode &= gTab(6) & "<option value=""3"" " & IIf(sSel.Equals("3"), "SELECTED", "") & ">%AutoInsert_str_Mode3%</option>" & vbCrLf

        '区分の文字列の入ったタグを置き換え
        setReplace_Value("%MODE%", Mode)
    End Sub

End Class
