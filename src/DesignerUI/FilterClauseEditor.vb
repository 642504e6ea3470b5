Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace DesignerUI

    ''' <summary>
    ''' The table behind a table alias of a where clause. An alias the query does not list stands
    ''' for the table of its own name (a query lists each table under its own name unless aliased).
    ''' </summary>
    Friend Class FilterClauseEditor

        Friend Shared Function GetTableNameFromAlias(ByVal query As QueryDefinition, ByVal aliasName As String) As String
            If query IsNot Nothing AndAlso aliasName IsNot Nothing Then
                Dim tableName As String = CStr(query.GetAllTableAliases()(aliasName))
                If tableName IsNot Nothing AndAlso tableName <> "" Then
                    Return tableName
                End If
            End If
            Return aliasName
        End Function

    End Class

    ''' <summary>
    ''' The page builder's where clauses: aliases are looked up among the tables chosen in the open
    ''' page builder wizard first, then in its query.
    ''' </summary>
    Friend Class PageBuilderFilterClauseEditor

        Friend Shared Function FindActualTableName(ByVal aliasName As String) As String
            Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
            If wizard Is Nothing Then
                Return FilterClauseEditor.GetTableNameFromAlias(Nothing, aliasName)
            End If
            If aliasName IsNot Nothing AndAlso wizard.DBTables.ContainsKey(aliasName) Then
                Return CType(wizard.DBTables(aliasName), GalvaVik.Designer.DatabaseTable).TableName
            End If
            Return FilterClauseEditor.GetTableNameFromAlias(wizard.QueryDef, aliasName)
        End Function

    End Class

End Namespace
