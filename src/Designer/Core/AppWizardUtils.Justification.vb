Namespace Designer

    Partial Friend Class AppWizardUtils

        ''' <summary>
        ''' The default justification of a column's values in a table panel: Right for the numeric
        ''' types (WizardHelpers.IsNumericFormat: Currency, Number, Percentage), Left for every
        ''' other type and for a name the table does not have.
        ''' </summary>
        Friend Shared Function GetJustification(ByVal tableDefinition As SchemaManagement.XmlTableDefinition, ByVal colName As String, ByVal schemaMgr As SchemaManagement.SchemaManager) As TableProperties.JustificationChoices
            Dim column As SchemaManagement.ColumnDefinition = tableDefinition.GetColumnByAnyName(colName)
            If column Is Nothing Then Return TableProperties.JustificationChoices.Left
            Return JustificationOf(column.Type)
        End Function

        ''' <summary>The same rule for a table of the application's data cache.</summary>
        Friend Shared Function GetJustification(ByVal tableDefinition As Schema.TableDefinition2, ByVal colName As String, ByVal schemaMgr As Schema.ApplicationDataCache) As TableProperties.JustificationChoices
            For Each column As Schema.ColumnDefinition In tableDefinition.ColumnDefinitions
                If String.Equals(column.DisplayName, colName, StringComparison.OrdinalIgnoreCase) OrElse _
                   String.Equals(column.UniqueName, colName, StringComparison.OrdinalIgnoreCase) OrElse _
                   String.Equals(column.InternalName, colName, StringComparison.OrdinalIgnoreCase) Then
                    Return JustificationOf(column.Type)
                End If
            Next
            Return TableProperties.JustificationChoices.Left
        End Function

        Private Shared Function JustificationOf(ByVal columnType As String) As TableProperties.JustificationChoices
            If WizardHelpers.IsNumericFormat(columnType) Then Return TableProperties.JustificationChoices.Right
            Return TableProperties.JustificationChoices.Left
        End Function

    End Class

End Namespace
