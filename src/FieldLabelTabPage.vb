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
	''' One node per column of the panel, carrying a field label item named after the column's
	''' display name. Without a panel the tree stays empty.
	''' </summary>
	Private Sub refreshTree()
		trFields.BeginUpdate()
		Try
			trFields.Nodes.Clear()
			If treeControl Is Nothing OrElse treeControl.ControlItems Is Nothing Then Return
			For Each column As GalvaVik.Designer.InternalNamedTable In treeControl.ControlItems
				Dim table As New GalvaVik.Designer.ColumnInfo()
				table.ColumnName = column.FieldName
				table.DisplayName = column.DisplayName
				table.[Alias] = column.TableAliasName
				Dim node As TreeNode = trFields.Nodes.Add(column.DisplayName)
				node.Tag = New FieldLabelDragItem(column.DisplayName, column.FieldName, table, True)
			Next
		Finally
			trFields.EndUpdate()
		End Try
	End Sub

	''' <summary>
	''' Switching AutoScroll off and back on makes the scroll bars recalculate for the new size.
	''' </summary>
	Private Sub OnResizeRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
		Me.AutoScroll = False
		Me.AutoScroll = True
	End Sub

End Class
