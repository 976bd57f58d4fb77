''' <summary>
''' Builds the list filter and sort order for the input-form screen, and leaves both row checks
''' permissive. The filter always holds the organisation ID from Item and a print side; rows are
''' ordered by isHidden, then lSort. The delete and register checks return True without inspecting
''' dbList or changing ErrMSG or ErrCsv.
''' </summary>
Public Class DataCheck_MakeInputForm : Inherits DataCheck_base

#Region "一覧検索用のwhereを作成します"
    ''' <summary>
    ''' 一覧検索用のwhereを作成します
    ''' </summary>
    Public Overrides Function createPageWhere(dbList As clsDataTable) As String
        createPageWhere = ""


        Dim d As New Dictionary(Of String, String)
        '組織コード
        d.Add(MakeInputForm.sOrgaID, Item(MakeInputForm.sOrgaID))
        '複数有無
        Dim sound As String = IIf(Me.Item(MakeInputForm.lPrintSide).Equals(""), "0", Me.Item(MakeInputForm.lPrintSide))
        d.Add(MakeInputForm.lPrintSide, sound)
        '通常の値でWhereを作る
        createPageWhere = dbList.createWhere(d, False)

    End Function
#End Region

#Region "データ一覧ページ用、並び順の条件(SQL)を作成します。"
    ''' <summary>
    ''' データ一覧ページ用、並び順の条件(SQL)を作成します。
    ''' </summary>
    Public Overrides Function createPageOrderBy(dblist As clsDataTable) As String
        createPageOrderBy = MakeInputForm.isHidden & " , " & MakeInputForm.lSort
        Return createPageOrderBy
    End Function
#End Region

#Region "一覧表の削除実行ボタン押下時チェック"
    ''' <summary>
    ''' 一覧表から削除を実行する前に行うチェック
    ''' </summary>
    ''' <param name="dbList">削除対象データリスト</param>
    ''' <param name="ErrMSG">エラーメッセージを設定标</param>
    ''' <param name="ErrCsv">エラー発生時、データをCSVにして返します</param>
    Public Overrides Function deleteDataCheck(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef ErrCsv As String, ByRef DBConnection As clsDBConnection) As Boolean
        Return True
    End Function
#End Region
#Region "一覧表の更新ボタン押下時チェック"
    ''' <summary>
    ''' 入力された、取込データに対しデータチェックを行います。
    ''' </summary>
    ''' <param name="dbList">チェック対象データリスト</param>
    Public Overrides Function registerDataChecklist(ByRef dbList As List(Of Dictionary(Of String, String)), ByRef ErrMSG As String, ByRef DBConnection As clsDBConnection, ByRef cKey As clsCipher_Decording) As Boolean
        Return True
    End Function
#End Region

End Class
