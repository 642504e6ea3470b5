Namespace Designer.SchemaManagement

    Partial Public Class SchemaManager

        ''' <summary>
        ''' The linked definition of the table reached through the named connection (names compared
        ''' without case), or Nothing.
        ''' </summary>
        Friend Function GetCurrentlyLinkedTableDefinition(ByVal tableName As String, ByVal connectionName As String) As XmlTableDefinition
            For Each definition As XmlTableDefinition In _linked
                If SameText(definition.TableName, tableName) AndAlso definition.Connection IsNot Nothing AndAlso _
                   SameText(definition.Connection.ConnectionName, connectionName) Then
                    Return definition
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
