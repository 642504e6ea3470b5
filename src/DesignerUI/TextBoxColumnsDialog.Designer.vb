Namespace DesignerUI
Partial Friend Class TextBoxColumnsDialog
    Inherits TagBinderBase

    Friend ComponentContainer As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentContainer IsNot Nothing Then
            ComponentContainer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents UIGroupControl As LineEditorControl
    Friend WithEvents ColumnsLabelControl As System.Windows.Forms.Label
    Friend WithEvents ColumnsInputControl As Global.NumericTextBox

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.UIGroupControl = New LineEditorControl()
        Me.ColumnsLabelControl = New System.Windows.Forms.Label()
        Me.ColumnsInputControl = New Global.NumericTextBox()
        Me.SuspendLayout()
        '
        'UIGroupControl
        '
        Me.UIGroupControl.Name = "UIGroupControl"
        Me.UIGroupControl.Location = New System.Drawing.Point(8, 8)
        Me.UIGroupControl.Size = New System.Drawing.Size(320, 14)
        Me.UIGroupControl.TabIndex = 0
        Me.Controls.Add(Me.UIGroupControl)
        '
        'ColumnsLabelControl
        '
        Me.ColumnsLabelControl.Name = "ColumnsLabelControl"
        Me.ColumnsLabelControl.Location = New System.Drawing.Point(8, 28)
        Me.ColumnsLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.ColumnsLabelControl.TabIndex = 1
        Me.Controls.Add(Me.ColumnsLabelControl)
        '
        'ColumnsInputControl
        '
        Me.ColumnsInputControl.Name = "ColumnsInputControl"
        Me.ColumnsInputControl.Location = New System.Drawing.Point(8, 54)
        Me.ColumnsInputControl.Size = New System.Drawing.Size(320, 20)
        Me.ColumnsInputControl.TabIndex = 2
        Me.Controls.Add(Me.ColumnsInputControl)
        '
        'TextBoxColumnsDialog
        '
        Me.Name = "TextBoxColumnsDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
