Namespace DesignerUI
Partial Friend Class OverwriteConfirmDialog

End Class
End Namespace
