Imports System.IO
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports BaseClasses.Configuration
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' The database jobs of the main window's menus, called as their handlers call them, with the
''' main window open, on a database of its own on the tests' MariaDB server (.ci/mariadb-start).
''' </summary>
Public Class JobsDbTests
    Implements IDisposable

    Private Const Server As String = "127.0.0.1"
    Private ReadOnly _database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)
    Private ReadOnly _app As String = Path.Combine(Path.GetTempPath(), "gvdb_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _form As New MainForm(New String() {})

    Private ReadOnly _messages As New List(Of String)
    Private ReadOnly _watchdog As New Timer()

    Public Sub New()
        ' A message box the designer shows is noted and closed, so no test waits on it.
        _watchdog.Interval = 1000
        AddHandler _watchdog.Tick, AddressOf CloseMessageBoxes
        _watchdog.Start()
        ' The open application: a folder with its Web.config.
        Directory.CreateDirectory(_app)
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion><Theme>Kilimanjaro</Theme></AppInfo>")
        Directory.CreateDirectory(Path.Combine(_app, "Bin"))
        Directory.CreateDirectory(DataAccessFolder)
        Assert.True(DesignerContext.OpenApplicationDirectory(_app, Nothing))
        _form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _watchdog.Dispose()
        _form.Dispose()
        SessionState.Remove("AppDirectory")
        Directory.Delete(_app, True)
        Execute(Nothing, "DROP DATABASE IF EXISTS " & _database)
    End Sub

    Private Shared Sub Execute(ByVal database As String, ByVal sql As String)
        Using connection As New MySqlConnection("Server=" & Server & ";Uid=galvavik;Pwd=galvavik" & If(database Is Nothing, "", ";Database=" & database))
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        TestWindows.CloseMessageBoxes(_messages)
    End Sub

    ' Runs check on the first open form of type T once it is shown, then closes that form.
    Friend Shared Sub WhenShown(Of T As Form)(ByVal check As Action(Of T))
        Dim timer As New Timer()
        timer.Interval = 500
        AddHandler timer.Tick, Sub()
                                   Dim open As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   ' A form is listed from its Load on, and a Load that handles messages (as
                                   ' the designer's status messages and lock do) runs this timer: the form
                                   ' is taken once it is shown.
                                   If open Is Nothing OrElse Not open.Visible Then Return
                                   timer.Dispose()
                                   Try
                                       check(open)
                                   Finally
                                       open.Close()
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    Private Function TestConnection() As DatabaseConnection
        Return TestDatabases.MySqlConnection("TestDatabase", _database)
    End Function

    Private ReadOnly Property DataAccessFolder() As String
        Get
            Return Path.Combine(_app, "App_Code", "Data Access Layer")
        End Get
    End Property

    ' The shop's database (customers, and orders with a foreign key to them) as the application's
    ' connection DatabaseShop; the customers' key column has the given name.
    Private Sub CreateShopDatabase(Optional ByVal customerKey As String = "id")
        Execute(Nothing, "CREATE DATABASE " & _database)
        Execute(_database, "CREATE TABLE customers (" & customerKey & " INT PRIMARY KEY, name VARCHAR(50))")
        Execute(_database, "CREATE TABLE orders (order_id INT PRIMARY KEY, customer_id INT, amount DECIMAL(10,2), FOREIGN KEY (customer_id) REFERENCES customers(" & customerKey & "))")
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings><add key=""DatabaseShop"" value=""" &
                          Security.SecurityElement.Escape(TestConnection().ToConfigurationString()) & """ /></appSettings></configuration>")
    End Sub

    ' View > Refresh: a connection that failed stays failed until the refresh, then it is
    ' opened again; the designer is unlocked afterwards.
    <Fact>
    Public Sub RefreshForgetsAFailedConnectionSoItIsOpenedAgain()
        Dim connection As DatabaseConnection = TestConnection()
        Assert.False(SchemaLookup.VerifyConnection(connection))
        Execute(Nothing, "CREATE DATABASE " & _database)
        Assert.False(SchemaLookup.VerifyConnection(connection))

        EditMenuHandler.Refresh()

        Assert.True(SchemaLookup.VerifyConnection(connection))
        Assert.False(ContextManager.IsUILocked)
        Assert.True(_form.objTreeView.Enabled)
        Assert.Empty(_messages)
    End Sub

    ' File > New > Database Connection: the Application Wizard opens at its Database Server step
    ' with a new connection selected.
    <Fact>
    Public Sub NewDatabaseConnectionOpensTheWizardAtTheServerStepWithANewConnection()
        Dim stepName As String = Nothing
        Dim connectionName As String = Nothing
        WhenShown(Of AppWizardDialog)(Sub(dialog)
                                          stepName = dialog.WizardRef.GetCurrentStep().Name
                                          connectionName = CType(dialog.WizardRef.GetStep(AppWizard.DatabaseServerStepName), DatabaseServerStep).userDatabaseServerSelection1.CurrentConnection.ConnectionName
                                      End Sub)

        ProjectMenuHandler.NewDatabaseConnection()

        Assert.Equal(AppWizard.DatabaseServerStepName, stepName)
        Assert.Equal(DatabaseConnectionManager.NewConnectionLabel, connectionName)
        Assert.Empty(_messages)
    End Sub

    ' Databases > New > Virtual Primary Key: the key form, opened on the application's
    ' connections, offers the columns of their tables.
    <Fact>
    Public Sub VirtualKeyFormOffersTheColumnsOfTheApplicationsTables()
        Execute(Nothing, "CREATE DATABASE " & _database)
        Execute(_database, "CREATE TABLE customers (id INT PRIMARY KEY, name VARCHAR(50))")
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings><add key=""DatabaseShop"" value=""" &
                          Security.SecurityElement.Escape(TestConnection().ToConfigurationString()) & """ /></appSettings></configuration>")

        Dim connections As ArrayList = New DatabaseConnectionManager().GetConnections()
        Using keyForm As New CompositeKeyForm(CType(connections.ToArray(GetType(DatabaseConnection)), DatabaseConnection()))
            Dim box As ComboBox = keyForm.DbftGroup.FieldSelectorComboBoxField
            Dim fields As String() = box.Items.Cast(Of Object)().Select(Function(item) box.GetItemText(item)).ToArray()
            Assert.Contains("customers.name", fields)
            Assert.Contains("customers.id", fields)
        End Using
    End Sub

    ' File > New > Query, once the name is given: the custom query wizard opens in its dialog,
    ' which holds the query's name, and its table list loads without an error.
    <Fact>
    Public Sub NewQueryOpensTheQueryWizardInItsDialogWithTheName()
        Using queryDialog As New PageBuilderWizardDialog(PageBuilderWizardDialog.WizardType.CustomQuery, Nothing)
            Dim wizard As New CustomQueryWizard(False, CustomQueryWizard.DatabaseServerStepName, "TopCustomers")
            queryDialog.HostWizard(wizard)
            queryDialog.Show()
            Application.DoEvents()

            Assert.Same(queryDialog, PageBuilderWizardDialog.Instance)
            Assert.Equal("TopCustomers", queryDialog.QueryName)
            Assert.Empty(_messages)
            queryDialog.Close()
            Assert.Null(PageBuilderWizardDialog.Instance)
        End Using
    End Sub

    ' Answers the name dialog of a new custom query with name; in its wizard, picks the shop's
    ' customers and orders and the columns ("table.field") as the server, tables and fields steps
    ' keep the user's choice, goes to the query step, hands the wizard to atQueryStep and finishes.
    Private Sub WhenQueryWizardShown(ByVal name As String, ByVal columns As String(), ByVal atQueryStep As Action(Of CustomQueryWizard))
        WhenShown(Of NewQueryNameDialog)(Sub(nameDialog)
                                             nameDialog.txtNewQueryName.Text = name
                                             nameDialog.btnOK.PerformClick()
                                         End Sub)
        WhenShown(Of PageBuilderWizardDialog)(Sub(queryDialog)
                                                  queryDialog.CurrentDBConnection = New DatabaseConnectionManager().GetConnection("DatabaseShop")
                                                  For Each table As String In New String() {"customers", "orders"}
                                                      queryDialog.AddTableName(table, New TableInfo(Server, _database, table, table, Definition.TABLETYPES.GENERIC))
                                                  Next
                                                  queryDialog.EnsureAllTablesAreLinked(Nothing)
                                                  For Each column As String In columns
                                                      Dim parts As String() = column.Split("."c)
                                                      queryDialog.InsertColumnDef(parts(0), parts(1), parts(0), -1)
                                                  Next
                                                  Dim wizard As CustomQueryWizard = queryDialog.Controls.OfType(Of CustomQueryWizard)().First()
                                                  wizard.JumpToStep(CustomQueryWizard.TablesStepName)
                                                  wizard.JumpToStep(wizard._queryStep)
                                                  atQueryStep(wizard)
                                                  CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                              End Sub)
    End Sub

    ' File > New > Custom Query: a query over two related tables, joined by their foreign key and
    ' with a WHERE clause the user adds, is saved in the application with its tables.
    <Fact>
    Public Sub NewCustomQueryIsSavedWithItsJoinAndItsWhereClause()
        CreateShopDatabase()
        WhenQueryWizardShown("CustomerOrders", New String() {"customers.name", "orders.amount"},
                             Sub(wizard)
                                 WhenShown(Of Dialogs.QueryWhereClauseEditor)(Sub(editor)
                                                                                 editor.cmbTableViewQuery.SelectedIndex = editor.cmbTableViewQuery.FindStringExact("orders")
                                                                                 editor.cmbField.SelectedIndex = editor.cmbField.FindStringExact("amount")
                                                                                 editor.cmbOperator.SelectedIndex = editor.cmbOperator.FindStringExact("is greater than")
                                                                                 editor.txtConstant.Text = "5"
                                                                                 editor.btnOK.PerformClick()
                                                                             End Sub)
                                 wizard._queryStep.PageBuilderQueryPanel1.AddClauseButtonControl.PerformClick()
                             End Sub)

        _form.miFile_New_Query.PerformClick()

        Dim query As String = File.ReadAllText(Path.Combine(DataAccessFolder, "CustomerOrders.xml"))
        Assert.Contains("<Value>[customers].[id]</Value>", query)
        Assert.Contains("<Field>[orders].[amount]</Field>", query)
        Assert.True(File.Exists(Path.Combine(DataAccessFolder, "orders.xml")))
        Assert.Empty(_messages)
    End Sub

    ' Databases > New Custom Query over two tables with the name left empty (the name dialog
    ' offers a generated one): Next on the Tables step gives the query its generated name, and
    ' Finish writes it.
    <Fact>
    Public Sub NewCustomQueryWithoutANameIsWrittenUnderItsGeneratedName()
        CreateShopDatabase()
        WhenShown(Of NewQueryNameDialog)(Sub(nameDialog) nameDialog.btnOK.PerformClick())
        WhenShown(Of PageBuilderWizardDialog)(Sub(queryDialog)
                                                  queryDialog.CurrentDBConnection = New DatabaseConnectionManager().GetConnection("DatabaseShop")
                                                  For Each table As String In New String() {"customers", "orders"}
                                                      queryDialog.AddTableName(table, New TableInfo(Server, _database, table, table, Definition.TABLETYPES.GENERIC))
                                                  Next
                                                  queryDialog.EnsureAllTablesAreLinked(Nothing)
                                                  Dim wizard As CustomQueryWizard = queryDialog.Controls.OfType(Of CustomQueryWizard)().First()
                                                  wizard.JumpToStep(CustomQueryWizard.TablesStepName)
                                                  CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                                  Assert.Equal("qry", queryDialog.QueryName)
                                                  CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                              End Sub)

        _form.miDatabase_NewQuery.PerformClick()

        Assert.Contains("<TableName>qry</TableName>", File.ReadAllText(Path.Combine(DataAccessFolder, "qry.xml")))
        Assert.Empty(_messages)
    End Sub

    ' Databases > New Custom Query over two tables that share a column name (customer_id): the
    ' query's later column of that name goes by its table's alias too, so the record class the
    ' build generates for the query has a member for each.
    <Fact>
    Public Sub NewCustomQueryGivesColumnsOfTheSameNameDistinctNames()
        CreateShopDatabase("customer_id")
        WhenQueryWizardShown("CustOrders", New String() {"customers.customer_id", "orders.customer_id"}, Sub(wizard) Return)

        _form.miDatabase_NewQuery.PerformClick()

        Dim templates As String = Path.Combine(SharedUtils.GetCodePath(), "Designer", "CodeGenerator", "Templates", "VS2005", "DataAccess")
        Call New DataAccessBuilder(DataAccessBuilder.CreateCacheEntry("CustOrders", Path.Combine(DataAccessFolder, "CustOrders.xml")), Nothing, templates, DataAccessFolder, DataAccessFolder).createRecordGen()
        Dim record As String = File.ReadAllText(Path.Combine(DataAccessFolder, "BaseCustOrdersRecord.vb"))
        Assert.Contains("Public Function GetCustomer_idFieldValue()", record)
        Assert.Contains("Public Function GetOrders_customer_idFieldValue()", record)
        Assert.Empty(_messages)
    End Sub

    ' Databases > New > Virtual Primary Key: the fields chosen become the key of their table's
    ' definition.
    <Fact>
    Public Sub VirtualPrimaryKeyIsWrittenIntoTheTablesDefinition()
        CreateShopDatabase()
        WhenShown(Of CompositeKeyForm)(Sub(keyForm)
                                           Dim field1 As ComboBox = keyForm.DbftGroup.FieldSelectorComboBoxField
                                           field1.SelectedIndex = field1.FindStringExact("orders.order_id")
                                           keyForm.CompositeKeyField2Combo.SelectedIndex = keyForm.CompositeKeyField2Combo.FindStringExact("orders.customer_id")
                                           keyForm.OkButton.PerformClick()
                                       End Sub)

        _form.miDatabase_New_VirtualPrimaryKey.PerformClick()

        Dim orders As New SchemaManagement.XmlTableDefinition(Path.Combine(DataAccessFolder, "orders.xml"))
        Assert.True(orders.GetColumnByAnyName("customer_id").PrimaryKey)
        Assert.True(orders.GetColumnByAnyName("customer_id")(DefinitionDocument.DataSources.User))
        Assert.False(orders.GetColumnByAnyName("amount").PrimaryKey)
        Assert.Empty(_messages)
    End Sub

    ' Databases > New > Virtual Foreign Key: the field refers to the parent table's field in its
    ' table's definition.
    <Fact>
    Public Sub VirtualForeignKeyIsWrittenIntoTheChildTablesDefinition()
        CreateShopDatabase()
        WhenShown(Of CompositeKeyForm)(Sub(keyForm)
                                           Dim field1 As ComboBox = keyForm.DbftGroup.FieldSelectorComboBoxField
                                           field1.SelectedIndex = field1.FindStringExact("orders.amount")
                                           keyForm.CompositeKeyField2Combo.SelectedIndex = keyForm.CompositeKeyField2Combo.FindStringExact("customers.id")
                                           keyForm.OkButton.PerformClick()
                                       End Sub)

        _form.miDatabase_New_VirtualForeignKey.PerformClick()

        Dim orders As New SchemaManagement.XmlTableDefinition(Path.Combine(DataAccessFolder, "orders.xml"))
        Dim key As SchemaManagement.ForeignKey = CType(orders.GetColumnByAnyName("amount").GetForeignKeys(True, SchemaManagement.ForeignKey.ForeignKeyType.Implicit)(0), SchemaManagement.ForeignKey)
        Assert.Equal("customers", key.ParentTable)
        Assert.Equal("id", CType(key.Columns(0), SchemaManagement.ForeignKeyColumn).ParentColumn)
        Assert.Empty(_messages)
    End Sub

    ' Databases > Synchronize Database Schema: a column added in the database is found in a linked
    ' table of the application opened, and written into its definition.
    <Fact>
    Public Sub SynchronizeFindsAnAddedColumnAndWritesItIntoTheDefinition()
        CreateShopDatabase()
        Assert.True(ApplicationFunctions.SaveSourceXML(ApplicationFunctions.GetTableDefinitionForNonLinkedTable("customers", New DatabaseConnectionManager().GetConnection("DatabaseShop")).Definition))
        Assert.True(DesignerContext.OpenApplicationDirectory(_app, Nothing))
        Execute(_database, "ALTER TABLE customers ADD COLUMN email VARCHAR(80)")
        Dim reports As New List(Of String)
        Dim onMessage As SectionHandler = Sub(sender, e) reports.Add(e.Message)
        AddHandler MessageHub.Instance.StatusMessage, onMessage
        Try
            _form.miTools_Relink_SearchAllSchema.PerformClick()
            Assert.Contains("Table customers has changed in database " & _database & ".", reports)
            Assert.Null(New SchemaManagement.XmlTableDefinition(Path.Combine(DataAccessFolder, "customers.xml")).GetColumnByAnyName("email"))

            _form.miTools_Relink_RefreshAllSchema.PerformClick()
            Assert.NotNull(New SchemaManagement.XmlTableDefinition(Path.Combine(DataAccessFolder, "customers.xml")).GetColumnByAnyName("email"))
        Finally
            RemoveHandler MessageHub.Instance.StatusMessage, onMessage
        End Try
    End Sub

    ' Build > Regenerate and Reload Stored Procedures on a MySQL application: the status bar says it
    ' uses none, and Cancel is withdrawn.
    <Fact>
    Public Sub StoredProceduresOnMySqlReportThatNoneAreUsedAndEndTheCancelState()
        CreateShopDatabase()
        AppInfoSettings.Current.SetOptionValue("GenerateStoredProcedures", "True", Nothing)

        _form.miBuild_RegenerateStoredProcedures.PerformClick()

        Dim waitUntil As DateTime = DateTime.Now.AddSeconds(20)
        Do While _form.objMainStatusBar.Text = "" AndAlso DateTime.Now < waitUntil
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.Equal("This application does not use stored procedures.", _form.objMainStatusBar.Text)
        Assert.False(_form.miBuild_Cancel.Visible)
    End Sub

End Class
