' A panel component that adds nothing to ImlBasePanelComponent.
Namespace Designer.CodeGenerator

Public Class ImlMenuComponent
    Inherits ImlBasePanelComponent

    Public Sub New()
        MyBase.New()
    End Sub


End Class

End Namespace
