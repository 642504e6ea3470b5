Partial Class FieldLabelTabPage
	Inherits System.Windows.Forms.TabPage

	Friend treeControl As GalvaVik.DesignerUI.PageDesignerPanel

	Friend Sub New()
		InitializeComponent()
	End Sub

	Friend ReadOnly Property DesignerPanel() As GalvaVik.DesignerUI.PageDesignerPanel
		Get
			Return treeControl
		End Get
	End Property

	''' <summary>
	''' Rebuilds the tree at once, so the tree always matches the panel set last.
	''' </summary>
	Friend Sub SetModel(ByVal p_treeControl As GalvaVik.DesignerUI.PageDesignerPanel)
		treeControl = p_treeControl
		refreshTree()
	End Sub

	''' <summary>
	''' Switching AutoScroll off and back on makes the scroll bars recalculate for the new size.
	''' </summary>
	Private Sub OnResizeRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
		Me.AutoScroll = False
		Me.AutoScroll = True
	End Sub

End Class
