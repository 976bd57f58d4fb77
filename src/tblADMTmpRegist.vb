' Names the tblADMTmpRegist table and its columns as Shared ReadOnly strings, each equal to its
' identifier. Its person columns use the same stems as RRK_EX's App_ and Own_ groups without a
' prefix. Here the mail column is "sEMail" with a capital M, while RRK_EX.sEmail uses a lowercase
' m, so the two strings differ.
Option Strict Off

Public Structure tblADMTmpRegist
    'テーブル名
    Public Shared ReadOnly tableName As String = "tblADMTmpRegist"

    '組織ID
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"

    '社員番号
    Public Shared ReadOnly sSyainNo As String = "sSyainNo"

    'パスワード
    Public Shared ReadOnly sPassword As String = "sPassword"

    '権限種別
    Public Shared ReadOnly iCompetence As String = "iCompetence"

    '所属
    Public Shared ReadOnly sBusho As String = "sBusho"

    '名前（姓）
    Public Shared ReadOnly sNameSei As String = "sNameSei"

    '名前（名）
    Public Shared ReadOnly sNameMei As String = "sNameMei"

    'メールアドレス
    Public Shared ReadOnly sEMail As String = "sEMail"

    '決裁者ID
    Public Shared ReadOnly sHiKanriID As String = "sHiKanriID"

    '管理者ID
    Public Shared ReadOnly sKanriID As String = "sKanriID"

    '依頼メール通知受領（最終承認の時に使う）
    Public Shared ReadOnly iRecvAplyMail As String = "iRecvAplyMail"

    '承認番号
    Public Shared ReadOnly lApproval As String = "lApproval"

    'パスワード変更フラグ
    Public Shared ReadOnly changePass As String = "changePass"

    'アカウントロック時間
    Public Shared ReadOnly accountLock_Time As String = "accountLock_Time"

    'パスワード間違いカウント
    Public Shared ReadOnly password_mistake As String = "password_mistake"

    '登録日時
    Public Shared ReadOnly registDate As String = "registDate"

    'ソルト
    Public Shared ReadOnly salt As String = "salt"

    ''' <summary>
    ''' Same string as RRK_EX.sGUID, so either member yields the identical name.
    ''' </summary>
    Public Shared ReadOnly sGUID As String = "sGUID"

End Structure
