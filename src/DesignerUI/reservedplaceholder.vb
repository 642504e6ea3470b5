' Declares an empty class whose only member is a public parameterless constructor.
Namespace DesignerUI
    Friend Class ReservedPlaceholder

        Public Sub New()
        End Sub

    End Class
End Namespace
