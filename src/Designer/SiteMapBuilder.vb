' Edits an XML site map held in an XmlDocument. InsertSorted places a node among its siblings
' according to the numeric "order" attribute. RemoveNode deletes the node returned by FindNode for
' a key, and if that leaves the parent empty, RemoveEmptyParents prunes each ancestor that ends up
' with no children. The constants give the element and attribute names the site map uses.
Imports System.Xml

Namespace Designer
    Partial Friend Class SiteMapBuilder
        Friend Const NodeElementName As String = "siteMapNode"
        Friend Const SiteMapElementName As String = "siteMap"
        Friend Const TitleAttributeName As String = "title"
        Friend Const DescriptionAttributeName As String = "description"
        Friend Const UrlAttributeName As String = "url"
        Friend Const ImageUrlAttributeName As String = "imageUrl"
        Friend Const RolesAttributeName As String = "roles"
        Friend Const OrderAttributeName As String = "order"

        Friend _xmlDocument As XmlDocument
        Friend _filePath As String

        Private Property Document() As XmlDocument
            Get
                Return _xmlDocument
            End Get
            Set(ByVal value As XmlDocument)
                _xmlDocument = value
            End Set
        End Property

        Friend Property FilePath() As String
            Get
                Return _filePath
            End Get
            Set(ByVal value As String)
                _filePath = value
            End Set
        End Property

        ''' <summary>
        ''' Walks the children in document order and inserts newNode before the first child whose
        ''' order is greater than newNode's; a child without an order attribute counts as 0.
        ''' Example: for children with orders 1, 3 and 5 and a new order of 3, the node goes before
        ''' the 5, so equal orders keep the order in which they were inserted. Any exception, such
        ''' as a non-numeric order or a non-element child failing the cast in For Each, falls back
        ''' to appending the node at the end.
        ''' </summary>
        Friend Sub InsertSorted(ByVal parent As XmlElement, ByVal newNode As XmlElement)
            Try
                Dim child As XmlElement
                Dim inserted As Boolean = False
                If IsNothing(parent.ChildNodes) OrElse parent.ChildNodes.Count = 0 Then
                    parent.AppendChild(newNode)
                    Return
                End If

                For Each child In parent.ChildNodes
                    Dim order As Integer
                    Dim orderText As String = child.GetAttribute("order")
                    order = 0
                    If orderText <> "" Then
                        order = CInt(orderText)
                    End If
                    ' newNode's order is parsed again for each child. If newNode has no order
                    ' attribute, CInt of the empty text throws, and the Catch appends the node at
                    ' the end.
                    If order > CInt(newNode.GetAttribute("order")) Then
                        parent.InsertBefore(newNode, child)
                        inserted = True
                        ' The loop exits straight after InsertBefore, so it never keeps
                        ' enumerating a child list that has just changed.
                        Exit For
                    End If
                Next

                If Not inserted Then
                    parent.AppendChild(newNode)
                End If
            Catch ex As Exception
                parent.AppendChild(newNode)
            End Try
        End Sub

        Friend Sub RemoveNode(ByVal key As String)
            Dim node As XmlElement = FindNode(key)
            If node IsNot Nothing Then
                Dim parent As XmlElement = CType(node.ParentNode, XmlElement)
                parent.RemoveChild(node)
                ' Pruning runs only when this removal left the parent with no children.
                If Not parent.HasChildNodes Then
                    RemoveEmptyParents(parent)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Climbs the tree, removing each element that has no child nodes. It stops at an element
        ''' whose parent is not an XmlElement; the document element's parent is the XmlDocument, so
        ''' the root element itself is never removed.
        ''' </summary>
        Private Sub RemoveEmptyParents(ByVal element As XmlElement)
            If Not element.HasChildNodes Then
                Dim parent As XmlElement = TryCast(element.ParentNode, XmlElement)
                If parent IsNot Nothing Then
                    parent.RemoveChild(element)
                    RemoveEmptyParents(parent)
                End If
            End If
        End Sub

        Private Function GetAttributeValue(ByVal element As XmlElement, ByVal attributeName As String) As String
            ' Returns Nothing for a null element, for a null or blank attribute name, and for an
            ' attribute that is absent.
            If Not (element Is Nothing) AndAlso Not (attributeName Is Nothing) AndAlso Not (attributeName.Trim() = "") Then
                Dim attribute As XmlAttribute = element.Attributes(attributeName)
                If attribute Is Nothing Then
                    Return Nothing
                End If
                Return attribute.Value
            End If
            Return Nothing
        End Function
    End Class
End Namespace
