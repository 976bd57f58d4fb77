Imports BizCardWEB.clsLog

''' <summary>
''' Builds the organization-selection page from SelectOrga.html, which leads into one master screen.
''' The request value md chooses the form target, the form method and the subtitle key: 3 posts to
''' Haiso_search.aspx, 4 posts to Seikyu_search.aspx, 8 posts to SAPUser_search.aspx, and 7 sends a
''' GET to MakeInputForm_Edit.aspx and also adds a button that calls MakeInputFormAllGenProc. Any
''' other md, including the empty cases 1, 2, 5 and 6, leaves action, method, button and subtitle
''' empty. The organization dropdown comes from clsWebCommon.makeOrgaList, and the back button runs
''' BackProc().
''' </summary>
Public Class SelectOrga
    Inherits Master_PageBase

#Region "初期処理"
    ''' <summary>
    ''' メイン処理
    ''' </summary>
    Public Overrides Sub mainProc()
        CheckProductionSide(dc_loginADM(ADM.sOrgaID), Response)

        Me.HTMLFileName = "SelectOrga.html"

        setSendLink()

        set_Company()
    End Sub
#End Region

    Protected Sub setSendLink()
        Dim action As String = ""
        Dim method As String = ""
        Dim subTitle As String = ""
        Dim button As String = ""
        Debug("_browserData(""md"") : " & Me("md"))
        Select Case Me("md")
            Case "1"
            Case "2"
            Case "3"
                ''配送先マスタ
                Debug("配送先マスタ企業選択画面")
                action = "Haiso_search.aspx"
                method = "POST"
                subTitle = "%Haiso_Master_Title%"
            Case "4"
                ''請求マスタ
                Debug("請求マスタ企業選択画面")
                action = "Seikyu_search.aspx"
                method = "POST"
                subTitle = "%Seikyu_Master_Title%"
            Case "5"
            Case "6"
            Case "7"
                ''入力画面マスタ
                Debug("入力画面カスタマイズ企業選択画面")
                action = "MakeInputForm_Edit.aspx"
                method = "GET"
                subTitle = "%MakeInputForm_Master_Title%"
                button = "<p>全企業の入力画面を生成する場合、<input id=""btnRecord"" class=""btn btn-primary btn-large"" type=""button"" value=""全企業入力画面生成"" name=""op"" onclick=""JavaScript:MakeInputFormAllGenProc();"">をクリックして下さい。</p>"

            Case "8"
                ''SAP担当者マスタに対する配送先選択画面
                Debug("SAP担当者マスタ企業選択画面")
                action = "SAPUser_search.aspx"
                method = "POST"
                subTitle = "%SAPUser_Master_Title%"

        End Select

        setReplace_Value("%ACTION%", action)
        setReplace_Value("%METHOD%", method)
        setReplace_Value("%Button_MakeInputFormAllCompany%", button)

        settitle(subTitle)
    End Sub

    ''' <summary>
    ''' 企業リストをプルダウンの作成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub set_Company()
        Dim html As String = clsWebCommon.makeOrgaList(True, "", DBConnection, 0)
        setReplace_Value("%SEL_COMPANY%", html)
    End Sub
    Protected Sub settitle(ByVal subTitle As String)
        setReplace_Value("%SUBTITLE%", subTitle)
    End Sub

    ''' <summary>
    ''' Ediの有無
    ''' </summary>
    Protected Sub setEDIMode()
        Dim EDIs As String = ""
        setReplace_Value("%EDI_MODE%", EDIs)
    End Sub

    Protected Overrides Function setBackFunction() As String
        Return "BackProc()"
    End Function
End Class
