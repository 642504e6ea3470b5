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
End Class
