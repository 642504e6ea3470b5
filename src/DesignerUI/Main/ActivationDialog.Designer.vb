Namespace DesignerUI.Main
Partial Class ActivationDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents lblErrorMessage As System.Windows.Forms.Label
    Friend WithEvents InstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents lblOption1 As System.Windows.Forms.Label
    Friend WithEvents lblOption1Instructions As System.Windows.Forms.Label
    Friend WithEvents btnOnline As System.Windows.Forms.Button
    Friend WithEvents btnOffline As System.Windows.Forms.Button
    Friend WithEvents Option2Label As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Option2InstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents HelpButton As System.Windows.Forms.Button

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.InstructionsLabel = New System.Windows.Forms.Label()
        Me.lblOption1 = New System.Windows.Forms.Label()
        Me.lblOption1Instructions = New System.Windows.Forms.Label()
        Me.btnOnline = New System.Windows.Forms.Button()
        Me.btnOffline = New System.Windows.Forms.Button()
        Me.Option2Label = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Option2InstructionsLabel = New System.Windows.Forms.Label()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Location = New System.Drawing.Point(12, 10)
        Me.lblErrorMessage.Size = New System.Drawing.Size(436, 44)
        Me.lblErrorMessage.ForeColor = System.Drawing.Color.DarkRed
        Me.lblErrorMessage.TabIndex = 0
        Me.lblErrorMessage.Text = ""
        Me.Controls.Add(Me.lblErrorMessage)
        '
        'InstructionsLabel
        '
        Me.InstructionsLabel.Name = "InstructionsLabel"
        Me.InstructionsLabel.Location = New System.Drawing.Point(12, 58)
        Me.InstructionsLabel.Size = New System.Drawing.Size(436, 20)
        Me.InstructionsLabel.TabIndex = 1
        Me.InstructionsLabel.Text = "Choose how to activate your license:"
        Me.Controls.Add(Me.InstructionsLabel)
        '
        'lblOption1
        '
        Me.lblOption1.Name = "lblOption1"
        Me.lblOption1.Location = New System.Drawing.Point(12, 86)
        Me.lblOption1.Size = New System.Drawing.Size(320, 20)
        Me.lblOption1.TabIndex = 2
        Me.lblOption1.Text = "Option 1: Online"
        Me.Controls.Add(Me.lblOption1)
        '
        'lblOption1Instructions
        '
        Me.lblOption1Instructions.Name = "lblOption1Instructions"
        Me.lblOption1Instructions.Location = New System.Drawing.Point(28, 106)
        Me.lblOption1Instructions.Size = New System.Drawing.Size(312, 34)
        Me.lblOption1Instructions.TabIndex = 3
        Me.lblOption1Instructions.Text = "Send the request to the activation server over the internet."
        Me.Controls.Add(Me.lblOption1Instructions)
        '
        'btnOnline
        '
        Me.btnOnline.Name = "btnOnline"
        Me.btnOnline.Location = New System.Drawing.Point(348, 104)
        Me.btnOnline.Size = New System.Drawing.Size(100, 24)
        Me.btnOnline.TabIndex = 4
        Me.btnOnline.Text = "Online"
        Me.Controls.Add(Me.btnOnline)
        '
        'btnOffline
        '
        Me.btnOffline.Name = "btnOffline"
        Me.btnOffline.Location = New System.Drawing.Point(348, 168)
        Me.btnOffline.Size = New System.Drawing.Size(100, 24)
        Me.btnOffline.TabIndex = 5
        Me.btnOffline.Text = "Offline"
        Me.Controls.Add(Me.btnOffline)
        '
        'Option2Label
        '
        Me.Option2Label.Name = "Option2Label"
        Me.Option2Label.Location = New System.Drawing.Point(12, 150)
        Me.Option2Label.Size = New System.Drawing.Size(320, 20)
        Me.Option2Label.TabIndex = 6
        Me.Option2Label.Text = "Option 2: Offline"
        Me.Controls.Add(Me.Option2Label)
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(292, 220)
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnCancel)
        '
        'Option2InstructionsLabel
        '
        Me.Option2InstructionsLabel.Name = "Option2InstructionsLabel"
        Me.Option2InstructionsLabel.Location = New System.Drawing.Point(28, 170)
        Me.Option2InstructionsLabel.Size = New System.Drawing.Size(312, 34)
        Me.Option2InstructionsLabel.TabIndex = 8
        Me.Option2InstructionsLabel.Text = "Complete the request from a computer that can reach the activation server."
        Me.Controls.Add(Me.Option2InstructionsLabel)
        '
        'HelpButton
        '
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Location = New System.Drawing.Point(373, 220)
        Me.HelpButton.Size = New System.Drawing.Size(75, 24)
        Me.HelpButton.TabIndex = 9
        Me.HelpButton.Text = "Help"
        Me.Controls.Add(Me.HelpButton)
        '
        'ActivationDialog
        '
        Me.ClientSize = New System.Drawing.Size(460, 256)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "ActivationDialog"
        Me.Text = "Activate GalvaVik Designer"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
