Imports System.Xml
Imports GalvaVik.Designer.ImlParser

Namespace Designer
    Partial Friend Class TemplateDocument

        ''' <summary>
        ''' Parses the template file's IML into its XML form, with GEN mapped to the IML namespace.
        ''' </summary>
        Private Sub Load(ByVal template As String)
            Dim root As IsdRootElement = New Y.MarkupLoader().LoadDocument(template)
            _serializer = New IsdXmlSerializer()
            _node = _serializer.Visit(root)
            _namespaceManager = New XmlNamespaceManager(_node.OwnerDocument.NameTable)
            _namespaceManager.AddNamespace(IsdXmlSerializer.Prefix, IsdXmlSerializer.NameSpaceUri)
        End Sub

    End Class
End Namespace
