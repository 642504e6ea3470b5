Imports System.IO
Imports MySql.Data.MySqlClient
Imports BaseClasses.Configuration
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.DesignerUI

''' <summary>
''' Tools > Synchronize Database Schema, as its menu items call it (MenuActions), on a table of a
''' database of its own on the tests' MariaDB server (.ci/mariadb-start).
''' </summary>
Public Class JobsTests
    Implements IDisposable

    ''' <summary>
    ''' The server address is also the first key that LinkedCustomers uses to look up the linked
    ''' definition, so the connection and the lookup name the same server.
    ''' </summary>
    Private Const Server As String = "127.0.0.1"
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own database, named from
    ''' a fresh GUID, and its own definition file.
    ''' </summary>
    Private ReadOnly _database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)
    Private ReadOnly _definitionFile As String = Path.Combine(Path.GetTempPath(), _database & "_customers.xml")
    ''' <summary>
    ''' Status messages raised while a test runs are collected here, and the asserts check whether a
    ''' given message is among them.
    ''' </summary>
    Private ReadOnly _messages As New List(Of String)

    Public Sub New()
        ' No Database part is given, because the database does not exist until this statement has
        ' run.
        Execute(Nothing, "CREATE DATABASE " & _database)
        Execute(_database, "CREATE TABLE customers (id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(50) NOT NULL) ENGINE=InnoDB")
        ' The application links the table as it is now: its definition file, as the wizard writes it.
        Dim definition As XmlTableDefinition = SchemaManager.GetTableSchema("customers", "TestDatabase", TestConnection())
        ' Writes the definition read from the live table, so the file starts out matching the
        ' table's schema.
        File.WriteAllText(_definitionFile, definition.Definition.DefinitionElement.OuterXml)
        Dim linked As New XmlTableDefinition(_definitionFile)
        ' The linked copy gets a connection so the schema manager can compare it with the database
        ' when Scan runs.
        linked.Connection = TestConnection()
        Common.SchemaMgr.Link(linked)
        ' The handler is added only after linking, so any messages from setup are not collected.
        AddHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' MessageHub.Instance is shared across tests, so the handler is removed first to stop
        ' later tests adding messages to this instance.
        RemoveHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
        Execute(Nothing, "DROP DATABASE IF EXISTS " & _database)
        File.Delete(_definitionFile)
    End Sub

    Private Sub OnStatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs)
        _messages.Add(e.Message)
    End Sub

    Private Shared Sub Execute(ByVal database As String, ByVal sql As String)
        ' The Database part is added only when a name is passed. Each call opens, uses and closes
        ' its own connection.
        Dim text As String = "Server=" & Server & ";Uid=galvavik;Pwd=galvavik" & If(database Is Nothing, "", ";Database=" & database)
        Using connection As New MySqlConnection(text)
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function TestConnection() As DatabaseConnection
        Return TestDatabases.MySqlConnection("TestDatabase", _database)
    End Function

    Private Function LinkedCustomers() As XmlTableDefinition
        ' Reads the definition the shared schema manager currently links for this table, so a test
        ' can check the in-memory copy as well as the file.
        Return Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(Server, _database, "customers")
    End Function

    <Fact>
    Public Sub SynchronizeDatabaseSchemaWritesANewColumnIntoTheTableDefinition()
        ' Changes the table outside the designer, after the file was written, so Scan has a
        ' difference to find.
        Execute(_database, "ALTER TABLE customers ADD COLUMN email VARCHAR(80)")

        ' Tools > Synchronize Database Schema: scan, then accept.
        MenuActions.ScanForChanges()
        ' Accept acts on what the preceding Scan found, so the two calls must run in this order.
        MenuActions.AcceptChanges()

        Assert.NotNull(New XmlTableDefinition(_definitionFile).GetColumnByAnyName("email"))
        Assert.NotNull(LinkedCustomers().GetColumnByAnyName("email"))
        Assert.Contains("The changes to table customers were accepted.", _messages)
    End Sub

    <Fact>
    Public Sub AScanAfterATableDefinitionWasSavedElsewhereCanBeAccepted()
        ' Saving a custom query marks the scanned tables of the designer's schema manager for a refresh.
        Common.SchemaMgr.IsNeedsRefresh = True
        ' The refresh flag is set before the change and the scan, to check that accepting still
        ' writes the file afterwards.
        Execute(_database, "ALTER TABLE customers ADD COLUMN email VARCHAR(80)")

        MenuActions.ScanForChanges()
        MenuActions.AcceptChanges()

        Assert.NotNull(New XmlTableDefinition(_definitionFile).GetColumnByAnyName("email"))
    End Sub

    <Fact>
    Public Sub ScanOnlyReportsAChangeAndLeavesTheDefinitionAsItIs()
        Execute(_database, "ALTER TABLE customers MODIFY name VARCHAR(120) NOT NULL")

        MenuActions.ScanForChanges()

        Assert.Contains("Table customers has changed in database " & _database & ".", _messages)
        ' The length tag still reads the 50 the table was created with, which shows Scan alone did
        ' not write the change.
        Assert.Equal("50", Definition.ReadColumnTag(New XmlTableDefinition(_definitionFile).GetColumnByAnyName("name").Element, Definition.columnTags.LENGTH_SET))
    End Sub

    <Fact>
    Public Sub AnUnchangedSchemaIsReportedAndAcceptingLeavesTheFileUntouched()
        ' The write time is taken before scanning, so an unchanged time afterwards shows Accept
        ' wrote nothing.
        Dim written As DateTime = File.GetLastWriteTimeUtc(_definitionFile)

        MenuActions.ScanForChanges()
        MenuActions.AcceptChanges()

        Assert.Contains("No database schema changes were found.", _messages)
        Assert.Equal(written, File.GetLastWriteTimeUtc(_definitionFile))
    End Sub

End Class
