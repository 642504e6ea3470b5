' Wraps a template behind three read-only properties that expose the serializer, node and
' namespace manager fields. The constructor only passes the template text to Load, and because the
' fields are Friend, other code in the assembly can also assign them directly.
Imports System.Xml
Imports GalvaVik.Designer.ImlParser

Namespace Designer
    Partial Friend Class TemplateDocument
        Friend _serializer As IsdXmlSerializer
        Friend _node As XmlNode
        Friend _namespaceManager As XmlNamespaceManager

        Friend Sub New(ByVal template As String)
            Me.Load(template)
        End Sub

        Friend ReadOnly Property Serializer() As IsdXmlSerializer
            Get
                Return _serializer
            End Get
        End Property

        Friend ReadOnly Property Node() As XmlNode
            Get
                Return _node
            End Get
        End Property

        Friend ReadOnly Property NamespaceManager() As XmlNamespaceManager
            Get
                Return _namespaceManager
            End Get
        End Property

    End Class
End Namespace
