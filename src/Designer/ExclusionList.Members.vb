Imports System.Xml

Namespace Designer
	Partial Class ExclusionList

		''' <summary>
		''' Reads the Name of each Word under Exclusions in the exclusions file; a missing file gives
		''' an empty list.
		''' </summary>
		Private Sub Init()
			Dim words As New ArrayList
			If System.IO.File.Exists(ExclusionsFile) Then
				Dim doc As New XmlDocument
				doc.Load(ExclusionsFile)
				For Each nameNode As XmlNode In doc.SelectNodes("/" & ExclusionsRoot & "/" & WordElement & "/" & NameElement)
					words.Add(nameNode.InnerText)
				Next
			End If
			WordList = CType(words.ToArray(GetType(String)), String())
		End Sub

	End Class
End Namespace
