Imports System.IO
Imports System.Threading
Imports Timer = System.Threading.Timer
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports BaseClasses.Configuration
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' The application jobs of the File and Tools menus (new application, Application Wizard on the
''' open application, open, close, save, exit), through the code their handlers call. The
''' application is created from the project template and page style the designer ships
''' (src/Install). Needs a display (xvfb-run).
''' </summary>
Public Class JobsAppTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "gvapp_" & Guid.NewGuid().ToString("N"))
    ' The application's folder: the default folder, a backslash (MONO_IOMAP reads it as /) and the name.
    Private ReadOnly _appDir As String = _root & "\Shop"

    Private ReadOnly _database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)

    Friend Shared Sub Execute(ByVal sql As String)
        Using connection As New MySqlConnection("Server=127.0.0.1;Uid=galvavik;Pwd=galvavik")
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Execute("DROP DATABASE IF EXISTS " & _database)
        SessionState.Remove("AppDirectory")
        If Directory.Exists(_root) Then
            Directory.Delete(_root, True)
        End If
    End Sub

    ' What the wizard's apply delegate does for a new application named Shop.
    Private Sub CreateShop(ByVal isEditMode As Boolean, ByVal culture As String, Optional ByVal framework As DesignerSettings.WhichFrameworkVersion = DesignerSettings.WhichFrameworkVersion.V3_5)
        Dim done As New AutoResetEvent(False)
        WizardHelpers.ApplyDelegate.Invoke(isEditMode, "Shop", "Shop", _appDir, "Shop", System.Management.CodeLanguage.VB, "Kilimanjaro", culture, culture, False,
                                           framework, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, done, Nothing)
        Assert.True(done.WaitOne(0))
    End Sub

    <Fact>
    Public Sub NewApplicationIsCreatedFromTheProjectTemplateAndCanBeOpened()
        CreateShop(False, "en-US")

        Dim webConfig As String = File.ReadAllText(Path.Combine(_appDir, "Web.config"))
        Assert.Contains("value=""Shop""", webConfig)
        Assert.DoesNotContain("Project", webConfig)
        Assert.Contains("<Assembly: AssemblyProduct(""Shop"")>", File.ReadAllText(Path.Combine(_appDir, "AssemblyInfo.vb")))
        Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings(_appDir)
        Assert.Equal("Shop", settings.GetOptionString("Name", Nothing, ""))
        Assert.Equal("Kilimanjaro", settings.GetOptionString("Theme", Nothing, ""))
        Assert.Equal("en-US", settings.GetOptionString("UICulture", Nothing, ""))
        ' The page style's files.
        Assert.True(File.Exists(Path.Combine(_appDir, "Images", "logo.gif")))
        Assert.True(File.Exists(Path.Combine(_appDir, "Header and Footer", "Header.html")))
        Assert.True(File.Exists(Path.Combine(_appDir, "Shared", "Pagination.html")))
        ApplicationImporter.ValidateFolder(_appDir)
    End Sub

    ' Waits (at most 30 s) until done is True, the window's messages handled meanwhile; the
    ' message boxes shown meanwhile are noted in messages and closed.
    Private Shared Sub WaitUntil(ByVal done As Func(Of Boolean), ByVal messages As List(Of String))
        Dim waitUntil As DateTime = DateTime.Now.AddSeconds(30)
        Do Until done() OrElse DateTime.Now > waitUntil
            For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                messages.Add(box.Controls.Cast(Of Control)().Aggregate(box.Text, Function(text, c) text & " " & c.Text))
                box.Close()
            Next
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    ' File > New > Application: the wizard with its defaults, the name and folder typed at its
    ' Application Information step; Next creates the application there and opens it.
    <Fact>
    Public Sub NewApplicationWizardCreatesAndOpensTheApplication()
        Dim messages As New List(Of String)
        Using form As New MainForm(New String() {})
            form.Show()
            Using wizard As New AppWizard(AppWizard.EditMode.NewApplication, AppWizard.ApplicationIntroStepName, False)
                wizard.Show()
                wizard.ClickNext()
                Dim infoStep As ApplicationInfoStep = CType(wizard.GetStep(AppWizard.ApplicationInfoStepName), ApplicationInfoStep)
                infoStep.txtAppName.Text = "Shop"
                infoStep.txtAppDirectory.Text = _appDir
                ' The default framework is 2.0, which this machine has not (Mono): its warning is
                ' answered Yes, as a user here does.
                Using answer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf AnswerFramework20Warning)), Nothing, 3000, 1000)
                    wizard.ClickNext()
                End Using
                WaitUntil(Function() SharedUtils.GetApplicationDirectory() <> "" OrElse messages.Count > 0, messages)
            End Using
        End Using
        Assert.Empty(messages)
        Assert.Equal(_appDir, SharedUtils.GetApplicationDirectory())
        Assert.Equal("Kilimanjaro", AppInfoSettings.Current.GetOptionString("Theme", Nothing, ""))
        ' The default language is a language, and the formatting follows it.
        Dim language As String = AppInfoSettings.Current.GetOptionString("UICulture", Nothing, "")
        Assert.Equal(language, New Globalization.CultureInfo(language).Name)
        Assert.NotEqual("", language)
        Assert.Equal(language, AppInfoSettings.Current.GetOptionString("Culture", Nothing, ""))
    End Sub

    ' File > New > Application keeping the folder the wizard offers (the default folder
    ' and the name typed); Build > Run Current Page on a page of it opens the page's own address.
    <Fact>
    Public Sub RunCurrentPageInAnApplicationMadeInTheOfferedFolderOpensThePagesAddress()
        Dim messages As New List(Of String)
        Dim defaultDirectory As String = DesignerSettings.Current.Defaultdirectory
        Dim runUsingIIS As Boolean = DesignerSettings.Current.RunUsingIIS
        DesignerSettings.Current.Defaultdirectory = _root
        DesignerSettings.Current.RunUsingIIS = False
        Try
            Using form As New MainForm(New String() {})
                form.Show()
                Using wizard As New AppWizard(AppWizard.EditMode.NewApplication, AppWizard.ApplicationIntroStepName, False)
                    wizard.Show()
                    wizard.ClickNext()
                    CType(wizard.GetStep(AppWizard.ApplicationInfoStepName), ApplicationInfoStep).txtAppName.Text = "Shop"
                    Using answer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf AnswerFramework20Warning)), Nothing, 3000, 1000)
                        wizard.ClickNext()
                    End Using
                    WaitUntil(Function() SharedUtils.GetApplicationDirectory() <> "" OrElse messages.Count > 0, messages)
                End Using
                ' The page's path as the Application Explorer reads it from the disk.
                Assert.Equal("http://localhost:8080/Shared/Default.aspx", DesignerContext.BuildPageUrl(Path.Combine(_root, "Shop", "Shared", "Default.aspx"), False))
            End Using
        Finally
            DesignerSettings.Current.Defaultdirectory = defaultDirectory
            DesignerSettings.Current.RunUsingIIS = runUsingIIS
        End Try
        Assert.Empty(messages)
    End Sub

    ' File > Open Application, then File > Recent Applications: the Application Explorer shows
    ' the application just opened, not the one open before.
    <Fact>
    Public Sub OpeningAnotherApplicationShowsItsOwnTree()
        Dim messages As New List(Of String)
        Dim otherDir As String = _root & "\Other"
        Using form As MainForm = ShowMainWindowWithShopOpen()
            ' Shop's Web.config is open in the work area; Other's tree comes without it.
            form.objTreeView.SelectedNode = form.objTreeView.PresentationLayerNode.Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "Web.config")
            Application.DoEvents()
            Assert.NotEmpty(form.objPagePropertiesTabControl.tabpageSource.Controls)
            WizardHelpers.ApplyDelegate.Invoke(False, "Other", "Other", otherDir, "Other", System.Management.CodeLanguage.VB, "Kilimanjaro", "en-US", "en-US", False,
                                               DesignerSettings.WhichFrameworkVersion.V3_5, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, New AutoResetEvent(False), Nothing)
            ApplicationFolderHelper.OpenApplication(otherDir, True)
            WaitUntil(Function() Not ContextManager.IsUILocked, messages)
            Assert.Equal("Other", WebConfigFolder(form))
            Assert.Empty(form.objPagePropertiesTabControl.tabpageSource.Controls)

            form.miFile_RecentApplications.MenuItems.Cast(Of MenuItem)().First(Function(item) item.Text.EndsWith(_appDir)).PerformClick()
            WaitUntil(Function() Not ContextManager.IsUILocked, messages)
            Assert.Equal("Shop", WebConfigFolder(form))
        End Using
        Assert.Empty(messages)
    End Sub

    ' The folder of the Web.config the explorer lists among the application's pages.
    Private Shared Function WebConfigFolder(ByVal form As MainForm) As String
        Dim webConfig As TreeNode = form.objTreeView.PresentationLayerNode.Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "Web.config")
        Return Path.GetFileName(Path.GetDirectoryName(CStr(webConfig.Tag).Replace("\"c, "/"c)))
    End Function

    Private Shared Sub AnswerFramework20Warning()
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = ".NET Framework 2.0 Not Installed").ToArray()
            box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Yes").PerformClick()
        Next
    End Sub

    ' The main window as Main shows it, with the application opened as File > Open Application
    ' opens a folder chosen in the folder dialog.
    Private Function ShowMainWindowWithShopOpen(Optional ByVal culture As String = "en-US", Optional ByVal framework As DesignerSettings.WhichFrameworkVersion = DesignerSettings.WhichFrameworkVersion.V3_5) As MainForm
        CreateShop(False, culture, framework)
        Dim form As New MainForm(New String() {})
        form.Show()
        ' A failed open reports in a message box: it is closed after 20 s so the test ends.
        Using closer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf TestWindows.CloseDialogs)), Nothing, 20000, 2000)
            ApplicationFolderHelper.OpenApplication(_appDir, True)
            Dim waitUntil As DateTime = DateTime.Now.AddSeconds(30)
            Do While ContextManager.IsUILocked AndAlso DateTime.Now < waitUntil
                Application.DoEvents()
                Thread.Sleep(20)
            Loop
        End Using
        Return form
    End Function

    <Fact>
    Public Sub OpenApplicationMakesTheFolderTheOpenApplication()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            Assert.False(ContextManager.IsUILocked)
            Assert.Equal(_appDir, SharedUtils.GetApplicationDirectory())
            Assert.Equal("Shop", ApplicationFunctions.GetApplicationName())
            Assert.StartsWith("Shop - ", form.Text)
            Assert.True(form.miFile_CloseApplication.Enabled)
        End Using
    End Sub

    ' File > Open Application on a folder that holds no application is refused; one whose page
    ' style is not installed fails to open and leaves no application open.
    <Fact>
    Public Sub OpenApplicationRefusesAFolderThatIsNoApplication()
        Dim messages As New List(Of String)
        Using form As New MainForm(New String() {})
            form.Show()
            Directory.CreateDirectory(_root)
            Using closer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf TestWindows.CloseDialogs)), Nothing, 3000, 2000)
                ApplicationFolderHelper.OpenApplication(_root, True)
            End Using
            Assert.False(ApplicationFunctions.IsApplicationOpen)

            CreateShop(False, "en-US")
            Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings(_appDir)
            settings.SetOptionValue("Theme", "NoSuchStyle", Nothing)
            settings.SaveAppSettings()
            Using closer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf TestWindows.CloseDialogs)), Nothing, 3000, 2000)
                ApplicationFolderHelper.OpenApplication(_appDir, True)
                WaitUntil(Function() Not ContextManager.IsUILocked, messages)
            End Using
            Assert.Equal("", SharedUtils.GetApplicationDirectory())
            Assert.False(form.Text.StartsWith("Shop"))
            Assert.False(form.miBuild_Build.Enabled)
            Assert.False(form.miFile_CloseApplication.Enabled)
        End Using
    End Sub

    ' An application imported from its folder has its version read from its AppInfo.xml, so
    ' its tables are taken in instead of the import being aborted. The virtual directories it
    ' then makes need IIS, which is not here.
    <Fact>
    Public Sub ImportApplicationTakesInTheApplicationsTables()
        CreateShop(False, "en-US")
        SessionState.Item("AppDirectory") = _appDir
        Dim reports As New List(Of String)
        Dim onMessage As SectionHandler = Sub(sender, e) reports.Add(e.Message)
        AddHandler MessageHub.Instance.StatusMessage, onMessage
        Try
            Record.Exception(Sub() ApplicationImporter.ImportApplication(_appDir))
        Finally
            RemoveHandler MessageHub.Instance.StatusMessage, onMessage
        End Try
        Assert.Contains("Updated tables in GalvaVik Designer database.", reports)
        Assert.DoesNotContain("Application import aborted.", reports)
    End Sub

    ' The connections of an application in another folder (as an import checks them) are those
    ' of its own Web.config, and one added to them is saved there, not in the open application's.
    <Fact>
    Public Sub ConnectionsByDirectoryAreThoseOfThatApplication()
        Dim other As String = Path.Combine(_root, "Other")
        For Each folder As String In New String() {_appDir, other}
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, "Web.config"), "<configuration><appSettings /></configuration>")
        Next
        SessionState.Item("AppDirectory") = _appDir
        Dim connections As New DatabaseConnectionManager(other, DatabaseConnectionManager.RetrievalType.ByDirectory)
        Assert.True(connections.AddConnection(TestDatabases.MySqlConnection("DatabaseOther1", _database)))
        Assert.Contains("DatabaseOther1", File.ReadAllText(Path.Combine(other, "Web.config")))
        Assert.DoesNotContain("DatabaseOther1", File.ReadAllText(Path.Combine(_appDir, "Web.config")))
    End Sub

    ' File > Open Application, with Shop (framework 2.0, its tables' classes written) open, on a
    ' copy of it made older by hand (its AppInfo.xml names 0.9.0): the copy opens through the
    ' migration wizard, whose steps are passed with Next. The copy, not Shop, is backed up,
    ' upgraded and left at the designer's version and open; its tables' classes are moved back
    ' from their backups without a word, and it has the project files and style sheets of a new
    ' application. Its Sign In page (named with capitals) is found by the migration.
    <Fact>
    Public Sub OlderApplicationOpensThroughTheMigrationWizard()
        CreateShopDatabase()
        Dim messages As New List(Of String)
        Dim stepsSeen As New List(Of String)
        Dim oldDir As String = _root & "\ShopOld"
        Using form As MainForm = ShowMainWindowWithShopOpen("en-US", DesignerSettings.WhichFrameworkVersion.V2_0)
            AddShopConnection()
            LinkTablesInTheTablesStep(messages, "Customers", "Orders")
            ' The Sign In page the security wizard makes (Web.config's Login names Security/SignIn.aspx).
            SecurityWizardTests.MakeSignInPage(_appDir)
            BaseClasses.Utils.FileUtils.CopyDirectory(_appDir, oldDir)
            Dim appInfo As String = Path.Combine(oldDir, AppInfoSettings.FileName)
            File.WriteAllText(appInfo, File.ReadAllText(appInfo).Replace("<Version>" & SharedUtils.GetVersionMajorMinorBuild() & "<", "<Version>0.9.0<"))
            Dim shopAppInfo As String = File.ReadAllText(Path.Combine(_appDir, AppInfoSettings.FileName))
            Using driver As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(Sub() PassMigrationWizard(stepsSeen, messages))), Nothing, 2000, 1000)
                ApplicationFolderHelper.OpenApplication(oldDir, True)
                WaitUntil(Function() Not ContextManager.IsUILocked, messages)
            End Using
            Assert.Empty(messages)
            Assert.Equal(New String() {"MWInfoStep", "MWBackupStep", "MWMigrateStep", "MWCodeCustomizationStep", "MWFinishStep"}, stepsSeen.Distinct().ToArray())
            Assert.True(Directory.Exists(oldDir & " Backup"))
            Assert.False(Directory.Exists(_appDir & " Backup"))
            Assert.Equal(shopAppInfo, File.ReadAllText(Path.Combine(_appDir, AppInfoSettings.FileName)))
            Assert.Equal(SharedUtils.GetVersionMajorMinorBuild(), AppInfoSettings.GetApplicationSettings(oldDir).GetOptionString("Version", Nothing, ""))
            Assert.Equal(oldDir, SharedUtils.GetApplicationDirectory())
            Assert.True(form.miFile_CloseApplication.Enabled)
            Assert.Equal("", File.ReadAllText(Path.Combine(oldDir, "MigrationCustomCode.txt")))
            For Each classFile As String In New String() {"Business Layer\CustomersRecord.vb", "Business Layer\OrdersTable.vb", "Data Access Layer\CustomersSqlTable.vb"}
                Assert.Equal(File.ReadAllText(Path.Combine(_appDir, "App_Code", classFile)), File.ReadAllText(Path.Combine(oldDir, "App_Code", classFile)))
            Next
            For Each newFile As String In New String() {"Shop.sln", "Shop.vbproj", "Styles\Style.css"}
                Assert.True(File.Exists(Path.Combine(oldDir, newFile)), newFile)
            Next
            Assert.False(File.Exists(Path.Combine(oldDir, "Shop Deployment.sln")))
        End Using
    End Sub

    ' Notes the migration wizard's step and presses Next, or Finish on its last step; a message
    ' box is noted and closed.
    Private Shared Sub PassMigrationWizard(ByVal stepsSeen As List(Of String), ByVal messages As List(Of String))
        TestWindows.CloseMessageBoxes(messages)
        Dim dialog As MigrationWizardDialog = Application.OpenForms.OfType(Of MigrationWizardDialog)().FirstOrDefault()
        If dialog Is Nothing OrElse dialog.Wizard Is Nothing OrElse Application.OpenForms.OfType(Of StatusDialog)().Any() Then Return
        Dim wizard As MigrationWizard = dialog.Wizard
        stepsSeen.Add(wizard.CurrentStep.GetType().Name)
        ' A wizard that does not get on is closed, so the test ends.
        If stepsSeen.Count > 20 Then
            dialog.Close()
            Return
        End If
        If wizard.WizardNextButton.Enabled Then
            CType(wizard.WizardNextButton, Button).PerformClick()
        Else
            CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
        End If
    End Sub

    ' The migration wizard's Backup step, with the folder that holds the application given as the
    ' backup folder: the step refuses it and stays, and the application's folder is left as it
    ' was, though every question is answered Yes.
    <Fact>
    Public Sub BackupStepRefusesTheFolderHoldingTheApplicationAndKeepsIt()
        Dim appDir As String = Path.Combine(_root, "Shop")
        Directory.CreateDirectory(appDir)
        File.WriteAllText(Path.Combine(appDir, "Default.aspx"), "page")
        SessionState.Item("AppDirectory") = appDir
        SessionState.Item("AppShortName") = "Shop"
        Try
            Using backupStep As New MWBackupStep(), yes As New System.Windows.Forms.Timer() With {.Interval = 200}
                AddHandler yes.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.DialogResult = DialogResult.Yes)
                yes.Start()
                backupStep.OnShowStep(Nothing)
                backupStep.tbxBackupDirectory.Text = _root
                Dim validation As New System.ComponentModel.CancelEventArgs()
                backupStep.OnValidateStep(validation)
                Assert.True(validation.Cancel)
            End Using
            Assert.True(File.Exists(Path.Combine(appDir, "Default.aspx")))
        Finally
            SessionState.Remove("AppShortName")
        End Try
    End Sub

    <Fact>
    Public Sub CloseApplicationLeavesNoApplicationOpen()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            form.miFile_CloseApplication.PerformClick()
            Assert.False(ApplicationFunctions.IsApplicationOpen)
            Assert.False(form.miFile_CloseApplication.Enabled)
            Assert.True(form.miFile_OpenApplication.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SaveEndsTheEditInProgress()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            ContextManager.SaveContext = ContextManager.SaveState.FileEditInProgress
            form.miFile_Save.PerformClick()
            Assert.Equal(ContextManager.SaveState.Disabled, ContextManager.SaveContext)
        End Using
    End Sub

    ' The Tables step on the open application (Tools > Application Wizard, or the new application
    ' once its connection is added): the step's worker reads each chosen table of the
    ' connection's database and writes its table definition file and its data access and
    ' business classes into the application, where the explorer and the build read them.
    <Fact>
    Public Sub TablesStepWritesTheDefinitionAndClassesOfEachChosenTable()
        CreateShopDatabase()
        Dim messages As New List(Of String)
        Using form As MainForm = ShowMainWindowWithShopOpen()
            Dim connection As DatabaseConnection = AddShopConnection()
            Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.TableSelectionStepName, False)
                wizard.Show()
                ' The step's list of databases opens on the connection's database of its server.
                Dim selection As DatabaseTableSelection = CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep).userDatabaseTableSelection
                selection.Initialize(New DatabaseConnection() {connection}, wizard.SchemaMgr, New TableInfo() {}, False, False)
                Assert.Equal("&Databases on 127.0.0.1:", selection.lblDatabases.Text)
                Assert.Equal(_database, selection.treeServers.SelectedNode.Text)
                LinkTables(wizard, messages, "Customers", "Orders")
            End Using
        End Using
        Assert.Empty(messages)
        Dim dataAccess As String = Path.Combine(_appDir, "App_Code", "Data Access Layer")
        For Each table As String In New String() {"Customers", "Orders"}
            Assert.Contains("<XMLDefinition", File.ReadAllText(Path.Combine(dataAccess, NamingPolicy.GetTbfFileName(table))))
            Assert.True(File.Exists(Path.Combine(dataAccess, NamingPolicy.GetTableSqlAccessClassFileName(table, System.Management.CodeLanguage.VB))))
            Assert.True(File.Exists(Path.Combine(_appDir, "App_Code", "Business Layer", NamingPolicy.GetRecordClassFileName(table, System.Management.CodeLanguage.VB))))
        Next
        Assert.Equal(2, DesignerContext.GetApplicationTables(False).Count)
    End Sub

    ' The Tables step's "Show system databases" box: ticked, the list of databases also holds the
    ' server's own information_schema; unticked, it does not.
    <Fact>
    Public Sub TablesStepListsTheSystemDatabasesWhenTheBoxIsTicked()
        CreateShopDatabase()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            Dim connection As DatabaseConnection = AddShopConnection()
            Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.TableSelectionStepName, False)
                wizard.Show()
                Dim selection As DatabaseTableSelection = CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep).userDatabaseTableSelection
                selection.Initialize(New DatabaseConnection() {connection}, wizard.SchemaMgr, New TableInfo() {}, False, False)
                Dim names As Func(Of List(Of String)) = Function() selection.treeServers.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
                Assert.DoesNotContain("information_schema", names())
                selection.cbxShowSystemDbs.Checked = True
                Assert.Contains("information_schema", names())
                Assert.Contains(_database, names())
            End Using
        End Using
    End Sub

    ' The table selection with a MySQL connection saved without its password: expanding the
    ' database fails and is cancelled, but the database keeps its Tables and Views nodes, so once
    ' the password is given it expands and lists its tables.
    <Fact>
    Public Sub TableSelectionKeepsADatabaseExpandableAfterItsConnectionFails()
        CreateShopDatabase()
        Dim connection As DatabaseConnection = TestDatabases.MySqlConnection("DatabaseShop1", _database)
        connection.Password = ""
        Using selection As New DatabaseTableSelectionAW()
            selection.Initialize(Nothing, New DatabaseConnection() {connection}, Nothing, True, False)
            Dim dbNode As TreeNode = selection.tvAvailableTables.Nodes(0).Nodes(0)
            dbNode.Expand()
            Assert.False(dbNode.IsExpanded)
            Assert.Equal("Tables", dbNode.Nodes(0).Text)
            CType(dbNode.Tag, DatabaseConnection).Password = "galvavik"
            dbNode.Expand()
            Assert.Contains("Customers", dbNode.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        End Using
    End Sub

    ' Databases > Synchronize Database Schema on the application the Tables step has just linked
    ' its tables to, left open: a column added in the database is written into the table's
    ' definition file.
    <Fact>
    Public Sub SynchronizeAfterTheTablesStepWritesAnAddedColumnIntoTheDefinition()
        CreateShopDatabase()
        Dim messages As New List(Of String)
        Using form As MainForm = ShowMainWindowWithShopOpen()
            AddShopConnection()
            LinkTablesInTheTablesStep(messages, "Customers", "Orders")
            Execute("ALTER TABLE " & _database & ".Customers ADD COLUMN Phone VARCHAR(20)")
            form.miTools_Relink_RefreshAllSchema.PerformClick()
        End Using
        Assert.Empty(messages)
        Dim definitionFile As String = Path.Combine(_appDir, "App_Code", "Data Access Layer", NamingPolicy.GetTbfFileName("Customers"))
        Assert.NotNull(New XmlTableDefinition(definitionFile).GetColumnByAnyName("Phone"))
    End Sub

    ' Tools > Application Generation Options with only Show Table and Add Record ticked and the
    ' page location Pages: a table the Tables step adds is planned and written with those two
    ' pages alone, in Pages.
    <Fact>
    Public Sub TablesStepMakesOnlyThePageKindsTickedInTheChosenLocation()
        CreateShopDatabase()
        Dim messages As New List(Of String)
        Using form As MainForm = ShowMainWindowWithShopOpen()
            AddShopConnection()
            DesignerApplicationSettings.Current.StdPages = "VT,AR"
            DesignerApplicationSettings.Current.LayoutFileLocation = "Pages"
            Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.TableSelectionStepName, False)
                wizard.Show()
                LinkTables(wizard, messages, "Customers")
                Dim pages() As PreDefinedPageProperties = wizard.PredefinedMgr.GetTablePages(wizard.SchemaMgr.GetCurrentlyLinkedTableDefinitions()(0), wizard.SchemaMgr)
                Assert.Equal(New String() {"Pages/ShowCustomersTable", "Pages/AddCustomersRecord"}, Array.ConvertAll(pages, Function(p) p.DestinationDirectory & "/" & p.DestinationLayoutPageName))
            End Using
        End Using
        Assert.Empty(messages)
        Assert.Equal(New String() {"AddCustomersRecord.html", "ShowCustomersTable.html"}, Directory.GetFiles(Path.Combine(_appDir, "Pages"), "*.html").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.False(Directory.Exists(Path.Combine(_appDir, "Customers")))
    End Sub

    ' The database: Customers, Orders (with a foreign key to Customers) and Products.
    Private Sub CreateShopDatabase()
        Execute("CREATE DATABASE " & _database)
        Execute("CREATE TABLE " & _database & ".Customers (CustomerID INT PRIMARY KEY, Name VARCHAR(50))")
        Execute("CREATE TABLE " & _database & ".Orders (OrderID INT PRIMARY KEY, CustomerID INT, FOREIGN KEY (CustomerID) REFERENCES " & _database & ".Customers (CustomerID))")
        Execute("CREATE TABLE " & _database & ".Products (ProductID INT PRIMARY KEY, Title VARCHAR(50))")
    End Sub

    ' The open application's connection to the database, kept as the Database Server step keeps it.
    Private Function AddShopConnection() As DatabaseConnection
        Dim connection As BaseClasses.Configuration.DatabaseConnection = TestDatabases.MySqlConnection("DatabaseShop1", _database)
        Dim connections As New DatabaseConnectionManager()
        connections.CheckConnection(connection)
        Return connections.GetConnection("DatabaseShop1")
    End Function

    ' The Application Wizard opened on its Tables step for the open application, and the tables
    ' linked there as its worker links them (LinkTables).
    Private Shared Sub LinkTablesInTheTablesStep(ByVal messages As List(Of String), ByVal ParamArray tableNames As String())
        Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.TableSelectionStepName, False)
            wizard.Show()
            LinkTables(wizard, messages, tableNames)
        End Using
    End Sub

    ' What the Tables step's worker does with the tables chosen: each is linked to the open
    ' application with its definition, classes and pages.
    Private Shared Sub LinkTables(ByVal wizard As AppWizard, ByVal messages As List(Of String), ByVal ParamArray tableNames As String())
        Dim connection As DatabaseConnection = New DatabaseConnectionManager().GetConnection("DatabaseShop1")
        Dim tables As New ArrayList()
        For Each table As String In tableNames
            tables.Add(New TableToManage(table, connection, False))
        Next
        Dim worker As New TableSelectionThread(wizard, CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep), tables)
        worker.Start()
        WaitUntil(Function() Not worker.WorkThread.IsAlive, messages)
        Application.DoEvents()
    End Sub

    ' Finish > Build and Run: a build that fails (here: no application is open) is reported as
    ' failed, so no browser is started and the full regeneration asked for stays asked for.
    <Fact>
    Public Sub BuildAndRunReportsAFailedBuild()
        Dim messages As New List(Of String)
        Try
            Using form As New MainForm(New String() {})
                form.Show()
                Using wizard As New AppWizard(AppWizard.EditMode.NewApplication, AppWizard.ApplicationIntroStepName, False)
                    wizard.Show()
                    DesignerApplicationSettings.Current.RegenerateAll = True
                    Dim worker As New FinishThread(wizard, CType(wizard.GetStep(AppWizard.FinishStepName), FinishStep))
                    worker.Start()
                    WaitUntil(Function() Not worker.WorkThread.IsAlive, messages)
                    Application.DoEvents()
                End Using
            End Using
            Assert.True(DesignerApplicationSettings.Current.RegenerateAll)
        Finally
            DesignerApplicationSettings.Current.RegenerateAll = False
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesTheMainWindow()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            form.miFile_Exit.PerformClick()
            Assert.True(form.IsDisposed OrElse Not form.Visible)
        End Using
    End Sub

    ' Tools > Application Wizard on the open application: the wizard opens at its Application
    ' Information with the application's own values, and Next saves the changed ones to the
    ' application without creating it again.
    <Fact>
    Public Sub ApplicationWizardOnTheOpenApplicationEditsItsSettings()
        Dim messages As New List(Of String)
        Using form As MainForm = ShowMainWindowWithShopOpen("de-DE")
            File.WriteAllText(Path.Combine(_appDir, "Web.config"), "<configuration />")
            Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.ApplicationInfoStepName, False)
                wizard.Show()
                wizard.ViewStep(AppWizard.ApplicationInfoStepName, False)
                Dim infoStep As ApplicationInfoStep = CType(wizard.GetStep(AppWizard.ApplicationInfoStepName), ApplicationInfoStep)
                Assert.Same(infoStep, wizard.GetCurrentStep())
                Assert.Equal("de-DE", infoStep.Formatting)
                Assert.Equal("de-DE", infoStep.Messages)
                For i As Integer = 0 To infoStep.cbMessages.Items.Count - 1
                    If CType(infoStep.cbMessages.Items(i), System.Web.UI.WebControls.ListItem).Value = "fr-FR" Then infoStep.cbMessages.SelectedIndex = i
                Next
                wizard.ClickNext()
                WaitUntil(Function()
                              Try
                                  Return AppInfoSettings.GetApplicationSettings(_appDir).GetOptionString("UICulture", Nothing, "") = "fr-FR" OrElse messages.Count > 0
                              Catch ex As Xml.XmlException
                                  ' The wizard's thread is writing AppInfo.xml at this moment.
                                  Return False
                              End Try
                          End Function, messages)
            End Using
        End Using
        Assert.Empty(messages)
        Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings(_appDir)
        Assert.Equal("fr-FR", settings.GetOptionString("UICulture", Nothing, ""))
        Assert.Equal("de-DE", settings.GetOptionString("Culture", Nothing, ""))
        Assert.Equal("<configuration />", File.ReadAllText(Path.Combine(_appDir, "Web.config")))
    End Sub

    ' Tools > Application Wizard on the open application: its Tables step is in edit mode too.
    <Fact>
    Public Sub ApplicationWizardOnTheOpenApplicationHasItsTablesStepInEditMode()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.ApplicationInfoStepName, False)
                wizard.Show()
                Assert.True(CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep).IsEditMode)
            End Using
        End Using
    End Sub

    ' Tools > Application Wizard on the open application: the wizard shows the tables linked to
    ' it; Finish from its first step saves a new virtual directory and a table added and closes
    ' the wizard; opened again, the wizard shows both.
    <Fact>
    Public Sub ApplicationWizardFinishSavesTheChangesAndTheyStay()
        CreateShopDatabase()
        Dim messages As New List(Of String)
        Dim linked As String() = Nothing
        Dim reopened As String() = Nothing
        Dim virtualDirectory As String = Nothing
        Using form As MainForm = ShowMainWindowWithShopOpen()
            AddShopConnection()
            LinkTablesInTheTablesStep(messages, "Customers", "Orders")
            ' A wizard that does not close is closed after 60 s, so the test ends.
            Using closer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf TestWindows.CloseDialogs)), Nothing, 60000, 5000),
                  answer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf AnswerFramework20Warning)), Nothing, 3000, 1000)
                WhenWizardShown(Sub(wizard)
                                    Dim tables As TableSelectionStep = CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep)
                                    linked = tables.GetSelectedTables().Select(Function(table) table.TableName).OrderBy(Function(name) name).ToArray()
                                    tables.userDatabaseTableSelection.AddToSelectedTree(New TableInfo("127.0.0.1", _database, "Products", "Products", TableDefinition2.TABLETYPES.GENERIC))
                                    CType(wizard.GetCurrentStep(), ApplicationInfoStep).txtAppVirtualDirectory.Text = "ShopWeb"
                                    wizard.FinishButton.PerformClick()
                                End Sub)
                form.miTools_ApplicationWizard.PerformClick()
                Assert.Empty(Application.OpenForms.OfType(Of AppWizardDialog)())
                Assert.Equal("ShopWeb", AppInfoSettings.GetApplicationSettings(_appDir).GetOptionString("VirtualDirectory", Nothing, ""))

                WhenWizardShown(Sub(wizard)
                                    virtualDirectory = CType(wizard.GetCurrentStep(), ApplicationInfoStep).txtAppVirtualDirectory.Text
                                    Dim tables As TableSelectionStep = CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep)
                                    reopened = tables.GetSelectedTables().Select(Function(table) table.TableName).OrderBy(Function(name) name).ToArray()
                                    wizard.CancelButton.PerformClick()
                                End Sub)
                form.miTools_ApplicationWizard.PerformClick()
            End Using
        End Using
        Assert.Empty(messages)
        Assert.Equal(New String() {"Customers", "Orders"}, linked)
        Assert.Equal("ShopWeb", virtualDirectory)
        Assert.Equal(New String() {"Customers", "Orders", "Products"}, reopened)
        Assert.True(File.Exists(Path.Combine(_appDir, "App_Code", "Data Access Layer", NamingPolicy.GetTbfFileName("Products"))))
    End Sub

    ' Runs act on the Application Wizard once its dialog is open (the dialog is modal).
    Private Shared Sub WhenWizardShown(ByVal act As Action(Of AppWizard))
        Dim timer As New System.Windows.Forms.Timer()
        timer.Interval = 500
        AddHandler timer.Tick, Sub()
                                   Dim open As AppWizardDialog = Application.OpenForms.OfType(Of AppWizardDialog)().FirstOrDefault()
                                   If open Is Nothing Then Return
                                   timer.Dispose()
                                   act(open.WizardRef)
                               End Sub
        timer.Start()
    End Sub

End Class
