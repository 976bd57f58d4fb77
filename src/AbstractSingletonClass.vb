''' <summary>
''' Generic base class that keeps one shared instance of T for each closed generic type. GetInstance
''' creates it lazily under a lock through Activator.CreateInstance with nonPublic set to True, so T
''' can have a non-public parameterless constructor.
''' </summary>
Public MustInherit Class AbstractSingletonClass(Of T)
    'Singleton 抽象クラス
    Private Shared _Instance As T = Nothing
    Private Shared ReadOnly _SyncLockCreateInstance As New Object
    '_SyncLockCreateInstance はスレッドセーフにするために使用している

    Protected Sub New()
    End Sub

    Public Shared Function GetInstance() As T
        SyncLock _SyncLockCreateInstance
            If _Instance Is Nothing Then
                _Instance = CType(Activator.CreateInstance(GetType(T), True), T)
                'Activator.CreateInstance(GetType(T), True)を使用した場合、
                'クラスのよなコンストラクタも使用可能
            End If
            Return _Instance
        End SyncLock
    End Function
End Class
