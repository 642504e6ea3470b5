Imports System.ComponentModel
Namespace DesignerUI
  Partial Class PageCreationForm
    Inherits PageCreationBaseStep

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProEditionImage As InfoIconControl
    Friend WithEvents TemplatesSelection As System.Windows.Forms.Panel
    Friend WithEvents EnterpriseEditionImage As InfoIconControl
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents TreeSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ToggleTreeButton As System.Windows.Forms.Button
    Friend WithEvents TreePanel As System.Windows.Forms.Panel
    Friend WithEvents PageCreationTree As System.Windows.Forms.TreeView
    Friend TreeImages As System.Windows.Forms.ImageList
    Friend WithEvents FreeEditionImage As InfoIconControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
        If Not (Me.components Is Nothing) Then
          Me.components.Dispose()
        End If
      End If
      MyBase.Dispose(disposing)
    End Sub



      'Required by the Windows Form Designer: creates the controls the class uses.
      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
          Me.components = New System.ComponentModel.Container()
          Me.ProEditionImage = New InfoIconControl()
          Me.TemplatesSelection = New System.Windows.Forms.Panel()
          Me.EnterpriseEditionImage = New InfoIconControl()
          Me.MainPanel = New System.Windows.Forms.Panel()
          Me.TreeSplitter = New System.Windows.Forms.Splitter()
          Me.ToggleTreeButton = New System.Windows.Forms.Button()
          Me.TreePanel = New System.Windows.Forms.Panel()
          Me.PageCreationTree = New System.Windows.Forms.TreeView()
          Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
          Me.FreeEditionImage = New InfoIconControl()
          Me.SuspendLayout()
          '
          'ProEditionImage
          '
          Me.ProEditionImage.Name = "ProEditionImage"
          Me.ProEditionImage.Location = New System.Drawing.Point(8, 8)
          Me.ProEditionImage.Size = New System.Drawing.Size(16, 16)
          Me.ProEditionImage.TabIndex = 0
          Me.Controls.Add(Me.ProEditionImage)
          '
          'TemplatesSelection
          '
          Me.TemplatesSelection.Name = "TemplatesSelection"
          Me.TemplatesSelection.Location = New System.Drawing.Point(8, 30)
          Me.TemplatesSelection.Size = New System.Drawing.Size(320, 96)
          Me.TemplatesSelection.TabIndex = 1
          Me.Controls.Add(Me.TemplatesSelection)
          '
          'EnterpriseEditionImage
          '
          Me.EnterpriseEditionImage.Name = "EnterpriseEditionImage"
          Me.EnterpriseEditionImage.Location = New System.Drawing.Point(8, 132)
          Me.EnterpriseEditionImage.Size = New System.Drawing.Size(16, 16)
          Me.EnterpriseEditionImage.TabIndex = 2
          Me.Controls.Add(Me.EnterpriseEditionImage)
          '
          'MainPanel
          '
          Me.MainPanel.Name = "MainPanel"
          Me.MainPanel.Location = New System.Drawing.Point(8, 154)
          Me.MainPanel.Size = New System.Drawing.Size(320, 96)
          Me.MainPanel.TabIndex = 3
          Me.Controls.Add(Me.MainPanel)
          '
          'TreeSplitter
          '
          Me.TreeSplitter.Name = "TreeSplitter"
          Me.TreeSplitter.Location = New System.Drawing.Point(8, 256)
          Me.TreeSplitter.Size = New System.Drawing.Size(320, 3)
          Me.TreeSplitter.TabIndex = 4
          Me.Controls.Add(Me.TreeSplitter)
          '
          'ToggleTreeButton
          '
          Me.ToggleTreeButton.Name = "ToggleTreeButton"
          Me.ToggleTreeButton.Location = New System.Drawing.Point(8, 334)
          Me.ToggleTreeButton.Size = New System.Drawing.Size(110, 24)
          Me.ToggleTreeButton.TabIndex = 5
          Me.ToggleTreeButton.Text = "Show/Hide Tree"
          Me.ToggleTreeButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
          Me.Controls.Add(Me.ToggleTreeButton)
          '
          'TreePanel
          '
          Me.TreePanel.Name = "TreePanel"
          Me.TreePanel.Location = New System.Drawing.Point(8, 48)
          Me.TreePanel.Size = New System.Drawing.Size(560, 280)
          Me.TreePanel.TabIndex = 6
          Me.TreePanel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
          Me.Controls.Add(Me.TreePanel)
          '
          'PageCreationTree
          '
          Me.PageCreationTree.Name = "PageCreationTree"
          Me.PageCreationTree.Location = New System.Drawing.Point(8, 397)
          Me.PageCreationTree.Size = New System.Drawing.Size(320, 96)
          Me.PageCreationTree.TabIndex = 7
          Me.PageCreationTree.Dock = System.Windows.Forms.DockStyle.Fill
          Me.PageCreationTree.HideSelection = False
          Me.TreePanel.Controls.Add(Me.PageCreationTree)
          '
          'FreeEditionImage
          '
          Me.FreeEditionImage.Name = "FreeEditionImage"
          Me.FreeEditionImage.Location = New System.Drawing.Point(8, 499)
          Me.FreeEditionImage.Size = New System.Drawing.Size(16, 16)
          Me.FreeEditionImage.TabIndex = 8
          Me.Controls.Add(Me.FreeEditionImage)
          '
          'PageCreationForm
          '
          ' The template and edition placeholders hold nothing of their own: the tree fills the step.
          Me.TemplatesSelection.Visible = False
          Me.MainPanel.Visible = False
          Me.TreeSplitter.Visible = False
          Me.ProEditionImage.Visible = False
          Me.EnterpriseEditionImage.Visible = False
          Me.FreeEditionImage.Visible = False
          Me.StepDescription = "Select the kind of page to create."
          Me.Size = New System.Drawing.Size(576, 366)
          Me.Name = "PageCreationForm"
          Me.ResumeLayout(False)
      End Sub
  End Class
End Namespace
