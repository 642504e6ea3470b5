Namespace DesignerUI
Partial Friend Class ComponentEditorPanel

    Protected WithEvents Binder As DesignerStartup
    Friend _componentDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
    Friend _componentAttributes As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
    Friend _componentName As String
    Friend _owner As TagBinderBase

    Friend Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Does nothing here. Subclasses override it to run their own setup.
    ''' </summary>
    Friend Overridable Sub OnInitialized()
    End Sub

End Class
End Namespace
