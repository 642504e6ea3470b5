Imports GalvaVik.Designer.ComponentDefinitions.Resources

Namespace Designer.Y

    Partial Friend Class MarkupLoader

        ''' <summary>The IML tokens of the markup, in order.</summary>
        Private Function GetIMLMarkup(ByVal markup As UnicodeString) As GalvaVik.Designer.ImlParser.TokenManager
            Return GalvaVik.Designer.ImlParser.TokenManager.Scan(markup.Value)
        End Function

    End Class

End Namespace
