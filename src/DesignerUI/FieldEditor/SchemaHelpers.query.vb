Namespace DesignerUI.FieldEditor

    Partial Friend Class SchemaHelpers

        ''' <summary>Whether the application has the table for the connection: linked, or its definition file there.</summary>
        Friend Shared Function ValueExists(ByVal tableName As String, ByVal connectionName As String) As Boolean
            Dim linked As GalvaVik.Designer.SchemaManagement.XmlTableDefinition = GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
            If linked IsNot Nothing AndAlso (linked.ConnectionName = "" OrElse String.Equals(linked.ConnectionName, connectionName, StringComparison.OrdinalIgnoreCase)) Then Return True
            Return TableFileExists(tableName, connectionName)
        End Function

        ''' <summary>
        ''' Reads the table from the connection's database and links it into the application. False
        ''' (with a message when reportError) when the connection or the table is not there.
        ''' </summary>
        Friend Shared Function IncrementCountOfValue(ByVal tableName As String, ByVal connectionName As String, ByVal reportError As Boolean) As Boolean
            Dim connection As BaseClasses.Configuration.DatabaseConnection = New GalvaVik.Designer.DatabaseConnectionManager().GetConnection(connectionName)
            Dim definition As GalvaVik.Designer.SchemaManagement.XmlTableDefinition = Nothing
            If connection IsNot Nothing Then
                definition = GalvaVik.Designer.SchemaManagement.SchemaManager.GetTableSchema(tableName, connection.ConnectionName, connection)
            End If
            If definition Is Nothing Then
                If reportError Then
                    MessageBox.Show("Table " & tableName & " could not be linked.", "Table", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Return False
            End If
            GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.Link(definition)
            Return True
        End Function

    End Class

End Namespace
