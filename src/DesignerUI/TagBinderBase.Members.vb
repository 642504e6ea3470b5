Namespace DesignerUI
    Partial Friend Class TagBinderBase

        ''' <summary>
        ''' The value of the bound compositor's property name, "" when it is absent or nothing is
        ''' bound.
        ''' </summary>
        Friend Function GetValueString(ByVal name As String) As String
            If AttributeGroup Is Nothing Then Return ""
            Return AttributeGroup.GetPropertyString(name, False)
        End Function

        ''' <summary>
        ''' Adds or changes the property on the bound compositor; ignoreCase lets an existing
        ''' property of another case take the value.
        ''' </summary>
        Friend Sub SetValueString(ByVal name As String, ByVal value As String, ByVal ignoreCase As Boolean)
            AttributeGroup.AddOrModifyProperty(name, value, ignoreCase)
        End Sub

        ''' <summary>
        ''' Sets the property with the value's passthrough type (for example a resource key or
        ''' typed text).
        ''' </summary>
        Friend Sub SetTypedPassthrough(ByVal name As String, ByVal value As GalvaVik.Designer.ComponentDefinitions.PassthroughValue)
            AttributeGroup.AddOrModifyProperty(name, value, False)
        End Sub

        ''' <summary>
        ''' Removes the property from the bound compositor; an absent one is ignored.
        ''' </summary>
        Friend Sub DeleteComponent(ByVal name As String)
            If AttributeGroup IsNot Nothing Then AttributeGroup.RemoveProperty(name, False)
        End Sub

    End Class
End Namespace
