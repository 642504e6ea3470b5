Imports System.Xml

Namespace DataAccess

    ''' <summary>Layout definitions kept in the designer's cache.</summary>
    Public NotInheritable Class LayoutDefinitionCache

        Private Sub New()
        End Sub

        ''' <summary>
        ''' One parsed layout file: its path, its parsed tree and the tree serialized as XML.
        ''' </summary>
        Public Class CacheEntry

            Friend ReadOnly FilePath As String
            Friend ReadOnly Root As Designer.ImlParser.IsdRootElement
            Friend ReadOnly Manifest As XmlElement

            Friend Sub New(ByVal filePath As String, ByVal root As Designer.ImlParser.IsdRootElement, ByVal manifest As XmlElement)
                Me.FilePath = filePath
                Me.Root = root
                Me.Manifest = manifest
            End Sub

        End Class

    End Class

End Namespace
