' Supplies the holiday table's version of the DataCheck_base checks, and none of these checks
' rejects anything. The CSV import and CSV delete checks return True without reading or changing
' the row list, the message or the error CSV. The page WHERE builder, the ORDER BY builder and the
' screen-input check all return an empty string. Instances are made only through the protected
' constructor.
Option Explicit On
Option Strict On

''' <summary>
''' 休日テーブルに対するデータチェックを行うクラス
''' </summary>
Public Class DataCheck_Holiday

    Inherits DataCheck_base

    ' シングルトンにするために、コンストラクタをprotectedに示す
    Protected Sub New()
    End Sub


    ''' <summary>
    ''' [CSV取込] ImportData に対する CSVデータの妥当性をチェックする
    ''' </summary>
    ''' <param name="dbList">CSVデータの値を持ったリスト</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <param name="DBConnection">DBセッション</param>
    ''' <returns>チェックにOKならtrue</returns>
    Public Overrides Function registerDataChecklist(
                                 ByRef dbList As List(Of Dictionary(Of String, String)),
                                 ByRef ErrMSG As String,
                                 ByRef DBConnection As clsDBConnection,
                                 ByRef cKey As clsCipher_Decording
                                ) As Boolean
        ' Every imported row passes, so dbList goes on unchanged and ErrMSG keeps whatever the
        ' caller passed in.
        Return True
    End Function


    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        ' No WHERE text is produced, whatever the table handle holds.
        Return ""
    End Function

    Public Overrides Function createPageOrderBy(dbList As clsDataTable) As String
        ' No ORDER BY text is produced.
        Return ""
    End Function

    ''' <summary>
    ''' [CSV削除取込] DelImportData に対する CSVデータの妥当性をチェックする
    ''' </summary>
    ''' <param name="dbList">ImportData</param>
    ''' <param name="ErrMSG">エラーメッセージ</param>
    ''' <returns>チェックにOKならtrue</returns>
    Public Overrides Function deleteDataCheck(
                         ByRef dbList As List(Of Dictionary(Of String, String)),
                         ByRef ErrMSG As String,
                         ByRef ErrCsv As String,
                         ByRef DBConnection As clsDBConnection
                        ) As Boolean
        ' Every row passes the delete check, and ErrCsv is left as passed.
        Return True
    End Function

    ''' <summary>
    ''' [画面入力] データが正しいかチェックする
    ''' </summary>
    ''' <param name="DBConnection">セッション情報</param>
    Public Overrides Function checkAllData(
                             ByRef paramCsvList As List(Of Dictionary(Of String, String)),
                             ByRef DBConnection As clsDBConnection
                            ) As String
        ' An empty string carries no error text for any input.
        Return ""
    End Function
End Class
