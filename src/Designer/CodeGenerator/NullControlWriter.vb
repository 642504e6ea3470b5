' Leaves the control type Nothing and reports itself as a container; everything else is inherited.
Namespace Designer.CodeGenerator
Friend Class NullControlWriter
    Inherits ControlGenerator

    Friend Sub New()
        m_Type = Nothing
    End Sub

    Friend Overrides Function IsContainer() As Boolean
        Return True
    End Function

End Class
End Namespace
