Namespace Designer

    Partial Friend Class AppWizardUtils

        ' Column types (the names of BaseClasses.Data.BaseColumn.ColumnTypes) as kept in a
        ' table definition.
        Private Shared ReadOnly NumberTypes() As String = {"AutoInc", "Currency", "Decimal", "Double", "Float", "Integer", "Long", "Money", "Number"}
        Private Shared ReadOnly UnsortableTypes() As String = {"Blob", "FileDatabase", "LongBinary", "LongVarChar", "PrimitiveByteArray", "Text"}

        Private Shared Function IsOneOf(ByVal columnType As String, ByVal types() As String) As Boolean
            For Each candidate As String In types
                If String.Equals(candidate, If(columnType, "").Trim(), StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>True for a numeric column type, the only ones that can be totalled.</summary>
        Friend Shared Function isNumber(ByVal columnType As String) As Boolean
            Return IsOneOf(columnType, NumberTypes)
        End Function

        ''' <summary>False for the large text and binary types a database cannot order by.</summary>
        Friend Shared Function isSortable(ByVal columnType As String) As Boolean
            Return Not IsOneOf(columnType, UnsortableTypes)
        End Function

        ''' <summary>
        ''' A field is edited in a panel that adds or edits records ("Show ..." panels only
        ''' display), unless its column is filled in by the database (AutoInc).
        ''' </summary>
        Friend Shared Function IsEditable(ByVal column As SchemaManagement.ColumnDefinition, ByVal panelType As String) As Boolean
            If panelType IsNot Nothing AndAlso panelType.StartsWith("Show", StringComparison.OrdinalIgnoreCase) Then Return False
            Return Not String.Equals(column.Type, "AutoInc", StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
