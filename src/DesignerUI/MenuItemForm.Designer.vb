Option Strict Off
Option Explicit On

Namespace DesignerUI
Partial Friend Class MenuItemForm
    Inherits System.Windows.Forms.Form

    Friend Components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents MenuNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RedirectUrlTextBox As System.Windows.Forms.TextBox
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MenuNameLabel As System.Windows.Forms.Label
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents UserFilesTree As Genghis.Windows.Forms.CustomStateTreeView
    Friend WithEvents FilesLabel As System.Windows.Forms.Label
    Friend WithEvents FileDescriptionLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.MenuNameTextBox = New System.Windows.Forms.TextBox()
        Me.RedirectUrlTextBox = New System.Windows.Forms.TextBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MenuNameLabel = New System.Windows.Forms.Label()
        Me.UrlLabel = New System.Windows.Forms.Label()
        Me.FilesLabel = New System.Windows.Forms.Label()
        Me.FileDescriptionLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'MenuNameTextBox
        '
        Me.MenuNameTextBox.Name = "MenuNameTextBox"
        Me.MenuNameTextBox.Location = New System.Drawing.Point(8, 8)
        Me.MenuNameTextBox.Size = New System.Drawing.Size(320, 20)
        Me.MenuNameTextBox.TabIndex = 0
        Me.Controls.Add(Me.MenuNameTextBox)
        '
        'RedirectUrlTextBox
        '
        Me.RedirectUrlTextBox.Name = "RedirectUrlTextBox"
        Me.RedirectUrlTextBox.Location = New System.Drawing.Point(8, 34)
        Me.RedirectUrlTextBox.Size = New System.Drawing.Size(320, 20)
        Me.RedirectUrlTextBox.TabIndex = 1
        Me.Controls.Add(Me.RedirectUrlTextBox)
        '
        'OkButton
        '
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(8, 60)
        Me.OkButton.Size = New System.Drawing.Size(90, 24)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "Ok"
        Me.Controls.Add(Me.OkButton)
        '
        'MenuNameLabel
        '
        Me.MenuNameLabel.Name = "MenuNameLabel"
        Me.MenuNameLabel.Location = New System.Drawing.Point(8, 90)
        Me.MenuNameLabel.Size = New System.Drawing.Size(320, 20)
        Me.MenuNameLabel.TabIndex = 3
        Me.MenuNameLabel.Text = "Menu Name"
        Me.Controls.Add(Me.MenuNameLabel)
        '
        'UrlLabel
        '
        Me.UrlLabel.Name = "UrlLabel"
        Me.UrlLabel.Location = New System.Drawing.Point(8, 116)
        Me.UrlLabel.Size = New System.Drawing.Size(320, 20)
        Me.UrlLabel.TabIndex = 4
        Me.UrlLabel.Text = "Url"
        Me.Controls.Add(Me.UrlLabel)
        '
        'FilesLabel
        '
        Me.FilesLabel.Name = "FilesLabel"
        Me.FilesLabel.Location = New System.Drawing.Point(8, 142)
        Me.FilesLabel.Size = New System.Drawing.Size(320, 20)
        Me.FilesLabel.TabIndex = 5
        Me.FilesLabel.Text = "Files"
        Me.Controls.Add(Me.FilesLabel)
        '
        'FileDescriptionLabel
        '
        Me.FileDescriptionLabel.Name = "FileDescriptionLabel"
        Me.FileDescriptionLabel.Location = New System.Drawing.Point(8, 168)
        Me.FileDescriptionLabel.Size = New System.Drawing.Size(320, 20)
        Me.FileDescriptionLabel.TabIndex = 6
        Me.FileDescriptionLabel.Text = "File Description"
        Me.Controls.Add(Me.FileDescriptionLabel)
        '
        'MenuItemForm
        '
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Location = New System.Drawing.Point(8, 194)
        Me.HelpButton.Size = New System.Drawing.Size(90, 24)
        Me.HelpButton.Text = "Help"
        Me.Controls.Add(Me.HelpButton)
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(8, 224)
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        Me.UserFilesTree = New Genghis.Windows.Forms.CustomStateTreeView()
        Me.UserFilesTree.Name = "UserFilesTree"
        Me.UserFilesTree.Location = New System.Drawing.Point(8, 254)
        Me.UserFilesTree.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.UserFilesTree)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 202)
        Me.Name = "MenuItemForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
