Namespace Designer

    Partial Friend Class DesignerOptions

        ''' <summary>The data source's table (ApplicationDataCache.GetDataSource takes it as the first name).</summary>
        Friend ReadOnly Property TableAlias() As String
            Get
                Return TableName
            End Get
        End Property

        ''' <summary>
        ''' The name of the application's connection to the data source's server and database
        ''' (names compared without case), "" when the application has none.
        ''' </summary>
        Friend ReadOnly Property ComponentName() As String
            Get
                For Each connection As BaseClasses.Configuration.DatabaseConnection In New DatabaseConnectionManager().GetConnections()
                    If String.Equals(connection.DatabaseServer, ServerName, StringComparison.OrdinalIgnoreCase) AndAlso _
                       String.Equals(connection.DatabaseName, DatabaseName, StringComparison.OrdinalIgnoreCase) Then
                        Return connection.ConnectionName
                    End If
                Next
                Return ""
            End Get
        End Property

        ''' <summary>The data source's table definition in the application; refresh reads it anew.</summary>
        Default Friend ReadOnly Property Item(ByVal refresh As Boolean) As Schema.TableDefinition2
            Get
                Return DesignerContext.ResolveDesignerApplication(TableName, ComponentName, refresh)
            End Get
        End Property

    End Class

End Namespace
