Partial Friend Class MessageDialog
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _messageLabel As System.Windows.Forms.Label
    Friend WithEvents _messageLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _okButton As System.Windows.Forms.Button

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me._messageLabel = New System.Windows.Forms.Label()
        Me._messageLink = New System.Windows.Forms.LinkLabel()
        Me._okButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_messageLabel
        '
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Location = New System.Drawing.Point(8, 8)
        Me._messageLabel.Size = New System.Drawing.Size(320, 20)
        Me._messageLabel.TabIndex = 0
        Me._messageLabel.Text = "Message"
        Me.Controls.Add(Me._messageLabel)
        '
        '_messageLink
        '
        Me._messageLink.Name = "_messageLink"
        Me._messageLink.Location = New System.Drawing.Point(8, 34)
        Me._messageLink.Size = New System.Drawing.Size(320, 20)
        Me._messageLink.TabIndex = 1
        Me._messageLink.Text = "Message"
        Me.Controls.Add(Me._messageLink)
        '
        '_okButton
        '
        Me._okButton.Name = "_okButton"
        Me._okButton.Location = New System.Drawing.Point(8, 60)
        Me._okButton.Size = New System.Drawing.Size(90, 24)
        Me._okButton.TabIndex = 2
        Me._okButton.Text = "Ok"
        Me.Controls.Add(Me._okButton)
        '
        'MessageDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 120)
        Me.Name = "MessageDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
