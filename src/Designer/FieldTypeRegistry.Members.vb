Namespace Designer
Partial Friend Class FieldTypeRegistry

	''' <summary>
	''' A column's case can be set when its field type offers case options.
	''' </summary>
	Private Shared Function HasCaseOptions(ByVal column As GalvaVik.Designer.Schema.ColumnDefinition) As Boolean
		Return GetCaseOptions(column.Type).Count > 0
	End Function

End Class
End Namespace
