Namespace DesignerUI.FieldEditor
Partial Friend Class FieldPropertiesPanel

    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents ViewPropertiesSourceAreaControl As System.Windows.Forms.Panel

    Friend WithEvents ShortcutToWebPagePanelControl As PageToolbarControl
    Friend WithEvents ViewSourceTextBoxControl As System.Windows.Forms.RichTextBox
    Friend WithEvents EditButtonControl As System.Windows.Forms.Button
    Friend WithEvents UIVirtualForeignKeysLabelControl As System.Windows.Forms.Label
    Friend WithEvents UICaseConversionValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UICaseConversionLabelControl As System.Windows.Forms.Label
    Friend WithEvents UITrimSpacesValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UITrimSpacesLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIStorageFormatValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIStorageFormatLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIDisplayFormatValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIDisplayFormatLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIVirtualPrimaryKeyValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIVirtualPrimaryKeyLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIValidationTypeValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIValidationTypeLabel As System.Windows.Forms.Label
    Friend WithEvents UIDFKAValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIDFKALabel As System.Windows.Forms.Label
    Friend WithEvents UIDefaultValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIDefaultLabel As System.Windows.Forms.Label
    Friend WithEvents UIVisibleWidthValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIVisibleWidthLabel As System.Windows.Forms.Label
    Friend WithEvents UIDisplayNameValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIDisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents DBDefaultValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBDefaultLabel As System.Windows.Forms.Label
    Friend WithEvents DBForeignKeysLabel As System.Windows.Forms.Label
    Friend WithEvents DBComputedInDBValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBComputedInDBLabel As System.Windows.Forms.Label
    Friend WithEvents DBNotNullValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBNotNullLabel As System.Windows.Forms.Label
    Friend WithEvents DBIndexValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBIndexLabel As System.Windows.Forms.Label
    Friend WithEvents DBPrimaryKeyLabel As System.Windows.Forms.Label
    Friend WithEvents DBLengthValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBLengthLabel As System.Windows.Forms.Label
    Friend WithEvents DBDataTypeValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBDataTypeLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsListBoxControl As System.Windows.Forms.ListBox
    Friend WithEvents DBPrimaryKeyValueLabel As System.Windows.Forms.Label
    Friend WithEvents ForeignKeysPanelControl As System.Windows.Forms.Panel
    Friend WithEvents UIConstraintValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIConstraintLabel As System.Windows.Forms.Label
    Friend WithEvents VirtualForeignKeysPanelControl As System.Windows.Forms.Panel
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents SecondLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdLabel As System.Windows.Forms.Label
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
    Friend WithEvents FifthLabel As System.Windows.Forms.Label
    Friend WithEvents SixthLabel As System.Windows.Forms.Label
    Friend WithEvents DBNameLabel As System.Windows.Forms.Label
    Friend WithEvents DBNameValueLabel As System.Windows.Forms.Label
    Friend WithEvents MainToolTipControl As InfoIconControl
    Friend WithEvents IncludeCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents UpgradeFootnoteLabel As System.Windows.Forms.Label
    Friend WithEvents UIPanelControl As System.Windows.Forms.Panel
    Friend WithEvents StatusMessageLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldContentsPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents UIRequiredValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIRequiredLabel As System.Windows.Forms.Label
    Friend WithEvents ReturnToTreeButtonControl As System.Windows.Forms.Button
    Friend WithEvents ReturnToTreeButton2Control As System.Windows.Forms.Button
    Friend WithEvents DBPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateableCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents FieldContentsTopPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldContentsSplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents MainSplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents DisplayPropertiesLabel As System.Windows.Forms.Label
    Friend WithEvents DatabaseSchemaLabel As System.Windows.Forms.Label
    Friend WithEvents DBUsesDBSequenceLabel As System.Windows.Forms.Label

    Friend WithEvents DBUsesDbSequenceComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents QueryButton As System.Windows.Forms.Button
    Friend WithEvents RenameButtonControl As System.Windows.Forms.Button

    Friend WithEvents RenameToolTipControl As InfoIconControl
    Friend WithEvents TableGroupBoxControl As System.Windows.Forms.GroupBox

End Class
End Namespace
