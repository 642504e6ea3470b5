Imports GalvaVik.Designer.SchemaManagement

Namespace Designer.Schema

    Partial Friend Class TableDefinition2

        ''' <summary>
        ''' The names of the tables and views of the database behind Connection, as the database
        ''' reports them; empty when the connection has no schema reader.
        ''' </summary>
        Friend Function GetTables() As ArrayList
            Dim result As New ArrayList()
            Dim provider As SchemaProvider = SchemaProvider.ForConnection(Connection)
            If provider Is Nothing Then Return result
            Try
                provider.Initialize()
                For Each row As DataRow In provider.Reader.GetTables().Rows
                    result.Add(CStr(row("TABLE_NAME")))
                Next
            Finally
                provider.Uninitialize()
            End Try
            Return result
        End Function

        ''' <summary>The column of that name, code name or internal name (case ignored), or Nothing.</summary>
        Friend Function GetColumn(ByVal name As String) As ColumnDefinition
            If _xml Is Nothing Then Return Nothing
            Return _xml.GetColumnByAnyName(name)
        End Function

    End Class

End Namespace
