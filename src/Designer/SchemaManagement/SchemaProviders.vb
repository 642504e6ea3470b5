Imports System.Data.Common
Imports System.Data.OracleClient
Imports MySql.Data.MySqlClient
Imports GalvaVik.Designer.Schema
Imports GalvaVik.Designer.SchemaManagement

Namespace Designer

    ''' <summary>
    ''' The schema of one database connection, read live: Initialize opens the connection,
    ''' Uninitialize closes it. One subclass per kind of database server.
    ''' </summary>
    Public MustInherit Class SchemaProvider
        Implements IRecordSource

        ''' <summary>
        ''' The configured connection; each subclass builds its ADO.NET connection from it in
        ''' CreateConnection, and ForConnection picks the subclass by its TypeOfServer.
        ''' </summary>
        Protected ReadOnly Connection As BaseClasses.Configuration.DatabaseConnection
        ''' <summary>
        ''' Fixed by the subclass constructor and handed to each SchemaReader that Initialize
        ''' builds, so the reader can choose its queries by server kind, as GetDatabaseNames does.
        ''' </summary>
        Private ReadOnly _kind As SchemaReader.DatabaseKind
        ''' <summary>
        ''' Set by Initialize and cleared by Uninitialize; IsInitialized and ConnectionOK look only
        ''' at this field, while Reader looks only at _reader.
        ''' </summary>
        Private _dbConnection As DbConnection
        Private _reader As SchemaReader

        Protected Sub New(ByVal connection As BaseClasses.Configuration.DatabaseConnection, ByVal kind As SchemaReader.DatabaseKind)
            Me.Connection = connection
            _kind = kind
        End Sub

        ''' <summary>A new, closed ADO.NET connection to the database.</summary>
        Protected MustOverride Function CreateConnection() As DbConnection

        ''' <summary>The provider for the connection's server type; Nothing for other types.</summary>
        Friend Shared Function ForConnection(ByVal connection As BaseClasses.Configuration.DatabaseConnection) As SchemaProvider
            ' An unlisted server type returns Nothing; GetTableSchema then returns Nothing and
            ' GetTableAllForeignKeyReferences returns an empty array, without opening anything.
            Select Case connection.TypeOfServer
                Case BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftSqlServer
                    Return New SqlServerProvider(connection)
                Case BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftAccess
                    Return New AccessProvider(connection)
                Case BaseClasses.Configuration.DatabaseConnection.ServerType.OracleServer
                    Return New OracleProvider(connection)
                Case BaseClasses.Configuration.DatabaseConnection.ServerType.MySqlServer
                    Return New MySqlProvider(connection)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>Reads the open connection; Initialize must have run.</summary>
        Friend ReadOnly Property Reader() As SchemaReader
            Get
                ' Throwing here means any use before Initialize or after Uninitialize fails at
                ' once; GetServerProductName, GetTable, GetRows, HasRows and IsEmpty all read
                ' through this property.
                If _reader Is Nothing Then Throw New InvalidOperationException("The schema provider is not initialized.")
                Return _reader
            End Get
        End Property

        ''' <summary>
        ''' The connection must be open before the reader is built over it. If Open throws,
        ''' _dbConnection is already set and _reader stays Nothing, so IsInitialized reports True
        ''' while Reader throws; the SchemaManager callers run Initialize inside Try and call
        ''' Uninitialize in Finally.
        ''' </summary>
        Friend Sub Initialize() Implements IRecordSource.Initialize
            _dbConnection = CreateConnection()
            _dbConnection.Open()
            _reader = New SchemaReader(_dbConnection, _kind)
        End Sub

        Friend Function IsInitialized() As Boolean Implements IRecordSource.IsInitialized
            Return _dbConnection IsNot Nothing
        End Function

        ''' <summary>
        ''' Can run when Initialize never ran or stopped partway, because of the Nothing check.
        ''' Clearing both fields makes Reader throw afterwards, and a later Initialize opens a fresh
        ''' connection.
        ''' </summary>
        Friend Sub Uninitialize() Implements IRecordSource.Uninitialize
            If _dbConnection IsNot Nothing Then
                _dbConnection.Dispose()
            End If
            _dbConnection = Nothing
            _reader = Nothing
        End Sub

        ''' <summary>True when the connection is open; else False, with the reason in message.</summary>
        Friend Function ConnectionOK(ByRef message As String) As Boolean Implements IRecordSource.ConnectionOK
            ' Tests the live State, not just whether a connection object exists, so a connection
            ' that failed to open or has since closed gives False. message is written only on the
            ' False path; on True the caller's value is left as it was.
            If _dbConnection IsNot Nothing AndAlso _dbConnection.State = ConnectionState.Open Then Return True
            message = "The connection to the database is not open."
            Return False
        End Function

        Friend Function GetServerProductName() As String Implements IRecordSource.GetServerProductName
            Return Reader.GetServerProductName()
        End Function

        ''' <summary>The tables and views (TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE).</summary>
        Friend Function GetTable() As DataTable Implements IRecordSource.GetTable
            Return Reader.GetTables()
        End Function

        ''' <summary>The names of the tables and views.</summary>
        Friend Function GetRows() As ArrayList Implements IRecordSource.GetRows
            Return Reader.GetTableNames()
        End Function

        ''' <summary>True when the database holds at least one table or view.</summary>
        Friend Function HasRows() As Boolean Implements IRecordSource.HasRows
            ' Every call runs the tables query again through the reader, so the answer reflects
            ' the database at that moment; IsEmpty is its exact opposite.
            Return Reader.GetTables().Rows.Count > 0
        End Function

        ''' <summary>True when the database holds no table or view.</summary>
        Friend Function IsEmpty() As Boolean Implements IRecordSource.IsEmpty
            Return Reader.GetTables().Rows.Count = 0
        End Function

    End Class

    ''' <summary>Microsoft SQL Server, through OLE DB.</summary>
    Public Class SqlServerProvider
        Inherits SchemaProvider

        Friend Sub New(ByVal connection As BaseClasses.Configuration.DatabaseConnection)
            MyBase.New(connection, SchemaReader.DatabaseKind.SqlServer)
        End Sub

        ''' <summary>
        ''' Builds the same OLE DB connection as AccessProvider; only the DatabaseKind given to the
        ''' base constructor differs, and that kind decides which queries the reader runs.
        ''' </summary>
        Protected Overrides Function CreateConnection() As DbConnection
            Return New OleDb.OleDbConnection(Connection.ToOleDBConnectionString())
        End Function

    End Class

    ''' <summary>A Microsoft Access file, through OLE DB.</summary>
    Public Class AccessProvider
        Inherits SchemaProvider

        Friend Sub New(ByVal connection As BaseClasses.Configuration.DatabaseConnection)
            MyBase.New(connection, SchemaReader.DatabaseKind.Access)
        End Sub

        Protected Overrides Function CreateConnection() As DbConnection
            Return New OleDb.OleDbConnection(Connection.ToOleDBConnectionString())
        End Function

    End Class

    ''' <summary>Oracle, through System.Data.OracleClient.</summary>
    Public Class OracleProvider
        Inherits SchemaProvider

        Friend Sub New(ByVal connection As BaseClasses.Configuration.DatabaseConnection)
            MyBase.New(connection, SchemaReader.DatabaseKind.Oracle)
        End Sub

        ''' <summary>
        ''' Uses the general connection-string builder with the Oracle type, unlike the OLE DB
        ''' string used for SQL Server and Access; the second argument is passed as False here, as
        ''' in MySqlProvider.
        ''' </summary>
        Protected Overrides Function CreateConnection() As DbConnection
            Return New OracleConnection(Connection.ToConnectionString(BaseClasses.Configuration.DatabaseConnection.ConnectionType.Oracle, False))
        End Function

    End Class

    ''' <summary>MySQL (and MariaDB), through MySql.Data.</summary>
    Public Class MySqlProvider
        Inherits SchemaProvider

        Friend Sub New(ByVal connection As BaseClasses.Configuration.DatabaseConnection)
            MyBase.New(connection, SchemaReader.DatabaseKind.MySql)
        End Sub

        ''' <summary>
        ''' Same pattern as OracleProvider with the MySql connection type; MySqlConnection comes
        ''' from the MySql.Data library imported at the top of the file.
        ''' </summary>
        Protected Overrides Function CreateConnection() As DbConnection
            Return New MySqlConnection(Connection.ToConnectionString(BaseClasses.Configuration.DatabaseConnection.ConnectionType.MySql, False))
        End Function

    End Class

End Namespace
