' Passes cbfPath to CacheUtils.GetComponentDefinition and returns that result unchanged; writeMode
' plays no part.
Namespace Designer

Public Class ComponentDefinitionCache

    Public Shared Function GetComponentDefinition( _
            ByVal cbfPath As String, _
            ByVal writeMode As Boolean) As ComponentDefinitions.ComponentDefinition

        Return CacheUtils.GetComponentDefinition( cbfPath )
    End Function

End Class

End Namespace
