Option Strict On
Option Explicit On

Imports System.Xml

Namespace Designer
Partial Class DesignerConfiguration

	''' <summary>
	''' Reads ConfigurationOptions.xml: each Image or File element under FileColumnOptions is kept in
	''' the option table under its Name. A missing file leaves the table empty.
	''' </summary>
	Private Sub ReadConfiguration()
		_optionTable.Clear()
		If Not System.IO.File.Exists(ConfigurationFile) Then Return
		Dim doc As New XmlDocument()
		doc.Load(ConfigurationFile)
		Dim options As XmlNode = doc.SelectSingleNode(ConfigurationOptionsName & "/" & FileColumnOptionsKey)
		If options Is Nothing Then Return
		For Each node As XmlNode In options.ChildNodes
			Dim element As XmlElement = TryCast(node, XmlElement)
			If element IsNot Nothing AndAlso (element.Name = ImageKey OrElse element.Name = FileKey) Then
				_optionTable(element.GetAttribute(NameKey)) = element
			End If
		Next
	End Sub

End Class
End Namespace
