' Sets up and starts the designer's main window and holds its shared state. Main reads the command
' line and runs the system checks, then starts the form inside a loop that builds a fresh MainForm
' each time the user chooses to retry after a startup failure. The constructor sets the static
' Instance, builds the menus, tool bar, tabs, output area and docking, and registers the
' entity-change handler. It also starts background work for internet detection and XSL compiling,
' and restores the saved window place and size. Typed delegates expose the UI lock, tree refresh,
' run and build handlers, migration tables are read lazily from Migration60.xml into shared
' caches, and Dispose undoes the registration the constructor made.
Imports System.IO
Imports System.Threading
Imports Microsoft.Practices.EnterpriseLibrary
Imports System.Security.Principal
Imports System.Management
Imports Microsoft.Win32
Imports System.Xml

Imports GalvaVik.Build
Imports GalvaVik.CustomizeForm

Imports System.Xml.XPath

Namespace DesignerUI.Main

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Members"
#Region ":: Crash Report"

    ''' <summary>
    ''' Each delegate type matches the signature of one Handle method below; the Build delegate's
    ''' three ByRef parameters line up with HandleBuildApplication's optional ByRef parameters.
    ''' </summary>
    Delegate Sub LockDesignerUIDelegate()
    Delegate Sub UnLockDesignerUIDelegate()
    Delegate Sub RefreshTreeDelegate()
    Delegate Sub RunApplicationDelegate()
    Delegate Sub BuildApplicationDelegate(ByRef done As Threading.AutoResetEvent, _
                        ByRef owner As Form, _
                        ByRef buildDlg As Designer.BuildProgressForm)
    ''' <summary>
    ''' Each delegate is created once per form and bound to this form, and the read-only properties
    ''' below hand out that same instance. HandleBuildApplication is a Function, so when it is
    ''' called through the Sub delegate its Boolean result is dropped; a caller that needs to know
    ''' whether the build worked must call the method directly.
    ''' </summary>
    Private _lockDesignerUI As New LockDesignerUIDelegate(AddressOf Me.HandleLockDesignerUI)
    Private _unLockDesignerUI As New UnLockDesignerUIDelegate(AddressOf Me.HandleUnLockDesignerUI)
    Private _refreshTree As New RefreshTreeDelegate(AddressOf Me.HandleRefreshTree)
    Private _runApplication As New RunApplicationDelegate(AddressOf Me.HandleRunApplication)
    Private _buildApplication As New BuildApplicationDelegate(AddressOf Me.HandleBuildApplication)

    Friend ReadOnly Property LockDesignerUI() As LockDesignerUIDelegate
        Get
            Return _lockDesignerUI
        End Get
    End Property

    Friend ReadOnly Property UnLockDesignerUI() As UnLockDesignerUIDelegate
        Get
            Return _unLockDesignerUI
        End Get
    End Property

    Friend ReadOnly Property RefreshTree() As RefreshTreeDelegate
        Get
            Return _refreshTree
        End Get
    End Property

    Friend ReadOnly Property RunApplication() As RunApplicationDelegate
        Get
            Return _runApplication
        End Get
    End Property

    Friend ReadOnly Property BuildApplication() As BuildApplicationDelegate
        Get
            Return _buildApplication
        End Get
    End Property

    Friend Sub HandleLockDesignerUI()

        ' The dialog variable starts as Nothing and is not used after ContextManager returns.
        Dim lockDialog As StatusDialog = Nothing
        ContextManager.LockDesignerUI(lockDialog)

    End Sub

    Friend Sub HandleUnLockDesignerUI()

        ' Counterpart of HandleLockDesignerUI, handled by the same ContextManager.
        ContextManager.UnLockDesignerUI()

    End Sub

    Friend Sub HandleRefreshTree()

        objTreeView.RefreshAndSelect("", True)

    End Sub

    Friend Sub HandleRunApplication()

        ' The pending status message doubles as the page to start on. It is read first, then
        ' cleared before ReopenProject, so a later run does not pick up the same value again.
        Dim startPage As String = RegenerationManager.StatusMessage
        RegenerationManager.StatusMessage = Nothing
        RegenerationManager.ReopenProject(True, startPage)

    End Sub

    ''' <summary>
    ''' done, owner and buildDlg are ByRef to match BuildApplicationDelegate, and Optional for direct callers.
    ''' Returns False when the build failed (the Application Wizard's FinishThread reports it).
    ''' </summary>
    Friend Function HandleBuildApplication(Optional ByRef done As Threading.AutoResetEvent = Nothing, _
                                      Optional ByRef owner As Form = Nothing, _
                                      Optional ByRef buildDlg As Designer.BuildProgressForm = Nothing) As Boolean

        ' With a build dialog, done is passed on to OpenOrCreateProject. Without one, done is set here after
        ' OpenOrCreateProject returns, so a waiter is released in both cases.
        Dim built As Boolean
        If Not IsNothing(buildDlg) Then
            built = RegenerationManager.OpenOrCreateProject(False, False, False, True, Nothing, Designer.DesignerSettings.Current.UsePreCompilation, owner, buildDlg, done, False, True)
        Else
            built = RegenerationManager.OpenOrCreateProject(False, False, False, True, Nothing, Designer.DesignerSettings.Current.UsePreCompilation, owner, Nothing, Nothing, False, True)
            If Not IsNothing(done) Then
                done.Set()
            End If
        End If
        Return built

    End Function

    Public ReadOnly Property ProcessBuildApplicationOnAppwizProp() As BuildWaitHandler
        Get
            ' Each read builds a new BuildWaitHandler bound to ProcessBuildApplicationOnAppwiz on
            ' this form, so two reads give two distinct delegate objects.
            Return New BuildWaitHandler(AddressOf ProcessBuildApplicationOnAppwiz)
        End Get
    End Property

    Public Sub RaiseCBFHasChangedEvent()
        ' Lets code outside the class raise CBFHasChanged, since a VB event can only be raised
        ' directly by its declaring class.
        RaiseEvent CBFHasChanged()
    End Sub

#End Region

#Region ":: Migration"
    ''' <summary>
    ''' Shared caches filled on first read by MigrationPanelPath and MigrationXSLTemplate. Nothing
    ''' means the table is not yet loaded or the last load failed, and in both cases the next read
    ''' tries the file again.
    ''' </summary>
    Private Shared _MigrationPanelPath As Hashtable = Nothing
    Private Shared _MigrationXSLTemplate As Hashtable = Nothing

    ''' <summary>
    ''' Per-form lists created with the form. The setters replace the list reference rather than its
    ''' contents, so code still holding an old list no longer sees the form's current one.
    ''' </summary>
    Private _undefinedAppinfoMigration As ArrayList = New ArrayList
    Private _undefinedAppinfoMigration60 As ArrayList = New ArrayList
    Private _notPresentAppinfoMigration60 As ArrayList = New ArrayList
    Private _promptToDisableSecurity As Boolean = True
    Friend Property UndefinedAppinfoMigration() As ArrayList
        Get
            Return _undefinedAppinfoMigration
        End Get
        Set(ByVal value As ArrayList)
            _undefinedAppinfoMigration = value
        End Set
    End Property
    Friend Property UndefinedAppinfoMigration60() As ArrayList
        Get
            Return _undefinedAppinfoMigration60
        End Get
        Set(ByVal value As ArrayList)
            _undefinedAppinfoMigration60 = value
        End Set
    End Property
    Friend Property NotPresentAppinfoMigration60() As ArrayList
        Get
            Return _notPresentAppinfoMigration60
        End Get
        Set(ByVal value As ArrayList)
            _notPresentAppinfoMigration60 = value
        End Set
    End Property
    Friend Property CurrentMigrationUtils() As Designer.ProjectUpgrader
        Get
            Return _currentMigrationUtils
        End Get
        Set(ByVal value As Designer.ProjectUpgrader)
            _currentMigrationUtils = value
        End Set
    End Property
    Friend Property PromptToDisableSecurity() As Boolean
        Get
            Return _promptToDisableSecurity
        End Get
        Set(ByVal value As Boolean)
            _promptToDisableSecurity = value
        End Set
    End Property
    ''' <summary>
    ''' These wizard, editor and binder size and location properties only store and return values;
    ''' nothing here checks them against the screen.
    ''' </summary>
    Friend Property PageBuilderTableWizardSize() As [Size]
        Get
            Return _pageBuilderTableWizardSize
        End Get

        Set(ByVal Value As [Size])
            _pageBuilderTableWizardSize = Value
        End Set
    End Property

    Friend Property HTMLSnippetEditorLocation() As Point
        Get
            Return _htmlSnippetEditordLocation
        End Get
        Set(ByVal Value As Point)
            _htmlSnippetEditordLocation = Value
        End Set
    End Property

    Friend Property HTMLSnippetEditorSize() As [Size]
        Get
            Return _htmlSnippetEditordSize
        End Get
        Set(ByVal Value As [Size])
            _htmlSnippetEditordSize = Value
        End Set
    End Property
    Friend Property PageBuilderWizardLocation() As Point
        Get
            Return _pageBuilderWizardLocation
        End Get
        Set(ByVal Value As Point)
            _pageBuilderWizardLocation = Value
        End Set
    End Property
    Friend Property CurrentPageBuilderPanel() As PageBuilderPanel
        Get
            Return _currentPageBuilderPanel
        End Get
        Set(ByVal Value As PageBuilderPanel)
            _currentPageBuilderPanel = Value
        End Set
    End Property
    Public Property CanOverwriteReadOnlyFiles() As Boolean
        Get
            ' While the source-control feature is unavailable, the answer is always True, whatever
            ' the setting or any earlier Set.
            If Not Designer.EditionManager.IsFeatureAvailable(Designer.EditionManager.Features.SourceControl) Then Return True

            ' The field works as a tri-state: -1 means the setting has not been read yet, 1 allows
            ' overwriting and 0 forbids it. The setting is read once and then cached, so a later
            ' change to OverrideReadOnly is not seen here.
            If _canOverwriteReadOnlyFiles = -1 Then
                If Designer.DesignerSettings.Current.OverrideReadOnly Then
                    _canOverwriteReadOnlyFiles = 1
                Else
                    _canOverwriteReadOnlyFiles = 0
                End If
            End If
            If _canOverwriteReadOnlyFiles = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Set stores 1 or 0, which also stops the getter from ever reading the designer
            ' setting afterwards.
            If Value Then
                _canOverwriteReadOnlyFiles = 1
            Else
                _canOverwriteReadOnlyFiles = 0
            End If
        End Set
    End Property

    ' Settable property used in Alter Table
    Public Property NumberOfPages() As Integer
        Get
            Return _numberOfPages
        End Get
        Set(ByVal Value As Integer)
            _numberOfPages = Value
        End Set
    End Property
    Public Property NumberOfTables() As Integer
        Get
            Return _numberOfTables
        End Get
        Set(ByVal Value As Integer)
            _numberOfTables = Value
        End Set
    End Property
    Friend Property CurrentStateManager() As PageStateManager
        Get
            Return _currentStateManager
        End Get
        Set(ByVal Value As PageStateManager)
            _currentStateManager = Value
        End Set
    End Property
    Friend Property CurrentDesignAndPreviewPage() As DesignAndPreviewPage
        Get
            Return _currentDesignAndPreviewPage
        End Get
        Set(ByVal Value As DesignAndPreviewPage)
            _currentDesignAndPreviewPage = Value
        End Set
    End Property
    Friend Property LastBinderTab() As DesignerStartup.StartingTab
        Get
            Return _lastBinderTab
        End Get
        Set(ByVal Value As DesignerStartup.StartingTab)
            _lastBinderTab = Value
        End Set
    End Property
    Public Property DotNetProjectResolver() As ActiproSoftware.SyntaxEditor.AdvanceDotNetProjectResolver
        Get
            Return _dotNetProjectResolver
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.AdvanceDotNetProjectResolver)
            _dotNetProjectResolver = value
        End Set
    End Property
    Friend Property LastBinderMode() As DesignerStartup.BindingMode
        Get
            Return _lastBinderMode
        End Get
        Set(ByVal Value As DesignerStartup.BindingMode)
            _lastBinderMode = Value
        End Set
    End Property
    Friend Property BinderSize() As [Size]
        Get
            Return _binderSize
        End Get
        Set(ByVal Value As [Size])
            _binderSize = Value
        End Set
    End Property
    Friend Property BinderLocation() As Point
        Get
            Return _binderLocation
        End Get
        Set(ByVal Value As Point)
            _binderLocation = Value
        End Set
    End Property
    Friend Property BinderIsMaximized() As Boolean
        Get
            Return _binderIsMaximized
        End Get
        Set(ByVal Value As Boolean)
            _binderIsMaximized = Value
        End Set
    End Property

    ''' <summary>
    ''' Built on first read from the PanelPathConversions section of Migration60.xml, where each
    ''' Path child maps its fileName to its newPath. For example, a Path with fileName A.xml and
    ''' newPath Sub/A.xml makes the lookup of A.xml return Sub/A.xml.
    ''' </summary>
    Public Shared ReadOnly Property MigrationPanelPath() As Hashtable
        Get
            Try
                If IsNothing(_MigrationPanelPath) Then
                    Dim migrationXMLPath As String = Designer.SharedUtils.GetDesignerPath("Xml", "Migration60.xml")

                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(migrationXMLPath)
                    Dim migrationDataNode As XmlNode = xmlDoc.SelectSingleNode("MigrationData")

                    Dim migration60PanelPath As New Hashtable
                    Dim migrationNode As XmlNode
                    For Each migrationNode In migrationDataNode.ChildNodes
                        Select Case migrationNode.LocalName
                            Case "PanelPathConversions"
                                Dim convertNode As XmlNode
                                For Each convertNode In migrationNode.ChildNodes
                                    Select Case convertNode.LocalName
                                        Case "Path"
                                            ' A repeated fileName makes Add throw, and a missing
                                            ' attribute gives a null reference. Either one lands
                                            ' in the Catch below, which discards the partly built
                                            ' table.
                                            migration60PanelPath.Add(convertNode.Attributes("fileName").Value, convertNode.Attributes("newPath").Value)
                                    End Select
                                Next
                        End Select
                    Next
                    ' The table is published only after the whole file is parsed, so any failure
                    ' leaves the cache as Nothing.
                    _MigrationPanelPath = migration60PanelPath
                End If
            Catch ex As Exception
                ' ignore
            End Try
            ' Load errors are swallowed, so this can return Nothing and callers must allow for it.
            Return _MigrationPanelPath
        End Get
    End Property

    ''' <summary>
    ''' Same lazy load from the same file, but from the XslTemplateNameConversions section, where
    ''' each ConvertName child maps oldName to newXSLTemplateName. The file is loaded separately for
    ''' each of the two tables.
    ''' </summary>
    Public Shared ReadOnly Property MigrationXSLTemplate() As Hashtable
        Get
            Try
                If IsNothing(_MigrationXSLTemplate) Then
                    Dim migrationXMLPath As String = Designer.SharedUtils.GetDesignerPath("Xml", "Migration60.xml")

                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(migrationXMLPath)
                    Dim migrationDataNode As XmlNode = xmlDoc.SelectSingleNode("MigrationData")

                    Dim migration60PanelPath As New Hashtable
                    Dim migrationNode As XmlNode
                    For Each migrationNode In migrationDataNode.ChildNodes
                        Select Case migrationNode.LocalName
                            Case "XslTemplateNameConversions"
                                Dim convertNode As XmlNode
                                For Each convertNode In migrationNode.ChildNodes
                                    Select Case convertNode.LocalName
                                        Case "ConvertName"
                                            ' Keys are stored lower-cased with the invariant
                                            ' culture, so a lookup must lower-case the old name
                                            ' the same way; an oldName of Panel is stored under
                                            ' the key panel. Two oldName values that differ only
                                            ' in case collide here, Add throws, and the whole
                                            ' table is lost.
                                            migration60PanelPath.Add(BaseClasses.Utils.StringUtils.InvariantLCase(convertNode.Attributes("oldName").Value), convertNode.Attributes("newXSLTemplateName").Value)
                                    End Select
                                Next
                        End Select
                    Next
                    _MigrationXSLTemplate = migration60PanelPath
                End If
            Catch ex As Exception
                ' ignore
            End Try
            Return _MigrationXSLTemplate
        End Get
    End Property
#End Region

#Region ":: Flags"

    Private _changingAppExplorerNode As Boolean = False
    Friend Property ChangingAppExplorerNode() As Boolean
        Get
            Return _changingAppExplorerNode
        End Get
        Set(ByVal Value As Boolean)
            _changingAppExplorerNode = Value
        End Set
    End Property

    Private Shared _exiting As Boolean = False
    Private Shared _useDefaultCredentialsForProxy As Boolean = False
    Private Shared _isCredentialCheckFlagInitialized As Boolean = False

#End Region

#Region ":: Source Panel"

    Friend Property CurrentSourcePanelHeight() As Integer
        Get
            Return _currentSourcePanelHeight
        End Get
        Set(ByVal Value As Integer)
            _currentSourcePanelHeight = Value
        End Set
    End Property

#End Region

#Region ":: Status Message Update"
    ''' <summary>
    ''' Starts True, so status messages are shown until some code turns this off.
    ''' </summary>
    Private _ShouldDisplayStatusMessage As Boolean = True

    Friend Property ShouldDisplayStatusMessage() As Boolean
        Get
            Return _ShouldDisplayStatusMessage
        End Get
        Set(ByVal Value As Boolean)
            _ShouldDisplayStatusMessage = Value
        End Set
    End Property
#End Region

#Region ":: MainForm Global Events"
    Private Sub MainForm_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged


    End Sub

    Private Sub MainForm_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter


    End Sub

    Private Sub MainForm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

    End Sub
    ' Fix: Properties bar's mousewheel binding floating on forms breaks some design experience items
    Private Sub MainForm_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        'called to call ExitCurrentEntryField
        If Not objMainTabControl Is Nothing AndAlso Not objMainTabControl.GetSelectedPage() Is Nothing Then
            Dim propSourcePage As PagePropertiesSourcePage = CType(Designer.DesignerUtilities.FindControlByName(objMainTabControl.GetSelectedPage(), "PagePropertiesSourcePage"), PagePropertiesSourcePage)
            If Not IsNothing(propSourcePage) Then propSourcePage.ExitCurrentEntryField()
        End If

    End Sub

    ' Fix: PageDef changes lost in design mode without any visible indication
    Private Sub MainForm_KeyPress(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Any key pressed while the tree view does not have focus first makes the page on the
        ' selected tab leave its current entry field.
        If (Not objMainTabControl Is Nothing AndAlso Not objMainTabControl.GetSelectedPage() Is Nothing) Then
            If (Not objTreeView.Focused) Then
                Dim propSourcePage As PagePropertiesSourcePage = CType(Designer.DesignerUtilities.FindControlByName(objMainTabControl.GetSelectedPage(), "PagePropertiesSourcePage"), PagePropertiesSourcePage)
                If Not IsNothing(propSourcePage) Then propSourcePage.ExitCurrentEntryField()
            End If
        End If

        ' KeyData includes modifier bits, so only a plain F1 opens help. PerformClick reuses the
        ' Help Contents menu item's own handler rather than duplicating it.
        If Not IsNothing(e) AndAlso e.KeyData = System.Windows.Forms.Keys.F1 Then
            ' If user presses F1 then open the help contents
            If Not IsNothing(miHelp_Contents) AndAlso Not e.Shift AndAlso Not e.Control AndAlso Not e.Alt Then
                miHelp_Contents.PerformClick()
            End If
        End If
    End Sub

    Friend Property CustomizationWizardSize() As System.Drawing.Size
        Get
            Return _customizationWizardSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
            _customizationWizardSize = Value
        End Set
    End Property

    Friend Property CustomizationWizardLocation() As System.Drawing.Point
        Get
            Return _customizationWizardLocation
        End Get
        Set(ByVal Value As System.Drawing.Point)
            _customizationWizardLocation = Value
        End Set
    End Property

    Friend Property AutoBuildCCWRequested() As Boolean
        Get
            Return _autoBuildCCWRequested
        End Get
        Set(ByVal Value As Boolean)
            _autoBuildCCWRequested = Value
        End Set
    End Property

    Friend Property AutoBuildTelescopeRequested() As Boolean
        Get
            Return _autoBuildTelescopeRequested
        End Get
        Set(ByVal Value As Boolean)
            _autoBuildTelescopeRequested = Value
        End Set
    End Property

    ''' <summary>
    ''' PortNumber is a string and starts as -1, and WebServerProcessId also starts at -1, until
    ''' other code assigns them.
    ''' </summary>
    Private _portNumber As String = "-1"
    Friend Property PortNumber() As String
        Get
            Return _portNumber
        End Get
        Set(ByVal Value As String)
            _portNumber = Value
        End Set
    End Property

    Private _webServerProcessId As Integer = -1
    Friend Property WebServerProcessId() As Integer
        Get
            Return _webServerProcessId
        End Get
        Set(ByVal Value As Integer)
            _webServerProcessId = Value
        End Set
    End Property

    Friend Shared ReadOnly Property Instance() As MainForm
        Get
            ' Set in the constructor before InitializeComponent. It is Nothing until the first
            ' MainForm is built, and afterwards points at the most recently constructed form,
            ' including one rebuilt by the retry loop in Main.
            Return _instance
        End Get
    End Property

    ' Stores the SplashScreen process id if it exists
    Private Shared _splashProcessId As Integer = 0
    ''' <summary>
    ''' Stays 0 unless Main successfully parses a /pid argument.
    ''' </summary>
    Friend Shared Property SplashProcessId() As Integer
        Get
            Return _splashProcessId
        End Get
        Set(ByVal Value As Integer)
            _splashProcessId = Value
        End Set
    End Property

    Private Shared _isOffline As Boolean = False
    Friend Shared Property IsOffline() As Boolean
        Get
            Return _isOffline
        End Get
        Set(ByVal Value As Boolean)
            _isOffline = Value
        End Set
    End Property

    Private Shared _DialogIsOpen As Boolean = False
    Public Shared Property DialogIsOpen() As Boolean
        Get
            Return _DialogIsOpen
        End Get
        Set(ByVal Value As Boolean)
            _DialogIsOpen = Value
        End Set
    End Property

#End Region

    Friend Sub New(ByVal args() As String)

        ' The properties tab control is created first, so a failure there is wrapped with a clear
        ' message before anything else runs. Any exception leaving this constructor reaches the
        ' retry loop in Main.
        Try
            objPagePropertiesTabControl = New PagePropertiesTabControl()
            objPagePropertiesSourcePage = Nothing
        Catch ex As Exception
            Throw New Exception("Unable to instantiate PagePropertiesPage.", ex)
        End Try

        ' Instance and the state manager are set before InitializeComponent so both are already
        ' available to anything it triggers.
        _instance = Me
        _currentStateManager = New PageStateManager

        InitializeComponent()

        Dim showProgress As Boolean = True
        ' The code resolver is pointed at the .NET 3.5 install path when the application settings
        ' name that framework, and at the .NET 2.0 path for every other value.
        If Designer.AppInfoSettings.Current.GetFrameworkFromString() = Designer.DesignerSettings.WhichFrameworkVersion.NET35 Then
            Me.DotNetProjectResolver = New ActiproSoftware.SyntaxEditor.AdvanceDotNetProjectResolver(Me, objMainStatusBar, Designer.DesignerUtilities.GetFrameworkInstallPath(Designer.DesignerSettings.WhichFrameworkVersion.NET35, False), showProgress)
        Else
            Me.DotNetProjectResolver = New ActiproSoftware.SyntaxEditor.AdvanceDotNetProjectResolver(Me, objMainStatusBar, Designer.DesignerUtilities.GetFrameworkInstallPath(Designer.DesignerSettings.WhichFrameworkVersion.NET20, False), showProgress)
        End If

        Dim codePath As String = Designer.SharedUtils.GetCodePath()
        Designer.SharedUtils.GetVersion()

        LoadImages()
        InitializeMainMenu()
        InitializeMainToolBar()
        InitializeMainTabControl()
        InitializeOutputArea()
        InitializeDockingManager()

        CurrentSourcePanelHeight = -1

        ' The registration with HandlerRegistry is keyed by the type name. Dispose removes it with the same
        ' key, so both places must build the key the same way.
        AddHandler MainEntityChangeHandler.EntityChangeEvent, AddressOf HandleEntityChange
        HandlerRegistry.Register(Me.GetType().ToString(), New HandlerRegistry.RegistrationHandler(AddressOf HandleEntityChange))

        ' Lets the form see key presses before the focused child control, which MainForm_KeyPress
        ' relies on.
        KeyPreview = True

        ' Internet detection and both XSL compilations are started through TimeoutRunner rather
        ' than run inline in the constructor.
        StartInternetConnectionCheckingThread()
        LoadPageXSLCompilerThread()
        LoadMenuXSLCompilerThread()

        ' The previously selected values table and the connection attempt counter start empty and
        ' at zero for each new form, including one rebuilt by a retry.
        ConfigWizardPreviouslySelectedValues = New Hashtable
        _connectionAttempCounter = 0

        StartPosition = FormStartPosition.CenterScreen
        ' Saved coordinates are used only when both are present. Convert.ToInt16 accepts -32768 to
        ' 32767 and throws on other text, and a throw here reaches Main's retry loop. For example,
        ' X 120 and Y 80 place the form at (120, 80).
        If Designer.DesignerSettings.Current.WindowLocationX <> "" AndAlso Designer.DesignerSettings.Current.WindowLocationY <> "" Then
            Dim locationXText As String = Designer.DesignerSettings.Current.WindowLocationX
            Dim locationX As Short = 0
            If locationXText <> "" Then
                locationX = Convert.ToInt16(locationXText)
            End If
            Dim locationYText As String = Designer.DesignerSettings.Current.WindowLocationY
            Dim locationY As Short = 0
            If locationYText <> "" Then
                locationY = Convert.ToInt16(locationYText)
            End If
            Me.Location = New Point(locationX, locationY)
            ' A stored place is kept; centring applies only to the first start.
            StartPosition = FormStartPosition.Manual
        End If

        ' Width and height are also used only as a pair; otherwise the form opens at 1024 by 768.
        ' MainWindowSize then records whichever size was applied.
        If Designer.DesignerSettings.Current.WindowWidth <> "" AndAlso Designer.DesignerSettings.Current.WindowHeight <> "" Then
            Me.Width = Convert.ToInt16(Designer.DesignerSettings.Current.WindowWidth)
            Me.Height = Convert.ToInt16(Designer.DesignerSettings.Current.WindowHeight)
        Else
            Me.Size = New System.Drawing.Size(1024, 768)
        End If
        MainWindowSize = Me.Size

    End Sub

    ' Fix: If the user's computer locks-up when Designer is launched will not retry launch. 
    <STAThread()> _
    Public Shared Sub Main(ByVal args() As String)


        ' When the first argument is deactivate, the deactivation path runs and the process quits
        ' without opening the form. When it is /pid, the next argument is taken as the splash
        ' screen's process id.
        If args.Length > 0 Then
            ' 'deactivate' is a message from the uninstaller when deactivating the product
            If args(0).ToLower(Globalization.CultureInfo.InvariantCulture) = "deactivate" Then
                ' Every error in the deactivation steps is swallowed, so this branch always ends
                ' with Application.Exit and Return.
                Try
                    GalvaVik.Tools.M.A(False)
                    If Not GalvaVik.Tools.M.A(DirectCast(Nothing, Xheo.Licensing.ExtendedLicense)) Then
                        Designer.Logging.TracingUtils.LogTracingMessage("Deactivate:Command Line Uninstall", False)
                        GalvaVik.Tools.Activation.Deactivate()
                    End If
                Catch ex As Exception
                End Try
                Application.Exit()
                Return
            End If
            Try
                ' A missing second argument or a non-numeric one throws inside this Try, leaving
                ' SplashProcessId at 0.
                If args(0).ToLower(Globalization.CultureInfo.InvariantCulture) = "/pid" Then
                    SplashProcessId = CInt(args(1))
                End If
            Catch ex As Exception
                ' A bad value for SplashProcessId is non-fatal
            End Try
        End If


        ' The handler is attached before any form exists, so exceptions raised on the message loop
        ' go to it. The same handler is called by hand below for exceptions that escape
        ' Application.Run.
        Dim exceptionHandler As New ThreadExceptionHandler
        AddHandler Application.ThreadException, AddressOf exceptionHandler.OnThreadException
        ' Add runtime checks
        If RunSystemChecks() Then
            ' retry is cleared at the start of each pass, so the loop repeats only when the user
            ' presses OK in one of the messages below. Each retry builds a fresh MainForm with the
            ' same args.
            Dim retry As Boolean = True
            While retry
                Try
                    retry = False
                    Application.Run(New MainForm(args))
                Catch t As Exception

                    Dim exceptionEventArgs As New ThreadExceptionEventArgs(t)
                    exceptionHandler.OnThreadException(Nothing, exceptionEventArgs)

                    ' After the exception is handed to the handler, the support form is shown
                    ' modally before the retry question.
                    Dim formDeleteSound As New SupportForm
                    formDeleteSound.ShowDialog()
                    retry = False
                    ' A networking failure is recognised by the socket type name in either the
                    ' exception message or its stack trace, and gets a message naming that cause;
                    ' any other failure gets the general message.
                    If t.Message.IndexOf("System.Net.Sockets.Socket") >= 0 OrElse _
                        t.StackTrace.IndexOf("System.Net.Sockets.Socket") >= 0 Then
                        If MessageBox.Show("GalvaVik Designer was unable to start because of a networking error.  " + _
                            "The .NET 1.1 Service Pack 1 (SP1) may solve this problem.  Press OK to retry.  " + _
                            "If the problem continues after applying SP1, please contact GalvaVik Technical" + _
                            " Support at http://www.galvavik.com/support.", _
                            "Unable to start GalvaVik Designer", _
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                            retry = True
                        End If
                    Else
                        If MessageBox.Show("GalvaVik Designer was unable to start.  Press OK to retry.  " + _
                                 "If the problem continues, please contact GalvaVik Technical " + _
                                 "Support at http://www.galvavik.com/support.", _
                                 "Unable to start GalvaVik Designer", _
                                 MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                            retry = True
                        End If
                    End If
                End Try
            End While
        Else
            ' When the checks fail the form never starts, so the splash screen is closed here
            ' instead.
            KillSplashScreen()
        End If

    End Sub

    Friend Shared Function RunSystemChecks() As Boolean

        ' Only the permission check can stop startup: its failure shows a warning and returns
        ' False. A failed environment check is shown but startup goes on, so the result is True in
        ' every other case.
        Try
            ' Check for directory security permissions
            StartupChecks.VerifyPermissions()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try

        Try
            ' Check for Designer Shortcuts in WinStart
            StartupChecks.CheckEnvironment()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return True

    End Function

    Friend Property ConfigWizardPreviouslySelectedValues() As Hashtable
        Get
            Return _configWizardPreviousSelectedValues
        End Get
        Set(ByVal Value As Hashtable)
            _configWizardPreviousSelectedValues = Value
        End Set
    End Property

#Region ":: Internet Detection"
    Dim _isInternetAvailable As Boolean = False

    Private Sub StartInternetConnectionCheckingThread()
        ' Check the connection in a SEPARATE thread to avoid having slow connections holding up MainForm's load

        ' Temporarily disable internet connections are available to prevent accidental invocations by background threads
        _isInternetAvailable = False
        ' CheckForInternetAvailability runs on a TimeoutRunner at lowest priority with a limit of
        ' 20, compared with normal priority and 200 for the XSL compilers.
        Dim connectionThread As New ThreadStart(AddressOf CheckForInternetAvailability)
        Dim r As New Designer.TimeoutRunner
        r.Start(connectionThread, 20, ThreadPriority.Lowest)
    End Sub
#End Region

#Region ":: Page Template Compile Transform Thread"

    Private Sub LoadPageXSLCompilerThread()
        ' The page and menu XSL compile transforms each get their own TimeoutRunner at normal
        ' priority with a limit of 200.
        Dim xslCompileThread As New ThreadStart(AddressOf PageXSLCompileTransfrom)
        Dim r As New Designer.TimeoutRunner
        r.Start(xslCompileThread, 200, ThreadPriority.Normal)
    End Sub


    Private Sub LoadMenuXSLCompilerThread()
        Dim xslCompileThread As New ThreadStart(AddressOf MenuXSLCompileTransform)
        Dim r As New Designer.TimeoutRunner
        r.Start(xslCompileThread, 200, ThreadPriority.Normal)
    End Sub

#End Region

#Region ":: Internet Zone Security"
    Private Sub AddKeyTrustedSites(ByVal KeyPath As String, ByVal Key As String, ByVal Value As Integer)
        Try
            ' Writes one integer value under the current user's Internet Settings ZoneMap key plus
            ' KeyPath. For example, KeyPath Domains\x with Key http and Value 2 sets http to 2
            ' under ZoneMap\Domains\x, stored as a DWORD because an Integer is passed to SetValue.
            Dim LKeyPathFinal As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\" + KeyPath
            Dim RegistryKey As RegistryKey = Registry.CurrentUser.OpenSubKey(LKeyPathFinal, True)
            ' A missing key is created and then opened again for writing; if it still cannot be
            ' opened, the value is skipped. Any registry error is swallowed, so callers get no
            ' sign of failure.
            If IsNothing(RegistryKey) Then
                Registry.CurrentUser.CreateSubKey(LKeyPathFinal)
                RegistryKey = Registry.CurrentUser.OpenSubKey(LKeyPathFinal, True)
            End If
            If Not IsNothing(RegistryKey) Then
                RegistryKey.SetValue(Key, Value)
            End If
        Catch ex As Exception
            ' Fail silently
        End Try
    End Sub
#End Region


#End Region

    Private Sub PreLoadUiControls()

    End Sub


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Open property pages, open builder panels and the code resolver are disposed on every
        ' call, whether it comes from an explicit Dispose or from finalisation.
        PagePropertiesSourcePage.DisposeOpenPages()

        PageBuilderPanel.DisposeOpenPanels()

        If Not IsNothing(Me.DotNetProjectResolver) Then Me.DotNetProjectResolver.Dispose()
        ' Managed components and the HandlerRegistry registration are released only on an explicit Dispose.
        If disposing Then
            ' Fix: When the host process kills Design Studio, it's silent
            HandlerRegistry.Unregister(Me.GetType().ToString())
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

End Namespace
