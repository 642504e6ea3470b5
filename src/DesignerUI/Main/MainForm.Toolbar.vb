' Builds the main window's Deploy and Help menus from CoolMenuItem objects, then the main
' ToolStrip with its buttons, separators and two image-only drop-down buttons, and the New
' button's drop-down menu. Each builder creates its items, keeps them in form fields, and appends
' them in the order they appear on screen. InitializeMainToolBar fills an ImageList that the
' buttons' ImageIndex values point into, calls the two drop-down setup methods once their buttons
' exist, and sets tooltips last through UpdateToolBarToolTips. PreLoadBinder runs the panel
' wizard's PreLoad once against a template page and then disposes the wizard.
#Region "Imports"

Imports GalvaVik.Designer

#End Region

Namespace DesignerUI.Main
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Initialize Main Menu"

    ''' <summary>
    ''' Items appear in the order they are added, in three groups: assembly info and installer, then
    ''' the troubleshooting wizard, then the two help entries.
    ''' </summary>
    Private Sub InitializeDeployMenu()
        ' The ampersand marks the next letter as the item's keyboard access key.
        Me.miDeploy_EditAssemblyInfo = New Genghis.Windows.Forms.CoolMenuItem("Edit Application Assembly &Information...")
        Me.miDeploy_EditAssemblyInfo.Image = imageAppInfo

        Me.miDeploy_GenerateDeploymentInstaller = New Genghis.Windows.Forms.CoolMenuItem("Generate &Deployment Installer (MSI)...")
        Me.miDeploy_GenerateDeploymentInstaller.Image = imageMsiInstaller

        Me.miDeploy_RunTroubleShootingWizard = New Genghis.Windows.Forms.CoolMenuItem("&Troubleshooting Wizard (production)...")
        Me.miDeploy_RunTroubleShootingWizard.Image = imageExclamation

        Me.miDeploy_DeployToProduction = New Genghis.Windows.Forms.CoolMenuItem("&How to Deploy...")
        Me.miDeploy_DeployToProduction.Image = imageHelp

        ' A doubled ampersand shows one literal ampersand instead of marking an access key, so the
        ' caption reads "Common Problems & Errors...".
        Me.miDeploy_Troubleshooting = New Genghis.Windows.Forms.CoolMenuItem("&Common Problems && Errors...")
        Me.miDeploy_Troubleshooting.Image = imageHelp

        Me.miDeploy.MenuItems.Add(Me.miDeploy_EditAssemblyInfo)
        Me.miDeploy.MenuItems.Add(Me.miDeploy_GenerateDeploymentInstaller)

        ' A caption of "-" is the Windows Forms menu convention for a separator line. Each
        ' separator is a new, unnamed item because one menu item cannot sit at two positions.
        Me.miDeploy.MenuItems.Add(New Genghis.Windows.Forms.CoolMenuItem("-"))

        Me.miDeploy.MenuItems.Add(Me.miDeploy_RunTroubleShootingWizard)

        Me.miDeploy.MenuItems.Add(New Genghis.Windows.Forms.CoolMenuItem("-"))

        Me.miDeploy.MenuItems.Add(Me.miDeploy_DeployToProduction)
        Me.miDeploy.MenuItems.Add(Me.miDeploy_Troubleshooting)

    End Sub


    ''' <summary>
    ''' Builds the Help menu's items, nests the ten manual parts under Online Help, then adds the
    ''' top-level entries in display order.
    ''' </summary>
    Private Sub InitializeHelpMenu()
        Me.miHelp_SearchKnowledgeBase = New Genghis.Windows.Forms.CoolMenuItem("Search &Knowledge Base...")
        Me.miHelp_SearchKnowledgeBase.Image = imageSearchKnowledgeBase
        Me.miHelp_PrintableManual = New Genghis.Windows.Forms.CoolMenuItem("&Printable Manual...")
        Me.miHelp_PrintableManual.Image = imagePdf

        Me.miHelp_Part_1 = New Genghis.Windows.Forms.CoolMenuItem("Getting &Started...")
        Me.miHelp_Part_1.Image = imageHelpContents
        Me.miHelp_Part_2 = New Genghis.Windows.Forms.CoolMenuItem("&Customizing Your Application...")
        Me.miHelp_Part_2.Image = imageHelpContents
        Me.miHelp_Part_3 = New Genghis.Windows.Forms.CoolMenuItem("Configuring Component &Properties...")
        Me.miHelp_Part_3.Image = imageHelpContents
        Me.miHelp_Part_4 = New Genghis.Windows.Forms.CoolMenuItem("Customizing &Layout Pages...")
        Me.miHelp_Part_4.Image = imageHelpContents
        Me.miHelp_Part_5 = New Genghis.Windows.Forms.CoolMenuItem("Customizing &Generated Application Code...")
        Me.miHelp_Part_5.Image = imageHelpContents
        Me.miHelp_Part_6 = New Genghis.Windows.Forms.CoolMenuItem("&Deploying Applications Into Production...")
        Me.miHelp_Part_6.Image = imageHelpContents
        Me.miHelp_Part_7 = New Genghis.Windows.Forms.CoolMenuItem("&Troubleshooting Applications...")
        Me.miHelp_Part_7.Image = imageHelpContents
        Me.miHelp_Part_8 = New Genghis.Windows.Forms.CoolMenuItem("&Extending the Code Generator...")
        Me.miHelp_Part_8.Image = imageHelpContents
        Me.miHelp_Part_9 = New Genghis.Windows.Forms.CoolMenuItem("&Reference...")
        Me.miHelp_Part_9.Image = imageHelpContents
        Me.miHelp_Part_10 = New Genghis.Windows.Forms.CoolMenuItem("Application &Migration...")
        Me.miHelp_Part_10.Image = imageHelpContents
        ' Neither download item is given an Image.
        Me.miHelp_Download_OnlineHelpLocal = New Genghis.Windows.Forms.CoolMenuItem("Download &Local Copy...")
        Me.miHelp_Download_OptionalThemes = New Genghis.Windows.Forms.CoolMenuItem("Download &Additional Page Styles...")

        Me.miHelp_Contents = New Genghis.Windows.Forms.CoolMenuItem("Online &Help...")
        Me.miHelp_Contents.Image = imageHelpContents

        ' The ten manual parts keep the numeric order of their field names, and a separator sets
        ' the local download apart from them inside the Online Help submenu.
        Me.miHelp_Contents.MenuItems.AddRange( _
        New Genghis.Windows.Forms.CoolMenuItem() _
        { _
            Me.miHelp_Part_1, _
            Me.miHelp_Part_2, _
            Me.miHelp_Part_3, _
            Me.miHelp_Part_4, _
            Me.miHelp_Part_5, _
            Me.miHelp_Part_6, _
            Me.miHelp_Part_7, _
            Me.miHelp_Part_8, _
            Me.miHelp_Part_9, _
            Me.miHelp_Part_10, _
            New Genghis.Windows.Forms.CoolMenuItem("-"), _
            Me.miHelp_Download_OnlineHelpLocal _
        })

        Me.miHelp_Support_TrainingVideos = New Genghis.Windows.Forms.CoolMenuItem("Training &Videos...")
        Me.miHelp_Support_TrainingVideos.Image = imageVideos
        Me.miHelp_Support_TechnicalSupport = New Genghis.Windows.Forms.CoolMenuItem("Contact &Technical Support...")
        Me.miHelp_Support_UserForum = New Genghis.Windows.Forms.CoolMenuItem("Technical &Forums...")
        Me.miHelp_Support_UserForum.Image = imageHtml

        Me.miHelp_Buy = New Genghis.Windows.Forms.CoolMenuItem("&Buy...")
        Me.miHelp_Buy.Image = imageShoppingCart
        Me.miHelp_Activate = New Genghis.Windows.Forms.CoolMenuItem("Acti&vate...")
        Me.miHelp_About = New Genghis.Windows.Forms.CoolMenuItem("&About GalvaVik Designer")

        ' Top-level order is four documentation entries, then three support entries, then the
        ' purchase and activation entries, then About, with a separator between each group.
        Me.miHelp.MenuItems.AddRange( _
        New Genghis.Windows.Forms.CoolMenuItem() _
        { _
            Me.miHelp_Contents, _
            Me.miHelp_SearchKnowledgeBase, _
            Me.miHelp_PrintableManual, _
            Me.miHelp_Download_OptionalThemes, _
            New Genghis.Windows.Forms.CoolMenuItem("-"), _
            Me.miHelp_Support_TrainingVideos, _
            Me.miHelp_Support_UserForum, _
            Me.miHelp_Support_TechnicalSupport, _
            New Genghis.Windows.Forms.CoolMenuItem("-"), _
            Me.miHelp_Buy, _
            Me.miHelp_Activate, _
            Me.miHelp_DeActivate, _
            New Genghis.Windows.Forms.CoolMenuItem("-"), _
            Me.miHelp_About _
        })
    End Sub

    ' Initialize some code the binder to do some lazy loading stuff
    Private Sub PreLoadBinder()
        ' The node gets empty text, zero for both numeric arguments, and the Aspx type with Active
        ' status. It is built only to feed PreLoad and is never added to a tree.
        Dim PanelSource As New DesignerUI.TypedTreeNode("", 0, 0, DesignerUI.TypedTreeNode.TreeNodeType.Aspx, DesignerUI.TypedTreeNode.TreeNodeStatusType.Active)
        ' The page path is the VB template folder for the VS2003 project format with
        ' "\Shared\DateSelector.html" appended.
        PanelSource.NodeDesc = Designer.DesignerUtilities.GetProjectTemplatePath(System.Management.CodeLanguage.VB, Designer.ApplicationProjectBuilder.ProjectFileFormatValue.VS2003) & "\Shared\DateSelector.html"

        Dim PanelWizard As New DesignerUI.PanelWizardDialog()
        ' PreLoad reads the layout's bindings once now rather than the first
        ' time the user opens the wizard; the wizard has no tabs, so Styles chooses nothing more.
        PanelWizard.PreLoad(PanelSource, Nothing, DesignerUI.DesignerStartup.StartingTab.Styles)
        ' The dialog is disposed right after PreLoad returns, and both locals are cleared, so this
        ' method keeps no reference to the wizard or the node.
        PanelWizard.Dispose()
        PanelSource = Nothing
        PanelWizard = Nothing
    End Sub

#End Region

#Region "Initialize Toolbar (New, Open, Save, ..., Undo, Redo)"

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these buttons. They stay Nothing until
    ''' InitializeMainToolBar assigns them.
    ''' </summary>
    Friend WithEvents tbbNew As ToolStripButton
    Friend WithEvents tbbNewMenu As ToolStripDropDownButton
    Friend WithEvents tbbOpenApplication As ToolStripButton
    Friend WithEvents tbbSave As ToolStripButton
    Friend WithEvents tbbRefreshTree As ToolStripButton

    Friend WithEvents tbbBuild As ToolStripButton
    Friend WithEvents tbbRun As ToolStripButton
    Friend WithEvents tbbRunMenu As ToolStripDropDownButton

    Friend WithEvents tbbVisualStudio As ToolStripButton

    Friend WithEvents tbbPageProperties As ToolStripButton

    Friend WithEvents tbbUndo As ToolStripButton
    Friend WithEvents tbbRedo As ToolStripButton

    ' Layout editor commands ContextManager enables and disables with the application state.
    ' The main toolbar does not show them.
    Friend WithEvents tbbComponentProperties As New ToolStripButton("Component Properties")
    Friend WithEvents tbbPanelProperties As New ToolStripButton("Panel Properties")
    Friend WithEvents tbbConfigureMenus As New ToolStripButton("Configure Menus")
    Friend WithEvents tbbDelete As New ToolStripButton("Delete")
    Friend WithEvents tbbMoveUp As New ToolStripButton("Move Up")
    Friend WithEvents tbbMoveDown As New ToolStripButton("Move Down")
    Friend WithEvents tbbMoveLeft As New ToolStripButton("Move Left")
    Friend WithEvents tbbMoveRight As New ToolStripButton("Move Right")

    Friend Sub SetPanelWizardText(ByVal [Text] As String)
        ' quick workaround spring-2006-product-bug-bash
    End Sub

    ''' <summary>
    ''' Order matters here. The ImageList must be attached before buttons refer to it by index, each
    ''' drop-down button must exist before its setup method assigns its DropDown, and tooltips can
    ''' be set only after every button is created.
    ''' </summary>
    Friend Sub InitializeMainToolBar()
        Dim toolBarImageList As System.Windows.Forms.ImageList
        toolBarImageList = New System.Windows.Forms.ImageList()
        'Add all of the System.Drawing.Image objects to the ImageList
        toolBarImageList.Images.Add(imageNew)
        ' Positions follow add order: imageNew is 0, imageOpenApplication 1, imageSave 2, up to
        ' imageRedo 15, imageVisualStudioIcon 16 and imageTriangleDown 17. Inserting an image
        ' anywhere shifts every later index used by the buttons below.
        toolBarImageList.Images.Add(imageOpenApplication)
        toolBarImageList.Images.Add(imageSave)
        toolBarImageList.Images.Add(imageRefreshTree)
        toolBarImageList.Images.Add(imageGenerate)
        toolBarImageList.Images.Add(imageRun)
        toolBarImageList.Images.Add(imagePanelProperties)
        toolBarImageList.Images.Add(imageComponentProperties)
        toolBarImageList.Images.Add(imageConfigureMenus)
        toolBarImageList.Images.Add(imageDelete)
        toolBarImageList.Images.Add(imageMoveUp)
        toolBarImageList.Images.Add(imageMoveDown)
        toolBarImageList.Images.Add(imageMoveLeft)
        toolBarImageList.Images.Add(imageMoveRight)
        toolBarImageList.Images.Add(imageUndo)
        toolBarImageList.Images.Add(imageRedo)
        toolBarImageList.Images.Add(imageVisualStudioIcon) ' 16
        toolBarImageList.Images.Add(imageTriangleDown) ' 17


        'Link the ImageList to the ToolBar
        Me.objMainToolbar.ImageList = toolBarImageList
        ' Buttons appear left to right in the order they are added to Items, each with its icon
        ' drawn above its caption.
        Me.tbbNew = New ToolStripButton()
        Me.tbbNew.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbNew.ImageIndex = 0
        Me.tbbNew.Text = "New"
        Me.objMainToolbar.Items.Add(Me.tbbNew)

        ' The companion drop-down shows only an image, turns off the built-in arrow, and uses the
        ' triangle at index 17 as its arrow, which makes it a separate narrow button beside New.
        Me.tbbNewMenu = New ToolStripDropDownButton()
        Me.tbbNewMenu.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.tbbNewMenu.ShowDropDownArrow = False
        Me.tbbNewMenu.ImageIndex = 17

        Me.objMainToolbar.Items.Add(Me.tbbNewMenu)

        ' Must run after tbbNewMenu is created, because it assigns that button's DropDown.
        Me.SetupNewButtonContextMenu()

        Me.tbbOpenApplication = New ToolStripButton()
        Me.tbbOpenApplication.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbOpenApplication.ImageIndex = 1
        Me.tbbOpenApplication.Text = "Open"
        Me.objMainToolbar.Items.Add(Me.tbbOpenApplication)

        Me.tbbSave = New ToolStripButton()
        Me.tbbSave.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbSave.ImageIndex = 2
        Me.tbbSave.Text = "Save"
        Me.objMainToolbar.Items.Add(Me.tbbSave)

        Me.tbbRefreshTree = New ToolStripButton()
        Me.tbbRefreshTree.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbRefreshTree.ImageIndex = 3
        Me.tbbRefreshTree.Text = "Refresh"
        Me.objMainToolbar.Items.Add(Me.tbbRefreshTree)

        ' Separators split the bar into file commands, build and run commands, the Visual Studio
        ' and properties buttons, and undo and redo.
        Me.tbbSep2 = New ToolStripSeparator
        Me.objMainToolbar.Items.Add(Me.tbbSep2)

        Me.tbbBuild = New ToolStripButton()
        Me.tbbBuild.TextImageRelation = TextImageRelation.ImageAboveText
        ' Index 4 is imageGenerate, so Build shows the generate icon.
        Me.tbbBuild.ImageIndex = 4
        Me.tbbBuild.Text = "Build"
        Me.objMainToolbar.Items.Add(Me.tbbBuild)

        Me.tbbRun = New ToolStripButton()
        Me.tbbRun.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbRun.ImageIndex = 5
        Me.tbbRun.Text = "Run"
        Me.objMainToolbar.Items.Add(Me.tbbRun)

        Me.tbbRunMenu = New ToolStripDropDownButton()
        Me.tbbRunMenu.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.tbbRunMenu.ShowDropDownArrow = False
        Me.tbbRunMenu.ImageIndex = 17

        Me.objMainToolbar.Items.Add(Me.tbbRunMenu)

        ' Runs after tbbRunMenu exists, mirroring the New button's setup.
        Me.SetupRunButtonContextMenu()

        Me.tbbSep5 = New ToolStripSeparator
        Me.objMainToolbar.Items.Add(Me.tbbSep5)

        Me.tbbVisualStudio = New ToolStripButton()
        Me.tbbVisualStudio.TextImageRelation = TextImageRelation.ImageAboveText
        ' Index 16 is imageVisualStudioIcon, which was added after the undo and redo images and so
        ' sits out of toolbar order in the list.
        Me.tbbVisualStudio.ImageIndex = 16
        Me.tbbVisualStudio.Text = "Visual Studio"
        Me.objMainToolbar.Items.Add(Me.tbbVisualStudio)

        Me.tbbPageProperties = New ToolStripButton()
        Me.tbbPageProperties.TextImageRelation = TextImageRelation.ImageAboveText
        ' Index 7 is imageComponentProperties, not imagePanelProperties at index 6.
        Me.tbbPageProperties.ImageIndex = 7
        Me.tbbPageProperties.Text = "Properties"
        Me.objMainToolbar.Items.Add(Me.tbbPageProperties)

        Me.tbbSep7 = New ToolStripSeparator
        Me.objMainToolbar.Items.Add(Me.tbbSep7)

        Me.tbbSep9 = New ToolStripSeparator

        Me.tbbUndo = New ToolStripButton()
        Me.tbbUndo.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbUndo.ImageIndex = 14
        Me.tbbUndo.Text = "Undo"
        Me.objMainToolbar.Items.Add(Me.tbbUndo)


        Me.tbbRedo = New ToolStripButton()
        Me.tbbRedo.TextImageRelation = TextImageRelation.ImageAboveText
        Me.tbbRedo.ImageIndex = 15
        Me.tbbRedo.Text = "Redo"
        Me.objMainToolbar.Items.Add(Me.tbbRedo)

        Me.tbbSep8 = New ToolStripSeparator
        Me.objMainToolbar.Items.Add(Me.tbbSep8)

        ' Comes after every button has been created, because UpdateToolBarToolTips writes to each
        ' of them and would fail on a field that is still Nothing.
        Me.UpdateToolBarToolTips()

        Me.InitializeMainToolBarSearchPanel()
    End Sub

    ''' <summary>
    ''' Friend, so it can be called again to refresh the tooltips. Only the Run text varies, and it
    ''' is read from the settings at call time.
    ''' </summary>
    Friend Sub UpdateToolBarToolTips()
        Me.tbbNew.ToolTipText = "Create new application"
        Me.tbbNewMenu.ToolTipText = "Create new application, or add something to the current application"
        Me.tbbOpenApplication.ToolTipText = "Open application"
        Me.tbbSave.ToolTipText = "Save changes"
        Me.tbbRefreshTree.ToolTipText = "Refresh Application Explorer and database connections"
        Me.tbbBuild.ToolTipText = "Build application"
        ' With GenerateOnRun True the Run tooltip says "Build and Run application"; with it False
        ' it says "Run application".
        If (DesignerSettings.Current.GenerateOnRun) Then
            Me.tbbRun.ToolTipText = "Build and Run application"
        Else
            Me.tbbRun.ToolTipText = "Run application"
        End If
        Me.tbbRunMenu.ToolTipText = "Choose what to Run"
        Me.tbbVisualStudio.ToolTipText = "Open current application in Microsoft Visual Studio"
        Me.tbbPageProperties.ToolTipText = "Control properties"
        Me.tbbUndo.ToolTipText = "Undo last operation"
        Me.tbbRedo.ToolTipText = "Redo last operation"
    End Sub

    Private Sub SetupNewButtonContextMenu()
        ' Called first, before any menu item below is created or given an Image.
        Me.LoadNewButtonContextMenuImages()

        Me.miFile_New_Application2a = New ToolStripMenuItem("&Application...")
        Me.miFile_New_Application2a.Image = imageNewApplication
        ' Control (&H20000) Or N (&H4E) gives &H2004E, and adding Shift (&H10000) on the next line
        ' gives &H3004E, which is Ctrl+Shift+N. Adding equals Or here only because the Shift bit
        ' is not already set.
        Me.miFile_New_Application2a.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.miFile_New_Application2a.ShortcutKeys = CType((Keys.Shift + Me.miFile_New_Application2a.ShortcutKeys), System.Windows.Forms.Keys)


        Me.miFile_New_Page2a = New ToolStripMenuItem("Page...")
        Me.miFile_New_Page2a.Image = imageCreatePages
        ' Page takes plain Ctrl+N, so it does not clash with Application's Ctrl+Shift+N. Panel
        ' uses the same two steps to get Ctrl+Shift+P.
        Me.miFile_New_Page2a.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)

        Me.miFile_New_Panel2a = New ToolStripMenuItem("Panel...")
        Me.miFile_New_Panel2a.Image = imageAddPanel
        Me.miFile_New_Panel2a.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.miFile_New_Panel2a.ShortcutKeys = CType((Keys.Shift + Me.miFile_New_Panel2a.ShortcutKeys), System.Windows.Forms.Keys)


        ' The database server and query items get no shortcut, and the database server item gets
        ' no Image.
        Me.miFile_New_DatabaseConnection2a = New ToolStripMenuItem("&Database Server...")


        Me.miFile_New_Query2a = New ToolStripMenuItem("Custom &Query...")
        Me.miFile_New_Query2a.Image = imageCreateQuery



        ' Clearing first means a second call replaces the menu's items instead of adding
        ' duplicates.
        ContextMenuNew.Items.Clear()
        ContextMenuNew.Items.Add(Me.miFile_New_Application2a)
        ContextMenuNew.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        ContextMenuNew.Items.Add(Me.miFile_New_Page2a)
        ContextMenuNew.Items.Add(Me.miFile_New_Panel2a)
        ContextMenuNew.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        ContextMenuNew.Items.Add(Me.miFile_New_DatabaseConnection2a)
        ContextMenuNew.Items.Add(Me.miFile_New_Query2a)
        ' Attaching the menu as the drop-down makes clicking the narrow triangle button open it.
        Me.tbbNewMenu.DropDown = ContextMenuNew
    End Sub

#End Region

End Class

End Namespace
