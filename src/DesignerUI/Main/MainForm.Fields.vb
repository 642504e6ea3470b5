Option Explicit On 

Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Net
Imports System.Collections
Imports System.Resources

Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Forms
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Menus

Imports Genghis.Windows.Forms

Imports GalvaVik.Build
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Platform
Imports GalvaVik.Designer.LA
Imports ActiproSoftware.SyntaxEditor
Imports GalvaVik.Designer
Imports GalvaVik.CSharpUtilities.MenuManagers

Namespace DesignerUI.Main

    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' It is declared Int32 rather than Boolean, so it can carry more than two states. It
        ''' starts at 0.
        ''' </summary>
        Private _canOverwriteReadOnlyFiles As Int32
        ''' <summary>
        ''' It starts at 0 until counted.
        ''' </summary>
        Private _numberOfPages As Int32
        ''' <summary>
        ''' It starts at 0 until counted.
        ''' </summary>
        Private _numberOfTables As Int32
        ''' <summary>
        ''' The binder fields here keep the dialog's last tab, mode, size, location and maximized
        ''' state, so it reopens as it was left.
        ''' </summary>
        Private _lastBinderTab As DesignerStartup.StartingTab
        Private _dotNetProjectResolver As AdvanceDotNetProjectResolver
        Private _lastBinderMode As DesignerStartup.BindingMode
        ''' <summary>
        ''' This is Size.Empty, 0 by 0, until the binder has been sized once.
        ''' </summary>
        Private _binderSize As Size
        ''' <summary>
        ''' This is Point.Empty, 0,0, until a location is stored.
        ''' </summary>
        Private _binderLocation As Point
        ''' <summary>
        ''' It stays False until set.
        ''' </summary>
        Private _binderIsMaximized As Boolean
        'This berings the list of migration issues at the application level for which we do not get a warning in designer
        'This berings the list of migration issues at the application level for which customer will see warning in designer
        'This berings the list of migration issues at the application level for which no warning are seen in designer.
        'This will enable us to invoke associated migration routines to fix such settings which in 5.5 were GalvaVik defaults
        'as we no longer write them to the appconfig file

        'Currently we need this variable as we switch between the old and new migration utilities.
        Private _currentMigrationUtils As Designer.ProjectUpgrader

        ' This is a hack - the zoom info for the pageBuilder windows is not store
        ' if the window is maximized before the pageBuilder is launched, so we remember them here
        Private _pageBuilderTableWizardSize As Size
        ''' <summary>
        ''' Like _pageBuilderTableWizardSize above, these hold the last window geometry. Each is
        ''' Empty, all zeros, until the matching window has stored a value.
        ''' </summary>
        Private _htmlSnippetEditordLocation As Point
        Private _htmlSnippetEditordSize As Size
        ''' <summary>
        ''' This is Point.Empty until the page builder wizard stores a location.
        ''' </summary>
        Private _pageBuilderWizardLocation As Point

        'Once the code behind pagebuilder is no longer depdent on the static variables
        'we will implement a singleton for the same and doing so would necessiate explicitly
        'making copies os states of each individual panel. When that starts happening we will 
        'no longer need static variables and will have immediate copy of the alst accessed pagebuilder panel.
        Private _currentPageBuilderPanel As PageBuilderPanel
        ''' <summary>
        ''' This is kept alongside _currentPageBuilderPanel; together the three fields refer to the
        ''' page-builder objects last in use.
        ''' </summary>
        Private _currentStateManager As PageStateManager
        ''' <summary>
        ''' This is Nothing until a design and preview page has been set.
        ''' </summary>
        Private _currentDesignAndPreviewPage As DesignAndPreviewPage

        ''' <summary>
        ''' It starts at 0 until a height is stored.
        ''' </summary>
        Private _currentSourcePanelHeight As Integer
        'Indicating whether status dialog should be displayed or not.
        ''' <summary>
        ''' This is Size.Empty until the customization wizard stores its size.
        ''' </summary>
        Private _customizationWizardSize As Size
        ''' <summary>
        ''' This is Point.Empty until the customization wizard stores its location.
        ''' </summary>
        Private _customizationWizardLocation As Point

        ' cui flag variable
        Private _autoBuildCCWRequested As Boolean

        ' cui flag variable
        Private _autoBuildTelescopeRequested As Boolean

        ''' <summary>
        ''' This is Shared, so there is one slot for the whole AppDomain, not one per form.
        ''' Assigning a second MainForm to it replaces the first.
        ''' </summary>
        Private Shared _instance As MainForm

#Region " Event Handling Code"

#Region " Custom Events "
        'Declare CBFHasChanged event.  This event supported for the CBF to subscribe
        Public Event CBFHasChanged As AppExplorerEventHandler

        'Following two custom events are to support newly introduced lock/unlock facility, wherein the actions like build/run/etc
        'would no longer be capable of being done in parallel

        'Break circular dependency from the refresh tree from CoreBusiness framework and Designer UI

#End Region

#Region " Configurator from Output Event Handling Code"
        ''' <summary>
        ''' A Hashtable rejects a Nothing key with ArgumentNullException but accepts Nothing values.
        ''' An indexer read of a missing key returns Nothing rather than throwing.
        ''' </summary>
        Private _configWizardPreviousSelectedValues As Hashtable

#End Region

#End Region


#Region " Windows Forms Designer Variables "

        ''' <summary>
        ''' The WithEvents fields below can take Handles clauses. Reassigning one moves those
        ''' handlers onto the new object.
        ''' </summary>
        Friend WithEvents objMainToolbar As System.Windows.Forms.ToolStrip
        Friend WithEvents objMainToolbarPanel As Panel
        Friend WithEvents objMainStatusBar As StatusBar
        Friend WithEvents objMainPanel As Panel
        Friend WithEvents objMainToolTip As ToolTip
        'dropdown menus for New and Run

        ' CUI events
        Public Event BuildComplete As BuildCompleteEventHandler
        Public Event BuildStart As BuildStartEventHandler
        Public Event CloseStatusDialog As CloseStatusDialogEventHandler
        ''' <summary>
        ''' A VB Event can be raised only by code inside the class that declares it. These delegate
        ''' fields pair with CloseStatusDialog, BuildComplete and BuildStart just above. Each is
        ''' Nothing until assigned, and invoking it while Nothing throws NullReferenceException.
        ''' </summary>
        Private _CloseStatusDialog As CloseStatusDialogCallback
        Private _RaiseBuildCompleteEvent As BuildCompleteCallback
        Private _RaiseBuildStartEvent As BuildStartCallback

#End Region


#Region " Basic Form Setup "
        ''' <summary>
        ''' Each Image holds GDI+ resources and is IDisposable. The fields are Friend, so any code
        ''' in this assembly can read or replace them.
        ''' </summary>
        Friend imageNew As System.Drawing.Image
        Friend imageNewApplication As System.Drawing.Image
        Friend imageOpenApplication As System.Drawing.Image
        Friend imageEditApplication As System.Drawing.Image
        Friend imageCreatePages As System.Drawing.Image
        Friend imageMenuAppInfo As System.Drawing.Image
        Friend imageMenuThemeSelection As System.Drawing.Image
        Friend imageMenuDatabase As System.Drawing.Image
        Friend imageMenuStartPage As System.Drawing.Image
        Friend imageMenuTables As System.Drawing.Image
        Friend imageConfigureMenus As System.Drawing.Image
        Friend imageRoleBasedSecurity As System.Drawing.Image
        Friend imageEmailServerSetup As System.Drawing.Image
        Friend imageConfigurePage As System.Drawing.Image
        Friend imageComponentBindings As System.Drawing.Image
        Friend imageDeletePage As System.Drawing.Image
        Friend imageRefreshTree As System.Drawing.Image
        Friend imageVisualStudioIcon As System.Drawing.Image
        Friend imageScanTables As System.Drawing.Image
        Friend imageAcceptSchemaChanges As System.Drawing.Image
        Friend imageAcceptAllSchemaChanges As System.Drawing.Image
        Friend imageCreateQuery As System.Drawing.Image
        Friend imageCodeTelescope As System.Drawing.Image
        Friend imageCodeCustomization As System.Drawing.Image
        Friend imageGenerate As System.Drawing.Image
        Friend imageStoredProcedures As System.Drawing.Image
        Friend imageRun As System.Drawing.Image
        Friend imageAppInfo As System.Drawing.Image
        Friend imageMsiInstaller As System.Drawing.Image
        Friend imageCancel As System.Drawing.Image
        Friend imageHelp As System.Drawing.Image
        Friend imageExclamation As System.Drawing.Image
        Friend imageHelpContents As System.Drawing.Image
        Friend imageSearchKnowledgeBase As System.Drawing.Image
        Friend imagePdf As System.Drawing.Image
        Friend imageHtml As System.Drawing.Image
        Friend imageShoppingCart As System.Drawing.Image
        Friend imageVideos As System.Drawing.Image
        Friend imageSupport As System.Drawing.Image
        Friend imageAddPanel As System.Drawing.Image
        Friend imageOverride As System.Drawing.Image

        ''' <summary>
        ''' Unlike the Friend image fields around it, this list is Private to MainForm.
        ''' </summary>
        Private _dockingImages As System.Windows.Forms.ImageList
        Friend imageSave As System.Drawing.Image
        Friend imageCut As System.Drawing.Image
        Friend imageCopy As System.Drawing.Image
        Friend imagePaste As System.Drawing.Image
        Friend imageDelete As System.Drawing.Image
        Friend imageUndo As System.Drawing.Image
        Friend imageRedo As System.Drawing.Image
        Friend imageComponentProperties As System.Drawing.Image
        Friend imagePanelProperties As System.Drawing.Image
        Friend imageMoveUp As System.Drawing.Image
        Friend imageMoveDown As System.Drawing.Image
        Friend imageMoveLeft As System.Drawing.Image
        Friend imageMoveRight As System.Drawing.Image
        Friend imageTriangleDown As System.Drawing.Image

        ''' <summary>
        ''' These are the images for the component and panel types.
        ''' </summary>
        Friend imageRecordPanel As System.Drawing.Image
        Friend imageTablePanel As System.Drawing.Image
        Friend imageTextBox As System.Drawing.Image
        Friend imageLabel As System.Drawing.Image
        Friend imageLiteral As System.Drawing.Image
        Friend imageDropDownList As System.Drawing.Image
        Friend imageRadioButtonList As System.Drawing.Image
        Friend imageListBox As System.Drawing.Image
        Friend imagePushButton As System.Drawing.Image
        Friend imageImageButton As System.Drawing.Image
        Friend imageLinkButton As System.Drawing.Image
        Friend imageCheckbox As System.Drawing.Image
        Friend imageImage As System.Drawing.Image
        Friend imageFileUpload As System.Drawing.Image

        ''' <summary>
        ''' These are the images for the new-item commands.
        ''' </summary>
        Friend imageNewTable As System.Drawing.Image
        Friend imageNewRow As System.Drawing.Image
        Friend imageNewColumn As System.Drawing.Image
        Friend imageNewFilter As System.Drawing.Image
        Friend imageNewMenu As System.Drawing.Image

        Friend imageAspxPage As System.Drawing.Image

        ''' <summary>
        ''' These are the edition icons, one per edition.
        ''' </summary>
        Friend imageEditionIconEnterprise As System.Drawing.Image
        Friend imageEditionIconProfessional As System.Drawing.Image
        Friend imageEditionIconFree As System.Drawing.Image
#End Region

#Region " Main Menu "

        Friend WithEvents miEdit_Find As CoolMenuItem              '   + Find
        Friend WithEvents miEdit_FindNext As CoolMenuItem          '   + Find Next
        Friend WithEvents miEdit_Replace As CoolMenuItem           '   + Replace
        Friend WithEvents miEdit_GoTo As CoolMenuItem              '   + GoTo
        Friend WithEvents miView As CoolMenuItem                   ' View
        Friend WithEvents miView_ApplicationExplorer As CoolMenuItem '   + Application Explorer
        Friend WithEvents miView_SafeCodeFilesOnly As CoolMenuItem '   + Safe Code Files Only
        Friend WithEvents miView_AllCodeFiles As CoolMenuItem      '   + All Code Files
        Friend WithEvents miView_SeeAlso As CoolMenuItem           '   + See Also
        Friend WithEvents miView_Refresh As CoolMenuItem           '   + Refresh
        Friend WithEvents miView_LineNumbers As CoolMenuItem       '   + Line Numbers
        Friend WithEvents miView_Toolbox As CoolMenuItem           '   + Toolbox
        Friend WithEvents miView_Configurator As CoolMenuItem      '   + Configurator
        Friend WithEvents miView_LivePreview As Genghis.Windows.Forms.CoolMenuItem      ' QA Mock up item for Live Preview screen. It appears under View Menu 
        Friend WithEvents miView_DesignMode As Genghis.Windows.Forms.CoolMenuItem        ' QA Mock up item for DesignMode ChooseApplication Theme. It appears under View Menu
        Friend WithEvents miView_HTMLTab As Genghis.Windows.Forms.CoolMenuItem            ' QA Mock up item for HTML code Tab. It appears under View Menu
        Friend WithEvents miView_BuildDialog As Genghis.Windows.Forms.CoolMenuItem         'Indicates whether the static status dialog on the build page is displayed or hidden
        Friend WithEvents miView_Output As CoolMenuItem            '   + Output
        Friend WithEvents miTools As CoolMenuItem                  ' Tools
        Friend WithEvents miDatabase As Genghis.Windows.Forms.CoolMenuItem                     'Database Menu
        Friend WithEvents miDatabase_NewQuery As Genghis.Windows.Forms.CoolMenuItem            'QA Mock up item for New Query. It should appear under  the Database Named menu item
        Friend WithEvents miDatabase_New_DatabaseConnection As Genghis.Windows.Forms.CoolMenuItem      ' QA Mock up item for Database Connection. It should appear under the Database Named menu item
        Friend WithEvents miDatabase_New_VirtualPrimaryKey As Genghis.Windows.Forms.CoolMenuItem       ' 'QA Mock up item for Virtual Primary Key. It should appear under  the Database Named menu item
        Friend WithEvents miTools_ApplicationWizard As CoolMenuItem '   + Application Wizard
        Friend WithEvents miTools_ApplicationOptions As CoolMenuItem '   + Application Options
        Friend WithEvents miTools_ConfigureStartPage As CoolMenuItem '   + Configure Start Page
        Friend WithEvents miTools_PageProperties As CoolMenuItem '   + Page Properties
        Friend WithEvents miTools_Relink As CoolMenuItem           '   + Relink
        Friend WithEvents miCustomize As CoolMenuItem              ' Customize
        Friend WithEvents miBuild As CoolMenuItem                  ' Build
        Friend WithEvents miBuild_Build As CoolMenuItem            '   + Build
        Friend WithEvents miBuild_RebuildAll As CoolMenuItem       '   + Rebuild All
        'Download Online Help Local
#End Region

        'Object to manage edit menu. We need singleton instance outside the class.
        Friend editManager As EditMenuManager

#Region "Main toolbar"

        ' toolstrip buttons
        ' toolstrip menu items
#End Region

#Region "Main Tab Control"
        ''' <summary>
        ''' The main tab control is declared WithEvents, so Handles clauses can bind to it.
        ''' </summary>
        Friend WithEvents objMainTabControl As MainTabControl
#End Region

        ''' <summary>
        ''' This docking manager is separate from objDockingManager, which holds the tree and See
        ''' Also contents. Showing, hiding or saving layout through one does not affect the other.
        ''' </summary>
        Friend WithEvents objOutputAreaDockingManager As Crownwood.DotNetMagic.Docking.DockingManager
        Friend WithEvents objOutputAreaContent As Crownwood.DotNetMagic.Docking.Content
        ''' <summary>
        ''' This field is not WithEvents, so no Handles clause in this class can bind to its events;
        ''' handlers have to be attached with AddHandler.
        ''' </summary>
        Friend objOutputArea As Khendys.Controls.ExRichTextBox


#Region "Status Bar managers "
        ''' <summary>
        ''' This is Friend, so any code in this assembly can reach the status bar manager.
        ''' </summary>
        Friend statusManager As StatusBarManager
        Private _addStatusMessage As AddStatusMessage

        ' ESCAPE - build synchronization event
        Private _richTextMutex As System.Threading.Mutex
        ''' <summary>
        ''' This is kept with _addStatusMessage and _richTextMutex for status output.
        ''' </summary>
        Private _statusMessageShow As StatusMessageShow
#End Region


#Region " Docking Windows "
        ''' <summary>
        ''' objDockingManagerProgrammedHide below is the flag its event handlers check to tell a
        ''' programmatic hide apart from one the user made.
        ''' </summary>
        Friend WithEvents objDockingManager As Crownwood.DotNetMagic.Docking.DockingManager

        ' This boolean holds the flag to indicate to the event handler on whether the dockingManager windows were
        ' already programmatically hidden 
        Friend objDockingManagerProgrammedHide As Boolean
#End Region

#Region " Treeview Windows (Application Explorer) "
        Friend WithEvents objTreeViewContent As Crownwood.DotNetMagic.Docking.Content
        ''' <summary>
        ''' Like objOutputArea, this is not WithEvents, so event wiring must go through AddHandler.
        ''' </summary>
        Friend objTreeView As ProjectTreeView
#End Region

#Region " Scrap Code Window (See Also) "
        Friend WithEvents objSeeAlsoContent As Crownwood.DotNetMagic.Docking.Content
        ''' <summary>
        ''' This is not WithEvents either, so its events need AddHandler.
        ''' </summary>
        Friend seeAlsoCtl As SeeAlsoControl
#End Region

#Region " Rich Text Box Window (Code Contents) "

        ' Handles class entity change events
        Private _MainEntityChangeHandler As EntityChangeEventHandler

        ' Build In Progress - All Tabs & Menus Disabled
        Private _MainBuildProgressEventHandler As BuildProgressNotifier

#End Region

#Region " Pages Tab Window (Curent Page Pane) "
#End Region

        ''' <summary>
        ''' It hosts the embedded web browser.
        ''' </summary>
        Friend WithEvents objWebBrowserControl As WebBrowserHostControl


#Region " Current Screen and Filename Fields "


#End Region

        ''' <summary>
        ''' This is a Public Const, so other assemblies copy its text in at compile time. A change
        ''' to the wording reaches them only after they are recompiled.
        ''' </summary>
        Public Const buildFailedMsg As String = "Build failed. Click for details."
        Public Const buildSuccessMsg As String = "Build completed successfully."


        'Flag to know if the form has been activated.
        Private _isActivated As Boolean
        ''' <summary>
        ''' This is kept next to _isActivated; both start False.
        ''' </summary>
        Private _initialActivation As Boolean


        'ESCAPE 
        ' Used as the user input latency timer for incremental ("auto-search") treeview searching
        Friend WithEvents _tim As System.Windows.Forms.Timer


        ' App Wizard
        Private _AppWizardDlg As AppWizardDialog

        ' Build Processing Dialog
        Private _StatusDlg As BuildStatusDialog

        ''' <summary>
        ''' It is Nothing until assigned.
        ''' </summary>
        Private _ProcessingDone As ProcessingDoneEventHandler
        ''' <summary>
        ''' 274 is 0x0112, the Win32 value of WM_SYSCOMMAND; the name and the number must stay in
        ''' step. When a WParam is compared against a system command, the low four bits are reserved
        ''' by Windows, so mask it with &amp;HFFF0 first.
        ''' </summary>
        Private Const WM_SYSCOMMAND As Integer = 274
        ''' <summary>
        ''' 61536 is 0xF060, the Win32 SC_CLOSE command. The title-bar close button, the system menu
        ''' Close and Alt+F4 all arrive as WM_SYSCOMMAND carrying this value.
        ''' </summary>
        Private Const SC_CLOSE As Integer = 61536

        'Check for internet availability

        'Keep track of the connection attempts
        Private _connectionAttempCounter As Int32

        'Location of the code telecope html files
        Protected Const codeTelescopeHTMLfolder As String = "\DesignerUI\CodeTelescope\Html\"

        ''' <summary>
        ''' Invoking this while it is Nothing throws NullReferenceException.
        ''' </summary>
        Private _EndOpenApplication As EndOpenApplicationDelegate

    End Class

End Namespace
