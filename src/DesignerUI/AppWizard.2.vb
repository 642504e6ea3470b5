' Runs a multi-step wizard that either creates a new application or edits the open one. It holds
' six named steps and the schema and predefined-page managers that they share. OnLoadSteps creates
' each step once and wires its success and failure events back to ProcessSteps and
' ProcessStepsFailure. Finishing from any step shows the finish step, then validates the chain
' from Step0 onward and jumps to the first step that does not pass. The managers are cached and
' rebuilt on demand, and the mode decides where they come from. RefreshObjects consumes the
' Should* flags, and JumpToStep guards navigation with a non-blocking lock and an
' application-directory check.
#Region " Namespaces "
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.DesignerUI.Main
Imports TSWizards

#End Region

Namespace DesignerUI

    Partial Public Class AppWizard
        Inherits BaseWizard

        ''' <summary>
        ''' The mode is stored before anything else because the session reset below and the manager
        ''' creation at the end both depend on it. The initialVisibleStep and createNewConnection
        ''' arguments are not read here; ViewStep takes its own.
        ''' </summary>
        Public Sub New(ByVal mode As AppWizard.EditMode, ByVal initialVisibleStep As String, ByVal createNewConnection As Boolean)
            _mode = mode

            'then notify the session that we will be changing directories
            If _mode = EditMode.EditAppliction Then
                ' In edit mode these two session entries are reset before the form is built.
                ' Nothing in this constructor reads them back.
                SessionState.Item("APP_WIZARD_SERVER") = ""
                SessionState.Item("APP_WIZARD_DATABASE") = ""
            End If

            'This call is required by the Win Form Designer.
            InitializeComponent()

            ' Steps are not created here but in OnLoadSteps, whenever the base wizard raises
            ' LoadSteps.
            AddHandler LoadSteps, New EventHandler(AddressOf OnLoadSteps)


            'Fix location of buttons so they do not overlay
            cancel.Location = New Point(help.Location.X - 8 - cancel.Size.Width, finish.Location.Y)
            ' Worked example: if help is at X=500 and cancel is 75 wide, cancel goes to
            ' 500-8-75=417. A finish button 75 wide then goes to 417-8-75=334. Cancel takes
            ' finish's Y so both sit on one row.
            finish.Location = New Point(cancel.Location.X - 8 - finish.Size.Width, finish.Location.Y)
            ' Buttons are laid out right to left with an 8 pixel gap: cancel left of help, finish
            ' left of cancel, next left of finish, back left of next. Escape is Cancel.
            [next].Location = New Point(finish.Location.X - 8 - [next].Size.Width, [next].Location.Y)
            back.Location = New Point([next].Location.X - 8 - back.Size.Width, back.Location.Y)
            ' The cast to Form is needed because this class declares its own read-only
            ' CancelButton property returning the button, which hides Form.CancelButton.
            CType(Me, Form).CancelButton = cancel

            video.Visible = False

            'Now at the end lets initilize the schemamgr and predefined mgr code
            If (_mode = EditMode.EditAppliction) Then
                ' Reading both properties forces the cached managers to be built now in edit mode:
                ' the schema manager from the designer's linked tables, and the page manager from
                ' the scanner's pages. The locals themselves are not used.
                Dim smgr As SchemaManager = SchemaMgr
                Dim pmgr As GalvaVik.Designer.PredefinedPageManger = PredefinedMgr
                'Set ShouldSelectLayoutPage to false.  Initiating edit application 
                'is caused by bookmark in designer tree( open generated application ) or
                'clicking on Open Generated App button on StartPage.  In both cases we 
                'do not need to go to StartPage.
                Me.ShouldSelectLayoutPage = False
            End If

            ' Only the exact text "Finish" becomes "&Finish", which makes Alt+F a mnemonic. A
            ' caption that was already changed, or that already has the ampersand, is left alone.
            If finish.Text = "Finish" Then
                finish.Text = "&Finish"
            End If
        End Sub

        ''' <summary>
        ''' Raised through RaiseFinishProcessingStarted, which OnCancelClicked calls before the base
        ''' class closes the wizard.
        ''' </summary>
        Public Event FinishProcessingStarted()

        ''' <summary>
        ''' Signature of the callback handed out by ProcessingDone. The wizStep argument is the step
        ''' that receives the outcome and the error list.
        ''' </summary>
        Public Delegate Sub ProcessingDoneDelegate(ByVal success As Boolean, ByVal errors As ArrayList, ByVal wizStep As BaseAppWizardStep)
        Friend Delegate Sub ErrorsHandler(ByVal errors As ArrayList, ByVal owner As System.Windows.Forms.Form)
        Friend Delegate Sub BuildRequestHandler(ByVal predefinedMgr As GalvaVik.Designer.Checksums, ByVal stepNum As Integer _
            , ByVal success As Boolean, ByVal run As Boolean, ByVal refreshObj As Boolean _
            , ByVal selectStartPage As Boolean, ByVal buildDlg As GalvaVik.Designer.BuildProgressForm, ByVal done As AutoResetEvent)
        Friend Delegate Sub FrameworkChangedHandler(ByVal useNewCodeLang As Boolean, ByVal useNewFramework As Boolean)

        ''' <summary>
        ''' Bound once at construction, so every caller of ProcessingDone gets the same delegate
        ''' routing to HandleProcessingDone.
        ''' </summary>
        Private _ProcessingDone As ProcessingDoneDelegate = AddressOf HandleProcessingDone

        Public ReadOnly Property ProcessingDone() As ProcessingDoneDelegate
            Get
                Return _ProcessingDone
            End Get
        End Property

        ' <summary>
        '   Defines the two possible modes the wizard can work in - New Object or Edit Object.
        ' </summary>
        Public Enum EditMode
            NewApplication
            ''' <summary>
            ''' Edit mode makes the managers read from the open application, gives every step
            ''' isEditMode=True, and lets ViewStep jump. New-application mode blocks ViewStep.
            ''' </summary>
            EditAppliction
        End Enum

        ''' <summary>
        ''' Read by OnLoadSteps, ViewStep, OnCancelClicked's caller chain, EnableWizardFinish and
        ''' the manager getters. SetEditMode, InitializeAfterTableStepProcessing and the Mode setter
        ''' change it.
        ''' </summary>
        Private _mode As EditMode

        ' <summary>
        '   Gets or sets the WizardMode property. 
        ' </summary>
        Public Property Mode() As EditMode
            Get
                Return _mode
            End Get
            Set(ByVal Value As EditMode)
                ' Unlike SetEditMode, this setter does not clear the cached managers or update the
                ' steps' IsEditMode, so both keep reflecting the previous mode until rebuilt.
                _mode = Value
            End Set
        End Property

#Region " Loading and Viewing Step(s) "

        'Each wizard step is uniquely represented by a child component ("step"), and 
        'each step has a unique name at runtime. Given below are the name of each step 
        'in this wizard.

        Public Const ApplicationIntroStepName As String = "Step0"
        ''' <summary>
        ''' These names are the keys for Steps lookups throughout the class. ProcessSteps starts its
        ''' chain from the literal "Step0", which matches ApplicationIntroStepName.
        ''' </summary>
        Public Const ApplicationInfoStepName As String = "Step1"
        Public Const PageStyleStepName As String = "Step2"
        Public Const DatabaseServerStepName As String = "Step3"
        Public Const TableSelectionStepName As String = "Step4"
        Public Const FinishStepName As String = "Step5"

        ''' <summary>
        ''' Each step is created only while its field is Nothing, so a repeated LoadSteps neither
        ''' registers a step twice nor subscribes its events twice. All six load the same way; the
        ''' intro step passes True as AddStep's last argument, and the others pass isEditMode.
        ''' </summary>
        Public Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
            Dim startImage As Image = MainForm.LoadImageResource("ApplicationProperties.gif")
            Dim startDisabledImage As Image = MainForm.LoadImageResource("ApplicationPropertiesDisabled.gif")
            Dim startGlowImage As Image = MainForm.LoadImageResource("lightbulb_on.png")
            ' The glow and mouse-over images for the intro step both come from the same lightbulb
            ' resource.
            Dim startMouseOverImage As Image = MainForm.LoadImageResource("lightbulb_on.png")

            Dim selectDbImage As Image = MainForm.LoadImageResource("DatabaseSelection.gif")
            Dim selectDbDisabledImage As Image = MainForm.LoadImageResource("DatabaseSelectionDisabled.gif")

            Dim selectTablesImage As Image = MainForm.LoadImageResource("TableSelection.gif")
            Dim selectTablesDisabledImage As Image = MainForm.LoadImageResource("TableSelectionDisabled.gif")

            Dim selectThemeImage As Image = MainForm.LoadImageResource("ThemeSelection.gif")
            Dim selectThemeDisabledImage As Image = MainForm.LoadImageResource("ThemeSelectionDisabled.gif")

            Dim finishImage As Image = MainForm.LoadImageResource("FinishStep.gif")
            Dim finishDisabledImage As Image = MainForm.LoadImageResource("FinishStepDisabled.gif")

            ' Derived once from Mode and passed to every step constructor, so steps built in
            ' new-application mode start with IsEditMode False until SetEditMode changes them.
            Dim isEditMode As Boolean
            If Mode = EditMode.EditAppliction Then
                isEditMode = True
            Else
                isEditMode = False
            End If

            If _step0 Is Nothing Then
                _step0 = New ApplicationIntroStep(isEditMode)
                ' Every step reports success to the parameterless ProcessSteps, so any one step
                ' succeeding re-runs validation of the whole chain from Step0. Failure goes to
                ' ProcessStepsFailure, which re-enables the wizard.
                AddHandler _step0.ProcessingSuccessFull, AddressOf ProcessSteps
                AddHandler _step0.ProcessingFailed, AddressOf ProcessStepsFailure
                AddStep(ApplicationIntroStepName, _step0, startGlowImage, startMouseOverImage, "Introduction", True)
            End If

            If _step1 Is Nothing Then
                _step1 = New ApplicationInfoStep(isEditMode)
                AddHandler _step1.ProcessingSuccessFull, AddressOf ProcessSteps
                AddHandler _step1.ProcessingFailed, AddressOf ProcessStepsFailure
                AddStep(ApplicationInfoStepName, _step1, startImage, startDisabledImage, "Application Information", isEditMode)
            End If

            If _step2 Is Nothing Then
                _step2 = New PageStyleStep(isEditMode)
                AddHandler _step2.ProcessingSuccessFull, AddressOf ProcessSteps
                AddHandler _step2.ProcessingFailed, AddressOf ProcessStepsFailure
                AddStep(PageStyleStepName, _step2, selectThemeImage, selectThemeDisabledImage, "Page Style", isEditMode)
            End If

            If _step3 Is Nothing Then
                _step3 = New DatabaseServerStep(isEditMode)
                AddHandler _step3.ProcessingSuccessFull, AddressOf ProcessSteps
                AddHandler _step3.ProcessingFailed, AddressOf ProcessStepsFailure
                AddStep(DatabaseServerStepName, _step3, selectDbImage, selectDbDisabledImage, "Database Server", isEditMode)
            End If

            If _step4 Is Nothing Then
                _step4 = New TableSelectionStep(isEditMode)
                AddHandler _step4.ProcessingSuccessFull, AddressOf ProcessSteps
                AddHandler _step4.ProcessingFailed, AddressOf ProcessStepsFailure
                AddStep(TableSelectionStepName, _step4, selectTablesImage, selectTablesDisabledImage, "Tables", isEditMode)
            End If

            If _step5 Is Nothing Then
                _step5 = New FinishStep(isEditMode)
                AddHandler _step5.ProcessingSuccessFull, AddressOf ProcessSteps
                AddHandler _step5.ProcessingFailed, AddressOf ProcessStepsFailure
                AddStep(FinishStepName, _step5, finishImage, finishDisabledImage, "Finish", isEditMode)
            End If
        End Sub


        ''' <summary>
        ''' Typed references to the same step objects that Steps holds by name. SelectedTheme,
        ''' IsRightToLeftLanguage, OnHelpClicked and InitializeAfterTableStepProcessing read these
        ''' fields, so they need OnLoadSteps to have run first.
        ''' </summary>
        Dim _step0 As ApplicationIntroStep
        Dim _step1 As ApplicationInfoStep
        Dim _step2 As PageStyleStep
        Dim _step3 As DatabaseServerStep
        Dim _step4 As TableSelectionStep
        Dim _step5 As FinishStep

        ' <summary>
        '   Jump to the desired step of the Application Wizard.
        '
        '   Ex:
        '   To jump to Step 3 of the Application Wizard, specify,
        '		ViewStep("Step3")
        ' </summary>
        Public Sub ViewStep(ByVal initialVisibleStep As String, ByVal createNewConnection As Boolean)
            ' Any exception, including one raised from JumpToStep or MenuHandler, is shown as a
            ' message box instead of propagating to the caller.
            Try
                ' First check whether or not we are a new application.
                If Mode = EditMode.NewApplication Then ' Yes. new app
                    ' Do the standard thing-error message and return.
                    DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", "You have requested to go to a step of the Application Wizard that is unavailable until you have created your application.  Please finish creating your application first.")
                    Return
                Else 'Editting the app

                    ' A Nothing, empty or all-blank step name is ignored, and the wizard stays on
                    ' its current step.
                    If Not initialVisibleStep Is Nothing AndAlso Not initialVisibleStep.Trim = "" Then

                        'We are editing, get the initial visible step and run it to conclusion
                        Dim [step] As BaseStep = Steps(initialVisibleStep)
                        ' A name with no matching step is skipped silently.
                        If Not [step] Is Nothing Then

                            ' This goes through this class's JumpToStep override, so the
                            ' application-directory check and the lock apply here too.
                            JumpToStep([step])

                            ' Only the database server step takes the extra argument; MenuHandler
                            ' runs after the jump, when that step is current.
                            If TypeOf [step] Is DatabaseServerStep Then
                                Dim dbStep As DatabaseServerStep = CType([step], DatabaseServerStep)
                                dbStep.MenuHandler(createNewConnection)
                            End If

                        End If
                    End If


                End If  ' If Mode = EditModeEnum.NewObject Then ... Else ...

            Catch e As Exception
                DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", e.Message)
            End Try
        End Sub
#End Region

#Region " Handle Wizard Buttons "

        ''' <summary>
        ''' This calls the base handler directly, so it skips this class's override: no tree
        ''' navigation happens and FinishProcessingStarted is not raised.
        ''' </summary>
        Public Sub CancelClicked()
            MyBase.OnCancelClicked(Nothing)
        End Sub

        ''' <summary>
        ''' Returns the tree to the start page or the generated application, raises
        ''' FinishProcessingStarted, then closes the wizard as the base handler does.
        ''' </summary>
        Protected Overrides Sub OnCancelClicked(ByVal e As System.EventArgs)
            'Go to the previous page in the select tab
            Dim appname As String = ApplicationFunctions.GetApplicationName()
            ' An application counts as open when its name is non-empty; otherwise the start page
            ' tab is selected instead.
            If Not IsNothing(appname) AndAlso appname.Length > 0 Then
                'Then an application is open
                If Me.ShouldSelectLayoutPage Then
                    ' This runs only while ShouldSelectLayoutPage is True. The constructor clears
                    ' it in edit mode, and it is cleared here after the first use, so a later
                    ' cancel skips the tree refresh.
                    ContextManager.SetOpenApplication(True)
                    MainForm.Instance.objTreeView.RefreshGeneratedApplicationNode()
                    MainForm.Instance.objTreeView.SelectStartPageNode()
                    Me.ShouldSelectLayoutPage = False
                End If
            Else
                'Select the StartPage in the tree
                ContextManager.SetStartPageTabSelected()
            End If
            ' Listeners hear the event before the base handler runs, while the wizard is still in
            ' place.
            RaiseFinishProcessingStarted()
            MyBase.OnCancelClicked(e)
        End Sub

        'Custom property for DefaultConnection (to use DatabaseServerStep GetFirstConnection method) 
#Region "DefaultConnection Property"
        ''' <summary>
        ''' Looks up the database server step by name and returns its DefaultConnections(True)
        ''' result unchanged.
        ''' </summary>
        ReadOnly Property DefaultConnections() As BaseClasses.Configuration.DatabaseConnection()
            Get
                Dim dbStep As DatabaseServerStep = CType(Steps(DatabaseServerStepName), DatabaseServerStep)
                Return dbStep.DefaultConnections(True)
            End Get
        End Property

        ''' <summary>
        ''' Lookup has two stages, both case-insensitive through InvariantUCase. Example: for server
        ''' "SQL01", database "Sales", a stored connection to "sql01"/"SALES" matches first and
        ''' comes back copied with DatabaseName set to "Sales". If none matches, the first default
        ''' connection on "sql01" is copied, renamed "&lt;New Connection&gt;" and pointed at
        ''' "Sales". Nothing is returned when neither stage matches.
        ''' </summary>
        ReadOnly Property DefaultConnection(ByVal serverName As String, ByVal databaseName As String) As BaseClasses.Configuration.DatabaseConnection
            Get
                ' now look for any existing connection for databaseName regardless
                ' whether it is synchronized or not
                Dim exConnection As BaseClasses.Configuration.DatabaseConnection
                Dim allExistingConnections As DatabaseConnectionManager = New DatabaseConnectionManager
                If allExistingConnections.GetArrayList.Count > 0 Then
                    For Each exConnection In allExistingConnections.GetArrayList
                        If StringUtils.InvariantUCase(exConnection.DatabaseServer).Equals(StringUtils.InvariantUCase(serverName)) AndAlso StringUtils.InvariantUCase(exConnection.DatabaseName).Equals(StringUtils.InvariantUCase(databaseName)) Then
                            ' A new connection object is built from the match, and the requested
                            ' spelling of the database name replaces the stored one.
                            Dim newDatabaseConnection As BaseClasses.Configuration.DatabaseConnection = New BaseClasses.Configuration.DatabaseConnection(exConnection)
                            newDatabaseConnection.DatabaseName = databaseName

                            Return newDatabaseConnection
                        End If
                    Next
                End If

                Dim dbStep As DatabaseServerStep = CType(Steps(DatabaseServerStepName), DatabaseServerStep)
                Dim firstConnections() As BaseClasses.Configuration.DatabaseConnection = dbStep.DefaultConnections(True)
                Dim defaultConnectionForDifferentDatabase As BaseClasses.Configuration.DatabaseConnection
                ' Only the server has to match here, so a default connection for another database
                ' on the same server can serve as the template.
                For Each defaultConnectionForDifferentDatabase In firstConnections
                    If StringUtils.InvariantUCase(defaultConnectionForDifferentDatabase.DatabaseServer).Equals(StringUtils.InvariantUCase(serverName)) Then
                        Dim newConnectionForDatabase As BaseClasses.Configuration.DatabaseConnection = New BaseClasses.Configuration.DatabaseConnection(defaultConnectionForDifferentDatabase)
                        ' The placeholder name marks the result as a connection that does not yet
                        ' exist among the stored ones.
                        newConnectionForDatabase.ConnectionName = "<New Connection>"
                        newConnectionForDatabase.DatabaseName = databaseName
                        Return newConnectionForDatabase
                    End If
                Next
                Return Nothing
            End Get
        End Property

#End Region

#End Region

#Region " Handle Custom Data and Properties "

#Region " Accessors 'n Modifiers "


        ''' <summary>
        ''' These accessors read the application information step at call time, so they return
        ''' whatever that step currently holds, including unsaved edits.
        ''' </summary>
        ReadOnly Property AppName() As String
            Get
                Dim appInfoStep As ApplicationInfoStep = CType(Steps(ApplicationInfoStepName), ApplicationInfoStep)
                Return appInfoStep.AppName
            End Get
        End Property


        ReadOnly Property DirectoryName() As String
            Get
                Dim appInfoStep As ApplicationInfoStep = CType(Steps(ApplicationInfoStepName), ApplicationInfoStep)

                ' When the lookup yields Nothing, the directory falls back to the open
                ' application's directory.
                If Not appInfoStep Is Nothing Then
                    Return appInfoStep.DirectoryName
                Else
                    Return ApplicationFunctions.GetApplicationDirectory
                End If
            End Get
        End Property


        ReadOnly Property AppNameSpace() As String
            Get
                Dim appInfoStep As ApplicationInfoStep = CType(Steps(ApplicationInfoStepName), ApplicationInfoStep)

                Return appInfoStep.AppNameSpace
            End Get
        End Property
        ReadOnly Property Formatting() As String
            Get
                Dim appInfoStep As ApplicationInfoStep = CType(Steps(ApplicationInfoStepName), ApplicationInfoStep)

                Return appInfoStep.Formatting
            End Get
        End Property
        ReadOnly Property Messages() As String
            Get
                Dim appInfoStep As ApplicationInfoStep = CType(Steps(ApplicationInfoStepName), ApplicationInfoStep)

                Return appInfoStep.Messages
            End Get
        End Property

        ''' <summary>
        ''' Delegates to the table selection step, which is found by name on every read.
        ''' </summary>
        ReadOnly Property SelectedTables() As DatabaseTable()
            Get
                Dim tableStep As TableSelectionStep = CType(Steps(TableSelectionStepName), TableSelectionStep)
                Return tableStep.GetSelectedTables
            End Get
        End Property

        ''' <summary>
        ''' Each selected table goes through GetSelectedTableDefinition, which throws for an
        ''' unresolved table, so one unlinked table makes the whole call throw. The 100 passed to
        ''' the ArrayList is only its initial capacity, not a limit.
        ''' </summary>
        Public Function GetSelectedTableDefinitions() As XmlTableDefinition()
            Dim tableDefinitions As New ArrayList(100)
            For Each table As DatabaseTable In SelectedTables
                tableDefinitions.Add(GetSelectedTableDefinition(table))
            Next
            Return CType(tableDefinitions.ToArray(GetType(XmlTableDefinition)), XmlTableDefinition())
        End Function

        ''' <summary>
        ''' A Nothing table gives Nothing. Otherwise the definition is resolved by server, database
        ''' and table name: first the linked definition, then the cached schema manager's view of
        ''' the table, and an exception if both are empty.
        ''' </summary>
        Public Function GetSelectedTableDefinition(ByVal table As DatabaseTable) As XmlTableDefinition
            If table Is Nothing Then Return Nothing
            Dim database As String = table.DatabaseName
            Dim serverName As String = table.DatabaseServer
            Dim tableName As String = table.TableName
            Dim def As XmlTableDefinition = Nothing

            '1. (most likely) First check if the editCopy is linked to the schema 
            def = SchemaMgr.GetCurrentlyLinkedTableDefinition(serverName, database, tableName)

            If def Is Nothing Then
                '2. If the edit copy didn't have a definition  then try the one from the SchemaMgr
                Dim schemaDef As XmlTableDefinition
                Dim cachedManager As TableSchemaManager
                cachedManager = SchemaMgr.GetCachedTableSchemaManager(serverName, database, tableName)
                ' A table with no cached manager leaves def as Nothing, which leads to the
                ' exception below.
                If Not cachedManager Is Nothing Then
                    schemaDef = cachedManager.TableDefintionAccordingToSchema
                    def = schemaDef
                End If
            End If 'If def Is Nothing

            If def Is Nothing Then
                Throw New Exception("Error: The table definition is not linked.")
            End If

            Return def
        End Function


        ReadOnly Property SelectedTheme() As String
            Get
                ' Reads the page style step through its field, not through Steps.
                Return _step2.SelectedTheme
            End Get
        End Property

        ReadOnly Property IsRightToLeftLanguage() As Boolean
            Get
                Return CBool(_step1.IsRightToLeftLanguage)
            End Get
        End Property

        ''' <summary>
        ''' Runs the page style step's validation with a non-cancelled argument so it picks up the
        ''' new theme. Whatever the step sets in c is not read afterwards.
        ''' </summary>
        Public Sub ProcessThemeChange()
            Dim c As New CancelEventArgs(False)
            _step2.OnValidateStep(c)
        End Sub

        ''' <summary>
        ''' Clearing the three cached objects makes the next access rebuild them in edit mode: the
        ''' schema manager from the designer's linked tables, and the page manager with the
        ''' scanner's pages. Every registered step is switched to edit mode and marked as not yet
        ''' shown.
        ''' </summary>
        Public Sub SetEditMode()
            _PredefinedMgr = Nothing
            _SchemaMgr = Nothing
            Me._PredefinedScanner = Nothing
            _mode = EditMode.EditAppliction
            Dim [step] As BaseAppWizardStep
            For Each [step] In Steps.Values()
                [step].IsEditMode = True
                [step].IsVisibleOnce = False
            Next
        End Sub

        Public Sub ShowBreadCrumbs(ByVal bEnable As Boolean)
            breadCrumbPanel.Visible = bEnable
        End Sub

        ''' <summary>
        ''' All buttons follow the flag, except Next, which stays disabled while the finish step is
        ''' current. Breadcrumbs are toggled only in edit mode; in new-application mode they keep
        ''' their state.
        ''' </summary>
        Public Sub EnableWizardFinish(ByVal bEnable As Boolean)
            CancelEnabled = bEnable
            FinishEnabled = bEnable
            BackEnabled = bEnable
            HelpEnabled = bEnable
            If TypeOf CurrentStep Is FinishStep Then
                NextEnabled = False
            Else
                NextEnabled = bEnable
            End If
            Dim crumb As BreadCrumb
            If Mode = EditMode.EditAppliction Then
                For Each crumb In BreadCrumbs.Values
                    crumb.SetEnabled(bEnable)
                Next
            End If
        End Sub
#End Region

#End Region

#Region " Handle Wizard Specific Functionality "

#Region " Schema Manager and Predefined Wizard manger are made publicly accessible "
        ''' <summary>
        ''' Cache behind both SchemaMgr properties. Nothing means it has not been built yet or was
        ''' cleared by SetEditMode.
        ''' </summary>
        Private _SchemaMgr As SchemaManager = Nothing
        ' <summary>
        '   Gets the SchemaManger for this App.
        ' </summary>
        Public ReadOnly Property SchemaMgr() As SchemaManager
            Get
                Return Me.SchemaMgr(False)
            End Get
        End Property

        ' <summary>
        '   If reset = true then a new SchemaManager is returned.
        '</summary>
        <System.Runtime.CompilerServices.IndexerName("SchemaMgr")> _
        Public ReadOnly Property SchemaMgr(ByVal reset As Boolean) As SchemaManager
            Get
                ' Cached until reset is True. Edit mode works on the open application's tables (the
                ' designer's manager, read again from the application), while new-application mode
                ' builds one with AppName. AppName needs the information step to be registered.
                If Not _SchemaMgr Is Nothing AndAlso reset = False Then
                    ' A cached manager is reused for every call without reset, whatever the
                    ' current mode.
                    Return _SchemaMgr
                End If
                ' Refresh the schema manager also in the case defined below
                ' since a new layout file can have connections that are different
                ' form the current connections
                Dim manager As SchemaManager
                If Me.Mode = EditMode.EditAppliction Then
                    ' Edit mode because you open a layout file.
                    Common.LoadLinkedTables()
                    manager = Common.SchemaMgr
                Else 'New app
                    manager = New SchemaManager(Me.AppName)
                End If
                ' The rebuilt manager replaces the cache, so later calls to the no-argument
                ' SchemaMgr return it.
                _SchemaMgr = manager
                Return _SchemaMgr
            End Get
        End Property

        ''' <summary>
        ''' Cache behind both PredefinedMgr properties, cleared by SetEditMode and rebuilt by
        ''' RefreshObjects through PredefinedMgr(True).
        ''' </summary>
        Private _PredefinedMgr As PredefinedPageManger = Nothing
        Public ReadOnly Property PredefinedMgr() As PredefinedPageManger
            Get
                Return Me.PredefinedMgr(False)
            End Get
        End Property

        ''' <summary>
        ''' A reset builds a new manager each time. In edit mode it also passes the reset to the
        ''' scanner, so the page list is scanned again. In new-application mode pp stays Nothing,
        ''' and the manager gets only DirectoryName.
        ''' </summary>
        Public ReadOnly Property PredefinedMgr(ByVal reset As Boolean) As PredefinedPageManger
            Get
                If Not _PredefinedMgr Is Nothing AndAlso reset = False Then
                    Return _PredefinedMgr
                End If
                Dim scanner As PreDefinedPageScanner = Nothing
                If Me.Mode() = EditMode.EditAppliction Then
                    scanner = Me.PredefinedScanner(reset)
                End If
                Dim pp() As PreDefinedPageProperties = Nothing
                If Not scanner Is Nothing Then
                    pp = scanner.GetAllPages
                End If
                Dim mgr As PredefinedPageManger = New PredefinedPageManger(DirectoryName, pp)
                _PredefinedMgr = mgr
                Return _PredefinedMgr
            End Get
        End Property


        ''' <summary>
        ''' Cache for the page scanner. It is filled only in edit mode.
        ''' </summary>
        Private _PredefinedScanner As PreDefinedPageScanner = Nothing
        Private ReadOnly Property PredefinedScanner() As PreDefinedPageScanner
            Get
                Return Me.PredefinedScanner(False)
            End Get
        End Property

        ''' <summary>
        ''' In new-application mode the cached field is returned as is, possibly Nothing, and no
        ''' scanner is ever created. In edit mode a new scanner is made on first use or on reset.
        ''' </summary>
        Public ReadOnly Property PredefinedScanner(ByVal reset As Boolean) As PreDefinedPageScanner
            Get
                If Not _PredefinedScanner Is Nothing AndAlso reset = False Then
                    Return _PredefinedScanner
                End If

                If Me.Mode = EditMode.NewApplication Then
                    Return _PredefinedScanner
                End If
                ' Refresh the predefined page scanner also in the case defined below
                ' since a new layout file can have predefined pages that are different
                ' form the current pages
                Dim scanner As PreDefinedPageScanner = New PreDefinedPageScanner()

                _PredefinedScanner = scanner
                Return _PredefinedScanner
            End Get
        End Property

#Region "StepToJumpTo"
        ''' <summary>
        ''' Set by JumpToStep to the jump target just before the base class changes steps.
        ''' </summary>
        Private _StepToJumpTo As BaseStep

        Protected Friend Property StepToJumpTo() As BaseStep
            Get
                Return _StepToJumpTo
            End Get
            Set(ByVal Value As BaseStep)
                _StepToJumpTo = Value
            End Set
        End Property
#End Region

#Region "NextStepIsJump"
        ''' <summary>
        ''' Set True by JumpToStep just before the base class runs, to mark that the pending step
        ''' change is a jump rather than a plain Next.
        ''' </summary>
        Private _NextStepIsJump As Boolean

        Protected Friend Property NextStepIsJump() As Boolean
            Get
                Return _NextStepIsJump
            End Get
            Set(ByVal Value As Boolean)
                _NextStepIsJump = Value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Set through the Protected Friend property and consumed by RefreshObjects, which marks
        ''' the schema manager as needing a refresh and then clears the flag.
        ''' </summary>
        Private _ShouldRefreshSchemaMgr As Boolean

        Protected Friend Property ShouldRefreshSchemaMgr() As Boolean
            Get
                Return _ShouldRefreshSchemaMgr
            End Get
            Set(ByVal Value As Boolean)
                _ShouldRefreshSchemaMgr = Value
            End Set
        End Property

        ''' <summary>
        ''' When set, RefreshObjects refreshes the page manager against the schema manager, reports
        ''' deleted tables, and forces every page to reinitialize.
        ''' </summary>
        Private _ShouldRefreshPredefinedMgr As Boolean

        Protected Friend Property ShouldRefreshPredefinedMgr() As Boolean
            Get
                Return _ShouldRefreshPredefinedMgr
            End Get
            Set(ByVal Value As Boolean)
                _ShouldRefreshPredefinedMgr = Value
            End Set
        End Property

        ''' <summary>
        ''' When set, RefreshObjects refreshes the page manager's menu builder, after any page
        ''' refresh in the same call.
        ''' </summary>
        Private _ShouldRefreshMenuBuilder As Boolean

        Protected Friend Property ShouldRefreshMenuBuilder() As Boolean
            Get
                Return _ShouldRefreshMenuBuilder
            End Get
            Set(ByVal Value As Boolean)
                _ShouldRefreshMenuBuilder = Value
            End Set
        End Property

        ''' <summary>
        ''' When set, RefreshObjects rebuilds both cached managers with reset True.
        ''' </summary>
        Private _ShouldReinitialize As Boolean

        Protected Friend Property ShouldReinitialize() As Boolean
            Get
                Return _ShouldReinitialize
            End Get
            Set(ByVal Value As Boolean)
                _ShouldReinitialize = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts True. The constructor clears it in edit mode, and OnCancelClicked clears it after
        ''' refreshing the tree once.
        ''' </summary>
        Private _ShouldSelectLayoutPage As Boolean = True

        Protected Property ShouldSelectLayoutPage() As Boolean
            Get
                Return _ShouldSelectLayoutPage
            End Get
            Set(ByVal Value As Boolean)
                _ShouldSelectLayoutPage = Value
            End Set
        End Property

#End Region

#Region " Centralized Wizard Processing "

        ''' <summary>
        ''' Every step's success event lands here. The wizard is disabled through the finish step,
        ''' then validation walks the chain from the intro step. If no finish step is found, the
        ''' chain still runs but nothing is disabled.
        ''' </summary>
        Public Sub ProcessSteps()
            Dim finalStep As FinishStep = GetFinishStep()
            If Not finalStep Is Nothing Then
                finalStep.DisableWizard()
            End If
            ProcessSteps(Nothing, "Step0")
        End Sub

        ''' <summary>
        ''' This runs recursively along the NextStep chain. Each step gets IsFinishProcess True
        ''' while its validation runs, and the previous step's flag is reset as the recursion moves
        ''' on. Example: Step0 and Step1 pass, and Step2 cancels without IsValidated. Step2's flag
        ''' is reset, the wizard is re-enabled, and the wizard jumps to Step2. When a step's
        ''' NextStep is empty, the whole chain passed and the wizard is re-enabled. Recursion depth
        ''' equals the chain length.
        ''' </summary>
        Private Sub ProcessSteps(ByVal currentlyProcessedStep As BaseAppWizardStep, ByVal nextStepName As String)
            If Not currentlyProcessedStep Is Nothing Then
                currentlyProcessedStep.IsFinishProcess = False
            End If

            If nextStepName Is Nothing OrElse nextStepName.Trim = "" Then
                'Then there are no more steps
                Dim finalStep As FinishStep = GetFinishStep()
                If Not finalStep Is Nothing Then
                    finalStep.EnableWizard()
                End If
            Else
                Dim nextStep As BaseAppWizardStep = Steps(nextStepName)
                ' An unknown step name ends processing without re-enabling the wizard.
                If nextStep Is Nothing Then Return
                nextStep.IsFinishProcess = True
                Dim e As New CancelEventArgs
                ' A step signals that it is not done by setting Cancel on the argument it is
                ' given.
                nextStep.OnValidateStep(e)
                If Not e.Cancel Then
                    ProcessSteps(nextStep, nextStep.NextStep)
                ElseIf Not nextStep.IsValidated Then
                    nextStep.IsFinishProcess = False
                    Dim finalStep As FinishStep = GetFinishStep()
                    finalStep.EnableWizard()
                    ' Re-enabling the buttons and breadcrumbs first lets the user work on the step
                    ' being jumped to.
                    EnableWizardFinish(True)
                    'Jump to the next step since this one is not done
                    JumpToStep(nextStep)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Undoes the disabling done when processing started and clears the failed step's
        ''' processing flag. A Nothing step is tolerated.
        ''' </summary>
        Private Sub ProcessStepsFailure(ByVal stepFailedToProcess As BaseAppWizardStep)
            Dim finalStep As FinishStep = GetFinishStep()
            If Not finalStep Is Nothing Then
                finalStep.EnableWizard()
            End If
            If Not stepFailedToProcess Is Nothing Then
                stepFailedToProcess.IsFinishProcess = False
            End If
        End Sub

        ''' <summary>
        ''' Forwards the outcome to the step itself, which the ProcessingDone delegate carries as
        ''' its third argument.
        ''' </summary>
        Private Sub HandleProcessingDone(ByVal success As Boolean, ByVal errors As ArrayList, ByVal wizStep As BaseAppWizardStep)
            wizStep.HandleProcessingDone(success, errors)
        End Sub

#End Region

#Region " Custom Navigation "

        ''' <summary>
        ''' The cast means every step shown by this wizard must derive from BaseAppWizardStep.
        ''' </summary>
        Public Sub SaveVisibleStep()
            If Not CurrentStep Is Nothing Then
                Dim wizardpage As BaseAppWizardStep = CType(CurrentStep, BaseAppWizardStep)

                wizardpage.SaveCurrentChanges()
            End If
        End Sub
#End Region

#Region " Overridden Wizard Handlers, Parent Caller and Wizard Management "


        Public Sub AppWizard_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
            ' Visibility changes raised during disposal are ignored, so no step is asked to show
            ' itself on a closing wizard.
            If Me.Disposing Then
                Return
            End If
            ' Only a change to visible matters; hiding the wizard notifies no step.
            If Me.Visible Then
                If Not CurrentStep Is Nothing Then
                    'Note: This pattern assures that only the current step gets notified
                    'to  show itself
                    CurrentStep.OnShowStep(Nothing)
                End If
            End If
        End Sub

        Public Sub RefreshObjects()
            ' ShouldReinitialize is cleared before its work, because rebuilding the managers shows
            ' steps (ApplicationInfoStep.DirectoryName), which call back here. The other flags are
            ' cleared only after their work; if that work throws, they stay set and the next call
            ' retries.
            If ShouldReinitialize Then
                ShouldReinitialize = False
                ' The page manager is rebuilt before the schema manager. In edit mode,
                ' PredefinedMgr(True) also rescans pages through PredefinedScanner(True).
                Dim predefinedPageManager As PredefinedPageManger = PredefinedMgr(True)
                Dim manager As SchemaManager
                manager = SchemaMgr(True)
            End If
            If ShouldRefreshSchemaMgr Then
                SchemaMgr.IsNeedsRefresh = True
                ShouldRefreshSchemaMgr = False
            End If

            If ShouldRefreshPredefinedMgr Then
                ' RefreshContent compares the page manager against the schema manager and returns
                ' the table definitions it dropped, or Nothing when there are none.
                Dim deleted() As XmlTableDefinition = Me.PredefinedMgr.RefreshContent(Me.SchemaMgr)
                If Not deleted Is Nothing Then
                    Dim definition As XmlTableDefinition
                    For Each definition In deleted
                        ' Propagate the change.
                        Dim change As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Deleted, AppWizardUtils.JoinConnectionTable(definition.Connection.ConnectionName, definition.TableName), False)
                        Dim form As MainForm = MainForm.Instance
                        If Not form Is Nothing Then
                            form.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, change)
                        End If

                    Next
                End If

                ' Every page is flagged to reinitialize, so pages built on the old content redo
                ' their setup.
                For Each pageProperties As PreDefinedPageProperties In PredefinedMgr.GetAllPages()
                    pageProperties.ForceInitialize = True
                Next
                ShouldRefreshPredefinedMgr = False
            End If
            If ShouldRefreshMenuBuilder Then
                ' Runs after the page refresh in the same call, and only when its own flag is set.
                PredefinedMgr.MenuBuilder.Refresh()
                ShouldRefreshMenuBuilder = False
            End If
        End Sub

        ''' <summary>
        ''' Re-showing the current step lets a page selection step rebuild its menus; the call does
        ''' nothing on other steps.
        ''' </summary>
        Public Sub EnableMenus()
            If TypeOf Me.CurrentStep Is PageSelectionStep Then
                CType(CurrentStep, PageSelectionStep).OnShowStep(Nothing)
            End If
        End Sub

        Protected Overrides Sub OnHelpClicked(ByVal e As System.EventArgs)
            ' The intro step and the application information step open the same help topic. No
            ' topic opens for a current step outside the six fields.
            If CurrentStep Is _step0 Then
                HelpLauncher.ShowHelpTopic(Me, "AppWizardStep1")
            ElseIf CurrentStep Is _step1 Then
                HelpLauncher.ShowHelpTopic(Me, "AppWizardStep1")
            ElseIf CurrentStep Is _step2 Then
                HelpLauncher.ShowHelpTopic(Me, "AppWizardStep2")
            ElseIf CurrentStep Is _step3 Then
                HelpLauncher.ShowHelpTopic(Me, "AppWizardStep3")
            ElseIf CurrentStep Is _step4 Then
                HelpLauncher.ShowHelpTopic(Me, "AppWizardStep4")
            ElseIf CurrentStep Is _step5 Then
                HelpLauncher.ShowHelpTopic(Me, "AppWizardStep5")
            End If
        End Sub

        ''' <summary>
        ''' Public so that callers outside the class can raise the event that OnCancelClicked
        ''' raises.
        ''' </summary>
        Public Sub RaiseFinishProcessingStarted()
            RaiseEvent FinishProcessingStarted()
        End Sub

        ''' <summary>
        ''' Help can be opened without the help button, with the same per-step topic choice.
        ''' </summary>
        Public Sub InvokeHelp()
            Me.OnHelpClicked(Nothing)
        End Sub

        ''' <summary>
        ''' Only the page style, database server and finish steps are switched to edit mode and
        ''' marked as not yet shown. Unlike SetEditMode, the steps not listed and the cached
        ''' managers are left as they are.
        ''' </summary>
        Public Sub InitializeAfterTableStepProcessing()
            _step2.IsEditMode = True
            _step2.IsVisibleOnce = False

            _step3.IsEditMode = True
            _step3.IsVisibleOnce = False

            _step5.IsEditMode = True
            _step5.IsVisibleOnce = False

            Me._mode = EditMode.EditAppliction
        End Sub

        ''' <summary>
        ''' Monitor.TryEnter does not wait. A call from another thread while a jump holds the lock
        ''' returns at once without jumping. Monitor is re-entrant, so a nested call on the same
        ''' thread still proceeds.
        ''' </summary>
        Public Overrides Sub JumpToStep(ByVal stepToJumpTo As BaseStep)
            Dim lockTaken As Boolean = False
            Try

                lockTaken = Monitor.TryEnter(Me)
                If lockTaken Then
                    ' The directory check is skipped when leaving the intro step, and when leaving
                    ' the information step outside edit mode, because no application directory
                    ' exists yet in those cases.
                    If Not TypeOf CurrentStep Is ApplicationIntroStep Then
                        Dim processing As Boolean = False
                        If TypeOf CurrentStep Is ApplicationInfoStep Then
                            processing = CType(CurrentStep, ApplicationInfoStep).IsEditMode
                        End If
                        If Not TypeOf CurrentStep Is ApplicationInfoStep OrElse processing Then
                            Dim appDir As String = ApplicationFunctions.GetApplicationDirectory
                            ' Example: leaving the page style step while the directory is blank or
                            ' missing shows the message and returns, so no jump happens and the
                            ' wizard stays enabled.
                            If appDir Is Nothing OrElse appDir.Trim() = "" OrElse Not Directory.Exists(appDir) Then
                                DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", "The application directory " & appDir & " does not exist.")
                                Return
                            End If
                        End If
                    End If
                    ' The wizard is disabled only for a real step change; jumping to the current
                    ' step leaves it enabled.
                    If Not (Me.CurrentStep Is stepToJumpTo) Then
                        Me.Enabled = False
                    End If

                    Me.StepToJumpTo = stepToJumpTo

                    Me.NextStepIsJump = True
                    MyBase.JumpToStep(stepToJumpTo)
                End If

            Catch e As Exception
                DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", e.Message)
                ' After an exception the wizard is re-enabled, so the user is not left with a
                ' disabled form.
                Me.Enabled = True
            Finally
                ' Exit runs only when TryEnter actually took the lock, since Monitor.Exit requires
                ' the calling thread to own it.
                If lockTaken Then
                    Monitor.Exit(Me)
                End If
            End Try
        End Sub

        Public Sub ClickNext()
            ' On the finish step the Finish button is clicked, because Next stays disabled there
            ' (see EnableWizardFinish).
            If TypeOf Me.CurrentStep Is FinishStep Then
                finish.PerformClick()
            Else
                MyBase.[next].PerformClick()
            End If
        End Sub
#End Region

#Region " Custom Get/Set functions and workflow ( controls, 'n handlers. ) "


        ''' <summary>
        ''' These three properties expose the base wizard's button controls to code outside the
        ''' class.
        ''' </summary>
        ReadOnly Property NextButton() As Button
            Get
                Return [next]
            End Get
        End Property

        ReadOnly Property FinishButton() As Button
            Get
                Return finish
            End Get
        End Property

        ''' <summary>
        ''' This read-only property hides Form.CancelButton, which is why the constructor casts to
        ''' Form to set the dialog's cancel button.
        ''' </summary>
        ReadOnly Property CancelButton() As Button
            Get
                Return cancel
            End Get
        End Property

        ' <summary>
        '   This function has a special purpose - to locate the FinishStep (irrespective of
        '   it's current location - could be before other steps). Normally
        '   "Finish" is the last step, and "Step0" the first.
        ' </summary>
        Private Function GetFinishStep() As FinishStep
            ' Walks the NextStep chain from the first step and returns the first step whose
            ' IsFinish is True. Nothing is returned when the chain ends without a finish step, so
            ' the finish step can sit anywhere in the chain.
            Dim aStep As BaseStep = CType(Steps(FirstStepName), BaseStep) ' Our start is
            ' the first step of the wizard

            Do While Not aStep Is Nothing
                If aStep.IsFinish Then
                    Return CType(aStep, FinishStep)
                End If
                aStep = CType(Steps(aStep.NextStep), BaseStep)
            Loop
            Return Nothing
        End Function

        ''' <summary>
        ''' Finish from any step: FinishStep validates (and saves) each step in turn, the current
        ''' one among them, and the finish step then closes the wizard.
        ''' </summary>
        Protected Overrides Sub OnFinishClicked(ByVal e As System.EventArgs)
            ' The Finish button always routes to the centralized FinishStep, whichever step is
            ' current.
            FinishStep()
        End Sub

        Public Overrides Sub FinishStep()
            ' The wizard's parent must be an AppWizardDialog or this cast throws.
            Dim parent As AppWizardDialog = CType(Me.Parent, AppWizardDialog)
            'Store the current step being finished, since this can change
            parent.InitialVisibleStep = parent.CurrentStepName()
            ' Nothing found means nothing happens beyond recording the step name on the parent.
            Dim finalStep As FinishStep = GetFinishStep()
            If Not finalStep Is Nothing Then
                ' The finish step is made current before processing starts, so validation runs
                ' with it on screen. A failing step then jumps the user back from there.
                MyBase.SetCurrentStep(finalStep, BaseWizard.StepDirection.Forward)
                ProcessSteps()
            End If
        End Sub


#End Region

#End Region

    End Class

End Namespace
