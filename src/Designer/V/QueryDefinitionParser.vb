Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace Designer.V

    ''' <summary>Reads and writes a query definition as the XML a table definition keeps (QueryDefinitionType).</summary>
    Friend Class QueryDefinitionParser

        ''' <summary>The query of the XML text; Nothing for empty text.</summary>
        Friend Shared Function Parse(ByVal queryXml As String) As QueryDefinition
            If String.IsNullOrEmpty(queryXml) Then Return Nothing
            Dim doc As New XmlDocument
            doc.LoadXml(queryXml)
            Return QueryDefinition.FromElement(doc.DocumentElement)
        End Function

        Friend Shared Function Serialize(ByVal query As QueryDefinition) As String
            If query Is Nothing Then Return ""
            Return query.ToElement(New XmlDocument, "QueryDefinition").OuterXml
        End Function

    End Class

End Namespace
