Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer

    Partial Public Class PanelBuilder

        ''' <summary>
        ''' The component definition of a generated page: its name, display text, layout (relative
        ''' to the application), the folder it is generated into, its type and description; the same
        ''' definition ButtonLabelBuilder makes for shared controls.
        ''' </summary>
        Friend Shared Function CreateComponent(ByVal name As String, ByVal text As String, ByVal templateUrl As String, ByVal directory As String, ByVal componentType As String, ByVal description As String) As ComponentDefinition
            Return ButtonLabelBuilder.CreateButtonDefinition(name, text, templateUrl, directory, componentType, description)
        End Function

    End Class

End Namespace
