Namespace DesignerUI

    Partial Class RedirectDialog
        Inherits TagBinderBase

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents TargetWindowLabelControl As System.Windows.Forms.Label
        Friend WithEvents RedirectUrlLabelControl As System.Windows.Forms.Label
        Friend WithEvents MessageLabelControl As System.Windows.Forms.Label
        Friend WithEvents TargetWindowTextControl As System.Windows.Forms.TextBox
        Friend WithEvents RedirectUrlTextControl As System.Windows.Forms.TextBox
        Friend WithEvents MessageTextControl As System.Windows.Forms.TextBox
        Friend WithEvents MainGroupControl As LineEditorControl

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.TargetWindowLabelControl = New System.Windows.Forms.Label()
            Me.RedirectUrlLabelControl = New System.Windows.Forms.Label()
            Me.MessageLabelControl = New System.Windows.Forms.Label()
            Me.TargetWindowTextControl = New System.Windows.Forms.TextBox()
            Me.RedirectUrlTextControl = New System.Windows.Forms.TextBox()
            Me.MessageTextControl = New System.Windows.Forms.TextBox()
            Me.MainGroupControl = New LineEditorControl()
            Me.SuspendLayout()
            '
            'TargetWindowLabelControl
            '
            Me.TargetWindowLabelControl.Name = "TargetWindowLabelControl"
            Me.TargetWindowLabelControl.Location = New System.Drawing.Point(8, 8)
            Me.TargetWindowLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.TargetWindowLabelControl.TabIndex = 0
            Me.Controls.Add(Me.TargetWindowLabelControl)
            '
            'RedirectUrlLabelControl
            '
            Me.RedirectUrlLabelControl.Name = "RedirectUrlLabelControl"
            Me.RedirectUrlLabelControl.Location = New System.Drawing.Point(8, 34)
            Me.RedirectUrlLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.RedirectUrlLabelControl.TabIndex = 1
            Me.Controls.Add(Me.RedirectUrlLabelControl)
            '
            'MessageLabelControl
            '
            Me.MessageLabelControl.Name = "MessageLabelControl"
            Me.MessageLabelControl.Location = New System.Drawing.Point(8, 60)
            Me.MessageLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.MessageLabelControl.TabIndex = 2
            Me.Controls.Add(Me.MessageLabelControl)
            '
            'TargetWindowTextControl
            '
            Me.TargetWindowTextControl.Name = "TargetWindowTextControl"
            Me.TargetWindowTextControl.Location = New System.Drawing.Point(8, 86)
            Me.TargetWindowTextControl.Size = New System.Drawing.Size(320, 20)
            Me.TargetWindowTextControl.TabIndex = 3
            Me.Controls.Add(Me.TargetWindowTextControl)
            '
            'RedirectUrlTextControl
            '
            Me.RedirectUrlTextControl.Name = "RedirectUrlTextControl"
            Me.RedirectUrlTextControl.Location = New System.Drawing.Point(8, 112)
            Me.RedirectUrlTextControl.Size = New System.Drawing.Size(320, 20)
            Me.RedirectUrlTextControl.TabIndex = 4
            Me.Controls.Add(Me.RedirectUrlTextControl)
            '
            'MessageTextControl
            '
            Me.MessageTextControl.Name = "MessageTextControl"
            Me.MessageTextControl.Location = New System.Drawing.Point(8, 138)
            Me.MessageTextControl.Size = New System.Drawing.Size(320, 20)
            Me.MessageTextControl.TabIndex = 5
            Me.Controls.Add(Me.MessageTextControl)
            '
            'MainGroupControl
            '
            Me.MainGroupControl.Name = "MainGroupControl"
            Me.MainGroupControl.Location = New System.Drawing.Point(8, 164)
            Me.MainGroupControl.Size = New System.Drawing.Size(320, 14)
            Me.MainGroupControl.TabIndex = 6
            Me.Controls.Add(Me.MainGroupControl)
            '
            'RedirectDialog
            '
            Me.Name = "RedirectDialog"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
