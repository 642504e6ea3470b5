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
            Me.lblInstructions.Location = New System.Drawing.Point(12, 12)
            Me.lblInstructions.Size = New System.Drawing.Size(396, 44)
            Me.lblInstructions.TabIndex = 0
            Me.lblInstructions.Text = "ASP.NET must be registered with IIS before IIS can run the applications you build. Register it again when IIS does not run them, for example after IIS was installed after the .NET Framework."
            Me.Controls.Add(Me.lblInstructions)
            '
            'lblInstructions2
            '
            Me.lblInstructions2.Name = "lblInstructions2"
            Me.lblInstructions2.Location = New System.Drawing.Point(12, 62)
            Me.lblInstructions2.Size = New System.Drawing.Size(396, 20)
            Me.lblInstructions2.TabIndex = 1
            Me.lblInstructions2.Text = "Choose the steps to run with aspnet_regiis:"
            Me.Controls.Add(Me.lblInstructions2)
            '
            'cbxUninstall
            '
            Me.cbxUninstall.Name = "cbxUninstall"
            Me.cbxUninstall.Location = New System.Drawing.Point(24, 86)
            Me.cbxUninstall.Size = New System.Drawing.Size(384, 22)
            Me.cbxUninstall.TabIndex = 2
            Me.cbxUninstall.Text = "Uninstall ASP.NET from IIS first (-u)"
            Me.Controls.Add(Me.cbxUninstall)
            '
            'cbxInstall
            '
            Me.cbxInstall.Name = "cbxInstall"
            Me.cbxInstall.Location = New System.Drawing.Point(24, 110)
            Me.cbxInstall.Size = New System.Drawing.Size(384, 22)
            Me.cbxInstall.TabIndex = 3
            Me.cbxInstall.Text = "Register ASP.NET with IIS (-ir)"
            Me.Controls.Add(Me.cbxInstall)
            '
            'cbxScripts
            '
            Me.cbxScripts.Name = "cbxScripts"
            Me.cbxScripts.Location = New System.Drawing.Point(24, 134)
            Me.cbxScripts.Size = New System.Drawing.Size(384, 22)
            Me.cbxScripts.TabIndex = 4
            Me.cbxScripts.Text = "Install the ASP.NET client-side scripts (-c)"
            Me.Controls.Add(Me.cbxScripts)
            '
            'btnOk
            '
            Me.btnOk.Name = "btnOk"
            Me.btnOk.Location = New System.Drawing.Point(171, 208)
            Me.btnOk.Size = New System.Drawing.Size(75, 24)
            Me.btnOk.TabIndex = 5
            Me.btnOk.Text = "OK"
            Me.Controls.Add(Me.btnOk)
            '
            'btnCancel
            '
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Location = New System.Drawing.Point(252, 208)
            Me.btnCancel.Size = New System.Drawing.Size(75, 24)
            Me.btnCancel.TabIndex = 6
            Me.btnCancel.Text = "Cancel"
            Me.Controls.Add(Me.btnCancel)
            '
            'btnHelp
            '
            Me.btnHelp.Name = "btnHelp"
            Me.btnHelp.Location = New System.Drawing.Point(333, 208)
            Me.btnHelp.Size = New System.Drawing.Size(75, 24)
            Me.btnHelp.TabIndex = 7
            Me.btnHelp.Text = "Help"
            Me.Controls.Add(Me.btnHelp)
            '
            'Label2
            '
            Me.Label2.Name = "Label2"
            Me.Label2.Location = New System.Drawing.Point(12, 164)
            Me.Label2.Size = New System.Drawing.Size(396, 32)
            Me.Label2.TabIndex = 8
            Me.Label2.Text = "Registering ASP.NET needs administrator rights on this computer. The Output pane shows when it has finished."
            Me.Controls.Add(Me.Label2)
            '
            'IisRegistrationDialog
            '
            Me.ClientSize = New System.Drawing.Size(420, 244)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Name = "IisRegistrationDialog"
            Me.Text = "Re-register ASP.NET with IIS"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
