Partial Class InstallPromptForm
#Region " Windows Form Designer generated code "

	Friend Components As System.ComponentModel.IContainer
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (Components Is Nothing) Then
				Components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents lnkInstall As System.Windows.Forms.LinkLabel
	Friend WithEvents btnOK As System.Windows.Forms.Button

#End Region


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lnkInstall = New System.Windows.Forms.LinkLabel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Location = New System.Drawing.Point(8, 8)
        Me.lblMessage.Size = New System.Drawing.Size(320, 20)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Message"
        Me.Controls.Add(Me.lblMessage)
        '
        'lnkInstall
        '
        Me.lnkInstall.Name = "lnkInstall"
        Me.lnkInstall.Location = New System.Drawing.Point(8, 34)
        Me.lnkInstall.Size = New System.Drawing.Size(320, 20)
        Me.lnkInstall.TabIndex = 1
        Me.lnkInstall.Text = "Install"
        Me.Controls.Add(Me.lnkInstall)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 60)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'InstallPromptForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 120)
        Me.Name = "InstallPromptForm"
        Me.ResumeLayout(False)
    End Sub
End Class
