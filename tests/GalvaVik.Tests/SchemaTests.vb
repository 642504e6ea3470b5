Imports System.Collections
Imports System.Linq
Imports MySql.Data.MySqlClient
Imports BaseClasses.Configuration
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

''' <summary>
''' Reads a small database of its own on the MariaDB server that .ci/mariadb-start starts
''' (user galvavik on 127.0.0.1), and round-trips table definitions through their XML.
''' </summary>
Public Class SchemaTests
    Implements IDisposable

    ''' <summary>
    ''' Every connection in these tests goes to a server on the local machine.
    ''' </summary>
    Private Const Server As String = "127.0.0.1"
    ''' <summary>
    ''' Each test-class instance gets its own database. xUnit creates a new instance for each test,
    ''' so every test runs on a fresh schema. The name is "gvtest_" plus the first 10 hex digits of
    ''' a GUID.
    ''' </summary>
    Private ReadOnly _database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)

    ''' <summary>
    ''' Builds the schema the tests read: customers, orders with a named foreign key to customers,
    ''' and a view over orders.
    ''' </summary>
    Public Sub New()
        ' Runs with no database selected, since the database does not exist yet.
        Execute(Nothing, "CREATE DATABASE " & _database)
        Execute(_database, "CREATE TABLE customers (id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(50) NOT NULL, notes TEXT) ENGINE=InnoDB")
        Execute(_database, "CREATE TABLE orders (id INT AUTO_INCREMENT PRIMARY KEY, customer_id INT NOT NULL, total DECIMAL(10,2), placed DATETIME, " &
                           "CONSTRAINT fk_orders_customer FOREIGN KEY (customer_id) REFERENCES customers (id)) ENGINE=InnoDB")
        Execute(_database, "CREATE VIEW big_orders AS SELECT id, total FROM orders WHERE total > 100")
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test. IF EXISTS lets the drop succeed even when the database
    ''' is already gone.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Execute(Nothing, "DROP DATABASE IF EXISTS " & _database)
    End Sub

    ''' <summary>
    ''' Opens a new connection for each statement. With database Nothing, the connection string has
    ''' no Database part, which CREATE DATABASE and DROP DATABASE need.
    ''' </summary>
    Private Shared Sub Execute(ByVal database As String, ByVal sql As String)
        Dim text As String = "Server=" & Server & ";Uid=galvavik;Pwd=galvavik" & If(database Is Nothing, "", ";Database=" & database)
        Using connection As New MySqlConnection(text)
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The connection the designer sees under the name TestDatabase, pointing at this instance's
    ''' database.
    ''' </summary>
    Private Function TestConnection() As DatabaseConnection
        Return TestDatabases.MySqlConnection("TestDatabase", _database)
    End Function

    <Fact>
    Public Sub GetTableSchemaReadsColumnsKeysAndTypesOfALiveTable()
        ' The table is asked for in upper case, but the definition carries the server's name for
        ' it, "orders".
        Dim orders As XmlTableDefinition = SchemaManager.GetTableSchema("ORDERS", "TestDatabase", TestConnection())

        Assert.Equal("orders", orders.TableName)
        Assert.Equal(Definition.TABLETYPES.GENERIC, orders.Type)
        Assert.Equal("TestDatabase", orders.ConnectionName)
        ' Columns come back in the order the CREATE TABLE declared them.
        Assert.Equal(New String() {"id", "customer_id", "total", "placed"}, orders.GetColumns().Select(Function(c) c.DisplayName).ToArray())
        Assert.Equal(New Object() {"id"}, orders.GetPrimaryColumns().ToArray())
        ' DECIMAL maps to Number. The lookup finds "total" even when asked for as "Total".
        Assert.Equal("Number", orders.GetColumnByAnyName("Total").Type)
        ' DECIMAL(10,2) is stored as "10.2" in the column's LENGTH_SET tag: precision, then scale.
        Assert.Equal("10.2", Definition.ReadColumnTag(orders.GetColumnByAnyName("total").Element, Definition.columnTags.LENGTH_SET))
        ' DATETIME maps to Date.
        Assert.Equal("Date", orders.GetColumnByAnyName("placed").Type)

        ' The declared constraint is read as an explicit key, keeping its name, its parent table
        ' and its column.
        Dim keys As ArrayList = orders.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)
        Dim key As ForeignKey = Assert.Single(keys.Cast(Of ForeignKey)())
        Assert.Equal("fk_orders_customer", key.Name)
        Assert.Equal("customers", key.ParentTable)
        Assert.Equal("customer_id", CType(key.Columns(0), ForeignKeyColumn).Name)
        ' No implicit keys are inferred for this table.
        Assert.Empty(orders.GetForeignKeys(False, ForeignKey.ForeignKeyType.Implicit))
    End Sub

    <Fact>
    Public Sub ViewsReadAsReadOnlyViewsAndAMissingTableAsNothing()
        Dim view As XmlTableDefinition = SchemaManager.GetTableSchema("big_orders", "TestDatabase", TestConnection())

        Assert.Equal(Definition.TABLETYPES.VIEW, view.Type)
        ' A view reads with canEditRecords set to "N".
        Assert.Equal("N", view.Definition.GetMiscValue("canEditRecords"))
        ' A table that does not exist returns Nothing rather than throwing.
        Assert.Null(SchemaManager.GetTableSchema("no_such_table", "TestDatabase", TestConnection()))
    End Sub

    <Fact>
    Public Sub ForeignKeyReferencesOfATableComeFromItsChildTables()
        Dim manager As New SchemaManager()
        ' A table's references are the keys in other tables that point at it. customers is
        ' referenced by orders, while nothing points at orders.
        Dim references() As ForeignKey = manager.GetTableAllForeignKeyReferences("customers", TestConnection())

        Assert.Equal("orders", Assert.Single(references).ChildTableName)
        Assert.Empty(manager.GetTableAllForeignKeyReferences("orders", TestConnection()))

        ' Only linked tables count for the linked references.
        Dim connection As DatabaseConnection = TestConnection()
        ' Before anything is linked, customers has no linked references, even though the key
        ' exists in the database.
        Assert.Empty(manager.GetTableLinkedForeignKeyReferences(Server, _database, "customers"))
        manager.Link(SchemaManager.GetTableSchema("orders", "TestDatabase", connection))
        ' After orders is linked, its key to customers is found, addressed by server, database and
        ' table.
        Assert.Equal("fk_orders_customer", Assert.Single(manager.GetTableLinkedForeignKeyReferences(Server, _database, "customers")).Name)
        ' The linked-definition lookup finds "Orders" regardless of case, but a different database
        ' name finds nothing.
        Assert.NotNull(manager.GetCurrentlyLinkedTableDefinition(Server, _database, "Orders"))
        Assert.Null(manager.GetCurrentlyLinkedTableDefinition(Server, "other_db", "orders"))
    End Sub

    <Fact>
    Public Sub ProviderListsTheTablesAndViewsOfTheDatabase()
        Dim provider As New MySqlProvider(TestConnection())
        provider.Initialize()
        Try
            ' Tables and views are listed together. The expected order is by name, not the
            ' creation order (customers, orders, big_orders).
            Assert.Equal(New Object() {"big_orders", "customers", "orders"}, provider.GetRows().ToArray())
            Assert.False(provider.IsEmpty())
        Finally
            ' Uninitialize runs in Finally, so the provider is released even when an assertion
            ' fails. The check after it shows it is no longer initialized.
            provider.Uninitialize()
        End Try
        Assert.False(provider.IsInitialized())
    End Sub

    <Fact>
    Public Sub TableDefinitionRoundTripsThroughTheApplicationsXml()
        ' The designer's built-in Application table definition, parsed from its XML string with no
        ' database involved.
        Dim table As New XmlTableDefinition(ApplicationDefinition.GetXMLString())
        Assert.Equal("Application", table.TableName)
        Assert.Equal("DesignerDatabase", table.GetConnectionName())
        Assert.Equal(8, table.GetColumns().Length)
        Assert.Equal(New Object() {"id"}, table.GetPrimaryColumns().ToArray())

        ' Turns the table's type into its user variant, then marks it a role table, keyed on name.
        table.Definition.SetTableType(Definition.SetUserType(table.GetTableType().ToString(), True))
        table.IsRoleTable = True
        table.RoleRoleId = "name"
        ' Adds an explicit key from short_name to Codes.code, so the round trip also carries a
        ' foreign key.
        table.GetColumnByAnyName("short_name").SetForeignKey("fk_short", "Codes", "dbo", ForeignKey.ForeignKeyType.Explicit, "code", "code")

        ' Round trip: the definition is rebuilt from its outer XML, and the user type, role
        ' settings, key and column order must all survive.
        Dim again As New XmlTableDefinition(table.Definition.GetOuterXml())
        Assert.Equal(Definition.TABLETYPES.USER, again.Type)
        Assert.True(XmlTableDefinition.IsUserType(again.GetTableType().ToString()))
        Assert.True(again.GetIsRoleTable())
        Assert.Equal("name", again.RoleRoleId)
        Assert.Equal("fk_short", again.GetColumnByAnyName("SHORT_NAME").ForeignKeyName)
        Assert.Equal("Codes", CType(again.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)(0), ForeignKey).ParentTable)
        Assert.Equal(table.GetColumns().Select(Function(c) c.DisplayName), again.GetColumns().Select(Function(c) c.DisplayName))
    End Sub

    <Fact>
    Public Sub AQueryTakesColumnsOfItsTablesUnderTheirAliases()
        Dim source As New XmlTableDefinition(ApplicationDefinition.GetXMLString())
        Dim query As New XmlTableDefinition()
        ' A virtual table for a query, built in memory, with the table's own name, an id, a
        ' connection name and a folder.
        query.CreateVirtualTable("AppQuery", "1", "DesignerDatabase", "Designer")

        Dim picked As New AliasColumnDefinition(source.GetColumnByAnyName("name"))
        picked.AliasName = "A1"
        ' The column is added under its table alias A1, and a designer key back to Application.id
        ' is set on it.
        Dim added As Designer.SchemaManagement.ColumnDefinition = query.AddColumnAsVirtual(picked.TableAliasName, picked.TableDef.TableName, picked)
        added.SetForeignKey("FKVIRTUAL_A1_id", "Application", "", ForeignKey.ForeignKeyType.Implicit, "id", "id")

        Assert.Equal(Definition.TABLETYPES.VIRTUAL, query.Type)
        ' A column of a query is found by name plus alias. The underlying table name does not find
        ' it.
        Assert.Same(added.Element, query.GetColumn("name", "A1").Element)
        Assert.Null(query.GetColumn("name", "Application"))
        ' Read back from the added column, TableClassName still names the source table.
        Assert.Equal("Application", New AliasColumnDefinition(added).TableClassName)
        ' The designer's own (virtual) keys show only when asked for.
        Assert.Empty(query.GetForeignKeys(False, ForeignKey.ForeignKeyType.Implicit))
        ' Passing True includes the designer's virtual keys, and the one set above is found.
        Assert.Single(query.GetForeignKeys(True, ForeignKey.ForeignKeyType.Implicit).Cast(Of ForeignKey)())

        ' A key the user set in the wizard is marked as the user's.
        added.PrimaryKey = True
        ' The data-source indexer flags the key as set by the user. After a round trip through
        ' XML, User stays set and Database does not.
        added(DefinitionDocument.DataSources.User) = True
        Dim reread As New XmlTableDefinition(query.Definition.GetOuterXml())
        Assert.True(reread.GetColumn("name", "A1")(DefinitionDocument.DataSources.User))
        Assert.False(reread.GetColumn("name", "A1")(DefinitionDocument.DataSources.Database))

        ' Deleting the only column leaves the query with none.
        query.DeleteColumn(added)
        Assert.Empty(query.GetColumns())
    End Sub

End Class
