Namespace DesignerUI
Partial Friend Class NotBindableTextControl

    Inherits Control

    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents NotBindableLabelField As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not Me.Components Is Nothing Then
            Me.Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.NotBindableLabelField = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'NotBindableLabelField
        '
        Me.NotBindableLabelField.AutoSize = True
        Me.NotBindableLabelField.Location = New System.Drawing.Point(17, 17)
        Me.NotBindableLabelField.Name = "lblNotBindableText"
        Me.NotBindableLabelField.Size = New System.Drawing.Size(170, 16)
        Me.NotBindableLabelField.TabIndex = 1
        Me.NotBindableLabelField.Text = "This tag has no bindable options."
        Me.NotBindableLabelField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NotBindableTextControl
        '
        Me.Controls.Add(Me.NotBindableLabelField)
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
