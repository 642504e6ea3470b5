Partial Class OtherTabPage
	Inherits System.Windows.Forms.TabPage

	Friend treeControl As GalvaVik.DesignerUI.PageDesignerPanel
	Friend pageParser As Parser.ASPXParser

	Friend Sub New()
		' One parser per tab page, created before the designer controls and kept for the page's
		' lifetime.
		pageParser = New Parser.ASPXParser
		InitializeComponent()
	End Sub

	Friend ReadOnly Property DesignerPanel() As GalvaVik.DesignerUI.PageDesignerPanel
		Get
			Return treeControl
		End Get
	End Property

	Friend Sub SetModel(ByVal p_treeControl As GalvaVik.DesignerUI.PageDesignerPanel)

		' The tree is rebuilt at once from the new panel.
		treeControl = p_treeControl
		refreshTree()

	End Sub
End Class
