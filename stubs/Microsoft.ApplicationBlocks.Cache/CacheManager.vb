' Stand-in for the Microsoft Caching Application Block (Microsoft.ApplicationBlocks.Cache and its
' Expirations), written from the program's callers: an in-memory cache of items, each with its
' expirations, priority and removal callback. Items are kept until removed or flushed; a caller asks
' each item whether it has expired (sliding time, file dependency).
Namespace Microsoft.ApplicationBlocks.Cache

    Public Interface ICacheItemExpiration
        Function HasExpired() As Boolean
    End Interface

    Public Enum CacheItemPriority
        Low
        Normal
        High
        NotRemovable
    End Enum

    Public Enum CacheItemRemoveCause
        Removed
        Expired
    End Enum

    Public Delegate Sub CacheItemRemovedCallback(ByVal key As String, ByVal cause As CacheItemRemoveCause)

    Public Class CacheItem
        Private ReadOnly _value As Object
        Private ReadOnly _expirations As ICacheItemExpiration()
        Friend ReadOnly Priority As CacheItemPriority
        Friend ReadOnly Callback As CacheItemRemovedCallback

        Friend Sub New(ByVal value As Object, ByVal expirations As ICacheItemExpiration(), ByVal priority As CacheItemPriority, ByVal callback As CacheItemRemovedCallback)
            _value = value
            _expirations = expirations
            Me.Priority = priority
            Me.Callback = callback
        End Sub

        Public ReadOnly Property Value() As Object
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Expirations() As ICacheItemExpiration()
            Get
                Return _expirations
            End Get
        End Property

        ' A read of the item restarts its sliding expirations.
        Friend Sub Touch()
            If _expirations Is Nothing Then Return
            For Each expiration As ICacheItemExpiration In _expirations
                If TypeOf expiration Is Expirations.SlidingTime Then
                    CType(expiration, Expirations.SlidingTime).Touch()
                End If
            Next
        End Sub
    End Class

    ''' <summary>What the cache holds; Size is the number of items.</summary>
    Public Class CacheStorageInfo
        Private ReadOnly _items As Dictionary(Of String, CacheItem)

        Friend Sub New(ByVal items As Dictionary(Of String, CacheItem))
            _items = items
        End Sub

        Public ReadOnly Property Size() As Integer
            Get
                SyncLock _items
                    Return _items.Count
                End SyncLock
            End Get
        End Property
    End Class

    Public Class CacheManager
        Private Shared ReadOnly _items As New Dictionary(Of String, CacheItem)
        Private Shared ReadOnly _manager As New CacheManager()
        Private Shared ReadOnly _storage As New CacheStorageInfo(_items)

        Private Sub New()
        End Sub

        ''' <summary>The one cache manager of the process.</summary>
        Public Shared Function GetCacheManager() As CacheManager
            Return _manager
        End Function

        Public Shared ReadOnly Property CacheStorage() As CacheStorageInfo
            Get
                Return _storage
            End Get
        End Property

        ''' <summary>Stores value under key, replacing (and reporting removed) any item already there.</summary>
        Public Sub Add(ByVal key As String, ByVal value As Object, ByVal expirations As ICacheItemExpiration(), ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback)
            If key Is Nothing Then Throw New ArgumentNullException("key")
            Remove(key)
            SyncLock _items
                _items(key) = New CacheItem(value, expirations, priority, onRemoveCallback)
            End SyncLock
        End Sub

        ''' <summary>The item under key, expired or not, or Nothing.</summary>
        Public Function GetItem(ByVal key As String) As CacheItem
            Dim item As CacheItem = Nothing
            SyncLock _items
                If Not _items.TryGetValue(key, item) Then Return Nothing
            End SyncLock
            item.Touch()
            Return item
        End Function

        Public Sub Remove(ByVal key As String)
            Dim item As CacheItem = Nothing
            SyncLock _items
                If Not _items.TryGetValue(key, item) Then Return
                _items.Remove(key)
            End SyncLock
            If item.Callback IsNot Nothing Then item.Callback.Invoke(key, CacheItemRemoveCause.Removed)
        End Sub

        Public Sub Flush()
            Dim keys As List(Of String)
            SyncLock _items
                keys = New List(Of String)(_items.Keys)
            End SyncLock
            For Each key As String In keys
                Remove(key)
            Next
        End Sub
    End Class

End Namespace

Namespace Microsoft.ApplicationBlocks.Cache.Expirations

    ''' <summary>Expires when the item has not been read for the given time.</summary>
    Public Class SlidingTime
        Implements ICacheItemExpiration

        Private ReadOnly _slidingExpiration As TimeSpan
        Private _lastUsed As DateTime = DateTime.UtcNow

        Public Sub New(ByVal slidingExpiration As TimeSpan)
            _slidingExpiration = slidingExpiration
        End Sub

        Public Function HasExpired() As Boolean Implements ICacheItemExpiration.HasExpired
            Return DateTime.UtcNow - _lastUsed >= _slidingExpiration
        End Function

        Friend Sub Touch()
            _lastUsed = DateTime.UtcNow
        End Sub
    End Class

    ''' <summary>Expires when the file is changed or deleted after the item was cached.</summary>
    Public Class FileDependency
        Implements ICacheItemExpiration

        Private ReadOnly _fileName As String
        Private ReadOnly _lastWrite As DateTime

        Public Sub New(ByVal fullFileName As String)
            _fileName = System.IO.Path.GetFullPath(fullFileName)
            If Not System.IO.File.Exists(_fileName) Then
                Throw New System.IO.FileNotFoundException("The dependency file does not exist.", _fileName)
            End If
            _lastWrite = System.IO.File.GetLastWriteTimeUtc(_fileName)
        End Sub

        Public Function HasExpired() As Boolean Implements ICacheItemExpiration.HasExpired
            Return Not System.IO.File.Exists(_fileName) OrElse System.IO.File.GetLastWriteTimeUtc(_fileName) <> _lastWrite
        End Function
    End Class

End Namespace
