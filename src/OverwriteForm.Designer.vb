Partial Class OverwriteForm
  Inherits System.Windows.Forms.Form

  'Required by the Windows Form Designer
  Friend WithEvents ToDoLabel As System.Windows.Forms.Label
  Friend WithEvents FilesTextBox As System.Windows.Forms.TextBox
  Friend WithEvents ButtonPanel As System.Windows.Forms.Panel


  'Required by the Windows Form Designer
  Friend _components As System.ComponentModel.IContainer
  Friend WithEvents TextPanel As System.Windows.Forms.Panel
  Friend WithEvents WarningLabel As System.Windows.Forms.Label
  Friend WithEvents OverwriteYesButton As System.Windows.Forms.Button
  Friend WithEvents NoButton As System.Windows.Forms.Button
  Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso _components IsNot Nothing Then
        _components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.ToDoLabel = New System.Windows.Forms.Label()
        Me.FilesTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.TextPanel = New System.Windows.Forms.Panel()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.OverwriteYesButton = New System.Windows.Forms.Button()
        Me.NoButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ToDoLabel
        '
        Me.ToDoLabel.Name = "ToDoLabel"
        Me.ToDoLabel.Location = New System.Drawing.Point(12, 12)
        Me.ToDoLabel.Size = New System.Drawing.Size(436, 34)
        Me.ToDoLabel.TabIndex = 0
        Me.ToDoLabel.Text = ""
        Me.Controls.Add(Me.ToDoLabel)
        '
        'FilesTextBox
        '
        Me.FilesTextBox.Name = "FilesTextBox"
        Me.FilesTextBox.Location = New System.Drawing.Point(12, 50)
        Me.FilesTextBox.Size = New System.Drawing.Size(436, 120)
        Me.FilesTextBox.WordWrap = False
        Me.FilesTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.FilesTextBox.ReadOnly = True
        Me.FilesTextBox.Multiline = True
        Me.FilesTextBox.TabIndex = 1
        Me.Controls.Add(Me.FilesTextBox)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 0)
        Me.ButtonPanel.Size = New System.Drawing.Size(0, 0)
        Me.ButtonPanel.Visible = False
        Me.ButtonPanel.TabIndex = 2
        Me.Controls.Add(Me.ButtonPanel)
        '
        'TextPanel
        '
        Me.TextPanel.Name = "TextPanel"
        Me.TextPanel.Location = New System.Drawing.Point(0, 0)
        Me.TextPanel.Size = New System.Drawing.Size(0, 0)
        Me.TextPanel.Visible = False
        Me.TextPanel.TabIndex = 3
        Me.Controls.Add(Me.TextPanel)
        '
        'WarningLabel
        '
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Location = New System.Drawing.Point(12, 178)
        Me.WarningLabel.Size = New System.Drawing.Size(436, 34)
        Me.WarningLabel.TabIndex = 4
        Me.WarningLabel.Text = ""
        Me.Controls.Add(Me.WarningLabel)
        '
        'OverwriteYesButton
        '
        Me.OverwriteYesButton.Name = "OverwriteYesButton"
        Me.OverwriteYesButton.Location = New System.Drawing.Point(211, 222)
        Me.OverwriteYesButton.Size = New System.Drawing.Size(75, 24)
        Me.OverwriteYesButton.TabIndex = 5
        Me.OverwriteYesButton.Text = "Overwrite"
        Me.Controls.Add(Me.OverwriteYesButton)
        '
        'NoButton
        '
        Me.NoButton.Name = "NoButton"
        Me.NoButton.Location = New System.Drawing.Point(292, 222)
        Me.NoButton.Size = New System.Drawing.Size(75, 24)
        Me.NoButton.TabIndex = 6
        Me.NoButton.Text = "No"
        Me.Controls.Add(Me.NoButton)
        '
        'CancelButton
        '
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(373, 222)
        Me.CancelButton.Size = New System.Drawing.Size(75, 24)
        Me.CancelButton.TabIndex = 7
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        '
        'OverwriteForm
        '
        Me.ClientSize = New System.Drawing.Size(460, 258)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "OverwriteForm"
        Me.Text = "Overwrite Read-Only Files?"
        Me.ResumeLayout(False)
    End Sub
End Class
