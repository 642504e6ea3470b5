Partial Class FileHandlingOptionsForm
#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents btnHelp As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents rbnAlert As System.Windows.Forms.RadioButton
    Friend WithEvents rbnOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents gbxFileHandling As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents bntCancel As System.Windows.Forms.Button

#End Region


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.rbnAlert = New System.Windows.Forms.RadioButton()
        Me.rbnOverwrite = New System.Windows.Forms.RadioButton()
        Me.gbxFileHandling = New System.Windows.Forms.GroupBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.bntCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Location = New System.Drawing.Point(8, 8)
        Me.btnHelp.Size = New System.Drawing.Size(90, 24)
        Me.btnHelp.TabIndex = 0
        Me.btnHelp.Text = "Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'rbnAlert
        '
        Me.rbnAlert.Name = "rbnAlert"
        Me.rbnAlert.Location = New System.Drawing.Point(8, 38)
        Me.rbnAlert.Size = New System.Drawing.Size(320, 20)
        Me.rbnAlert.TabIndex = 1
        Me.rbnAlert.Text = "Rbn Alert"
        Me.Controls.Add(Me.rbnAlert)
        '
        'rbnOverwrite
        '
        Me.rbnOverwrite.Name = "rbnOverwrite"
        Me.rbnOverwrite.Location = New System.Drawing.Point(8, 64)
        Me.rbnOverwrite.Size = New System.Drawing.Size(320, 20)
        Me.rbnOverwrite.TabIndex = 2
        Me.rbnOverwrite.Text = "Rbn Overwrite"
        Me.Controls.Add(Me.rbnOverwrite)
        '
        'gbxFileHandling
        '
        Me.gbxFileHandling.Name = "gbxFileHandling"
        Me.gbxFileHandling.Location = New System.Drawing.Point(8, 90)
        Me.gbxFileHandling.Size = New System.Drawing.Size(320, 96)
        Me.gbxFileHandling.TabIndex = 3
        Me.gbxFileHandling.Text = "Gbx File Handling"
        Me.Controls.Add(Me.gbxFileHandling)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 192)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'bntCancel
        '
        Me.bntCancel.Name = "bntCancel"
        Me.bntCancel.Location = New System.Drawing.Point(8, 222)
        Me.bntCancel.Size = New System.Drawing.Size(90, 24)
        Me.bntCancel.TabIndex = 5
        Me.bntCancel.Text = "Bnt Cancel"
        Me.Controls.Add(Me.bntCancel)
        '
        'FileHandlingOptionsForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 260)
        Me.Name = "FileHandlingOptionsForm"
        Me.ResumeLayout(False)
    End Sub
End Class
