Namespace DesignerUI.Main
Partial Class MainForm
	Inherits System.Windows.Forms.Form

	Friend _readOnlyOverrideState As Integer
	Friend Property OverrideReadOnly() As Boolean
		Get
			If GalvaVik.Designer.EditionManager.IsFeatureAvailable(GalvaVik.Designer.EditionManager.Features.SourceControl) Then
				If Me._readOnlyOverrideState = -1 Then
					If GalvaVik.Designer.DesignerSettings.Current.OverrideReadOnly Then
						Me._readOnlyOverrideState = 1
					Else
						Me._readOnlyOverrideState = 0
					End If
				End If
				Return Me._readOnlyOverrideState = 1
			Else
				Return True
			End If
		End Get
		Set(ByVal value As Boolean)
			If value Then
				Me._readOnlyOverrideState = 1
			Else
				Me._readOnlyOverrideState = 0
			End If
		End Set
	End Property

	Friend _activeTabIndex As Integer
	Friend Property ActiveTabIndex() As Integer
		Get
			Return Me._activeTabIndex
		End Get
		Set(ByVal Value As Integer)
			Me._activeTabIndex = Value
		End Set
	End Property

	Friend _activeTabSubIndex As Integer
	Friend Property ActiveTabSubIndex() As Integer
		Get
			Return Me._activeTabSubIndex
		End Get
		Set(ByVal Value As Integer)
			Me._activeTabSubIndex = Value
		End Set
	End Property

	Friend _startingTab As DesignerStartup.StartingTab
	Friend Property StartingTab() As DesignerStartup.StartingTab
		Get
			Return Me._startingTab
		End Get
		Set(ByVal Value As DesignerStartup.StartingTab)
			Me._startingTab = Value
		End Set
	End Property


	Friend _bindingMode As DesignerStartup.BindingMode

	' These fields temporarily hold the values of the same properties from the
	' settings class until they are used to determine the form's default
	' height/width and divider position.
	Friend HeldSize As System.Drawing.Size
	Friend HeldLocation As System.Drawing.Point
	Friend HeldFlag As Boolean


	Friend ItemList1 As System.Collections.ArrayList
	Friend ItemList2 As System.Collections.ArrayList
	Friend ItemList3 As System.Collections.ArrayList

	Friend RestoreSize1 As System.Drawing.Size
	Friend RestoreLocation1 As System.Drawing.Point
	Friend RestoreSize2 As System.Drawing.Size
	Friend RestoreLocation2 As System.Drawing.Point
	Friend CurrentProjectStore As PageBuilderPanel
	Friend CurrentAppSettings As PageStateManager
	Friend CurrentApplicationState As Designer.SessionState

	Friend _stateFlag1 As Boolean

	Friend _stateFlag2 As Boolean
	Friend _stateValue1 As Integer
	Friend _stateFlag3 As Boolean

	Friend RestoreSize3 As System.Drawing.Size
	Friend RestoreLocation3 As System.Drawing.Point
	Friend _stateFlag4 As Boolean
	Friend _stateFlag5 As Boolean
	Friend _stateText As String
	Friend _stateValue2 As Integer



	Friend _buildFinished As BuildFinished
	Friend _completedCallback As CompletedCallback
	Friend _menuHandlerD As MenuHandlerD
	Friend _menuHandlerE As MenuHandlerE
	Friend _exportService As ExportServiceType

	Friend _buildStartHandler As BuildStartHandler


	Friend ItemTable As System.Collections.Hashtable

	Friend components As System.ComponentModel.IContainer
	Friend WithEvents MainToolbar As System.Windows.Forms.ToolStrip
	Friend WithEvents MainToolbarPanel As System.Windows.Forms.Panel
	Friend WithEvents MainStatusBar As System.Windows.Forms.StatusBar
	Friend WithEvents MainPanel As System.Windows.Forms.Panel
	Friend WithEvents MainToolTip As System.Windows.Forms.ToolTip
	Friend WithEvents GoButton As Genghis.Windows.Forms.ThemedButton
	Friend WithEvents SearchLabel As System.Windows.Forms.Label
	Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
	Friend WithEvents ContextMenuNew As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents ContextMenuRun As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents TabImageList As System.Windows.Forms.ImageList

    Friend _actionRaisedHandler As ActionRaisedHandler
    Friend _loadCompletedHandler As LoadCompletedHandler
    Friend _processingFinishedHandler As ProcessingFinishedHandler
    Friend _closedHandler As Closed
    Friend _actionHandler As ActionHandler
    Friend _openedHandler As Opened


	' toolbar button images
	Friend ToolbarImage01 As System.Drawing.Image
	Friend ToolbarImage02 As System.Drawing.Image
	Friend ToolbarImage03 As System.Drawing.Image
	Friend ToolbarImage04 As System.Drawing.Image
	Friend ToolbarImage05 As System.Drawing.Image
	Friend ToolbarImage06 As System.Drawing.Image
	Friend ToolbarImage07 As System.Drawing.Image
	Friend ToolbarImage08 As System.Drawing.Image
	Friend ToolbarImage09 As System.Drawing.Image
	Friend ToolbarImage10 As System.Drawing.Image
	Friend ToolbarImage11 As System.Drawing.Image

	Friend ToolbarImage12 As System.Drawing.Image
	Friend ToolbarImage13 As System.Drawing.Image
	Friend ToolbarImage14 As System.Drawing.Image
	Friend ToolbarImage15 As System.Drawing.Image
	Friend ToolbarImage16 As System.Drawing.Image
	Friend ToolbarImage17 As System.Drawing.Image
	Friend ToolbarImage18 As System.Drawing.Image
	Friend ToolbarImage19 As System.Drawing.Image
	Friend ToolbarImage20 As System.Drawing.Image
	Friend ToolbarImage21 As System.Drawing.Image
	Friend ToolbarImage22 As System.Drawing.Image
	Friend ToolbarImage23 As System.Drawing.Image
	Friend ToolbarImage24 As System.Drawing.Image
	Friend ToolbarImage25 As System.Drawing.Image

	Friend ToolbarImage26 As System.Drawing.Image
	Friend ToolbarImage27 As System.Drawing.Image
	Friend ToolbarImage28 As System.Drawing.Image
	Friend ToolbarImage29 As System.Drawing.Image
	Friend ToolbarImage30 As System.Drawing.Image
	Friend ToolbarImage31 As System.Drawing.Image
	Friend ToolbarImage32 As System.Drawing.Image
	Friend ToolbarImage33 As System.Drawing.Image
	Friend ToolbarImage34 As System.Drawing.Image
	Friend ToolbarImage35 As System.Drawing.Image


	Friend ToolbarImage36 As System.Drawing.Image
	Friend ToolbarImage37 As System.Drawing.Image
	Friend ToolbarImage38 As System.Drawing.Image
	Friend ToolbarImage39 As System.Drawing.Image
	Friend ToolbarImage40 As System.Drawing.Image


	Friend ToolbarImage41 As System.Drawing.Image

	Friend ComponentImageList As System.Windows.Forms.ImageList

	'Component Icons
	Friend ComponentIcon01 As System.Drawing.Image
	Friend ComponentIcon02 As System.Drawing.Image
	Friend ComponentIcon03 As System.Drawing.Image
	Friend ComponentIcon04 As System.Drawing.Image
	Friend ComponentIcon05 As System.Drawing.Image
	Friend ComponentIcon06 As System.Drawing.Image
	Friend ComponentIcon07 As System.Drawing.Image
	Friend ComponentIcon08 As System.Drawing.Image
	Friend ComponentIcon09 As System.Drawing.Image
	Friend ComponentIcon10 As System.Drawing.Image
	Friend ComponentIcon11 As System.Drawing.Image
	Friend ComponentIcon12 As System.Drawing.Image
	Friend ComponentIcon13 As System.Drawing.Image
	Friend ComponentIcon14 As System.Drawing.Image
	Friend ComponentIcon15 As System.Drawing.Image
	Friend ComponentIcon16 As System.Drawing.Image
	Friend ComponentIcon17 As System.Drawing.Image
	Friend ComponentIcon18 As System.Drawing.Image
	Friend ComponentIcon19 As System.Drawing.Image
	Friend ComponentIcon20 As System.Drawing.Image
	Friend ComponentIcon21 As System.Drawing.Image
	Friend ComponentIcon22 As System.Drawing.Image
	Friend ComponentIcon23 As System.Drawing.Image
	Friend ComponentIcon24 As System.Drawing.Image
	Friend ComponentIcon25 As System.Drawing.Image

	Friend ComponentIcon26 As System.Drawing.Image
	Friend ComponentIcon27 As System.Drawing.Image
	Friend ComponentIcon28 As System.Drawing.Image
	Friend ComponentIcon29 As System.Drawing.Image
	Friend ComponentIcon30 As System.Drawing.Image
	Friend ComponentIcon31 As System.Drawing.Image
	Friend ComponentIcon32 As System.Drawing.Image
	Friend ComponentIcon33 As System.Drawing.Image
	Friend ComponentIcon34 As System.Drawing.Image
	Friend ComponentIcon35 As System.Drawing.Image
	Friend ComponentIcon36 As System.Drawing.Image
	Friend ComponentIcon37 As System.Drawing.Image
	Friend WithEvents FileMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileNewMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileNewApplicationItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileNewPageItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileNewPanelItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileNewDatabaseConnectionItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileNewQueryItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileOpenApplicationItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileCloseApplicationItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileSaveItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileRecentApplicationsItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents FileExitItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditUndoItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditRedoItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditCutItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditCopyItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditPasteItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditDeleteItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditSelectAllItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditFindItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditFindNextItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditReplaceItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents EditGoToItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewApplicationExplorerItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewSafeCodeFilesOnlyItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewAllCodeFilesItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewSeeAlsoItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewRefreshItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewLineNumbersItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewToolboxItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewConfiguratorItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewLivePreviewItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewDesignModeItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewHtmlTabItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewBuildDialogItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ViewOutputItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ToolsMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents DatabaseMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents DatabaseNewQueryItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents DatabaseNewConnectionItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miDatabase_New_VirtualForeignKey As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents DatabaseNewPrimaryKeyItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ToolsApplicationWizardItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ToolsApplicationOptionsItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ToolsConfigureStartPageItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ToolsPagePropertiesItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents ToolsRelinkItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miTools_Relink_SearchAllSchema As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miTools_Relink_RefreshAllSchema As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miTools_Relink_RefreshSelectedSchema As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miTools_RoleBasedSecurity As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miTools_EmailServerSetup As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents CustomizeMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miCustomize_CodeCustomizationWizard As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miCustomize_CodeTelescope As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miCustomize_Tutorial As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miCustomize_AdditionalExamples As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miCustomize_OnlineBaseclasses As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miCustomize_LaunchVisualStudio As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents BuildMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents BuildItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents RebuildAllItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RegenerateStoredProcedures As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RunUsingIIS As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RunUsingDWS As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents RunApplicationItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents RunCurrentPageItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RunTroubleShootingWizard As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RunDebugDialog As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RunTuningDialog As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_BuildBeforeRunning As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_RunAfterBuild As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_OverrideReadOnly As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_CancelSeperator As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents BuildCancelItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_UsePreCompilation As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miBuild_AspNetReg As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents DeployMenu As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miDeploy_EditAssemblyInfo As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miDeploy_GenerateDeploymentInstaller As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miDeploy_RunTroubleShootingWizard As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miDeploy_DeployToProduction As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miDeploy_Troubleshooting As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpMenu2 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpContentsItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpSearchKnowledgeBaseItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_1 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_2 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_3 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_4 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_5 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_6 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_7 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_8 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_9 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Part_10 As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpPrintableManualItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Support_TrainingVideos As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Support_TechnicalSupport As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Support_UserForum As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Download_OnlineHelpLocal As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miHelp_Download_OptionalThemes As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpBuyItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpActivateItem As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents HelpAboutItem As Genghis.Windows.Forms.CoolMenuItem
	Friend EditMenuManager As GalvaVik.CSharpUtilities.MenuManagers.EditMenuManager
	Friend WithEvents NewButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents NewMenuButton As System.Windows.Forms.ToolStripDropDownButton
	Friend WithEvents OpenApplicationButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents SaveButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents tbbSep2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents RefreshTreeButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents BuildButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents RunButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents RunMenuButton As System.Windows.Forms.ToolStripDropDownButton
	Friend WithEvents tbbSep5 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents VisualStudioButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents PagePropertiesButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents tbbSep7 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents tbbSep8 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents tbbSep9 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents UndoButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents RedoButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents miFile_New_Application2a As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miFile_New_Page2a As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miFile_New_Panel2a As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miFile_New_DatabaseConnection2a As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miFile_New_Query2a As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miRun_Application2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miRun_Current_Page2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miRun_RuntTroubleShootingWizard2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MainTabControl As MainTabControl
	Friend WithEvents OutputAreaDockingManager As Crownwood.DotNetMagic.Docking.DockingManager
	Friend WithEvents OutputAreaContent As Crownwood.DotNetMagic.Docking.Content
    Friend ExpressionEditor As Khendys.Controls.ExRichTextBox

    Friend _richTextEditor As RichTextEditor2

	Friend EventTracker As DesignerArgsHandler


	Friend AppMutex As System.Threading.Mutex

    Friend _eventHandlerW As EventHandlerW

	Friend WithEvents DockingManager As Crownwood.DotNetMagic.Docking.DockingManager
	Friend _dockingFlag As Boolean
	Friend WithEvents TreeViewContent As Crownwood.DotNetMagic.Docking.Content
	Friend _seeAlsoPanel As SeeAlsoPanel
	Friend WithEvents SeeAlsoContent As Crownwood.DotNetMagic.Docking.Content

	Friend _treeViewPanel As TreeViewPanel

	Friend _searchPanel As SearchPanel

	Friend _outputPanel As OutputPanel


	Friend WithEvents objPagePropertiesTabControl As PagePropertiesTabControl

	Friend WithEvents objPagePropertiesSourcePage As PagePropertiesSourcePage

	Friend WithEvents WebBrowserControl As WebBrowserControl


	Friend Const BuildFailedMessage As String = "Build failed. Click for details."
	Friend Const BuildCompletedMessage As String = "Build completed successfully."

	Friend BuildFailedFlag As Boolean
	Friend BuildCompletedFlag As Boolean

	Friend WithEvents RefreshTimer As System.Windows.Forms.Timer

	' this is used to store the dialog box that is opened from the wizard's first screen
	Friend _appWizardDialog As AppWizardDialog

    Friend _languageResources As StatusDialog

	Friend EventHandlerHolderZ As BuildDialogHandler


	Friend Const WmSysCommandCode As Integer = &H112
	Friend Const WmSysCommandMask As Integer = &HF060

	Friend _stateFlag6 As Boolean


	' Web Proxy variables
	Friend _proxyFlag As Boolean
	Friend WebProxy As System.Net.WebProxy
	Friend _proxyValue As Integer
	Friend Const BrowserUserAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 1.1.4322)"

	Friend _stateValue3 As Integer


	Friend Const HtmlFolderPath As String = "\DesignerUI\CodeTelescope\Html\"


	Friend ActiveCallback As EventHandlerB

	Friend Shared OpenedFilesTable As System.Collections.Hashtable = Nothing
	Friend Shared ExtraTable As System.Collections.Hashtable = Nothing
	Friend Shared _sharedCounter As Integer = 0
	Friend Shared _sharedFlag1 As Boolean = False
	Friend Shared _sharedFlag2 As Boolean = False
	Friend Shared Shadows ReadOnly ProductName As String = "Northwind Studio"
	Friend Shared _sharedFlag3 As Boolean = False
	Friend Shared ReadOnly ServerHostName As String = "acs.vendor.example"
	Friend Shared ReadOnly ServerAddress As String = "203.0.113.8"
	Friend Shared _sharedFlag4 As Boolean = False
	Friend Shared _sharedFlag5 As Boolean = False
End Class
End Namespace
