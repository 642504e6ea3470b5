' Extends TreeView to track an active step node and a flag named for suppressing node selection.
Namespace DesignerUI

	Friend Class NavigationTree
		Inherits System.Windows.Forms.TreeView

		Friend _activeStep As MarkupTreeNode


		Friend Sub New()
			_activeStep = Nothing
			' With HideSelection set to False, the selected node stays highlighted after the tree
			' loses focus.
			Me.HideSelection = False
			Me.DisableNodeSelection = False
		End Sub


		Friend Property DisableNodeSelection() As Boolean
			Get
				Return _suppressSelection
			End Get
			Set(ByVal Value As Boolean)
				_suppressSelection = Value
			End Set
		End Property

		Friend _suppressSelection As Boolean

	End Class

End Namespace
