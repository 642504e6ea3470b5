Namespace DesignerUI
Partial Friend Class HomeLinksForm
    Inherits PanelWizardStep

End Class
End Namespace
