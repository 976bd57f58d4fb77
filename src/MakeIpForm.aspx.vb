Imports BizCardWEB.clsCommon
Imports BizCardWEB.clsWebCommon
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Public Class MakeIpForm
    Inherits Master_PageBase

    Protected WithEvents form1 As HtmlForm

    Public Overrides Sub mainProc()



    End Sub

    ''' <summary>
    ''' Only logs a debug message and returns True; mainProc is empty, and no back-button script is
    ''' supplied.
    ''' </summary>
    Function create_EditForm() As Boolean

        create_EditForm = False

        clsLog.Debug("入力画面カスタマイズ実施時処理")


        create_EditForm = True
    End Function

    Protected Overrides Function setBackFunction() As String

        Return ""

    End Function

End Class
