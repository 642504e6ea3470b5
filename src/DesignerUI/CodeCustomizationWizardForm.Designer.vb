Option Strict On
Option Explicit On

Namespace DesignerUI
Partial Friend Class CodeCustomizationWizardForm
    Inherits CodeEditorStep

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TreePanelControl As System.Windows.Forms.Panel
    Friend WithEvents CustomizationTreeControl As System.Windows.Forms.TreeView
    Friend WithEvents DescriptionPanelControl As System.Windows.Forms.Panel
    Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
    Friend WithEvents InfoTabsControl As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents PrintButtonControl As System.Windows.Forms.Button
    Friend WithEvents HelpToolTipControl As System.Windows.Forms.ToolTip
    Friend WithEvents ToggleTreeButtonControl As System.Windows.Forms.Button
#End Region
    Friend WithEvents ShowAllButtonControl As System.Windows.Forms.Button
    Friend WithEvents PreviewTabControl As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents DescriptionTabControl As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents TreeSplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents SelectionStepEditorControl As ActiproSoftware.SyntaxEditor.SyntaxEditor

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TreePanelControl = New System.Windows.Forms.Panel()
        Me.CustomizationTreeControl = New System.Windows.Forms.TreeView()
        Me.DescriptionPanelControl = New System.Windows.Forms.Panel()
        Me.MainPanelControl = New System.Windows.Forms.Panel()
        Me.InfoTabsControl = New Crownwood.DotNetMagic.Controls.TabControl()
        Me.PrintButtonControl = New System.Windows.Forms.Button()
        Me.HelpToolTipControl = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToggleTreeButtonControl = New System.Windows.Forms.Button()
        Me.ShowAllButtonControl = New System.Windows.Forms.Button()
        Me.PreviewTabControl = New Crownwood.DotNetMagic.Controls.TabPage()
        Me.DescriptionTabControl = New Crownwood.DotNetMagic.Controls.TabPage()
        Me.TreeSplitterControl = New System.Windows.Forms.Splitter()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.TreeImages = New ImageList(Me.components)
        Me.SuspendLayout()
        '
        'TreePanelControl
        '
        Me.TreePanelControl.Name = "TreePanelControl"
        Me.TreePanelControl.Location = New System.Drawing.Point(8, 8)
        Me.TreePanelControl.Size = New System.Drawing.Size(320, 96)
        Me.TreePanelControl.TabIndex = 0
        Me.Controls.Add(Me.TreePanelControl)
        '
        'CustomizationTreeControl
        '
        Me.CustomizationTreeControl.Name = "CustomizationTreeControl"
        Me.CustomizationTreeControl.Location = New System.Drawing.Point(8, 110)
        Me.CustomizationTreeControl.Size = New System.Drawing.Size(320, 96)
        Me.CustomizationTreeControl.TabIndex = 1
        Me.Controls.Add(Me.CustomizationTreeControl)
        '
        'DescriptionPanelControl
        '
        Me.DescriptionPanelControl.Name = "DescriptionPanelControl"
        Me.DescriptionPanelControl.Location = New System.Drawing.Point(8, 212)
        Me.DescriptionPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.DescriptionPanelControl.TabIndex = 2
        Me.Controls.Add(Me.DescriptionPanelControl)
        '
        'MainPanelControl
        '
        Me.MainPanelControl.Name = "MainPanelControl"
        Me.MainPanelControl.Location = New System.Drawing.Point(8, 314)
        Me.MainPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.MainPanelControl.TabIndex = 3
        Me.Controls.Add(Me.MainPanelControl)
        '
        'InfoTabsControl
        '
        Me.InfoTabsControl.Name = "InfoTabsControl"
        Me.InfoTabsControl.Location = New System.Drawing.Point(8, 416)
        Me.InfoTabsControl.Size = New System.Drawing.Size(320, 96)
        Me.InfoTabsControl.TabIndex = 4
        Me.Controls.Add(Me.InfoTabsControl)
        '
        'PrintButtonControl
        '
        Me.PrintButtonControl.Name = "PrintButtonControl"
        Me.PrintButtonControl.Location = New System.Drawing.Point(8, 518)
        Me.PrintButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.PrintButtonControl.TabIndex = 5
        Me.PrintButtonControl.Text = "Print Button"
        Me.Controls.Add(Me.PrintButtonControl)
        '
        'ToggleTreeButtonControl
        '
        Me.ToggleTreeButtonControl.Name = "ToggleTreeButtonControl"
        Me.ToggleTreeButtonControl.Location = New System.Drawing.Point(8, 548)
        Me.ToggleTreeButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.ToggleTreeButtonControl.TabIndex = 6
        Me.ToggleTreeButtonControl.Text = "Toggle Tree Button"
        Me.Controls.Add(Me.ToggleTreeButtonControl)
        '
        'ShowAllButtonControl
        '
        Me.ShowAllButtonControl.Name = "ShowAllButtonControl"
        Me.ShowAllButtonControl.Location = New System.Drawing.Point(8, 578)
        Me.ShowAllButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.ShowAllButtonControl.TabIndex = 7
        Me.ShowAllButtonControl.Text = "Show All Button"
        Me.Controls.Add(Me.ShowAllButtonControl)
        '
        'PreviewTabControl
        '
        Me.PreviewTabControl.Name = "PreviewTabControl"
        Me.PreviewTabControl.Text = "Preview Tab"
        Me.InfoTabsControl.Controls.Add(Me.PreviewTabControl)
        '
        'DescriptionTabControl
        '
        Me.DescriptionTabControl.Name = "DescriptionTabControl"
        Me.DescriptionTabControl.Text = "Description Tab"
        Me.InfoTabsControl.Controls.Add(Me.DescriptionTabControl)
        '
        'TreeSplitterControl
        '
        Me.TreeSplitterControl.Name = "TreeSplitterControl"
        Me.TreeSplitterControl.Location = New System.Drawing.Point(8, 608)
        Me.TreeSplitterControl.Size = New System.Drawing.Size(320, 3)
        Me.TreeSplitterControl.TabIndex = 8
        Me.Controls.Add(Me.TreeSplitterControl)
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Location = New System.Drawing.Point(8, 617)
        Me.StatusLabel.Size = New System.Drawing.Size(320, 20)
        Me.StatusLabel.TabIndex = 9
        Me.StatusLabel.Text = "Status"
        Me.Controls.Add(Me.StatusLabel)
        '
        'CodeCustomizationWizardForm
        '
        Me.SelectionStepEditorControl = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.SelectionStepEditorControl.Name = "SelectionStepEditorControl"
        Me.SelectionStepEditorControl.Location = New System.Drawing.Point(8, 643)
        Me.SelectionStepEditorControl.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.SelectionStepEditorControl)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "CodeCustomizationWizardForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
