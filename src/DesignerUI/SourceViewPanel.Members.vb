Namespace DesignerUI

	Partial Friend Class SourceViewPanel

		''' <summary>
		''' The source counts as changed once it is marked Dirty or its editor holds unsaved edits;
		''' an edit found in the editor marks it Dirty.
		''' </summary>
		Private Function CheckModified() As Boolean
			If Not Dirty AndAlso HtmlSyntaxEditor IsNot Nothing AndAlso HtmlSyntaxEditor.Modified Then
				Dirty = True
			End If
			Return Dirty
		End Function

	End Class
End Namespace
