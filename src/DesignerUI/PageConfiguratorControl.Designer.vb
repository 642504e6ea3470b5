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

End Class
End Namespace
