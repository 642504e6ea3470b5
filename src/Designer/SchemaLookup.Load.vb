Imports GalvaVik.Designer.SchemaManagement

Namespace Designer

    Partial Friend Class SchemaLookup

        ''' <summary>
        ''' The table (or view) as read from the database through the connection, with the
        ''' connection set on it; Nothing when the database is not ready or holds no such table.
        ''' The owner is the one the database reports for the table (schemaName is not needed to
        ''' find it), and no definition linked in the application is compared (skipSyncCheck).
        ''' </summary>
        Friend Shared Function LoadTableDefinition(ByVal mTableName As String, ByVal schemaName As String, ByVal dbConnection As BaseClasses.Configuration.DatabaseConnection, ByVal isReady As Boolean, ByVal skipSyncCheck As Boolean) As Schema.TableDefinition2
            If Not isReady Then Return Nothing
            Dim definition As XmlTableDefinition = SchemaManager.GetTableSchema(mTableName, dbConnection.ConnectionName, dbConnection)
            If definition Is Nothing Then Return Nothing
            Return New Schema.TableDefinition2(definition)
        End Function

    End Class

End Namespace
