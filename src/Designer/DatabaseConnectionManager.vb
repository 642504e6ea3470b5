' Reads and edits the database connections stored as appSettings entries in an application's
' Web.config, through the WebConfigEditor held in Settings. The constructors decide where Settings
' comes from: the default editor, an XML string, or the cached Web.config of a given directory.
' Every other member needs Settings to be assigned first. Connections are entries whose key begins
' with DatabaseKeyPrefix: GetConnections parses them all, and the add, update and remove methods
' change one entry and then save the configuration. Names generated for new connections keep that
' prefix, so those connections appear in later listings.
Imports System.Globalization
Imports BaseClasses
Imports BaseClasses.Configuration
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.Designer.V


Namespace Designer
  Partial Class DatabaseConnectionManager

#Region " Constructors "

    Friend Sub New()
      ' A failure to create the editor is posted as a high-priority warning and creation is tried
      ' once more. That second attempt is outside the Try, so a repeated failure reaches the
      ' caller.
      If (DesignerContext.HasApplicationShortName()) Then
        Try
          Settings = New WebConfigEditor()

        Catch ex0 As Exception
          MessageHub.PostMessage(MessageHub.MessageLevel.Warning _
                     , ex0.Message _
                     , MessageHub.MessagePriority.High _
                     , False _
                     )
          Settings = New WebConfigEditor()
        End Try
      Else
        Settings = New WebConfigEditor()
      End If
    End Sub

    Friend Sub New(ByVal xmldoc As String)
      Settings = New WebConfigEditor(xmldoc)
    End Sub

    ''' <summary>
    ''' Settings is assigned only for ByDirectory: the Web.config of the application in
    ''' appDirectory, which is also where it is saved.
    ''' </summary>
    Friend Sub New(ByVal appDirectory As String, ByVal rType As RetrievalType)
      If rType = RetrievalType.ByDirectory Then
        Dim configPath As String = SharedUtils.JoinPath(appDirectory, "Web.config")
        Settings = New WebConfigEditor(DesignerCache.ReadCachedFile(configPath))
        Settings.FilePath = configPath
      End If
    End Sub

#End Region

#Region " Variables "

    Friend Const NewServerLabel As String = "<New Server>"
    Friend Const NewConnectionLabel As String = "<New Connection>"
    Friend Const DatabaseKeyPrefix As String = "Database"
    Friend Const DatabaseNameFormat As String = "Database{0}{1}"
    Friend Settings As WebConfigEditor

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns the first name of the form Database&lt;DatabaseName&gt;&lt;n&gt;, for n = 1, 2, …,
    ''' that no existing connection uses, comparing names in upper case. For DatabaseName "Sales"
    ''' with DatabaseSales1 taken, the result is DatabaseSales2.
    ''' </summary>
    Private Function GetNewConnectionName(ByVal connection As DatabaseConnection) As String
      If connection Is Nothing Then
        Return ""
      End If
      Dim usedNames As New Hashtable
      Dim existing As DatabaseConnection
      Dim counter As Integer
      Dim result As String
      For Each existing In Me.GetConnections()
        ' The containment check skips connection names that differ only in case, since
        ' Hashtable.Add would throw on a repeated key.
        If Not usedNames.Contains(StringUtils.InvariantUCase(existing.ConnectionName)) Then
          usedNames.Add(StringUtils.InvariantUCase(existing.ConnectionName), "")
        End If
      Next
      For counter = 1 To Integer.MaxValue
        result = String.Format(DatabaseNameFormat, connection.DatabaseName, counter)
        If Not usedNames.Contains(StringUtils.InvariantUCase(result)) Then
          Exit For
        End If
      Next
      Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when no appSettings entry has this key. Relative paths in the value are
    ''' resolved against the application directory.
    ''' </summary>
    Friend Function GetConnection(ByVal connectionName As String) As DatabaseConnection
      Dim result As DatabaseConnection = Nothing
      Dim item As AppSettingsItem = Settings.GetSetting(connectionName)
      If Not IsNothing(item) Then
        result = DatabaseConnection.Parse(connectionName, item.Value, SharedUtils.GetApplicationDirectory())
      End If
      Return result
    End Function

    ''' <summary>
    ''' Every connection of the application: the appSettings entries of its configuration whose
    ''' key starts with DatabaseKeyPrefix, in the order they stand there.
    ''' </summary>
    Friend Function GetConnections() As ArrayList
      Dim result As New ArrayList
      ' Matching by local-name() finds the elements whether or not the configuration file declares
      ' an XML namespace.
      For Each entry As System.Xml.XmlElement In Settings.ConfigDocument.SelectNodes("/*[local-name()='configuration']/*[local-name()='appSettings']/*[local-name()='add']")
        Dim key As String = entry.GetAttribute("key")
        ' The prefix test ignores case, so a key such as "databaseOrders" is also treated as a
        ' connection.
        If key.StartsWith(DatabaseKeyPrefix, StringComparison.OrdinalIgnoreCase) Then
          result.Add(DatabaseConnection.Parse(key, entry.GetAttribute("value"), SharedUtils.GetApplicationDirectory()))
        End If
      Next
      Return result
    End Function

    Friend Function GetArrayList() As ArrayList
      Return GetConnections()
    End Function

    ''' <summary>
    ''' Updates only an entry that already exists; it returns False for a Nothing connection or an
    ''' unknown name and adds nothing.
    ''' </summary>
    Friend Function UpdateConnection(ByVal connection As DatabaseConnection) As Boolean
      If connection Is Nothing Then
        Return False
      End If
      Dim item As AppSettingsItem = Settings.GetSetting(connection.ConnectionName)
      If IsNothing(item) Then
        Return False
      End If
      item.Value = connection.ToConfigurationString()
      ' The application's "Directory" option followed by a backslash is removed wherever it
      ' occurs, so paths under the application are stored relative to it. The method then returns
      ' True once Save has been called, whatever Save returns.
      item.Value = item.Value.Replace(CStr(AppInfoSettings.Current.GetOptionValue("Directory", Nothing) & "\"), "")
      Settings.Save(False)
      Return True
    End Function

    ''' <summary>
    ''' Adds the connection to the application's configuration and saves it. A connection still
    ''' named NewConnectionLabel (or not named) is first given a new name (GetNewConnectionName).
    ''' </summary>
    Friend Function AddConnection(ByVal connection As DatabaseConnection) As Boolean
      If connection Is Nothing Then
        Return False
      End If
      If String.IsNullOrEmpty(connection.ConnectionName) OrElse connection.ConnectionName = NewConnectionLabel Then
        connection.ConnectionName = GetNewConnectionName(connection)
      End If
      Settings.SetSettingByName(connection.ConnectionName, connection.ToConfigurationString())
      ' The result reports whether the configuration was saved.
      Return Settings.Save(False)
    End Function

    Friend Function RemoveConnection(ByVal connectionName As String) As Boolean
      Dim item As AppSettingsItem = Settings.GetSetting(connectionName)
      If Not IsNothing(item) Then
        ' The entry is removed by the key stored on the found item.
        Settings.RemoveSetting(item.Key)
        Settings.Save(False)
        Return True
      End If
      Return False
    End Function

    ''' <summary>
    ''' Returns a new five-element array on each call, so callers may change it. Names are
    ''' upper-cased with the invariant culture when requested.
    ''' </summary>
    Friend Function GetSystemDatabaseNames(ByVal upperCase As Boolean) As String()
      Dim names(4) As String
      names(0) = "master"
      names(1) = "model"
      names(2) = "msdb"
      names(3) = "mssqlweb"
      names(4) = "tempdb"
      If upperCase Then
        Dim index As Integer
        For index = 0 To names.Length - 1
          names(index) = names(index).ToUpper(CultureInfo.InvariantCulture)
        Next
      End If
      Return names
    End Function

#End Region

    Friend Enum RetrievalType
      ByDirectory
    End Enum

  End Class
End Namespace
