Imports System.Xml

Namespace Designer.CodeGenerator

    Partial Friend Class ComponentLoader

        ''' <summary>
        ''' Reads a layout (IML) file into its XML form (GEN:ISDROOTELEMENT). A template is read
        ''' without the well-formedness check, as the markup loader reads .xsl files.
        ''' </summary>
        Friend Shared Function LoadLayoutXml(ByVal layoutPath As String, ByVal isTemplate As Boolean) As XmlElement
            Dim content As String = IO.File.ReadAllText(ImlParser.ImlParserUtil.LocalPath(layoutPath))
            Dim root As ImlParser.IsdRootElement = ImlParser.Parser.ParseText(content, Not isTemplate)
            Return New ImlParser.IsdXmlSerializer().Visit(root)
        End Function

    End Class

End Namespace
