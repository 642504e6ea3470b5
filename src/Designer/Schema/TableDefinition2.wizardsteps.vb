Namespace Designer.Schema

    Partial Friend Class TableDefinition2

        ''' <summary>A table definition is read as the definition document it holds.</summary>
        Public Shared Widening Operator CType(ByVal definition As TableDefinition2) As SchemaManagement.XmlTableDefinition
            If definition Is Nothing Then Return Nothing
            Return definition._xml
        End Operator

    End Class

End Namespace
