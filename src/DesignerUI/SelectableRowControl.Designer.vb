Namespace DesignerUI
Partial Friend Class SelectableRowControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents PageNameLabel As System.Windows.Forms.Label
    Friend WithEvents RowToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents RowSelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents RowSelectionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MenuNameLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.PageNameLabel = New System.Windows.Forms.Label()
        Me.RowToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.RowSelectionPanel = New System.Windows.Forms.Panel()
        Me.RowSelectionCheckBox = New System.Windows.Forms.CheckBox()
        Me.MenuNameLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ContentPanel
        '
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Location = New System.Drawing.Point(8, 8)
        Me.ContentPanel.Size = New System.Drawing.Size(320, 96)
        Me.ContentPanel.TabIndex = 0
        Me.Controls.Add(Me.ContentPanel)
        '
        'PageNameLabel
        '
        Me.PageNameLabel.Name = "PageNameLabel"
        Me.PageNameLabel.Location = New System.Drawing.Point(8, 110)
        Me.PageNameLabel.Size = New System.Drawing.Size(320, 20)
        Me.PageNameLabel.TabIndex = 1
        Me.PageNameLabel.Text = "Page Name"
        Me.Controls.Add(Me.PageNameLabel)
        '
        'RowSelectionPanel
        '
        Me.RowSelectionPanel.Name = "RowSelectionPanel"
        Me.RowSelectionPanel.Location = New System.Drawing.Point(8, 136)
        Me.RowSelectionPanel.Size = New System.Drawing.Size(320, 96)
        Me.RowSelectionPanel.TabIndex = 2
        Me.Controls.Add(Me.RowSelectionPanel)
        '
        'RowSelectionCheckBox
        '
        Me.RowSelectionCheckBox.Name = "RowSelectionCheckBox"
        Me.RowSelectionCheckBox.Location = New System.Drawing.Point(8, 238)
        Me.RowSelectionCheckBox.Size = New System.Drawing.Size(320, 20)
        Me.RowSelectionCheckBox.TabIndex = 3
        Me.RowSelectionCheckBox.Text = "Row Selection"
        Me.Controls.Add(Me.RowSelectionCheckBox)
        '
        'MenuNameLabel
        '
        Me.MenuNameLabel.Name = "MenuNameLabel"
        Me.MenuNameLabel.Location = New System.Drawing.Point(8, 264)
        Me.MenuNameLabel.Size = New System.Drawing.Size(320, 20)
        Me.MenuNameLabel.TabIndex = 4
        Me.MenuNameLabel.Text = "Menu Name"
        Me.Controls.Add(Me.MenuNameLabel)
        '
        'SelectableRowControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 298)
        Me.Name = "SelectableRowControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
