Imports System.IO
Imports System.Xml

Namespace Designer

    Partial Public Class DefinitionDocument

        ''' <summary>
        ''' Whether the file holds a definition document of the same kind as this one: well-formed
        ''' XML whose root element has this document's root name and DocType. A missing or
        ''' unreadable file is not valid.
        ''' </summary>
        Friend Function ValidateFile(ByVal filePath As String) As Boolean
            If Not File.Exists(filePath) Then Return False
            Dim fileDocument As New XmlDocument()
            fileDocument.XmlResolver = Nothing
            Try
                fileDocument.Load(filePath)
            Catch ex As XmlException
                Return False
            End Try
            Dim root As XmlElement = fileDocument.DocumentElement
            Return root IsNot Nothing AndAlso root.Name = Me.DefinitionElement.Name AndAlso _
                root.GetAttribute("DocType") = Me.DefinitionElement.GetAttribute("DocType")
        End Function

    End Class

    Partial Public Class TableDefinition2

        ''' <summary>The table's name (its TableName setting), "" when it has none.</summary>
        Friend Function GetTableName() As String
            Dim element As XmlElement = Me.DefinitionElement.Item("TableName")
            If element Is Nothing Then Return ""
            Return element.InnerText
        End Function

    End Class

End Namespace
