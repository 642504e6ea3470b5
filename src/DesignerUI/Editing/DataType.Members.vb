Namespace DesignerUI.Editing
	Partial Friend Class RecordItem

		''' <summary>
		''' Same rule as RecordSet.CheckCallAllowed: outside initialization a guarded setter warns
		''' (unless RecordSet.TestMode, or the warning was dismissed with Cancel) and goes on.
		''' </summary>
		Friend Function CheckCallAllowed(ByVal functionName As String) As Boolean
			If Not (RecordSet.TestMode OrElse RecordSet.CallErrorDismissed OrElse Me.InitializingFlag) Then
				If MessageBox.Show("You cannot and should not call the " & functionName & " function/property from your area of code.", "Invalid Function Call", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
					RecordSet.CallErrorDismissed = True
				End If
			End If
			Return True
		End Function

		''' <summary>
		''' True while the record is bound to an editor item, that is, shown on the page.
		''' </summary>
		Friend ReadOnly Property IsSelected() As Boolean
			Get
				Return Not IsNothing(Me.BoundItemValue)
			End Get
		End Property

		''' <summary>
		''' What saving must do with the record: Create when it is shown now but was not at first,
		''' Delete when it was shown and no longer is, Move when it stays shown at another index.
		''' </summary>
		Friend Function GetActionType() As ActionType
			If Me.IsSelected AndAlso Not Me.WasShownFlag Then Return ActionType.Create
			If Not Me.IsSelected AndAlso Me.WasShownFlag Then Return ActionType.Delete
			If Me.IsSelected AndAlso Me.IndexValue <> Me.OriginalIndexValue Then Return ActionType.Move
			Return ActionType.None
		End Function

	End Class

	Partial Friend Class FieldRecord

		''' <summary>
		''' The value the record carries, such as a flag's setting; "" while none is set.
		''' </summary>
		Friend Property Value As String = ""

	End Class
End Namespace
