' Turns an IML template string into an XML DOM that can be queried. The parser builds a tree from
' the text, and a serializer visits that tree to produce the root XmlNode. A namespace manager
' bound to that node's document exposes the result to XPath under the "IML" prefix. All work
' happens in the constructor, and the three properties only read what it built.
Namespace Designer
    Class ImlTemplateDom

        Public Sub New(ByVal template As String)
            ParseTemplate(template)
        End Sub

        Private Sub ParseTemplate(ByVal template As String)
            Dim parser As New GalvaVik.Designer.ImlParser.FastImlParser
            Dim tree As GalvaVik.Designer.ImlParser.IsdRootElement = parser.Parse(template)
            m_XmlSerializer = New GalvaVik.Designer.ImlParser.IsdXmlSerializer
            ' Goes through the xmlSerializer property, so the field has to be assigned on the line
            ' above first, or this would be called on Nothing.
            m_RootNode = xmlSerializer.Visit(tree)

            ' The manager uses the owner document's NameTable, so XPath queries against rootNode
            ' that carry an "IML:" prefix resolve to the serializer's namespace URI.
            m_namespaceManager = New System.Xml.XmlNamespaceManager(m_RootNode.OwnerDocument.NameTable)
            m_namespaceManager.AddNamespace("IML", GalvaVik.Designer.ImlParser.IsdXmlSerializer.NameSpaceUri)
        End Sub

        Private m_XmlSerializer As GalvaVik.Designer.ImlParser.IsdXmlSerializer
        Public ReadOnly Property xmlSerializer() As GalvaVik.Designer.ImlParser.IsdXmlSerializer
            Get
                Return m_XmlSerializer
            End Get
        End Property

        Private m_RootNode As System.Xml.XmlNode
        Public ReadOnly Property rootNode() As System.Xml.XmlNode
            Get
                Return m_RootNode
            End Get
        End Property

        Private m_namespaceManager As System.Xml.XmlNamespaceManager
        Public ReadOnly Property nameSpaceManager() As System.Xml.XmlNamespaceManager
            Get
                Return m_namespaceManager
            End Get
        End Property

    End Class
End Namespace
