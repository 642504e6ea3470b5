Imports System.ComponentModel

Namespace DesignerUI
    Partial Friend Class FilePropertiesControl2
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents ComponentBindingFilePanel As System.Windows.Forms.Panel
        Friend WithEvents FilenameLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateTextBox As System.Windows.Forms.TextBox
        Friend WithEvents BindButton As Genghis.Windows.Forms.ThemedButton
        Friend WithEvents FileTextBox As System.Windows.Forms.TextBox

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
            Me.ComponentBindingFilePanel = New System.Windows.Forms.Panel()
            Me.FilenameLabel = New System.Windows.Forms.Label()
            Me.ModifiedDateLabel = New System.Windows.Forms.Label()
            Me.ModifiedDateTextBox = New System.Windows.Forms.TextBox()
            Me.FileTextBox = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            '
            'ComponentBindingFilePanel
            '
            Me.ComponentBindingFilePanel.Name = "ComponentBindingFilePanel"
            Me.ComponentBindingFilePanel.Location = New System.Drawing.Point(8, 8)
            Me.ComponentBindingFilePanel.Size = New System.Drawing.Size(320, 96)
            Me.ComponentBindingFilePanel.TabIndex = 0
            Me.Controls.Add(Me.ComponentBindingFilePanel)
            '
            'FilenameLabel
            '
            Me.FilenameLabel.Name = "FilenameLabel"
            Me.FilenameLabel.Location = New System.Drawing.Point(8, 110)
            Me.FilenameLabel.Size = New System.Drawing.Size(320, 20)
            Me.FilenameLabel.TabIndex = 1
            Me.FilenameLabel.Text = "Filename"
            Me.Controls.Add(Me.FilenameLabel)
            '
            'ModifiedDateLabel
            '
            Me.ModifiedDateLabel.Name = "ModifiedDateLabel"
            Me.ModifiedDateLabel.Location = New System.Drawing.Point(8, 136)
            Me.ModifiedDateLabel.Size = New System.Drawing.Size(320, 20)
            Me.ModifiedDateLabel.TabIndex = 2
            Me.ModifiedDateLabel.Text = "Modified Date"
            Me.Controls.Add(Me.ModifiedDateLabel)
            '
            'ModifiedDateTextBox
            '
            Me.ModifiedDateTextBox.Name = "ModifiedDateTextBox"
            Me.ModifiedDateTextBox.Location = New System.Drawing.Point(8, 162)
            Me.ModifiedDateTextBox.Size = New System.Drawing.Size(320, 20)
            Me.ModifiedDateTextBox.TabIndex = 3
            Me.Controls.Add(Me.ModifiedDateTextBox)
            '
            'FileTextBox
            '
            Me.FileTextBox.Name = "FileTextBox"
            Me.FileTextBox.Location = New System.Drawing.Point(8, 188)
            Me.FileTextBox.Size = New System.Drawing.Size(320, 20)
            Me.FileTextBox.TabIndex = 4
            Me.Controls.Add(Me.FileTextBox)
            '
            'FilePropertiesControl2
            '
            Me.BindButton = New Genghis.Windows.Forms.ThemedButton()
            Me.BindButton.Name = "BindButton"
            Me.BindButton.Location = New System.Drawing.Point(8, 214)
            Me.BindButton.Size = New System.Drawing.Size(90, 24)
            Me.BindButton.Text = "Bind"
            Me.Controls.Add(Me.BindButton)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 222)
            Me.Name = "FilePropertiesControl2"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
