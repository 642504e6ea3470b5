Namespace Designer
Partial Friend Class BuildProgressForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents cancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressMessageLabel As System.Windows.Forms.Label
    Friend WithEvents TestConfigurationButton As System.Windows.Forms.Button
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorsOrWarningsButton As System.Windows.Forms.Button
    Friend WithEvents YesButton As System.Windows.Forms.Button
    Friend WithEvents TroubleshootLabel As System.Windows.Forms.Label
    Friend WithEvents TroubleShootGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ErrorsOrWarningsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HtmlLayoutTextLabel As System.Windows.Forms.Label
    Friend WithEvents AspxTextLabel As System.Windows.Forms.Label
    Friend WithEvents CodeFileTextLabel As System.Windows.Forms.Label
    Friend WithEvents StoreProcedureTextLabel As System.Windows.Forms.Label
    Friend WithEvents HtmlLayoutCountLabel As System.Windows.Forms.Label
    Friend WithEvents AspxCountLabel As System.Windows.Forms.Label
    Friend WithEvents CodeFileCountLabel As System.Windows.Forms.Label
    Friend WithEvents StoreProcedureCountLabel As System.Windows.Forms.Label
    Friend WithEvents AutoCloseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BuildSuccessPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FirstTimeRunLabel As System.Windows.Forms.Label


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.ProgressMessageLabel = New System.Windows.Forms.Label()
        Me.TestConfigurationButton = New System.Windows.Forms.Button()
        Me.ErrorMessageLabel = New System.Windows.Forms.Label()
        Me.ErrorsOrWarningsButton = New System.Windows.Forms.Button()
        Me.YesButton = New System.Windows.Forms.Button()
        Me.TroubleshootLabel = New System.Windows.Forms.Label()
        Me.TroubleShootGroupBox = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ErrorsOrWarningsGroupBox = New System.Windows.Forms.GroupBox()
        Me.HtmlLayoutTextLabel = New System.Windows.Forms.Label()
        Me.AspxTextLabel = New System.Windows.Forms.Label()
        Me.CodeFileTextLabel = New System.Windows.Forms.Label()
        Me.StoreProcedureTextLabel = New System.Windows.Forms.Label()
        Me.HtmlLayoutCountLabel = New System.Windows.Forms.Label()
        Me.AspxCountLabel = New System.Windows.Forms.Label()
        Me.CodeFileCountLabel = New System.Windows.Forms.Label()
        Me.StoreProcedureCountLabel = New System.Windows.Forms.Label()
        Me.AutoCloseCheckBox = New System.Windows.Forms.CheckBox()
        Me.BuildSuccessPictureBox = New System.Windows.Forms.PictureBox()
        Me.FirstTimeRunLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ProgressMessageLabel
        '
        Me.ProgressMessageLabel.Name = "ProgressMessageLabel"
        Me.ProgressMessageLabel.Location = New System.Drawing.Point(12, 12)
        Me.ProgressMessageLabel.Size = New System.Drawing.Size(416, 34)
        Me.ProgressMessageLabel.TabIndex = 0
        Me.ProgressMessageLabel.Text = "Generating the application..."
        Me.Controls.Add(Me.ProgressMessageLabel)
        '
        'CodeFileTextLabel
        '
        Me.CodeFileTextLabel.Name = "CodeFileTextLabel"
        Me.CodeFileTextLabel.Location = New System.Drawing.Point(24, 52)
        Me.CodeFileTextLabel.Size = New System.Drawing.Size(300, 18)
        Me.CodeFileTextLabel.TabIndex = 1
        Me.CodeFileTextLabel.Text = "Code files generated:"
        Me.Controls.Add(Me.CodeFileTextLabel)
        '
        'CodeFileCountLabel
        '
        Me.CodeFileCountLabel.Name = "CodeFileCountLabel"
        Me.CodeFileCountLabel.Location = New System.Drawing.Point(330, 52)
        Me.CodeFileCountLabel.Size = New System.Drawing.Size(90, 18)
        Me.CodeFileCountLabel.TabIndex = 2
        Me.CodeFileCountLabel.Text = "0"
        Me.Controls.Add(Me.CodeFileCountLabel)
        '
        'AspxTextLabel
        '
        Me.AspxTextLabel.Name = "AspxTextLabel"
        Me.AspxTextLabel.Location = New System.Drawing.Point(24, 72)
        Me.AspxTextLabel.Size = New System.Drawing.Size(300, 18)
        Me.AspxTextLabel.TabIndex = 3
        Me.AspxTextLabel.Text = "Pages generated:"
        Me.Controls.Add(Me.AspxTextLabel)
        '
        'AspxCountLabel
        '
        Me.AspxCountLabel.Name = "AspxCountLabel"
        Me.AspxCountLabel.Location = New System.Drawing.Point(330, 72)
        Me.AspxCountLabel.Size = New System.Drawing.Size(90, 18)
        Me.AspxCountLabel.TabIndex = 4
        Me.AspxCountLabel.Text = "0"
        Me.Controls.Add(Me.AspxCountLabel)
        '
        'HtmlLayoutTextLabel
        '
        Me.HtmlLayoutTextLabel.Name = "HtmlLayoutTextLabel"
        Me.HtmlLayoutTextLabel.Location = New System.Drawing.Point(24, 92)
        Me.HtmlLayoutTextLabel.Size = New System.Drawing.Size(300, 18)
        Me.HtmlLayoutTextLabel.TabIndex = 5
        Me.HtmlLayoutTextLabel.Text = "Page layouts generated:"
        Me.Controls.Add(Me.HtmlLayoutTextLabel)
        '
        'HtmlLayoutCountLabel
        '
        Me.HtmlLayoutCountLabel.Name = "HtmlLayoutCountLabel"
        Me.HtmlLayoutCountLabel.Location = New System.Drawing.Point(330, 92)
        Me.HtmlLayoutCountLabel.Size = New System.Drawing.Size(90, 18)
        Me.HtmlLayoutCountLabel.TabIndex = 6
        Me.HtmlLayoutCountLabel.Text = "0"
        Me.Controls.Add(Me.HtmlLayoutCountLabel)
        '
        'StoreProcedureTextLabel
        '
        Me.StoreProcedureTextLabel.Name = "StoreProcedureTextLabel"
        Me.StoreProcedureTextLabel.Location = New System.Drawing.Point(24, 112)
        Me.StoreProcedureTextLabel.Size = New System.Drawing.Size(300, 18)
        Me.StoreProcedureTextLabel.TabIndex = 7
        Me.StoreProcedureTextLabel.Text = "Stored procedures installed:"
        Me.Controls.Add(Me.StoreProcedureTextLabel)
        '
        'StoreProcedureCountLabel
        '
        Me.StoreProcedureCountLabel.Name = "StoreProcedureCountLabel"
        Me.StoreProcedureCountLabel.Location = New System.Drawing.Point(330, 112)
        Me.StoreProcedureCountLabel.Size = New System.Drawing.Size(90, 18)
        Me.StoreProcedureCountLabel.TabIndex = 8
        Me.StoreProcedureCountLabel.Text = "0"
        Me.Controls.Add(Me.StoreProcedureCountLabel)
        '
        'BuildSuccessPictureBox
        '
        Me.BuildSuccessPictureBox.Name = "BuildSuccessPictureBox"
        Me.BuildSuccessPictureBox.Location = New System.Drawing.Point(12, 138)
        Me.BuildSuccessPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.BuildSuccessPictureBox.TabIndex = 9
        Me.BuildSuccessPictureBox.Visible = False
        Me.Controls.Add(Me.BuildSuccessPictureBox)
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(12, 138)
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(416, 34)
        Me.ErrorMessageLabel.TabIndex = 10
        Me.ErrorMessageLabel.Text = ""
        Me.ErrorMessageLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.Controls.Add(Me.ErrorMessageLabel)
        '
        'ErrorsOrWarningsGroupBox
        '
        Me.ErrorsOrWarningsGroupBox.Name = "ErrorsOrWarningsGroupBox"
        Me.ErrorsOrWarningsGroupBox.Location = New System.Drawing.Point(12, 176)
        Me.ErrorsOrWarningsGroupBox.Size = New System.Drawing.Size(416, 54)
        Me.ErrorsOrWarningsGroupBox.TabIndex = 11
        Me.ErrorsOrWarningsGroupBox.Text = "Errors and Warnings"
        Me.Controls.Add(Me.ErrorsOrWarningsGroupBox)
        '
        'ErrorsOrWarningsButton
        '
        Me.ErrorsOrWarningsButton.Name = "ErrorsOrWarningsButton"
        Me.ErrorsOrWarningsButton.Location = New System.Drawing.Point(10, 20)
        Me.ErrorsOrWarningsButton.Size = New System.Drawing.Size(190, 24)
        Me.ErrorsOrWarningsButton.TabIndex = 0
        Me.ErrorsOrWarningsButton.Text = "&Show Errors and Warnings..."
        Me.ErrorsOrWarningsButton.Enabled = False
        Me.ErrorsOrWarningsGroupBox.Controls.Add(Me.ErrorsOrWarningsButton)
        '
        'TroubleShootGroupBox
        '
        Me.TroubleShootGroupBox.Name = "TroubleShootGroupBox"
        Me.TroubleShootGroupBox.Location = New System.Drawing.Point(12, 236)
        Me.TroubleShootGroupBox.Size = New System.Drawing.Size(416, 54)
        Me.TroubleShootGroupBox.TabIndex = 12
        Me.TroubleShootGroupBox.Text = "Troubleshooting"
        Me.Controls.Add(Me.TroubleShootGroupBox)
        '
        'TroubleshootLabel
        '
        Me.TroubleshootLabel.Name = "TroubleshootLabel"
        Me.TroubleshootLabel.Location = New System.Drawing.Point(10, 24)
        Me.TroubleshootLabel.Size = New System.Drawing.Size(250, 20)
        Me.TroubleshootLabel.TabIndex = 0
        Me.TroubleshootLabel.Text = "Check the application's configuration:"
        Me.TroubleShootGroupBox.Controls.Add(Me.TroubleshootLabel)
        '
        'TestConfigurationButton
        '
        Me.TestConfigurationButton.Name = "TestConfigurationButton"
        Me.TestConfigurationButton.Location = New System.Drawing.Point(266, 20)
        Me.TestConfigurationButton.Size = New System.Drawing.Size(140, 24)
        Me.TestConfigurationButton.TabIndex = 1
        Me.TestConfigurationButton.Text = "&Test Configuration..."
        Me.TroubleShootGroupBox.Controls.Add(Me.TestConfigurationButton)
        '
        'FirstTimeRunLabel
        '
        Me.FirstTimeRunLabel.Name = "FirstTimeRunLabel"
        Me.FirstTimeRunLabel.Location = New System.Drawing.Point(12, 296)
        Me.FirstTimeRunLabel.Size = New System.Drawing.Size(416, 18)
        Me.FirstTimeRunLabel.TabIndex = 13
        Me.FirstTimeRunLabel.Text = "The first run of an application can take a minute while the web server compiles it."
        Me.FirstTimeRunLabel.Visible = False
        Me.Controls.Add(Me.FirstTimeRunLabel)
        '
        'YesButton
        '
        Me.YesButton.Name = "YesButton"
        Me.YesButton.Location = New System.Drawing.Point(12, 318)
        Me.YesButton.Size = New System.Drawing.Size(78, 24)
        Me.YesButton.TabIndex = 14
        Me.YesButton.Text = "&Yes"
        Me.YesButton.Visible = False
        Me.Controls.Add(Me.YesButton)
        '
        'AutoCloseCheckBox
        '
        Me.AutoCloseCheckBox.Name = "AutoCloseCheckBox"
        Me.AutoCloseCheckBox.Location = New System.Drawing.Point(12, 300)
        Me.AutoCloseCheckBox.Size = New System.Drawing.Size(240, 24)
        Me.AutoCloseCheckBox.TabIndex = 15
        Me.AutoCloseCheckBox.Text = "Close when the build succeeds"
        Me.Controls.Add(Me.AutoCloseCheckBox)
        '
        'cancelButton
        '
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.Location = New System.Drawing.Point(266, 300)
        Me.cancelButton.Size = New System.Drawing.Size(78, 24)
        Me.cancelButton.TabIndex = 16
        Me.cancelButton.Text = "Cancel"
        Me.Controls.Add(Me.cancelButton)
        '
        'CloseButton
        '
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Location = New System.Drawing.Point(350, 300)
        Me.CloseButton.Size = New System.Drawing.Size(78, 24)
        Me.CloseButton.TabIndex = 17
        Me.CloseButton.Text = "&Close"
        Me.CloseButton.Enabled = False
        Me.Controls.Add(Me.CloseButton)
        '
        'BuildProgressForm
        '
        Me.AcceptButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(440, 336)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "BuildProgressForm"
        Me.Text = "Generating Application"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
