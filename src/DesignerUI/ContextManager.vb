' Decides which menu items, toolbar buttons and docked panes on the single main form are enabled
' or shown, and what its title says, for each state of the designer: no valid license, no open
' application, an open application, a selected tree node or tab, and a build or relink in
' progress. Every member is Shared and works through MainForm.Instance. LockDesignerUI sets a
' shared lock flag, and while it is set the open-application, no-application, layout-page,
' tree-node and tab-selection methods return early. UnLockDesignerUI clears the flag and rebuilds
' the menus through RestoreMenuEnabling. The larger state methods call the smaller ones in
' sequence, so a later call in that sequence overrides enable flags set by an earlier one.
Option Strict On
Option Explicit On 

Imports NDoc.Documenter.Msdn
Imports Xheo.Licensing
Imports System.Text
Imports System.Drawing

Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI

  ''' <summary>
  ''' The class keeps just two fields of its own. Everything else it touches lives on
  ''' MainForm.Instance.
  ''' </summary>
  Public Class ContextManager

#Region "Member Variables/Properties"

    ''' <summary>
    ''' Only LockDesignerUI sets this to True and only UnLockDesignerUI sets it to False. It is a
    ''' plain flag, not a count, so two Lock calls are undone by a single Unlock.
    ''' </summary>
    Private Shared _isUILocked As Boolean


    ''' <summary>
    ''' Callers can read the lock but cannot change it. The guarded Set methods in this class check
    ''' this property before touching any control.
    ''' </summary>
    Public Shared ReadOnly Property IsUILocked() As Boolean

      Get
        Return ContextManager._isUILocked
      End Get

    End Property

    ''' <summary>
    ''' Disabled is 0, the enum's default, so _saveContext starts as Disabled even though the
    ''' setter, which drives the Save controls, has never run.
    ''' </summary>
    Enum SaveState
      Disabled = 0
      FileEditInProgress
      DatabaseEditInProgress
    End Enum

    ''' <summary>
    ''' Reading returns the field. Setting stores the value and then switches both File &gt; Save
    ''' and the Save toolbar button: off for Disabled, on for either edit-in-progress value.
    ''' </summary>
    Public Shared Property SaveContext() As SaveState
      Get
        Return _saveContext
      End Get
      Set(ByVal value As SaveState)
        _saveContext = value
        With MainForm.Instance
          If (_saveContext = SaveState.Disabled) Then
            .miFile_Save.Enabled = False
            .tbbSave.Enabled = False
          Else
            .miFile_Save.Enabled = True
            .tbbSave.Enabled = True
          End If
        End With
      End Set
    End Property
    ''' <summary>
    ''' Backing field for SaveContext. In this class it is assigned only inside that setter.
    ''' </summary>
    Private Shared _saveContext As SaveState

#End Region


#Region "Public Set Context"
    ''' <summary>
    ''' Rebuilds the menus from whether an application is open. Both targets return at once while
    ''' IsUILocked is True, so this has an effect only once the lock is cleared.
    ''' </summary>
    Public Shared Sub RestoreMenuEnabling()
      If Designer.ApplicationFunctions.IsApplicationOpen Then
        SetOpenApplication(True)
      Else
        SetNoOpenApplication()
      End If
    End Sub

    ''' <summary>
    ''' Builds "&lt;app&gt; - GalvaVik Designer &lt;level&gt; Edition". For example, app "Shop" with
    ''' level "Pro" gives "Shop - GalvaVik Designer Pro Edition". A null or empty app name drops the
    ''' prefix, and a null or empty level leaves "GalvaVik Designer " with a trailing space.
    ''' </summary>
    Public Shared Sub SetTitle()
      With MainForm.Instance
        Dim dsTitle As New StringBuilder
        Dim dsProduct As String = Designer.Licensing.LicenseManager.GetProductLevel
        Dim dsAppName As String = Designer.ApplicationFunctions.GetApplicationName

        If Not IsNothing(dsAppName) AndAlso dsAppName.Length > 0 Then
          dsTitle.Append(dsAppName + " - ")
        End If
        dsTitle.Append("GalvaVik Designer ")
        If Not IsNothing(dsProduct) AndAlso dsProduct.Length > 0 Then
          dsTitle.Append(dsProduct)
          dsTitle.Append(" Edition")
        End If
        .Text = dsTitle.ToString
      End With
    End Sub
    ''' <summary>
    ''' Refreshes the start page, the Deactivate item and the title after a license change.
    ''' Deactivate is on only for a license that is not a trial and was unlocked by serial number,
    ''' so a trial license turns it off whatever the serial state.
    ''' </summary>
    Public Shared Sub SetLicnseContextUpdated()

      With MainForm.Instance
        .objMainTabControl.UpdateStartPage()
        If Not (Designer.Licensing.LicenseManager.IsTrial(Nothing)) AndAlso Designer.Licensing.LicenseManager.IsUnlockBySerialNumber(Nothing) Then
          .miHelp_DeActivate.Enabled = True
        Else
          .miHelp_DeActivate.Enabled = False
        End If
        SetTitle()
      End With

    End Sub
    ''' <summary>
    ''' Puts the form in its most restricted state. It does not check IsUILocked, so it runs even
    ''' while locked, although its nested SetLayoutPageSelected call returns early in that case.
    ''' miFile_Exit and miHelp_Activate are not touched and keep whatever the previous state gave
    ''' them.
    ''' </summary>
    Public Shared Sub SetNoValidLicense()

      With MainForm.Instance
        .miFile_New.Enabled = False
        .miFile_New_Application.Enabled = False
        .miFile_New_DatabaseConnection.Enabled = False
        .miDatabase_New_DatabaseConnection.Enabled = False  
        .miFile_New_Page.Enabled = False
        .miFile_New_Query.Enabled = False
        .miFile_OpenApplication.Enabled = False
        .miFile_CloseApplication.Enabled = False
        .miFile_Save.Enabled = False
        .miFile_RecentApplications.Enabled = False
        ' The SaveContext setter disables miFile_Save and tbbSave again, so it agrees with the
        ' explicit assignments around it.
        SaveContext = SaveState.Disabled
        .miEdit_Copy.Enabled = False
        .miEdit_Cut.Enabled = False
        .EnableOrDisableDeleteButton(False)
        .miEdit_Find.Enabled = False
        .miEdit_FindNext.Enabled = False
        .miEdit_GoTo.Enabled = False
        .miEdit_Paste.Enabled = False
        .miEdit_Redo.Enabled = False
        .miEdit_Replace.Enabled = False
        .miEdit_SelectAll.Enabled = False
        .miEdit_Undo.Enabled = False
        SetLayoutPageSelected(False)
        .miView_ApplicationExplorer.Enabled = False
        .miView_Toolbox.Enabled = False
        .miView_Output.Enabled = False
        .miView_Refresh.Enabled = False
        .miView_LayoutSource.Enabled = False
        .miView_LineNumbers.Enabled = False
        .miView_SafeCodeFilesOnly.Enabled = False
        .miView_AllCodeFiles.Enabled = False
        .miTools_ConfigureMenu.Enabled = False
        .miTools_ApplicationWizard.Enabled = False
        .miTools_RoleBasedSecurity.Enabled = False
        .miTools_ConfigureStartPage.Enabled = False
        .miTools_EmailServerSetup.Enabled = False
        DisableDatabaseOptions(MainForm.Instance)
        .miCustomize_CodeCustomizationWizard.Enabled = False
        .miCustomize_CodeTelescope.Enabled = False
        .miCustomize_LaunchVisualStudio.Enabled = False
        .miBuild_Build.Enabled = False
        .miBuild_RebuildAll.Enabled = False
        .miBuild_RunApplication.Enabled = False
        .miBuild_RunCurrentPage.Enabled = False
        .miBuild_GenerateDocumentation.Enabled = False
        .miBuild_GenerateBaseClassDocumentation.Enabled = False
        .miDeploy_EditAssemblyInfo.Enabled = False
        .miDeploy_GenerateDeploymentInstaller.Enabled = False
        .miBuild_BuildBeforeRunning.Enabled = False
        .miTools_ApplicationOptions.Enabled = False
        SetCancelEnabled(False)
        .miHelp_DeActivate.Enabled = False
        .tbbOpenApplication.Enabled = False
        .tbbSave.Enabled = False
        .tbbConfigureMenus.Enabled = False
        .tbbRefreshTree.Enabled = False
        .tbbBuild.Enabled = False
        .tbbRun.Enabled = False
        .miRun_Application2.Enabled = False
        .miRun_RuntTroubleShootingWizard2.Enabled = False
        .tbbNew.Enabled = False
        .tbbVisualStudio.Enabled = False
        .tbbComponentProperties.Enabled = False
        .tbbDelete.Enabled = False
        .tbbMoveDown.Enabled = False
        .tbbMoveUp.Enabled = False
        .tbbMoveLeft.Enabled = False
        .tbbMoveRight.Enabled = False
        .tbbPanelProperties.Enabled = False
        .tbbRedo.Enabled = False
        .tbbUndo.Enabled = False
        ' Tear-down after the menus are off: tabs are removed, the start page is refreshed, the
        ' tree is emptied and its pane hidden. Passing False twice to ShowMainToolbox also
        ' disables View > Toolbox.
        TabInterface.RemoveTabs(False)
        .objMainTabControl.UpdateStartPage()
        .objTreeView.ClearTree()
        ShowMainTreeView(False)
        ShowMainToolbox(False, False)
      End With
    End Sub
    ''' <summary>
    ''' State with no application loaded. New, New Application, Open, Exit, base-class
    ''' documentation, Build Before Running, Activate and the New and Open toolbar buttons stay
    ''' usable. Application-bound items are turned off. The method returns at once while the UI is
    ''' locked.
    ''' </summary>
    Public Shared Sub SetNoOpenApplication()
      If IsUILocked Then
        Return
      End If
      With MainForm.Instance
        .miFile_New.Enabled = True
        .miFile_New_Application.Enabled = True
        .miFile_New_DatabaseConnection.Enabled = False
        .miDatabase_New_DatabaseConnection.Enabled = False
        .miFile_New_Page.Enabled = False
        .miFile_New_Query.Enabled = False
        .miFile_OpenApplication.Enabled = True
        .miFile_CloseApplication.Enabled = False
        .miFile_Save.Enabled = False
        .miFile_Exit.Enabled = True
        FileMenuHandler.UpdateRecentApplications()
        SaveContext = SaveState.Disabled
        .miEdit_Copy.Enabled = False
        .miEdit_Cut.Enabled = False
        .EnableOrDisableDeleteButton(False)
        .miEdit_Find.Enabled = False
        .miEdit_FindNext.Enabled = False
        .miEdit_GoTo.Enabled = False
        .miEdit_Paste.Enabled = False
        .miEdit_Redo.Enabled = False
        .miEdit_Replace.Enabled = False
        .miEdit_SelectAll.Enabled = False
        .miEdit_Undo.Enabled = False
        SetLayoutPageSelected(False)
        .miView_ApplicationExplorer.Enabled = False
        .miView_Toolbox.Enabled = False
        .miView_Output.Enabled = False
        .miView_SeeAlso.Enabled = False
        .miView_Refresh.Enabled = False
        .miView_LayoutSource.Enabled = False
        .miView_LineNumbers.Enabled = False
        .miView_SafeCodeFilesOnly.Enabled = False
        .miView_AllCodeFiles.Enabled = False
        .EnableOrDisableComponentPropertiesButton(False)
        .miTools_ApplicationWizard.Enabled = False
        .miTools_PanelWizard.Enabled = False
        .miTools_ConfigureMenu.Enabled = False
        .miTools_RoleBasedSecurity.Enabled = False
        .miTools_ConfigureStartPage.Enabled = False
        .miTools_EmailServerSetup.Enabled = False
        .miCustomize_CodeCustomizationWizard.Enabled = False
        .miCustomize_CodeTelescope.Enabled = False
        .miCustomize_LaunchVisualStudio.Enabled = False
        DisableDatabaseOptions(MainForm.Instance)
        .miBuild_Build.Enabled = False
        .miBuild_RebuildAll.Enabled = False
        .miBuild_RunApplication.Enabled = False
        .miBuild_RunCurrentPage.Enabled = False
        .miBuild_GenerateDocumentation.Enabled = False
        ' Base-class documentation and Build Before Running stay enabled here without an open
        ' application, unlike in SetNoValidLicense.
        .miBuild_GenerateBaseClassDocumentation.Enabled = True
        .miDeploy_EditAssemblyInfo.Enabled = False
        .miDeploy_GenerateDeploymentInstaller.Enabled = False
        .miBuild_RunCurrentPage.Enabled = False
        .miBuild_RunTroubleShootingWizard.Enabled = False
        .miDeploy_RunTroubleShootingWizard.Enabled = False
        .miBuild_RunDebugDialog.Enabled = False
        .miBuild_RunTuningDialog.Enabled = False
        .miBuild_BuildBeforeRunning.Enabled = True
        .miTools_ApplicationOptions.Enabled = False
        ' The pre-compilation item is hidden rather than disabled. SetOpenApplicationMenus makes
        ' it visible again, but only for framework v2_0.
        .miBuild_UsePreCompilation.Visible = False
        .miHelp_Activate.Enabled = True
        SetCancelEnabled(False)
        ' Same rule as SetLicnseContextUpdated: Deactivate is on only for a license that is not a
        ' trial and was unlocked by serial number.
        If Not (Designer.Licensing.LicenseManager.IsTrial(Nothing)) AndAlso Designer.Licensing.LicenseManager.IsUnlockBySerialNumber(Nothing) Then
          .miHelp_DeActivate.Enabled = True
        Else
          .miHelp_DeActivate.Enabled = False
        End If

        .tbbOpenApplication.Enabled = True
        .tbbSave.Enabled = False
        .tbbConfigureMenus.Enabled = False
        .tbbRefreshTree.Enabled = False
        .tbbBuild.Enabled = False
        .tbbRun.Enabled = False
        .miRun_Application2.Enabled = False
        .miRun_RuntTroubleShootingWizard2.Enabled = False
        .tbbVisualStudio.Enabled = False
        .tbbNew.Enabled = True
        .miFile_New_Query2a.Enabled = False
        .miFile_New_Page2a.Enabled = False
        .miFile_New_DatabaseConnection2a.Enabled = False
        .tbbComponentProperties.Enabled = False
        .tbbDelete.Enabled = False
        .tbbMoveDown.Enabled = False
        .tbbMoveUp.Enabled = False
        .tbbMoveLeft.Enabled = False
        .tbbMoveRight.Enabled = False
        .tbbPanelProperties.Enabled = False
        .tbbRedo.Enabled = False
        .tbbUndo.Enabled = False
        ' Tear-down order: empty the tree, hide the tree and toolbox panes, remove the tabs, then
        ' select the start page. SetStartPageTabSelected also applies its own menu rules, which
        ' set View > Refresh from IsApplicationOpen. After that the work area is cleared and the
        ' title rebuilt.
        .objTreeView.ClearTree()
        ShowMainTreeView(False)
        ShowMainToolbox(False, False)
        TabInterface.RemoveTabs(False)
        SetStartPageTabSelected()
        WorkAreaManager.ClearWorkArea()
        SetTitle()
      End With
    End Sub
    ''' <summary>
    ''' Disables exactly the six relink and database-object items that EnableDatabaseOptions turns
    ''' on. Because the two sets match, each caller can flip the whole group with one call.
    ''' </summary>
    Private Shared Sub DisableDatabaseOptions(ByVal mf As MainForm)
      ' Turn off all the database installation menu options
      With mf
        .miTools_Relink_SearchAllSchema.Enabled = False
        .miTools_Relink_RefreshAllSchema.Enabled = False
        .miTools_Relink_RefreshSelectedSchema.Enabled = False
        .miDatabase_NewQuery.Enabled = False
        .miDatabase_New_VirtualPrimaryKey.Enabled = False
        .miDatabase_New_VirtualForeignKey.Enabled = False
      End With
    End Sub
    ''' <summary>
    ''' Mirror of DisableDatabaseOptions. SetOpenApplicationMenus and SetPrimaryTabSelected call it.
    ''' </summary>
    Private Shared Sub EnableDatabaseOptions(ByVal mf As MainForm)
      ' Turn on all the database installation menu options
      With mf
        .miTools_Relink_SearchAllSchema.Enabled = True
        .miTools_Relink_RefreshAllSchema.Enabled = True
        .miTools_Relink_RefreshSelectedSchema.Enabled = True
        .miDatabase_NewQuery.Enabled = True
        .miDatabase_New_VirtualPrimaryKey.Enabled = True
        .miDatabase_New_VirtualForeignKey.Enabled = True
      End With
    End Sub
    ''' <summary>
    ''' With enableMenus False, the main menus keep what the previous state set. Only the following
    ''' are applied: Save off, the recent list refresh, the layout-page reset, hiding Cancel, the
    ''' title and the start page refresh. The default True also rebuilds the full application menus
    ''' and shows the explorer.
    ''' </summary>
    Public Shared Sub SetOpenApplication(Optional ByVal enableMenus As Boolean = True)
      If IsUILocked Then
        Return
      End If
      With MainForm.Instance
        .miFile_Save.Enabled = False
        .tbbSave.Enabled = False
        FileMenuHandler.UpdateRecentApplications()
        SaveContext = SaveState.Disabled
        ' This runs before SetOpenApplicationMenus. When enableMenus is True, that method ends by
        ' enabling tbbComponentProperties and tbbPanelProperties, so those buttons end up on after
        ' this reset.
        SetLayoutPageSelected(False)
        If enableMenus = True Then
          SetOpenApplicationMenus()
          ' The explorer that SetNoOpenApplication hid comes back as View > Application Explorer says.
          ShowMainTreeView(True)
        End If
        ' Build Cancel and its separator are hidden and disabled after the menu rebuild, so the
        ' rebuild cannot leave them showing.
        SetCancelEnabled(False)
        SetTitle()
        .objMainTabControl.UpdateStartPage()
      End With


    End Sub
    ''' <summary>
    ''' Enables the application-level menus and toolbar buttons. miFile_Save is set off and tbbSave
    ''' is not touched, so both are left to the SaveContext setter. View &gt; Toolbox is also set
    ''' off here.
    ''' </summary>
    Public Shared Sub SetOpenApplicationMenus()
      If IsUILocked Then
        Return
      End If
      With MainForm.Instance
        .miFile_New.Enabled = True
        .miFile_New_Application.Enabled = True
        .miFile_New_DatabaseConnection.Enabled = True
        .miDatabase_New_DatabaseConnection.Enabled = True
        .miFile_New_Page.Enabled = True
        .miFile_New_Query.Enabled = True
        .miFile_OpenApplication.Enabled = True
        .miFile_CloseApplication.Enabled = True
        .miFile_Save.Enabled = False
        .miFile_Exit.Enabled = True
        .miView_ApplicationExplorer.Enabled = True
        .miView_SafeCodeFilesOnly.Enabled = True
        .miView_AllCodeFiles.Enabled = True
        .miView_Toolbox.Enabled = False
        .miView_Output.Enabled = True
        .miView_SeeAlso.Enabled = True
        .miView_Refresh.Enabled = True
        .miView_LayoutSource.Enabled = True
        .miTools_ConfigureMenu.Enabled = True
        .miTools_ApplicationWizard.Enabled = True
        .miTools_RoleBasedSecurity.Enabled = True
        .miTools_ConfigureStartPage.Enabled = True
        .miTools_EmailServerSetup.Enabled = True
        EnableDatabaseOptions(MainForm.Instance)
        .miCustomize_CodeCustomizationWizard.Enabled = True
        .miCustomize_CodeTelescope.Enabled = True
        .miCustomize_LaunchVisualStudio.Enabled = True
        .miHelp_Activate.Enabled = True
        ' Same Deactivate rule as above: off for trial licenses and for licenses not unlocked by
        ' serial number.
        If Not (Designer.Licensing.LicenseManager.IsTrial(Nothing)) AndAlso Designer.Licensing.LicenseManager.IsUnlockBySerialNumber(Nothing) Then
          .miHelp_DeActivate.Enabled = True
        Else
          .miHelp_DeActivate.Enabled = False
        End If
        .miBuild_Build.Enabled = True
        .miBuild_RebuildAll.Enabled = True
        .miBuild_RunApplication.Enabled = True
        .miBuild_RunCurrentPage.Enabled = True
        .miBuild_GenerateDocumentation.Enabled = True
        .miBuild_GenerateBaseClassDocumentation.Enabled = True
        .miDeploy_EditAssemblyInfo.Enabled = True
        .miDeploy_GenerateDeploymentInstaller.Enabled = True
        .miBuild_BuildBeforeRunning.Enabled = True
        .miTools_ApplicationOptions.Enabled = True
        ' Example: FrameworkVersion v2_0 shows Use Pre-Compilation, and any other value hides it.
        If (Designer.DesignerApplicationSettings.Current.FrameworkVersion = Designer.DesignerSettings.WhichFrameworkVersion.v2_0) Then
          .miBuild_UsePreCompilation.Visible = True
        Else
          .miBuild_UsePreCompilation.Visible = False
        End If
        .tbbOpenApplication.Enabled = True
        .tbbConfigureMenus.Enabled = True
        .tbbRefreshTree.Enabled = True
        .tbbBuild.Enabled = True
        .tbbVisualStudio.Enabled = True
        .tbbRun.Enabled = True
        .miRun_Application2.Enabled = True
        .miRun_RuntTroubleShootingWizard2.Enabled = True
        ' Turns both Run Current Page items on, in the Run and Build menus. The tree-node and tab
        ' handlers narrow this later from the selected node.
        EnableDisableRunCurrentPage(True)
        .miBuild_RunTroubleShootingWizard.Enabled = True
        .miDeploy_RunTroubleShootingWizard.Enabled = True
        .miBuild_RunDebugDialog.Enabled = True
        .miBuild_RunTuningDialog.Enabled = True
        .tbbNew.Enabled = True
        .miFile_New_Query2a.Enabled = True
        .miFile_New_Page2a.Enabled = True
        .miFile_New_DatabaseConnection2a.Enabled = True
        .tbbComponentProperties.Enabled = True
        .tbbDelete.Enabled = True
        .tbbMoveDown.Enabled = True
        .tbbMoveUp.Enabled = True
        .tbbMoveLeft.Enabled = True
        .tbbMoveRight.Enabled = True
        .tbbPanelProperties.Enabled = True
        .tbbRedo.Enabled = True
        .tbbUndo.Enabled = True
      End With
    End Sub
    ''' <summary>
    ''' The parameter is narrowed by the tree's selected node. Example: selected True with an Ascx
    ''' node selected turns on Delete, Component Properties and Layout Source, but turns off Panel
    ''' Wizard and Panel Properties. With an Aspx or Html node, or no selection, all five follow
    ''' True. Narrowing changes only the local ByVal copy.
    ''' </summary>
    Public Shared Sub SetLayoutPageSelected(ByVal selected As Boolean)
      ' set the menu depending on whether a page is selected (which is the call parameter)
      If IsUILocked Then
        Return
      End If
      With MainForm.Instance
        .EnableOrDisableDeleteButton(selected)
        .EnableOrDisableComponentPropertiesButton(selected)
        ' This first assignment uses the value as passed. The assignment after the node check
        ' overwrites it with the narrowed value.
        .miTools_PanelWizard.Enabled = selected
        .miView_LayoutSource.Enabled = selected
        ' DirectCast requires every node in objTreeView to be a TypedTreeNode. Nothing passes
        ' the cast and leaves the parameter unchanged.
        Dim tnNode As TypedTreeNode = DirectCast(.objTreeView.SelectedNode, TypedTreeNode)

        If Not IsNothing(tnNode) Then
          Select Case tnNode.NodeType
            Case TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeType.Html
              ' does not change selected status
            Case Else
              selected = False
          End Select
        End If
        .miTools_PanelWizard.Enabled = selected
        .tbbPanelProperties.Enabled = selected
      End With
    End Sub
    ''' <summary>
    ''' Only Aspx and Html nodes can run as the current page. Nothing and every other node type give
    ''' False.
    ''' </summary>
    Friend Shared Function CanEnableRunCurrentPage(ByVal node As TypedTreeNode) As Boolean
      If IsNothing(node) Then
        Return False
      End If
      Select Case node.NodeType
        Case TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeType.Html
          Return True
        Case Else
          Return False
      End Select
    End Function
    ''' <summary>
    ''' The Build menu item copies the Run menu item, so after this call the two Run Current Page
    ''' entries match.
    ''' </summary>
    Public Shared Sub EnableDisableRunCurrentPage(ByVal isEnabled As Boolean)
      With MainForm.Instance
        .miRun_Current_Page2.Enabled = isEnabled
        .miBuild_RunCurrentPage.Enabled = .miRun_Current_Page2.Enabled
      End With
    End Sub
    ''' <summary>
    ''' Guards in order: no connection to the designer database, a locked UI, a Nothing node, or a
    ''' Folder node each make the call do nothing. Past them, the save and layout state is reset and
    ''' then rebuilt for the node's type.
    ''' </summary>
    Friend Shared Sub SetDesignerTreeNodeSelected(ByVal treeNode As TypedTreeNode, Optional ByVal forceRefresh As Boolean = False)
      If Not MainForm.Instance.CanConnectToDesignerDatabse() Then
        Return
      End If

      If IsUILocked Then
        Return
      End If

      If Not IsNothing(treeNode) Then
        'ignore folder clicks
        If treeNode.NodeType = TypedTreeNode.TreeNodeType.Folder Then
          Return
        End If
        With MainForm.Instance
          Dim runCurrentPageEnabled As Boolean
          SaveContext = SaveState.Disabled

          ' Focus is sampled before any update, so the tree gets focus back at the end only if it
          ' held focus at the start.
          Dim tvFocus As Boolean = .objTreeView.ContainsFocus
          ' Clears the layout items first, then sets Run Current Page from the node. Example: an
          ' Aspx node with a layout file ends with Run Current Page and the layout items on. An
          ' Aspx node without one keeps Run Current Page on and the layout items off.
          SetLayoutPageSelected(False)
          runCurrentPageEnabled = CanEnableRunCurrentPage(treeNode)
          EnableDisableRunCurrentPage(runCurrentPageEnabled)

          Select Case treeNode.NodeType
            Case TypedTreeNode.TreeNodeType.Ascx
              ' SetLayoutPageSelected narrows by the tree's SelectedNode, not by treeNode. For a
              ' selected Ascx node, Panel Wizard and Panel Properties therefore stay off even when
              ' a layout file exists.
              SetLayoutPageSelected(Not IsNothing(treeNode.LayoutFile))
            Case TypedTreeNode.TreeNodeType.Aspx
              SetLayoutPageSelected(Not IsNothing(treeNode.LayoutFile))
            Case TypedTreeNode.TreeNodeType.DatabaseQuery
              ' Query and connection nodes get Delete. Table, view and the other types keep Delete
              ' off from the reset above.
              .EnableOrDisableDeleteButton(True)
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.DatabaseConnection
              .EnableOrDisableDeleteButton(True)
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.DatabaseTable
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.DatabaseView
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.Generic
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.Folder
              If .objTreeView.CanDeleteFolder(treeNode) Then
                .EnableOrDisableDeleteButton(True)
              End If
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.Html
              SetLayoutPageSelected(Not IsNothing(treeNode.LayoutFile))
            Case TypedTreeNode.TreeNodeType.VisualBasicClass
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.VisualBasicCodeBehind
              ShowMainToolbox(False, False)
              ' Code-behind nodes hide the toolbox, yet the layout items still follow whether the
              ' node has a layout file.
              SetLayoutPageSelected(Not IsNothing(treeNode.LayoutFile))
            Case TypedTreeNode.TreeNodeType.Sql
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.CSharpClass
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.CSharpCodeBehind
              ShowMainToolbox(False, False)
              SetLayoutPageSelected(Not IsNothing(treeNode.LayoutFile))
            Case TypedTreeNode.TreeNodeType.Image
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.StyleSheet
              ShowMainToolbox(False, False)
            Case TypedTreeNode.TreeNodeType.Config
              ShowMainToolbox(False, False)
            Case Else
              ShowMainToolbox(False, False)
          End Select
          ' Only after the menu state is settled is the work area asked to show the node, with
          ' forceRefresh passed through.
          WorkAreaManager.SetDesignerTreeNodeSelected(treeNode, forceRefresh)
          If tvFocus Then
            .objTreeView.Focus()
          End If
        End With
      End If
    End Sub
    ''' <summary>
    ''' The separator and the Cancel item are switched together, for both Enabled and Visible, so
    ''' the Build menu shows both or neither.
    ''' </summary>
    Public Shared Sub SetCancelEnabled(ByVal enabled As Boolean)
      With MainForm.Instance
        .miBuild_CancelSeperator.Enabled = enabled
        .miBuild_CancelSeperator.Visible = enabled
        .miBuild_Cancel.Enabled = enabled
        .miBuild_Cancel.Visible = enabled
      End With
    End Sub
    ''' <summary>
    ''' Turns on the wait cursor for the main form and, when one is passed, for sd, then disables
    ''' the menus and the tree, panel and tab controls before setting the lock flag.
    ''' </summary>
    Public Shared Sub LockDesignerUI(Optional ByRef sd As StatusDialog = Nothing)
      ' Lets pending window messages run before the cursor and controls change.
      Application.DoEvents()
      MainForm.Instance.Cursor = Cursors.WaitCursor
      If Not IsNothing(sd) Then
        sd.Cursor = System.Windows.Forms.Cursors.WaitCursor
      End If
      ' This runs while the flag is still False, so its call to SetLayoutPageSelected(False) is
      ' not skipped. Setting the flag first would leave Delete, Component Properties and the panel
      ' items as they were.
      SetMenuDisabling()
      MainForm.Instance.objTreeView.Enabled = False
      MainForm.Instance.objMainPanel.Enabled = False
      MainForm.Instance.objMainTabControl.Enabled = False
      ' From here on, the guarded Set methods return early until UnLockDesignerUI clears the flag.
      ContextManager._isUILocked = True
      ' Lets the wait cursor and the disabled controls be processed before the caller continues.
      Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Reverses LockDesignerUI. The flag is cleared first so that RestoreMenuEnabling and the
    ''' methods it calls are not skipped.
    ''' </summary>
    Public Shared Sub UnLockDesignerUI()
      ContextManager._isUILocked = False
      MainForm.Instance.objTreeView.Enabled = True
      MainForm.Instance.objMainPanel.Enabled = True
      MainForm.Instance.objMainTabControl.Enabled = True
      MainForm.Instance.Cursor = Cursors.Default
      RestoreMenuEnabling()
      ' The page still open offers again what its editor allows (Properties among them), which
      ' the open-application state has turned off.
      If Not IsNothing(MainForm.Instance.objWebBrowserControl.PageEditor) Then
        MainForm.Instance.objWebBrowserControl.PageEditor.UpdateToolbarEnableState()
      End If
      MainForm.Instance.Activate()
      ' Activate alone leaves the keys where a window manager ignores it (X11), as with the build
      ' dialog that took them: the window's active control gets them back.
      MainForm.Instance.Focus()
    End Sub
    'Combined call for Build or Deploy
    Public Shared Sub SetBuildInProgress()
      ' No dialog is passed, so only the main form's cursor changes.
      Dim sd As StatusDialog = Nothing
      LockDesignerUI(sd)
    End Sub
    ''' <summary>
    ''' Pairs with SetBuildInProgress, and clears the lock whoever set it.
    ''' </summary>
    Public Shared Sub SetBuildNotInProgress()
      UnLockDesignerUI()
    End Sub
    ''' <summary>
    ''' Unlike LockDesignerUI, this does not set the lock flag, so the guarded Set methods can still
    ''' re-enable items afterwards.
    ''' </summary>
    Public Shared Sub SetMenuDisabling()
      'Disables the most common menus that affect the layout file and tree.
      'Add to this bucket if there are more common menus.
      With MainForm.Instance
        .miFile_New.Enabled = False
        .miFile_OpenApplication.Enabled = False
        .miFile_New_DatabaseConnection.Enabled = False
        .miDatabase_New_DatabaseConnection.Enabled = False
        .miFile_New_Page.Enabled = False
        .miFile_New_Query.Enabled = False
        .miFile_CloseApplication.Enabled = False
        .miFile_Save.Enabled = False
        .miFile_RecentApplications.Enabled = False
        MainForm.Instance.miFile_Exit.Enabled = False
        .miEdit_Redo.Enabled = False
        .miEdit_Undo.Enabled = False
        .miEdit_Cut.Enabled = False
        .miEdit_Copy.Enabled = False
        .miEdit_Paste.Enabled = False
        .EnableOrDisableDeleteButton(False)
        .miEdit_SelectAll.Enabled = False
        .miEdit_Find.Enabled = False
        .miEdit_FindNext.Enabled = False
        .miEdit_Replace.Enabled = False
        .miEdit_GoTo.Enabled = False
        .miView_Refresh.Enabled = False
        SetLayoutPageSelected(False)
        .miTools_BindPage.Enabled = False
        .miTools_ConfigureMenu.Enabled = False
        .miTools_PanelWizard.Enabled = False
        .miTools_ApplicationWizard.Enabled = False
        .miTools_RoleBasedSecurity.Enabled = False
        .miTools_ConfigureStartPage.Enabled = False
        DisableDatabaseOptions(MainForm.Instance)
        .miCustomize_CodeCustomizationWizard.Enabled = False
        .miCustomize_CodeTelescope.Enabled = False
        .miCustomize_LaunchVisualStudio.Enabled = False
        .miBuild_Build.Enabled = False
        .miBuild_RebuildAll.Enabled = False
        .miBuild_RunApplication.Enabled = False
        .miBuild_RunCurrentPage.Enabled = False
        .miBuild_GenerateDocumentation.Enabled = False
        .miBuild_GenerateBaseClassDocumentation.Enabled = False
        .miDeploy_EditAssemblyInfo.Enabled = False
        .miDeploy_GenerateDeploymentInstaller.Enabled = False
        .miBuild_BuildBeforeRunning.Enabled = False
        .miTools_ApplicationOptions.Enabled = False
        ' Both activation items go off. Either branch of RestoreMenuEnabling turns Activate back
        ' on.
        .miHelp_Activate.Enabled = False
        .miHelp_DeActivate.Enabled = False
        .tbbOpenApplication.Enabled = False
        .tbbConfigureMenus.Enabled = False
        .tbbRefreshTree.Enabled = False
        .tbbBuild.Enabled = False
        .tbbRun.Enabled = False
        .tbbVisualStudio.Enabled = False
        .tbbNew.Enabled = False
        .tbbComponentProperties.Enabled = False
        .tbbDelete.Enabled = False
        .tbbMoveDown.Enabled = False
        .tbbMoveUp.Enabled = False
        .tbbMoveLeft.Enabled = False
        .tbbMoveRight.Enabled = False
        .tbbPanelProperties.Enabled = False
        .tbbRedo.Enabled = False
        .tbbUndo.Enabled = False
      End With
    End Sub
    ''' <summary>
    ''' Disables application, build and deploy actions, but leaves Save, Exit and the Edit items as
    ''' they were. It sets no lock flag and no cursor, so the guarded Set methods still run while it
    ''' is in effect.
    ''' </summary>
    Public Shared Sub SetRelinkInProgress()

      Dim mf As MainForm = MainForm.Instance

      With mf
        .miFile_New.Enabled = False
        .miFile_OpenApplication.Enabled = False
        .miFile_New_DatabaseConnection.Enabled = False
        .miDatabase_New_DatabaseConnection.Enabled = False
        .miFile_New_Page.Enabled = False
        .miFile_New_Query.Enabled = False
        .miFile_CloseApplication.Enabled = False
        .miFile_RecentApplications.Enabled = False
        SetLayoutPageSelected(False)
        .miView_Refresh.Enabled = False
        .miTools_ConfigureMenu.Enabled = False
        .miTools_ApplicationWizard.Enabled = False
        .miTools_RoleBasedSecurity.Enabled = False
        .miTools_ConfigureStartPage.Enabled = False
        DisableDatabaseOptions(MainForm.Instance)
        .miBuild_Build.Enabled = False
        .miBuild_RebuildAll.Enabled = False
        .miBuild_RunApplication.Enabled = False
        .miBuild_RunCurrentPage.Enabled = False
        .miBuild_GenerateDocumentation.Enabled = False
        .miBuild_GenerateBaseClassDocumentation.Enabled = False
        .miDeploy_EditAssemblyInfo.Enabled = False
        .miDeploy_GenerateDeploymentInstaller.Enabled = False
        .miBuild_BuildBeforeRunning.Enabled = False
        .miTools_ApplicationOptions.Enabled = False
        SetCancelEnabled(False)
        .tbbOpenApplication.Enabled = False
        .tbbConfigureMenus.Enabled = False
        .tbbRefreshTree.Enabled = False
        .tbbBuild.Enabled = False
        .tbbRun.Enabled = False
        .tbbVisualStudio.Enabled = False
        .tbbNew.Enabled = False
        .tbbComponentProperties.Enabled = False
        .tbbDelete.Enabled = False
        .tbbMoveDown.Enabled = False
        .tbbMoveUp.Enabled = False
        .tbbMoveLeft.Enabled = False
        .tbbMoveRight.Enabled = False
        .tbbPanelProperties.Enabled = False
        .tbbRedo.Enabled = False
        .tbbUndo.Enabled = False
      End With
    End Sub
    ''' <summary>
    ''' Unlinking uses exactly the relink state.
    ''' </summary>
    Public Shared Sub SetUnlinkInProgress()
      SetRelinkInProgress()
    End Sub
    ''' <summary>
    ''' The tab switch happens before the lock check, so the start page is shown even while locked,
    ''' and only the menu updates are skipped.
    ''' </summary>
    Public Shared Sub SetStartPageTabSelected()

      With MainForm.Instance
        .objMainTabControl.tabctrlTabs.SelectedTab = .objMainTabControl.tabpageStartPage
        If IsUILocked Then
          Return
        End If
        .miFile_New_Application.Enabled = True
        .miFile_New_Page.Enabled = False
        .miFile_New_DatabaseConnection.Enabled = False
        .miDatabase_New_DatabaseConnection.Enabled = False
        .miFile_New_Query.Enabled = False
        .EnableOrDisableDeleteButton(False)
        .miView_ApplicationExplorer.Enabled = False
        .miView_Toolbox.Enabled = False
        .miView_SeeAlso.Enabled = False
        .miView_LayoutSource.Enabled = False
        .miView_LineNumbers.Enabled = False
        .miView_SafeCodeFilesOnly.Enabled = False
        .miView_AllCodeFiles.Enabled = False
        ' View > Refresh is on only while an application is open.
        .miView_Refresh.Enabled = Designer.ApplicationFunctions.IsApplicationOpen
        .miTools_BindPage.Enabled = False
        .miTools_PanelWizard.Enabled = False
        DisableDatabaseOptions(MainForm.Instance)
        .miBuild_RunCurrentPage.Enabled = False

        .miFile_New_Page2a.Enabled = False
        .miFile_New_DatabaseConnection2a.Enabled = False
        .miFile_New_Query2a.Enabled = False
        ' With no application open, these three buttons are left as they were rather than turned
        ' off.
        If Designer.ApplicationFunctions.IsApplicationOpen Then
          .tbbOpenApplication.Enabled = True
          .tbbRefreshTree.Enabled = True
          .tbbVisualStudio.Enabled = True
        End If
        .tbbComponentProperties.Enabled = False
        .tbbPanelProperties.Enabled = False
        ' Also turns off the Run menu entry, matching the Build entry set off above.
        EnableDisableRunCurrentPage(False)
        .objMainTabControl.UpdateStartPage()
      End With
    End Sub
    ''' <summary>
    ''' Shortcut for SetPrimaryTabSelected with the application tab page.
    ''' </summary>
    Public Shared Sub SetApplicationTabSelected()
      With MainForm.Instance
        SetPrimaryTabSelected(.objMainTabControl.tabpageApplication)
      End With
    End Sub

    ''' <summary>
    ''' Same pattern as SetStartPageTabSelected: the tab is selected even while locked, and then the
    ''' editing, view and database items are enabled. Panel Wizard is set off here.
    ''' </summary>
    Public Shared Sub SetPrimaryTabSelected(ByVal selectedTabPage As Crownwood.DotNetMagic.Controls.TabPage)
      With MainForm.Instance
        .objMainTabControl.tabctrlTabs.SelectedTab = selectedTabPage
        If IsUILocked Then
          Return
        End If
        .miFile_New_Application.Enabled = True
        .miFile_New_Page.Enabled = True
        .miFile_New_DatabaseConnection.Enabled = True
        .miDatabase_New_DatabaseConnection.Enabled = True
        .miFile_New_Query.Enabled = True
        .EnableOrDisableDeleteButton(True)
        .miView_ApplicationExplorer.Enabled = True
        .miView_Toolbox.Enabled = True
        .miView_SeeAlso.Enabled = True
        .miView_LayoutSource.Enabled = True
        EnableShowLineNumbers()
        .miView_SafeCodeFilesOnly.Enabled = True
        .miView_AllCodeFiles.Enabled = True
        .miView_Refresh.Enabled = Designer.ApplicationFunctions.IsApplicationOpen
        .miTools_BindPage.Enabled = True
        .miTools_PanelWizard.Enabled = False
        EnableDatabaseOptions(MainForm.Instance)
        ' Set on here, but the final UpdateRunCurrentPageEnableStatus decides both Run Current
        ' Page items from the selected node. For example, an Image node leaves them off and an
        ' Html node leaves them on.
        .miBuild_RunCurrentPage.Enabled = True
        .miBuild_RunCurrentPage.Enabled = True
        .miFile_New_Page2a.Enabled = True
        .miFile_New_DatabaseConnection2a.Enabled = True
        .miFile_New_Query2a.Enabled = True
        .tbbOpenApplication.Enabled = True
        If Designer.ApplicationFunctions.IsApplicationOpen Then
          .tbbRefreshTree.Enabled = True
          .tbbVisualStudio.Enabled = True
        End If
        .tbbComponentProperties.Enabled = True
        .tbbPanelProperties.Enabled = True
        UpdateRunCurrentPageEnableStatus(MainForm.Instance)
      End With
    End Sub
    ''' <summary>
    ''' The TypeOf check comes before DirectCast, so a selected node that is not a TypedTreeNode
    ''' disables Run Current Page instead of throwing. mf is never reassigned.
    ''' </summary>
    Friend Shared Sub UpdateRunCurrentPageEnableStatus(ByRef mf As MainForm)
      If IsNothing(mf) Then
        Return
      End If
      ' AndAlso stops at the first failed test, so the tree and its selection are checked for
      ' Nothing before TypeOf.
      If Not IsNothing(mf.objTreeView) AndAlso Not IsNothing(mf.objTreeView.SelectedNode) AndAlso TypeOf mf.objTreeView.SelectedNode Is TypedTreeNode Then
        Dim tnSelectedNode As TypedTreeNode = DirectCast(mf.objTreeView.SelectedNode, TypedTreeNode)
        Dim isEnabled As Boolean = CanEnableRunCurrentPage(tnSelectedNode)
        EnableDisableRunCurrentPage(isEnabled)
      Else
        EnableDisableRunCurrentPage(False)
      End If
    End Sub
    ''' <summary>
    ''' Show(True) only shows the pane when View &gt; Application Explorer is checked. Hiding does
    ''' not change that check mark, so a later Show(True) brings the pane back.
    ''' </summary>
    Public Shared Sub ShowMainTreeView(ByVal show As Boolean)

      With MainForm.Instance
        If show Then
          If .miView_ApplicationExplorer.Checked Then
            .objDockingManager.ShowContent(.objTreeViewContent)
          End If
        Else
          ' The flag is raised only around HideContent, so code reading it during that call sees
          ' True and code reading it afterwards sees False.
          .objDockingManagerProgrammedHide = True
          .objDockingManager.HideContent(.objTreeViewContent)
          .objDockingManagerProgrammedHide = False
        End If
      End With
    End Sub
    ''' <summary>
    ''' Same show-if-checked and flagged-hide pattern, for the See Also pane.
    ''' </summary>
    Public Shared Sub ShowMainSeeAlso(ByVal show As Boolean)

      With MainForm.Instance
        If show Then
          If .miView_SeeAlso.Checked Then
            .objDockingManager.ShowContent(.objSeeAlsoContent)
          End If
        Else
          .objDockingManagerProgrammedHide = True
          .objDockingManager.HideContent(.objSeeAlsoContent)
          .objDockingManagerProgrammedHide = False
        End If
      End With
    End Sub
    ''' <summary>
    ''' enableViewMenu sets View &gt; Toolbox's Enabled independently of show. Every call in this
    ''' class passes False for both.
    ''' </summary>
    Public Shared Sub ShowMainToolbox(ByVal show As Boolean, ByVal enableViewMenu As Boolean)
      With MainForm.Instance
        .miView_Toolbox.Enabled = enableViewMenu
        If show Then
          If .miView_Toolbox.Checked Then
            .objDockingManager.ShowContent(.objToolboxContent)
          End If
        Else
          .objDockingManagerProgrammedHide = True
          .objDockingManager.HideContent(.objToolboxContent)
          .objDockingManagerProgrammedHide = False
        End If
      End With
    End Sub
    ''' <summary>
    ''' Unlike the other panes, this one also sets the View &gt; Output check mark to match, and
    ''' shows or hides every content of the output docking manager.
    ''' </summary>
    Public Shared Sub ShowOutputArea(ByVal show As Boolean)
      With MainForm.Instance
        If show Then
          .objOutputAreaDockingManager.ShowAllContents()
          .miView_Output.Checked = True
        Else
          .objOutputAreaDockingManager.HideAllContents()
          .miView_Output.Checked = False
        End If
      End With
    End Sub
    ''' <summary>
    ''' The menu item is enabled only when TabInterface.NeedLineNumbers is True. Its check mark
    ''' always mirrors the saved ShowLineNumbers setting, even when the item is disabled.
    ''' </summary>
    Public Shared Sub EnableShowLineNumbers()
      With MainForm.Instance
        If TabInterface.NeedLineNumbers() Then
          .miView_LineNumbers.Enabled = True
        Else
          .miView_LineNumbers.Enabled = False
        End If
        .miView_LineNumbers.Checked = Designer.DesignerSettings.Current.ShowLineNumbers
      End With
    End Sub
    ''' <summary>
    ''' The setting is saved even when no tab needs line numbers, so the choice shows up in the next
    ''' EnableShowLineNumbers check mark.
    ''' </summary>
    Public Shared Sub ShowLineNumbers(ByVal show As Boolean)
      With MainForm.Instance
        If TabInterface.NeedLineNumbers() Then
          TabInterface.ShowLineNumbers(show)
        End If
        Designer.DesignerSettings.Current.ShowLineNumbers = show
      End With
    End Sub
#End Region

  End Class
End Namespace
