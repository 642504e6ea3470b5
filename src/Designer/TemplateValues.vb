' Stores template placeholder values by name in a Hashtable. SetValue adds a value or overwrites
' it, and GetValues hands the same table to TemplateRenderer, which replaces each ${name} with the
' value stored under that name.
Option Strict On
Option Explicit On


Namespace Designer
	Class TemplateValues

		Friend ValueTable As IDictionary

		Public Sub New()
			ValueTable = New Hashtable
		End Sub

		Friend Function SetValue(ByVal name As String, ByVal value As Object) As Object
			If ValueTable.Contains(name) Then
				ValueTable.Item(name) = value
			Else
				ValueTable.Add(name, value)
			End If
		End Function

		Friend Function GetDefaultName() As String
			Return ""
		End Function

		Friend Function GetValue(ByVal key As String) As Object
			Return Nothing
		End Function

		Friend Function GetValues() As IDictionary
			Return ValueTable
		End Function
	End Class
End Namespace
