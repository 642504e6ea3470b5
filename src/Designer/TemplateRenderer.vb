' Loads a template file, strips "##" comments, and fills ${name} placeholders from a
' TemplateValues dictionary. LoadTemplate must run first to fill _output. RenderTemplate then
' substitutes in place and returns the text.
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions


Namespace Designer
	Class TemplateRenderer

		Friend _output As StringBuilder

        Friend Shared LineMarkerPattern As Regex = New Regex("\#\#")

		Public Sub New()
		End Sub

		Friend Function RenderTemplate(ByVal values As TemplateValues) As String
			Dim value As String
			Dim dictionary As IDictionary = values.GetValues()
			Dim item As DictionaryEntry
			Dim target As String
			' Each replacement changes _output itself, so a second render works on text that is
			' already substituted. Hashtable order is unspecified, so a value that contains
			' another ${key} may or may not be substituted.
			For Each item In dictionary
				value = CStr(item.Value)
				target = CStr("${" + item.Key + "}")

				_output.Replace(target, value)
			Next
			Return _output.ToString()
		End Function

		Friend Function LoadTemplate(ByVal fileName As String) As Object
			If Not File.Exists(fileName) Then
				Throw New ArgumentException("Template file " + fileName + " does not exist")
			End If
			Dim content As String = ReadFiles(fileName)
			_output = New StringBuilder(content)
		End Function

		''' <summary>
		''' Every kept line ends with CRLF, whatever line endings the file had.
		''' </summary>
		Private Function ReadFiles(ByVal fileName As String) As String
			Dim reader As StreamReader = File.OpenText(fileName)
			Dim Content As StringBuilder = New StringBuilder(2048)
			Do While (reader.Peek() <> (-1))
				Content.Append(ReplaceHashComments(reader.ReadLine()))
			Loop
			reader.Close()
			Return Content.ToString()
		End Function

		''' <summary>
		''' Keeps the text before the first "##", plus CRLF. A line with no marker is kept whole. A
		''' line whose text before the marker is only whitespace is dropped. So "Dim x ## note"
		''' becomes "Dim x ", and "   ## note" disappears.
		''' </summary>
		Private Function ReplaceHashComments(ByVal line As String) As String
			Dim text As String
			Dim s As String() = LineMarkerPattern.Split(line)
			If (s.Length = 1) Then
				Return (line + vbCrLf)
			End If
			text = s(0).Trim()
			If (text.Length = 0) Then
				Return ""
			End If
			Return (s(0) + vbCrLf)
		End Function

	End Class
End Namespace
