Namespace DesignerUI
Partial Friend Class PagingControlPage
    Inherits TagBinderBase

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not Components Is Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents PaginationTypeLabelField As System.Windows.Forms.Label
    Friend WithEvents PropertiesGroupField As LineEditorControl
    Friend WithEvents PaginationButtonLabelField As System.Windows.Forms.Label
    Friend WithEvents PaginationTypeComboField As System.Windows.Forms.ComboBox
    Friend WithEvents PaginationButtonComboField As System.Windows.Forms.ComboBox
    Friend WithEvents PageSizeInstructionsLabelField As System.Windows.Forms.Label

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PaginationTypeLabelField = New System.Windows.Forms.Label()
        Me.PropertiesGroupField = New LineEditorControl()
        Me.PaginationButtonLabelField = New System.Windows.Forms.Label()
        Me.PaginationTypeComboField = New System.Windows.Forms.ComboBox()
        Me.PaginationButtonComboField = New System.Windows.Forms.ComboBox()
        Me.PageSizeInstructionsLabelField = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PaginationTypeLabelField
        '
        Me.PaginationTypeLabelField.Name = "PaginationTypeLabelField"
        Me.PaginationTypeLabelField.Location = New System.Drawing.Point(8, 8)
        Me.PaginationTypeLabelField.Size = New System.Drawing.Size(320, 20)
        Me.PaginationTypeLabelField.TabIndex = 0
        Me.Controls.Add(Me.PaginationTypeLabelField)
        '
        'PropertiesGroupField
        '
        Me.PropertiesGroupField.Name = "PropertiesGroupField"
        Me.PropertiesGroupField.Location = New System.Drawing.Point(8, 34)
        Me.PropertiesGroupField.Size = New System.Drawing.Size(320, 14)
        Me.PropertiesGroupField.TabIndex = 1
        Me.Controls.Add(Me.PropertiesGroupField)
        '
        'PaginationButtonLabelField
        '
        Me.PaginationButtonLabelField.Name = "PaginationButtonLabelField"
        Me.PaginationButtonLabelField.Location = New System.Drawing.Point(8, 54)
        Me.PaginationButtonLabelField.Size = New System.Drawing.Size(320, 20)
        Me.PaginationButtonLabelField.TabIndex = 2
        Me.Controls.Add(Me.PaginationButtonLabelField)
        '
        'PaginationTypeComboField
        '
        Me.PaginationTypeComboField.Name = "PaginationTypeComboField"
        Me.PaginationTypeComboField.Location = New System.Drawing.Point(8, 80)
        Me.PaginationTypeComboField.Size = New System.Drawing.Size(320, 21)
        Me.PaginationTypeComboField.TabIndex = 3
        Me.Controls.Add(Me.PaginationTypeComboField)
        '
        'PaginationButtonComboField
        '
        Me.PaginationButtonComboField.Name = "PaginationButtonComboField"
        Me.PaginationButtonComboField.Location = New System.Drawing.Point(8, 107)
        Me.PaginationButtonComboField.Size = New System.Drawing.Size(320, 21)
        Me.PaginationButtonComboField.TabIndex = 4
        Me.Controls.Add(Me.PaginationButtonComboField)
        '
        'PageSizeInstructionsLabelField
        '
        Me.PageSizeInstructionsLabelField.Name = "PageSizeInstructionsLabelField"
        Me.PageSizeInstructionsLabelField.Location = New System.Drawing.Point(8, 134)
        Me.PageSizeInstructionsLabelField.Size = New System.Drawing.Size(320, 20)
        Me.PageSizeInstructionsLabelField.TabIndex = 5
        Me.Controls.Add(Me.PageSizeInstructionsLabelField)
        '
        'PagingControlPage
        '
        Me.Name = "PagingControlPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
