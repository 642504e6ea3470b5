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
        'cancelButton
        '
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.Location = New System.Drawing.Point(8, 8)
        Me.cancelButton.Size = New System.Drawing.Size(90, 24)
        Me.cancelButton.TabIndex = 0
        Me.cancelButton.Text = "Cancel"
        Me.Controls.Add(Me.cancelButton)
        '
        'ProgressMessageLabel
        '
        Me.ProgressMessageLabel.Name = "ProgressMessageLabel"
        Me.ProgressMessageLabel.Location = New System.Drawing.Point(8, 38)
        Me.ProgressMessageLabel.Size = New System.Drawing.Size(320, 20)
        Me.ProgressMessageLabel.TabIndex = 1
        Me.ProgressMessageLabel.Text = "Progress Message"
        Me.Controls.Add(Me.ProgressMessageLabel)
        '
        'TestConfigurationButton
        '
        Me.TestConfigurationButton.Name = "TestConfigurationButton"
        Me.TestConfigurationButton.Location = New System.Drawing.Point(8, 64)
        Me.TestConfigurationButton.Size = New System.Drawing.Size(90, 24)
        Me.TestConfigurationButton.TabIndex = 2
        Me.TestConfigurationButton.Text = "Test Configuration"
        Me.Controls.Add(Me.TestConfigurationButton)
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(8, 94)
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(320, 20)
        Me.ErrorMessageLabel.TabIndex = 3
        Me.ErrorMessageLabel.Text = "Error Message"
        Me.Controls.Add(Me.ErrorMessageLabel)
        '
        'ErrorsOrWarningsButton
        '
        Me.ErrorsOrWarningsButton.Name = "ErrorsOrWarningsButton"
        Me.ErrorsOrWarningsButton.Location = New System.Drawing.Point(8, 120)
        Me.ErrorsOrWarningsButton.Size = New System.Drawing.Size(90, 24)
        Me.ErrorsOrWarningsButton.TabIndex = 4
        Me.ErrorsOrWarningsButton.Text = "Errors Or Warnings"
        Me.Controls.Add(Me.ErrorsOrWarningsButton)
        '
        'YesButton
        '
        Me.YesButton.Name = "YesButton"
        Me.YesButton.Location = New System.Drawing.Point(8, 150)
        Me.YesButton.Size = New System.Drawing.Size(90, 24)
        Me.YesButton.TabIndex = 5
        Me.YesButton.Text = "Yes"
        Me.Controls.Add(Me.YesButton)
        '
        'TroubleshootLabel
        '
        Me.TroubleshootLabel.Name = "TroubleshootLabel"
        Me.TroubleshootLabel.Location = New System.Drawing.Point(8, 180)
        Me.TroubleshootLabel.Size = New System.Drawing.Size(320, 20)
        Me.TroubleshootLabel.TabIndex = 6
        Me.TroubleshootLabel.Text = "Troubleshoot"
        Me.Controls.Add(Me.TroubleshootLabel)
        '
        'TroubleShootGroupBox
        '
        Me.TroubleShootGroupBox.Name = "TroubleShootGroupBox"
        Me.TroubleShootGroupBox.Location = New System.Drawing.Point(8, 206)
        Me.TroubleShootGroupBox.Size = New System.Drawing.Size(320, 96)
        Me.TroubleShootGroupBox.TabIndex = 7
        Me.TroubleShootGroupBox.Text = "Trouble Shoot"
        Me.Controls.Add(Me.TroubleShootGroupBox)
        '
        'CloseButton
        '
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Location = New System.Drawing.Point(8, 308)
        Me.CloseButton.Size = New System.Drawing.Size(90, 24)
        Me.CloseButton.TabIndex = 8
        Me.CloseButton.Text = "Close"
        Me.Controls.Add(Me.CloseButton)
        '
        'ErrorsOrWarningsGroupBox
        '
        Me.ErrorsOrWarningsGroupBox.Name = "ErrorsOrWarningsGroupBox"
        Me.ErrorsOrWarningsGroupBox.Location = New System.Drawing.Point(8, 338)
        Me.ErrorsOrWarningsGroupBox.Size = New System.Drawing.Size(320, 96)
        Me.ErrorsOrWarningsGroupBox.TabIndex = 9
        Me.ErrorsOrWarningsGroupBox.Text = "Errors Or Warnings"
        Me.Controls.Add(Me.ErrorsOrWarningsGroupBox)
        '
        'HtmlLayoutTextLabel
        '
        Me.HtmlLayoutTextLabel.Name = "HtmlLayoutTextLabel"
        Me.HtmlLayoutTextLabel.Location = New System.Drawing.Point(8, 440)
        Me.HtmlLayoutTextLabel.Size = New System.Drawing.Size(320, 20)
        Me.HtmlLayoutTextLabel.TabIndex = 10
        Me.HtmlLayoutTextLabel.Text = "Html Layout Text"
        Me.Controls.Add(Me.HtmlLayoutTextLabel)
        '
        'AspxTextLabel
        '
        Me.AspxTextLabel.Name = "AspxTextLabel"
        Me.AspxTextLabel.Location = New System.Drawing.Point(8, 466)
        Me.AspxTextLabel.Size = New System.Drawing.Size(320, 20)
        Me.AspxTextLabel.TabIndex = 11
        Me.AspxTextLabel.Text = "Aspx Text"
        Me.Controls.Add(Me.AspxTextLabel)
        '
        'CodeFileTextLabel
        '
        Me.CodeFileTextLabel.Name = "CodeFileTextLabel"
        Me.CodeFileTextLabel.Location = New System.Drawing.Point(8, 492)
        Me.CodeFileTextLabel.Size = New System.Drawing.Size(320, 20)
        Me.CodeFileTextLabel.TabIndex = 12
        Me.CodeFileTextLabel.Text = "Code File Text"
        Me.Controls.Add(Me.CodeFileTextLabel)
        '
        'StoreProcedureTextLabel
        '
        Me.StoreProcedureTextLabel.Name = "StoreProcedureTextLabel"
        Me.StoreProcedureTextLabel.Location = New System.Drawing.Point(8, 518)
        Me.StoreProcedureTextLabel.Size = New System.Drawing.Size(320, 20)
        Me.StoreProcedureTextLabel.TabIndex = 13
        Me.StoreProcedureTextLabel.Text = "Store Procedure Text"
        Me.Controls.Add(Me.StoreProcedureTextLabel)
        '
        'HtmlLayoutCountLabel
        '
        Me.HtmlLayoutCountLabel.Name = "HtmlLayoutCountLabel"
        Me.HtmlLayoutCountLabel.Location = New System.Drawing.Point(8, 544)
        Me.HtmlLayoutCountLabel.Size = New System.Drawing.Size(320, 20)
        Me.HtmlLayoutCountLabel.TabIndex = 14
        Me.HtmlLayoutCountLabel.Text = "Html Layout Count"
        Me.Controls.Add(Me.HtmlLayoutCountLabel)
        '
        'AspxCountLabel
        '
        Me.AspxCountLabel.Name = "AspxCountLabel"
        Me.AspxCountLabel.Location = New System.Drawing.Point(8, 570)
        Me.AspxCountLabel.Size = New System.Drawing.Size(320, 20)
        Me.AspxCountLabel.TabIndex = 15
        Me.AspxCountLabel.Text = "Aspx Count"
        Me.Controls.Add(Me.AspxCountLabel)
        '
        'CodeFileCountLabel
        '
        Me.CodeFileCountLabel.Name = "CodeFileCountLabel"
        Me.CodeFileCountLabel.Location = New System.Drawing.Point(8, 596)
        Me.CodeFileCountLabel.Size = New System.Drawing.Size(320, 20)
        Me.CodeFileCountLabel.TabIndex = 16
        Me.CodeFileCountLabel.Text = "Code File Count"
        Me.Controls.Add(Me.CodeFileCountLabel)
        '
        'StoreProcedureCountLabel
        '
        Me.StoreProcedureCountLabel.Name = "StoreProcedureCountLabel"
        Me.StoreProcedureCountLabel.Location = New System.Drawing.Point(8, 622)
        Me.StoreProcedureCountLabel.Size = New System.Drawing.Size(320, 20)
        Me.StoreProcedureCountLabel.TabIndex = 17
        Me.StoreProcedureCountLabel.Text = "Store Procedure Count"
        Me.Controls.Add(Me.StoreProcedureCountLabel)
        '
        'AutoCloseCheckBox
        '
        Me.AutoCloseCheckBox.Name = "AutoCloseCheckBox"
        Me.AutoCloseCheckBox.Location = New System.Drawing.Point(8, 648)
        Me.AutoCloseCheckBox.Size = New System.Drawing.Size(320, 20)
        Me.AutoCloseCheckBox.TabIndex = 18
        Me.AutoCloseCheckBox.Text = "Auto Close"
        Me.Controls.Add(Me.AutoCloseCheckBox)
        '
        'BuildSuccessPictureBox
        '
        Me.BuildSuccessPictureBox.Name = "BuildSuccessPictureBox"
        Me.BuildSuccessPictureBox.Location = New System.Drawing.Point(8, 674)
        Me.BuildSuccessPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.BuildSuccessPictureBox.TabIndex = 19
        Me.Controls.Add(Me.BuildSuccessPictureBox)
        '
        'FirstTimeRunLabel
        '
        Me.FirstTimeRunLabel.Name = "FirstTimeRunLabel"
        Me.FirstTimeRunLabel.Location = New System.Drawing.Point(8, 696)
        Me.FirstTimeRunLabel.Size = New System.Drawing.Size(320, 20)
        Me.FirstTimeRunLabel.TabIndex = 20
        Me.FirstTimeRunLabel.Text = "First Time Run"
        Me.Controls.Add(Me.FirstTimeRunLabel)
        '
        'BuildProgressForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Name = "BuildProgressForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
