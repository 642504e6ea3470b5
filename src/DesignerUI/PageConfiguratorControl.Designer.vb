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
        Me.CodeMenuItem.Text = "Code Menu Item"
        Me.DocsMenuItem.Text = "Docs Menu Item"
        Me.ConfigureControlsMenuItem.Text = "Configure Controls..."
        Me.PropertiesMenuItem.Text = "Properties Menu Item"
        Me.DeleteMenuItem.Text = "Delete Menu Item"
        Me.DeletePanelMenuItem.Text = "Delete Panel Menu Item"
        Me.LayoutMenuItem.Text = "Layout Menu Item"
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
        Me.PanelWizardMenuItem.Text = "Panel Wizard..."
        Me.DisplayStyleMenuItem.Text = "Display Style..."
        Me.InitialValueMenuItem.Text = "Initial Value..."
        Me.DataBindingMenuItem.Text = "Data Binding..."
        Me.PropertiesQueryMenuItem.Text = "Properties Query Menu Item"
        Me.ComponentSecurityMenuItem.Text = "Component Security Menu Item"
        Me.SecurityMenuItem.Text = "Security..."
        Me.ApplicationSecurityMenuItem.Text = "Application Security..."
        Me.AttributesMenuItem.Text = "Attributes..."
        Me.RenameHeaderMenuItem.Text = "Rename Header Menu Item"
        Me.RenameMenuSectionItem.Text = "Rename Menu Section Item"
        Me.RenamePanelMenuItem.Text = "Rename Panel Menu Item"
        Me.RenameThirdPartyMenuItem.Text = "Rename Third Party Menu Item"
        Me.RenameFooterMenuItem.Text = "Rename Footer Menu Item"
        Me.ControlContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PanelWizardMenuItem, Me.ConfigureControlsMenuItem, Me.DisplayStyleMenuItem, Me.InitialValueMenuItem, Me.DataBindingMenuItem, Me.AttributesMenuItem, Me.SecurityMenuItem, Me.ApplicationSecurityMenuItem})
        Me.PageContextMenu.Items.Add("Page Styles...", Nothing, AddressOf Me.OnPageStylesClick)
        Me.LayoutBelowButton.Text = "Layout Below"
        Me.LayoutOnSideButton.Text = "Layout On Side"
        Me.LayoutSameRowButton.Text = "Layout Same Row"
        Me.LayoutAltRowButton.Text = "Layout Alt Row"
        Me.LayoutInColumnButton.Text = "Layout In Column"
        Me.PageTree = New Crownwood.DotNetMagic.Controls.TreeControl()
        Me.PreviewBrowser = New BrowserPanel()
        Me.BlockEditor = New PageDesignerPanel()
        Me.PreviewTitleBar = New Crownwood.DotNetMagic.Controls.TitleBar()
        '
        'TopControlPanel: the Design Mode / Live Preview buttons above the page
        '
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Text = "Design Mode"
        Me.EditButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LiveButton.Name = "LiveButton"
        Me.LiveButton.Text = "Live Preview"
        Me.LiveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ButtonToolStrip.Name = "ButtonToolStrip"
        Me.ButtonToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ButtonToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditButton, Me.ToolbarSeparator, Me.LiveButton})
        Me.TopControlPanel.Name = "TopControlPanel"
        Me.TopControlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopControlPanel.Height = 27
        Me.TopControlPanel.Controls.Add(Me.ButtonToolStrip)
        '
        'BlockEditPanel (Design Mode: the page editor) and PreviewPanel (Live Preview: the address
        'and the browser), one shown at a time in DockingPanel
        '
        Me.BlockEditPanel.Name = "BlockEditPanel"
        Me.BlockEditPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UrlLabel.Name = "UrlLabel"
        Me.UrlLabel.Text = "Address"
        Me.UrlLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.UrlLabel.Width = 56
        Me.UrlLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.UrlTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewButton.Name = "PreviewButton"
        Me.PreviewButton.Text = "Go"
        Me.PreviewButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.PreviewButton.Width = 48
        Me.ToolStripPanelControl.Name = "ToolStripPanelControl"
        Me.ToolStripPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripPanelControl.Height = 24
        Me.ToolStripPanelControl.Controls.Add(Me.UrlTextBox)
        Me.ToolStripPanelControl.Controls.Add(Me.PreviewButton)
        Me.ToolStripPanelControl.Controls.Add(Me.UrlLabel)
        Me.PreviewBrowser.Name = "PreviewBrowser"
        Me.PreviewBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewPanel.Name = "PreviewPanel"
        Me.PreviewPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewPanel.Visible = False
        Me.PreviewPanel.Controls.Add(Me.PreviewBrowser)
        Me.PreviewPanel.Controls.Add(Me.ToolStripPanelControl)
        Me.DockingPanel.Name = "DockingPanel"
        Me.DockingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockingPanel.Controls.Add(Me.BlockEditPanel)
        Me.DockingPanel.Controls.Add(Me.PreviewPanel)
        '
        'MainPanel: the Page Panels pane (the page's panels, View > Page Panels) beside the page
        '
        Me.PageTree.Name = "PageTree"
        Me.PageTree.HideSelection = False
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Controls.Add(Me.DockingPanel)
        Me.DockManager = New Crownwood.DotNetMagic.Docking.DockingManager(Me.MainPanel)
        Me.ConfigurerContent = Me.DockManager.AddContent(New Crownwood.DotNetMagic.Docking.Content(Me.PageTree, "Page Panels"), System.Windows.Forms.DockStyle.Left, 200)
        '
        'PageConfiguratorControl
        '
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.TopControlPanel)
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "PageConfiguratorControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
