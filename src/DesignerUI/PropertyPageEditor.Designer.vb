Option Explicit On

Namespace DesignerUI
Partial Class PropertyPageEditor
    Inherits PageCreationBaseStep

    Friend WithEvents ImportFileDialogField As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PropertySheetField As GalvaVik.Designer.PropertyGridControl
    Friend WithEvents FieldGroupField As Global.GalvaVik.FieldSelectorControl

End Class
End Namespace
