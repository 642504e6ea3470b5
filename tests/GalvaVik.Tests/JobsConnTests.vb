Imports System.IO
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' Databases > New > Database Connection (File > New > Database Server) on an open application,
''' through the menu handler, on a database of its own on the tests' MariaDB server; and View >
''' Refresh after such a wizard was closed.
''' </summary>
Public Class JobsConnTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own database, named from the first ten hex digits of a fresh
    ''' GUID. Letters, digits and the underscore keep the name usable unquoted in the CREATE and
    ''' DROP statements below.
    ''' </summary>
    Private ReadOnly _database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)
    ''' <summary>
    ''' The application folder is unique to each instance, and Dispose deletes it recursively.
    ''' </summary>
    Private ReadOnly _app As String = Path.Combine(Path.GetTempPath(), "gvconn_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _form As New MainForm(New String() {})
    ''' <summary>
    ''' These are the titles of the message boxes the watchdog closed. The tests expect this list to
    ''' be empty, or to hold exactly the one title a failed step produces.
    ''' </summary>
    Private ReadOnly _messages As New List(Of String)
    ''' <summary>
    ''' This is a Windows Forms timer, so its ticks run on the UI thread and only while messages are
    ''' pumped, for example inside a dialog's loop or during DoEvents.
    ''' </summary>
    Private ReadOnly _watchdog As New Timer()

    Public Sub New()
        ' A message box the designer shows is noted (by its title) and closed.
        _watchdog.Interval = 500
        AddHandler _watchdog.Tick, AddressOf CloseMessageBoxes
        _watchdog.Start()
        Directory.CreateDirectory(_app)
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion></AppInfo>")
        ' This key points the designer at the temporary folder, and Dispose removes it again.
        SessionState.Item("AppDirectory") = _app
        ' The connection is made at server level with no Database option, because the test
        ' database does not exist yet.
        Using connection As New MySqlConnection("Server=127.0.0.1;Uid=galvavik;Pwd=galvavik")
            connection.Open()
            Using command As New MySqlCommand("CREATE DATABASE " & _database, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
        _form.Show()
        ' Pumping messages once lets the shown form finish loading before a test drives a menu
        ' handler.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The watchdog is stopped first, so no tick runs while the form, the folder and the
        ' database are being torn down.
        _watchdog.Dispose()
        _form.Dispose()
        SessionState.Remove("AppDirectory")
        Directory.Delete(_app, True)
        Using connection As New MySqlConnection("Server=127.0.0.1;Uid=galvavik;Pwd=galvavik")
            connection.Open()
            Using command As New MySqlCommand("DROP DATABASE IF EXISTS " & _database, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        TestWindows.CloseMessageBoxes(_messages)
    End Sub

    ' Runs the menu handler; once the wizard's dialog is shown, enters a MySQL connection with
    ' the given password on its Database Server step, clicks Next, runs more, then closes it.
    Private Shared Sub AddConnectionInTheWizard(ByVal database As String, ByVal password As String, ByVal more As Action(Of AppWizard, DatabaseServerStep))
        ' This timer is started before the menu handler runs. The handler does not return until
        ' the wizard is dealt with, so the tick fires inside the dialog's own message loop.
        Dim timer As New Timer()
        timer.Interval = 500
        AddHandler timer.Tick, Sub()
                                   Dim dialog As AppWizardDialog = Application.OpenForms.OfType(Of AppWizardDialog)().FirstOrDefault()
                                   ' The dialog can be listed among the open forms before it is
                                   ' visible, so the tick keeps waiting until it is shown.
                                   If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                   ' Disposing the timer on the first match makes this body run
                                   ' once, even though the DoEvents and callback below pump
                                   ' messages.
                                   timer.Dispose()
                                   Try
                                       Dim wizard As AppWizard = dialog.WizardRef
                                       Dim serverStep As DatabaseServerStep = CType(wizard.GetStep(AppWizard.DatabaseServerStepName), DatabaseServerStep)
                                       Dim selection As DatabaseServerSelection = serverStep.userDatabaseServerSelection1
                                       Dim info As DatabaseConnectionInfo = CType(selection.ConnectionInfoControl, DatabaseConnectionInfo)
                                       selection._mySqlRadio.Checked = True
                                       info.txtServer.Text = "127.0.0.1"
                                       info.txtDatabase.Text = database
                                       info.txtUserName.Text = "galvavik"
                                       info.txtPassword.Text = password
                                       ' Next tests the connection. With a wrong password, a box
                                       ' titled "Application Wizard" is shown and closed by the
                                       ' watchdog, and the wizard stays on the Database Server
                                       ' step.
                                       wizard.NextButton.PerformClick()
                                       Application.DoEvents()
                                       more(wizard, serverStep)
                                   Finally
                                       ' Closing in Finally ends the dialog even when the callback
                                       ' or a cast throws, so the menu handler returns instead of
                                       ' hanging the test.
                                       dialog.Close()
                                   End Try
                               End Sub
        timer.Start()
        ProjectMenuHandler.NewDatabaseConnection()
    End Sub

    <Fact>
    Public Sub NewDatabaseConnectionAddsTheMySqlConnectionToTheApplication()
        Dim stepAfterNext As String = Nothing
        ' The step name is read inside the callback because the dialog is closed as soon as the
        ' callback returns.
        AddConnectionInTheWizard(_database, "galvavik", Sub(wizard, serverStep) stepAfterNext = wizard.GetCurrentStep().Name)

        Assert.Empty(_messages)
        Assert.Equal(AppWizard.TableSelectionStepName, stepAfterNext)
        ' The connection's name is built as "Database", then the database name, then "1". For
        ' example, gvtest_0123456789 becomes Databasegvtest_01234567891.
        Dim connection As BaseClasses.Configuration.DatabaseConnection = New DatabaseConnectionManager().GetConnection("Database" & _database & "1")
        Assert.NotNull(connection)
        Assert.Equal(BaseClasses.Configuration.DatabaseConnection.ServerType.MySqlServer, connection.TypeOfServer)
        Assert.Equal("127.0.0.1", connection.DatabaseServer)
        Assert.Equal(_database, connection.DatabaseName)
        Assert.Equal("galvavik", connection.UserName)
    End Sub

    <Fact>
    Public Sub NewDatabaseConnectionRefusesAWrongPassword()
        Dim stepAfterNext As String = Nothing
        AddConnectionInTheWizard(_database, "wrong", Sub(wizard, serverStep) stepAfterNext = wizard.GetCurrentStep().Name)

        Assert.Equal(New String() {"Application Wizard"}, _messages.ToArray())
        Assert.Equal(AppWizard.DatabaseServerStepName, stepAfterNext)
        ' A refused password must leave the application with no connection at all.
        Assert.Empty(New DatabaseConnectionManager().GetConnections())
    End Sub

    ' The wizard was closed after the database of its connection was changed, which asks the
    ' wizard to rebuild its managers; View > Refresh then neither reaches its steps nor
    ' overflows the stack.
    <Fact>
    Public Sub RefreshAfterAClosedWizardLeavesItsStepsAlone()
        Dim closedStep As DatabaseServerStep = Nothing
        AddConnectionInTheWizard(_database, "galvavik", Sub(wizard, serverStep)
                                                            wizard.JumpToStep(serverStep)
                                                            CType(serverStep.userDatabaseServerSelection1.ConnectionInfoControl, DatabaseConnectionInfo).txtDatabase.Text = "mysql"
                                                            ' The step is kept outside the callback so that,
                                                            ' after the dialog has closed, the test can check it
                                                            ' was disposed.
                                                            closedStep = serverStep
                                                        End Sub)

        ' This runs only after the wizard is closed, because AddConnectionInTheWizard returns only
        ' once its dialog has ended.
        EditMenuHandler.Refresh()

        Assert.True(closedStep.IsDisposed)
        ' An unlocked UI shows that the refresh ran to its end.
        Assert.False(ContextManager.IsUILocked)
    End Sub

End Class
