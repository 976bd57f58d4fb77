''' <summary>
''' Messages handed to the error page, as resource placeholders.
''' </summary>
Public Class DtsMsg
    ''' <summary>The page was reached without a valid token or with no matching record.</summary>
    Public Const Err_003 As String = "%Common_Msg_Err003%"
End Class
