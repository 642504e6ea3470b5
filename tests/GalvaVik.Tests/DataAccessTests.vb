Imports System.IO
Imports GalvaVik.Designer

''' <summary>
''' The data access code the designer writes for a table definition, from the templates it
''' ships under Designer\CodeGenerator\Templates\VS2005\DataAccess\.
''' </summary>
Public Class DataAccessTests
    Implements IDisposable

    Private Const OrdersDefinition As String =
        "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition>" &
        "<Column InternalName=""id"" Priority=""1"" ColumnNum=""0""><columnName>id</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>" &
        "<Column InternalName=""ship_to"" Priority=""2"" ColumnNum=""1""><columnName>ship to</columnName><columnType>String</columnType><columnPK>N</columnPK></Column>" &
        "</ColumnDefinition><TableName>Orders</TableName><ConnectionName>Shop</ConnectionName></XMLDefinition>"

    ''' <summary>
    ''' Each test gets its own folder. The Guid's "N" format gives 32 hex digits with no hyphens, so
    ''' the Business Layer and Data Access Layer output of one test never mixes with another's.
    ''' </summary>
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "gvdata_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
        ' The generated base table is expected to declare Namespace Shop.Business, which is the
        ' value stored here before any builder runs.
        SessionState.Item("AppNamespace") = "Shop.Business"
        SessionState.Item("AppShortName") = "Shop"
    End Sub

    ''' <summary>
    ''' Both session keys are removed so that later tests in the same process start without them.
    ''' The folder is deleted recursively because Build fills two subfolders beneath it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SessionState.Remove("AppNamespace")
        SessionState.Remove("AppShortName")
        Directory.Delete(_root, True)
    End Sub

    ''' <summary>
    ''' Each call rewrites Orders.tbf from OrdersDefinition and points the builder at the shipped
    ''' DataAccess template folder under the code path. The data access output goes to _root\Data
    ''' Access Layer and the business output to _root\Business Layer.
    ''' </summary>
    Private Function NewBuilder() As DataAccessBuilder
        Dim tbf As String = Path.Combine(_root, "Orders.tbf")
        File.WriteAllText(tbf, OrdersDefinition)
        Dim templates As String = Path.Combine(SharedUtils.GetCodePath(), "Designer", "CodeGenerator", "Templates", "VS2005", "DataAccess")
        Return New DataAccessBuilder(DataAccessBuilder.CreateCacheEntry("Orders", tbf), Nothing, templates,
                                     Path.Combine(_root, "Data Access Layer"), Path.Combine(_root, "Business Layer"))
    End Function

    <Fact>
    Public Sub BuildWritesTheClassesOfATableWithOneAccessorPerColumn()
        NewBuilder().Build()

        Dim tableBase As String = File.ReadAllText(Path.Combine(_root, "Business Layer", "BaseOrdersTable.vb"))
        Assert.Contains("Namespace Shop.Business", tableBase)
        Assert.Contains("Public Class BaseOrdersTable", tableBase)
        Assert.Contains("Public ReadOnly Property IdColumn() As NumberColumn", tableBase)
        ' ship_to has ColumnNum 1, so its accessor is expected to read Columns(1) and, being a
        ' String column, to cast the result to StringColumn.
        Assert.Contains("Return CType(TableDefinition.Columns(1), StringColumn)", tableBase)
        Assert.Contains("DataAdapter = New OrdersSqlTable(ConnectionName)", tableBase)
        Assert.Contains("Public Sub SetShip_toFieldValue(ByVal val As ColumnValue)", File.ReadAllText(Path.Combine(_root, "Business Layer", "BaseOrdersRecord.vb")))
        Assert.Contains("<TableName>Orders</TableName>", File.ReadAllText(Path.Combine(_root, "Data Access Layer", "OrdersDefinition.vb")))
        Assert.Contains("Inherits BaseOrdersSqlTable", File.ReadAllText(Path.Combine(_root, "Data Access Layer", "OrdersSqlTable.vb")))
        ' The classes meant for user edits are only checked for existence, not for content.
        For Each name As String In New String() {"OrdersTable.vb", "OrdersRecord.vb"}
            Assert.True(File.Exists(Path.Combine(_root, "Business Layer", name)), name)
        Next
    End Sub

    <Fact>
    Public Sub TheClassesTheUserMayEditAreKeptWhileTheBaseClassesAreRewritten()
        Dim builder As DataAccessBuilder = NewBuilder()
        builder.Build()
        Dim record As String = Path.Combine(_root, "Business Layer", "OrdersRecord.vb")
        Dim recordBase As String = Path.Combine(_root, "Business Layer", "BaseOrdersRecord.vb")
        ' Both files get the same marker, so the assertions below show which of the two writers
        ' rewrote its file and which left it alone.
        File.WriteAllText(record, "' edited")
        File.WriteAllText(recordBase, "' edited")

        builder.createRecordSafe()
        builder.createRecordGen()

        Assert.Equal("' edited", File.ReadAllText(record))
        Assert.Contains("Public Class BaseOrdersRecord", File.ReadAllText(recordBase))
    End Sub

End Class

''' <summary>
''' Table definitions read from a small database of its own on the MariaDB server that
''' .ci/mariadb-start starts, as SchemaLookup hands them to the designer.
''' </summary>
Public Class SchemaLookupTests
    Implements IDisposable

    ''' <summary>
    ''' "gvtest_" plus the first 10 hex digits of a Guid gives a 17-character database name, unique
    ''' to each test instance.
    ''' </summary>
    Private ReadOnly _database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)

    Public Sub New()
        ' This statement runs with no Database key because the database does not exist yet. The
        ' table and view are then created inside it.
        Execute(Nothing, "CREATE DATABASE " & _database)
        Execute(_database, "CREATE TABLE orders (id INT AUTO_INCREMENT PRIMARY KEY, total DECIMAL(10,2)) ENGINE=InnoDB")
        ' big_orders is a view over orders, so the two loads below compare a view with the table
        ' behind it.
        Execute(_database, "CREATE VIEW big_orders AS SELECT id, total FROM orders WHERE total > 100")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' IF EXISTS keeps this drop from raising an error when the database is already gone.
        Execute(Nothing, "DROP DATABASE IF EXISTS " & _database)
    End Sub

    ''' <summary>
    ''' A new connection is opened for each statement. When database is Nothing, the Database key is
    ''' left out of the connection string, so server-level statements such as CREATE DATABASE can
    ''' run. The Using blocks dispose the command and the connection even when ExecuteNonQuery
    ''' throws.
    ''' </summary>
    Private Shared Sub Execute(ByVal database As String, ByVal sql As String)
        Using connection As New MySql.Data.MySqlClient.MySqlConnection("Server=127.0.0.1;Uid=galvavik;Pwd=galvavik" & If(database Is Nothing, "", ";Database=" & database))
            connection.Open()
            Using command As New MySql.Data.MySqlClient.MySqlCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The definition is loaded through a connection named Shop on this test's database, and the
    ''' boolean flags True and False are passed unchanged to LoadTableDefinition.
    ''' </summary>
    Private Function Load(ByVal tableName As String) As GalvaVik.Designer.Schema.TableDefinition2
        Dim connection As BaseClasses.Configuration.DatabaseConnection = TestDatabases.MySqlConnection("Shop", _database)
        Return SchemaLookup.LoadTableDefinition(tableName, Nothing, connection, True, False)
    End Function

    <Fact>
    Public Sub AViewReadFromTheDatabaseCannotBeMadeWritableWhileATableCan()
        Dim user As DefinitionDocument.DataSources = DefinitionDocument.DataSources.User
        Dim view As GalvaVik.Designer.Schema.TableDefinition2 = Load("big_orders")
        ' For the view, Columns(False) throws and editing is refused. The table accepts both
        ' Columns(True) and Columns(False) and reports two column definitions, id and total.
        Assert.Throws(Of ArgumentException)(Sub() view.Columns(False))
        Assert.False(view.CanEditRecords(user))

        Dim table As GalvaVik.Designer.Schema.TableDefinition2 = Load("orders")
        table.Columns(True)
        Assert.True(table.CanViewRecords(user))
        table.Columns(False)
        Assert.True(table.CanEditRecords(user) AndAlso table(user))
        Assert.Equal(2, table.ColumnDefinitions.Length)
    End Sub

End Class
