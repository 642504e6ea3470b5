Namespace DesignerUI.Dialogs
Partial Class ProductionUrlDialog
    Inherits System.Windows.Forms.Form

    Friend ComponentsField As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentsField Is Nothing) Then
                ComponentsField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents UrlLHS As System.Windows.Forms.Label
    Friend WithEvents UrlRhsLabel As System.Windows.Forms.Label
    Friend WithEvents ProductionServerName As System.Windows.Forms.TextBox


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentsField = New System.ComponentModel.Container()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.UrlLHS = New System.Windows.Forms.Label()
        Me.UrlRhsLabel = New System.Windows.Forms.Label()
        Me.ProductionServerName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 0)
        Me.ButtonPanel.Size = New System.Drawing.Size(0, 0)
        Me.ButtonPanel.Visible = False
        Me.ButtonPanel.TabIndex = 0
        Me.Controls.Add(Me.ButtonPanel)
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(373, 92)
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnCancel)
        '
        'OkButton
        '
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(292, 92)
        Me.OkButton.Size = New System.Drawing.Size(75, 24)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "OK"
        Me.Controls.Add(Me.OkButton)
        '
        'lblInstructions
        '
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Location = New System.Drawing.Point(12, 12)
        Me.lblInstructions.Size = New System.Drawing.Size(436, 32)
        Me.lblInstructions.TabIndex = 3
        Me.lblInstructions.Text = "Enter the name of the production server the application is deployed to. Its Troubleshooting Wizard opens at this address:"
        Me.Controls.Add(Me.lblInstructions)
        '
        'UrlLHS
        '
        Me.UrlLHS.Name = "UrlLHS"
        Me.UrlLHS.Location = New System.Drawing.Point(12, 57)
        Me.UrlLHS.Size = New System.Drawing.Size(44, 20)
        Me.UrlLHS.TabIndex = 4
        Me.UrlLHS.Text = "http://"
        Me.Controls.Add(Me.UrlLHS)
        '
        'UrlRhsLabel
        '
        Me.UrlRhsLabel.Name = "UrlRhsLabel"
        Me.UrlRhsLabel.Location = New System.Drawing.Point(220, 57)
        Me.UrlRhsLabel.Size = New System.Drawing.Size(228, 20)
        Me.UrlRhsLabel.TabIndex = 5
        Me.UrlRhsLabel.Text = "/Troubleshooting/default.html"
        Me.Controls.Add(Me.UrlRhsLabel)
        '
        'ProductionServerName
        '
        Me.ProductionServerName.Name = "ProductionServerName"
        Me.ProductionServerName.Location = New System.Drawing.Point(56, 55)
        Me.ProductionServerName.Size = New System.Drawing.Size(160, 20)
        Me.ProductionServerName.TabIndex = 6
        Me.Controls.Add(Me.ProductionServerName)
        '
        'ProductionUrlDialog
        '
        Me.ClientSize = New System.Drawing.Size(460, 128)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "ProductionUrlDialog"
        Me.Text = "Troubleshooting Wizard (production)"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
