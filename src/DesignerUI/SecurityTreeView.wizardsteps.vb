Namespace DesignerUI

	Partial Friend Class FieldsTabPage

		''' <summary>
		''' Builds the page for its size: the fields tree fills it, and the page scrolls when its
		''' content does not fit.
		''' </summary>
		Private Sub NewResized()
			Me.TreeFieldsControl = New TreeView()
			Me.TreeFieldsControl.Dock = DockStyle.Fill
			Me.Controls.Add(Me.TreeFieldsControl)
			Me.AutoScroll = True
		End Sub

		''' <summary>
		''' Brings the page up to date with the current model: its tab shows the model's tab name,
		''' and without a model the fields tree is emptied.
		''' </summary>
		Private Sub UpdateTabPageCallBack()
			If Me.CurrentModel Is Nothing Then
				Me.TreeFieldsControl.Nodes.Clear()
				Return
			End If
			If Not String.IsNullOrEmpty(Me.CurrentModel.TabName) Then Me.Text = Me.CurrentModel.TabName
		End Sub

	End Class

End Namespace
