Namespace DesignerUI
Partial Class RedirectUrlDialog
    Inherits BaseForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents RedirectParamsLabel As System.Windows.Forms.Label
    Friend WithEvents RedirectUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AspxPageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RedirectUrlLabel As System.Windows.Forms.Label
    Friend WithEvents EditParameterButton As System.Windows.Forms.Button
    Friend WithEvents AddParameterButton As System.Windows.Forms.Button
    Friend WithEvents UrlOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents RedirectHelpPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ParameterListBox As System.Windows.Forms.ListBox
    Friend WithEvents DeleteParameterButton As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RedirectParamsLabel = New System.Windows.Forms.Label()
        Me.RedirectUrlTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.AspxPageDialog = New System.Windows.Forms.OpenFileDialog()
        Me.RedirectUrlLabel = New System.Windows.Forms.Label()
        Me.EditParameterButton = New System.Windows.Forms.Button()
        Me.AddParameterButton = New System.Windows.Forms.Button()
        Me.UrlOptionsPanel = New System.Windows.Forms.Panel()
        Me.RedirectHelpPictureBox = New System.Windows.Forms.PictureBox()
        Me.ParameterListBox = New System.Windows.Forms.ListBox()
        Me.DeleteParameterButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RedirectParamsLabel
        '
        Me.RedirectParamsLabel.Name = "RedirectParamsLabel"
        Me.RedirectParamsLabel.Location = New System.Drawing.Point(8, 8)
        Me.RedirectParamsLabel.Size = New System.Drawing.Size(320, 20)
        Me.RedirectParamsLabel.TabIndex = 0
        Me.RedirectParamsLabel.Text = "Redirect Params"
        Me.Controls.Add(Me.RedirectParamsLabel)
        '
        'RedirectUrlTextBox
        '
        Me.RedirectUrlTextBox.Name = "RedirectUrlTextBox"
        Me.RedirectUrlTextBox.Location = New System.Drawing.Point(8, 34)
        Me.RedirectUrlTextBox.Size = New System.Drawing.Size(320, 20)
        Me.RedirectUrlTextBox.TabIndex = 1
        Me.Controls.Add(Me.RedirectUrlTextBox)
        '
        'BrowseButton
        '
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Location = New System.Drawing.Point(8, 60)
        Me.BrowseButton.Size = New System.Drawing.Size(90, 24)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "Browse"
        Me.Controls.Add(Me.BrowseButton)
        '
        'RedirectUrlLabel
        '
        Me.RedirectUrlLabel.Name = "RedirectUrlLabel"
        Me.RedirectUrlLabel.Location = New System.Drawing.Point(8, 90)
        Me.RedirectUrlLabel.Size = New System.Drawing.Size(320, 20)
        Me.RedirectUrlLabel.TabIndex = 3
        Me.RedirectUrlLabel.Text = "Redirect Url"
        Me.Controls.Add(Me.RedirectUrlLabel)
        '
        'EditParameterButton
        '
        Me.EditParameterButton.Name = "EditParameterButton"
        Me.EditParameterButton.Location = New System.Drawing.Point(8, 116)
        Me.EditParameterButton.Size = New System.Drawing.Size(90, 24)
        Me.EditParameterButton.TabIndex = 4
        Me.EditParameterButton.Text = "Edit Parameter"
        Me.Controls.Add(Me.EditParameterButton)
        '
        'AddParameterButton
        '
        Me.AddParameterButton.Name = "AddParameterButton"
        Me.AddParameterButton.Location = New System.Drawing.Point(8, 146)
        Me.AddParameterButton.Size = New System.Drawing.Size(90, 24)
        Me.AddParameterButton.TabIndex = 5
        Me.AddParameterButton.Text = "Add Parameter"
        Me.Controls.Add(Me.AddParameterButton)
        '
        'UrlOptionsPanel
        '
        Me.UrlOptionsPanel.Name = "UrlOptionsPanel"
        Me.UrlOptionsPanel.Location = New System.Drawing.Point(8, 176)
        Me.UrlOptionsPanel.Size = New System.Drawing.Size(320, 96)
        Me.UrlOptionsPanel.TabIndex = 6
        Me.Controls.Add(Me.UrlOptionsPanel)
        '
        'RedirectHelpPictureBox
        '
        Me.RedirectHelpPictureBox.Name = "RedirectHelpPictureBox"
        Me.RedirectHelpPictureBox.Location = New System.Drawing.Point(8, 278)
        Me.RedirectHelpPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.RedirectHelpPictureBox.TabIndex = 7
        Me.Controls.Add(Me.RedirectHelpPictureBox)
        '
        'ParameterListBox
        '
        Me.ParameterListBox.Name = "ParameterListBox"
        Me.ParameterListBox.Location = New System.Drawing.Point(8, 300)
        Me.ParameterListBox.Size = New System.Drawing.Size(320, 96)
        Me.ParameterListBox.TabIndex = 8
        Me.Controls.Add(Me.ParameterListBox)
        '
        'DeleteParameterButton
        '
        Me.DeleteParameterButton.Name = "DeleteParameterButton"
        Me.DeleteParameterButton.Location = New System.Drawing.Point(8, 402)
        Me.DeleteParameterButton.Size = New System.Drawing.Size(90, 24)
        Me.DeleteParameterButton.TabIndex = 9
        Me.DeleteParameterButton.Text = "Delete Parameter"
        Me.Controls.Add(Me.DeleteParameterButton)
        '
        'RedirectUrlDialog
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 440)
        Me.Name = "RedirectUrlDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
