Partial Class FieldLabelTabPage
	Inherits System.Windows.Forms.TabPage

	Friend WithEvents trFields As System.Windows.Forms.TreeView

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.trFields = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'trFields
        '
        Me.trFields.Name = "trFields"
        Me.trFields.Location = New System.Drawing.Point(8, 8)
        Me.trFields.Size = New System.Drawing.Size(320, 96)
        Me.trFields.TabIndex = 0
        Me.Controls.Add(Me.trFields)
        '
        'FieldLabelTabPage
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "FieldLabelTabPage"
        Me.ResumeLayout(False)
    End Sub
End Class
