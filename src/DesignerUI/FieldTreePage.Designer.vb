Namespace DesignerUI

    Partial Class FieldTreePage
        Inherits System.Windows.Forms.TabPage

        Friend WithEvents FieldTreeControl As System.Windows.Forms.TreeView


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.FieldTreeControl = New System.Windows.Forms.TreeView()
            Me.SuspendLayout()
            '
            'FieldTreeControl
            '
            Me.FieldTreeControl.Name = "FieldTreeControl"
            Me.FieldTreeControl.Location = New System.Drawing.Point(8, 8)
            Me.FieldTreeControl.Size = New System.Drawing.Size(320, 96)
            Me.FieldTreeControl.TabIndex = 0
            Me.Controls.Add(Me.FieldTreeControl)
            '
            'FieldTreePage
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 120)
            Me.Name = "FieldTreePage"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
