' Answers questions about configured database connections: whether one opens, whether it holds
' tables, and what its tables and columns are. Connections are found by name through
' DatabaseConnectionManager, and the name-based methods forward to connection-based counterparts.
' VerifyConnection is the gate for most reads: it opens and closes a real connection and records
' the outcome in the shared ConnectionCache, keyed by a string built from the connection's
' settings. Each schema read uses a reader chosen by server type and releases it in a Finally
' block once it has been initialized.
Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Data.OracleClient
Imports BaseClasses
Imports BaseClasses.Utils
Imports MySql.Data.MySqlClient
Imports GalvaVik.Designer.Schema

Namespace Designer


    Partial Friend Class SchemaLookup


        ' These are used to cache up-to-date information about database
        ' connections. You can call the ClearCache() method any time you think that the
        ' underlying information might have changed.
        Friend Shared ConnectionCache As Collections.Hashtable = New Collections.Hashtable(100)
        ''' <summary>
        ''' System database and schema names, each wrapped in square brackets and run together in
        ''' one string; exposed through SystemSchemaNames.
        ''' </summary>
        Friend Shared SystemDatabaseNameList As String = "[master][model][msdb][mssqlweb][tempdb][sys][system][ctxsys][mdsys][olapsys][ordsys][wksys][wmsys][outln][xdb][information_schema][mysql]"


        ''' <summary>
        ''' Picks the schema reader for SQL Server, Access, Oracle or MySQL. Any other server type
        ''' yields Nothing, which CanConnect treats as success and the other schema reads treat as
        ''' failure.
        ''' </summary>
        Private Shared Function GetDatabaseSchemaFromDatabaseConnection(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As IRecordSource

            Dim schema As IRecordSource = Nothing
            If dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftSqlServer Then
                schema = New SqlServerProvider(dbConnection)
            ElseIf dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftAccess Then
                schema = New AccessProvider(dbConnection)
            ElseIf dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.OracleServer Then
                schema = New OracleProvider(dbConnection)
            ElseIf dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MySqlServer Then
                schema = New MySqlProvider(dbConnection)
            End If

            Return schema
        End Function

        Friend Shared ReadOnly Property SystemSchemaNames As String
            Get
                Return SystemDatabaseNameList
            End Get
        End Property
        ''' <summary>
        ''' An unknown name returns False, unlike the True that IsConnectionCached gives for a
        ''' connection that has never been verified.
        ''' </summary>
        Friend Shared Function IsConnectionCachedByName(ByVal dconnection As String) As Boolean

            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(dconnection)
            If IsNothing(connection) Then
                Return False
            End If

            Return IsConnectionCached(connection)

        End Function

        ''' <summary>
        ''' Returns the recorded verification result. It is True after a success and also when the
        ''' connection has never been verified, and False after a recorded failure or when the cache
        ''' is Nothing. A fresh connection therefore counts as usable until VerifyConnection has
        ''' tried it and failed.
        ''' </summary>
        Friend Shared Function IsConnectionCached(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As Boolean
            If IsNothing(ConnectionCache) Then
                Return False
            End If

            Dim id As String = GetDatabaseConnectionId(dbConnection)
            If IsNothing(ConnectionCache(id)) Then Return True
            Return CType(ConnectionCache(id), Boolean)
        End Function

        ''' <summary>
        ''' Builds the cache key from server, database, user, password and the integrated-security
        ''' flag, using empty text for any missing field. Example: server srv, database Sales, no
        ''' user or password and IntegratedSecurity False give srv::Sales::::::False. Connections
        ''' that agree in all five fields share one cache entry, and a Nothing connection throws.
        ''' </summary>
        Private Shared Function GetDatabaseConnectionId(ByVal connection As BaseClasses.Configuration.DatabaseConnection) As String

            If connection Is Nothing Then Throw New Exception("The database connection cannot be nothing.")
            Dim serverName As String = ""
            If (Not connection.DatabaseServer Is Nothing) Then
                serverName = connection.DatabaseServer
            End If
            Dim databaseName As String = ""
            If (Not connection.DatabaseName Is Nothing) Then
                databaseName = connection.DatabaseName
            End If

            Dim userName As String = ""
            If (Not connection.UserName Is Nothing) Then
                userName = connection.UserName
            End If
            Dim password As String = ""
            If (Not connection.Password Is Nothing) Then
                password = connection.Password
            End If

            Return serverName + "::" + databaseName + "::" + userName + "::" + password + "::" + connection.IntegratedSecurity.ToString

        End Function

        ''' <summary>
        ''' Forgets every recorded result, so each connection counts as unverified until it is tried
        ''' again.
        ''' </summary>
        Friend Shared Sub ClearCache()
            If IsNothing(ConnectionCache) Then
                Return
            End If

            ConnectionCache.Clear()
        End Sub

        ''' <summary>
        ''' View > Refresh: forgets what is known of every database connection, so each is opened
        ''' and read again on its next use.
        ''' </summary>
        Friend Shared Sub RefreshDatabaseConnections()
            ClearCache()
        End Sub

        ''' <summary>
        ''' Message is filled only when the caller passes a non-Nothing string, such as an empty
        ''' one; if it is left at its default, no text comes back. An unknown name is logged and
        ''' returns False.
        ''' </summary>
        Friend Shared Function VerifyConnectionByName(ByVal dconnection As String, Optional ByRef Message As String = Nothing, Optional ByRef mdbOnly As Boolean = False) As Boolean

            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager

            If IsNothing(connectionsList) Then
                DesignerUtilities.WriteEventLog("Missing Connection List", "Unable to get DatabaseConnectionList.", "SchemaLookup.VerifyConnection", Nothing, EventLogEntryType.Information)
                If Not IsNothing(Message) Then Message = "Unable to find database connection list."
                Return False
            End If

            connection = connectionsList.GetConnection(dconnection)

            If IsNothing(connection) Then
                DesignerUtilities.WriteEventLog("Missing Connection", "Unable to get connection for connection named " + dconnection, "SchemaLookup.VerifyConnection", Nothing, EventLogEntryType.Information)
                If Not IsNothing(Message) Then
                    Message = "Unable to find database connection named " + dconnection + "."
                End If
                Return False
            End If

            Return VerifyConnection(connection, Message, mdbOnly)

        End Function

        ''' <summary>
        ''' Opens and closes a real connection and returns whether that worked. Outside mdbOnly
        ''' mode, a non-Access connection with a recorded failure is refused at once, without a new
        ''' attempt, until ClearCache runs. Before the open the cache entry is set to False, so a
        ''' failed open stays recorded; after a success the entry becomes True.
        ''' </summary>
        Friend Shared Function VerifyConnection(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, Optional ByRef Message As String = Nothing, Optional ByRef mdbOnly As Boolean = False) As Boolean

            If IsNothing(dbConnection) Then
                DesignerUtilities.WriteEventLog("Missing Connection", "Missing connection passed in.", "SchemaLookup.VerifyConnection", Nothing, EventLogEntryType.Information)
                If Not IsNothing(Message) Then Message = "Unable to find database connection."
                Return False
            End If

            Dim id As String = GetDatabaseConnectionId(dbConnection)
            Dim wasSuccessful As Boolean = False
            Dim wasNotVerified As Boolean = False

            ' wasNotVerified marks a connection with no cache entry; otherwise wasSuccessful keeps
            ' its last recorded result for the check after the open.
            If IsNothing(ConnectionCache(id)) Then
                wasNotVerified = True
            Else
                wasSuccessful = CType(ConnectionCache(id), Boolean)
            End If

            Try
                ' A Message supplied by the caller starts empty, so a success returns empty text.
                If Not IsNothing(Message) Then
                    Message = ""
                End If

                ' This throw lands in the Catch below, which builds the server-specific message
                ' and returns False.
                If mdbOnly = False Then
                    If dbConnection.TypeOfServer <> BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftAccess Then
                        If Not IsConnectionCached(dbConnection) Then
                            Throw New Exception("Unable to connect to database.")
                        End If
                    End If
                End If

                ' check Access db exists 
                ' because OleDbConnection.Open
                ' create the file if it doesn't exist
                If dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftAccess Then
                    ' This early return skips the cache, so a missing Access file records no
                    ' result, and Message is assigned whether or not the caller asked for it.
                    If Not File.Exists(dbConnection.DatabaseServer) Then
                        Message = "Unable to connect to database " & dbConnection.DatabaseServer & ".  The file does not exist.  If the file has been renamed or moved, please update the location of the file in the Database Server step of the Application Wizard."
                        Return False
                    End If
                    ' The connection's Mode is chosen from the file's read-only attribute, and the
                    ' chosen value stays on the connection object that was passed in.
                    Dim attrib As FileAttributes = File.GetAttributes(dbConnection.DatabaseServer)
                    If (attrib And FileAttributes.ReadOnly) <> 0 Then ' file is read only 
                        dbConnection.Mode = "1"
                    Else
                        dbConnection.Mode = "16"
                    End If
                End If

                ' Marked as failed before the attempt, so an open that throws leaves False in the
                ' cache for later calls.
                If (Not IsNothing(ConnectionCache)) Then
                    ConnectionCache(id) = False
                End If

                ' MySQL and Oracle use their own client classes; every other type, including SQL
                ' Server and Access, opens through OLE DB.
                If dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MySqlServer Then
                    Dim cnxString As String = dbConnection.ToConnectionString(BaseClasses.Configuration.DatabaseConnection.ConnectionType.MySql, False)
                    Dim mySqlConn As MySqlConnection
                    mySqlConn = New MySqlConnection(cnxString)

                    mySqlConn.Open()
                    mySqlConn.Close()

                Else
                    If dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.OracleServer Then
                        Dim cnxString As String = dbConnection.ToConnectionString(BaseClasses.Configuration.DatabaseConnection.ConnectionType.Oracle, False)
                        Dim oracleConn As OracleConnection = New OracleConnection(cnxString)

                        oracleConn.Open()
                        oracleConn.Close()

                    Else
                        Dim connectionString As String = dbConnection.ToOleDBConnectionString()
                        Dim connection As OleDb.OleDbConnection = New OleDb.OleDbConnection(connectionString)

                        connection.Open()
                        connection.Close()
                    End If
                End If
            Catch ex As Exception
                ' Explanatory text is built only for a caller that supplied Message.
                If Not IsNothing(Message) Then
                    If dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftSqlServer Then
                        ' Without a database name, the text refers to the server alone and adds a
                        ' note about the user's default database.
                        If dbConnection.DatabaseName Is Nothing OrElse dbConnection.DatabaseName.Trim() = "" Then
                            Message = "Unable to connect to " & dbConnection.DatabaseServer & " server.  Error: " & ex.Message & ControlChars.NewLine & ControlChars.NewLine & "Please make sure your database is running and your database account is still valid.  In addition, make sure that the database user has access to its default database.  Also, the Microsoft SQL Server name could either be " & dbConnection.DatabaseServer & " or " & dbConnection.DatabaseServer & "\[instance name]."
                        Else
                            Message = "Unable to connect to " & dbConnection.DatabaseName & " database on " & dbConnection.DatabaseServer & " server.  Error: " & ex.Message & ControlChars.NewLine & ControlChars.NewLine & "Please make sure your database is running and your database account is still valid.  Also, the Microsoft SQL Server name could either be " & dbConnection.DatabaseServer & " or " & dbConnection.DatabaseServer & "\[instance name]."
                        End If
                    ElseIf dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftAccess Then
                        Message = "Unable to connect to " & dbConnection.DatabaseServer & " server.  Error: " & ex.Message
                        ' The exact provider-not-registered text is matched in order to append a
                        ' driver hint.
                        If ex.Message.Equals("The 'Microsoft.ACE.OLEDB.12.0' provider is not registered on the local machine.") Then
                            Message += "  Please download and install 2007 Office System Driver."
                        End If
                    ElseIf dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.OracleServer Then
                        Message = "Unable to connect to " & dbConnection.DatabaseServer & " server.  Error: " & ex.Message
                        ' A BadImageFormatException on the exception or its direct inner exception
                        ' adds the hint about 32-bit and 64-bit Oracle clients.
                        If GetType(System.BadImageFormatException) Is ex.GetType _
                            OrElse (Not IsNothing(ex.InnerException) AndAlso GetType(System.BadImageFormatException) Is ex.InnerException.GetType()) Then
                            Message += " Or when running in 32 bit mode with only the 64 bit components installed."
                            Message += " It appears that the correct Oracle components are not loaded on this machine."
                            Message += " GalvaVik Designer supports only 32 bit Oracle Clients, and does not run with 64 bit Oracle Clients."
                        End If
                    ElseIf dbConnection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MySqlServer Then
                        Message = "Unable to connect to " & dbConnection.DatabaseServer & " server.  Error: " & ex.Message
                    End If
                End If
                Return False
            End Try

            ' A success after a recorded failure clears the whole cache, not just this entry. That
            ' happens only for Access or in mdbOnly mode, because any other recorded failure was
            ' refused above. Example: when an Access file that failed before now opens, the
            ' entries of every other connection are dropped too.
            If wasNotVerified = False Then
                If wasSuccessful = False Then
                    ClearCache()
                End If
            End If

            ' Set after any ClearCache, so this connection's success survives it.
            If Not IsNothing(ConnectionCache) Then
                ConnectionCache(id) = True
            End If


            Return True

        End Function

        Friend Shared Function VerifyNamedConnection(ByVal dconnection As String, Optional ByRef Message As String = Nothing) As Boolean

            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(dconnection)
            ' An unknown name passes Nothing to VerifyConnection, which returns False.
            Return (VerifyConnection(connection, Message, False))

        End Function

        ''' <summary>
        ''' Checks the connection through the schema reader rather than VerifyConnection, so the
        ''' cache is neither read nor written. A server type without a reader returns True, and an
        ''' exception from initializing or checking returns False. The Finally block runs after the
        ''' return value has been taken.
        ''' </summary>
        Friend Shared Function CanConnect(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, Optional ByRef Message As String = Nothing) As Boolean

            ' Get the schema representation from the database itself.
            Dim schema As IRecordSource = GetDatabaseSchemaFromDatabaseConnection(dbConnection)

            If schema IsNot Nothing Then
                Try

                    schema.Initialize()

                    Return schema.ConnectionOK(Nothing)


                Catch
                    ' a failed initialization or check means no usable connection
                    Return False
                Finally
                    If schema.IsInitialized() Then
                        schema.Uninitialize()
                    End If
                End Try
            End If

            Return True

        End Function


        ''' <summary>
        ''' Returns True only for a SQL Server connection whose reported product name, with spaces
        ''' removed and upper-cased, contains MICROSOFTSQLSERVER20. A name where "Microsoft SQL
        ''' Server" is followed by a number starting with 20 passes, while the bare name does not.
        ''' No verification runs first, and any failure to read the name gives False.
        ''' </summary>
        Friend Shared Function IsSqlServerDatabase(ByVal connection As BaseClasses.Configuration.DatabaseConnection) As Boolean
            If connection.TypeOfServer <> BaseClasses.Configuration.DatabaseConnection.ServerType.MicrosoftSqlServer Then
                Return False
            End If

            Dim productName As String = Nothing

            ' Connect to the database
            Dim schema As IRecordSource = GetDatabaseSchemaFromDatabaseConnection(connection)

            If schema IsNot Nothing Then
                Try
                    schema.Initialize()
                    productName = schema.GetServerProductName()
                Catch
                    ' OK, assume some news is bad news
                    Return False
                Finally
                    If schema.IsInitialized() Then
                        schema.Uninitialize()
                    End If
                End Try
            Else
                Return False
            End If

            If IsNothing(productName) Then
                Return False
            Else
                Dim cleanProductName As String = StringUtils.InvariantUCase(productName.Replace(" ", ""))
                If cleanProductName.IndexOf(StringUtils.InvariantUCase("MicrosoftSQLServer20")) >= 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function


        ''' <summary>
        ''' An unknown name passes Nothing on, which fails verification and returns Nothing.
        ''' </summary>
        Friend Shared Function GetTableNamesByName(ByVal connectionName As String) As ArrayList
            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(connectionName)
            Return (GetTableNames(connection))
        End Function

        ''' <summary>
        ''' Returns the reader's GetRows list after a successful verification. It returns Nothing
        ''' when verification fails, when the server type has no reader, or when the read throws.
        ''' </summary>
        Friend Shared Function GetTableNames(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As ArrayList
            If VerifyConnection(dbConnection, Nothing, False) = False Then
                Return Nothing
            End If

            ' Connect to the database
            Dim schema As IRecordSource = GetDatabaseSchemaFromDatabaseConnection(dbConnection)

            If schema IsNot Nothing Then

                Try
                    schema.Initialize()
                    Return schema.GetRows()
                Catch
                    Return Nothing
                Finally
                    If schema.IsInitialized() Then
                        schema.Uninitialize()
                    End If
                End Try
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Always verifies first, unlike a direct GetSchemaTable call with mVerify set to False.
        ''' </summary>
        Friend Shared Function GetSchemaTableByName(ByVal dconnection As String) As DataTable
            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(dconnection)
            Return (GetSchemaTable(connection, True))
        End Function

        ''' <summary>
        ''' mVerify False skips VerifyConnection and its cache update. The result is Nothing for an
        ''' unsupported server type or any failure.
        ''' </summary>
        Friend Shared Function GetSchemaTable(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, Optional ByVal mVerify As Boolean = True) As DataTable
            ' Connect to the database
            If mVerify Then

                If VerifyConnection(dbConnection, Nothing, False) = False Then
                    Return Nothing
                End If

            End If

            Dim schema As IRecordSource = GetDatabaseSchemaFromDatabaseConnection(dbConnection)

            If schema IsNot Nothing Then

                Try
                    schema.Initialize()
                    Return schema.GetTable()
                Catch
                    Return Nothing
                Finally
                    If schema.IsInitialized() Then
                        schema.Uninitialize()
                    End If
                End Try
            End If
            Return Nothing


        End Function

        ''' <summary>
        ''' An unknown name reaches IsDatabaseReady as Nothing, which throws ArgumentNullException
        ''' before any table is loaded.
        ''' </summary>
        Friend Shared Function CreateSchemaLookup(ByVal mTableName As String, ByVal schemaName As String, ByVal mDatabaseName As String, Optional ByVal SkipSyncCheck As Boolean = False) As Schema.TableDefinition2
            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(mDatabaseName)

            Return (CreateSchemaLookup(mTableName, schemaName, connection, SkipSyncCheck))
        End Function

        Friend Shared Function CreateSchemaLookup(ByVal mTableName As String, ByVal schemaName As String, ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, Optional ByVal SkipSyncCheck As Boolean = False) As Schema.TableDefinition2
            ' IsDatabaseReady runs first and its answer is passed on; it verifies the connection
            ' and throws when the connection or its database name is missing.
            Return LoadTableDefinition(mTableName, schemaName, dbConnection, IsDatabaseReady(dbConnection), SkipSyncCheck)
        End Function

        ''' <summary>
        ''' The columns of the table as the database reports them, in their order; Nothing when the
        ''' connection fails verification, its server type has no schema reader, or the read fails.
        ''' </summary>
        Friend Shared Function GetColumns(ByVal tableName As String, ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As ColumnInfo()
            If VerifyConnection(dbConnection, Nothing, False) = False Then
                Return Nothing
            End If
            ' The column reader comes from SchemaProvider rather than the IRecordSource used
            ' elsewhere, and it is uninitialized in Finally once it has been initialized.
            Dim provider As SchemaProvider = SchemaProvider.ForConnection(dbConnection)
            If provider Is Nothing Then
                Return Nothing
            End If
            Try
                provider.Initialize()
                Dim columns As New ArrayList()
                ' Columns are read for the table under the owner that the reader reports.
                For Each row As DataRow In provider.Reader.GetColumns(tableName, provider.Reader.GetOwner()).Rows
                    Dim column As New ColumnInfo()
                    ' DisplayName starts out equal to the column name. A null COLUMN_NAME makes
                    ' CStr throw, and the whole call then returns Nothing.
                    column.ColumnName = CStr(row("COLUMN_NAME"))
                    column.DisplayName = column.ColumnName
                    columns.Add(column)
                Next
                ' Passing the element type gives a typed ColumnInfo array; a table that yields no
                ' rows gives an empty array.
                Return CType(columns.ToArray(GetType(ColumnInfo)), ColumnInfo())
            Catch
                Return Nothing
            Finally
                If provider.IsInitialized() Then
                    provider.Uninitialize()
                End If
            End Try
        End Function

        ''' <summary>
        ''' An unknown name passes Nothing on, which fails verification and returns Nothing.
        ''' </summary>
        Friend Shared Function GetColumnsByConnectionName(ByVal mTableName As String, ByVal dconnection As String) As ColumnInfo()

            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(dconnection)
            Return (GetColumns(mTableName, connection))

        End Function

        ''' <summary>
        ''' Returns the specific culture whose name equals the DesignerCulture session value. For
        ''' example, fr-FR returns that culture, while a neutral name such as fr or a missing
        ''' session value returns Nothing.
        ''' </summary>
        Friend Shared Function GetDesignerCulture() As System.Globalization.CultureInfo

            Dim allCultureInfos() As System.Globalization.CultureInfo = _
                System.Globalization.CultureInfo.GetCultures( _
                    System.Globalization.CultureTypes.SpecificCultures)

            Dim currentCultureString As String = _
                    CType(SessionState.Item("DesignerCulture"), String)

            Dim cultureInfo As System.Globalization.CultureInfo
            For Each cultureInfo In allCultureInfos
                Try
                    If (cultureInfo.Name = currentCultureString) Then
                        Return cultureInfo
                    End If
                Catch ex As Exception
                    ' treat as no culture found
                End Try
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' An unknown name reaches IsDatabaseReady as Nothing and throws.
        ''' </summary>
        Friend Shared Function IsDatabaseReadyByName(ByVal dconnection As String) As Boolean

            Dim connection As BaseClasses.Configuration.DatabaseConnection
            Dim connectionsList As DatabaseConnectionManager
            connectionsList = New DatabaseConnectionManager
            connection = connectionsList.GetConnection(dconnection)
            Return (IsDatabaseReady(connection))

        End Function

        ''' <summary>
        ''' Ready means the connection verifies and its schema reader reports rows. A missing
        ''' connection or a blank database name throws ArgumentNullException. Every failure after
        ''' that returns False, including an unsupported server type.
        ''' </summary>
        Friend Shared Function IsDatabaseReady(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As Boolean
            If dbConnection IsNot Nothing Then
                If dbConnection.DatabaseName IsNot Nothing AndAlso dbConnection.DatabaseName.Trim() <> "" Then
                    Try
                        Dim verified As Boolean = VerifyConnection(dbConnection, Nothing, False)
                        If verified Then
                            Dim schema As IRecordSource = GetDatabaseSchemaFromDatabaseConnection(dbConnection)
                            If schema IsNot Nothing Then
                                Try
                                    Dim result As Boolean = False
                                    schema.Initialize()
                                    result = schema.HasRows()
                                    Return result
                                Catch
                                    Return False
                                Finally
                                    If schema.IsInitialized() Then
                                        schema.Uninitialize()
                                    End If
                                End Try
                            End If
                            Return False
                        End If
                    Catch
                        Return False
                    End Try
                    Return False
                End If
            End If

            Throw New ArgumentNullException("connection.DatabaseName")
        End Function

        ''' <summary>
        ''' Works like IsDatabaseReady but without verification or a cache update: it asks the
        ''' reader whether the database is empty. A missing connection or a blank name throws in the
        ''' same way, and an unsupported type or any read failure returns False.
        ''' </summary>
        Friend Shared Function HasSchemaObjects(ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As Boolean
            If dbConnection IsNot Nothing Then
                If dbConnection.DatabaseName IsNot Nothing AndAlso dbConnection.DatabaseName.Trim() <> "" Then
                    Dim schema As IRecordSource = GetDatabaseSchemaFromDatabaseConnection(dbConnection)
                    If schema IsNot Nothing Then
                        Try
                            Dim result As Boolean = False
                            schema.Initialize()
                            result = Not schema.IsEmpty()
                            Return result
                        Catch
                            Return False
                        Finally
                            If schema.IsInitialized() Then
                                schema.Uninitialize()
                            End If
                        End Try
                    End If
                    Return False
                End If
            End If

            Throw New ArgumentNullException("dbConnection.DatabaseName")
        End Function

    End Class


End Namespace
