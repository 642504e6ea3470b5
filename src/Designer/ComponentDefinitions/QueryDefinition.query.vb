Namespace Designer.ComponentDefinitions.ComponentDefinitionTypes

    Partial Public Class QueryDefinition

        ''' <summary>Maps the alias to the table name; an alias already there takes the new table.</summary>
        Public Sub AddTableAlias(ByVal aliasName As String, ByVal tableName As String)
            GetAllTableAliases()(aliasName) = tableName
        End Sub

        ''' <summary>Whether the query has the alias (compared without case, as the alias list keys are).</summary>
        Public Function TableAliasExists(ByVal aliasName As String) As Boolean
            If aliasName Is Nothing Then Return False
            Return GetAllTableAliases().ContainsKey(aliasName)
        End Function

    End Class

End Namespace
