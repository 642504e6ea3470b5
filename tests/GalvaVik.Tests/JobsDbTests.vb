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
        File.WriteAllText(Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion></AppInfo>")
        SessionState.Item("AppDirectory") = _app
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
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If open.GetType().Name = "MessageBoxForm" Then
                _messages.Add(open.Text)
                open.Close()
            End If
        Next
    End Sub

    ' Runs check on the first open form of type T once it is shown, then closes that form.
    Private Shared Sub WhenShown(Of T As Form)(ByVal check As Action(Of T))
        Dim timer As New Timer()
        timer.Interval = 500
        AddHandler timer.Tick, Sub()
                                   Dim open As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If open Is Nothing Then Return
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
        Dim connection As New DatabaseConnection()
        connection.TypeOfServer = DatabaseConnection.ServerType.MySqlServer
        connection.ConnectionName = "TestDatabase"
        connection.DatabaseServer = Server
        connection.DatabaseName = _database
        connection.UserName = "galvavik"
        connection.Password = "galvavik"
        Return connection
    End Function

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

End Class
