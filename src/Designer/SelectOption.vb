' Represents one value/display pair for an HTML select list. ParseOptions builds an array of them
' from comma-separated text. CompareTo and CompareByDisplay order them by display text.
' RenderOption writes an OPTION element and marks it SELECTED when its value matches the selected
' text.
Option Strict On

Namespace Designer
Class SelectOption
	Implements IComparable

	Friend ItemValue As String
	Friend DisplayText As String

	Friend Sub New(ByVal value As String, ByVal display As String)
		Me.Value = value
		Me.Display = display
	End Sub

	Friend Property Value() As String
		Get
			Return ItemValue
		End Get
		Set(ByVal value As String)
			ItemValue = value
		End Set
	End Property

	Friend Property Display() As String
		Get
			Return DisplayText
		End Get
		Set(ByVal value As String)
			DisplayText = value
		End Set
	End Property

	''' <summary>
	''' Sorts by Display using String.CompareTo. An object of any other type makes this return 1, so
	''' this item sorts after it.
	''' </summary>
	Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
		If obj.GetType() Is Me.GetType() Then
			Dim li As SelectOption = CType(obj, SelectOption)
			Return Me.Display.CompareTo(li.Display)
		Else
			Return 1
		End If
	End Function

	Public Function CompareByDisplay(ByVal obj As SelectOption) As Integer
		Return Me.Display.CompareTo(obj.Display)
	End Function

	''' <summary>
	''' Matching ignores case, because both sides are upper-cased with the invariant culture. With
	''' multiSelect, selected is a comma list, and both sides are wrapped in commas so only whole
	''' entries match. Example: "ab,c" becomes ",AB,C,", which contains ",C," but not ",A,". Spaces
	''' after commas are kept, so "a, b" does not match the value "b".
	''' </summary>
	Public Function RenderOption(Optional ByVal selected As String = "", Optional ByVal multiSelect As Boolean = False) As String

		Dim isSelected As String = ""
        Dim selectedUC As String = ""
        If Not IsNothing(selected) AndAlso selected <> "" Then
            selectedUC = selected.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
        End If

		Dim valueUC As String = Value.ToUpper(System.Globalization.CultureInfo.InvariantCulture)

		If multiSelect Then
			If ("," & selectedUC & ",").IndexOf("," & valueUC & ",", StringComparison.InvariantCulture) >= 0 Then
				isSelected = "SELECTED"
			End If
        Else
            If selectedUC = valueUC Then
                isSelected = "SELECTED"
            End If
        End If
		Return String.Format("<OPTION VALUE=""{0}"" {2}>{1}</OPTION>", HtmlControls.HtmlEncodeText(Value), HtmlControls.EncodeWithNbsp(Display), isSelected)
	End Function

	Friend Shared Function ParseOptions(ByVal str As String) As SelectOption()
        Dim result As ArrayList = New ArrayList()
        ' Nothing or blank input yields an empty array.
        If (Not IsNothing(str)) AndAlso str.Trim.Length > 0 Then
            Dim decoder As BaseClasses.Utils.DelimitedDecoder = New BaseClasses.Utils.DelimitedDecoder(","C)
            Dim cols As ArrayList = decoder.Decode((str + vbCrLf), -1, 2)
            If (Not IsNothing(cols) AndAlso cols.Count > 0) Then
                cols = CType(cols(0), ArrayList)
                If (Not IsNothing(cols) AndAlso cols.Count > 0) Then
                    Dim i As Integer
                    ' Reads the first decoded row as value/display pairs. An unpaired last item is
                    ' dropped, so a row of 1,One,2,Two,3 gives two options.
                    For i = 0 To (cols.Count - 1) Step 2
                        If (i + 1 < cols.Count) Then
                            result.Add(New SelectOption(CStr(cols(i)), CStr(cols(i + 1))))
                        End If
                    Next
                End If
            End If
        End If
        Return CType(result.ToArray(GetType(SelectOption)), SelectOption())
    End Function
End Class
End Namespace
