' Keeps shared state for turning menu data into output through XSLT, and pairs a table definition
' with a page template. MenuTransformer stores its settings in Shared fields behind private Shared
' properties, so every caller in the process sees one copy. LoadMenu compiles Menu.xsl from the
' designer's PageTemplates folder on its first successful run and reuses the compiled transform.
' Definition is the only property that is not private.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace Designer

Class MenuTransformer

#Region " Private member variables "

	Friend Shared _menuModel As DatabaseConnectionWizardStep
	Friend Shared _codeGenerator As MenuTransformCodeGen
	Friend Shared _pageList As ArrayList
	Friend Shared _transformName As String
	Friend Shared _xsltArguments As XsltArgumentList
	Friend Shared _isCacheEnabled As Boolean = True
	Friend Shared _scriptPath As String
	Friend Shared _stylesheetPath As String
	Friend Shared _templateName As String
	Friend Shared _outputName As String
	Friend Shared _definition As ComponentDefinitions.ComponentDefinition

	''' <summary>
	''' The only instance field: each MenuTransformer instance creates its own MSXML2 DOM document,
	''' while all other state here is Shared.
	''' </summary>
	Friend _domDocument As New MSXML2.DOMDocument40Class
	Friend Shared _logWriter As StreamWriter
	''' <summary>
	''' Enables the XSLT document() function and disables embedded script blocks for every
	''' stylesheet loaded with these settings.
	''' </summary>
	Friend Shared _xsltSettings As New XsltSettings(True, False)
	Friend Shared _xmlResolver As New XmlUrlResolver()
	Friend Shared _menuTransform As XslCompiledTransform
	''' <summary>
	''' Set only after Load returns, so if loading throws the flag stays False and the next LoadMenu
	''' call tries again with a fresh transform.
	''' </summary>
	Friend Shared _isMenuLoaded As Boolean = False

#End Region

#Region " Properties "

	Private Shared Property MenuModel() As DatabaseConnectionWizardStep
		Get
			Return _menuModel
		End Get
		Set(ByVal value As DatabaseConnectionWizardStep)
			_menuModel = value
		End Set
	End Property

	Private Shared Property CodeGenerator() As MenuTransformCodeGen
		Get
			Return _codeGenerator
		End Get
		Set(ByVal value As MenuTransformCodeGen)
			_codeGenerator = value
		End Set
	End Property

	Private Shared Property PageList() As ArrayList
		Get
			Return _pageList
		End Get
		Set(ByVal value As ArrayList)
			_pageList = value
		End Set
	End Property

	Private Shared Property TransformName() As String
		Get
			Return _transformName
		End Get
		Set(ByVal value As String)
			_transformName = value
		End Set
	End Property

	Private Shared Property XsltArguments() As XsltArgumentList
		Get
			Return _xsltArguments
		End Get
		Set(ByVal value As XsltArgumentList)
			_xsltArguments = value
		End Set
	End Property

	Private Shared Property IsCacheEnabled() As Boolean
		Get
			Return _isCacheEnabled
		End Get
		Set(ByVal value As Boolean)
			_isCacheEnabled = value
		End Set
	End Property

	Private Shared Property ScriptPath() As String
		Get
			Return _scriptPath
		End Get
		Set(ByVal value As String)
			_scriptPath = value
		End Set
	End Property

	Private Shared Property StylesheetPath() As String
		Get
			Return _stylesheetPath
		End Get
		Set(ByVal value As String)
			_stylesheetPath = value
		End Set
	End Property

	Private Shared Property TemplateName() As String
		Get
			Return _templateName
		End Get
		Set(ByVal value As String)
			_templateName = value
		End Set
	End Property

	Private Shared Property OutputName() As String
		Get
			Return _outputName
		End Get
		Set(ByVal value As String)
			_outputName = value
		End Set
	End Property

	Friend Shared Property Definition() As ComponentDefinitions.ComponentDefinition
		Get
			Return _definition
		End Get
		Set(ByVal value As ComponentDefinitions.ComponentDefinition)
			_definition = value
		End Set
	End Property

#End Region

	' Load the style sheet for Menu.
	Friend Shared Sub LoadMenu()
		' Once the stylesheet has loaded, later calls return at once and keep the existing
		' compiled transform.
		If _isMenuLoaded Then Return

		Dim debugScriptEnabled As Boolean = False

		' False turns off debug information for the compiled transform.
		_menuTransform = New XslCompiledTransform(debugScriptEnabled)

		Dim timer As DateTime = DateTime.Now

		_menuTransform.Load(SharedUtils.GetDesignerPath("\CodeGenerator\PageTemplates", "Menu.xsl"), _xsltSettings, _xmlResolver)
		_isMenuLoaded = True

		Dim diff As TimeSpan = DateTime.Now.Subtract(timer)
		' Reports the elapsed load time to the console, measured from just before the stylesheet
		' was loaded.
		Console.WriteLine("'''''''''LOADED MENU in" & diff.TotalSeconds.ToString & "SECONDS")

	End Sub

	Friend Enum PageType
		Classic
		Html
	End Enum

End Class

''' <summary>
''' Carries a Schema.TableDefinition2 together with a PageTemplate; both are exposed as plain
''' properties over Friend fields and start as Nothing.
''' </summary>
Class ComponentContext
	Friend _components As Schema.TableDefinition2
	Friend _context As PageTemplate

	Friend Property Components() As Schema.TableDefinition2
		Get
			Return _components
		End Get
		Set(ByVal value As Schema.TableDefinition2)
			_components = value
		End Set
	End Property

	Friend Property Context() As PageTemplate
		Get
			Return _context
		End Get
		Set(ByVal value As PageTemplate)
			_context = value
		End Set
	End Property
End Class
End Namespace
