Namespace DesignerUI
    Partial Class IisRegistrationDialog
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents lblInstructions As System.Windows.Forms.Label
        Friend WithEvents lblInstructions2 As System.Windows.Forms.Label
        Friend WithEvents cbxUninstall As System.Windows.Forms.CheckBox
        Friend WithEvents cbxInstall As System.Windows.Forms.CheckBox
        Friend WithEvents cbxScripts As System.Windows.Forms.CheckBox
        Friend WithEvents btnOk As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        Friend WithEvents btnHelp As System.Windows.Forms.Button
        Friend WithEvents Label2 As System.Windows.Forms.Label

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.lblInstructions = New System.Windows.Forms.Label()
            Me.lblInstructions2 = New System.Windows.Forms.Label()
            Me.cbxUninstall = New System.Windows.Forms.CheckBox()
            Me.cbxInstall = New System.Windows.Forms.CheckBox()
            Me.cbxScripts = New System.Windows.Forms.CheckBox()
            Me.btnOk = New System.Windows.Forms.Button()
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.btnHelp = New System.Windows.Forms.Button()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'lblInstructions
            '
            Me.lblInstructions.Name = "lblInstructions"
            Me.lblInstructions.Location = New System.Drawing.Point(8, 8)
            Me.lblInstructions.Size = New System.Drawing.Size(320, 20)
            Me.lblInstructions.TabIndex = 0
            Me.lblInstructions.Text = "Instructions"
            Me.Controls.Add(Me.lblInstructions)
            '
            'lblInstructions2
            '
            Me.lblInstructions2.Name = "lblInstructions2"
            Me.lblInstructions2.Location = New System.Drawing.Point(8, 34)
            Me.lblInstructions2.Size = New System.Drawing.Size(320, 20)
            Me.lblInstructions2.TabIndex = 1
            Me.lblInstructions2.Text = "Instructions2"
            Me.Controls.Add(Me.lblInstructions2)
            '
            'cbxUninstall
            '
            Me.cbxUninstall.Name = "cbxUninstall"
            Me.cbxUninstall.Location = New System.Drawing.Point(8, 60)
            Me.cbxUninstall.Size = New System.Drawing.Size(320, 20)
            Me.cbxUninstall.TabIndex = 2
            Me.cbxUninstall.Text = "Uninstall"
            Me.Controls.Add(Me.cbxUninstall)
            '
            'cbxInstall
            '
            Me.cbxInstall.Name = "cbxInstall"
            Me.cbxInstall.Location = New System.Drawing.Point(8, 86)
            Me.cbxInstall.Size = New System.Drawing.Size(320, 20)
            Me.cbxInstall.TabIndex = 3
            Me.cbxInstall.Text = "Install"
            Me.Controls.Add(Me.cbxInstall)
            '
            'cbxScripts
            '
            Me.cbxScripts.Name = "cbxScripts"
            Me.cbxScripts.Location = New System.Drawing.Point(8, 112)
            Me.cbxScripts.Size = New System.Drawing.Size(320, 20)
            Me.cbxScripts.TabIndex = 4
            Me.cbxScripts.Text = "Scripts"
            Me.Controls.Add(Me.cbxScripts)
            '
            'btnOk
            '
            Me.btnOk.Name = "btnOk"
            Me.btnOk.Location = New System.Drawing.Point(8, 138)
            Me.btnOk.Size = New System.Drawing.Size(90, 24)
            Me.btnOk.TabIndex = 5
            Me.btnOk.Text = "Ok"
            Me.Controls.Add(Me.btnOk)
            '
            'btnCancel
            '
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Location = New System.Drawing.Point(8, 168)
            Me.btnCancel.Size = New System.Drawing.Size(90, 24)
            Me.btnCancel.TabIndex = 6
            Me.btnCancel.Text = "Cancel"
            Me.Controls.Add(Me.btnCancel)
            '
            'btnHelp
            '
            Me.btnHelp.Name = "btnHelp"
            Me.btnHelp.Location = New System.Drawing.Point(8, 198)
            Me.btnHelp.Size = New System.Drawing.Size(90, 24)
            Me.btnHelp.TabIndex = 7
            Me.btnHelp.Text = "Help"
            Me.Controls.Add(Me.btnHelp)
            '
            'Label2
            '
            Me.Label2.Name = "Label2"
            Me.Label2.Location = New System.Drawing.Point(8, 228)
            Me.Label2.Size = New System.Drawing.Size(320, 20)
            Me.Label2.TabIndex = 8
            Me.Label2.Text = "Label2"
            Me.Controls.Add(Me.Label2)
            '
            'IisRegistrationDialog
            '
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(480, 262)
            Me.Name = "IisRegistrationDialog"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
