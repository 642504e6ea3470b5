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

    ''' <summary>
    ''' Takes the definition, compositor and tag name from the owning binder; subclasses restore
    ''' their own state after calling it. Without an owner nothing is taken.
    ''' </summary>
    Protected Overridable Sub InitializeBindings()
        If _owner Is Nothing Then Return
        _componentDefinition = _owner.ComponentDefinition
        _componentAttributes = _owner.SelfAttrs
        _componentName = _owner.TagName
    End Sub

End Class
End Namespace
