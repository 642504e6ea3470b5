Imports System.IO

Namespace DesignerUI
	Partial Friend Class SourceFileLocator

		''' <summary>
		''' True when the file at path has its source file (FindSourceFile) on disk, or, with
		''' codeBehind, its code-behind file (FindCodeBehindFile).
		''' </summary>
		Friend Shared Function HasTaggedSource(ByVal path As String, Optional ByVal codeBehind As Boolean = False) As Boolean
			If path = "" Then Return False
			Dim found As String
			If codeBehind Then
				found = FindCodeBehindFile(path)
			Else
				found = FindSourceFile(path)
			End If
			Return Not String.IsNullOrEmpty(found) AndAlso File.Exists(found)
		End Function

	End Class
End Namespace
