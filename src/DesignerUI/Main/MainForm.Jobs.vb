Imports System.IO
Imports System.Threading

Imports GalvaVik.Designer

Namespace DesignerUI.Main

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Build events and status bar"

    ''' <summary>
    ''' A build has started: the designer is locked and Build > Cancel is offered until it ends.
    ''' </summary>
    Private Sub OnBuildStart() Handles Me.BuildStart
        objMainStatusBar.Text = ""
        ContextManager.SetBuildInProgress()
        ContextManager.SetCancelEnabled(True)
    End Sub

    ''' <summary>
    ''' The build has ended: the designer is unlocked and the result goes to the status bar. A failed
    ''' build leaves buildFailedMsg, and a click on the status bar then shows the output.
    ''' </summary>
    Private Sub OnBuildComplete(ByVal sender As Object, ByVal args As BuildCompleteEventArg) Handles Me.BuildComplete
        ContextManager.SetCancelEnabled(False)
        ContextManager.SetBuildNotInProgress()
        If Not IsNothing(args) AndAlso args.Success Then
            objMainStatusBar.Text = buildSuccessMsg
        Else
            objMainStatusBar.Text = buildFailedMsg
        End If
    End Sub

    Private Sub OnMainStatusBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles objMainStatusBar.Click
        ' "Build failed. Click for details." - the details are in the Output area.
        If objMainStatusBar.Text = buildFailedMsg Then
            ContextManager.ShowOutputArea(True)
        End If
    End Sub

#End Region

#Region "File menu"

    Private Sub OnNewApplicationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_New_Application.Click, miFile_New_Application2a.Click, tbbNew.Click
        StartAppWizard(True, AppWizard.EditMode.NewApplication, AppWizard.ApplicationIntroStepName, False)
    End Sub

    Private Sub OnNewDatabaseConnectionClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_New_DatabaseConnection.Click, miFile_New_DatabaseConnection2a.Click, miDatabase_New_DatabaseConnection.Click
        ProjectMenuHandler.NewDatabaseConnection()
    End Sub

    Private Sub OnNewPageClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_New_Page.Click, miFile_New_Page2a.Click
        ' A page goes into the open application: with none open the item is off, and so is its shortcut.
        If Not ApplicationFolderHelper.IsApplicationLoaded() Then
            Return
        End If
        PageCreationDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Adds a panel to the page selected in the Application Explorer, at no particular position.
    ''' </summary>
    Private Sub OnNewPanelClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_New_Panel.Click, miFile_New_Panel2a.Click
        Dim pageNode As TypedTreeNode = SelectedPageNode()
        If IsNothing(pageNode) Then
            DesignerUtilities2.ShowMessage(Me, "Add Panel", "Please select a page in the Application Explorer to add a panel to.")
            Return
        End If
        Dim compDef As ComponentDefinitions.ComponentDefinition = ComponentDefinitionCache.GetComponentDefinition(FileManager.GetCBFFilePath(PageFileOperations.GetLayoutFilePath(CStr(pageNode.Tag))), False)
        AddPanelWizardDialog.ShowWizard(objTreeView, compDef, AddPanelWizardDialog.InsertPanelPosition.None, "")
    End Sub

    ''' <summary>
    ''' Asks for the query name, then runs the custom query wizard from its first step.
    ''' </summary>
    Private Sub OnNewQueryClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_New_Query.Click, miFile_New_Query2a.Click, miDatabase_NewQuery.Click
        Dim nameDialog As New NewQueryNameDialog()
        nameDialog.Text = "New Custom Query"
        nameDialog.lblPrompt.Text = "Name of the new custom query (leave empty for a generated name):"
        If nameDialog.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If
        ' The wizard is made inside its open dialog, whose shared state its constructor sets.
        Dim queryDialog As New PageBuilderWizardDialog(PageBuilderWizardDialog.WizardType.CustomQuery, Nothing)
        queryDialog.Text = "Custom Query Wizard"
        queryDialog.HostWizard(New CustomQueryWizard(False, CustomQueryWizard.DatabaseServerStepName, nameDialog.txtNewQueryName.Text.Trim()))
        queryDialog.ShowDialog(Me)
    End Sub

    Private Sub OnOpenApplicationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_OpenApplication.Click, tbbOpenApplication.Click
        ApplicationFolderHelper.OpenApplication()
    End Sub

    ''' <summary>
    ''' Saves, then closes the open application and returns the designer to its no-application
    ''' state (tree cleared, tabs removed, Start Page shown).
    ''' </summary>
    Private Sub OnCloseApplicationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_CloseApplication.Click
        If Not FileMenuHandler.Save() Then
            Return
        End If
        DesignerContext.ResetSessionState()
        ContextManager.SetNoOpenApplication()
    End Sub

    Private Sub OnSaveClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_Save.Click, tbbSave.Click
        FileMenuHandler.Save()
    End Sub

    Private Sub OnExitClick(ByVal sender As Object, ByVal e As EventArgs) Handles miFile_Exit.Click
        If Not FileMenuHandler.Save() Then
            Return
        End If
        Me.Close()
    End Sub

#End Region

#Region "Edit menu"

    Private Sub OnEditClick(ByVal sender As Object, ByVal e As EventArgs) Handles miEdit_Undo.Click, miEdit_Redo.Click, miEdit_Cut.Click, miEdit_Copy.Click, miEdit_Paste.Click, miEdit_Delete.Click, miEdit_SelectAll.Click, miEdit_Find.Click, miEdit_FindNext.Click, miEdit_Replace.Click, miEdit_GoTo.Click
        EditMenuHandler.Edit_Click(sender, e)
        ' The toolbar's Undo and Redo follow an edit of a text view at once, as the menu's do.
        If Not objTreeView.ContainsFocus Then
            EditMenuHandler.Edit_Popup(miEdit, e)
            EnableOrDisableUndoButton(miEdit_Undo.Enabled)
            EnableOrDisableRedoButton(miEdit_Redo.Enabled)
        End If
        ' The Page Panels pane lists the panels the page has after the edit.
        objPageConfigurator.ListPanels()
    End Sub

    ' An Edit item's shortcut finds the item enabled as the focused view allows, as when the Edit
    ' menu pops up before its item is clicked (Mono clicks a shortcut's item without that Popup).
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        For Each item As MenuItem In miEdit.MenuItems
            If item.Shortcut <> Shortcut.None AndAlso CType(item.Shortcut, Keys) = keyData Then EditMenuHandler.Edit_Popup(miEdit, EventArgs.Empty)
        Next
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ' Before the Edit menu opens, its items are enabled as the focused view allows.
    Private Sub OnEditPopup(ByVal sender As Object, ByVal e As EventArgs) Handles miEdit.Popup
        EditMenuHandler.Edit_Popup(sender, e)
    End Sub

    ' The toolbar buttons act as the Edit items they stand for.
    Private Sub OnUndoButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbbUndo.Click
        OnEditClick(miEdit_Undo, e)
    End Sub

    Private Sub OnRedoButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbbRedo.Click
        OnEditClick(miEdit_Redo, e)
    End Sub

#End Region

#Region "View menu"

    Private Sub OnViewApplicationExplorerClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_ApplicationExplorer.Click
        miView_ApplicationExplorer.Checked = Not miView_ApplicationExplorer.Checked
        DesignerSettings.Current.ViewAppExplorer = miView_ApplicationExplorer.Checked
        ContextManager.ShowMainTreeView(miView_ApplicationExplorer.Checked)
    End Sub

    Private Sub OnViewToolboxClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_Toolbox.Click
        miView_Toolbox.Checked = Not miView_Toolbox.Checked
        DesignerSettings.Current.ViewToolbox = miView_Toolbox.Checked
        ContextManager.ShowMainToolbox(miView_Toolbox.Checked, True)
    End Sub

    Private Sub OnViewConfiguratorClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_Configurator.Click
        miView_Configurator.Checked = Not miView_Configurator.Checked
        DesignerSettings.Current.ViewConfigurator = miView_Configurator.Checked
        ' The Page Panels pane of the page configurator, beside the page.
        If miView_Configurator.Checked Then
            objPageConfigurator.DockManager.ShowContent(objPageConfigurator.ConfigurerContent)
        Else
            objPageConfigurator.DockManager.HideContent(objPageConfigurator.ConfigurerContent)
        End If
    End Sub

    ' ShowOutputArea sets the check mark itself.
    Private Sub OnViewOutputClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_Output.Click
        ContextManager.ShowOutputArea(Not miView_Output.Checked)
    End Sub

    ' ShowLineNumbers stores the setting.
    Private Sub OnViewLineNumbersClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_LineNumbers.Click
        miView_LineNumbers.Checked = Not miView_LineNumbers.Checked
        ContextManager.ShowLineNumbers(miView_LineNumbers.Checked)
    End Sub

    ' Safe Source Files Only and All Source Files are a pair: exactly one is checked, and the
    ' explorer shows the files the checked one names.
    Private Sub OnViewSourceFilesClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_SafeCodeFilesOnly.Click, miView_AllCodeFiles.Click
        miView_SafeCodeFilesOnly.Checked = sender Is miView_SafeCodeFilesOnly
        miView_AllCodeFiles.Checked = sender Is miView_AllCodeFiles
        HandleRefreshTree()
    End Sub

    ' Design Mode is always the inverse of Live Preview; only Live Preview has a setting.
    Private Sub OnViewModeClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_LivePreview.Click, miView_DesignMode.Click
        miView_LivePreview.Checked = sender Is miView_LivePreview
        miView_DesignMode.Checked = Not miView_LivePreview.Checked
        DesignerSettings.Current.ViewLivePreview = miView_LivePreview.Checked
        ShowPageViewMode()
    End Sub

    ''' <summary>
    ''' Shows the open page as View says: in the page editor (Design Mode) or running on the
    ''' development web server (Live Preview). A live preview that cannot start leaves the page in
    ''' Design Mode, and View says so.
    ''' </summary>
    Friend Sub ShowPageViewMode()
        If String.IsNullOrEmpty(objPageConfigurator.SourceFilePath) Then
            Return
        End If
        objPageConfigurator.IsEditMode = miView_DesignMode.Checked
        If objPageConfigurator.IsEditMode Then
            objPageConfigurator.OnEditButtonClick(Me, EventArgs.Empty)
        Else
            objPageConfigurator.OnLiveButtonClick(Me, EventArgs.Empty)
        End If
        miView_LivePreview.Checked = objPageConfigurator.IsLivePreviewActive
        miView_DesignMode.Checked = Not miView_LivePreview.Checked
    End Sub

    ''' <summary>
    ''' The Design Mode and Live Preview buttons above the page choose the view as View does; the
    ''' configurator has shown it, View says which it is.
    ''' </summary>
    Private Sub OnPageViewButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        miView_LivePreview.Checked = objPageConfigurator.IsLivePreviewActive
        miView_DesignMode.Checked = Not miView_LivePreview.Checked
        DesignerSettings.Current.ViewLivePreview = miView_LivePreview.Checked
    End Sub

    Private Sub OnViewHtmlTabClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_HTMLTab.Click
        miView_HTMLTab.Checked = Not miView_HTMLTab.Checked
        DesignerSettings.Current.ViewHTMLTab = miView_HTMLTab.Checked
        WorkAreaManager.ShowHtmlTab(miView_HTMLTab.Checked)
    End Sub

    Private Sub OnViewBuildDialogClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_BuildDialog.Click
        miView_BuildDialog.Checked = Not miView_BuildDialog.Checked
        DesignerSettings.Current.ViewBuildDialog = miView_BuildDialog.Checked
    End Sub

    Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_Refresh.Click, tbbRefreshTree.Click
        EditMenuHandler.Refresh()
    End Sub

#End Region

#Region "Tools and Databases menus"

    Private Sub OnPagePropertiesClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_PageProperties.Click, tbbPageProperties.Click
        If Not IsNothing(objWebBrowserControl) AndAlso Not IsNothing(objWebBrowserControl.Editor) Then
            objWebBrowserControl.Editor.OpenProperties()
        End If
    End Sub

    Private Sub OnApplicationWizardClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_ApplicationWizard.Click
        ' On the open application the wizard starts at its Application Information, with the
        ' application's own values.
        StartAppWizard(False, AppWizard.EditMode.EditAppliction, AppWizard.ApplicationInfoStepName, False)
    End Sub

    Private Sub OnApplicationOptionsClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_ApplicationOptions.Click
        Dim optionsDialog As New ApplicationOptionsDialog()
        optionsDialog.ShowDialog(Me)
    End Sub

    Private Sub OnConfigureStartPageClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_ConfigureStartPage.Click
        Dim startPageForm As New StartPageSettingsForm()
        startPageForm.ShowDialog(Me)
    End Sub

    Private Sub OnEmailServerSetupClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_EmailServerSetup.Click
        Dim emailForm As New Global.GalvaVik.EmailServerSetupForm()
        emailForm.ShowDialog(Me)
    End Sub

    Private Sub OnRoleBasedSecurityClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_RoleBasedSecurity.Click
        ShowSecurityWizard(Me)
    End Sub

    ''' <summary>
    ''' The Application Security Wizard: the role-based security wizard inside its dialog. The
    ''' wizard marks a Finish that failed by setting its parent's result to None (finishState
    ''' here); any other Finish ends the dialog with OK, and Cancel ends it.
    ''' </summary>
    Friend Shared Sub ShowSecurityWizard(ByVal owner As IWin32Window)
        Using dialog As New WizardForm(), finishState As New Form()
            finishState.DialogResult = DialogResult.OK
            Dim securityWizard As New RoleBasedSecurityWizard(RoleBasedSecurityWizard.EditMode.EditAppliction, finishState)
            dialog.WizardField = securityWizard
            WizardHost.Embed(dialog, securityWizard)
            AddHandler securityWizard.Controls.Find("finish", True)(0).Click, _
                Sub(sender As Object, e As EventArgs)
                    If finishState.DialogResult = DialogResult.OK Then
                        dialog.DialogResult = DialogResult.OK
                    Else
                        finishState.DialogResult = DialogResult.OK
                    End If
                End Sub
            dialog.ShowDialog(owner)
        End Using
    End Sub

    ' Synchronize Database Schema (Scan Only)
    Private Sub OnSearchAllSchemaClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_Relink_SearchAllSchema.Click
        MenuActions.ScanForChanges()
        ContextManager.ShowOutputArea(True)
    End Sub

    ' Synchronize Database Schema: scan, then accept the changes found.
    Private Sub OnRefreshAllSchemaClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_Relink_RefreshAllSchema.Click
        MenuActions.ScanForChanges()
        MenuActions.AcceptChanges()
        ContextManager.ShowOutputArea(True)
    End Sub

    ' Accept Changes for Selected Table
    Private Sub OnRefreshSelectedSchemaClick(ByVal sender As Object, ByVal e As EventArgs) Handles miTools_Relink_RefreshSelectedSchema.Click
        Dim tableName As String = MenuActions.GetSelectedTableName()
        If IsNothing(tableName) Then
            MessageBox.Show("Select a table in the Application Explorer first.", "Accept Changes for Selected Table", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        MenuActions.AcceptChanges(tableName)
        ContextManager.ShowOutputArea(True)
    End Sub

    Private Sub OnVirtualPrimaryKeyClick(ByVal sender As Object, ByVal e As EventArgs) Handles miDatabase_New_VirtualPrimaryKey.Click, miDatabase_New_VirtualForeignKey.Click
        ' The form works on the application's own database connections.
        Dim connections As ArrayList = New DatabaseConnectionManager().GetConnections()
        Dim keyForm As New CompositeKeyForm(CType(connections.ToArray(GetType(BaseClasses.Configuration.DatabaseConnection)), BaseClasses.Configuration.DatabaseConnection()), Nothing)
        If sender Is miDatabase_New_VirtualForeignKey Then
            keyForm.SetForeignKeyMode()
        End If
        keyForm.ShowDialog(Me)
    End Sub

#End Region

#Region "Customize menu"

    Friend Sub OnCodeCustomizationWizardClick(ByVal sender As Object, ByVal e As EventArgs) Handles miCustomize_CodeCustomizationWizard.Click
        Dim wizardForm As New CustomizationWizardDialog()
        wizardForm.ShowDialog(Me)
    End Sub

    Private Sub OnCodeTelescopeClick(ByVal sender As Object, ByVal e As EventArgs) Handles miCustomize_CodeTelescope.Click
        objTreeView.OnCodeTelescopeClick(sender, e)
    End Sub

    Private Sub OnTutorialClick(ByVal sender As Object, ByVal e As EventArgs) Handles miCustomize_Tutorial.Click
        HelpLauncher.OpenCodeCustomizationTutorial()
    End Sub

    Private Sub OnAdditionalExamplesClick(ByVal sender As Object, ByVal e As EventArgs) Handles miCustomize_AdditionalExamples.Click
        HelpLauncher.OpenCodeCustomizationExamples()
    End Sub

    Private Sub OnOnlineBaseClassesClick(ByVal sender As Object, ByVal e As EventArgs) Handles miCustomize_OnlineBaseclasses.Click
        HelpLauncher.OpenOnlineBaseClassesDoc()
    End Sub

    ''' <summary>
    ''' Saves, then opens the application's solution file, which starts the Visual Studio
    ''' registered for .sln files.
    ''' </summary>
    Private Sub OnLaunchVisualStudioClick(ByVal sender As Object, ByVal e As EventArgs) Handles miCustomize_LaunchVisualStudio.Click, tbbVisualStudio.Click
        If Not FileMenuHandler.Save() Then
            Return
        End If
        Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
        Dim solutions() As String = Nothing
        If appDirectory <> "" AndAlso Directory.Exists(appDirectory) Then
            solutions = Directory.GetFiles(appDirectory, "*.sln")
        End If
        If IsNothing(solutions) OrElse solutions.Length = 0 Then
            MessageBox.Show("No Visual Studio solution file (.sln) was found in " & appDirectory & ".", "Launch Microsoft Visual Studio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Try
            Process.Start(solutions(0))
        Catch ex As Exception
            MessageBox.Show("Unable to open " & solutions(0) & " in Microsoft Visual Studio: " & ex.Message, "Launch Microsoft Visual Studio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

#Region "Build menu"

    ''' <summary>
    ''' The build runs on its own thread (RegenerationManager.StartBuild), so the window stays
    ''' usable and Build > Cancel can end it.
    ''' </summary>
    Private Sub OnBuildClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_Build.Click, tbbBuild.Click
        If Not FileMenuHandler.Save() Then
            Return
        End If
        RegenerationManager.StartBuild(False, False, Nothing)
    End Sub

    ''' <summary>
    ''' A build with RegenerateAll set regenerates every file, not only the out-of-date ones. The
    ''' flag is cleared once the build has run, as the Application Wizard's build does.
    ''' </summary>
    Private Sub OnRebuildAllClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RebuildAll.Click
        If Not FileMenuHandler.Save() Then
            Return
        End If
        RegenerationManager.StartBuild(False, True, Nothing)
    End Sub

    Private Sub OnRegenerateStoredProceduresClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RegenerateStoredProcedures.Click
        Dim done As New AutoResetEvent(False)
        RegenerationManager.Start(done, Nothing, Nothing)
        BuildMenuHandler.CancelableThread = RegenerationManager.WorkerThread
        ContextManager.SetCancelEnabled(True)
        ThreadPool.RegisterWaitForSingleObject(done, AddressOf OnStoredProceduresRegenerated, Nothing, Timeout.Infinite, True)
    End Sub

    ''' <summary>
    ''' The regeneration has ended (or was cancelled): Cancel is hidden again and its result goes to
    ''' the status bar.
    ''' </summary>
    Private Sub OnStoredProceduresRegenerated(ByVal state As Object, ByVal timedOut As Boolean)
        If IsDisposed OrElse Not IsHandleCreated Then
            Return
        End If
        BeginInvoke(New MethodInvoker(Sub()
                                          BuildMenuHandler.CancelableThread = Nothing
                                          ContextManager.SetCancelEnabled(False)
                                          objMainStatusBar.Text = RegenerationManager.StatusMessage
                                      End Sub))
    End Sub

    ''' <summary>
    ''' Stops the running build (its compiler is ended) and the thread registered as cancelable
    ''' (the menu's or the Application Wizard's build, the stored procedure regeneration), and
    ''' hides Cancel again.
    ''' </summary>
    Private Sub OnCancelClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_Cancel.Click
        RegenerationManager.Cancel()
        Dim worker As Thread = BuildMenuHandler.CancelableThread
        BuildMenuHandler.CancelableThread = Nothing
        If Not IsNothing(worker) AndAlso worker.IsAlive Then
            worker.Abort()
        End If
        ContextManager.SetCancelEnabled(False)
    End Sub

    Private Sub OnRunApplicationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunApplication.Click, miRun_Application2.Click, tbbRun.Click
        HandleRunApplication()
    End Sub

    ''' <summary>
    ''' Runs the page selected in the Application Explorer: its URL is handed to the run as the
    ''' start page.
    ''' </summary>
    Private Sub OnRunCurrentPageClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunCurrentPage.Click, miRun_Current_Page2.Click
        Dim pageNode As TypedTreeNode = SelectedPageNode()
        If IsNothing(pageNode) OrElse Not ContextManager.CanEnableRunCurrentPage(pageNode) Then
            Return
        End If
        Dim pageUrl As String = DesignerContext.BuildPageUrl(CStr(pageNode.Tag), False)
        If IsNothing(pageUrl) OrElse pageUrl.Length = 0 Then
            Return
        End If
        RegenerationManager.StatusMessage = pageUrl
        HandleRunApplication()
    End Sub

    Private Sub OnRunTroubleShootingWizardClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunTroubleShootingWizard.Click, miRun_RuntTroubleShootingWizard2.Click
        WebBrowserUtils.RunTroubleShootingWizard()
    End Sub

    ''' <summary>
    ''' A server that is not usable here (IIS or the development web server) is refused
    ''' with a message, and the choice stays as it was.
    ''' </summary>
    Private Sub OnRunUsingServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunUsingIIS.Click, miBuild_RunUsingDWS.Click
        If sender Is miBuild_RunUsingIIS AndAlso Not StartupServers.IsIisInstalled() Then
            MessageBox.Show(Me, "Microsoft Internet Information Server (IIS) is not installed on this computer. The application is run on the ASP.NET Development Server.", "Run Using Microsoft IIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        ElseIf sender Is miBuild_RunUsingDWS AndAlso Not StartupServers.IsDevelopmentServerPresent() Then
            MessageBox.Show(Me, "No ASP.NET Development Server (WebDev.WebServer, or xsp4 under Mono) was found on this computer.", "Run Using ASP.NET Development Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        DesignerSettings.Current.RunUsingIIS = sender Is miBuild_RunUsingIIS

        ' Same rule as when the menu is built: an item is checked only if its server is usable.
        miBuild_RunUsingIIS.Checked = DesignerSettings.Current.RunUsingIIS AndAlso StartupServers.IsIisInstalled()
        miBuild_RunUsingDWS.Checked = Not DesignerSettings.Current.RunUsingIIS AndAlso StartupServers.IsDevelopmentServerPresent()
        miBuild_UsePreCompilation.Enabled = miBuild_RunUsingIIS.Checked
    End Sub

    Private Sub OnBuildBeforeRunningClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_BuildBeforeRunning.Click
        miBuild_BuildBeforeRunning.Checked = Not miBuild_BuildBeforeRunning.Checked
        DesignerSettings.Current.GenerateOnRun = miBuild_BuildBeforeRunning.Checked
        ' The Run button's tooltip says whether it builds first.
        UpdateToolBarToolTips()
    End Sub

    Private Sub OnUsePreCompilationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_UsePreCompilation.Click
        miBuild_UsePreCompilation.Checked = Not miBuild_UsePreCompilation.Checked
        DesignerSettings.Current.UsePreCompilation = miBuild_UsePreCompilation.Checked
    End Sub

    Private Sub OnRunAfterBuildClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunAfterBuild.Click
        miBuild_RunAfterBuild.Checked = Not miBuild_RunAfterBuild.Checked
        DesignerSettings.Current.RunAfterBuild = miBuild_RunAfterBuild.Checked
    End Sub

    ''' <summary>
    ''' Source Control: Overwrite lets the generator replace read-only (checked-in) files, Alert
    ''' asks first. The choice holds for this session and is stored as OverrideReadOnly, which
    ''' the dialog opens on.
    ''' </summary>
    Private Sub OnOverrideReadOnlyClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_OverrideReadOnly.Click
        Dim optionsForm As New FileHandlingOptionsForm()
        optionsForm.rbnOverwrite.Checked = DesignerSettings.Current.OverrideReadOnly
        optionsForm.rbnAlert.Checked = Not DesignerSettings.Current.OverrideReadOnly
        If optionsForm.ShowDialog(Me) = DialogResult.OK Then
            CanOverwriteReadOnlyFiles = optionsForm.rbnOverwrite.Checked
            DesignerSettings.Current.OverrideReadOnly = optionsForm.rbnOverwrite.Checked
        End If
    End Sub

    Private Sub OnRunTuningDialogClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunTuningDialog.Click
        Dim tuningDialog As New ViewStateStorageDialog()
        tuningDialog.DesignerContext = New WebConfigEditor()
        If tuningDialog.ShowDialog(Me) = DialogResult.OK Then
            tuningDialog.DesignerContext.Save()
        End If
    End Sub

    Private Sub OnRunDebugDialogClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_RunDebugDialog.Click
        ShowHelpPart("TracingAndEventLogging")
    End Sub

    ''' <summary>The registration's result (or why it failed) shows in the Output pane.</summary>
    Private Sub OnAspNetRegClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_AspNetReg.Click
        statusManager.AutoShowMessageWindow = True
        Dim registrationDialog As New IisRegistrationDialog()

        registrationDialog.ShowDialog(Me)
    End Sub

#End Region

#Region "Deploy menu"

    Private Sub OnDeploymentOptionsClick(ByVal sender As Object, ByVal e As EventArgs) Handles miDeploy_EditAssemblyInfo.Click, miDeploy_GenerateDeploymentInstaller.Click
        Dim deploymentForm As New DeploymentOptionsForm()
        deploymentForm.GenerateMsiInstallerCheckBoxField.Checked = sender Is miDeploy_GenerateDeploymentInstaller
        deploymentForm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Asks for the production server, then opens the application's troubleshooting page there.
    ''' The dialog's labels hold the address around the server name.
    ''' </summary>
    Private Sub OnProductionTroubleShootingClick(ByVal sender As Object, ByVal e As EventArgs) Handles miDeploy_RunTroubleShootingWizard.Click
        Dim urlDialog As New Dialogs.ProductionUrlDialog()
        If urlDialog.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If
        Dim serverName As String = urlDialog.ProductionServerName.Text.Trim()
        If serverName = "" Then
            Return
        End If
        WebBrowserUtils.Browse(urlDialog.UrlLHS.Text & serverName & urlDialog.UrlRhsLabel.Text)
    End Sub

    Private Sub OnDeployToProductionClick(ByVal sender As Object, ByVal e As EventArgs) Handles miDeploy_DeployToProduction.Click
        ShowHelpPart("HowToDeploy")
    End Sub

    Private Sub OnDeployTroubleshootingClick(ByVal sender As Object, ByVal e As EventArgs) Handles miDeploy_Troubleshooting.Click
        ShowHelpPart("CommonProblemsAndErrors")
    End Sub

#End Region

#Region "Help menu"

    ' Also reached with F1.
    Private Sub OnHelpContentsClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Contents.Click
        WebBrowserUtils.Browse(HelpLauncher.DesignerWebHelp)
    End Sub

    Private Sub OnHelpPartClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Part_1.Click, miHelp_Part_2.Click, miHelp_Part_3.Click, miHelp_Part_4.Click, miHelp_Part_5.Click, miHelp_Part_6.Click, miHelp_Part_7.Click, miHelp_Part_8.Click, miHelp_Part_9.Click, miHelp_Part_10.Click
        If sender Is miHelp_Part_1 Then
            ShowHelpPart("GettingStarted")
        ElseIf sender Is miHelp_Part_2 Then
            ShowHelpPart("CustomizingYourApplication")
        ElseIf sender Is miHelp_Part_3 Then
            ShowHelpPart("ConfiguringComponentProperties")
        ElseIf sender Is miHelp_Part_4 Then
            ShowHelpPart("CustomizingLayoutPages")
        ElseIf sender Is miHelp_Part_5 Then
            ShowHelpPart("CustomizingGeneratedApplicationCode")
        ElseIf sender Is miHelp_Part_6 Then
            ShowHelpPart("DeployingApplicationsIntoProduction")
        ElseIf sender Is miHelp_Part_7 Then
            ShowHelpPart("TroubleshootingApplications")
        ElseIf sender Is miHelp_Part_8 Then
            ShowHelpPart("ExtendingTheCodeGenerator")
        ElseIf sender Is miHelp_Part_9 Then
            ShowHelpPart("Reference")
        ElseIf sender Is miHelp_Part_10 Then
            ShowHelpPart("ApplicationMigration")
        End If
    End Sub

    Private Sub OnSearchKnowledgeBaseClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_SearchKnowledgeBase.Click
        HelpLauncher.OpenKnowledgeBase()
    End Sub

    Private Sub OnDownloadOnlineHelpClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Download_OnlineHelpLocal.Click
        HelpLauncher.OpenOnlineHelpDownload()
    End Sub

    Private Sub OnDownloadOptionalThemesClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Download_OptionalThemes.Click
        HelpLauncher.DownloadAdditionalPageStyles()
    End Sub

    Private Sub OnPrintableManualClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_PrintableManual.Click
        HelpLauncher.OpenDeveloperGuide()
    End Sub

    Private Sub OnTrainingVideosClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Support_TrainingVideos.Click
        HelpLauncher.OpenVideos("")
    End Sub

    Private Sub OnUserForumClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Support_UserForum.Click
        HelpLauncher.OpenUserForum()
    End Sub

    Private Sub OnTechnicalSupportClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Support_TechnicalSupport.Click
        HelpLauncher.OpenTechnicalSupport()
    End Sub

    Private Sub OnBuyClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Buy.Click
        HelpLauncher.OpenBuyPage()
    End Sub

    Private Sub OnActivateClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_Activate.Click
        HelpLauncher.CheckEvaluationStatus()
    End Sub

    Private Sub OnHelpAboutClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_About.Click
        Dim about As New AboutForm()
        about.ShowDialog(Me)
    End Sub

#End Region

#Region "Toolbar drop-downs and search box"

    Private Sub OnNewMenuButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbbNewMenu.Click
        tbbNewMenu.ShowDropDown()
    End Sub

    Private Sub OnRunMenuButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbbRunMenu.Click
        tbbRunMenu.ShowDropDown()
    End Sub

    Private Sub OnGoClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGo.Click
        SearchOnline()
    End Sub

    Private Sub OnSearchStringKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbxSearchString.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            SearchOnline()
        End If
    End Sub

    ''' <summary>
    ''' Searches for the text in the toolbar search box; with no text, the knowledge base opens.
    ''' </summary>
    Friend Sub SearchOnline()
        Dim searchText As String = tbxSearchString.Text.Trim()
        If searchText = "" Then
            HelpLauncher.OpenKnowledgeBase()
        Else
            HelpLauncher.SearchUserForum(searchText)
        End If
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Opens a part of the online help in the browser: the topic's page from HelpMap.xml, or the
    ''' online help's start page when the map has no such topic.
    ''' </summary>
    Private Sub ShowHelpPart(ByVal topic As String)
        Dim url As String = HelpLauncher.GetHelpUrl(topic, True)
        If IsNothing(url) Then
            url = HelpLauncher.DesignerWebHelp
        End If
        WebBrowserUtils.Browse(url)
    End Sub

    ''' <summary>
    ''' The page (Aspx, Ascx, Html or code-behind node) selected in the Application Explorer, or
    ''' Nothing.
    ''' </summary>
    Private Function SelectedPageNode() As TypedTreeNode
        If IsNothing(objTreeView) OrElse Not TypeOf objTreeView.SelectedNode Is TypedTreeNode Then
            Return Nothing
        End If
        Dim node As TypedTreeNode = DirectCast(objTreeView.SelectedNode, TypedTreeNode)
        Select Case node.NodeType
            Case TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeType.Ascx, _
                TypedTreeNode.TreeNodeType.Html, TypedTreeNode.TreeNodeType.CSharpCodeBehind, _
                TypedTreeNode.TreeNodeType.VisualBasicCodeBehind
                Return node
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the Application Wizard in the given mode. In edit mode the wizard goes to
    ''' initialStep once it is shown (the Database Server step can start a new connection). With
    ''' saveChanges True the open application's changes are saved first.
    ''' </summary>
    Friend Sub StartAppWizard(ByVal saveChanges As Boolean, ByVal mode As AppWizard.EditMode, ByVal initialStep As String, ByVal createNewConnection As Boolean)
        If saveChanges AndAlso Not FileMenuHandler.Save() Then
            Return
        End If
        _wizardInitialStep = initialStep
        _wizardCreateNewConnection = createNewConnection
        ' The wizard works inside its dialog, and both are disposed once it is closed, so the
        ' steps of a closed wizard no longer listen to entity changes (View > Refresh).
        Using dialog As New AppWizardDialog(mode, initialStep, createNewConnection, Nothing)
            If mode = AppWizard.EditMode.EditAppliction Then
                AddHandler dialog.Shown, AddressOf OnAppWizardShown
            End If
            _currentAppWizard = dialog.WizardRef
            Try
                dialog.ShowDialog(Me)
            Finally
                _currentAppWizard = Nothing
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Closes the Application Wizard if one is open, so that it does not work on a stale
    ''' application or schema.
    ''' </summary>
    Friend Sub ClearAppWizard()
        If Not IsNothing(_currentAppWizard) Then
            _currentAppWizard.ParentForm.Close()
            _currentAppWizard = Nothing
        End If
    End Sub

    Friend Delegate Sub EndOpenApplicationDelegate(ByVal success As Boolean, ByVal openApplicationEx As Exception, ByVal enableMenus As Boolean, ByVal openApplicationTab As Boolean, ByVal clearAppWizard As Boolean, ByVal usedFolderSelectionDialog As Boolean)

    ''' <summary>
    ''' Called on the UI thread by the thread that opened an application.
    ''' </summary>
    Friend Sub EndOpenApplication(ByVal success As Boolean, ByVal openApplicationEx As Exception, ByVal enableMenus As Boolean, ByVal openApplicationTab As Boolean, ByVal clearAppWizard As Boolean, ByVal usedFolderSelectionDialog As Boolean)
        ForwardOpenResult(success, openApplicationEx, enableMenus, openApplicationTab, clearAppWizard, usedFolderSelectionDialog, False)
    End Sub

    ' The Undo, Redo, Delete and Properties commands are offered on the menu and the toolbar
    ' together.
    Friend Sub EnableOrDisableUndoButton(ByVal enable As Boolean)
        miEdit_Undo.Enabled = enable
        tbbUndo.Enabled = enable
    End Sub

    Friend Sub EnableOrDisableRedoButton(ByVal enable As Boolean)
        miEdit_Redo.Enabled = enable
        tbbRedo.Enabled = enable
    End Sub

    Friend Sub EnableOrDisableDeleteButton(ByVal enable As Boolean)
        miEdit_Delete.Enabled = enable
    End Sub

    Friend Sub EnableOrDisableComponentPropertiesButton(ByVal enable As Boolean)
        miTools_PageProperties.Enabled = enable
        tbbPageProperties.Enabled = enable
    End Sub

    ''' <summary>
    ''' Whether the designer's own database (DesignerDB\Designer.mdb), where one is installed, can
    ''' be opened. Callers stop quietly when it cannot.
    ''' </summary>
    Friend Function CanConnectToDesignerDatabse() As Boolean
        Dim databasePath As String = SharedUtils.GetDesignerPath("DesignerDB", "Designer.mdb")
        If Not File.Exists(databasePath) Then
            Return True
        End If
        Try
            Using connection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & databasePath)
                connection.Open()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies what the page editor allows to the menu items and toolbar buttons of those
    ''' commands. The editor's insert commands have no item here.
    ''' </summary>
    Friend Sub EnableOrDisableButtons(ByVal state As ToolbarEnableState)
        miFile_Save.Enabled = state.Save
        tbbSave.Enabled = state.Save
        EnableOrDisableUndoButton(state.Undo)
        EnableOrDisableRedoButton(state.Redo)
        EnableOrDisableDeleteButton(state.Delete)
        tbbDelete.Enabled = state.Delete
        tbbMoveUp.Enabled = state.MoveUp
        tbbMoveDown.Enabled = state.MoveDown
        tbbMoveLeft.Enabled = state.MoveLeft
        tbbMoveRight.Enabled = state.MoveRight
        EnableOrDisableComponentPropertiesButton(state.ComponentProperties)
        tbbComponentProperties.Enabled = state.ComponentProperties
        tbbPanelProperties.Enabled = state.PanelProperties
        miCustomize_CodeCustomizationWizard.Enabled = state.CustomizationWizard
    End Sub

    ''' <summary>
    ''' Shows the HTML text in the browser in place of its current page.
    ''' </summary>
    Friend Shared Sub WriteToIEDoc(ByVal browser As AxSHDocVw.AxWebBrowser, ByVal html As String)
        browser.DocumentText = html
    End Sub

    Friend Delegate Sub ProcessingDoneDelegate(ByVal success As Boolean, ByVal run As Boolean)

    ''' <summary>
    ''' Called on the UI thread when the Application Wizard's build has ended: the designer locked
    ''' by Build and Run is unlocked and Cancel withdrawn. After a successful build the application
    ''' is opened in the browser when run is set or "Always Build and Run in Application Wizard"
    ''' is on, as Run opens it (the development web server started first); after a failed one
    ''' the Output area shows why.
    ''' </summary>
    Friend Sub ProcessingDone(ByVal success As Boolean, ByVal run As Boolean)
        BuildMenuHandler.CancelableThread = Nothing
        ContextManager.SetCancelEnabled(False)
        ContextManager.UnLockDesignerUI()
        If Not success Then
            ContextManager.ShowOutputArea(True)
        ElseIf run OrElse DesignerSettings.Current.RunAfterBuild Then
            RegenerationManager.Browse(Nothing)
        End If
    End Sub

    Private _currentAppWizard As AppWizard
    Private _wizardInitialStep As String
    Private _wizardCreateNewConnection As Boolean

    Private Sub OnAppWizardShown(ByVal sender As Object, ByVal e As EventArgs)
        _currentAppWizard.ViewStep(_wizardInitialStep, _wizardCreateNewConnection)
    End Sub

#End Region

End Class

End Namespace
