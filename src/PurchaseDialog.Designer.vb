Partial Friend Class PurchaseDialog
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _buyLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _logo As System.Windows.Forms.PictureBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me._buyLink = New System.Windows.Forms.LinkLabel()
        Me._okButton = New System.Windows.Forms.Button()
        Me._logo = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        '_buyLink
        '
        Me._buyLink.Name = "_buyLink"
        Me._buyLink.Location = New System.Drawing.Point(8, 8)
        Me._buyLink.Size = New System.Drawing.Size(320, 20)
        Me._buyLink.TabIndex = 0
        Me._buyLink.Text = "Buy"
        Me.Controls.Add(Me._buyLink)
        '
        '_okButton
        '
        Me._okButton.Name = "_okButton"
        Me._okButton.Location = New System.Drawing.Point(8, 34)
        Me._okButton.Size = New System.Drawing.Size(90, 24)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "Ok"
        Me.Controls.Add(Me._okButton)
        '
        '_logo
        '
        Me._logo.Name = "_logo"
        Me._logo.Location = New System.Drawing.Point(8, 64)
        Me._logo.Size = New System.Drawing.Size(16, 16)
        Me._logo.TabIndex = 2
        Me.Controls.Add(Me._logo)
        '
        'PurchaseDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 120)
        Me.Name = "PurchaseDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
