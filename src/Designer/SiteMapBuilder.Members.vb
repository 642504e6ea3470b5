Imports System.Xml

Namespace Designer
    Partial Friend Class SiteMapBuilder

        ''' <summary>
        ''' The first siteMapNode, in document order, whose url is the key; Nothing if none.
        ''' </summary>
        Private Function FindNode(ByVal key As String) As XmlElement
            For Each node As XmlElement In Document.GetElementsByTagName(NodeElementName)
                If node.GetAttribute(UrlAttributeName) = key Then Return node
            Next
            Return Nothing
        End Function

    End Class
End Namespace
