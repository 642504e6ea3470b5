Namespace Designer

    Partial Friend Class DesignerOptions

        ''' <summary>A field can be listed for choosing when its display name is not blank.</summary>
        Friend Shared Function IsDisplayableField(ByVal displayName As String) As Boolean
            Return displayName IsNot Nothing AndAlso displayName.Trim() <> ""
        End Function

    End Class

End Namespace
