Option Explicit On

Imports System.Net

Public Class KyotenMaster_Search
    Inherits MasterSearch_pageBase

    ''' <summary>
    ''' Template name that mainProc assigns to HTMLFileName before any check can leave the method
    ''' early.
    ''' </summary>
    Private Const htmlFilename_KyotenMaster_Search As String = "KyotenMaster_Search.html"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' 拠点マスタ情報検索画面の表示を制御する
    ''' </summary>
    Public Overrides Sub mainProc()

        clsLog.Debug("mainProc start")

        HTMLFileName = htmlFilename_KyotenMaster_Search

        ' Mobile clients only get mobileError, so both the competence check and Value_Set are
        ' skipped for them.
        If isMobile() Then
            mobileError()
            Exit Sub
        End If

        Dim NG_User_Flag As Boolean = False
        '#######################################
        'IDがADMINの場合
        '#######################################
        Try
            ' Competence values 0, 1 and 4 are rejected outright. Values 2 and 5 pass only when
            ' the contract's KyotenMaster flag is exactly "1". Any other value, such as 3, leaves
            ' the flag False. A missing or non-numeric competence makes Integer.Parse throw, and
            ' the Catch below turns that into a rejection too.
            Select Case Integer.Parse(dc_loginADM(ADM.iCompetence))
                Case 0
                    NG_User_Flag = True

                Case 1
                    NG_User_Flag = True

                Case 2, 5
                    '#######################################
                    '契約管理画面.[拠点MA]をチェックする。
                    '0：使用不可
                    '1：使用可能
                    '#######################################
                    If Not dc_loginOGM(OGM.iKyotenMasterFlg).Equals("1") Then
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
    ''' Fills the template placeholders from the values carried in on the request, so the search
    ''' form shows them again.
    ''' </summary>
    Private Sub Value_Set()
        clsLog.Debug("Value_Set start")

#Region "変数定義"
        'sID用
        Dim lID As String = String.Empty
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

        'Delete時・Detail時に引き継いできた値を、hiddenにSetする
        lID = Me(KyotenMasterTable.sID)

        'SIDEラジオボタン初期設定用
        sidevalue = Me(KyotenMasterTable.iSide)
        ' Each value read through the default indexer here is written into its matching
        ' placeholder below.
        typevalue = Me(KyotenMasterTable.sType)
        displayvalue = Me(KyotenMasterTable.sDisplay)
        textvalue = Me(KyotenMasterTable.sText)

        ' The values are logged raw, before any HTML encoding.
        clsLog.Debug("SIDE = " + sidevalue)
        clsLog.Debug("TYPE = " + typevalue)
        clsLog.Debug("DISPLAYVALUE = " + displayvalue)
        clsLog.Debug("TEXTVALUE = " + textvalue)

        'IDは文字列 一旦、取り出し（文字列に変換し取り出す）
        setReplace_Value("%IDVALUE%", WebUtility.HtmlEncode(lID))

        ' The type value selects the drop-down content. The returned string goes into %DBNAME%
        ' without HtmlEncode, unlike the free-text fields.
        ddldbname = clsCommon.Make_KyotenMasterItemDDL(typevalue, False)

        'SIDEラジオボタン初期処理
        sidechecked.AddRange({"", "", ""})
        ' There are three slots, one per radio button, and exactly one of them receives "CHECKED".
        ' Side "0" fills slot 1, which feeds %sidevalue_0%. Side "1" fills slot 2, which feeds
        ' %sidevalue_1%. An empty value or any other value, such as "2", falls to slot 0 and
        ' %sidevalue_-1%, so that button is the default.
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
        ' HtmlEncode turns characters such as < and & into entities, so entered text cannot alter
        ' the page markup.
        setReplace_Value("%TEXTVALUE%", WebUtility.HtmlEncode(textvalue))
        setReplace_Value("%DBNAME%", ddldbname)

        clsLog.Debug("Value_Set end")
    End Sub

End Class
