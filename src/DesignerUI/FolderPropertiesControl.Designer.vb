Imports System.ComponentModel

Namespace DesignerUI
    Partial Friend Class FolderPropertiesControl
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents FolderPropertiesPanel As System.Windows.Forms.Panel
        Friend WithEvents DirectoryLabel As System.Windows.Forms.Label
        Friend WithEvents CreatedDateLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateLabel As System.Windows.Forms.Label
        Friend WithEvents DirectoryTextBox As System.Windows.Forms.TextBox
        Friend WithEvents CreatedDateTextBox As System.Windows.Forms.TextBox
        Friend WithEvents ModifiedDateTextBox As System.Windows.Forms.TextBox

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.FolderPropertiesPanel = New System.Windows.Forms.Panel()
            Me.DirectoryLabel = New System.Windows.Forms.Label()
            Me.CreatedDateLabel = New System.Windows.Forms.Label()
            Me.ModifiedDateLabel = New System.Windows.Forms.Label()
            Me.DirectoryTextBox = New System.Windows.Forms.TextBox()
            Me.CreatedDateTextBox = New System.Windows.Forms.TextBox()
            Me.ModifiedDateTextBox = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            '
            'FolderPropertiesPanel
            '
            Me.FolderPropertiesPanel.Name = "FolderPropertiesPanel"
            Me.FolderPropertiesPanel.Location = New System.Drawing.Point(8, 8)
            Me.FolderPropertiesPanel.Size = New System.Drawing.Size(320, 96)
            Me.FolderPropertiesPanel.TabIndex = 0
            Me.Controls.Add(Me.FolderPropertiesPanel)
            '
            'DirectoryLabel
            '
            Me.DirectoryLabel.Name = "DirectoryLabel"
            Me.DirectoryLabel.Location = New System.Drawing.Point(8, 110)
            Me.DirectoryLabel.Size = New System.Drawing.Size(320, 20)
            Me.DirectoryLabel.TabIndex = 1
            Me.DirectoryLabel.Text = "Directory"
            Me.Controls.Add(Me.DirectoryLabel)
            '
            'CreatedDateLabel
            '
            Me.CreatedDateLabel.Name = "CreatedDateLabel"
            Me.CreatedDateLabel.Location = New System.Drawing.Point(8, 136)
            Me.CreatedDateLabel.Size = New System.Drawing.Size(320, 20)
            Me.CreatedDateLabel.TabIndex = 2
            Me.CreatedDateLabel.Text = "Created Date"
            Me.Controls.Add(Me.CreatedDateLabel)
            '
            'ModifiedDateLabel
            '
            Me.ModifiedDateLabel.Name = "ModifiedDateLabel"
            Me.ModifiedDateLabel.Location = New System.Drawing.Point(8, 162)
            Me.ModifiedDateLabel.Size = New System.Drawing.Size(320, 20)
            Me.ModifiedDateLabel.TabIndex = 3
            Me.ModifiedDateLabel.Text = "Modified Date"
            Me.Controls.Add(Me.ModifiedDateLabel)
            '
            'DirectoryTextBox
            '
            Me.DirectoryTextBox.Name = "DirectoryTextBox"
            Me.DirectoryTextBox.Location = New System.Drawing.Point(8, 188)
            Me.DirectoryTextBox.Size = New System.Drawing.Size(320, 20)
            Me.DirectoryTextBox.TabIndex = 4
            Me.Controls.Add(Me.DirectoryTextBox)
            '
            'CreatedDateTextBox
            '
            Me.CreatedDateTextBox.Name = "CreatedDateTextBox"
            Me.CreatedDateTextBox.Location = New System.Drawing.Point(8, 214)
            Me.CreatedDateTextBox.Size = New System.Drawing.Size(320, 20)
            Me.CreatedDateTextBox.TabIndex = 5
            Me.Controls.Add(Me.CreatedDateTextBox)
            '
            'ModifiedDateTextBox
            '
            Me.ModifiedDateTextBox.Name = "ModifiedDateTextBox"
            Me.ModifiedDateTextBox.Location = New System.Drawing.Point(8, 240)
            Me.ModifiedDateTextBox.Size = New System.Drawing.Size(320, 20)
            Me.ModifiedDateTextBox.TabIndex = 6
            Me.Controls.Add(Me.ModifiedDateTextBox)
            '
            'FolderPropertiesControl
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 274)
            Me.Name = "FolderPropertiesControl"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
