' Builds the designer's main menu bar for the main form and sets each item's text, image, shortcut
' and starting check state. InitializeMainMenu creates the top-level items and places them on the
' bar. It then calls one initializer per menu to fill that menu's submenu, and attaches the
' finished bar to the form last. A few items are created by field initializers when the form is
' constructed; they are only placed here. Check states come from DesignerSettings.Current, and the
' Build menu also writes a corrected RunUsingIIS value back into it, so the saved choice of web
' server can change when the menu is built.
Imports System
Imports System.IO
Imports System.Web
Imports System.Drawing
Imports System.Windows.Forms


Imports GalvaVik.Logging
Imports GalvaVik.Licensing
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Util
Imports GalvaVik.ObjectModel
Imports GalvaVik.CSharpUtilities
Imports GalvaVik.CSharpUtilities.MenuManagers
Imports GalvaVik.Packaging
Imports GalvaVik.Internal

Imports GalvaVik.DataModel
Imports GalvaVik.DataModel.Schema
Imports GalvaVik.DataModel.Queries
Imports GalvaVik.DataModel.DataControl
Imports GalvaVik.DataModel.Provider
Imports GalvaVik.DataModel.User

Imports GalvaVik.LayoutDefinition
Imports GalvaVik.IMLParser
Imports GalvaVik.CodeBehindParser
Imports GalvaVik.ASPXParser

Imports GalvaVik.DesignerSupport
Imports GalvaVik.Deploy

Imports GalvaVik.DesignerUI.Dialogs
Imports GalvaVik.DesignerUI.Configurator.Windows
Imports GalvaVik.DesignerUI.Configurator.Dialogs
Imports GalvaVik.DesignerUI.Windows
Imports GalvaVik.DesignerUI.Util
Imports GalvaVik.DesignerUI.Wizards
Imports GalvaVik.DesignerUI.Wizards.RoleBasedSecurity

Imports ArrayList = System.Collections.ArrayList
Imports Genghis.Windows.Forms
Imports GalvaVik.DesignerUI.Remoting

Namespace DesignerUI.Main
    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form

#Region " Load menubar"

#Region " Create MainMenu "

        ' this is the Main Menu at the upper-left of the Main Form
        Private Sub InitializeMainMenu()
            ' make a new main menu that's cooler
            Dim newMainMenu As New CoolMainMenu()
            ' The top-level items go into form fields before any Initialize*Menu call runs,
            ' because each of those methods adds its children to one of these fields. The fields
            ' must therefore already hold items when the calls run.
            miFile = New CoolMenuItem("&File")
            miEdit = New CoolMenuItem("&Edit")
            miView = New CoolMenuItem("&View")
            miTools = New CoolMenuItem("&Tools")
            miDatabase = New CoolMenuItem("&Databases")
            miCustomize = New CoolMenuItem("&Customize")

            miBuild = New CoolMenuItem("&Build")
            miDeploy = New CoolMenuItem("De&ploy")
            miHelp = New CoolMenuItem("&Help")

            ' The order of this array fixes the left-to-right order on the bar. Databases comes
            ' before Customize here even though the calls below fill Customize first, so the order
            ' of those calls has no effect on the layout.
            newMainMenu.MenuItems.AddRange(New CoolMenuItem() {miFile, miEdit, miView, miTools, miDatabase, miCustomize, _
                    miBuild, miDeploy, miHelp})

            ' set up each main menu's items
            Me.InitializeFileMenu()
            Me.InitializeEditMenu()
            Me.InitializeViewMenu()
            Me.InitializeToolsMenu()
            ' Each call builds a whole submenu. InitializeBuildMenu can also change
            ' DesignerSettings.Current.RunUsingIIS, so later code that reads that setting sees the
            ' corrected value.
            Me.InitializeCustomizeMenu()
            Me.InitializeDatabaseMenu()
            Me.InitializeBuildMenu()
            Me.InitializeDeployMenu()
            Me.InitializeHelpMenu()

            ' This runs after InitializeFileMenu, so the Recent Applications item already exists
            ' and sits in the File menu when the handler is called.
            FileMenuHandler.UpdateRecentApplications()

            ' The manager is given miEdit only after InitializeEditMenu has filled it, so it
            ' receives the complete Edit menu along with the form.
            Me.editManager = New EditMenuManager(Me.miEdit, Me)

            ' Assigning Me.Menu last attaches the bar to the form only once every submenu has been
            ' built.
            Me.Menu = newMainMenu
        End Sub

#End Region

#Region " Create Help Menu "

        ''' <summary>
        ''' Both fields are declared WithEvents with no initializer, so they hold Nothing until an
        ''' item is assigned. Handlers declared with Handles on them bind to whatever item is
        ''' assigned.
        ''' </summary>
        Friend WithEvents miHelp_Activate As CoolMenuItem
        Friend WithEvents miHelp_About As CoolMenuItem

        ' Commands ContextManager enables and disables with the application and licence state.
        ' Deactivate, Layout Source and the documentation items are placed with their menus; the
        ' Tools items are not shown.
        Friend WithEvents miHelp_DeActivate As New CoolMenuItem("&Deactivate...")
        ''' <summary>
        ''' Field initializers run when the form instance is constructed, before any of its methods
        ''' can be called. That is why InitializeViewMenu and InitializeBuildMenu can add this item
        ''' and the two documentation items without creating them.
        ''' </summary>
        Friend WithEvents miView_LayoutSource As New CoolMenuItem("Layout &Source")
        Friend WithEvents miTools_PanelWizard As New CoolMenuItem("&Panel Wizard...")
        Friend WithEvents miTools_ConfigureMenu As New CoolMenuItem("Configure &Menu...")
        Friend WithEvents miTools_BindPage As New CoolMenuItem("&Bind Page...")
        Friend WithEvents miBuild_GenerateDocumentation As New CoolMenuItem("Generate &Documentation")
        Friend WithEvents miBuild_GenerateBaseClassDocumentation As New CoolMenuItem("Generate &Base Class Documentation")

#End Region

#Region " Create File Menu "

        ''' <summary>
        ''' Fills the File menu. The nested New submenu is built first, because it is itself an
        ''' entry in the File menu's item list.
        ''' </summary>
        Private Sub InitializeFileMenu()
            miFile_New = New CoolMenuItem("&New")
            miFile_New_Application = New CoolMenuItem("&Application...")
            miFile_New_Application.Image = imageNewApplication
            ' Ctrl+Shift+N creates an application, while plain Ctrl+N creates a page. Every
            ' shortcut across all menus on the form should stay distinct, so check the other
            ' initializers before changing one.
            miFile_New_Application.Shortcut = Shortcut.CtrlShiftN

            miFile_New_Page = New CoolMenuItem("&Page...")
            miFile_New_Page.Shortcut = Shortcut.CtrlN
            miFile_New_Page.Image = imageCreatePages
            miFile_New_Panel = New CoolMenuItem("Pane&l...")
            miFile_New_Panel.Shortcut = Shortcut.CtrlShiftP
            miFile_New_Panel.Image = imageAddPanel

            miFile_New_DatabaseConnection = New CoolMenuItem("&Database Server...")
            miFile_New_Query = New CoolMenuItem("Custom &Query...")
            miFile_New_Query.Image = imageCreateQuery

            ' Each "-" entry is a separate new item rather than one shared instance, since a menu
            ' item object belongs to one parent menu at a time. The separators split the
            ' application entry from the page and panel entries, and those from the database
            ' entries.
            miFile_New.MenuItems.AddRange(New CoolMenuItem() {miFile_New_Application, _
                    New CoolMenuItem("-"), miFile_New_Page, miFile_New_Panel, _
                    New CoolMenuItem("-"), miFile_New_DatabaseConnection, miFile_New_Query})

            miFile_OpenApplication = New CoolMenuItem("&Open Application...")
            miFile_OpenApplication.Shortcut = Shortcut.CtrlShiftO
            miFile_CloseApplication = New CoolMenuItem("&Close Application")
            miFile_CloseApplication.Shortcut = Shortcut.CtrlF4

            miFile_Save = New CoolMenuItem("&Save")
            miFile_Save.Image = imageSave
            miFile_Save.Shortcut = Shortcut.CtrlS

            miFile_RecentApplications = New CoolMenuItem("Recent &Applications")

            miFile_Exit = New CoolMenuItem("E&xit")

            ' miFile_RecentApplications is added with no children of its own. The call to
            ' FileMenuHandler.UpdateRecentApplications in InitializeMainMenu runs only after this
            ' method has finished.
            miFile.MenuItems.AddRange(New CoolMenuItem() {miFile_New, miFile_OpenApplication, New CoolMenuItem("-"), miFile_CloseApplication, _
                miFile_Save, New CoolMenuItem("-"), miFile_RecentApplications, New CoolMenuItem("-"), miFile_Exit})
        End Sub

#End Region

#Region " Create Edit Menu "

        ' this is the Edit menu
        Private Sub InitializeEditMenu()
            ' Builds the Edit menu in four groups split by separators: Undo and Redo, the
            ' clipboard and delete commands, Select All, and the search and navigation commands.
            miEdit_Undo = New CoolMenuItem("&Undo")
            miEdit_Undo.Image = imageUndo
            miEdit_Undo.Shortcut = Shortcut.CtrlZ
            miEdit_Redo = New CoolMenuItem("&Redo")
            miEdit_Redo.Image = imageRedo
            miEdit_Redo.Shortcut = Shortcut.CtrlY

            miEdit_Cut = New CoolMenuItem("Cu&t")
            miEdit_Cut.Image = imageCut
            miEdit_Cut.Shortcut = Shortcut.CtrlX
            miEdit_Copy = New CoolMenuItem("&Copy")
            miEdit_Copy.Image = imageCopy
            miEdit_Copy.Shortcut = Shortcut.CtrlC
            miEdit_Paste = New CoolMenuItem("&Paste")
            miEdit_Paste.Image = imagePaste
            miEdit_Paste.Shortcut = Shortcut.CtrlV
            miEdit_Delete = New CoolMenuItem("&Delete")
            miEdit_Delete.Image = imageDelete
            miEdit_Delete.Shortcut = Shortcut.Del
            miEdit_SelectAll = New CoolMenuItem("Select &All")
            miEdit_SelectAll.Shortcut = Shortcut.CtrlA

            ' Find, Find Next, Replace and Go To use the usual editor keys Ctrl+F, F3, Ctrl+H and
            ' Ctrl+G.
            miEdit_Find = New CoolMenuItem("&Find...")
            miEdit_Find.Shortcut = Shortcut.CtrlF
            miEdit_FindNext = New CoolMenuItem("Find &Next")
            miEdit_FindNext.Shortcut = Shortcut.F3
            miEdit_Replace = New CoolMenuItem("R&eplace...")
            miEdit_Replace.Shortcut = Shortcut.CtrlH
            miEdit_GoTo = New CoolMenuItem("&Go To...")
            miEdit_GoTo.Shortcut = Shortcut.CtrlG

            miEdit.MenuItems.AddRange(New CoolMenuItem() {miEdit_Undo, miEdit_Redo, New CoolMenuItem("-"), _
                            miEdit_Cut, miEdit_Copy, miEdit_Paste, miEdit_Delete, New CoolMenuItem("-"), _
                            miEdit_SelectAll, New CoolMenuItem("-"), _
                            miEdit_Find, miEdit_FindNext, miEdit_Replace, miEdit_GoTo})

            ' Undo and Redo are the only Edit items whose Visible property this method sets.
            Me.miEdit_Undo.Visible = True
            Me.miEdit_Redo.Visible = True
        End Sub

#End Region

#Region " Create View Menu "

        ''' <summary>
        ''' Builds the View menu. Most check marks are set from saved settings only after every item
        ''' has been created and added to the menu.
        ''' </summary>
        Private Sub InitializeViewMenu()
            miView_ApplicationExplorer = New CoolMenuItem("Application &Explorer")
            miView_ApplicationExplorer.Shortcut = Shortcut.CtrlShiftE

            miView_Configurator = New CoolMenuItem("Pa&ge Panels")
            miView_Configurator.Shortcut = Shortcut.CtrlShiftG

            miView_Toolbox = New CoolMenuItem("&Toolbox")
            miView_Toolbox.Shortcut = Shortcut.CtrlShiftX
            miView_LivePreview = New CoolMenuItem("Live &Preview")
            miView_LivePreview.Shortcut = Shortcut.CtrlShiftL
            miView_DesignMode = New CoolMenuItem("Design &Mode")
            miView_DesignMode.Shortcut = Shortcut.CtrlShiftD
            miView_HTMLTab = New CoolMenuItem("&HTML Tab")
            miView_HTMLTab.Shortcut = Shortcut.CtrlShiftH

            ' This item only toggles a preference. Its check state is read from ViewBuildDialog at
            ' the end of this method.
            miView_BuildDialog = New CoolMenuItem("Always Show Generating Application &Dialog")

            miView_SeeAlso = New CoolMenuItem("&See Also")
            miView_Output = New CoolMenuItem("&Output")
            miView_Output.Shortcut = Shortcut.CtrlShiftU

            miView_Refresh = New CoolMenuItem("&Refresh")

            miView_LineNumbers = New CoolMenuItem("&Line Numbers")
            ' Line Numbers always starts unchecked, unlike the other view toggles, which read
            ' their state from DesignerSettings.
            miView_LineNumbers.Checked = False

            miView_SafeCodeFilesOnly = New CoolMenuItem("Sa&fe Source Files Only")
            ' Safe Source Files Only starts checked and All Source Files starts unchecked, so
            ' exactly one of this adjacent pair is checked when the menu is first shown.
            miView_SafeCodeFilesOnly.Checked = True
            miView_AllCodeFiles = New CoolMenuItem("&All Source Files")
            miView_AllCodeFiles.Checked = False

            ' The entries are grouped by separators: the tool windows, the source-file filter
            ' pair, the preview and source views (including the field-created Layout Source item),
            ' the build dialog toggle, and Refresh.
            miView.MenuItems.AddRange(New CoolMenuItem() {miView_ApplicationExplorer, _
                miView_Configurator, miView_Toolbox, _
                miView_Output, _
                miView_LineNumbers, _
                New CoolMenuItem("-"), _
                miView_SafeCodeFilesOnly, miView_AllCodeFiles, New CoolMenuItem("-"), _
                miView_LivePreview, miView_DesignMode, miView_HTMLTab, miView_LayoutSource, New CoolMenuItem("-"), miView_BuildDialog, New CoolMenuItem("-"), miView_Refresh})

            ' Each setting below maps one-to-one onto an item's Checked property, so what the menu
            ' shows at startup matches the saved window layout.
            miView_ApplicationExplorer.Checked = DesignerSettings.Current.ViewAppExplorer
            miView_SeeAlso.Checked = DesignerSettings.Current.ViewSeeAlso
            miView_Toolbox.Checked = DesignerSettings.Current.ViewToolbox
            miView_Configurator.Checked = DesignerSettings.Current.ViewConfigurator
            miView_LivePreview.Checked = DesignerSettings.Current.ViewLivePreview
            ' Design Mode has no setting of its own and is always the inverse of Live Preview. For
            ' example, ViewLivePreview = True leaves Live Preview checked and Design Mode
            ' unchecked, so exactly one of the two starts checked.
            miView_DesignMode.Checked = Not miView_LivePreview.Checked
            miView_HTMLTab.Checked = DesignerSettings.Current.ViewHTMLTab
            miView_BuildDialog.Checked = DesignerSettings.Current.ViewBuildDialog

        End Sub

#End Region


#Region " Create Database Menu "

        ''' <summary>
        ''' Builds the Databases menu. The schema synchronization items carry miTools_Relink names
        ''' but live only in this menu.
        ''' </summary>
        Private Sub InitializeDatabaseMenu()
            miDatabase_NewQuery = New CoolMenuItem("New Custom &Query...")
            miDatabase_NewQuery.Image = imageCreateQuery
            miDatabase_New_VirtualPrimaryKey = New CoolMenuItem("New Virtual &Primary Key...")
            miDatabase_New_VirtualForeignKey = New CoolMenuItem("New Virtual &Foreign Key...")
            ' This item has the same purpose as File > New > Database Server, but it is a separate
            ' object, so changing one item's text, image or state does not affect the other.
            miDatabase_New_DatabaseConnection = New CoolMenuItem("New &Database Server...")

            miTools_Relink_SearchAllSchema = New CoolMenuItem("Synchronize Database Schema (Scan &Only)")
            miTools_Relink_SearchAllSchema.Image = imageScanTables

            ' Scan Only is created first, but the full synchronize item is listed first in the
            ' AddRange below. The array order, not the order of creation, decides what the user
            ' sees.
            miTools_Relink_RefreshAllSchema = New CoolMenuItem("&Synchronize Database Schema")
            miTools_Relink_RefreshAllSchema.Image = imageAcceptAllSchemaChanges

            miTools_Relink_RefreshSelectedSchema = New CoolMenuItem("Accept Changes for Se&lected Table")
            miTools_Relink_RefreshSelectedSchema.Image = imageAcceptSchemaChanges

            ' Three groups: synchronizing the schema, adding servers and custom queries, and
            ' defining virtual primary and foreign keys.
            miDatabase.MenuItems.AddRange(New CoolMenuItem() {miTools_Relink_RefreshAllSchema, _
                                                        miTools_Relink_SearchAllSchema, _
                                                        miTools_Relink_RefreshSelectedSchema, _
                                                        New CoolMenuItem("-"), _
                                                        miDatabase_New_DatabaseConnection, miDatabase_NewQuery, _
                                                        New CoolMenuItem("-"), _
                                                        miDatabase_New_VirtualPrimaryKey, miDatabase_New_VirtualForeignKey})

        End Sub

#End Region

#Region " Create Tools Menu "

        ''' <summary>
        ''' Builds the Tools menu from properties, the application wizard and options, security, and
        ''' start page and email setup. The field-created Tools items are left out of this list.
        ''' </summary>
        Private Sub InitializeToolsMenu()
            miTools_PageProperties = New CoolMenuItem("&Properties...")
            miTools_PageProperties.Image = imageComponentProperties
            miTools_PageProperties.Shortcut = Shortcut.CtrlShiftR

            miTools_ApplicationWizard = New CoolMenuItem("Application &Wizard...")
            miTools_ApplicationOptions = New CoolMenuItem("Application &Generation Options...")
            ' The shortcut and image are set on the wizard after the options item is created.
            ' Application Generation Options gets neither a shortcut nor an image.
            miTools_ApplicationWizard.Shortcut = Shortcut.CtrlShiftW
            miTools_ApplicationWizard.Image = imageNewApplication

            miTools_ConfigureStartPage = New CoolMenuItem("Configure &Start Page...")
            miTools_ConfigureStartPage.Image = imageMenuStartPage

            miTools_RoleBasedSecurity = New CoolMenuItem("&Application Security Wizard...")
            miTools_RoleBasedSecurity.Image = imageRoleBasedSecurity
            miTools_EmailServerSetup = New CoolMenuItem("Configure &Email Server Connection...")
            miTools_EmailServerSetup.Image = imageEmailServerSetup

            miTools.MenuItems.AddRange(New CoolMenuItem() {miTools_PageProperties, _
                                                        New CoolMenuItem("-"), _
                                                        miTools_ApplicationWizard, miTools_ApplicationOptions, _
                                                        New CoolMenuItem("-"), _
                                                        miTools_RoleBasedSecurity, New CoolMenuItem("-"), _
                                                        miTools_ConfigureStartPage, miTools_EmailServerSetup})
        End Sub

#End Region

#Region " Create Customize Menu "

        ''' <summary>
        ''' Builds the Customize menu: the customization wizard, then tutorials and examples, then
        ''' documentation, and finally launching Visual Studio, each group split off by a separator.
        ''' </summary>
        Private Sub InitializeCustomizeMenu()
            miCustomize_CodeCustomizationWizard = New CoolMenuItem("Code Customization &Wizard (examples)...")
            miCustomize_CodeCustomizationWizard.Shortcut = Shortcut.CtrlShiftZ
            miCustomize_CodeCustomizationWizard.Image = imageCodeCustomization
            miCustomize_CodeTelescope = New CoolMenuItem("Your Application's &Code Documentation...")
            miCustomize_CodeTelescope.Image = imageCodeTelescope
            miCustomize_CodeTelescope.Shortcut = Shortcut.CtrlShiftC

            miCustomize_Tutorial = New CoolMenuItem("Code Customization &Tutorial...")
            miCustomize_AdditionalExamples = New CoolMenuItem("Additional Code &Examples...")
            miCustomize_OnlineBaseclasses = New CoolMenuItem("&Base Classes Documentation...")

            miCustomize_LaunchVisualStudio = New CoolMenuItem("Launch Microsoft &Visual Studio...")
            ' Ctrl+Shift+V and the Ctrl+Shift+Z and Ctrl+Shift+C above must stay clear of the
            ' Ctrl+Shift shortcuts used in the File, View, Tools and Build menus.
            miCustomize_LaunchVisualStudio.Shortcut = Shortcut.CtrlShiftV

            miCustomize.MenuItems.AddRange(New CoolMenuItem() {miCustomize_CodeCustomizationWizard, _
                                                        New CoolMenuItem("-"), _
                                                        miCustomize_Tutorial, miCustomize_AdditionalExamples, _
                                                        New CoolMenuItem("-"), _
                                                        miCustomize_CodeTelescope, miCustomize_OnlineBaseclasses, _
                                                        New CoolMenuItem("-"), miCustomize_LaunchVisualStudio})
        End Sub

#End Region

#Region " Create Build Menu "

        Private Sub InitializeBuildMenu()
            ' This call comes before any Build item is created, so whatever images it prepares are
            ' in place before the items below read their Image values.
            Me.LoadRunButtonContextMenuImages()

            miBuild_Build = New CoolMenuItem("&Build")
            miBuild_Build.Image = Me.imageGenerate
            miBuild_Build.Shortcut = Shortcut.CtrlShiftB

            miBuild_RebuildAll = New CoolMenuItem("Rebuild &All")
            miBuild_RebuildAll.Image = imageGenerate

            miBuild_RegenerateStoredProcedures = New CoolMenuItem("Regenerate and Reload &Stored Procedures")
            miBuild_RegenerateStoredProcedures.Image = imageStoredProcedures

            miBuild_RunUsingIIS = New CoolMenuItem("Run using Microsoft &IIS")
            miBuild_RunUsingDWS = New CoolMenuItem("Run using ASP.&NET Development Server")

            Me.miBuild_RunApplication = New CoolMenuItem("&Run Application...")
            Me.miBuild_RunApplication.Image = imageRun
            Me.miBuild_RunApplication.Shortcut = System.Windows.Forms.Shortcut.F5
            miBuild_RunCurrentPage = New CoolMenuItem("Run Current &Page...")
            miBuild_RunCurrentPage.Image = imageAspxPage
            miBuild_RunCurrentPage.Shortcut = Shortcut.CtrlF5
            Me.miBuild_RunTroubleShootingWizard = New CoolMenuItem("&Troubleshooting Wizard (localhost)...")
            Me.miBuild_RunTroubleShootingWizard.Image = Me.imageExclamation
            miBuild_RunDebugDialog = New CoolMenuItem("Tracing and E&vent Logging...")
            miBuild_RunTuningDialog = New CoolMenuItem("Performan&ce Tuning...")
            miBuild_AspNetReg = New CoolMenuItem("Re-register ASP.N&ET with IIS...")
            miBuild_RunAfterBuild = New CoolMenuItem("Always Build and Run in Application &Wizard")

            miBuild_OverrideReadOnly = New CoolMenuItem("S&ource Control...")
            miBuild_OverrideReadOnly.Image = imageOverride
            miBuild_BuildBeforeRunning = New CoolMenuItem("A&lways Build Before Running")
            miBuild_UsePreCompilation = New CoolMenuItem("Always Pre-compile Be&fore Running")
            ' The Cancel separator and Cancel item are kept in fields, unlike the other
            ' separators, so this pair can still be reached by name after the menu is built.
            miBuild_CancelSeperator = New CoolMenuItem("-")
            miBuild_Cancel = New CoolMenuItem("Cancel")
            miBuild_Cancel.Image = imageCancel

            ' Items are added one at a time, and the order of the Add calls is the on-screen
            ' order. The development server item is listed before IIS even though IIS is created
            ' first.
            miBuild.MenuItems.Add(miBuild_Build)
            miBuild.MenuItems.Add(miBuild_RebuildAll)
            miBuild.MenuItems.Add(miBuild_RegenerateStoredProcedures)
            miBuild.MenuItems.Add(miBuild_OverrideReadOnly)

            miBuild.MenuItems.Add(New CoolMenuItem("-"))

            miBuild.MenuItems.Add(miBuild_RunApplication)
            miBuild.MenuItems.Add(miBuild_RunCurrentPage)

            miBuild.MenuItems.Add(New CoolMenuItem("-"))

            miBuild.MenuItems.Add(miBuild_RunUsingDWS)
            miBuild.MenuItems.Add(miBuild_RunUsingIIS)

            ' These three toggles follow the server choice directly with no separator, so the run
            ' options read as one group.
            miBuild.MenuItems.Add(miBuild_BuildBeforeRunning)
            miBuild.MenuItems.Add(miBuild_UsePreCompilation)
            miBuild.MenuItems.Add(miBuild_RunAfterBuild)

            miBuild.MenuItems.Add(New CoolMenuItem("-"))
            miBuild.MenuItems.Add(miBuild_RunTuningDialog)
            miBuild.MenuItems.Add(New CoolMenuItem("-"))

            miBuild.MenuItems.Add(Me.miBuild_RunTroubleShootingWizard)
            miBuild.MenuItems.Add(miBuild_RunDebugDialog)
            miBuild.MenuItems.Add(miBuild_AspNetReg)

            ' Pre-compile is shown only for the DotNetFW30 and DotNetFW20Beta values. Every other
            ' framework value, including any that are added later, falls to Case Else and hides
            ' it.
            Dim framework As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            Select Case framework
                Case DesignerSettings.WhichFrameworkVersion.DotNetFW30, DesignerSettings.WhichFrameworkVersion.DotNetFW20Beta
                    Me.miBuild_UsePreCompilation.Visible = True
                Case Else
                    Me.miBuild_UsePreCompilation.Visible = False
            End Select
            ' The documentation items are shown only when Designer.config enables document generation.
            miBuild_GenerateDocumentation.Visible = enableDocumentGeneration()
            ' The base class documentation item always has the same visibility as the
            ' documentation item, so both appear or neither does.
            miBuild_GenerateBaseClassDocumentation.Visible = miBuild_GenerateDocumentation.Visible
            miBuild.MenuItems.Add(miBuild_GenerateDocumentation)
            miBuild.MenuItems.Add(miBuild_GenerateBaseClassDocumentation)
            ' Cancel and its separator are added after the documentation items, so they stay at
            ' the bottom of the Build menu.
            miBuild.MenuItems.Add(miBuild_CancelSeperator)
            miBuild.MenuItems.Add(miBuild_Cancel)
            ' GenerateOnRun is converted with CType before it is assigned, while RunAfterBuild and
            ' UsePreCompilation are assigned directly.
            miBuild_BuildBeforeRunning.Checked = CType(DesignerSettings.Current.GenerateOnRun, Boolean)
            miBuild_RunAfterBuild.Checked = DesignerSettings.Current.RunAfterBuild
            miBuild_UsePreCompilation.Checked = DesignerSettings.Current.UsePreCompilation
            ' The Source Control item gets no check mark. Its setting goes into
            ' CanOverwriteReadOnlyFiles instead.
            Me.CanOverwriteReadOnlyFiles = DesignerSettings.Current.OverrideReadOnly

            ' The saved server choice is switched only when the chosen server is missing and the
            ' other one is present, and the new value is written back into
            ' DesignerSettings.Current. For example, RunUsingIIS = True with IIS absent and the
            ' development server present becomes False.
            If DesignerSettings.Current.RunUsingIIS Then
                If Not StartupServers.IsIisInstalled() AndAlso StartupServers.IsDevelopmentServerPresent() Then
                    DesignerSettings.Current.RunUsingIIS = False
                End If
            Else
                ' This is the mirror case: with the development server missing and IIS installed,
                ' RunUsingIIS becomes True. If neither server is found, the setting is left as it
                ' was.
                If Not StartupServers.IsDevelopmentServerPresent() AndAlso StartupServers.IsIisInstalled() Then
                    DesignerSettings.Current.RunUsingIIS = True
                End If
            End If
            ' Each run item is checked only when the setting selects it and its own check passes.
            ' With RunUsingIIS = True and both IsIisInstalled() and IsDevelopmentServerPresent()
            ' False, the setting stays True and neither item is checked. At most one of the two
            ' can ever be checked.
            miBuild_RunUsingIIS.Checked = CType(DesignerSettings.Current.RunUsingIIS AndAlso StartupServers.IsIisInstalled(), Boolean)
            miBuild_RunUsingDWS.Checked = CType(Not DesignerSettings.Current.RunUsingIIS AndAlso StartupServers.IsDevelopmentServerPresent(), Boolean)

            ' Pre-compilation can be enabled only while the IIS item is checked. Its Visible state
            ' depends on the framework and its Enabled state on the server, so the item can be
            ' visible and checked yet disabled when running on the development server.
            Me.miBuild_UsePreCompilation.Enabled = Me.miBuild_RunUsingIIS.Checked
        End Sub

#End Region

#End Region

    End Class
End Namespace
