Partial Class FieldPropertiesForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents AdvancedButtonField As System.Windows.Forms.Button
    Friend WithEvents TableLabelField As System.Windows.Forms.Label
    Friend WithEvents DatabaseGroupField As GalvaVik.DesignerUI.LineEditorControl
    Friend WithEvents DisplayGroupField As GalvaVik.DesignerUI.LineEditorControl
    Friend WithEvents OptionsGroupField As GalvaVik.DesignerUI.LineEditorControl
    Friend WithEvents FieldLabelField As System.Windows.Forms.Label
    Friend WithEvents DfkaLabelField As System.Windows.Forms.Label
    Friend WithEvents TableComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents FieldComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents DfkaComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents DfkaHelpPictureField As System.Windows.Forms.PictureBox
    Friend WithEvents StyleComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents StyleLabelField As System.Windows.Forms.Label
    Friend WithEvents TypeComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents TypeLabelField As System.Windows.Forms.Label
    Friend WithEvents FormatComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents FormatLabelField As System.Windows.Forms.Label
    Friend WithEvents InitialValueComboBoxField As System.Windows.Forms.ComboBox
    Friend WithEvents InitialValueLabelField As System.Windows.Forms.Label
    Friend WithEvents JustifyLabelField As System.Windows.Forms.Label
    Friend WithEvents ShowLabelCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents EditableCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents RequiredCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents JustifyPanelField As System.Windows.Forms.Panel
    Friend WithEvents JustifyLeftRadioField As System.Windows.Forms.RadioButton
    Friend WithEvents JustifyCenterRadioField As System.Windows.Forms.RadioButton
    Friend WithEvents JustifyRightRadioField As System.Windows.Forms.RadioButton
    Friend WithEvents VisibleCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents CloseButtonField As System.Windows.Forms.Button
    Friend WithEvents ApplyButtonField As System.Windows.Forms.Button

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.AdvancedButtonField = New System.Windows.Forms.Button()
        Me.TableLabelField = New System.Windows.Forms.Label()
        Me.DatabaseGroupField = New GalvaVik.DesignerUI.LineEditorControl()
        Me.DisplayGroupField = New GalvaVik.DesignerUI.LineEditorControl()
        Me.OptionsGroupField = New GalvaVik.DesignerUI.LineEditorControl()
        Me.FieldLabelField = New System.Windows.Forms.Label()
        Me.DfkaLabelField = New System.Windows.Forms.Label()
        Me.TableComboBoxField = New System.Windows.Forms.ComboBox()
        Me.FieldComboBoxField = New System.Windows.Forms.ComboBox()
        Me.DfkaComboBoxField = New System.Windows.Forms.ComboBox()
        Me.DfkaHelpPictureField = New System.Windows.Forms.PictureBox()
        Me.StyleComboBoxField = New System.Windows.Forms.ComboBox()
        Me.StyleLabelField = New System.Windows.Forms.Label()
        Me.TypeComboBoxField = New System.Windows.Forms.ComboBox()
        Me.TypeLabelField = New System.Windows.Forms.Label()
        Me.FormatComboBoxField = New System.Windows.Forms.ComboBox()
        Me.FormatLabelField = New System.Windows.Forms.Label()
        Me.InitialValueComboBoxField = New System.Windows.Forms.ComboBox()
        Me.InitialValueLabelField = New System.Windows.Forms.Label()
        Me.JustifyLabelField = New System.Windows.Forms.Label()
        Me.ShowLabelCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.EditableCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.RequiredCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.JustifyPanelField = New System.Windows.Forms.Panel()
        Me.JustifyLeftRadioField = New System.Windows.Forms.RadioButton()
        Me.JustifyCenterRadioField = New System.Windows.Forms.RadioButton()
        Me.JustifyRightRadioField = New System.Windows.Forms.RadioButton()
        Me.VisibleCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.CloseButtonField = New System.Windows.Forms.Button()
        Me.ApplyButtonField = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'AdvancedButtonField
        '
        Me.AdvancedButtonField.Name = "AdvancedButtonField"
        Me.AdvancedButtonField.Location = New System.Drawing.Point(8, 8)
        Me.AdvancedButtonField.Size = New System.Drawing.Size(90, 24)
        Me.AdvancedButtonField.TabIndex = 0
        Me.AdvancedButtonField.Text = "Advanced"
        Me.Controls.Add(Me.AdvancedButtonField)
        '
        'TableLabelField
        '
        Me.TableLabelField.Name = "TableLabelField"
        Me.TableLabelField.Location = New System.Drawing.Point(8, 38)
        Me.TableLabelField.Size = New System.Drawing.Size(320, 20)
        Me.TableLabelField.TabIndex = 1
        Me.TableLabelField.Text = "Table"
        Me.Controls.Add(Me.TableLabelField)
        '
        'DatabaseGroupField
        '
        Me.DatabaseGroupField.Name = "DatabaseGroupField"
        Me.DatabaseGroupField.Location = New System.Drawing.Point(8, 64)
        Me.DatabaseGroupField.Size = New System.Drawing.Size(320, 14)
        Me.DatabaseGroupField.TabIndex = 2
        Me.Controls.Add(Me.DatabaseGroupField)
        '
        'DisplayGroupField
        '
        Me.DisplayGroupField.Name = "DisplayGroupField"
        Me.DisplayGroupField.Location = New System.Drawing.Point(8, 84)
        Me.DisplayGroupField.Size = New System.Drawing.Size(320, 14)
        Me.DisplayGroupField.TabIndex = 3
        Me.Controls.Add(Me.DisplayGroupField)
        '
        'OptionsGroupField
        '
        Me.OptionsGroupField.Name = "OptionsGroupField"
        Me.OptionsGroupField.Location = New System.Drawing.Point(8, 104)
        Me.OptionsGroupField.Size = New System.Drawing.Size(320, 14)
        Me.OptionsGroupField.TabIndex = 4
        Me.Controls.Add(Me.OptionsGroupField)
        '
        'FieldLabelField
        '
        Me.FieldLabelField.Name = "FieldLabelField"
        Me.FieldLabelField.Location = New System.Drawing.Point(8, 124)
        Me.FieldLabelField.Size = New System.Drawing.Size(320, 20)
        Me.FieldLabelField.TabIndex = 5
        Me.FieldLabelField.Text = "Field"
        Me.Controls.Add(Me.FieldLabelField)
        '
        'DfkaLabelField
        '
        Me.DfkaLabelField.Name = "DfkaLabelField"
        Me.DfkaLabelField.Location = New System.Drawing.Point(8, 150)
        Me.DfkaLabelField.Size = New System.Drawing.Size(320, 20)
        Me.DfkaLabelField.TabIndex = 6
        Me.DfkaLabelField.Text = "Dfka"
        Me.Controls.Add(Me.DfkaLabelField)
        '
        'TableComboBoxField
        '
        Me.TableComboBoxField.Name = "TableComboBoxField"
        Me.TableComboBoxField.Location = New System.Drawing.Point(8, 176)
        Me.TableComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.TableComboBoxField.TabIndex = 7
        Me.Controls.Add(Me.TableComboBoxField)
        '
        'FieldComboBoxField
        '
        Me.FieldComboBoxField.Name = "FieldComboBoxField"
        Me.FieldComboBoxField.Location = New System.Drawing.Point(8, 203)
        Me.FieldComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.FieldComboBoxField.TabIndex = 8
        Me.Controls.Add(Me.FieldComboBoxField)
        '
        'DfkaComboBoxField
        '
        Me.DfkaComboBoxField.Name = "DfkaComboBoxField"
        Me.DfkaComboBoxField.Location = New System.Drawing.Point(8, 230)
        Me.DfkaComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.DfkaComboBoxField.TabIndex = 9
        Me.Controls.Add(Me.DfkaComboBoxField)
        '
        'DfkaHelpPictureField
        '
        Me.DfkaHelpPictureField.Name = "DfkaHelpPictureField"
        Me.DfkaHelpPictureField.Location = New System.Drawing.Point(8, 257)
        Me.DfkaHelpPictureField.Size = New System.Drawing.Size(16, 16)
        Me.DfkaHelpPictureField.TabIndex = 10
        Me.Controls.Add(Me.DfkaHelpPictureField)
        '
        'StyleComboBoxField
        '
        Me.StyleComboBoxField.Name = "StyleComboBoxField"
        Me.StyleComboBoxField.Location = New System.Drawing.Point(8, 279)
        Me.StyleComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.StyleComboBoxField.TabIndex = 11
        Me.Controls.Add(Me.StyleComboBoxField)
        '
        'StyleLabelField
        '
        Me.StyleLabelField.Name = "StyleLabelField"
        Me.StyleLabelField.Location = New System.Drawing.Point(8, 306)
        Me.StyleLabelField.Size = New System.Drawing.Size(320, 20)
        Me.StyleLabelField.TabIndex = 12
        Me.StyleLabelField.Text = "Style"
        Me.Controls.Add(Me.StyleLabelField)
        '
        'TypeComboBoxField
        '
        Me.TypeComboBoxField.Name = "TypeComboBoxField"
        Me.TypeComboBoxField.Location = New System.Drawing.Point(8, 332)
        Me.TypeComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.TypeComboBoxField.TabIndex = 13
        Me.Controls.Add(Me.TypeComboBoxField)
        '
        'TypeLabelField
        '
        Me.TypeLabelField.Name = "TypeLabelField"
        Me.TypeLabelField.Location = New System.Drawing.Point(8, 359)
        Me.TypeLabelField.Size = New System.Drawing.Size(320, 20)
        Me.TypeLabelField.TabIndex = 14
        Me.TypeLabelField.Text = "Type"
        Me.Controls.Add(Me.TypeLabelField)
        '
        'FormatComboBoxField
        '
        Me.FormatComboBoxField.Name = "FormatComboBoxField"
        Me.FormatComboBoxField.Location = New System.Drawing.Point(8, 385)
        Me.FormatComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.FormatComboBoxField.TabIndex = 15
        Me.Controls.Add(Me.FormatComboBoxField)
        '
        'FormatLabelField
        '
        Me.FormatLabelField.Name = "FormatLabelField"
        Me.FormatLabelField.Location = New System.Drawing.Point(8, 412)
        Me.FormatLabelField.Size = New System.Drawing.Size(320, 20)
        Me.FormatLabelField.TabIndex = 16
        Me.FormatLabelField.Text = "Format"
        Me.Controls.Add(Me.FormatLabelField)
        '
        'InitialValueComboBoxField
        '
        Me.InitialValueComboBoxField.Name = "InitialValueComboBoxField"
        Me.InitialValueComboBoxField.Location = New System.Drawing.Point(8, 438)
        Me.InitialValueComboBoxField.Size = New System.Drawing.Size(320, 21)
        Me.InitialValueComboBoxField.TabIndex = 17
        Me.Controls.Add(Me.InitialValueComboBoxField)
        '
        'InitialValueLabelField
        '
        Me.InitialValueLabelField.Name = "InitialValueLabelField"
        Me.InitialValueLabelField.Location = New System.Drawing.Point(8, 465)
        Me.InitialValueLabelField.Size = New System.Drawing.Size(320, 20)
        Me.InitialValueLabelField.TabIndex = 18
        Me.InitialValueLabelField.Text = "Initial Value"
        Me.Controls.Add(Me.InitialValueLabelField)
        '
        'JustifyLabelField
        '
        Me.JustifyLabelField.Name = "JustifyLabelField"
        Me.JustifyLabelField.Location = New System.Drawing.Point(8, 491)
        Me.JustifyLabelField.Size = New System.Drawing.Size(320, 20)
        Me.JustifyLabelField.TabIndex = 19
        Me.JustifyLabelField.Text = "Justify"
        Me.Controls.Add(Me.JustifyLabelField)
        '
        'ShowLabelCheckBoxField
        '
        Me.ShowLabelCheckBoxField.Name = "ShowLabelCheckBoxField"
        Me.ShowLabelCheckBoxField.Location = New System.Drawing.Point(8, 517)
        Me.ShowLabelCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.ShowLabelCheckBoxField.TabIndex = 20
        Me.ShowLabelCheckBoxField.Text = "Show Label"
        Me.Controls.Add(Me.ShowLabelCheckBoxField)
        '
        'EditableCheckBoxField
        '
        Me.EditableCheckBoxField.Name = "EditableCheckBoxField"
        Me.EditableCheckBoxField.Location = New System.Drawing.Point(8, 543)
        Me.EditableCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.EditableCheckBoxField.TabIndex = 21
        Me.EditableCheckBoxField.Text = "Editable"
        Me.Controls.Add(Me.EditableCheckBoxField)
        '
        'RequiredCheckBoxField
        '
        Me.RequiredCheckBoxField.Name = "RequiredCheckBoxField"
        Me.RequiredCheckBoxField.Location = New System.Drawing.Point(8, 569)
        Me.RequiredCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.RequiredCheckBoxField.TabIndex = 22
        Me.RequiredCheckBoxField.Text = "Required"
        Me.Controls.Add(Me.RequiredCheckBoxField)
        '
        'JustifyPanelField
        '
        Me.JustifyPanelField.Name = "JustifyPanelField"
        Me.JustifyPanelField.Location = New System.Drawing.Point(8, 595)
        Me.JustifyPanelField.Size = New System.Drawing.Size(320, 96)
        Me.JustifyPanelField.TabIndex = 23
        Me.Controls.Add(Me.JustifyPanelField)
        '
        'JustifyLeftRadioField
        '
        Me.JustifyLeftRadioField.Name = "JustifyLeftRadioField"
        Me.JustifyLeftRadioField.Location = New System.Drawing.Point(8, 697)
        Me.JustifyLeftRadioField.Size = New System.Drawing.Size(320, 20)
        Me.JustifyLeftRadioField.TabIndex = 24
        Me.JustifyLeftRadioField.Text = "Justify Left"
        Me.Controls.Add(Me.JustifyLeftRadioField)
        '
        'JustifyCenterRadioField
        '
        Me.JustifyCenterRadioField.Name = "JustifyCenterRadioField"
        Me.JustifyCenterRadioField.Location = New System.Drawing.Point(8, 723)
        Me.JustifyCenterRadioField.Size = New System.Drawing.Size(320, 20)
        Me.JustifyCenterRadioField.TabIndex = 25
        Me.JustifyCenterRadioField.Text = "Justify Center"
        Me.Controls.Add(Me.JustifyCenterRadioField)
        '
        'JustifyRightRadioField
        '
        Me.JustifyRightRadioField.Name = "JustifyRightRadioField"
        Me.JustifyRightRadioField.Location = New System.Drawing.Point(8, 749)
        Me.JustifyRightRadioField.Size = New System.Drawing.Size(320, 20)
        Me.JustifyRightRadioField.TabIndex = 26
        Me.JustifyRightRadioField.Text = "Justify Right"
        Me.Controls.Add(Me.JustifyRightRadioField)
        '
        'VisibleCheckBoxField
        '
        Me.VisibleCheckBoxField.Name = "VisibleCheckBoxField"
        Me.VisibleCheckBoxField.Location = New System.Drawing.Point(8, 775)
        Me.VisibleCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.VisibleCheckBoxField.TabIndex = 27
        Me.VisibleCheckBoxField.Text = "Visible"
        Me.Controls.Add(Me.VisibleCheckBoxField)
        '
        'CloseButtonField
        '
        Me.CloseButtonField.Name = "CloseButtonField"
        Me.CloseButtonField.Location = New System.Drawing.Point(8, 801)
        Me.CloseButtonField.Size = New System.Drawing.Size(90, 24)
        Me.CloseButtonField.TabIndex = 28
        Me.CloseButtonField.Text = "Close"
        Me.Controls.Add(Me.CloseButtonField)
        '
        'ApplyButtonField
        '
        Me.ApplyButtonField.Name = "ApplyButtonField"
        Me.ApplyButtonField.Location = New System.Drawing.Point(8, 831)
        Me.ApplyButtonField.Size = New System.Drawing.Size(90, 24)
        Me.ApplyButtonField.TabIndex = 29
        Me.ApplyButtonField.Text = "Apply"
        Me.Controls.Add(Me.ApplyButtonField)
        '
        'FieldPropertiesForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Name = "FieldPropertiesForm"
        Me.ResumeLayout(False)
    End Sub
End Class
