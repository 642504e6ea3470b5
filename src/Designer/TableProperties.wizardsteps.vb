Namespace Designer

Partial Friend Class TableProperties

    ''' <summary>Table helpers of the table property pages.</summary>
    Partial Friend Class TabUtils

        ''' <summary>
        ''' True when the table's definition can be read through the connection, so it can be
        ''' linked into the application; else False, with the reason in errorMessage. The table
        ''' read is kept as a scanned table of the schema manager, where the wizards take it from.
        ''' </summary>
        Friend Shared Function IsTableLinkable(ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection, ByRef errorMessage As String) As Boolean
            errorMessage = ""
            If connection Is Nothing Then
                errorMessage = "no database connection is selected"
                Return False
            End If
            Try
                If SchemaManagement.Common.SchemaMgr.ScanTable(tableName, connection) Is Nothing Then
                    errorMessage = "the definition of table " & tableName & " could not be read"
                    Return False
                End If
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
            Return True
        End Function

    End Class

End Class

End Namespace
