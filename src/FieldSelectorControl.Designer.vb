Partial Class FieldSelectorControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents FieldLabelField As System.Windows.Forms.Label
    Friend WithEvents FieldSelectorComboBoxField As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents FieldInfoTipField As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents DatabaseGroupTableField As ConnectionSettingsControl


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.FieldLabelField = New System.Windows.Forms.Label()
        Me.FieldInfoTipField = New GalvaVik.DesignerUI.InfoIconControl()
        Me.SuspendLayout()
        '
        'FieldLabelField
        '
        Me.FieldLabelField.Name = "FieldLabelField"
        Me.FieldLabelField.Location = New System.Drawing.Point(24, 88)
        Me.FieldLabelField.Size = New System.Drawing.Size(76, 20)
        Me.FieldLabelField.TabIndex = 0
        Me.FieldLabelField.Text = "Field"
        Me.Controls.Add(Me.FieldLabelField)
        '
        'FieldInfoTipField
        '
        Me.FieldInfoTipField.Name = "FieldInfoTipField"
        Me.FieldInfoTipField.Location = New System.Drawing.Point(4, 89)
        Me.FieldInfoTipField.Size = New System.Drawing.Size(16, 16)
        Me.FieldInfoTipField.TabIndex = 1
        Me.Controls.Add(Me.FieldInfoTipField)
        '
        'FieldSelectorControl
        '
        Me.FieldSelectorComboBoxField = New GalvaVik.Designer.DropDownTooltipComboBox()
        Me.FieldSelectorComboBoxField.Name = "FieldSelectorComboBoxField"
        Me.FieldSelectorComboBoxField.Location = New System.Drawing.Point(100, 86)
        Me.FieldSelectorComboBoxField.Size = New System.Drawing.Size(220, 21)
        Me.Controls.Add(Me.FieldSelectorComboBoxField)
        Me.DatabaseGroupTableField = New ConnectionSettingsControl()
        Me.DatabaseGroupTableField.Name = "DatabaseGroupTableField"
        Me.DatabaseGroupTableField.Location = New System.Drawing.Point(0, 0)
        Me.DatabaseGroupTableField.Size = New System.Drawing.Size(400, 84)
        Me.Controls.Add(Me.DatabaseGroupTableField)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(400, 112)
        Me.Name = "FieldSelectorControl"
        Me.ResumeLayout(False)
    End Sub
End Class
