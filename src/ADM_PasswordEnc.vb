Option Strict Off

''' <summary>
''' パスワードの暗号化をするためのStructure
''' </summary>
Public Structure ADM_PasswordEnc

    ''' <summary>
    ''' テーブル名「ADM_PasswordEnc」
    ''' </summary>
    Public Shared ReadOnly tableName As String = "ADM_PasswordEnc"

    ''' <summary>
    ''' 組織ID
    ''' </summary>
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    ''' <summary>
    ''' 社員番号
    ''' </summary>
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"

    ''' <summary>
    ''' パスワード
    ''' </summary>
    Public Shared ReadOnly sPassword As String = "sPassword"

End Structure
