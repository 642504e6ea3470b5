Namespace Designer

Partial Friend NotInheritable Class DesignerCache

	''' <summary>
	''' Set while the application is being regenerated.
	''' </summary>
	Friend Shared BuildInProgress As Boolean

	''' <summary>
	''' Caching is on from the start; a conversion turns it off for its run.
	''' </summary>
	Shared Sub New()
		CachingEnabled = True
	End Sub

	''' <summary>
	''' One entry of the cache table: the value, and the file or folder it was read from with its
	''' time stamp then, so a later change there expires the entry.
	''' </summary>
	Private NotInheritable Class CacheEntry
		Friend ReadOnly Value As Object
		Friend ReadOnly SourcePath As String
		Friend ReadOnly Stamp As DateTime

		Friend Sub New(ByVal value As Object, ByVal sourcePath As String)
			Me.Value = value
			Me.SourcePath = sourcePath
			Me.Stamp = LastWrite(sourcePath)
		End Sub

		Friend Function HasExpired() As Boolean
			Return SourcePath IsNot Nothing AndAlso LastWrite(SourcePath) <> Stamp
		End Function

		Private Shared Function LastWrite(ByVal path As String) As DateTime
			If String.IsNullOrEmpty(path) Then Return DateTime.MinValue
			If System.IO.File.Exists(path) Then Return System.IO.File.GetLastWriteTimeUtc(path)
			If System.IO.Directory.Exists(path) Then Return System.IO.Directory.GetLastWriteTimeUtc(path)
			Return DateTime.MinValue
		End Function
	End Class

	''' <summary>
	''' The cached value under key, or Nothing when caching is off, there is none, or (when asked
	''' to check) its source has changed since it was cached; an expired entry is dropped.
	''' </summary>
	Private Shared Function GetCache(ByVal key As String, ByVal checkExpiration As Boolean) As Object
		If Not _cachingEnabled Then Return Nothing
		SyncLock _syncLock
			Dim entry As CacheEntry = CType(_cacheTable(key), CacheEntry)
			If entry Is Nothing Then Return Nothing
			If checkExpiration AndAlso entry.HasExpired() Then
				_cacheTable.Remove(key)
				Return Nothing
			End If
			Return entry.Value
		End SyncLock
	End Function

	''' <summary>
	''' Caches value under key (nothing is kept while caching is off); sourcePath, when given, is
	''' the file or folder whose change expires the entry.
	''' </summary>
	Private Shared Sub AddCache(ByVal key As String, ByVal value As Object, Optional ByVal sourcePath As String = Nothing)
		If Not _cachingEnabled Then Return
		SyncLock _syncLock
			_cacheTable(key) = New CacheEntry(value, sourcePath)
		End SyncLock
	End Sub

	Private Shared Sub AddCacheEntry(ByVal key As String, ByVal value As Object, ByVal sourcePath As String)
		AddCache(key, value, sourcePath)
	End Sub

	Private Shared Sub RemoveCache(ByVal key As String)
		SyncLock _syncLock
			_cacheTable.Remove(key)
		End SyncLock
	End Sub

	''' <summary>
	''' Drops every cached entry and the held component definition.
	''' </summary>
	Friend Shared Sub ClearAll()
		SyncLock _syncLock
			_cacheTable.Clear()
		End SyncLock
		_componentDefinition = Nothing
	End Sub

End Class
End Namespace
