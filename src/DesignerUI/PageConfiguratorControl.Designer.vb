Namespace DesignerUI
Partial Class PageConfiguratorControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            Try

            Catch ex As Exception
            End Try
            If disposing AndAlso Not Components Is Nothing Then
                Components.Dispose()
            End If

        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend ControlContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend PageContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend MenuImages As System.Windows.Forms.ImageList
    Friend WithEvents CodeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigureControlsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents PropertiesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletePanelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayoutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FieldsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QueryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FiltersMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotalsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertPanelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertAboveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertBelowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertMenuSectionItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertHeaderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertFooterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetAppDefaultMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertPanelOnPageMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelWizardMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayStyleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InitialValueMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataBindingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PropertiesQueryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComponentSecurityMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecurityMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicationSecurityMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttributesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameHeaderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameMenuSectionItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenamePanelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameThirdPartyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameFooterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayoutBelowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayoutOnSideButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayoutSameRowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayoutAltRowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayoutInColumnButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBarControl As System.Windows.Forms.ProgressBar
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents ToolTipControl As System.Windows.Forms.ToolTip

    ' Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents PageTree As Crownwood.DotNetMagic.Controls.TreeControl
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents DockingPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolboxPanel As System.Windows.Forms.Panel
    Friend WithEvents BlockEditPanel As System.Windows.Forms.Panel
    Friend WithEvents PreviewPanel As System.Windows.Forms.Panel
    Friend WithEvents PreviewBrowser As BrowserPanel
    Friend WithEvents ToolStripPanelControl As System.Windows.Forms.Panel
    Friend WithEvents TopControlPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents EditButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LiveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BlockEditor As PageDesignerPanel
    Friend WithEvents BlankPanel As System.Windows.Forms.Panel
    Friend WithEvents BlankPanelLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents PreviewTitleBar As Crownwood.DotNetMagic.Controls.TitleBar
    Friend PanelImages As System.Windows.Forms.ImageList
    Friend WithEvents DockManager As Crownwood.DotNetMagic.Docking.DockingManager
    Friend WithEvents ConfigurerContent As Crownwood.DotNetMagic.Docking.Content
    Friend WithEvents PreviewContent As Crownwood.DotNetMagic.Docking.Content
    Friend WithEvents ToolboxContent As Crownwood.DotNetMagic.Docking.Content
    Friend WithEvents QuickLayoutToolTip As System.Windows.Forms.ToolTip
    Private WithEvents ProgressTimer As System.Windows.Forms.Timer
    Private WithEvents KillerTimer As System.Windows.Forms.Timer


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ExternalBrowser = New SHDocVw.WebBrowser()
        Me.ControlContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.PageContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.MenuImages = New System.Windows.Forms.ImageList(Me.Components)
        Me.CodeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigureControlsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UrlLabel = New System.Windows.Forms.Label()
        Me.PropertiesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeletePanelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.TableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FieldsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QueryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiltersMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TotalsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertPanelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertAboveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertBelowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertMenuSectionItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertHeaderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertFooterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetAppDefaultMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertPanelOnPageMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelWizardMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayStyleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InitialValueMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataBindingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropertiesQueryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComponentSecurityMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecurityMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicationSecurityMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttributesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameHeaderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameMenuSectionItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenamePanelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameThirdPartyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameFooterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutBelowButton = New System.Windows.Forms.ToolStripButton()
        Me.LayoutOnSideButton = New System.Windows.Forms.ToolStripButton()
        Me.LayoutSameRowButton = New System.Windows.Forms.ToolStripButton()
        Me.LayoutAltRowButton = New System.Windows.Forms.ToolStripButton()
        Me.LayoutInColumnButton = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBarControl = New System.Windows.Forms.ProgressBar()
        Me.PreviewButton = New System.Windows.Forms.Button()
        Me.StopButton = New System.Windows.Forms.Button()
        Me.ToolTipControl = New System.Windows.Forms.ToolTip(Me.Components)
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.LeftPanel = New System.Windows.Forms.Panel()
        Me.DockingPanel = New System.Windows.Forms.Panel()
        Me.ToolboxPanel = New System.Windows.Forms.Panel()
        Me.BlockEditPanel = New System.Windows.Forms.Panel()
        Me.PreviewPanel = New System.Windows.Forms.Panel()
        Me.ToolStripPanelControl = New System.Windows.Forms.Panel()
        Me.TopControlPanel = New System.Windows.Forms.Panel()
        Me.ButtonToolStrip = New System.Windows.Forms.ToolStrip()
        Me.EditButton = New System.Windows.Forms.ToolStripButton()
        Me.LiveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BlankPanel = New System.Windows.Forms.Panel()
        Me.BlankPanelLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.PanelImages = New System.Windows.Forms.ImageList(Me.Components)
        Me.QuickLayoutToolTip = New System.Windows.Forms.ToolTip(Me.Components)
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me.Components)
        Me.KillerTimer = New System.Windows.Forms.Timer(Me.Components)
        Me.SuspendLayout()
        '
        'ExternalBrowser
        '
        Me.ExternalBrowser.Name = "ExternalBrowser"
        Me.ExternalBrowser.Location = New System.Drawing.Point(8, 8)
        Me.ExternalBrowser.Size = New System.Drawing.Size(320, 96)
        Me.ExternalBrowser.TabIndex = 0
        Me.Controls.Add(Me.ExternalBrowser)
        Me.CodeMenuItem.Text = "Code Menu Item"
        Me.DocsMenuItem.Text = "Docs Menu Item"
        Me.ConfigureControlsMenuItem.Text = "Configure Controls Menu Item"
        '
        'UrlLabel
        '
        Me.UrlLabel.Name = "UrlLabel"
        Me.UrlLabel.Location = New System.Drawing.Point(8, 110)
        Me.UrlLabel.Size = New System.Drawing.Size(320, 20)
        Me.UrlLabel.TabIndex = 1
        Me.UrlLabel.Text = "Url"
        Me.Controls.Add(Me.UrlLabel)
        Me.PropertiesMenuItem.Text = "Properties Menu Item"
        Me.DeleteMenuItem.Text = "Delete Menu Item"
        Me.DeletePanelMenuItem.Text = "Delete Panel Menu Item"
        Me.LayoutMenuItem.Text = "Layout Menu Item"
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.UrlTextBox.Location = New System.Drawing.Point(8, 136)
        Me.UrlTextBox.Size = New System.Drawing.Size(320, 20)
        Me.UrlTextBox.TabIndex = 2
        Me.Controls.Add(Me.UrlTextBox)
        Me.TableMenuItem.Text = "Table Menu Item"
        Me.FieldsMenuItem.Text = "Fields Menu Item"
        Me.QueryMenuItem.Text = "Query Menu Item"
        Me.OptionsMenuItem.Text = "Options Menu Item"
        Me.FiltersMenuItem.Text = "Filters Menu Item"
        Me.SearchMenuItem.Text = "Search Menu Item"
        Me.OrderMenuItem.Text = "Order Menu Item"
        Me.TotalsMenuItem.Text = "Totals Menu Item"
        Me.InsertMenuItem.Text = "Insert Menu Item"
        Me.RemoveMenuItem.Text = "Remove Menu Item"
        Me.InsertPanelMenuItem.Text = "Insert Panel Menu Item"
        Me.InsertAboveMenuItem.Text = "Insert Above Menu Item"
        Me.InsertBelowMenuItem.Text = "Insert Below Menu Item"
        Me.InsertMenuSectionItem.Text = "Insert Menu Section Item"
        Me.InsertHeaderMenuItem.Text = "Insert Header Menu Item"
        Me.InsertFooterMenuItem.Text = "Insert Footer Menu Item"
        Me.SetAppDefaultMenuItem.Text = "Set App Default Menu Item"
        Me.InsertPanelOnPageMenuItem.Text = "Insert Panel On Page Menu Item"
        Me.PanelWizardMenuItem.Text = "Panel Wizard Menu Item"
        Me.DisplayStyleMenuItem.Text = "Display Style Menu Item"
        Me.InitialValueMenuItem.Text = "Initial Value Menu Item"
        Me.DataBindingMenuItem.Text = "Data Binding Menu Item"
        Me.PropertiesQueryMenuItem.Text = "Properties Query Menu Item"
        Me.ComponentSecurityMenuItem.Text = "Component Security Menu Item"
        Me.SecurityMenuItem.Text = "Security Menu Item"
        Me.ApplicationSecurityMenuItem.Text = "Application Security Menu Item"
        Me.AttributesMenuItem.Text = "Attributes Menu Item"
        Me.RenameHeaderMenuItem.Text = "Rename Header Menu Item"
        Me.RenameMenuSectionItem.Text = "Rename Menu Section Item"
        Me.RenamePanelMenuItem.Text = "Rename Panel Menu Item"
        Me.RenameThirdPartyMenuItem.Text = "Rename Third Party Menu Item"
        Me.RenameFooterMenuItem.Text = "Rename Footer Menu Item"
        Me.LayoutBelowButton.Text = "Layout Below"
        Me.LayoutOnSideButton.Text = "Layout On Side"
        Me.LayoutSameRowButton.Text = "Layout Same Row"
        Me.LayoutAltRowButton.Text = "Layout Alt Row"
        Me.LayoutInColumnButton.Text = "Layout In Column"
        '
        'ProgressBarControl
        '
        Me.ProgressBarControl.Name = "ProgressBarControl"
        Me.ProgressBarControl.Location = New System.Drawing.Point(8, 162)
        Me.ProgressBarControl.Size = New System.Drawing.Size(320, 16)
        Me.ProgressBarControl.TabIndex = 3
        Me.Controls.Add(Me.ProgressBarControl)
        '
        'PreviewButton
        '
        Me.PreviewButton.Name = "PreviewButton"
        Me.PreviewButton.Location = New System.Drawing.Point(8, 184)
        Me.PreviewButton.Size = New System.Drawing.Size(90, 24)
        Me.PreviewButton.TabIndex = 4
        Me.PreviewButton.Text = "Preview"
        Me.Controls.Add(Me.PreviewButton)
        '
        'StopButton
        '
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Location = New System.Drawing.Point(8, 214)
        Me.StopButton.Size = New System.Drawing.Size(90, 24)
        Me.StopButton.TabIndex = 5
        Me.StopButton.Text = "Stop"
        Me.Controls.Add(Me.StopButton)
        '
        'MainPanel
        '
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Location = New System.Drawing.Point(8, 244)
        Me.MainPanel.Size = New System.Drawing.Size(320, 96)
        Me.MainPanel.TabIndex = 6
        Me.Controls.Add(Me.MainPanel)
        '
        'LeftPanel
        '
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Location = New System.Drawing.Point(8, 346)
        Me.LeftPanel.Size = New System.Drawing.Size(320, 96)
        Me.LeftPanel.TabIndex = 7
        Me.Controls.Add(Me.LeftPanel)
        '
        'DockingPanel
        '
        Me.DockingPanel.Name = "DockingPanel"
        Me.DockingPanel.Location = New System.Drawing.Point(8, 448)
        Me.DockingPanel.Size = New System.Drawing.Size(320, 96)
        Me.DockingPanel.TabIndex = 8
        Me.Controls.Add(Me.DockingPanel)
        '
        'ToolboxPanel
        '
        Me.ToolboxPanel.Name = "ToolboxPanel"
        Me.ToolboxPanel.Location = New System.Drawing.Point(8, 550)
        Me.ToolboxPanel.Size = New System.Drawing.Size(320, 96)
        Me.ToolboxPanel.TabIndex = 9
        Me.Controls.Add(Me.ToolboxPanel)
        '
        'BlockEditPanel
        '
        Me.BlockEditPanel.Name = "BlockEditPanel"
        Me.BlockEditPanel.Location = New System.Drawing.Point(8, 652)
        Me.BlockEditPanel.Size = New System.Drawing.Size(320, 96)
        Me.BlockEditPanel.TabIndex = 10
        Me.Controls.Add(Me.BlockEditPanel)
        '
        'PreviewPanel
        '
        Me.PreviewPanel.Name = "PreviewPanel"
        Me.PreviewPanel.Location = New System.Drawing.Point(8, 754)
        Me.PreviewPanel.Size = New System.Drawing.Size(320, 96)
        Me.PreviewPanel.TabIndex = 11
        Me.Controls.Add(Me.PreviewPanel)
        '
        'ToolStripPanelControl
        '
        Me.ToolStripPanelControl.Name = "ToolStripPanelControl"
        Me.ToolStripPanelControl.Location = New System.Drawing.Point(8, 856)
        Me.ToolStripPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.ToolStripPanelControl.TabIndex = 12
        Me.Controls.Add(Me.ToolStripPanelControl)
        '
        'TopControlPanel
        '
        Me.TopControlPanel.Name = "TopControlPanel"
        Me.TopControlPanel.Location = New System.Drawing.Point(8, 958)
        Me.TopControlPanel.Size = New System.Drawing.Size(320, 96)
        Me.TopControlPanel.TabIndex = 13
        Me.Controls.Add(Me.TopControlPanel)
        '
        'ButtonToolStrip
        '
        Me.ButtonToolStrip.Name = "ButtonToolStrip"
        Me.ButtonToolStrip.Location = New System.Drawing.Point(8, 1060)
        Me.ButtonToolStrip.Size = New System.Drawing.Size(320, 96)
        Me.ButtonToolStrip.TabIndex = 14
        Me.Controls.Add(Me.ButtonToolStrip)
        Me.EditButton.Text = "Edit"
        Me.LiveButton.Text = "Live"
        '
        'BlankPanel
        '
        Me.BlankPanel.Name = "BlankPanel"
        Me.BlankPanel.Location = New System.Drawing.Point(8, 1162)
        Me.BlankPanel.Size = New System.Drawing.Size(320, 96)
        Me.BlankPanel.TabIndex = 15
        Me.Controls.Add(Me.BlankPanel)
        '
        'BlankPanelLinkLabel
        '
        Me.BlankPanelLinkLabel.Name = "BlankPanelLinkLabel"
        Me.BlankPanelLinkLabel.Location = New System.Drawing.Point(8, 1264)
        Me.BlankPanelLinkLabel.Size = New System.Drawing.Size(320, 20)
        Me.BlankPanelLinkLabel.TabIndex = 16
        Me.BlankPanelLinkLabel.Text = "Blank Panel Link"
        Me.Controls.Add(Me.BlankPanelLinkLabel)
        '
        'PageConfiguratorControl
        '
        Me.PageTree = New Crownwood.DotNetMagic.Controls.TreeControl()
        Me.PageTree.Name = "PageTree"
        Me.PageTree.Location = New System.Drawing.Point(8, 1290)
        Me.PageTree.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.PageTree)
        Me.PreviewBrowser = New BrowserPanel()
        Me.PreviewBrowser.Name = "PreviewBrowser"
        Me.PreviewBrowser.Location = New System.Drawing.Point(8, 1392)
        Me.PreviewBrowser.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.PreviewBrowser)
        Me.BlockEditor = New PageDesignerPanel()
        Me.BlockEditor.Name = "BlockEditor"
        Me.BlockEditor.Location = New System.Drawing.Point(8, 1494)
        Me.BlockEditor.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.BlockEditor)
        Me.PreviewTitleBar = New Crownwood.DotNetMagic.Controls.TitleBar()
        Me.PreviewTitleBar.Name = "PreviewTitleBar"
        Me.PreviewTitleBar.Location = New System.Drawing.Point(8, 1596)
        Me.PreviewTitleBar.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.PreviewTitleBar)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "PageConfiguratorControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
