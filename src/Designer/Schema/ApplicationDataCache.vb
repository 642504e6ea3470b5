' Caches one application's schema information in several maps: connection stores by connection
' name, column views by connection and table, tables read from a database or from the
' application's files, and data sources by server, database and table. GetView, FindTable and
' GetTable call RefreshIfNeeded first when component definition caching is off, so a pending
' refresh empties the caches before the read. ReloadMetadata is the only step that clears the
' caches during use, and only when IsNeedsRefresh is set. Store changes arrive as TableEntry
' lists, are queued, and are then applied in list order. Shared helpers split bracketed names such
' as "[dbo].[Orders].[Id]" and build the hash keys the maps use.
Option Strict Off
Option Explicit On

Imports System.Globalization

Namespace Designer.Schema

	Partial Friend Class ApplicationDataCache
		Implements IDisposable

		''' <summary>
		''' Passing isNewApp = True leaves IsNeedsRefresh False, so the first read does not trigger
		''' a reload.
		''' </summary>
		Friend Sub New(ByVal applicationName As String, ByVal isNewApp As Boolean)
			MyBase.New()
			initMe(applicationName, Nothing, isNewApp)
		End Sub

		''' <summary>
		''' Treated as an existing application, so the first read through GetView, FindTable or
		''' GetTable clears the caches once.
		''' </summary>
		Friend Sub New(ByVal applicationName As String)
			MyBase.New()
			initMe(applicationName, Nothing)
		End Sub

		''' <summary>
		''' Uses the name returned by DesignerContext.GetApplicationShortName and does not set a
		''' reporter.
		''' </summary>
		Friend Sub New()
			MyBase.New()
			initMe(DesignerContext.GetApplicationShortName(), Nothing)
		End Sub

		''' <summary>
		''' The reporter is invoked by ReloadMetadata to announce each reload.
		''' </summary>
		Friend Sub New(ByVal reportStatus As FieldPropertiesForm.StatusReporter)
			initMe(DesignerContext.GetApplicationShortName(), reportStatus)
		End Sub

		Friend Property Specs() As BuildProgressForm.IncrementHandler
			Get
				Return _projectInfo
			End Get
			Set(ByVal Value As BuildProgressForm.IncrementHandler)
				_projectInfo = Value
			End Set
		End Property

		Friend Property Reporter() As FieldPropertiesForm.StatusReporter
			Get
				Return _reporter
			End Get
			Set(ByVal Value As FieldPropertiesForm.StatusReporter)
				_reporter = Value
			End Set
		End Property

		Friend ReadOnly Property Path() As String
			Get
				Return _applicationName
			End Get
		End Property

		Private Property DbInfo() As SourceFile
			Get
				Return _tableIndex
			End Get
			Set(ByVal Value As SourceFile)
				_tableIndex = Value
			End Set
		End Property

		Friend Property GlobalSettings() As RecordSetter
			Get
				Return _schemaInfo
			End Get
			Set(ByVal Value As RecordSetter)
				_schemaInfo = Value
			End Set
		End Property

		Private Property ConnectionCache() As ItemSetter
			Get
				Return _connectionCache
			End Get
			Set(ByVal Value As ItemSetter)
				_connectionCache = Value
			End Set
		End Property

		Private Property ObjectMap() As Hashtable
			Get
				Return _objectMap
			End Get
			Set(ByVal Value As Hashtable)
				_objectMap = Value
			End Set
		End Property

		Private Property ChangeQueue() As Queue
			Get
				Return _changeQueue
			End Get
			Set(ByVal Value As Queue)
				_changeQueue = Value
			End Set
		End Property

		Friend Property IsPreviewable() As Boolean
			Get
				Return _dirtyFlag
			End Get
			Set(ByVal Value As Boolean)
				_dirtyFlag = Value
			End Set
		End Property

		Private Property IsRefreshing() As Boolean
			Get
				Return _refreshing
			End Get
			Set(ByVal Value As Boolean)
				_refreshing = Value
			End Set
		End Property

		''' <summary>
		''' Setting this to True makes the next RefreshIfNeeded call run ReloadMetadata, which sets
		''' it back to False.
		''' </summary>
		Friend Property IsNeedsRefresh() As Boolean
			Get
				Return _needsRefresh
			End Get
			Set(ByVal Value As Boolean)
				_needsRefresh = Value
			End Set
		End Property

		''' <summary>
		''' Returns True whenever a refresh was flagged, even if ReloadMetadata returned at once
		''' because a reload was already running.
		''' </summary>
		Friend Function RefreshIfNeeded() As Boolean
			If IsNeedsRefresh Then
				ReloadMetadata()
				Return True
			End If
			Return False
		End Function

		Private Property Metadata() As Hashtable
			Get
				Return _viewMap
			End Get
			Set(ByVal Value As Hashtable)
				_viewMap = Value
			End Set
		End Property

		<Obsolete("This method will be removed from future versions.  Use IsNeedsRefresh = True instead.", False)>
		Friend Sub MarkNeedsRefresh()
			IsNeedsRefresh = True
		End Sub

		''' <summary>
		''' An empty list does nothing; a Nothing list throws on Count.
		''' </summary>
		Friend Sub ApplicationName(ByVal newSpecTables As ArrayList)

			If newSpecTables.Count > 0 Then
				ApplyAll(newSpecTables)
			End If

		End Sub

		''' <summary>
		''' Takes the first connection whose name matches after InvariantUCase; with no match, the
		''' server and database stay empty strings and the data source is keyed on those.
		''' databaseName is passed on as the table name.
		''' </summary>
		Friend Function GetDataSource(ByVal databaseName As String, ByVal databaseConnectionName As String) As DesignerOptions

			Dim databaseServer As String = ""
			Dim databaseNameString As String = ""
			Dim connections As New DatabaseConnectionManager

			Dim conn As BaseClasses.Configuration.DatabaseConnection
			For Each conn In connections.GetConnections()
				If BaseClasses.Utils.StringUtils.InvariantUCase(conn.ConnectionName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(databaseConnectionName)) Then
					databaseServer = conn.DatabaseServer
					databaseNameString = conn.DatabaseName
					Exit For
				End If
			Next conn

			Return GetDataSourceForServer(databaseServer, databaseNameString, databaseName)

		End Function

		''' <summary>
		''' Goes straight to SchemaLookup each time and caches nothing, so repeated calls read the
		''' schema again.
		''' </summary>
		Friend Function LoadTable(ByVal databaseName As String, ByVal connectionName As String) As TableDefinition2

			Dim databaseSchema As TableDefinition2 = Nothing
			databaseSchema = SchemaLookup.CreateSchemaLookup(Nothing, connectionName, databaseName, False)
			Return databaseSchema

		End Function

		''' <summary>
		''' Joins the two parts with "~", so ("Main", "Orders") gives "Main~Orders"; the default
		''' Hashtable compares these keys with case.
		''' </summary>
		Private Function GetDatabaseKey(ByVal databaseServer As String, ByVal databaseName As String) As String
			Return databaseServer & "~" & databaseName
		End Function

		''' <summary>
		''' A missing key gives Nothing from the Hashtable indexer, which GetView treats as a cache
		''' miss.
		''' </summary>
		Private Function GetDatabaseCache(ByVal databaseServer As String, ByVal databaseName As String) As ColumnDefinition
			Dim key As String = GetDatabaseKey(databaseServer, databaseName)
			Return CType(_viewCacheTable(key), ColumnDefinition)
		End Function

		''' <summary>
		''' The first value stored under a key is kept; a later one for the same key is ignored.
		''' </summary>
		Private Sub SetDatabaseCache(ByVal databaseServer As String, ByVal databaseName As String, ByVal db As ColumnDefinition)
			Dim key As String = GetDatabaseKey(databaseServer, databaseName)
			If Not _viewCacheTable.Contains(key) Then
				_viewCacheTable.Add(key, db)
			End If
		End Sub

		Private Sub ClearDatabaseCache()
			_viewCacheTable.Clear()
		End Sub

		''' <summary>
		''' Checks whether tableName is among the connection store's tables. Any exception gives
		''' False, including the null reference when no connection of that name exists and
		''' GetOrCreateSchemaStore returns Nothing.
		''' </summary>
		Friend Function ContainsColumn(ByVal dbName As String, ByVal tableName As String) As Boolean
			Try
				Dim db As TableDefinition2 = GetOrCreateSchemaStore(dbName)
				Dim tables As ArrayList = db.GetTables()
				Dim t As String
				For Each t In tables
					If t = tableName Then
						Return True
					End If
				Next t
				Return False

			Catch ex As Exception
				Return False
			End Try
		End Function

		''' <summary>
		''' Missing or empty arguments return Nothing before any refresh or lookup. A view is cached
		''' only when GetColumn finds it, so a miss is looked up again on every call.
		''' </summary>
		Friend Function GetView(ByVal databaseConnectionName As String, ByVal tableName As String) As ColumnDefinition

			If IsNothing(databaseConnectionName) OrElse databaseConnectionName.Length = 0 Then Return Nothing
			If IsNothing(tableName) OrElse tableName.Length = 0 Then Return Nothing

			If Not DesignerCache.ComponentDefinitionCachingEnabled Then _
					RefreshIfNeeded()

			Dim foundIt As ColumnDefinition = GetDatabaseCache(databaseConnectionName, tableName)
			If IsNothing(foundIt) Then

				Dim v As TableDefinition2 = GetOrCreateSchemaStore(databaseConnectionName)
				If Not IsNothing(v) Then

					foundIt = v.GetColumn(tableName)

					If Not IsNothing(foundIt) Then
						SetDatabaseCache(databaseConnectionName, tableName, foundIt)
					End If

					Return foundIt
				End If

				Return foundIt

			Else
				Return foundIt
			End If

		End Function

		Private Function GetSchemaStore(ByVal dbName As String) As TableDefinition2
			Return CType(_tableCacheTable(dbName), TableDefinition2)
		End Function

		Private Sub SetOrAddSchemaStore(ByVal dbName As String, ByVal val As TableDefinition2)
			If Not _tableCacheTable.Contains(dbName) Then
				_tableCacheTable.Add(dbName, val)
			End If

		End Sub

		''' <summary>
		''' Views are cleared together with stores, because each cached view was read from a store.
		''' </summary>
		Private Sub ClearSchemaStore()
			ClearDatabaseCache()
			_tableCacheTable.Clear()
		End Sub

		''' <summary>
		''' Unlike GetDataSource, the loop has no early exit, so the last connection with a matching
		''' name supplies the server and database. databaseName is again passed on as the table
		''' name.
		''' </summary>
		Friend Function FindTable(ByVal databaseName As String, ByVal databaseConnectionName As String) As TableDefinition2

			If Not DesignerCache.ComponentDefinitionCachingEnabled Then _
					RefreshIfNeeded()

			Dim databaseServer As String = ""
			Dim databaseNameString As String = ""
			Dim connections As New DatabaseConnectionManager
			Dim conn As BaseClasses.Configuration.DatabaseConnection
			For Each conn In connections.GetConnections()

				If conn.ConnectionName.ToUpper(CultureInfo.InvariantCulture).Equals(databaseConnectionName.ToUpper(CultureInfo.InvariantCulture)) Then
					databaseServer = conn.DatabaseServer
					databaseNameString = conn.DatabaseName
				End If

			Next conn

			Return FindTableForServer(databaseServer, databaseNameString, databaseName)

		End Function

		''' <summary>
		''' All entries are queued before any is applied. If an element is not a TableEntry, the
		''' cast fails and the entries already queued stay in ChangeQueue until the next
		''' ProcessUpdateQueue.
		''' </summary>
		Friend Sub ApplyAll(ByVal newSpecTables As ArrayList)

			Dim newTable As TableEntry

			For Each newTable In newSpecTables
				AddToUpdateQueue(newTable)

			Next newTable

			ProcessUpdateQueue()

		End Sub

		''' <summary>
		''' With a connection, tableName is not passed on and the lookup uses the connection object;
		''' without one, both names go to SchemaLookup. Nothing is cached.
		''' </summary>
		Friend Shared Function CreateTable(ByVal databaseName As String, ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection, Optional ByVal getIndexInfo As Boolean = False) As TableDefinition2
			If connection Is Nothing Then
				Return SchemaLookup.CreateSchemaLookup(Nothing, databaseName, tableName, getIndexInfo)
			Else
				Return SchemaLookup.CreateSchemaLookup(Nothing, databaseName, connection, getIndexInfo)
			End If

		End Function

		''' <summary>
		''' Same choice as CreateTable, with databaseServer also passed to SchemaLookup.
		''' </summary>
		Friend Shared Function CreateTableForServer(ByVal databaseName As String, ByVal databaseServer As String, ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection, Optional ByVal getIndexInfo As Boolean = False) As TableDefinition2
			If connection Is Nothing Then
				Return SchemaLookup.CreateSchemaLookup(databaseServer, databaseName, tableName, getIndexInfo)
			Else
				Return SchemaLookup.CreateSchemaLookup(databaseServer, databaseName, connection, getIndexInfo)
			End If

		End Function


		''' <summary>
		''' For "[dbo].[Orders]", "].[" is found at index 4, so Substring(1, 3) gives "dbo". Text
		''' without "].[" gives a negative length and throws.
		''' </summary>
		Friend Shared Function ExtractSchema(ByVal tableHash As String) As String
			Return tableHash.Substring(1, tableHash.IndexOf("].[") - 1)
		End Function

		''' <summary>
		''' For "[dbo].[Orders]", the text after index 4 + 3 is "Orders]"; dropping the last
		''' character gives "Orders".
		''' </summary>
		Friend Shared Function ExtractObjectName(ByVal tableHash As String) As String
			Dim stmp As String = tableHash.Substring(tableHash.IndexOf("].[") + 3)
			Return stmp.Substring(0, stmp.Length - 1)
		End Function

		Friend Shared Function ExtractOwner(ByVal columnHash As String) As String
			Return columnHash.Substring(1, columnHash.IndexOf("].[") - 1)
		End Function

		''' <summary>
		''' For "[dbo].[Orders].[Id]", the rest after the first separator is "[Orders].[Id]", whose
		''' "].[" is at index 7, giving "Orders". A two-part name has no second separator and
		''' returns "".
		''' </summary>
		Friend Shared Function ExtractChildName(ByVal columnHash As String) As String
			Dim stmp As String = columnHash.Substring(columnHash.IndexOf("].[") + 2)
			Dim databaseTable As String = ""
			Dim databaseTablePosition As Integer = stmp.IndexOf("].[")
			If databaseTablePosition > 0 Then databaseTable = stmp.Substring(1, databaseTablePosition - 1)
			Return databaseTable
		End Function

		''' <summary>
		''' Three parts: "[dbo].[Orders].[Id]" gives "[Orders].[Id]", then the text after index 7 +
		''' 3 is "Id]", which trims to "Id". Two parts: "[Orders].[Id]" leaves "[Id]", and both
		''' brackets are trimmed to give "Id".
		''' </summary>
		Friend Shared Function ExtractTrailingName(ByVal columnHash As String) As String
			Dim stmp As String
			Dim databaseColumn As String
			Dim databaseTablePosition As Integer
			Dim stmp2 As String = columnHash.Substring(columnHash.IndexOf("].[") + 2)

			stmp = stmp2
			databaseTablePosition = stmp2.IndexOf("].[")
			If databaseTablePosition > 0 Then
				stmp = stmp2.Substring(databaseTablePosition + 3)
				databaseColumn = stmp.Substring(0, stmp.Length - 1)
			Else
				databaseColumn = stmp.Substring(1, stmp.Length - 2)
			End If

			'return the column name to the calling routine
			Return databaseColumn
		End Function


		''' <summary>
		''' Builds text such as "[DBO]-[SALES]-[ORDERS]" from the InvariantUCase forms and returns
		''' its Integer hash. The maps key on this number, not on the text.
		''' </summary>
		Friend Shared Function ComputeKeyHash(ByVal databaseOwner As String, ByVal databaseName As String, ByVal databaseTable As String) As Integer
			Dim metadataKey(6) As String
			metadataKey(0) = "["
			metadataKey(1) = BaseClasses.Utils.StringUtils.InvariantUCase(databaseOwner)
			metadataKey(2) = "]-["
			metadataKey(3) = BaseClasses.Utils.StringUtils.InvariantUCase(databaseName)
			metadataKey(4) = "]-["
			metadataKey(5) = BaseClasses.Utils.StringUtils.InvariantUCase(databaseTable)
			metadataKey(6) = "]"

			Return String.Concat(metadataKey).GetHashCode
		End Function


		''' <summary>
		''' Shared start of every constructor. An existing application is marked for a refresh so
		''' its definitions are read on first use; a new one has nothing to read yet.
		''' </summary>
		Private Sub initMe(ByVal applicationName As String, ByVal reportStatus As FieldPropertiesForm.StatusReporter, Optional ByVal isNewApp As Boolean = False)
			_applicationName = applicationName
			_reporter = reportStatus
			_changeQueue = New Queue()
			_viewMap = New Hashtable()
			_needsRefresh = Not isNewApp
		End Sub

		''' <summary>
		''' _objectMap is set when it is declared, and _viewMap and _changeQueue are set in initMe,
		''' so every instance has all three to clear.
		''' </summary>
		Friend Sub Dispose() Implements IDisposable.Dispose
			ClearSchemaStore()
			_objectMap.Clear()
			_viewMap.Clear()
			_changeQueue.Clear()
		End Sub

		''' <summary>
		''' Drops every cached definition, store and data source, so each is read again on its
		''' next use. A reload already running is not started twice.
		''' </summary>
		Private Sub ReloadMetadata()
			' Guards against re-entry, for example when the reporter's callback leads back into a
			' read.
			If IsRefreshing Then Return
			IsRefreshing = True
			Try
				If Not IsNothing(Reporter) Then Reporter.Invoke("Reloading the table definitions of " & Path)
				ClearSchemaStore()
				ObjectMap.Clear()
				Metadata.Clear()
				' This is reached only after every clear succeeds, so a failed clear leaves the
				' refresh pending for the next read.
				IsNeedsRefresh = False
			Finally
				' Finally resets the guard even when a clear throws, so later reloads are not
				' blocked.
				IsRefreshing = False
			End Try
		End Sub

		''' <summary>
		''' The data source of a table on a server's database, one per server, database and table
		''' (names compared without case): the same instance is returned until the next reload.
		''' </summary>
		Friend Function GetDataSourceForServer(ByVal databaseServer As String, ByVal databaseName As String, ByVal tableName As String) As DesignerOptions
			' All three names go through ComputeKeyHash, so the same names in a different case map
			' to one entry.
			Dim key As Integer = ComputeKeyHash(databaseServer, databaseName, tableName)
			Dim source As DesignerOptions = CType(Metadata(key), DesignerOptions)
			If IsNothing(source) Then
				source = New DesignerOptions()
				source.ServerName = databaseServer
				source.DatabaseName = databaseName
				source.TableName = tableName
				Metadata(key) = source
			End If
			Return source
		End Function

		''' <summary>
		''' The schema store of a connection, made over the connection of that name on first use
		''' and kept until ClearSchemaStore.
		''' </summary>
		Private Function GetOrCreateSchemaStore(ByVal dbName As String) As TableDefinition2
			Dim store As TableDefinition2 = GetSchemaStore(dbName)
			If IsNothing(store) Then
				Dim connection As BaseClasses.Configuration.DatabaseConnection = New DatabaseConnectionManager().GetConnection(dbName)
				' Nothing is cached when there is no connection, so a connection added later is
				' picked up on the next call.
				If IsNothing(connection) Then Return Nothing
				store = New TableDefinition2()
				store.Connection = connection
				SetOrAddSchemaStore(dbName, store)
			End If
			Return store
		End Function

		''' <summary>
		''' The table as the database on that server describes it, read once per server, database
		''' and table and kept until the next reload; Nothing when no connection reaches that
		''' database or the table cannot be read.
		''' </summary>
		Friend Function FindTableForServer(ByVal databaseServer As String, ByVal databaseName As String, ByVal tableName As String) As TableDefinition2
			Dim key As Integer = ComputeKeyHash(databaseServer, databaseName, tableName)
			Dim table As TableDefinition2 = CType(ObjectMap(key), TableDefinition2)
			If Not IsNothing(table) Then Return table

			Dim conn As BaseClasses.Configuration.DatabaseConnection
			For Each conn In New DatabaseConnectionManager().GetConnections()
				' The first connection whose server and database match, ignoring case, is used. A
				' Nothing result is returned without being cached, so it is looked up again next
				' time.
				If String.Equals(conn.DatabaseServer, databaseServer, StringComparison.OrdinalIgnoreCase) AndAlso _
				   String.Equals(conn.DatabaseName, databaseName, StringComparison.OrdinalIgnoreCase) Then
					table = SchemaLookup.CreateSchemaLookup(tableName, conn.ConnectionName, conn)
					If Not IsNothing(table) Then ObjectMap(key) = table
					Return table
				End If
			Next conn
			Return Nothing
		End Function

		''' <summary>
		''' The application's own definition of the table (its table file), read once and kept
		''' until the next reload; Nothing when the application has no file for it.
		''' </summary>
		Friend Function GetTable(ByVal tableName As String) As TableDefinition2
			If Not DesignerCache.ComponentDefinitionCachingEnabled Then RefreshIfNeeded()
			' These String keys share ObjectMap with the Integer keys from FindTableForServer; the
			' two key types never compare equal.
			Dim key As String = BaseClasses.Utils.StringUtils.InvariantUCase(tableName)
			Dim table As TableDefinition2 = CType(ObjectMap(key), TableDefinition2)
			If IsNothing(table) Then
				table = DesignerContext.LoadApplicationDefinition(tableName, False)
				If Not IsNothing(table) Then ObjectMap(key) = table
			End If
			Return table
		End Function

		''' <summary>
		''' An entry has no effect until ProcessUpdateQueue dequeues it.
		''' </summary>
		Private Sub AddToUpdateQueue(ByVal entry As TableEntry)
			ChangeQueue.Enqueue(entry)
		End Sub

		''' <summary>
		''' Applies the queued entries in order: an entry to remove drops the store of that name
		''' (and every cached view, which may come from it); any other one gets its store made over
		''' the entry's connection when it has none.
		''' </summary>
		Private Sub ProcessUpdateQueue()
			While ChangeQueue.Count > 0
				Dim entry As TableEntry = CType(ChangeQueue.Dequeue(), TableEntry)
				If entry.ToRemove Then
					' Removing a name that has no store is a no-op for Hashtable.Remove.
					_tableCacheTable.Remove(entry.Name)
					ClearDatabaseCache()
				ElseIf IsNothing(GetSchemaStore(entry.Name)) Then
					Dim store As New TableDefinition2()
					store.Connection = entry.Connection
					SetOrAddSchemaStore(entry.Name, store)
				End If
			End While
		End Sub

		Friend _reporter As FieldPropertiesForm.StatusReporter
		Friend _projectInfo As BuildProgressForm.IncrementHandler
		Friend _applicationName As String

		Friend _tableIndex As SourceFile
		Friend _schemaInfo As RecordSetter
		Friend _connectionCache As ItemSetter
		''' <summary>
		''' Holds both database tables (Integer hash keys) and application tables (InvariantUCase
		''' name keys); 150 is only the starting capacity.
		''' </summary>
		Friend _objectMap As New Hashtable(150)
		Friend _changeQueue As Queue
		Friend _dirtyFlag As Boolean
		Friend _refreshing As Boolean = False
		Friend _needsRefresh As Boolean = False
		''' <summary>
		''' Data sources keyed by ComputeKeyHash; created in initMe.
		''' </summary>
		Friend _viewMap As Hashtable
		''' <summary>
		''' Column views keyed by GetDatabaseKey over connection name and table name.
		''' </summary>
		Friend _viewCacheTable As New Hashtable()

		''' <summary>
		''' Connection stores keyed by the connection name as given, compared with case.
		''' </summary>
		Friend _tableCacheTable As New Hashtable()

	End Class

End Namespace
