Partial Class LicenseNoticeForm
	Inherits System.Windows.Forms.Form

	Friend components As System.ComponentModel.IContainer
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents linkLBL As System.Windows.Forms.LinkLabel
	Friend WithEvents pBox As System.Windows.Forms.PictureBox

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.linkLBL = New System.Windows.Forms.LinkLabel()
        Me.pBox = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 8)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'linkLBL
        '
        Me.linkLBL.Name = "linkLBL"
        Me.linkLBL.Location = New System.Drawing.Point(8, 38)
        Me.linkLBL.Size = New System.Drawing.Size(320, 20)
        Me.linkLBL.TabIndex = 1
        Me.linkLBL.Text = "Link LBL"
        Me.Controls.Add(Me.linkLBL)
        '
        'pBox
        '
        Me.pBox.Name = "pBox"
        Me.pBox.Location = New System.Drawing.Point(8, 64)
        Me.pBox.Size = New System.Drawing.Size(16, 16)
        Me.pBox.TabIndex = 2
        Me.Controls.Add(Me.pBox)
        '
        'LicenseNoticeForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 120)
        Me.Name = "LicenseNoticeForm"
        Me.ResumeLayout(False)
    End Sub
End Class
