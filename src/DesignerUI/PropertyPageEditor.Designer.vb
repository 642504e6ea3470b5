Option Explicit On

Namespace DesignerUI
Partial Class PropertyPageEditor
    Inherits PageCreationBaseStep

    Friend WithEvents ImportFileDialogField As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PropertySheetField As GalvaVik.Designer.PropertyGridControl
    Friend WithEvents FieldGroupField As GalvaVik.FieldSelectorControl


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ImportFileDialogField = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'PropertyPageEditor
        '
        Me.PropertySheetField = New GalvaVik.Designer.PropertyGridControl()
        Me.PropertySheetField.Name = "PropertySheetField"
        Me.PropertySheetField.Location = New System.Drawing.Point(8, 48)
        Me.PropertySheetField.Size = New System.Drawing.Size(560, 180)
        Me.Controls.Add(Me.PropertySheetField)
        Me.FieldGroupField = New GalvaVik.FieldSelectorControl()
        Me.FieldGroupField.Name = "FieldGroupField"
        Me.FieldGroupField.Location = New System.Drawing.Point(0, 234)
        Me.FieldGroupField.Size = New System.Drawing.Size(400, 112)
        ' The table is chosen on the Location step; this selector stays out of sight.
        Me.FieldGroupField.Visible = False
        Me.Controls.Add(Me.FieldGroupField)
        Me.AutoScroll = True
        Me.StepDescription = "Set the options of the page."
        Me.Size = New System.Drawing.Size(576, 350)
        Me.Name = "PropertyPageEditor"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
