Namespace Designer

    ''' <summary>Database lists for the wizards' server and table trees.</summary>
    Friend NotInheritable Class BuilderUtils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' One connection for each database on the connection's server: a copy of it naming that
        ''' database, in the order of the names. Servers without a list of databases (Oracle,
        ''' Access), and servers that cannot be read, give the connection itself.
        ''' </summary>
        Friend Shared Function GetAllDatabases(ByVal connection As BaseClasses.Configuration.DatabaseConnection, ByVal includeSystem As Boolean) As BaseClasses.Configuration.DatabaseConnection()
            Dim names As ArrayList = Nothing
            Dim provider As SchemaProvider = SchemaProvider.ForConnection(connection)
            If provider IsNot Nothing Then
                Try
                    provider.Initialize()
                    names = provider.Reader.GetDatabaseNames(includeSystem)
                Catch
                    names = Nothing
                Finally
                    provider.Uninitialize()
                End Try
            End If
            If names Is Nothing Then
                Return New BaseClasses.Configuration.DatabaseConnection() {connection}
            End If
            Dim result As New List(Of BaseClasses.Configuration.DatabaseConnection)
            For Each name As String In names
                Dim copy As New BaseClasses.Configuration.DatabaseConnection(connection)
                copy.DatabaseName = name
                result.Add(copy)
            Next
            Return result.ToArray()
        End Function

    End Class

End Namespace
