Namespace Designer.SchemaManagement

    ''' <summary>
    ''' The tables of an application: the table definitions linked into it, and the tables read
    ''' (scanned) from its live databases.
    ''' </summary>
    Public Class SchemaManager

        Private ReadOnly _applicationName As String
        Private ReadOnly _linked As New ArrayList()
        Private ReadOnly _scanned As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Private _isNeedsRefresh As Boolean

        Friend Sub New()
        End Sub

        Friend Sub New(ByVal applicationName As String)
            _applicationName = applicationName
        End Sub

        ''' <summary>
        ''' Set when a table definition has changed; the next look-up of a scanned table reads
        ''' the database again.
        ''' </summary>
        Friend Property IsNeedsRefresh() As Boolean
            Get
                Return _isNeedsRefresh
            End Get
            Set(ByVal value As Boolean)
                _isNeedsRefresh = value
            End Set
        End Property

        Private Shared Function TableKey(ByVal server As String, ByVal database As String, ByVal tableName As String) As String
            Return server & "|" & database & "|" & tableName
        End Function

        Private Shared Function SameText(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function IsOn(ByVal definition As XmlTableDefinition, ByVal server As String, ByVal database As String) As Boolean
            Return definition.Connection IsNot Nothing AndAlso _
                   SameText(definition.Connection.DatabaseServer, server) AndAlso SameText(definition.Connection.DatabaseName, database)
        End Function

#Region "Reading the live database"

        ''' <summary>
        ''' Reads a table or view from the database into a table definition whose connection is
        ''' named connectionName. Nothing when the database has no such table or its server type
        ''' has no provider.
        ''' </summary>
        Friend Shared Function GetTableSchema(ByVal tableName As String, ByVal connectionName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection) As XmlTableDefinition
            Dim provider As SchemaProvider = SchemaProvider.ForConnection(connection)
            If provider Is Nothing Then Return Nothing
            Try
                provider.Initialize()
                Dim result As XmlTableDefinition = provider.Reader.ReadTableDefinition(tableName, connectionName)
                If result IsNot Nothing Then result.Connection = connection
                Return result
            Finally
                provider.Uninitialize()
            End Try
        End Function

        ''' <summary>Reads a table from the database and keeps it as a scanned table.</summary>
        Friend Function ScanTable(ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection) As TableSchemaManager
            Dim definition As XmlTableDefinition = GetTableSchema(tableName, connection.ConnectionName, connection)
            If definition Is Nothing Then Return Nothing
            Dim result As New TableSchemaManager(definition)
            _scanned(TableKey(connection.DatabaseServer, connection.DatabaseName, definition.TableName)) = result
            Return result
        End Function

        ''' <summary>The scanned table, or Nothing when it was not scanned (since the last refresh).</summary>
        Friend Function GetCachedTableSchemaManager(ByVal server As String, ByVal database As String, ByVal tableName As String) As TableSchemaManager
            If _isNeedsRefresh Then
                ClearScannedTables()
                _isNeedsRefresh = False
            End If
            Return CType(_scanned(TableKey(server, database, tableName)), TableSchemaManager)
        End Function

        ''' <summary>Forgets the scanned tables; a table scanned after this is read fresh, so a pending refresh is done.</summary>
        Friend Sub ClearScannedTables()
            _scanned.Clear()
            _isNeedsRefresh = False
        End Sub

        ''' <summary>
        ''' Every foreign key in the database that points at the table, each with its child
        ''' table (the linked definition where the table is linked, else as read from the database).
        ''' </summary>
        Friend Function GetTableAllForeignKeyReferences(ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection) As ForeignKey()
            Dim result As New ArrayList()
            Dim provider As SchemaProvider = SchemaProvider.ForConnection(connection)
            If provider Is Nothing Then Return New ForeignKey() {}
            Try
                provider.Initialize()
                For Each childName As String In provider.Reader.GetTableNames()
                    Dim child As XmlTableDefinition = GetCurrentlyLinkedTableDefinition(connection.DatabaseServer, connection.DatabaseName, childName)
                    If child Is Nothing Then
                        child = provider.Reader.ReadTableDefinition(childName, connection.ConnectionName)
                        child.Connection = connection
                    End If
                    AddReferences(result, child, tableName)
                Next
            Finally
                provider.Uninitialize()
            End Try
            Return CType(result.ToArray(GetType(ForeignKey)), ForeignKey())
        End Function

        Private Shared Sub AddReferences(ByVal result As ArrayList, ByVal child As XmlTableDefinition, ByVal parentTable As String)
            For Each keyType As ForeignKey.ForeignKeyType In New ForeignKey.ForeignKeyType() {ForeignKey.ForeignKeyType.Explicit, ForeignKey.ForeignKeyType.Implicit}
                For Each key As ForeignKey In child.GetForeignKeys(True, keyType)
                    If SameText(key.ParentTable, parentTable) Then result.Add(key)
                Next
            Next
        End Sub

#End Region

#Region "Linked table definitions"

        ''' <summary>Links a table definition into the application (replacing one of the same table).</summary>
        Friend Sub Link(ByVal definition As XmlTableDefinition)
            For Each existing As XmlTableDefinition In _linked.ToArray()
                If SameText(existing.TableName, definition.TableName) AndAlso _
                   (existing.Connection Is Nothing OrElse definition.Connection Is Nothing OrElse _
                    IsOn(existing, definition.Connection.DatabaseServer, definition.Connection.DatabaseName)) Then
                    _linked.Remove(existing)
                End If
            Next
            _linked.Add(definition)
        End Sub

        Friend Function GetCurrentlyLinkedTableDefinitions() As XmlTableDefinition()
            Return CType(_linked.ToArray(GetType(XmlTableDefinition)), XmlTableDefinition())
        End Function

        ''' <summary>The linked definition of the table (or query) of that name, or Nothing.</summary>
        Friend Function GetCurrentlyLinkedTableDefinition(ByVal tableName As String) As XmlTableDefinition
            For Each definition As XmlTableDefinition In _linked
                If SameText(definition.TableName, tableName) Then Return definition
            Next
            Return Nothing
        End Function

        ''' <summary>The linked definition of the table in that database, or Nothing.</summary>
        Friend Function GetCurrentlyLinkedTableDefinition(ByVal server As String, ByVal database As String, ByVal tableName As String) As XmlTableDefinition
            For Each definition As XmlTableDefinition In _linked
                If SameText(definition.TableName, tableName) AndAlso IsOn(definition, server, database) Then Return definition
            Next
            Return Nothing
        End Function

        ''' <summary>The column (by any of its names) of a linked table, or Nothing.</summary>
        Friend Function GetCurrentlyLinkedColumnDefinition(ByVal tableName As String, ByVal columnName As String) As ColumnDefinition
            Dim definition As XmlTableDefinition = GetCurrentlyLinkedTableDefinition(tableName)
            If definition Is Nothing Then Return Nothing
            Return definition.GetColumnByAnyName(columnName)
        End Function

        ''' <summary>The foreign keys of linked tables in that database that point at the table.</summary>
        Friend Function GetTableLinkedForeignKeyReferences(ByVal server As String, ByVal database As String, ByVal tableName As String) As ForeignKey()
            Dim result As New ArrayList()
            For Each child As XmlTableDefinition In _linked
                If IsOn(child, server, database) Then AddReferences(result, child, tableName)
            Next
            Return CType(result.ToArray(GetType(ForeignKey)), ForeignKey())
        End Function

#End Region

    End Class

    ''' <summary>A table as read from the database when it was scanned.</summary>
    Public Class TableSchemaManager

        Private ReadOnly _definition As XmlTableDefinition

        Friend Sub New(ByVal definition As XmlTableDefinition)
            _definition = definition
        End Sub

        Friend ReadOnly Property TableDefintionAccordingToSchema() As XmlTableDefinition
            Get
                Return _definition
            End Get
        End Property

    End Class

    ''' <summary>The schema manager the designer shares across its windows.</summary>
    Public Class Common

        Private Shared _schemaMgr As SchemaManager

        Friend Shared ReadOnly Property SchemaMgr() As SchemaManager
            Get
                If _schemaMgr Is Nothing Then _schemaMgr = New SchemaManager()
                Return _schemaMgr
            End Get
        End Property

        ''' <summary>
        ''' Starts the open application's schema manager: every table of its definition files is
        ''' linked, on the connection its definition names.
        ''' </summary>
        Friend Shared Sub LoadLinkedTables()
            _schemaMgr = New SchemaManager()
            Dim connections As New DatabaseConnectionManager()
            Try
                For Each definition As XmlTableDefinition In ApplicationFunctions.GetLinkedTables(True)
                    definition.Connection = connections.GetConnection(definition.ConnectionName)
                    _schemaMgr.Link(definition)
                Next
            Catch ex As Exception
                MessageHub.PostMessage(MessageHub.MessageLevel.Warning, "The table definitions of the application could not be read. " & ex.Message, MessageHub.MessagePriority.High, False)
            End Try
        End Sub

    End Class

    ''' <summary>A table the application wizard is to link (or update) in the application.</summary>
    Public Class TableToManage

        Private ReadOnly _tableName As String
        Private ReadOnly _connection As BaseClasses.Configuration.DatabaseConnection
        Private ReadOnly _isUnlink As Boolean

        Friend Sub New(ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection, ByVal isUnlink As Boolean)
            _tableName = tableName
            _connection = connection
            _isUnlink = isUnlink
        End Sub

        Friend ReadOnly Property TableName() As String
            Get
                Return _tableName
            End Get
        End Property

        Friend ReadOnly Property Connection() As BaseClasses.Configuration.DatabaseConnection
            Get
                Return _connection
            End Get
        End Property

    End Class

    Partial Public Class XmlTableDefinition

        Private _connection As BaseClasses.Configuration.DatabaseConnection

        ''' <summary>The database connection the table is read through (not kept in the XML).</summary>
        Friend Property Connection() As BaseClasses.Configuration.DatabaseConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As BaseClasses.Configuration.DatabaseConnection)
                _connection = value
            End Set
        End Property

    End Class

End Namespace
