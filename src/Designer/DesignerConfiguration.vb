' Holds the designer's configuration as one lazily created instance. The first read of Instance
' builds it, and the private constructor points the shared configuration path at
' ConfigurationOptions.xml under the designer path before reading it. GetFileColumnConfig hands
' out the option hashtable itself, and the key constants name its entries.
Option Strict On
Option Explicit On

Namespace Designer
Partial Class DesignerConfiguration
	Friend Const ConfigurationOptionsKey As String = "ConfigurationOptions"
	Friend Const ConfigurationOptionsName As String = "ConfigurationOptions"

	Friend Const FileColumnOptionsKey As String = "FileColumnOptions"
	Friend Const ImageKey As String = "Image"
	Friend Const FileKey As String = "File"
	Friend Const NameKey As String = "Name"
	Friend Const CompanionFieldKey As String = "CompanionField"

	Friend Shared SharedConfigPath As String
	Friend _optionTable As Hashtable = New Hashtable()

	Friend Shared _sharedInstance As DesignerConfiguration = Nothing

	'  // This must be a singleton since it is read in from XML
	Private Sub New()
		Me.ConfigurationFile = SharedUtils.GetDesignerPath("", "ConfigurationOptions.xml")
		Me.ReadConfiguration()
	End Sub

	''' <summary>
	''' Backed by the Shared SharedConfigPath field, so setting it through any instance changes the
	''' path for every reader of that field.
	''' </summary>
	Private Property ConfigurationFile() As String
		Get
			Return SharedConfigPath
		End Get
		Set(ByVal value As String)
			SharedConfigPath = value
		End Set
	End Property

	Friend ReadOnly Property GetFileColumnConfig() As Hashtable
		Get
			Return _optionTable
		End Get
	End Property

	Friend Shared ReadOnly Property Instance() As DesignerConfiguration
		Get
			If _sharedInstance Is Nothing Then
				_sharedInstance = New DesignerConfiguration()
				_sharedInstance.ReadConfiguration()
			End If
			Return _sharedInstance
		End Get
	End Property

	Private Sub LoadOptions()
	End Sub
End Class
End Namespace
