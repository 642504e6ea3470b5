' Provides a wizard control for choosing a database server and its connection, and forwards the
' outcome to a hosting wizard step through a set of events. The On... methods re-raise events so
' the host can react without reaching into child controls. Construction is bracketed by BeginLoad
' and EndLoad, so IsLoading reports true while controls are being built. ValidateConnection
' verifies a connection and then adds or updates it through a DatabaseConnectionManager. A missing
' feature is reported by CheckMultipleDatabasesAvailable before any multi-database work.
#Region "Namespaces"

Imports BaseClasses
Imports BaseClasses.Configuration
Imports GalvaVik.Designer

#End Region

Namespace DesignerUI

	Partial Friend Class DatabaseServerSelection

#Region "Public Class Constants"

		Friend Const SearchingMessage As String = "Searching for databases..."

#End Region


#Region "Public events"

		''' <summary>
		''' Each delegate fixes the signature of the event of the same name below. Only KeyPressed
		''' carries KeyEventArgs; the rest pass plain EventArgs.
		''' </summary>
		Friend Delegate Sub KeyPressedHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
		Friend Delegate Sub SelectionChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
		Friend Delegate Sub CompletedHandler(ByVal sender As Object, ByVal e As EventArgs)
		Friend Delegate Sub ReadyHandler(ByVal sender As Object, ByVal e As EventArgs)
		Friend Delegate Sub AvailabilityChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
		Friend Delegate Sub DismissedHandler(ByVal sender As Object, ByVal e As EventArgs)

		''' <summary>
		''' The On... relay methods raise these events, and the FinishButtonDisabled setter raises
		''' AvailabilityChanged.
		''' </summary>
		Friend Event KeyPressed As KeyPressedHandler
		Friend Event SelectionChanged As SelectionChangedHandler
		Friend Event Completed As CompletedHandler
		Friend Event Ready As ReadyHandler
		Friend Event AvailabilityChanged As AvailabilityChangedHandler
		Friend Event Dismissed As DismissedHandler

#End Region


#Region "Member variables"

		Friend _isRefreshing As Boolean = False
		''' <summary>
		''' Holds the nesting count of BeginLoad calls not yet matched by EndLoad; zero means no
		''' load is in progress.
		''' </summary>
		Friend _busyDepth As Integer = 0
		''' <summary>
		''' Starts True and is set True again on every list click; nothing shown here sets it back
		''' to False.
		''' </summary>
		Friend _isServerListClicked As Boolean = True
		Friend _isClosing As Boolean = False
		Friend _serverInfo As DatabaseServerInfo
		Friend _configuration As StringEncryptor
		Friend _connectionSettings As ConnectionSettings
		Friend _lookupCache As LookupCache
		Friend _wizardHost As DataBoundControl
		''' <summary>
		''' Backing field read and written by FinishButtonDisabled.
		''' </summary>
		Friend _isAvailable As Boolean = False
		Friend WithEvents _multDbButton As Button
		Friend _wizardState As Integer = -2
		Friend _wizard As AppWizard = Nothing
		''' <summary>
		''' Created on first read of ServerList.
		''' </summary>
		Friend _servers As System.Collections.ArrayList
		Friend _isEnabled As Boolean = False

#End Region


		''' <summary>
		''' BeginLoad comes before InitializeComponent so that handlers fired during setup see
		''' IsLoading as true. EndLoad sits in Finally so the depth returns to its old value even if
		''' setup throws.
		''' </summary>
		Friend Sub New()
			Try
				BeginLoad()

				' This call is required by the Windows Form Designer.
				InitializeComponent()

				InitializeControls()
			Finally
				EndLoad()
			End Try
		End Sub


#Region "Public properties"

		Friend Property WizardHost() As DataBoundControl
			Get
				Return _wizardHost
			End Get
			Set(ByVal Value As DataBoundControl)
				_wizardHost = Value
			End Set
		End Property

		''' <summary>
		''' The setter raises AvailabilityChanged on every assignment, even when the value does not
		''' change.
		''' </summary>
		Friend Property FinishButtonDisabled() As Boolean
			Get
				Return _isAvailable
			End Get
			Set(ByVal Value As Boolean)
				_isAvailable = Value
				RaiseEvent AvailabilityChanged(Me, New EventArgs)
			End Set
		End Property

		''' <summary>
		''' The getter replaces Nothing with a new empty list, so it never returns Nothing, even
		''' after the setter assigns Nothing.
		''' </summary>
		Friend Property ServerList() As System.Collections.ArrayList
			Get
				If IsNothing(_servers) Then
					_servers = New ArrayList
				End If
				Return _servers
			End Get
			Set(ByVal Value As System.Collections.ArrayList)
				_servers = Value
			End Set
		End Property

		Friend Property IsEnabled() As Boolean
			Get
				Return _isEnabled
			End Get
			Set(ByVal Value As Boolean)
				_isEnabled = Value
			End Set
		End Property

#End Region


#Region "Reentrancy"

		''' <summary>
		''' Every call must be paired with EndLoad, or IsLoading stays true.
		''' </summary>
		Friend Sub BeginLoad()
			_busyDepth += 1
		End Sub


		Friend Sub EndLoad()
			' Clamping at zero means an unmatched EndLoad leaves the depth at 0 rather than -1.
			If _busyDepth > 0 Then
				_busyDepth -= 1
			End If
		End Sub

		''' <summary>
		''' For example, two BeginLoad calls and one EndLoad leave the depth at 1, so this returns
		''' True.
		''' </summary>
		Friend Function IsLoading() As Boolean
			Return (_busyDepth > 0)
		End Function

#End Region


		''' <summary>
		''' Tests the connection against its server; a connection that opens is written to the
		''' application (added, or updated when it has an entry already), one that does not gives
		''' the user the server's message and raises ConnectionValidationFailed.
		''' </summary>
		Friend Function ValidateConnection(ByVal connection As DatabaseConnection) As Boolean
			Dim manager As DatabaseConnectionManager = DesignerUtilities2.CreateDataAccess()
			Dim message As String = ""
			' On failure, message holds the text shown to the user below.
			Dim isValid As Boolean = SchemaLookup.VerifyConnection(connection, message, True)
			If Not isValid Then
				DesignerUtilities2.ShowMessage(Me, "Application Wizard", message)
				RaiseEvent ConnectionValidationFailed(Me, EventArgs.Empty)
			ElseIf manager.GetConnection(connection.ConnectionName) Is Nothing Then
				isValid = manager.AddConnection(connection)
			Else
				isValid = manager.UpdateConnection(connection)
			End If
			Return isValid
		End Function


		''' <summary>
		''' The relays pass the original sender through rather than Me, so subscribers see the inner
		''' control that fired the event.
		''' </summary>
		Friend Sub OnKeyPressed(ByVal sender As Object, ByVal e As KeyEventArgs)
			RaiseEvent KeyPressed(sender, e)
		End Sub


		Friend Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent SelectionChanged(sender, e)
		End Sub


		Friend Sub OnCompleted(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent Completed(sender, e)
		End Sub


		Friend Sub OnReady(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent Ready(sender, e)
		End Sub


		Friend Sub OnDismissed(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent Dismissed(sender, e)
		End Sub


		''' <summary>
		''' Passes the manager's active connection straight to LoadConnection.
		''' </summary>
		Private Sub LoadActiveConnection()
			Dim manager As DatabaseConnectionManager = DesignerUtilities2.CreateDataAccess()
			Dim connection As DatabaseConnection = manager.GetActiveConnection()
			Me.LoadConnection(connection)
		End Sub


		Private Sub lstConnectedServers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _connectedServersList.Click
			Me._isServerListClicked = True
		End Sub


		Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _removeButton.Click
			Me.RemoveSelectedConnection(True)
		End Sub


		Private Sub lnkSystemRequirements_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles _systemRequirementsLink.LinkClicked
			HelpLauncher.ShowHelpTopic(Me, "SystemRequirements")
		End Sub


		Private Sub lnkProductionServer_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles _productionServerLink.LinkClicked
			HelpLauncher.ShowHelpTopic(Me, "AppWizardStep3b")
		End Sub


		''' <summary>
		''' Returns False after showing the edition message, which is parented to Me.Parent. When
		''' the feature is present it returns True without any prompt.
		''' </summary>
		Private Function CheckMultipleDatabasesAvailable() As Boolean
			If Not DesignerUtilities2.HasMultipleDatabaseFeature() Then
				Dim message As String = "This feature is not available in GalvaVik Designer " & EditionManager.GetEdition() & " Edition."
				message &= vbCrLf
				message &= "To upgrade, contact GalvaVik at sales@vendor.example."
				DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", message)
				Return False
			End If
			Return True
		End Function

	End Class
End Namespace
