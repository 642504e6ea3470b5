Partial Class FieldLabelTabPage
	Inherits System.Windows.Forms.TabPage

	Friend WithEvents trFields As System.Windows.Forms.TreeView
End Class
