' Holds the state and helper logic of a WinForms editor for one substitution step, whose settings
' are read from and written to XML elements in the GEN namespace. The constructor builds the
' controls, runs editor setup, then attaches the event handlers. LoadResourceList fills a sorted
' resource cache once, for the culture stored in session state. The Select helpers build XPath
' queries of the form .//GEN:ELEMENT[@GEN:NAME='value'] and need a namespace manager that maps the
' GEN prefix. Both resource combo box events lead to UpdateResourceValue.
Namespace DesignerUI.ConfigWizard
Partial Class SubstitutionStepEditor

	Friend _substitutionNode As System.Xml.XmlNode

	''' <summary>
	''' The XPath helpers below write this prefix literally, so any namespace manager passed to them
	''' must bind GEN to the document's namespace.
	''' </summary>
	Friend Const NamespacePrefix As String = "GEN"

	''' <summary>
	''' Cache filled by LoadResourceList; Nothing means it has not been loaded yet or the last load
	''' failed.
	''' </summary>
	Friend _resourceList As System.Collections.SortedList

	Friend Const DisplaysAsPrefix As String = "Displays as: "
	''' <summary>
	''' HasSubstitutionValues treats Nothing and an empty list alike, while GetSubstitutionValues
	''' returns the field as-is, which may be Nothing.
	''' </summary>
	Friend _substitutionValues As System.Collections.SortedList
	Friend _pendingValue As String

	' The ISX file serializer for this control.
	Friend _xmlSerializer As GalvaVik.Designer.ImlParser.IsdXmlSerializer

	' Data structures to maintain context
	Friend _componentAttributes As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup

	Friend _substitutionTable As Hashtable

	Friend _isDirty As Boolean = False
    Friend _namespaceManager As System.Xml.XmlNamespaceManager

    Friend _designerSettings As GalvaVik.Designer.CodeCustomization

    Friend Const PleaseSelectText As String = "<Please Select>"
    Friend _isValueChanged As Boolean
    Friend _isResourceLoaded As Boolean
    Friend _isInitializing As Boolean = False

    Friend Const InvalidText As String = "Invalid"
    Friend Const CopiedToText As String = "will be copied to"

	Friend Sub New()
		MyBase.New()
		InitializeComponent()
		' Handlers are attached only after InitializeComponent and InitializeEditor, so events
		' raised while those set up the controls do not reach these handlers.
		InitializeEditor()
		AddHandler SubstitutionsListBox.SelectedIndexChanged, AddressOf SubstitutionsListBox_SelectedIndexChanged
		AddHandler VerticalSplitter.SplitterMoved, AddressOf VerticalSplitter_SplitterMoved
		AddHandler ChildControlComboBox.SelectedValueChanged, AddressOf ChildControlComboBox_SelectedValueChanged
		AddHandler ParentControlComboBox.SelectedValueChanged, AddressOf ParentControlComboBox_SelectedValueChanged
		AddHandler SubstitutionValuesListBox.SelectedIndexChanged, AddressOf SubstitutionValuesListBox_SelectedIndexChanged
		AddHandler BrowseButton.Click, AddressOf BrowseButton_Click
		AddHandler ValueTextBox.TextChanged, AddressOf ValueTextBox_TextChanged
		AddHandler EnterResourcePanel.Leave, AddressOf EnterResourcePanel_Leave
		AddHandler FirstRadioButton.CheckedChanged, AddressOf FirstRadioButton_CheckedChanged
		AddHandler SecondRadioButton.CheckedChanged, AddressOf SecondRadioButton_CheckedChanged
	End Sub

	Friend Property SubstitutionTable() As Hashtable
		Get
			Return _substitutionTable
		End Get
		Set(ByVal value As Hashtable)
			_substitutionTable = value
		End Set
	End Property

	Friend Property ComponentAttributes() As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
		Get
			Return _componentAttributes
		End Get
		Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup)
			_componentAttributes = value
		End Set
	End Property

	Private Property Serializer() As GalvaVik.Designer.ImlParser.IsdXmlSerializer
		Get
			Return _xmlSerializer
		End Get
		Set(ByVal value As GalvaVik.Designer.ImlParser.IsdXmlSerializer)
			_xmlSerializer = value
		End Set
	End Property

	Private Property NamespaceManager() As System.Xml.XmlNamespaceManager
		Get
			Return _namespaceManager
		End Get
		Set(ByVal value As System.Xml.XmlNamespaceManager)
			_namespaceManager = value
		End Set
	End Property

	Friend Property IsDirty() As Boolean
		Get
			Return _isDirty
		End Get
		Set(ByVal value As Boolean)
			_isDirty = value
		End Set
	End Property

	Friend Function LoadResourceList() As System.Collections.SortedList
		' Later calls return the cached list, so a change of culture after a successful load is
		' not picked up.
		If Not IsNothing(_resourceList) Then
			Return _resourceList
		End If
		Try
			_resourceList = New System.Collections.SortedList
			Dim resourceSet As System.Resources.ResXResourceSet
			Dim culture As System.Globalization.CultureInfo
			Dim resourceManager As System.Resources.ResourceManager = GalvaVik.Designer.DesignerCache.GetGlobalResourceManager()
			Dim cultureName As String = CStr(GalvaVik.Designer.SessionState.Item("DesignerUICulture"))
			If cultureName Is Nothing Then
				' This exception is caught below, so a missing culture only logs a warning and
				' leaves the list unloaded.
				Throw New ArgumentNullException("Cannot determine current culture:SessionState.Item:DesignerUICulture", "Designer internal error")
			End If
			culture = New System.Globalization.CultureInfo(cultureName)
			' With both flags False, the manager returns only a set already loaded for this exact
			' culture, with no parent-culture fallback. If it returns Nothing, GetEnumerator
			' fails, and that failure is also handled by the Catch.
			resourceSet = CType(resourceManager.GetResourceSet(culture, False, False), System.Resources.ResXResourceSet)
			Dim enumerator As IDictionaryEnumerator = resourceSet.GetEnumerator()
			While enumerator.MoveNext()
				' SortedList.Add throws on a duplicate key, which also ends up in the Catch.
				_resourceList.Add(enumerator.Key, enumerator.Value)
			End While
			LoadResourceList = _resourceList
		Catch ex As Exception
			ex = New Exception("Error initializing resource list for application " & GalvaVik.Designer.DesignerContext.GetApplicationShortName(), ex)
			GalvaVik.Designer.DesignerUtilities.LogCaughtException(ex, "", "CustomConfigParameterSubstitutionStep.GetResourceList()", EventLogEntryType.Warning)
			' Resetting the cache lets the next call try again. The function then returns Nothing
			' because no return value was set.
			_resourceList = Nothing
		End Try
	End Function

	Friend Function SelectElementNodes(ByVal node As System.Xml.XmlNode, ByVal elementName As String, ByVal nameValue As String, ByVal nsManager As System.Xml.XmlNamespaceManager) As System.Xml.XmlNodeList
		' The element name is upper-cased, so elementName "field" with nameValue "Id" gives
		' .//GEN:FIELD[@GEN:NAME='Id']. A null or blank nameValue adds no filter.
		Dim xpath As String = ".//GEN:" & BaseClasses.Utils.StringUtils.InvariantUCase(elementName.ToUpper())
		If nameValue IsNot Nothing AndAlso nameValue.Trim() <> "" Then
			xpath = xpath & "[@GEN:NAME='" & nameValue & "']"
		End If
		Return node.SelectNodes(xpath, nsManager)
	End Function

	Friend Function SelectElement(ByVal node As System.Xml.XmlNode, ByVal elementName As String, ByVal nameValue As String, ByVal nsManager As System.Xml.XmlNamespaceManager) As System.Xml.XmlElement
		Dim xpath As String = ".//GEN:" & BaseClasses.Utils.StringUtils.InvariantUCase(elementName.ToUpper())
		If nameValue IsNot Nothing AndAlso nameValue.Trim() <> "" Then
			xpath = xpath & "[@GEN:NAME='" & nameValue & "']"
		End If
		' Returns the first matching descendant in document order, or Nothing when none matches.
		Return CType(node.SelectSingleNode(xpath, nsManager), System.Xml.XmlElement)
	End Function

	Friend Function SelectNode(ByVal node As System.Xml.XmlNode, ByVal elementName As String, ByVal nameValue As String, ByVal nsManager As System.Xml.XmlNamespaceManager) As System.Xml.XmlNode
		Dim xpath As String = ".//GEN:*"
		' An empty elementName matches any GEN element, so only the optional name filter narrows
		' the search.
		If Not elementName.Equals("") Then
			xpath = ".//GEN:" & BaseClasses.Utils.StringUtils.InvariantUCase(elementName.ToUpper())
		End If
		If nameValue IsNot Nothing AndAlso nameValue.Trim() <> "" Then
			xpath = xpath & "[@GEN:NAME='" & nameValue & "']"
		End If
		Return node.SelectSingleNode(xpath, nsManager)
	End Function

	Friend Function SelectAllNodes(ByVal node As System.Xml.XmlNode, ByVal nameValue As String, ByVal nsManager As System.Xml.XmlNamespaceManager) As System.Xml.XmlNodeList
		' Returns every GEN-namespace descendant, optionally limited to those whose GEN:NAME
		' equals nameValue.
		Dim xpath As String = ".//GEN:*"
		If nameValue IsNot Nothing AndAlso nameValue.Trim() <> "" Then
			xpath = xpath & "[@GEN:NAME='" & nameValue & "']"
		End If
		Return node.SelectNodes(xpath, nsManager)
	End Function

	Friend Function IsNotReservedName(ByVal name As String) As Boolean
		Select Case name
			' The comparison is case-sensitive against "TEMPLATE" and "GROUP", so only the
			' upper-case forms count as reserved. For example, "template" returns True.
			Case "Template".ToUpper(), "Group".ToUpper()
				Return False
		End Select
		Return True
	End Function

	Private Sub ShowTableFieldPanel()
		ShowCustomValuePanel(CustomValuePanelTypes.TableFieldPanel)
	End Sub

	Private Function FindListItemIndex(ByVal listBox As System.Windows.Forms.ListBox, ByVal value As String) As Integer
		Dim index As Integer = 0
		' Each item is cast to a web ListItem, so the list must hold only that type. The match
		' ignores case: for items "a","B", looking up "b" returns 1, and a value with no match
		' returns -1.
		For Each item As System.Web.UI.WebControls.ListItem In listBox.Items
			If BaseClasses.Utils.StringUtils.InvariantLCase(item.Value) = BaseClasses.Utils.StringUtils.InvariantLCase(value) Then
				Return index
			End If
			index += 1
		Next
		Return -1
	End Function

	Friend Function HasSubstitutionValues() As Boolean
		If IsNothing(_substitutionValues) Then
			Return False
		End If
		If _substitutionValues.Count < 1 Then
			Return False
		End If
		Return True
	End Function

	Friend Function GetSubstitutionValues() As System.Collections.SortedList
		Return _substitutionValues
	End Function

	Friend Sub ApplyPassthroughValue(ByVal value As GalvaVik.Designer.ComponentDefinitions.PassthroughValue)
		' Values are loaded when the control is unsited or running outside design mode, so nothing
		' is applied while it is hosted in a designer.
		If Me.Site Is Nothing OrElse Not Me.Site.DesignMode Then
			LoadPassthroughValue(value)
		End If
	End Sub

	Private Sub ResourceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourceComboBox.SelectedIndexChanged
		' Picking an item and typing free text both go through UpdateResourceValue, so each path
		' updates the stored resource value in the same way.
		UpdateResourceValue()
	End Sub

	Private Sub ResourceComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourceComboBox.TextChanged
		UpdateResourceValue()
	End Sub
End Class
End Namespace
