Imports BaseClasses.Configuration

Namespace Designer
  Partial Class DatabaseConnectionManager

    ''' <summary>
    ''' Makes sure the connection is kept in the application's configuration: one not there yet
    ''' (no entry of its name) is added and the file saved.
    ''' </summary>
    Friend Sub CheckConnection(ByVal connection As DatabaseConnection)
      If GetConnection(connection.ConnectionName) IsNot Nothing Then Return
      Settings.SetSettingByName(connection.ConnectionName, connection.ToConfigurationString())
      Settings.Save(False)
    End Sub

    ''' <summary>
    ''' The application's connections that name an OLE DB provider.
    ''' </summary>
    Friend Function GetDatabasesWithOLEDBProviders() As ArrayList
      Dim result As New ArrayList
      For Each connection As DatabaseConnection In GetConnections()
        If connection IsNot Nothing AndAlso Not String.IsNullOrEmpty(connection.Provider) Then result.Add(connection)
      Next
      Return result
    End Function

    ''' <summary>
    ''' The names of the application's master pages (*.master anywhere under its folder), as paths
    ''' relative to that folder.
    ''' </summary>
    Friend Function GetFileNames() As ArrayList
      Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
      Dim result As New ArrayList
      If Not System.IO.Directory.Exists(appDirectory) Then Return result
      For Each file As String In System.IO.Directory.GetFiles(appDirectory, "*.master", System.IO.SearchOption.AllDirectories)
        result.Add(file.Substring(appDirectory.TrimEnd("\"c, "/"c).Length + 1))
      Next
      Return result
    End Function

    ''' <summary>
    ''' The application's first connection, the one its pages use unless they name another;
    ''' Nothing when it has none.
    ''' </summary>
    Friend Function GetActiveConnection() As DatabaseConnection
      Dim connections As ArrayList = GetConnections()
      If connections.Count = 0 Then Return Nothing
      Return CType(connections(0), DatabaseConnection)
    End Function

  End Class
End Namespace
