Option Strict On
Option Explicit On

Imports System.Xml

Namespace Designer

    Partial Friend Class ReservedWordRegistry

        ''' <summary>
        ''' Loads ReservedWords.XML from the designer folder: the global prefix and suffix, and each
        ''' Word's Name keyed by its invariant upper case. A missing file leaves the table empty.
        ''' </summary>
        Friend Sub Initialize()
            WordTable = New System.Collections.Hashtable
            Dim path As String = SharedUtils.GetDesignerPath("", "ReservedWords.XML")
            If Not System.IO.File.Exists(path) Then Return
            Dim xDoc As New XmlDocument
            xDoc.Load(path)
            Prefix = GetSimpleSetting(GlobalPrefixKey, xDoc)
            Suffix2 = GetSimpleSetting(GlobalSuffixKey, xDoc)
            For Each nameNode As XmlNode In xDoc.SelectNodes("/" & ReservedWordsKey & "/" & WordKey & "/Name")
                WordTable(nameNode.InnerText.ToUpperInvariant()) = nameNode.InnerText
            Next
        End Sub

    End Class

End Namespace
