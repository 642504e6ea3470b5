Namespace DesignerUI

	Partial Class DataBindingEditor

		''' <summary>Takes the WHERE clause rows off the panel and reads the bindings anew.</summary>
		Friend Sub ResetControls()
			Me.WhereClausesPanelControl.Controls.Clear()
			Me.InitializeBindings()
		End Sub

	End Class

End Namespace
