Option Explicit On

Imports System.Net

Public Class Product_Search
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Template name that mainProc assigns to HTMLFileName before the mobile check.
    ''' </summary>
    Private Const htmlFilename_Product_Search As String = "Product_Search.html"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' 商品マスタ情報検索画面の表示を制御する
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        HTMLFileName = htmlFilename_Product_Search

        ' Mobile clients get mobileError and skip every later step.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim NG_User_Flag As Boolean = False
        '#######################################
        'IDがADMINの場合
        '#######################################
        Try
            ' Competence values 0, 1 and 4 are rejected, and 2 and 5 need the product master flag
            ' to be "1". After the Select, the same flag is tested again for every competence
            ' value. That means a value outside the listed cases, such as 3, also needs the flag
            ' to be "1".
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    NG_User_Flag = True

                Case 1
                    NG_User_Flag = True

                Case 2, 5
                    '#######################################
                    '契約管理画面.[商品MA]をチェックする。
                    '0：使用不可
                    '1：使用可能
                    '#######################################
                    If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                        'ユーザーでエラー
                        NG_User_Flag = True
                    End If

                Case 4
                    NG_User_Flag = True

            End Select

            '#######################################
            '契約管理画面.[商品MA]をチェックする。
            '0：使用不可
            '1：使用可能
            '#######################################
            If Not dc_loginOGM(OGM.iProductMasterFlg).Equals("1") Then
                'ユーザーでエラー
                NG_User_Flag = True
            End If

        Catch ex As Exception
            ' A non-numeric competence or a failed flag lookup lands here and counts as a
            ' rejection.
            NG_User_Flag = True

        End Try

        If NG_User_Flag Then
            notCompetenceError()
        End If

        '初期処理呼び出し
        Value_Set()

        clsLog.Debug("mainProc start")
    End Sub

    ''' <summary>
    ''' Rebuilds the search form from the request values. The colour and language radio groups are
    ''' handled only in FennevanMode.
    ''' </summary>
    Private Sub Value_Set()
        clsLog.Debug("Value_Set start")

#Region "変数定義"
        'HINMEICODE用
        Dim sHINMEICODEValue As String = String.Empty
        'NAME用
        Dim namevalue As String = String.Empty
        '両面片面用
        Dim printsidevalue As String = String.Empty
        '両面片面初期化用
        Dim printsidechecked As New List(Of String)
        'オモテカラー
        Dim ocolorvalue As String = ""
        'オモテ言語
        Dim olanguagevalue As String = ""
        'ウラカラー
        Dim ucolorvalue As String = ""
        'ウラ言語
        Dim ulanguagevalue As String = ""
        'オモテカラー初期化用
        Dim ocolorChecked As New List(Of String)
        'オモテ言語初期化用
        Dim olanguageChecked As New List(Of String)
        'ウラカラー初期化用
        Dim ucolorChecked As New List(Of String)
        'ウラ言語初期化用
        Dim ulanguageChecked As New List(Of String)
#End Region

        'HINMEICODEテキストボックス
        sHINMEICODEValue = Me(tblProduct.sProductCode)
        'NAMEテキストボックス
        namevalue = Me(tblProduct.sName)
        '両面・片面
        printsidevalue = Me(tblProduct.lPrintSide)

        clsLog.Debug("HINMEICODEVALUE = " + sHINMEICODEValue)
        clsLog.Debug("NAMEVALUE = " + namevalue)
        clsLog.Debug("PRINTSIDE = " + printsidevalue)

        ' Product code and name are HTML-encoded before they enter the page.
        setReplace_Value("%HINMEICODEVALUE%", WebUtility.HtmlEncode(sHINMEICODEValue))
        setReplace_Value("%NAMEVALUE%", WebUtility.HtmlEncode(namevalue))

        '両面・片面ラジオボタン初期設定用
        printsidechecked.AddRange({"", "", ""})
        ' Value "0" checks %printsidevalue_0% and value "1" checks %printsidevalue_1%. An empty
        ' value or any other value checks %printsidevalue_-1%, which is the default.
        Select Case printsidevalue
            Case "0"
                printsidechecked(1) = "CHECKED"
            Case "1"
                printsidechecked(2) = "CHECKED"
            Case Else
                printsidechecked(0) = "CHECKED"
        End Select
        setReplace_Value("%printsidevalue_-1%", printsidechecked(0))
        setReplace_Value("%printsidevalue_0%", printsidechecked(1))
        setReplace_Value("%printsidevalue_1%", printsidechecked(2))

#Region "パラメーター"

        ' By default, the optional section of the template is wrapped in an HTML comment, so the
        ' browser does not show it.
        Dim fennevan_s As String = "<!--"
        Dim fennevan_e As String = "-->"

        ' Only the exact setting "ON" empties the markers, which exposes the section. It also
        ' reads the four colour and language values.
        If clsSettingXML._dcXMLValue(ConfigKeys.FennevanMode).Equals("ON") Then
            fennevan_s = ""
            fennevan_e = ""

            ocolorvalue = Me(tblProduct.lOColor)
            olanguagevalue = Me(tblProduct.lOLanguage)
            ucolorvalue = Me(tblProduct.lUColor)
            ulanguagevalue = Me(tblProduct.lULanguage)

            '表面カラー初期処理
            ocolorChecked.AddRange({"", "", ""})
            ' For colour, the placeholder suffix is not the stored value. "4" fills slot 1, which
            ' is %ocolorvalue_0%, and "1" fills slot 2, which is %ocolorvalue_1%. A value such as
            ' "0" or an empty value falls to %ocolorvalue_-1%.
            Select Case ocolorvalue
                Case "4"
                    ocolorChecked(1) = "CHECKED"
                Case "1"
                    ocolorChecked(2) = "CHECKED"
                Case Else
                    ocolorChecked(0) = "CHECKED"
            End Select
            setReplace_Value("%ocolorvalue_-1%", ocolorChecked(0))
            setReplace_Value("%ocolorvalue_0%", ocolorChecked(1))
            setReplace_Value("%ocolorvalue_1%", ocolorChecked(2))

            '表面言語初期処理
            olanguageChecked.AddRange({"", "", ""})
            ' Language uses "0" and "1" directly. "0" checks %olanguagevalue_0%, "1" checks
            ' %olanguagevalue_1%, and anything else checks %olanguagevalue_-1%.
            Select Case olanguagevalue
                Case "0"
                    olanguageChecked(1) = "CHECKED"
                Case "1"
                    olanguageChecked(2) = "CHECKED"
                Case Else
                    olanguageChecked(0) = "CHECKED"
            End Select
            setReplace_Value("%olanguagevalue_-1%", olanguageChecked(0))
            setReplace_Value("%olanguagevalue_0%", olanguageChecked(1))
            setReplace_Value("%olanguagevalue_1%", olanguageChecked(2))

            '裏カラー初期処理
            ucolorChecked.AddRange({"", "", ""})
            ' The back colour follows the same "4"/"1" mapping as the front colour.
            Select Case ucolorvalue
                Case "4"
                    ucolorChecked(1) = "CHECKED"
                Case "1"
                    ucolorChecked(2) = "CHECKED"
                Case Else
                    ucolorChecked(0) = "CHECKED"
            End Select
            setReplace_Value("%ucolorvalue_-1%", ucolorChecked(0))
            setReplace_Value("%ucolorvalue_0%", ucolorChecked(1))
            setReplace_Value("%ucolorvalue_1%", ucolorChecked(2))

            '裏言語初期処理
            ulanguageChecked.AddRange({"", "", ""})
            ' The back language follows the same "0"/"1" mapping as the front language.
            Select Case ulanguagevalue
                Case "0"
                    ulanguageChecked(1) = "CHECKED"
                Case "1"
                    ulanguageChecked(2) = "CHECKED"
                Case Else
                    ulanguageChecked(0) = "CHECKED"
            End Select
            setReplace_Value("%ulanguagevalue_-1%", ulanguageChecked(0))
            setReplace_Value("%ulanguagevalue_0%", ulanguageChecked(1))
            setReplace_Value("%ulanguagevalue_1%", ulanguageChecked(2))

        End If

        ' The markers are replaced in both modes. When FennevanMode is off, the colour and
        ' language placeholders receive no value from this method.
        setReplace_Value("%FENNEVAN_S%", fennevan_s)
        setReplace_Value("%FENNEVAN_E%", fennevan_e)

#End Region

        clsLog.Debug("Value_Set end")
    End Sub

End Class
