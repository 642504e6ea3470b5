Partial Class SupportForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SupportLink As System.Windows.Forms.LinkLabel
    Friend WithEvents EngineeringLabel As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SupportLink = New System.Windows.Forms.LinkLabel()
        Me.EngineeringLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'MessageLabel
        '
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Location = New System.Drawing.Point(8, 8)
        Me.MessageLabel.Size = New System.Drawing.Size(320, 20)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.Text = "Message"
        Me.Controls.Add(Me.MessageLabel)
        '
        'OkButton
        '
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(8, 34)
        Me.OkButton.Size = New System.Drawing.Size(90, 24)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "Ok"
        Me.Controls.Add(Me.OkButton)
        '
        'SupportLink
        '
        Me.SupportLink.Name = "SupportLink"
        Me.SupportLink.Location = New System.Drawing.Point(8, 64)
        Me.SupportLink.Size = New System.Drawing.Size(320, 20)
        Me.SupportLink.TabIndex = 2
        Me.SupportLink.Text = "Support"
        Me.Controls.Add(Me.SupportLink)
        '
        'EngineeringLabel
        '
        Me.EngineeringLabel.Name = "EngineeringLabel"
        Me.EngineeringLabel.Location = New System.Drawing.Point(8, 90)
        Me.EngineeringLabel.Size = New System.Drawing.Size(320, 20)
        Me.EngineeringLabel.TabIndex = 3
        Me.EngineeringLabel.Text = "Engineering"
        Me.Controls.Add(Me.EngineeringLabel)
        '
        'SupportForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 124)
        Me.Name = "SupportForm"
        Me.ResumeLayout(False)
    End Sub
End Class
