' Dialog built on TagBinderBase whose constructor only builds its designer controls.
Namespace DesignerUI
Partial Friend Class TextBoxColumnsDialog
    Inherits TagBinderBase

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
End Namespace
