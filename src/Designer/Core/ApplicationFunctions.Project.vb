Imports System.IO

Namespace Designer

    Partial Friend Class ApplicationFunctions

        ''' <summary>The folder of the open application's business layer classes.</summary>
        Friend Shared Function GetBussinessLayerPath() As String
            Return DesignerUtilities.GetBusinessLayerPath("", "")
        End Function

        ''' <summary>The folder of the open application's data access classes.</summary>
        Friend Shared Function GetDataAccessPath() As String
            Return DesignerUtilities.GetDataAccessPath("", "")
        End Function

        ''' <summary>
        ''' Opens the application in the folder; False when it cannot be opened. The backup folder
        ''' belongs to the conversion of older applications, which runs before this.
        ''' </summary>
        Friend Shared Function OpenApplicationByDirectory(ByVal applicationDirectory As String, ByVal backupDirectory As String) As Boolean
            Return DesignerContext.OpenApplicationDirectory(applicationDirectory, Nothing)
        End Function


#Region "Table definitions"

        ''' <summary>The definition file of a table in the open application's data access folder.</summary>
        Private Shared Function GetTableDefinitionFile(ByVal tableName As String) As String
            Return DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(tableName))
        End Function

        ''' <summary>
        ''' The application's definition of the table, read from its file, on the connection it
        ''' names; Nothing when there is none.
        ''' </summary>
        Friend Shared Function GetTableData(ByVal tableName As String, ByVal useCache As Boolean) As SchemaManagement.XmlTableDefinition
            Dim filePath As String = GetTableDefinitionFile(tableName)
            If Not File.Exists(filePath) Then Return Nothing
            Dim definition As New SchemaManagement.XmlTableDefinition(filePath)
            definition.Connection = New DatabaseConnectionManager().GetConnection(definition.ConnectionName)
            Return definition
        End Function

        ''' <summary>
        ''' Reads the application's definition file of the table: its definition and its XML text.
        ''' False (definition Nothing, text "") when the table has no definition file.
        ''' </summary>
        Friend Shared Function GetSourceXML(ByVal tableName As String, ByRef tableDefinition As SchemaManagement.XmlTableDefinition, ByRef content As String) As Boolean
            Dim filePath As String = GetTableDefinitionFile(tableName)
            If Not File.Exists(filePath) Then
                tableDefinition = Nothing
                content = ""
                Return False
            End If
            content = File.ReadAllText(filePath)
            tableDefinition = New SchemaManagement.XmlTableDefinition(filePath)
            Return True
        End Function

        ''' <summary>
        ''' Writes the definition back to the definition file of its table. False when it cannot be
        ''' written.
        ''' </summary>
        Friend Shared Function SaveSourceXML(ByVal definition As Definition) As Boolean
            Try
                Dim filePath As String = GetTableDefinitionFile(definition.GetMiscValue("TableName"))
                If File.Exists(filePath) Then File.SetAttributes(filePath, FileAttributes.Normal)
                SharedUtils.WriteXmlFile(filePath, definition.XmlDocument)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The application's table as the generated classes see it (BaseClasses), read from its
        ''' definition file; the connection is the one the definition names.
        ''' </summary>
        Friend Shared Function GetBaseClassTableDefinition(ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection) As BaseClasses.Data.TableDefinition
            Return New TableDefinitionLoader().GetTableDefinition(tableName)
        End Function

        ''' <summary>The definition of a table that is not in the application, read from the database.</summary>
        Friend Shared Function GetTableDefinitionForNonLinkedTable(ByVal tableName As String, ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection) As SchemaManagement.XmlTableDefinition
            Return SchemaManagement.SchemaManager.GetTableSchema(tableName, dbConnection.ConnectionName, dbConnection)
        End Function

        ''' <summary>
        ''' The application's definition of the table when it has one; else the table as read
        ''' through the named connection of the application.
        ''' </summary>
        Friend Shared Function GetTableDefinition(ByVal tableName As String, ByVal connectionName As String) As SchemaManagement.XmlTableDefinition
            Dim definition As SchemaManagement.XmlTableDefinition = GetTableData(tableName, True)
            If definition IsNot Nothing Then Return definition
            Dim connection As BaseClasses.Configuration.DatabaseConnection = New DatabaseConnectionManager().GetConnection(connectionName)
            If connection Is Nothing Then Return Nothing
            Return GetTableDefinitionForNonLinkedTable(tableName, connection)
        End Function

        ''' <summary>Every table definition of the application (all its definition files).</summary>
        Private Shared Function GetAllTables() As ArrayList
            Dim tables As New ArrayList()
            Dim folder As String = DesignerUtilities.GetDataAccessPath("", "")
            If Not Directory.Exists(folder) Then Return tables
            Dim connections As New DatabaseConnectionManager()
            For Each filePath As String In Directory.GetFiles(folder, "*.xml")
                If File.ReadAllText(filePath).IndexOf("<XMLDefinition", StringComparison.Ordinal) < 0 Then Continue For
                ' Each definition comes with the connection it names, as the schema manager links it.
                Dim definition As New SchemaManagement.XmlTableDefinition(filePath)
                definition.Connection = connections.GetConnection(definition.ConnectionName)
                tables.Add(definition)
            Next
            Return tables
        End Function

        Private Shared Function ToArray(ByVal tables As ArrayList) As SchemaManagement.XmlTableDefinition()
            Return CType(tables.ToArray(GetType(SchemaManagement.XmlTableDefinition)), SchemaManagement.XmlTableDefinition())
        End Function

        Private Shared Function IsVirtual(ByVal table As SchemaManagement.XmlTableDefinition) As Boolean
            Return table.GetTableType() = Definition.TABLETYPES.VIRTUAL
        End Function

        ''' <summary>The application's tables; with mapped, those marked TO_BE_UNLINKED are left out.</summary>
        Friend Shared Function GetLinkedTables(ByVal mapped As Boolean) As SchemaManagement.XmlTableDefinition()
            Dim result As New ArrayList()
            For Each table As SchemaManagement.XmlTableDefinition In GetAllTables()
                If mapped AndAlso table.Status = "TO_BE_UNLINKED" Then Continue For
                result.Add(table)
            Next
            Return ToArray(result)
        End Function

        ''' <summary>The linked tables that are not virtual (queries).</summary>
        Friend Shared Function GetLinkedNonVirtualTables(ByVal mapped As Boolean) As SchemaManagement.XmlTableDefinition()
            Dim result As New ArrayList()
            For Each table As SchemaManagement.XmlTableDefinition In GetLinkedTables(mapped)
                If Not IsVirtual(table) Then result.Add(table)
            Next
            Return ToArray(result)
        End Function

        ''' <summary>The application's virtual tables (queries); with excludeUnlinked, not those marked TO_BE_UNLINKED.</summary>
        Friend Shared Function GetVirtualTableList(ByVal excludeUnlinked As Boolean) As SchemaManagement.XmlTableDefinition()
            Dim result As New ArrayList()
            For Each table As SchemaManagement.XmlTableDefinition In GetLinkedTables(excludeUnlinked)
                If IsVirtual(table) Then result.Add(table)
            Next
            Return ToArray(result)
        End Function

        ''' <summary>Whether the application's definition of the table has a primary key (False without a definition).</summary>
        Friend Shared Function HasPrimaryKey(ByVal tableName As String) As Boolean
            Dim definition As SchemaManagement.XmlTableDefinition = GetTableData(tableName, True)
            Return definition IsNot Nothing AndAlso definition.HasPrimayKey()
        End Function

        ''' <summary>Whether one of the application's tables is marked as the user table.</summary>
        Friend Shared Function IsUserTablePresent() As Boolean
            For Each table As SchemaManagement.XmlTableDefinition In GetLinkedTables(True)
                If table.GetIsUserTable() Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Whether the table can be read through the connection and has columns; otherwise
        ''' errorMessage says why.
        ''' </summary>
        Friend Shared Function IsTableValid(ByVal tableName As String, ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, ByRef errorMessage As String) As Boolean
            errorMessage = ""
            Dim definition As SchemaManagement.XmlTableDefinition = Nothing
            Try
                definition = GetTableDefinitionForNonLinkedTable(tableName, dbConnection)
            Catch ex As Exception
                errorMessage = "The table " & tableName & " could not be read: " & ex.Message
                Return False
            End Try
            If definition Is Nothing Then
                errorMessage = "The table " & tableName & " could not be read from the database."
                Return False
            End If
            If definition.GetColumns().Length = 0 Then
                errorMessage = "The table " & tableName & " has no columns."
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

End Namespace
