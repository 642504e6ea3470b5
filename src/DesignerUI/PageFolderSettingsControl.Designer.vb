Namespace DesignerUI
Partial Class PageFolderSettingsControl
    Inherits PageCreationBaseStep

    Friend WithEvents PageFolderDialogField As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PageFolderBoxField As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFolderButtonField As System.Windows.Forms.Button
    Friend WithEvents PageFolderLabelField As System.Windows.Forms.Label
    Friend WithEvents PageNameBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PageNameLabelField As System.Windows.Forms.Label
    Friend WithEvents PageTypeLabelField As System.Windows.Forms.Label
    Friend WithEvents AspxRadioField As System.Windows.Forms.RadioButton
    Friend WithEvents AscxRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FieldGroupField As Global.GalvaVik.FieldSelectorControl
End Class
End Namespace
