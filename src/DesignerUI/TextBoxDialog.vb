' A text box binding dialog; its constructor only builds the controls.
Namespace DesignerUI
Partial Friend Class TextBoxDialog
    Inherits TagBinderBase

    Friend Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
