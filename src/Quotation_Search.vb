Option Explicit On

Imports System.Net

Public Class Quotation_Search
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Template name that mainProc assigns to HTMLFileName first.
    ''' </summary>
    Private Const htmlFilename_Quotation_Search As String = "Quotation_Search.html"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' 見積書情報検索画面の表示を制御する
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        HTMLFileName = htmlFilename_Quotation_Search

        ' Mobile clients get mobileError and skip the checks and form filling.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim NG_User_Flag As Boolean = False
        '#######################################
        'IDがADMINの場合
        '#######################################
        Try
            ' Values 0, 1 and 4 are rejected, and 2 and 5 pass only when the contract's quotation
            ' flag is "1". Any other value passes, and a parse failure is caught as a rejection.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    NG_User_Flag = True

                Case 1
                    NG_User_Flag = True

                Case 2, 5
                    '#######################################
                    '契約管理画面.[見積MA]をチェックする。
                    '0：使用不可
                    '1：使用可能
                    '#######################################
                    If Not dc_loginOGM(OGM.iQuotationFlg).Equals("1") Then
                        'ユーザーでエラー
                        NG_User_Flag = True
                    End If

                Case 4
                    NG_User_Flag = True

            End Select
        Catch ex As Exception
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
    ''' Reads side, type, display and text from the request and writes them back into the form.
    ''' Unlike the KyotenMaster page, there is no ID placeholder.
    ''' </summary>
    Private Sub Value_Set()
        clsLog.Debug("Value_Set start")

#Region "変数定義"
        'SIDEラジオボタン用
        Dim sidevalue As String = String.Empty
        'SIDEラジオボタン初期設定用
        Dim sidechecked As New List(Of String)
        'TYPEデータベースカラム用
        Dim typevalue As String = String.Empty
        '表示ラベル用
        Dim displayvalue As String = String.Empty
        'テキスト用
        Dim textvalue As String = String.Empty
        'DBNAME用
        Dim ddldbname As String = String.Empty
#End Region

        'SIDEラジオボタン初期設定用
        sidevalue = Me(QuotationTable.iSide)
        ' Each value is read through the default indexer and later written into its matching
        ' placeholder.
        typevalue = Me(QuotationTable.sType)
        displayvalue = Me(QuotationTable.sDisplay)
        textvalue = Me(QuotationTable.sText)

        clsLog.Debug("SIDE = " + sidevalue)
        clsLog.Debug("TYPE = " + typevalue)
        clsLog.Debug("DISPLAYVALUE = " + displayvalue)
        clsLog.Debug("TEXTVALUE = " + textvalue)

        ' Make_DDL builds the drop-down from the type value with both flags False. The result goes
        ' into %DBNAME% without encoding.
        ddldbname = clsCommon.Make_DDL(typevalue, False, False)

        'SIDEラジオボタン初期処理
        sidechecked.AddRange({"", "", ""})
        ' "0" checks %sidevalue_0% and "1" checks %sidevalue_1%. An empty value or any other value
        ' checks %sidevalue_-1%, so that button is the default.
        Select Case sidevalue
            Case "0"
                sidechecked(1) = "CHECKED"
            Case "1"
                sidechecked(2) = "CHECKED"
            Case Else
                sidechecked(0) = "CHECKED"
        End Select
        setReplace_Value("%sidevalue_-1%", sidechecked(0))
        setReplace_Value("%sidevalue_0%", sidechecked(1))
        setReplace_Value("%sidevalue_1%", sidechecked(2))

        '初期処理
        setReplace_Value("%DISPLAYVALUE%", WebUtility.HtmlEncode(displayvalue))
        ' The display and text values are HTML-encoded so that entered characters such as < stay
        ' plain text.
        setReplace_Value("%TEXTVALUE%", WebUtility.HtmlEncode(textvalue))
        setReplace_Value("%DBNAME%", ddldbname)

        clsLog.Debug("Value_Set end")
    End Sub

End Class
