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
        Me.btnHelp.Location = New System.Drawing.Point(313, 120)
        Me.btnHelp.Size = New System.Drawing.Size(75, 24)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'rbnAlert
        '
        Me.rbnAlert.Name = "rbnAlert"
        Me.rbnAlert.Location = New System.Drawing.Point(12, 24)
        Me.rbnAlert.Size = New System.Drawing.Size(354, 24)
        Me.rbnAlert.TabIndex = 0
        Me.rbnAlert.Text = "Alert me before overwriting a read-only file"
        Me.gbxFileHandling.Controls.Add(Me.rbnAlert)
        '
        'rbnOverwrite
        '
        Me.rbnOverwrite.Name = "rbnOverwrite"
        Me.rbnOverwrite.Location = New System.Drawing.Point(12, 54)
        Me.rbnOverwrite.Size = New System.Drawing.Size(354, 24)
        Me.rbnOverwrite.TabIndex = 1
        Me.rbnOverwrite.Text = "Overwrite read-only (checked-in) files without asking"
        Me.gbxFileHandling.Controls.Add(Me.rbnOverwrite)
        '
        'gbxFileHandling
        '
        Me.gbxFileHandling.Name = "gbxFileHandling"
        Me.gbxFileHandling.Location = New System.Drawing.Point(12, 12)
        Me.gbxFileHandling.Size = New System.Drawing.Size(376, 94)
        Me.gbxFileHandling.TabIndex = 0
        Me.gbxFileHandling.Text = "When a file to generate is read-only"
        Me.Controls.Add(Me.gbxFileHandling)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(151, 120)
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'bntCancel
        '
        Me.bntCancel.Name = "bntCancel"
        Me.bntCancel.Location = New System.Drawing.Point(232, 120)
        Me.bntCancel.Size = New System.Drawing.Size(75, 24)
        Me.bntCancel.TabIndex = 2
        Me.bntCancel.Text = "Cancel"
        Me.bntCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.bntCancel)
        '
        'FileHandlingOptionsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.bntCancel
        Me.ClientSize = New System.Drawing.Size(400, 156)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "FileHandlingOptionsForm"
        Me.Text = "Source Control"
        Me.ResumeLayout(False)
    End Sub
End Class
