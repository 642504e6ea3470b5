' Stand-in for Enterprise Library Caching (Microsoft.Practices.EnterpriseLibrary.Caching: CacheFactory,
' CacheManager, CacheItem), written from the program's callers: the default cache manager of the
' process, an in-memory store whose items expire by the expirations they were added with.
Namespace Microsoft.Practices.EnterpriseLibrary.Caching

    Public Interface ICacheItemExpiration
        Function HasExpired() As Boolean
    End Interface

    Public Class CacheItem
        Private ReadOnly _value As Object
        Private ReadOnly _expirations As ICacheItemExpiration()

        Friend Sub New(ByVal value As Object, ByVal expirations As ICacheItemExpiration())
            _value = value
            _expirations = expirations
        End Sub

        Friend ReadOnly Property Value() As Object
            Get
                Return _value
            End Get
        End Property

        ''' <summary>True when any of the item's expirations has fired.</summary>
        Public Function HasExpired() As Boolean
            If _expirations Is Nothing Then Return False
            For Each expiration As ICacheItemExpiration In _expirations
                If expiration IsNot Nothing AndAlso expiration.HasExpired() Then Return True
            Next
            Return False
        End Function
    End Class

    Public Class CacheManager
        Private ReadOnly _items As New Dictionary(Of String, CacheItem)

        Friend Sub New()
        End Sub

        ''' <summary>Stores value under key, replacing any item there.</summary>
        Public Sub Add(ByVal key As String, ByVal value As Object, ByVal ParamArray expirations As ICacheItemExpiration())
            SyncLock _items
                _items(key) = New CacheItem(value, expirations)
            End SyncLock
        End Sub

        ''' <summary>The value under key, or Nothing when there is none or it has expired (it is then dropped).</summary>
        Public Function GetData(ByVal key As String) As Object
            SyncLock _items
                Dim item As CacheItem = Nothing
                If Not _items.TryGetValue(key, item) Then Return Nothing
                If item.HasExpired() Then
                    _items.Remove(key)
                    Return Nothing
                End If
                Return item.Value
            End SyncLock
        End Function
    End Class

    Public NotInheritable Class CacheFactory
        Private Shared ReadOnly _default As New CacheManager()

        Private Sub New()
        End Sub

        ''' <summary>The default cache manager; every call returns the same one.</summary>
        Public Shared Function GetCacheManager() As CacheManager
            Return _default
        End Function
    End Class

End Namespace
