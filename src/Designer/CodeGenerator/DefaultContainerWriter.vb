' Writes content through GenerateAspxTag and reports itself as a container control.
Namespace Designer.CodeGenerator
Friend Class DefaultContainerWriter
    Inherits ControlGenerator

    Protected Overrides Sub WriteContent()
        GenerateAspxTag()
    End Sub

    Friend Overrides Function IsContainer() As Boolean
        Return True
    End Function

End Class
End Namespace
