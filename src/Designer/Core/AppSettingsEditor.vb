Imports System.IO
Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' One key/value entry of an appSettings section (&lt;add key="..." value="..." /&gt;).
    ''' </summary>
    Friend Class AppSettingsItem
        Private ReadOnly _key As String
        Private _value As String

        Friend Sub New(ByVal key As String, ByVal value As String)
            _key = key
            _value = value
        End Sub

        Friend ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Friend Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Edits the appSettings section of a .config document: the entries are read once, changed in
    ''' memory, and written back into the document by Update, or into the file by Save.
    ''' </summary>
    Friend Class AppSettingsEditor
        Private ReadOnly _items As New List(Of AppSettingsItem)
        Private ReadOnly _removed As New List(Of String)
        Private ReadOnly _filePath As String
        Private ReadOnly _nsManager As XmlNamespaceManager

        ''' <summary>
        ''' Reads the appSettings entries of a document already loaded. With a namespace manager
        ''' the elements are looked up under its prefix "P" (the one WebConfigEditor registers).
        ''' </summary>
        Friend Sub New(ByVal doc As XmlDocument, ByVal nsManager As XmlNamespaceManager)
            _nsManager = nsManager
            ReadItems(doc)
        End Sub

        ''' <summary>
        ''' Reads the appSettings entries of a .config file; Save writes them back to it.
        ''' </summary>
        Friend Sub New(ByVal filePath As String)
            _filePath = filePath
            Dim doc As New XmlDocument()
            doc.Load(filePath)
            ReadItems(doc)
        End Sub

        Private Function SectionPath() As String
            If _nsManager Is Nothing Then Return "appSettings"
            Return "P:appSettings"
        End Function

        Private Sub ReadItems(ByVal doc As XmlDocument)
            If doc.DocumentElement Is Nothing Then Return
            Dim section As XmlNode = doc.DocumentElement.SelectSingleNode(SectionPath(), _nsManager)
            If section Is Nothing Then Return
            For Each node As XmlNode In section.ChildNodes
                If node.NodeType = XmlNodeType.Element AndAlso node.LocalName = "add" AndAlso node.Attributes("key") IsNot Nothing Then
                    Dim valueAttr As XmlAttribute = node.Attributes("value")
                    _items.Add(New AppSettingsItem(node.Attributes("key").Value, If(valueAttr Is Nothing, "", valueAttr.Value)))
                End If
            Next
        End Sub

        ''' <summary>
        ''' The entry with this key (case-sensitive, as .config keys are), or Nothing.
        ''' </summary>
        Friend Function Item(ByVal key As String) As AppSettingsItem
            For Each entry As AppSettingsItem In _items
                If entry.Key = key Then Return entry
            Next
            Return Nothing
        End Function

        Friend Sub Add(ByVal entry As AppSettingsItem)
            _items.Add(entry)
        End Sub

        Friend Sub Add(ByVal key As String, ByVal value As String)
            _items.Add(New AppSettingsItem(key, value))
        End Sub

        Friend Sub Remove(ByVal entry As AppSettingsItem)
            _items.Remove(entry)
            _removed.Add(entry.Key)
        End Sub

        ''' <summary>
        ''' Applies the edits made here to the appSettings section of doc (creating the section
        ''' under the root element when it is missing): removed keys are taken out, the entries
        ''' held here are written, and entries this editor never touched stay as they are.
        ''' </summary>
        Friend Sub Update(ByVal doc As XmlDocument)
            Dim root As XmlElement = doc.DocumentElement
            Dim section As XmlNode = root.SelectSingleNode(SectionPath(), _nsManager)
            If section Is Nothing Then
                section = doc.CreateElement("appSettings", root.NamespaceURI)
                root.AppendChild(section)
            End If
            Dim existing As New Dictionary(Of String, XmlElement)(StringComparer.Ordinal)
            Dim nodes As New List(Of XmlNode)
            For Each node As XmlNode In section.ChildNodes
                nodes.Add(node)
            Next
            For Each node As XmlNode In nodes
                If node.NodeType <> XmlNodeType.Element OrElse node.LocalName <> "add" OrElse node.Attributes("key") Is Nothing Then Continue For
                Dim key As String = node.Attributes("key").Value
                If (_removed.Contains(key) AndAlso Item(key) Is Nothing) OrElse existing.ContainsKey(key) Then
                    section.RemoveChild(node)
                Else
                    existing(key) = CType(node, XmlElement)
                End If
            Next
            For Each entry As AppSettingsItem In _items
                Dim add As XmlElement = Nothing
                If Not existing.TryGetValue(entry.Key, add) Then
                    add = doc.CreateElement("add", root.NamespaceURI)
                    add.SetAttribute("key", entry.Key)
                    section.AppendChild(add)
                End If
                add.SetAttribute("value", If(entry.Value, ""))
            Next
        End Sub

        ''' <summary>
        ''' Writes the entries into the file this editor was opened on. The rest of the file is
        ''' kept as it is.
        ''' </summary>
        Friend Sub Save()
            Dim doc As New XmlDocument()
            doc.Load(_filePath)
            Update(doc)
            SharedUtils.WriteXmlFile(_filePath, doc)
        End Sub
    End Class

End Namespace
