' A wizard step whose constructor only runs InitializeComponent to build its controls.
Namespace DesignerUI
Partial Friend Class ThumbnailPanelForm
    Inherits PanelWizardStep

    Friend Sub New()
        Me.InitializeComponent()
    End Sub

End Class
End Namespace
