Namespace DesignerUI

Partial Class AddPanelSelectionStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ProEditionImageControl As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents TemplatesSelectionControl As System.Windows.Forms.Panel
    Friend WithEvents EnterpriseEditionImageControl As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
    Friend WithEvents SplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents ToggleTreeControl As System.Windows.Forms.Button
    Friend WithEvents TreePanelControl As System.Windows.Forms.Panel
    Friend WithEvents PanelCreationTreeControl As System.Windows.Forms.TreeView
    Friend WithEvents FreeEditionImageControl As GalvaVik.DesignerUI.InfoIconControl

#End Region


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        AddHandler PanelCreationTreeControl.AfterSelect, AddressOf PanelCreationTreeControl_AfterSelect
        LoadPanelDefinitions()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ProEditionImageControl = New GalvaVik.DesignerUI.InfoIconControl()
        Me.TemplatesSelectionControl = New System.Windows.Forms.Panel()
        Me.EnterpriseEditionImageControl = New GalvaVik.DesignerUI.InfoIconControl()
        Me.MainPanelControl = New System.Windows.Forms.Panel()
        Me.SplitterControl = New System.Windows.Forms.Splitter()
        Me.ToggleTreeControl = New System.Windows.Forms.Button()
        Me.TreePanelControl = New System.Windows.Forms.Panel()
        Me.PanelCreationTreeControl = New System.Windows.Forms.TreeView()
        Me.FreeEditionImageControl = New GalvaVik.DesignerUI.InfoIconControl()
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ProEditionImageControl
        '
        Me.ProEditionImageControl.Name = "ProEditionImageControl"
        Me.ProEditionImageControl.Location = New System.Drawing.Point(8, 8)
        Me.ProEditionImageControl.Size = New System.Drawing.Size(16, 16)
        Me.ProEditionImageControl.TabIndex = 0
        Me.Controls.Add(Me.ProEditionImageControl)
        '
        'TemplatesSelectionControl
        '
        Me.TemplatesSelectionControl.Name = "TemplatesSelectionControl"
        Me.TemplatesSelectionControl.Location = New System.Drawing.Point(8, 30)
        Me.TemplatesSelectionControl.Size = New System.Drawing.Size(320, 96)
        Me.TemplatesSelectionControl.TabIndex = 1
        Me.Controls.Add(Me.TemplatesSelectionControl)
        '
        'EnterpriseEditionImageControl
        '
        Me.EnterpriseEditionImageControl.Name = "EnterpriseEditionImageControl"
        Me.EnterpriseEditionImageControl.Location = New System.Drawing.Point(8, 132)
        Me.EnterpriseEditionImageControl.Size = New System.Drawing.Size(16, 16)
        Me.EnterpriseEditionImageControl.TabIndex = 2
        Me.Controls.Add(Me.EnterpriseEditionImageControl)
        '
        'MainPanelControl
        '
        Me.MainPanelControl.Name = "MainPanelControl"
        Me.MainPanelControl.Location = New System.Drawing.Point(8, 154)
        Me.MainPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.MainPanelControl.TabIndex = 3
        Me.Controls.Add(Me.MainPanelControl)
        '
        'SplitterControl
        '
        Me.SplitterControl.Name = "SplitterControl"
        Me.SplitterControl.Location = New System.Drawing.Point(8, 256)
        Me.SplitterControl.Size = New System.Drawing.Size(320, 3)
        Me.SplitterControl.TabIndex = 4
        Me.Controls.Add(Me.SplitterControl)
        '
        'ToggleTreeControl
        '
        Me.ToggleTreeControl.Name = "ToggleTreeControl"
        Me.ToggleTreeControl.Location = New System.Drawing.Point(8, 334)
        Me.ToggleTreeControl.Size = New System.Drawing.Size(110, 24)
        Me.ToggleTreeControl.TabIndex = 5
        Me.ToggleTreeControl.Text = "Show/Hide Tree"
        Me.Controls.Add(Me.ToggleTreeControl)
        '
        'TreePanelControl
        '
        Me.TreePanelControl.Name = "TreePanelControl"
        Me.TreePanelControl.Location = New System.Drawing.Point(8, 48)
        Me.TreePanelControl.Size = New System.Drawing.Size(560, 280)
        Me.TreePanelControl.TabIndex = 6
        Me.Controls.Add(Me.TreePanelControl)
        '
        'PanelCreationTreeControl
        '
        Me.PanelCreationTreeControl.Name = "PanelCreationTreeControl"
        Me.PanelCreationTreeControl.Location = New System.Drawing.Point(8, 397)
        Me.PanelCreationTreeControl.Size = New System.Drawing.Size(320, 96)
        Me.PanelCreationTreeControl.TabIndex = 7
        Me.PanelCreationTreeControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCreationTreeControl.HideSelection = False
        Me.TreePanelControl.Controls.Add(Me.PanelCreationTreeControl)
        '
        'FreeEditionImageControl
        '
        Me.FreeEditionImageControl.Name = "FreeEditionImageControl"
        Me.FreeEditionImageControl.Location = New System.Drawing.Point(8, 499)
        Me.FreeEditionImageControl.Size = New System.Drawing.Size(16, 16)
        Me.FreeEditionImageControl.TabIndex = 8
        Me.Controls.Add(Me.FreeEditionImageControl)
        '
        'AddPanelSelectionStep
        '
        ' The template and edition placeholders hold nothing of their own: the tree fills the step.
        Me.TemplatesSelectionControl.Visible = False
        Me.MainPanelControl.Visible = False
        Me.SplitterControl.Visible = False
        Me.ProEditionImageControl.Visible = False
        Me.EnterpriseEditionImageControl.Visible = False
        Me.FreeEditionImageControl.Visible = False
        Me.StepDescription = "Select the kind of panel to add to the page."
        Me.Size = New System.Drawing.Size(576, 366)
        Me.Name = "AddPanelSelectionStep"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
