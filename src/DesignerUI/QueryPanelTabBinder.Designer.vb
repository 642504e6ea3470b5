Namespace DesignerUI
    Partial Class QueryPanelTabBinder
        Inherits TagBinderBase

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentContainer Is Nothing) Then
                    ComponentContainer.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend ComponentContainer As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents QueryPanel1 As DataBindingEditor
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.QueryPanel1 = New DataBindingEditor
            Me.SuspendLayout()
            '
            'QueryPanel1
            '
            Me.QueryPanel1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.QueryPanel1.Location = New System.Drawing.Point(0, 0)
            Me.QueryPanel1.Name = "QueryPanel1"
            Me.QueryPanel1.Size = New System.Drawing.Size(592, 616)
            Me.QueryPanel1.TabIndex = 1
            '
            'FieldValueRecordTabBinder
            '
            Me.Controls.Add(Me.QueryPanel1)
            Me.Name = "FieldValueRecordTabBinder"
            Me.Size = New System.Drawing.Size(592, 616)
            Me.ResumeLayout(False)

        End Sub
    End Class

End Namespace
