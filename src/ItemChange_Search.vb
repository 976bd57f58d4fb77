' Builds the item-change search page from the ItemChange_Search.html template. On mobile devices
' it shows the mobile error page; otherwise it checks the login's competence. It then fills
' template placeholders in a fixed order: search details first, then the employee-number length
' and value, then the optional kigawari radio group. The radio group is shown only when the
' organisation's kigawari flag is on and IsKigawariDataLimit returns False.
Imports System.Web

Public Class ItemChange_Search
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    ''' <remarks>処理内容の設定</remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <remarks>メイン処理</remarks>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start", Nothing)
        '特殊変換有で指定のHTMLを利用
        HTMLFileName = "ItemChange_Search.html"

        If (Me.isMobile) Then
            'スマートフォンの場合、エラーページへ遷移
            Call mobileError()
        Else

            'コンピタンスチェック
            Dim boolCheck As Boolean = False

            Try
                ' Competence values 0, 1 and 4 always raise the error. Values 2 and 5 raise it
                ' unless the organisation's item-change flag is "1". Value 3, or any other number,
                ' passes.
                Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                    Case 0
                        boolCheck = True
                    Case 1
                        'データ提供
                        boolCheck = True
                    Case 2, 5
                        If Not dc_loginOGM(OGM.iItemChangeFlg).Equals("1") Then
                            boolCheck = True
                        End If
                    Case 4
                        'トライアル
                        boolCheck = True

                End Select

            Catch ex As Exception
                ' If the competence value is missing or not an integer, parsing fails and the user
                ' is treated as lacking competence.
                boolCheck = True

            End Try

            'エラーページの呼び出し
            If boolCheck Then
                Call notCompetenceError()
            End If

            '検索用詳細の表示設定

            Call set_SearchDataMSD()

            'HTML埋め込み文字列の置換(特殊処理)
            set_sSyainNo()
            set_kigawariOption()

            clsLog.Debug("mainProc end", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' 社員番号をセット
    ''' </summary>
    Protected Sub set_sSyainNo()

        Dim strSettingKey As String = clsSettingXML._dcXMLValue(ConfigKeys.SYAINNO_LENGTH)
        ' The posted employee number is HTML-encoded before it is echoed back into the page, so
        ' markup typed by the user is shown as text.
        Dim syainNoValue As String = HttpUtility.HtmlEncode(Me.Item("sSyainNo"))

        Call setReplace_Value("%SYAINNO_LENGTH%", strSettingKey)
        Call setReplace_Value("%SYAINNOVALUE%", syainNoValue)


    End Sub

    ''' <summary>
    ''' 期替わり対応のオプションのセット
    ''' </summary>
    Protected Sub set_kigawariOption()

        clsLog.Debug("set_kigawariOption start iKigawariFlg=" & _dc_loginOGM(OGM.iKigawariFlg), Nothing)

        Dim kigawari As String = String.Empty
        Dim lKigawariVal As String = Me.Item("lKigawari")
        ' In VB a Nothing string also equals "", so a missing value becomes "-1". For example, on
        ' a first visit the "All" radio button is checked.
        If lKigawariVal = "" Then
            lKigawariVal = "-1"
        End If

        ' Because this branch already requires the flag to be 1, IsKigawariDataLimit returns False
        ' here only for competence 3 or 2. Only those users see the three-way filter (-1 all, 0
        ' except kigawari, 1 kigawari only).
        If _dc_loginOGM(OGM.iKigawariFlg) = 1 Then
            '【期替わり対応】 期替わり対応有の場合
            If Not IsKigawariDataLimit() Then
                kigawari &= "<div class=""form-group"">"
                kigawari &= "<label class=""col-md-3 control-label"">%ItemChange_Search_str_MeishiNo%</label>"
                kigawari &= "<div class=""formbox-radio-inline"">"
                kigawari &= "<label class=""label-radio"" for=""rdoMeishiNoMode0"">" & "<INPUT TYPE=""radio"" NAME=""lKigawari"" id=""rdoMeishiNoMode0"" VALUE=""-1"" " & IIf(lKigawariVal = "-1", "CHECKED", "") & ">%ItemChange_Search_str_All%</label>"
                kigawari &= "<label class=""label-radio"" for=""rdoMeishiNoMode1"">" & "<INPUT TYPE=""radio"" NAME=""lKigawari"" id=""rdoMeishiNoMode1"" VALUE=""0"" " & IIf(lKigawariVal = "0", "CHECKED", "") & ">%ItemChange_Search_str_ExceptKigawari%</label>"
                kigawari &= "<label class=""label-radio"" for=""rdoMeishiNoMode2"">" & "<INPUT TYPE=""radio"" NAME=""lKigawari"" id=""rdoMeishiNoMode2"" VALUE=""1"" " & IIf(lKigawariVal = "1", "CHECKED", "") & ">%ItemChange_Search_str_Kigawari%</label>"
                kigawari &= "</div>"
                kigawari &= "</div>"

            End If
        End If

        ' The placeholder is always replaced. When the options are hidden, it becomes an empty
        ' string, so no raw token is left in the page.
        Call setReplace_Value("%KIGAWARI_OPTION%", kigawari)
        clsLog.Debug("set_kigawariOption end", Nothing)

    End Sub

    ''' <summary>
    ''' 【期替わり対応】期替わりデータの制限
    ''' </summary>
    Public Function IsKigawariDataLimit() As Boolean
        clsLog.Debug("IsKigawariDataLimit start", Nothing)
        clsLog.Debug("iCompetence = " & _dc_loginADM("iCompetence") & " iKigawariFlg=" & _dc_loginOGM(OGM.iKigawariFlg), Nothing)

        Dim retBool As Boolean = False
        ' Competence 3 is never limited. Competence 2 is unlimited only when the kigawari flag is
        ' 1.
        If _dc_loginADM("iCompetence") = 3 Then
            'システム管理者
            clsLog.Debug("IsKigawariDataLimit end 【期替わり対応】「システム管理者」又は「制作サイド」名刺番号制限なし", Nothing)
        ElseIf _dc_loginADM("iCompetence") = 2 And _dc_loginOGM(OGM.iKigawariFlg) = 1 Then
            '管理者で組織マスターフラグの期替わり対応がONの場合
            clsLog.Debug("IsKigawariDataLimit end 【期替わり対応】「管理者で組織マスターフラグがON」名刺番号制限なし", Nothing)
        Else
            clsLog.Debug("IsKigawariDataLimit end 【期替わり対応】「一般権限」名刺番号制限必要（参照権限なし）", Nothing)
            ' Every other competence value, including 2 with the flag off, is limited.
            retBool = True
        End If
        Return retBool

    End Function

End Class
