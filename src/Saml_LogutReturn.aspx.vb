Imports TKMP

Public Class Saml_LogutReturn
    Inherits Master_PageBase

#Region "初期化"
    '------------------------------------------------
    Sub New()

    End Sub

#End Region

#Region "未使用定義"
    ''' <summary>
    ''' The DB session data is loaded at start; the logout return page itself only renders a
    ''' template.
    ''' </summary>
    Protected Overrides Sub startProc()
        '共通の処理 SessionにDB値が存在するならセット
        getDBsessionData()
    End Sub
    Protected Overrides Function setBackFunction() As String
        Return ""
    End Function

    ''' <summary>
    ''' No values are substituted into Saml_LogutReturn.html.
    ''' </summary>
    Public Overrides Sub mainProc()
        HTMLFileName = "Saml_LogutReturn.html"
    End Sub

#End Region
    End Class
