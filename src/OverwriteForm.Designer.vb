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
        Me.ToDoLabel.Location = New System.Drawing.Point(8, 8)
        Me.ToDoLabel.Size = New System.Drawing.Size(320, 20)
        Me.ToDoLabel.TabIndex = 0
        Me.ToDoLabel.Text = "To Do"
        Me.Controls.Add(Me.ToDoLabel)
        '
        'FilesTextBox
        '
        Me.FilesTextBox.Name = "FilesTextBox"
        Me.FilesTextBox.Location = New System.Drawing.Point(8, 34)
        Me.FilesTextBox.Size = New System.Drawing.Size(320, 20)
        Me.FilesTextBox.TabIndex = 1
        Me.Controls.Add(Me.FilesTextBox)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Location = New System.Drawing.Point(8, 60)
        Me.ButtonPanel.Size = New System.Drawing.Size(320, 96)
        Me.ButtonPanel.TabIndex = 2
        Me.Controls.Add(Me.ButtonPanel)
        '
        'TextPanel
        '
        Me.TextPanel.Name = "TextPanel"
        Me.TextPanel.Location = New System.Drawing.Point(8, 162)
        Me.TextPanel.Size = New System.Drawing.Size(320, 96)
        Me.TextPanel.TabIndex = 3
        Me.Controls.Add(Me.TextPanel)
        '
        'WarningLabel
        '
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Location = New System.Drawing.Point(8, 264)
        Me.WarningLabel.Size = New System.Drawing.Size(320, 20)
        Me.WarningLabel.TabIndex = 4
        Me.WarningLabel.Text = "Warning"
        Me.Controls.Add(Me.WarningLabel)
        '
        'OverwriteYesButton
        '
        Me.OverwriteYesButton.Name = "OverwriteYesButton"
        Me.OverwriteYesButton.Location = New System.Drawing.Point(8, 290)
        Me.OverwriteYesButton.Size = New System.Drawing.Size(90, 24)
        Me.OverwriteYesButton.TabIndex = 5
        Me.OverwriteYesButton.Text = "Overwrite Yes"
        Me.Controls.Add(Me.OverwriteYesButton)
        '
        'NoButton
        '
        Me.NoButton.Name = "NoButton"
        Me.NoButton.Location = New System.Drawing.Point(8, 320)
        Me.NoButton.Size = New System.Drawing.Size(90, 24)
        Me.NoButton.TabIndex = 6
        Me.NoButton.Text = "No"
        Me.Controls.Add(Me.NoButton)
        '
        'CancelButton
        '
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(8, 350)
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.TabIndex = 7
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        '
        'OverwriteForm
        '
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 388)
        Me.Name = "OverwriteForm"
        Me.ResumeLayout(False)
    End Sub
End Class
