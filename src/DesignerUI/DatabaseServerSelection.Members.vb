Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Configuration
Imports GalvaVik.Designer

Namespace DesignerUI

	Partial Friend Class DatabaseServerSelection

		Friend Event StartProcessing(ByVal sender As Object, ByVal e As EventArgs)
		Friend Event EndProcessing(ByVal sender As Object, ByVal e As EventArgs)
		Friend Event ChangingDatabaseInConnection(ByVal sender As Object, ByVal e As EventArgs)
		Friend Event ConnectionChanged(ByVal sender As Object, ByVal e As EventArgs)
		Friend Event ConnectionValidationFailed(ByVal sender As Object, ByVal e As EventArgs)

		Private _connectionInfoControl As Control
		Private _connectionInformationChanged As Boolean

		''' <summary>
		''' The control showing the details of the selected connection; it fills the connection
		''' information panel.
		''' </summary>
		Friend Property ConnectionInfoControl() As Control
			Get
				Return _connectionInfoControl
			End Get
			Set(ByVal Value As Control)
				If _connectionInfoControl IsNot Nothing Then
					_connectionInfoPanel.Controls.Remove(_connectionInfoControl)
					If TypeOf _connectionInfoControl Is DatabaseConnectionInfo Then
						RemoveHandler CType(_connectionInfoControl, DatabaseConnectionInfo).Changed, AddressOf ConnectionInfo_Changed
					End If
				End If
				_connectionInfoControl = Value
				If Value IsNot Nothing Then
					Value.Dock = DockStyle.Fill
					_connectionInfoPanel.Controls.Add(Value)
					If TypeOf Value Is DatabaseConnectionInfo Then
						AddHandler CType(Value, DatabaseConnectionInfo).Changed, AddressOf ConnectionInfo_Changed
						CType(Value, DatabaseConnectionInfo).ShowConnection(Me.CurrentConnection)
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' True once the user changed the connection information since the last validation.
		''' </summary>
		Friend Property ConnectionInformationChanged() As Boolean
			Get
				Return _connectionInformationChanged
			End Get
			Set(ByVal Value As Boolean)
				_connectionInformationChanged = Value
			End Set
		End Property

		''' <summary>
		''' Index of the selected entry of the connected servers list; -2 until the list is loaded.
		''' </summary>
		Friend Property CurrentListIndex() As Integer
			Get
				Return _wizardState
			End Get
			Set(ByVal Value As Integer)
				_wizardState = Value
			End Set
		End Property

		Friend ReadOnly Property CurrentConnection() As DatabaseConnection
			Get
				Return TryCast(_connectedServersList.SelectedItem, DatabaseConnection)
			End Get
		End Property

		Friend ReadOnly Property CurrentServer() As String
			Get
				Dim connection As DatabaseConnection = Me.CurrentConnection
				If connection Is Nothing Then Return ""
				Return connection.DatabaseServer
			End Get
		End Property

		''' <summary>
		''' The first connection of each server, in list order. showList takes the servers shown in
		''' the list; otherwise every connection of the application is looked at.
		''' </summary>
		Friend ReadOnly Property DefaultConnections(Optional ByVal showList As Boolean = True) As DatabaseConnection()
			Get
				Dim source As IEnumerable
				If showList Then
					source = _connectedServersList.Items
				Else
					source = DesignerUtilities2.CreateDataAccess().GetConnections()
				End If
				Dim seen As New Hashtable
				Dim result As New ArrayList
				For Each connection As DatabaseConnection In source
					Dim key As String = StringUtils.InvariantUCase(connection.DatabaseServer)
					If Not seen.Contains(key) Then
						seen.Add(key, Nothing)
						result.Add(connection)
					End If
				Next
				Return CType(result.ToArray(GetType(DatabaseConnection)), DatabaseConnection())
			End Get
		End Property

		Private Sub InitializeControls()
			_connectedServersList.DisplayMember = "DatabaseServerDisplayName"
			_connectedServersList.FormattingEnabled = True
			_accessTip.InfoText = "A Microsoft Access database file (.mdb), read through the Jet 4.0 or ACE 12.0 OLE DB provider."
			_sqlServerTip.InfoText = "A Microsoft SQL Server database, read through its OLE DB provider."
			_mySqlTip.InfoText = "A MySQL (or MariaDB) database, read through MySql.Data."
			_oracleTip.InfoText = "An Oracle database, read through System.Data.OracleClient."
			ShowCurrentConnection()
		End Sub

		' Connections added or edited in the list since it was filled; Next or Finish tests and
		' writes them (ValidateSelection).
		Private ReadOnly _changedConnections As New ArrayList
		Private _shownDatabaseName As String

		''' <summary>
		''' Shows the selected connection in the connection information and checks its type of
		''' server; with none selected the fields and types are disabled.
		''' </summary>
		Private Sub ShowCurrentConnection()
			Dim connection As DatabaseConnection = Me.CurrentConnection
			BeginLoad()
			Try
				If TypeOf _connectionInfoControl Is DatabaseConnectionInfo Then
					CType(_connectionInfoControl, DatabaseConnectionInfo).ShowConnection(connection)
				End If
				_serverTypeGroup.Enabled = (connection IsNot Nothing)
				_multDbButton.Enabled = (connection IsNot Nothing)
				If connection Is Nothing Then
					_shownDatabaseName = Nothing
					Return
				End If
				_shownDatabaseName = connection.DatabaseName
				Select Case connection.TypeOfServer
					Case DatabaseConnection.ServerType.MicrosoftAccess : _accessRadio.Checked = True
					Case DatabaseConnection.ServerType.MySqlServer : _mySqlRadio.Checked = True
					Case DatabaseConnection.ServerType.OracleServer : _oracleRadio.Checked = True
					Case Else : _sqlServerRadio.Checked = True
				End Select
			Finally
				EndLoad()
			End Try
		End Sub

		''' <summary>
		''' The user changed the selected connection's information: it is tested and written on
		''' Next or Finish. Changing the database of a connection the application has already
		''' raises ChangingDatabaseInConnection.
		''' </summary>
		Private Sub ConnectionInfo_Changed(ByVal sender As Object, ByVal e As EventArgs)
			Dim connection As DatabaseConnection = Me.CurrentConnection
			If connection Is Nothing Then Return
			If Not _changedConnections.Contains(connection) Then _changedConnections.Add(connection)
			' The list shows the server as typed.
			RedisplaySelectedConnection()
			If connection.ConnectionName <> DatabaseConnectionManager.NewConnectionLabel AndAlso _
					String.Compare(connection.DatabaseName, _shownDatabaseName, True) <> 0 Then
				_shownDatabaseName = connection.DatabaseName
				RaiseEvent ChangingDatabaseInConnection(Me, EventArgs.Empty)
			End If
			OnConnectionChanged()
		End Sub

		Private Sub RedisplaySelectedConnection()
			BeginLoad()
			Try
				_connectedServersList.Items(_connectedServersList.SelectedIndex) = _connectedServersList.SelectedItem
			Finally
				EndLoad()
			End Try
		End Sub

		Private Sub ServerType_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _accessRadio.CheckedChanged, _sqlServerRadio.CheckedChanged, _mySqlRadio.CheckedChanged, _oracleRadio.CheckedChanged
			Dim connection As DatabaseConnection = Me.CurrentConnection
			If IsLoading() OrElse connection Is Nothing OrElse Not CType(sender, RadioButton).Checked Then Return
			connection.TypeOfServer = SelectedServerType()
			ShowCurrentConnection()
			ConnectionInfo_Changed(sender, e)
		End Sub

		Private Function SelectedServerType() As DatabaseConnection.ServerType
			If _accessRadio.Checked Then Return DatabaseConnection.ServerType.MicrosoftAccess
			If _mySqlRadio.Checked Then Return DatabaseConnection.ServerType.MySqlServer
			If _oracleRadio.Checked Then Return DatabaseConnection.ServerType.OracleServer
			Return DatabaseConnection.ServerType.MicrosoftSqlServer
		End Function

		Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _addButton.Click
			MenuHandler(True)
		End Sub

		''' <summary>
		''' Another database of the selected server: a new connection with its server, type and
		''' account, whose database the user enters.
		''' </summary>
		Private Sub btnMultDb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _multDbButton.Click
			Dim current As DatabaseConnection = Me.CurrentConnection
			If current Is Nothing OrElse Not CheckMultipleDatabasesAvailable() Then Return
			Dim connection As New DatabaseConnection(current)
			connection.ConnectionName = DatabaseConnectionManager.NewConnectionLabel
			connection.DatabaseName = ""
			LoadConnection(connection)
		End Sub

		' A connection without a server yet is listed as a new server.
		Private Sub lstConnectedServers_Format(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles _connectedServersList.Format
			If String.IsNullOrEmpty(TryCast(e.Value, String)) Then e.Value = DatabaseConnectionManager.NewServerLabel
		End Sub

		''' <summary>
		''' Fills the list with the application's connections. reload=False keeps a list already
		''' filled and its selection.
		''' </summary>
		Friend Sub Initialize(ByVal reload As Boolean)
			If Not reload AndAlso _connectedServersList.Items.Count > 0 Then Return
			RaiseEvent StartProcessing(Me, EventArgs.Empty)
			BeginLoad()
			Try
				_connectedServersList.Items.Clear()
				_changedConnections.Clear()
				Me.ServerList = DesignerUtilities2.CreateDataAccess().GetConnections()
				For Each connection As DatabaseConnection In Me.ServerList
					_connectedServersList.Items.Add(connection)
				Next
				If _connectedServersList.Items.Count > 0 Then _connectedServersList.SelectedIndex = 0
				Me.CurrentListIndex = _connectedServersList.SelectedIndex
				_removeButton.Enabled = (_connectedServersList.Items.Count > 0)
				ShowCurrentConnection()
			Finally
				EndLoad()
				RaiseEvent EndProcessing(Me, EventArgs.Empty)
			End Try
		End Sub

		''' <summary>
		''' Selects the entry of the connection's name, adding the connection when the list has none.
		''' </summary>
		Friend Sub LoadConnection(ByVal connection As DatabaseConnection)
			If connection Is Nothing Then Return
			Dim index As Integer = IndexOfConnection(connection.ConnectionName)
			If index < 0 Then
				If connection.ConnectionName = DatabaseConnectionManager.NewConnectionLabel Then
					' A new connection gets the type of server checked now.
					connection.TypeOfServer = SelectedServerType()
					_changedConnections.Add(connection)
				End If
				index = _connectedServersList.Items.Add(connection)
			End If
			_connectedServersList.SelectedIndex = index
			Me.CurrentListIndex = index
			_removeButton.Enabled = True
			ShowCurrentConnection()
			OnConnectionChanged()
		End Sub

		''' <summary>
		''' Selects the list entry on the connection's server (and database when one matches too).
		''' Nothing leaves the selection as it is.
		''' </summary>
		Friend Sub SelectSpecifiedServer(ByVal connection As DatabaseConnection)
			If connection Is Nothing Then Return
			Dim serverMatch As Integer = -1
			For index As Integer = 0 To _connectedServersList.Items.Count - 1
				Dim item As DatabaseConnection = CType(_connectedServersList.Items(index), DatabaseConnection)
				If String.Compare(item.DatabaseServer, connection.DatabaseServer, True) = 0 Then
					If String.Compare(item.DatabaseName, connection.DatabaseName, True) = 0 Then
						serverMatch = index
						Exit For
					End If
					If serverMatch < 0 Then serverMatch = index
				End If
			Next
			If serverMatch >= 0 Then
				_connectedServersList.SelectedIndex = serverMatch
				Me.CurrentListIndex = serverMatch
			End If
		End Sub

		''' <summary>
		''' Removes the selected connection from the application and the list; confirm asks first.
		''' </summary>
		Friend Sub RemoveSelectedConnection(ByVal confirm As Boolean)
			Dim connection As DatabaseConnection = Me.CurrentConnection
			If connection Is Nothing Then Return
			If confirm AndAlso MessageBox.Show(Me, "Remove the connection to " & _connectedServersList.GetItemText(connection) & "?", "Application Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
				Return
			End If
			DesignerUtilities2.CreateDataAccess().RemoveConnection(connection.ConnectionName)
			Dim index As Integer = _connectedServersList.SelectedIndex
			_connectedServersList.Items.RemoveAt(index)
			Me.ServerList.Remove(connection)
			_changedConnections.Remove(connection)
			If _connectedServersList.Items.Count > 0 Then
				_connectedServersList.SelectedIndex = Math.Min(index, _connectedServersList.Items.Count - 1)
			End If
			Me.CurrentListIndex = _connectedServersList.SelectedIndex
			_removeButton.Enabled = (_connectedServersList.Items.Count > 0)
			ShowCurrentConnection()
			OnConnectionChanged()
		End Sub

		''' <summary>
		''' The wizard menu's commands: a new connection entry, or removing the selected one.
		''' </summary>
		Friend Sub MenuHandler(ByVal createNewConnection As Boolean)
			If createNewConnection Then
				Dim connection As New DatabaseConnection()
				connection.ConnectionName = DatabaseConnectionManager.NewConnectionLabel
				LoadConnection(connection)
			Else
				RemoveSelectedConnection(True)
			End If
		End Sub

		''' <summary>
		''' A copy of the selected connection, so the caller can set credentials without changing
		''' the listed one. Nothing when none is selected.
		''' </summary>
		Friend Function GetCurrentConnectionWithCredentials() As DatabaseConnection
			Dim connection As DatabaseConnection = Me.CurrentConnection
			If connection Is Nothing Then Return Nothing
			Return New DatabaseConnection(connection)
		End Function

		''' <summary>
		''' False, after telling the user what is missing and raising ConnectionValidationFailed,
		''' when no server is selected or the selected connection names none.
		''' </summary>
		Friend Function ValidateCurrentServer() As Boolean
			If String.IsNullOrEmpty(Me.CurrentServer) Then
				Dim message As String
				If Me.CurrentConnection Is Nothing Then
					message = "Click Add to add the database server of your application."
				ElseIf Me.CurrentConnection.TypeOfServer = DatabaseConnection.ServerType.MicrosoftAccess Then
					message = "Please enter the Microsoft Access database file of the connection."
				Else
					message = "Please enter the name of the database server of the connection."
				End If
				DesignerUtilities2.ShowMessage(Me, "Application Wizard", message)
				RaiseEvent ConnectionValidationFailed(Me, EventArgs.Empty)
				Return False
			End If
			Return True
		End Function

		''' <summary>
		''' Checks the selected server, then tests each connection added or changed in the list and
		''' writes it to the application; the first that fails is selected and False returned.
		''' </summary>
		Friend Function ValidateSelection() As Boolean
			If Not ValidateCurrentServer() Then Return False
			For Each connection As DatabaseConnection In _changedConnections.ToArray()
				_connectedServersList.SelectedItem = connection
				Dim isNew As Boolean = (connection.ConnectionName = DatabaseConnectionManager.NewConnectionLabel)
				If Not ValidateCurrentServer() OrElse Not ValidateConnection(connection) Then Return False
				_changedConnections.Remove(connection)
				RedisplaySelectedConnection()
				Dim action As EntityChangeEventArgs.EntityAction = EntityChangeEventArgs.EntityAction.Changed
				If isNew Then action = EntityChangeEventArgs.EntityAction.Added
				RaiseEvent ConnectionChanged(Me, New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.DBConnection, action, connection.ConnectionName, False))
			Next
			Me.ConnectionInformationChanged = False
			Return True
		End Function

		Private Function IndexOfConnection(ByVal connectionName As String) As Integer
			For index As Integer = 0 To _connectedServersList.Items.Count - 1
				If String.Compare(CType(_connectedServersList.Items(index), DatabaseConnection).ConnectionName, connectionName, True) = 0 Then
					Return index
				End If
			Next
			Return -1
		End Function

		Private Sub OnConnectionChanged()
			If IsLoading() Then Return
			Me.ConnectionInformationChanged = True
			RaiseEvent ConnectionChanged(Me, EventArgs.Empty)
		End Sub

		Private Sub lstConnectedServers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _connectedServersList.SelectedIndexChanged
			If IsLoading() Then Return
			ShowCurrentConnection()
			Me.CurrentListIndex = _connectedServersList.SelectedIndex
			OnConnectionChanged()
		End Sub

	End Class

	Friend Class DatabaseServerInfo
	End Class

	Friend Class ConnectionSettings
	End Class

	Friend Class LookupCache
	End Class

End Namespace
