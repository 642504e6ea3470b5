' Runs a seven-step wizard that sets up sign-in security for a designed application: security
' type, users table, roles table, page permissions, sign-in page, sign-out page and finish. The
' constructor builds the steps and wires their show and validate handlers. OnLoadSteps registers
' the steps as Step0 to Step6, and RouteSteps rewires their NextStep and PreviousStep links from
' the security type chosen on Step0. Each time a later step is shown, the show handlers copy the
' database, the roles table, the role ID field and the table definitions into it from the earlier
' steps. On Finish, OnFinishClicked validates the current step and its neighbours, links and marks
' the users and roles tables, and may rebuild menus and build sign-in and sign-out pages. It then
' writes settings and page permissions and raises change events so the main form refreshes; a
' failure leaves the parent dialog open.
Imports TSWizards
Imports BaseClasses
Imports BaseClasses.Data.SqlProvider

Imports System.IO
Imports System.ComponentModel

Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.PageGen
Imports BaseClasses.Utils.StringUtils

Namespace DesignerUI

Partial Public Class RoleBasedSecurityWizard

	''' <summary>
	''' EditAppliction is spelled as the code uses it. In this mode the step breadcrumbs start
	''' enabled and RouteSteps enables or disables them by security type. Under NewApplication they
	''' start disabled and RouteSteps never touches them.
	''' </summary>
	Public Enum EditMode
		NewApplication
		EditAppliction
	End Enum

#Region "Instance Fields"

	''' <summary>
	''' Fixed at construction; OnLoadSteps and RouteSteps read it through Mode.
	''' </summary>
	Private _mode As EditMode

	''' <summary>
	''' The seven steps are created once in the constructor and registered in OnLoadSteps as Step0
	''' to Step6, in this order. RouteSteps writes those names into NextStep and PreviousStep and
	''' looks up breadcrumbs by them, so renaming a step means changing both places.
	''' </summary>
	Private _step0 As SecurityModeStep
	Private _step1 As UserTableStep
	Private _step2 As RolesTableStep
	Private _step3 As PagesSecurityStep
	Private _step4 As SignInStep
	Private _step5 As SignOutStep
	Private _step6 As RBSFinishStep
	''' <summary>
	''' The dialog hosting the wizard. OnFinishClicked sets its DialogResult to None whenever
	''' validation or saving fails, which keeps it open although the Finish button carries
	''' DialogResult.OK.
	''' </summary>
	Private _parentDlg As Form
#End Region

#Region "Properties"

	Public ReadOnly Property Mode() As EditMode
		Get
			Return _mode
		End Get
	End Property

	''' <summary>
	''' Exposes the wizard's own Next and Cancel buttons as plain controls to code outside this
	''' class.
	''' </summary>
	Public ReadOnly Property WizardNextButton() As Control
		Get
			Return Me.[next]
		End Get
	End Property

	Public ReadOnly Property WizardCancelButton() As Control
		Get
			Return Me.cancel
		End Get
	End Property

	''' <summary>
	''' Both properties read the Users step at the moment of the call, so they follow whatever that
	''' step shows then. A name equal to the "&lt;Please select a table&gt;" text is treated as no
	''' table by the methods below.
	''' </summary>
	Public ReadOnly Property UserTable() As String
		Get
			Return _step1.tblDBGroup.CurrentTable
		End Get
	End Property

	Public ReadOnly Property UserIDField() As String
		Get
			Return _step1.UserIDField
		End Get
	End Property

#End Region

#Region "Constructors"

	Public Sub New(ByVal mode As EditMode, ByVal parentDlg As Form)
		Me._mode = mode
		Me._parentDlg = parentDlg
		' This call is required by the Windows Form Designer.
		Me.InitializeComponent()

		' Clicking Finish thus asks the hosting dialog to close with OK. OnFinishClicked withdraws
		' that by resetting the parent's DialogResult when anything fails.
		Me.Finish.DialogResult = DialogResult.OK

		Me._step0 = New SecurityModeStep
		Me._step1 = New UserTableStep
		Me._step2 = New RolesTableStep
		Me._step3 = New PagesSecurityStep
		Me._step4 = New SignInStep
		Me._step5 = New SignOutStep
		Me._step6 = New RBSFinishStep

		' Give the handler used by the BaseWizard, the OnLoadSteps our Event handler method.
		AddHandler Me.LoadSteps, AddressOf OnLoadSteps

		' Add our ShowStep event handlers
		AddHandler _step2.ShowStep, AddressOf OnShowRolesTableStep
		AddHandler _step3.ShowStep, AddressOf OnShowPageStep
		' The security type chosen on the first step decides the steps that follow it.
		AddHandler _step0.ValidateStep, AddressOf OnValidateSecurityModeStep

		' The ampersand makes Alt+F an access key for Finish. A caption already changed to
		' something other than "Finish" is left as it is.
		If Me.finish.Text = "Finish" Then
			Me.finish.Text = "&Finish"
		End If

	End Sub

	''' <summary>
	''' Hands the database chosen on the Users step to the Roles step before that step is drawn, so
	''' the roles table list comes from the same database. With no database selected the Roles step
	''' is shown without this refresh and keeps what it had.
	''' </summary>
	Private Sub OnShowRolesTableStep(ByVal sender As Object, ByVal e As TSWizards.ShowStepEventArgs)

		If Not IsNothing(_step1.tblDBGroup.cmbDatabase.SelectedItem) Then
			Dim selectedDatabase As RichListItem = CType(_step1.tblDBGroup.cmbDatabase.SelectedItem, RichListItem)
			_step2.SelectedDatabaseInUserTableStep = selectedDatabase
			_step2.OnShowRolesTableStep()
		End If

	End Sub

	''' <summary>
	''' Runs each time the Pages step is shown and copies in what that step needs from the Users and
	''' Roles steps, so going back and changing those steps is picked up on the next visit.
	''' </summary>
	Private Sub OnShowPageStep(ByVal sender As Object, ByVal e As TSWizards.ShowStepEventArgs)

		' The roles table name and role ID field are copied even when no roles table is chosen;
		' only the definitions and the connection depend on the selection.
		_step3.rolesStepRoleTable = _step2.tblDBGroup.CurrentTable
		_step3.rolesStepRoleFieldID = _step2.RoleIDField

		If IsRolesTableSelected() Then
			_step3.rolesTableDefinition = Me.GetRoleTableDefinition
			_step3.userTableDefinition = Me.GetUserTableDefinition
			_step3.RoleTableDBConnection = _step2.RoleTableDBConnection
		Else
			' Clearing to Nothing matters when the user goes back and deselects the roles table,
			' since the Pages step would otherwise keep the definitions from an earlier visit.
			_step3.rolesTableDefinition = Nothing
			_step3.userTableDefinition = Nothing
			_step3.RoleTableDBConnection = Nothing
		End If

		_step3.OnShowPageStep()

	End Sub

#End Region

#Region "Instance Methods"

    ''' <summary>
    ''' Registered as the LoadSteps handler in the constructor. Each step gets a normal and a
    ''' disabled breadcrumb image, and the Pages step reuses the Security images.
    ''' </summary>
    Public Sub OnLoadSteps(ByVal sender As Object, ByVal e As System.EventArgs)

		Dim imageUserStep As Image = Main.MainForm.LoadImageResource("UserTableSelection.gif")
		Dim imageUserStepDisabled As Image = Main.MainForm.LoadImageResource("UserTableSelectionDisabled.gif")

		Dim imageRoleStep As Image = Main.MainForm.LoadImageResource("UserRolesTableSelection.gif")
		Dim imageRoleStepDisabled As Image = Main.MainForm.LoadImageResource("UserRolesTableSelectionDisabled.gif")

		Dim imageSecurityStep As Image = Main.MainForm.LoadImageResource("SecuritySelection.gif")
		Dim imageSecurityStepDisabled As Image = Main.MainForm.LoadImageResource("SecuritySelectionDisabled.gif")

		Dim imageSignInStep As Image = Main.MainForm.LoadImageResource("SignInSelection.gif")
		Dim imageSignInStepDisabled As Image = Main.MainForm.LoadImageResource("SignInSelectionDisabled.gif")

		Dim imageSignOutStep As Image = Main.MainForm.LoadImageResource("SignOutSelection.gif")
		Dim imageSignOutStepDisabled As Image = Main.MainForm.LoadImageResource("SignOutSelectionDisabled.gif")

		Dim imageFinishStep As Image = Main.MainForm.LoadImageResource("FinishStep.gif")
		Dim imageFinishStepDisabled As Image = Main.MainForm.LoadImageResource("FinishStepDisabled.gif")

		' Breadcrumbs start enabled only in EditAppliction mode; under NewApplication all seven
		' start disabled.
		Dim enabled As Boolean
		If Mode = EditMode.EditAppliction Then
			enabled = True
		Else
			enabled = False
		End If
		AddStep("Step0", _step0, imageSecurityStep, imageSecurityStepDisabled, "Security", enabled)
		AddStep("Step1", _step1, imageUserStep, imageUserStepDisabled, "User", enabled)
		AddStep("Step2", _step2, imageRoleStep, imageRoleStepDisabled, "Roles", enabled)
		AddStep("Step3", _step3, imageSecurityStep, imageSecurityStepDisabled, "Pages", enabled)
		AddStep("Step4", _step4, imageSignInStep, imageSignInStepDisabled, "Sign In", enabled)
		AddStep("Step5", _step5, imageSignOutStep, imageSignOutStepDisabled, "Sign Out", enabled)
		AddStep("Step6", _step6, imageFinishStep, imageFinishStepDisabled, "Finish", enabled)

		' Step0 is brought up to date first, then RouteSteps sets the first route from its
		' selected security type. After that the route follows the CheckedChanged handlers added
		' below and Step0's validation.
		_step0.UpdateUserStoreType()
		RouteSteps()
		' Only RadioButtons that sit directly in the authentication group box are hooked. A radio
		' button nested in a further container inside it would not reroute.
		For Each choice As Control In _step0.gbxAuthentication.Controls
			If TypeOf choice Is RadioButton Then AddHandler CType(choice, RadioButton).CheckedChanged, AddressOf OnSecurityTypeChanged
		Next

	End Sub

	''' <summary>
	''' A database table of users leads through User, Roles, Pages, Sign In and Sign Out; another
	''' sign-in source through Pages only, as its users are not in a table; None straight to
	''' Finish. The breadcrumbs of the steps left out are disabled.
	''' </summary>
	Private Sub RouteSteps()
		Dim security As String = _step0.GetSelectedSecurity()
		Dim tableSteps As Boolean = IsUserTableSecurity()
		Dim pageSteps As Boolean = (security <> "None")
		' Example: "ProprietorySecurity" gives Step0 -> Step1 and Step2 -> Step3 -> Step4, with
		' Finish going back to Step4. Any other value except "None" gives Step0 -> Step3 -> Step6,
		' with Pages going back to Step0 and Finish back to Step3. "None" gives Step0 -> Step6 and
		' Finish back to Step0.
		_step0.NextStep = If(tableSteps, "Step1", If(pageSteps, "Step3", "Step6"))
		' Only these links change with the security type; the links among the Users, Roles, Sign
		' In and Sign Out steps are left as they are.
		_step1.PreviousStep = "Step0"
		_step3.PreviousStep = If(tableSteps, "Step2", "Step0")
		_step3.NextStep = If(tableSteps, "Step4", "Step6")
		_step6.PreviousStep = If(tableSteps, "Step4", If(pageSteps, "Step3", "Step0"))
		' Step0 and Step6 are never disabled here. Step3's breadcrumb follows pageSteps and the
		' other four follow tableSteps, so under "None" all five are disabled. This runs only in
		' EditAppliction mode; in NewApplication mode the breadcrumbs stay as OnLoadSteps added
		' them.
		For Each stepName As String In New String() {"Step1", "Step2", "Step3", "Step4", "Step5"}
			Dim crumb As TSWizards.BreadCrumb = CType(Me.BreadCrumbs(stepName), TSWizards.BreadCrumb)
			If crumb IsNot Nothing AndAlso Mode = EditMode.EditAppliction Then crumb.SetEnabled(If(stepName = "Step3", pageSteps, tableSteps))
		Next
	End Sub

	''' <summary>
	''' CheckedChanged fires both for the button being cleared and for the one being set. Acting
	''' only on the checked one reroutes once per change, after the new value is in place.
	''' </summary>
	Private Sub OnSecurityTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
		If CType(sender, RadioButton).Checked Then RouteSteps()
	End Sub

	''' <summary>
	''' Runs whenever Step0 is validated, including when OnFinishClicked validates it as the current
	''' or a neighbouring step, so the route always matches the choice being committed. It never
	''' sets e.Cancel.
	''' </summary>
	Private Sub OnValidateSecurityModeStep(ByVal sender As Object, ByVal e As CancelEventArgs)
		RouteSteps()
	End Sub

	''' <summary>The users sign in from a table of the application's database (the User step's table).</summary>
	Private Function IsUserTableSecurity() As Boolean
		' The literal must match the value Step0 reports exactly, spelling included. Every other
		' value counts as a sign-in source without a users table.
		Return _step0.GetSelectedSecurity() = "ProprietorySecurity"
	End Function

	''' <summary>
	''' Table scans cached in the shared schema manager while the wizard was open are dropped before
	''' the base class cancels, so a later run starts without them.
	''' </summary>
	Protected Overrides Sub OnCancelClicked(ByVal e As EventArgs)
		Dim schema As SchemaManager = Common.SchemaMgr
		schema.ClearScannedTables()
		MyBase.OnCancelClicked(e)
	End Sub

	''' <summary>
	''' Picks the help topic from the step currently shown. A current step that is none of the seven
	''' shows no help.
	''' </summary>
	Protected Overrides Sub OnHelpClicked(ByVal e As EventArgs)

		Dim step1 As TSWizards.BaseStep = GetCurrentStep()

		If (step1 Is _step0) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep0")
		ElseIf (step1 Is _step1) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep1")
		ElseIf (step1 Is _step2) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep2")
		ElseIf (step1 Is _step3) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep3")
		ElseIf (step1 Is _step4) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep4")
		ElseIf (step1 Is _step5) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep5")
		ElseIf (step1 Is _step6) Then
			HelpLauncher.ShowHelpTopic(Me, "RBSStep6")
		End If
	End Sub

	''' <summary>
	''' Lets other code open the same context help as the Help button, through the same
	''' step-to-topic mapping.
	''' </summary>
	Public Sub RequestHelp(ByVal e As EventArgs)
		OnHelpClicked(e)
	End Sub
    ''' <summary>
    ''' Validation runs on the current step first, then on its PreviousStep and NextStep as
    ''' RouteSteps set them. The same CancelEventArgs is passed on each time, which works because
    ''' each check returns as soon as Cancel is set.
    ''' </summary>
    Protected Overrides Sub OnFinishClicked(ByVal e As EventArgs)
        Try
            Dim currentStep As TSWizards.BaseStep = GetCurrentStep()
            Dim args As New CancelEventArgs
            currentStep.OnValidateStep(args)
            If args.Cancel Then
                ' Resetting the parent's DialogResult stops the OK from the Finish button closing
                ' the dialog, so the user stays in the wizard to correct the step.
                _parentDlg.DialogResult = DialogResult.None
                Return
            End If
			Dim prevStep As TSWizards.BaseStep = Me.GetStep(currentStep.PreviousStep)
			If (Not (IsNothing(prevStep))) Then
				prevStep.OnValidateStep(args)
				If (args.Cancel = True) Then
					_parentDlg.DialogResult = DialogResult.None
					Return
				End If
			End If
			Dim nextStep As TSWizards.BaseStep = Me.GetStep(currentStep.NextStep)
			If (Not (IsNothing(nextStep))) Then
				nextStep.OnValidateStep(args)
				If (args.Cancel = True) Then
					_parentDlg.DialogResult = DialogResult.None
					Return
				End If
			End If
            
            ' From here the order matters. Tables are linked before their marks are saved, menus
            ' are confirmed before the sign-in and sign-out pages are built, and settings and page
            ' permissions are written before the change events make the main form refresh.
            Cursor.Current = Cursors.WaitCursor
            If _
                ((Not (_step1.tblDBGroup.IsSelectedTableLinked)) _
                    OrElse (Not (_step2.tblDBGroup.IsSelectedTableLinked))) Then
                ' Cached scans are dropped when either selected table is not yet linked, and this
                ' happens before the LinkTableIfNecessary calls below.
                Common.SchemaMgr.ClearScannedTables()
            End If

            ' Only a database table of users has user and roles tables to link and mark.
            Dim userTableSecurity As Boolean = IsUserTableSecurity()
            If userTableSecurity Then _step1.LinkTableIfNecessary()

            ' Under any other security type no table is linked, marked or written to config. Page
            ' permissions and Step0's settings below are still saved.
            If userTableSecurity AndAlso (IsRolesTableSelected()) Then
                _step2.tblDBGroup.UpdateIsTableLinkedFlag()
                _step2.LinkTableIfNecessary()
            End If

            'determine conditions resulting in need to rebuild menu layout
            Dim isUserTablePresent As Boolean = Designer.ApplicationFunctions.IsUserTablePresent()
            ' isUserTablePresent, just above, is read before UpdateTableDefinitions saves this
            ' run's user-table marks further down.
            Dim isSignInLayoutPresent As Boolean = False
            ' Suppose the Layout HTML file is PAGES/SECURITY/SIGNIN.HTML
            ' 1) Get the directory path "PAGES/SECURITY" by excluding the file name from the page path (which is the so named "page id").
            ' 2) Get the file name "SIGNIN" and then append the ".html" extension to form "SIGNIN.HTML".
            ' Then:
            ' An unset page ("") gives the application folder itself, which is no file.
            Dim signInPageId As String = IO.Path.Combine(Designer.ApplicationFunctions.GetApplicationDirectory(),
                IO.Path.ChangeExtension(Designer.ApplicationFunctions.GetSignInPage(), ".html"))
            ' Example: an application folder C:\App and a sign-in page Security\SignIn give
            ' C:\App\Security\SignIn.html. That layout counts as present only if that file exists.
            If (Not (signInPageId) Is Nothing) Then
                If (signInPageId.Trim <> "") Then
                    isSignInLayoutPresent = IO.File.Exists(signInPageId)
                End If
            End If
            Dim isSignOutLayoutPresent As Boolean = False
            ' Suppose the Layout HTML file is PAGES/SECURITY/SIGNOUT.HTML
            ' 1) Get the directory path "PAGES/SECURITY" by excluding the file name from the page path (which is the so named "page id").
            ' 2) Get the file name "SIGNOUT" and then append the ".html" extension to form "SIGNOUT.HTML".
            ' Then:
            ' An unset page ("") gives the application folder itself, which is no file.
            Dim signOutPageId As String = IO.Path.Combine(Designer.ApplicationFunctions.GetApplicationDirectory(),
                IO.Path.ChangeExtension(Designer.ApplicationFunctions.GetSignedOutPage(), ".html"))
            ' The same test for the signed-out page. A missing file makes the code below build the
            ' page again.
            If (Not (signOutPageId) Is Nothing) Then
                If (signOutPageId.Trim <> "") Then
                    isSignOutLayoutPresent = IO.File.Exists(signOutPageId)
                End If
            End If

            'Only UserName information has been changed from when the Menu step is originally visited
            If userTableSecurity AndAlso (_step1.tblDBGroup.CurrentTable <> "") Then
                ' Menus are offered for rebuilding only under table security with a users table
                ' chosen, and only when the application had no user table or the Sign In or Sign
                ' Out step changed.
                If ((Not isUserTablePresent) OrElse (_step4.DataChanged() OrElse _step5.DataChanged())) Then
                    ConfirmRebuildingMenus()
                End If
            End If

            'Does not matter whether UserName information has been changed from when the Menu step is originally visited
            If userTableSecurity AndAlso (_step1.tblDBGroup.CurrentTable <> "") Then
                ' Each page is rebuilt on its own terms: when the application had no user table,
                ' when its layout file is missing, or when its own step changed.
                If (((Not (isUserTablePresent)) Or (Not (isSignInLayoutPresent)) Or _step4.DataChanged())) Then
                    CreateSignInPage()
                End If
                If (((Not (isUserTablePresent)) Or (Not (isSignOutLayoutPresent)) Or _step5.DataChanged())) Then
                    CreateSignOutConfirmationPage()
                End If
            End If

            ' Table marks and the user identity class setting are written only under table
            ' security. The roles setting also needs the Roles step to have been shown at least
            ' once, the same rule UpdateTableDefinitions uses for the roles marks.
            If userTableSecurity Then
                UpdateTableDefinitions()
                UpdateUserIdentityTableConfigSetting()
            End If
            If userTableSecurity AndAlso (_step2.NumberOfTimesRolesStepVisited > 0) Then
                UpdateRolesTableConfigSetting()
            End If
            ' Page permissions are written under every security type, including None. If no
            ' permission changed on the Pages step, nothing is written.
            UpdatePagePermissions()
            ' The chosen user store and role store go into Web.config.
            _step0.SaveSettings(args)
            ' Cleared only after all saves succeeded; an exception above skips it.
            SessionState.Item("COMPONENT_TABLE") = Nothing

            'Refresh UI
            Dim designerMain As Main.MainForm = Main.MainForm.Instance
            ' Menu, Table and PageLayout change events go out with True as the last argument and
            ' PageBindings with False. Their third argument is Nothing, whereas the page builders
            ' below pass the new page's path.
            designerMain.objTreeView.RefreshRoot("")
          
            Dim menuEntityChangeEventArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.Menu, _
                EntityChangeEventArgs.EntityAction.Changed, Nothing, True)
            designerMain.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, menuEntityChangeEventArgs)

            Dim tableEntityChangeEventArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.Table, _
              EntityChangeEventArgs.EntityAction.Changed, Nothing, True)
            designerMain.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, tableEntityChangeEventArgs)

            Dim pageLayoutEntityChangeEventArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageLayout, _
                EntityChangeEventArgs.EntityAction.Changed, Nothing, True)
            designerMain.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, pageLayoutEntityChangeEventArgs)

			Dim pageBindingEntityChangeEventArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageBindings, _
				EntityChangeEventArgs.EntityAction.Changed, Nothing, False)
			designerMain.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, pageBindingEntityChangeEventArgs)

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Any failure in linking, page building, saving or config writing ends here. The
            ' message is shown and the parent dialog stays open, but work already saved before the
            ' failure is not undone.
            MessageBox.Show("Error saving configuration:  " & ex.Message, "Error Saving Configuration", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            _parentDlg.DialogResult = DialogResult.None
        End Try
    End Sub

    ''' <summary>
    ''' Builds the sign-in page from the Sign In step's choices. The target folder is reduced to one
    ''' folder name: the shared directory (compared case-insensitively) becomes the security
    ''' directory, the application directory itself becomes "", and a path under the application
    ''' directory loses that prefix. Example: with C:\App as the application directory,
    ''' C:\App\Pages\Security becomes \Pages\Security, and GetFileName then gives Security, so a
    ''' deeper folder keeps only its last part.
    ''' </summary>
    Private Sub CreateSignInPage()
        Dim prevPageProp As PreDefinedPageProperties = New PreDefinedPageProperties

        Dim targetSignInFolder As String = ""
        targetSignInFolder = _step4.SignInTargetFolder
        If InvariantUCase(targetSignInFolder).Equals(InvariantUCase(ApplicationFunctions.GetSharedDirectory())) Then
            targetSignInFolder = ApplicationFunctions.GetSecurityDirectory(True)
        End If
        If targetSignInFolder = ApplicationFunctions.GetApplicationDirectory() Then
            targetSignInFolder = ""
        ElseIf targetSignInFolder.StartsWith(ApplicationFunctions.GetApplicationDirectory()) Then
            targetSignInFolder = targetSignInFolder.Substring(ApplicationFunctions.GetApplicationDirectory().Length)
        End If
		prevPageProp.DestinationDirectory = System.IO.Path.GetFileName(targetSignInFolder)
        prevPageProp.ApplicationSourceDirectory = ApplicationFunctions.GetApplicationDirectory()
        prevPageProp.DestinationLayoutPageName = _step4.SignInFileName

        prevPageProp.PagePanelProps.PanelTemplateObj.FilePath = DesignTemplateHelper.GetBlankApplicationPageTemplate(DesignerApplicationSettings.Current.Theme).FilePath
        prevPageProp.MenuName = _step4.SignInMenuText
        ' The page takes the theme's blank application page as its outer template and the Sign In
        ' step's template for its panel, with both OK and Cancel buttons.
        prevPageProp.PanelProps.PanelTemplateObj.FilePath = _step4.SignInTemplate
        prevPageProp.PanelProps.PanelTemplateObj.PanelType = "Sign In"
        prevPageProp.PanelProps.OKButtonSelected = True
        prevPageProp.PanelProps.CancelButtonSelected = True

        Dim preDefPageBuilder = New PreDefinedPageBuilder(prevPageProp, Nothing)
        preDefPageBuilder.Process()

        Dim designerMain As Main.MainForm = Main.MainForm.Instance
        designerMain.objTreeView.RefreshRoot("")


        ' Unlike the events raised at the end of OnFinishClicked, this one carries the full path
        ' of the page just built.
        Dim pageLayoutEntityChangeEventArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageLayout, _
            EntityChangeEventArgs.EntityAction.Changed, prevPageProp.DestinationLaoutPageFullPath, True)
        designerMain.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, pageLayoutEntityChangeEventArgs)
    End Sub

    ''' <summary>
    ''' Mirrors CreateSignInPage with the Sign Out step's folder, file name, menu text and template;
    ''' the folder reduction and its example are the same. The panel type is "Sign Out", and only an
    ''' OK button is selected, with no Cancel.
    ''' </summary>
    Private Sub CreateSignOutConfirmationPage()
        Dim prevPageProp As PreDefinedPageProperties = New PreDefinedPageProperties

        Dim targetSignOutFolder As String = ""
        targetSignOutFolder = _step5.SignOutTargetFolder
        If InvariantUCase(targetSignOutFolder).Equals(InvariantUCase(ApplicationFunctions.GetSharedDirectory())) Then
            targetSignOutFolder = ApplicationFunctions.GetSecurityDirectory(True)
        End If
        If targetSignOutFolder = ApplicationFunctions.GetApplicationDirectory() Then
            targetSignOutFolder = ""
		ElseIf targetSignOutFolder.StartsWith(ApplicationFunctions.GetApplicationDirectory()) Then
            targetSignOutFolder = targetSignOutFolder.Substring(ApplicationFunctions.GetApplicationDirectory().Length)
        End If

		prevPageProp.DestinationDirectory = System.IO.Path.GetFileName(targetSignOutFolder)
        prevPageProp.ApplicationSourceDirectory = ApplicationFunctions.GetApplicationDirectory()
        prevPageProp.DestinationLayoutPageName = _step5.SignOutFileName

        prevPageProp.PagePanelProps.PanelTemplateObj.FilePath = DesignTemplateHelper.GetBlankApplicationPageTemplate(DesignerApplicationSettings.Current.Theme).FilePath
        prevPageProp.MenuName = _step5.SignOutMenuText
        prevPageProp.PanelProps.PanelTemplateObj.FilePath = _step5.SignOutTemplate
        prevPageProp.PanelProps.PanelTemplateObj.PanelType = "Sign Out"
        prevPageProp.PanelProps.OKButtonSelected = True

        Dim preDefPageBuilder = New PreDefinedPageBuilder(prevPageProp, Nothing)
        preDefPageBuilder.Process()

        Dim designerMain As Main.MainForm = Main.MainForm.Instance
        designerMain.objTreeView.RefreshRoot("")

        Dim pageLayoutEntityChangeEventArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageLayout, _
            EntityChangeEventArgs.EntityAction.Changed, prevPageProp.DestinationLaoutPageFullPath, True)
        designerMain.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, pageLayoutEntityChangeEventArgs)
    End Sub

    ''' <summary>
    ''' Each of up to four updates runs in its own named transaction, committed and released before
    ''' the next starts, so a failure in a later one leaves the earlier ones saved. Clearing comes
    ''' before setting, so when the previous and current table are the same, that table ends up
    ''' marked.
    ''' </summary>
    Private Sub UpdateTableDefinitions()

        Dim transaction As BaseClasses.Data.SqlProvider.SqlTransaction
        Try

            transaction = SqlTransaction.GetOrCreateTransaction("UpdateTableDefinitions1")
            ClearOldUserTableSettings()
            transaction.Commit()
            transaction.Release()

            transaction = SqlTransaction.GetOrCreateTransaction("UpdateTableDefinitions2")
            SetNewUserTableSettings()
            transaction.Commit()
            transaction.Release()

            If (_step2.NumberOfTimesRolesStepVisited > 0) Then
                transaction = SqlTransaction.GetOrCreateTransaction("UpdateTableDefinitions3")
                ClearOldRoleTableSettings()
                transaction.Commit()
                transaction.Release()

                transaction = SqlTransaction.GetOrCreateTransaction("UpdateTableDefinitions4")
                SetNewRoleTableSettings()
                transaction.Commit()
                transaction.Release()
            End If
            ' Set to Nothing after the last release so Finally does not release it twice. After an
            ' exception, Finally releases the transaction left open and the exception passes on to
            ' OnFinishClicked.
            transaction = Nothing
        Catch ex As Exception
            Throw
        Finally
            If Not IsNothing(transaction) Then
                transaction.Release()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Unmarks the table the Users step had before (LastTable): its user type and user flag are
    ''' removed and its ID, name and password fields emptied. An empty name, the placeholder, or a
    ''' table whose source XML cannot be read leaves everything unchanged. A failed save is posted
    ''' as an internal error instead of thrown, so Finish carries on.
    ''' </summary>
    Private Sub ClearOldUserTableSettings()

        Dim tableName As String = _step1.tblDBGroup.LastTable
        Dim tableContent As String
        If (tableName <> "" AndAlso Not InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>"))) Then
            Dim tbDef As XmlTableDefinition
            If (Designer.ApplicationFunctions.GetSourceXML(tableName, tbDef, tableContent)) Then
                Dim OldTableDef As Definition = tbDef.Definition

                OldTableDef.SetTableType(Definition.SetUserType(OldTableDef.GetTableType.ToString, False))
                OldTableDef.SetIsUserTable(False)
                OldTableDef.SetUserUserIDField("")
                OldTableDef.SetUserUserNameField("")
                OldTableDef.SetUserPasswordField("")

                If (Not Designer.ApplicationFunctions.SaveSourceXML(OldTableDef)) Then
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.InternalError, _
                        "Unable to update security table settings for " & tableName, _
                        Designer.MessageHub.MessagePriority.Normal, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the table now chosen on the Users step with the user type, the user flag and the three
    ''' field names from that step. Only the placeholder is excluded here, not an empty name; a
    ''' False from GetSourceXML skips the table.
    ''' </summary>
    Private Sub SetNewUserTableSettings()
        Dim tableName As String = _step1.tblDBGroup.CurrentTable
        If (Not (InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>")))) Then
            Dim tableContent As String
            Dim tbDef As XmlTableDefinition
            If (Designer.ApplicationFunctions.GetSourceXML(tableName, tbDef, tableContent)) Then
                Dim tDef As Definition = tbDef.Definition
                tDef.SetTableType(Definition.SetUserType(tDef.GetTableType.ToString, True))
                tDef.SetIsUserTable(True)
                tDef.SetUserUserIDField(_step1.UserIDField)
                tDef.SetUserUserNameField(_step1.UserNameField)
                tDef.SetUserPasswordField(_step1.UserPasswordField)
                If (Not Designer.ApplicationFunctions.SaveSourceXML(tDef)) Then
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.InternalError, _
                        "Unable to update security table settings for " & tableName, _
                        Designer.MessageHub.MessagePriority.Normal, False)
                End If
                ' The linked table takes the marks saved, so the wizard opened again finds it.
                Common.SchemaMgr.Link(Designer.ApplicationFunctions.GetTableData(tableName, False))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unmarks the table the Roles step had before. Its user type is kept when that table is also
    ''' the current users table, because SetNewUserTableSettings has just marked it and clearing the
    ''' type would undo that. The role flag and both role fields are emptied in every case.
    ''' </summary>
    Private Sub ClearOldRoleTableSettings()
        Dim tableName As String = _step2.tblDBGroup.LastTable
        Dim tableContent As String
        If (tableName <> "" AndAlso Not InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>"))) Then
            Dim tbDef As XmlTableDefinition
            If (Designer.ApplicationFunctions.GetSourceXML(tableName, tbDef, tableContent)) Then
                Dim OldTableDef As Definition = tbDef.Definition

				If _step1.tblDBGroup.CurrentTable <> tableName Then
					OldTableDef.SetTableType(Definition.SetUserType(OldTableDef.GetTableType.ToString, False))
				End If
				OldTableDef.SetIsRoleTable(False)

                OldTableDef.SetRoleUserIDField("")
                OldTableDef.SetRoleRoleIDField("")
                If (Not Designer.ApplicationFunctions.SaveSourceXML(OldTableDef)) Then
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.InternalError, _
                        "Unable to update security table settings for " & tableName, _
                        Designer.MessageHub.MessagePriority.Normal, False)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Links the chosen roles table, then marks it with the user type, the role flag and the role
    ''' ID field. When the roles table is also the users table, the user ID column comes from the
    ''' Users step; otherwise the Roles step supplies its own.
    ''' </summary>
    Private Sub SetNewRoleTableSettings()
        'Ensure that roles table is linked
        Dim tableName As String = _step2.tblDBGroup.CurrentTable
        If (tableName <> "" AndAlso Not (InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>")))) Then

            _step2.LinkTableIfNecessary()

            Dim tableContent As String
            Dim tbDef As XmlTableDefinition
            If (Designer.ApplicationFunctions.GetSourceXML(tableName, tbDef, tableContent)) Then
                Dim NewTableDef As Definition = tbDef.Definition
                NewTableDef.SetTableType(Definition.SetUserType(NewTableDef.GetTableType.ToString, True))
                NewTableDef.SetIsRoleTable(True)

                NewTableDef.SetRoleRoleIDField(_step2.RoleIDField)
                If (tableName = _step1.tblDBGroup.CurrentTable) Then
                    NewTableDef.SetRoleUserIDField(_step1.UserIDField)
                Else
                    NewTableDef.SetRoleUserIDField(_step2.UserIDField)
                End If
                If (Not Designer.ApplicationFunctions.SaveSourceXML(NewTableDef)) Then
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.InternalError, _
                        "Unable to update security table settings for " & tableName, _
                        Designer.MessageHub.MessagePriority.Normal, False)
                End If
                Common.SchemaMgr.Link(Designer.ApplicationFunctions.GetTableData(tableName, False))
            End If
        End If

    End Sub

	''' <summary>
	''' Writes the app setting named after UserIdentityTableClassName as "namespace.class,project".
	''' For namespace N, a table access class C that NamingPolicy derives from the users table, and
	''' project P, the value is "N.C,P". It is saved at once, separately from the settings Step0
	''' saves later in OnFinishClicked.
	''' </summary>
	Private Sub UpdateUserIdentityTableConfigSetting()
		Dim webSetting As New Designer.WebConfigSettings
		Dim namespaceName As String = Designer.ApplicationFunctions.GetApplicationNamespace()
		Dim projectName As String = Designer.ApplicationFunctions.GetApplicationName()
		Dim userTableName As String = _step1.tblDBGroup.CurrentTable
		Dim tableName As String = Designer.NamingPolicy.GetTableAccessClassName(userTableName)
		Dim configValue As String = namespaceName & "." & tableName & "," & projectName
		Dim kc As BaseClasses.Configuration.ApplicationSettings.ConfigurationKey = BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.UserIdentityTableClassName
		webSetting.SetAppSetting(kc.ToString(), configValue)
		webSetting.Save()

    End Sub

	''' <summary>
	''' True for any non-empty name except the placeholder, compared case-insensitively.
	''' OnShowPageStep and OnFinishClicked both use it.
	''' </summary>
	Private Function IsRolesTableSelected() As Boolean

		Dim tableName As String = _step2.tblDBGroup.CurrentTable

		If (tableName <> "" AndAlso Not InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>"))) Then
            Return True
		Else
			Return False
		End If


	End Function

	''' <summary>
	''' Empties RolesTable, then sets it to the Roles step's combo table. When the combo gives an
	''' empty name or the placeholder, it falls back to that step's CurrentTable property. If both
	''' are empty, RolesTable stays empty, so a roles table dropped on the Roles step is dropped
	''' here too.
	''' </summary>
	Private Sub UpdateRolesTableConfigSetting()
		If Designer.DesignerApplicationSettings.Current.RolesTable <> "" Then
			Designer.DesignerApplicationSettings.Current.RolesTable = ""
        End If
        Dim tableName As String = _step2.tblDBGroup.CurrentTable
		If (tableName <> "" AndAlso Not (InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>")))) Then
			Designer.DesignerApplicationSettings.Current.RolesTable = tableName
		ElseIf Me._step2.CurrentTable <> "" Then
			Designer.DesignerApplicationSettings.Current.RolesTable = Me._step2.CurrentTable
		End If
	End Sub

	''' <summary>
	''' Covers only the pages whose permission changed on the Pages step: each key is a layout
	''' file's full path and each value the LoginRequired text. Each file is read, the attribute on
	''' its BaseClasses:BasePageSettings element is set, and the whole text is written back to the
	''' same path.
	''' </summary>
	Private Sub UpdatePagePermissions()

		Dim layoutFullPath As String
		Dim requiresLoginFlag As String
		Dim layoutHTML As String
		Dim updatedHTML As String

        Dim pageAccessData As Hashtable = _step3.GetChangedPagePermissions()

        For Each layoutFullPath In pageAccessData.Keys
            requiresLoginFlag = pageAccessData.Item(layoutFullPath)

            'Get the HTML for the page layout file
			layoutHTML = RoleBasedSecurityWizardUtils.GetLayoutHTML(layoutFullPath)
            'Set the LoginRequired attribute of the page settings in the HTML
            updatedHTML = DesignTemplateHelper.SetAttributeValue(layoutHTML, "BaseClasses:BasePageSettings", "LoginRequired", requiresLoginFlag)

            'Write out the updated HTML file
			Designer.CommonUtils.WriteTextFile(layoutFullPath, updatedHTML, False)

		Next


	End Sub

	''' <summary>
	''' The session entry decides whether to ask: missing, blank or YES (in any case) goes on, and
	''' NO skips the whole method. The dialog is shown only when the menu builder for the current
	''' menu layout reports read-only; otherwise nothing is built here. OK makes the builder
	''' overwrite and process. Afterwards the entry is set to YES, or to NO if the dialog's
	''' always-overwrite box was ticked.
	''' </summary>
	Private Sub ConfirmRebuildingMenus()

		Dim SignOutAskOverwrite As String = CType(Designer.SessionState.Item("SECURITY_WIZARD_ASK_OVERWRITE_MENUS"), String)

		If (SignOutAskOverwrite Is Nothing OrElse SignOutAskOverwrite.Trim() = "" OrElse InvariantUCase(SignOutAskOverwrite).Equals(InvariantUCase("YES"))) Then

			Dim predefinedMenuBuilder As New Designer.PredefinedMenuBuilder(AppWizardUtils.GetCurrentMenuLayoutFullPath(), "", "")
			If (predefinedMenuBuilder.IsReadonly) Then
				Dim confirmOverwriteDlg As New OverwriteLayoutDlg
				confirmOverwriteDlg.Text = "Confirm Menu Overwrite"
				confirmOverwriteDlg.lblErrorMessage.Text &= ("Sign In and Sign Out menus cannot be added or modified because the menu component file has been modified externally since the last time it was created by the Menu step of the Application Wizard." & ControlChars.CrLf & ControlChars.CrLf & "Click Yes to add Sign In and Sign Out and overwrite menu layout file. Click No if you do not want to add Sign In and Sign Out menus." & ControlChars.CrLf & ControlChars.CrLf & "Are you sure you want to overwrite the menu layout file and lose any changes you might have made?")
				' The label is moved up 8 and grown by 80, the check box moved down 70, both
				' buttons moved down 64 and the dialog grown by 60, so the longer message fits.
				confirmOverwriteDlg.lblErrorMessage.Location() = New System.Drawing.Point(confirmOverwriteDlg.lblErrorMessage.Location.X, confirmOverwriteDlg.lblErrorMessage.Location.Y - 8)
				confirmOverwriteDlg.lblErrorMessage.Size = New Size(confirmOverwriteDlg.lblErrorMessage.Size.Width, confirmOverwriteDlg.lblErrorMessage.Size.Height + 80)
				confirmOverwriteDlg.cbxAlwaysOverwrite.Location = New System.Drawing.Point(confirmOverwriteDlg.cbxAlwaysOverwrite.Location.X, confirmOverwriteDlg.cbxAlwaysOverwrite.Location.Y + 70)
				confirmOverwriteDlg.btnNo.Location = New System.Drawing.Point(confirmOverwriteDlg.btnNo.Location.X, confirmOverwriteDlg.btnNo.Location.Y + 64)
				confirmOverwriteDlg.btnYes.Location = New System.Drawing.Point(confirmOverwriteDlg.btnYes.Location.X, confirmOverwriteDlg.btnYes.Location.Y + 64)
				confirmOverwriteDlg.Size = New Size(confirmOverwriteDlg.Size.Width, confirmOverwriteDlg.Size.Height + 60)
				Dim answer As DialogResult = confirmOverwriteDlg.ShowDialog(Me)
				If (answer = DialogResult.OK) Then
					predefinedMenuBuilder.OverwriteReadonly() = True
					predefinedMenuBuilder.Process(Nothing)
				End If
				Designer.SessionState.Item("SECURITY_WIZARD_ASK_OVERWRITE_MENUS") = "YES"
				If (confirmOverwriteDlg.cbxAlwaysOverwrite.Checked) Then
					Designer.SessionState.Item("SECURITY_WIZARD_ASK_OVERWRITE_MENUS") = "NO"
				End If
			End If

		End If

	End Sub

	''' <summary>
	''' OnShowPageStep calls this only when IsRolesTableSelected is true. Without a linked
	''' definition, the database connection comes from the Info of the item selected in the Roles
	''' step's table combo. The definition returned always carries the Roles step's role ID field
	''' and the role flag.
	''' </summary>
	Function GetRoleTableDefinition() As XmlTableDefinition
		' Get the linked definition of the Role Table, or the one read from the schema,
		' and mark it as the Role Table

		Dim roleTableName As String
		roleTableName = Me._step2.tblDBGroup.CurrentTable

		'Use the RoleTable Definition if it has already been read
		Dim RoleTableDefinition As XmlTableDefinition
		RoleTableDefinition = Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(roleTableName)
		If (RoleTableDefinition Is Nothing) Then

			Dim selectedDatabase As RichListItem = CType(Me._step2.tblDBGroup.cmbTable.SelectedItem, RichListItem)
			Dim dbc As BaseClasses.Configuration.DatabaseConnection = CType(selectedDatabase.Info, BaseClasses.Configuration.DatabaseConnection)
			Dim tableSchemaManager As TableSchemaManager = Common.SchemaMgr.GetCachedTableSchemaManager( _
				dbc.DatabaseServer, dbc.DatabaseName, roleTableName)
			' The Roles step's Next scans the table; reached from a breadcrumb it is scanned here.
			If tableSchemaManager Is Nothing Then tableSchemaManager = Common.SchemaMgr.ScanTable(roleTableName, dbc)
			RoleTableDefinition = tableSchemaManager.TableDefintionAccordingToSchema
		End If
		RoleTableDefinition.RoleRoleId = Me._step2.RoleIDField
		RoleTableDefinition.IsRoleTable = True
		Return RoleTableDefinition
	End Function

	''' <summary>
	''' Returns Nothing when the Users step shows the placeholder. A linked table is read from its
	''' source XML; any other table is built from the connection of the database selected on the
	''' Users step. The definition is then marked as the user table with the step's three fields, in
	''' memory only; unlike SetNewUserTableSettings, nothing is saved here.
	''' </summary>
	Function GetUserTableDefinition() As Definition

		Dim userTableDefinition As Definition = Nothing
		Dim tableName As String = _step1.tblDBGroup.CurrentTable
		Dim xmlDefinition As XmlTableDefinition
		If (Not InvariantUCase(tableName).Equals(InvariantUCase("<Please select a table>"))) Then

			If (_step1.tblDBGroup.IsSelectedTableLinked) Then
				Dim tableName1 As String = _step1.tblDBGroup.CurrentTable
				Dim tableContent As String = ""
				Designer.ApplicationFunctions.GetSourceXML(tableName1, xmlDefinition, tableContent)
			Else

				Dim selectedDatabase As RichListItem = CType(Me._step1.tblDBGroup.cmbDatabase.SelectedItem, RichListItem)
				Dim dbc As BaseClasses.Configuration.DatabaseConnection = CType(selectedDatabase.Info, BaseClasses.Configuration.DatabaseConnection)
				xmlDefinition = Designer.ApplicationFunctions.GetTableDefinitionForNonLinkedTable(_step1.tblDBGroup.CurrentTable, dbc)
			End If

			'Mark the definition as UserTable
			userTableDefinition = xmlDefinition.Definition
			userTableDefinition.SetTableType(Definition.SetUserType(userTableDefinition.GetTableType.ToString, True))
			userTableDefinition.SetIsUserTable(True)
			userTableDefinition.SetUserUserIDField(_step1.UserIDField)
			userTableDefinition.SetUserUserNameField(_step1.UserNameField)
			userTableDefinition.SetUserPasswordField(_step1.UserPasswordField)
		End If

		Return userTableDefinition

	End Function
#End Region

	''' <summary>
	''' Unlike Help, the video topic does not depend on the step currently shown.
	''' </summary>
	Protected Overrides Sub OnVideoClicked(ByVal e As EventArgs)
        HelpLauncher.OpenVideos("Video:RoleBasedSecurity")
    End Sub

End Class

End Namespace
