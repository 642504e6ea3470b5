Imports System.IO
Imports System.Xml

Namespace Designer

    Partial Class ExclusionList

        ''' <summary>
        ''' Reads the words of Exclusions.xml (Exclusions/Word/Name); words longer than
        ''' MaxWordLength are left out. Without the file the list is empty.
        ''' </summary>
        Private Sub Init()
            Dim words As New List(Of String)
            If File.Exists(ExclusionsFile) Then
                Dim doc As New XmlDocument()
                doc.Load(ExclusionsFile)
                For Each node As XmlNode In doc.SelectNodes("/" & ExclusionsRoot & "/" & WordElement & "/" & NameElement)
                    Dim word As String = node.InnerText.Trim()
                    If word <> "" AndAlso word.Length <= MaxWordLength Then words.Add(word)
                Next
            End If
            WordList = words.ToArray()
        End Sub

    End Class

End Namespace
