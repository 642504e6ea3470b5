Namespace DesignerUI.Editing
	Partial Friend Class RecordSet

		''' <summary>
		''' The name with a number appended when its alias is already counted: "OrdersFilterButton",
		''' then "OrdersFilterButton1", "OrdersFilterButton2" and so on. The name returned is not
		''' counted; IncrementCountOfValue does that.
		''' </summary>
		Friend Function NormalizeName(ByVal name As String) As String
			Dim candidate As String = name
			Dim num As Integer = 0
			While Me.HasAlias(candidate)
				num += 1
				candidate = name & num.ToString()
			End While
			Return candidate
		End Function

		''' <summary>
		''' Adds one to the count GetAliasCount reads for value (kept under its invariant upper-cased
		''' form), or takes one off when decrement is set; a count that reaches 0 is removed.
		''' </summary>
		Friend Sub IncrementCountOfValue(ByVal value As String, ByVal decrement As Boolean)
			Dim key As String = value.ToUpper(Globalization.CultureInfo.InvariantCulture)
			Dim count As Integer = Me.GetAliasCount(value) + If(decrement, -1, 1)
			If count > 0 Then
				Me.AliasIndex.Item(key) = count
			Else
				Me.AliasIndex.Remove(key)
			End If
		End Sub

	End Class
End Namespace
