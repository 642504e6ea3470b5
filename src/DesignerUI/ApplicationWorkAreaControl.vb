' Creates the work-area control and builds its designer-defined child controls through
' InitializeComponent.
Namespace DesignerUI

Partial Friend Class ApplicationWorkAreaControl

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class

End Namespace
