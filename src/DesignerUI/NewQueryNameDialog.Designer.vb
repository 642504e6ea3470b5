Namespace DesignerUI
Partial Class NewQueryNameDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend components As System.ComponentModel.IContainer

    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtNewQueryName As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtNewQueryName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Location = New System.Drawing.Point(8, 8)
        Me.lblPrompt.Size = New System.Drawing.Size(464, 20)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Name of the custom query:"
        Me.Controls.Add(Me.lblPrompt)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(286, 64)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(382, 64)
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnCancel)
        '
        'txtNewQueryName
        '
        Me.txtNewQueryName.Name = "txtNewQueryName"
        Me.txtNewQueryName.Location = New System.Drawing.Point(8, 32)
        Me.txtNewQueryName.Size = New System.Drawing.Size(464, 20)
        Me.txtNewQueryName.TabIndex = 0
        Me.Controls.Add(Me.txtNewQueryName)
        '
        'NewQueryNameDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(480, 98)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Custom Query"
        Me.Name = "NewQueryNameDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
