Partial Class UrlParameterForm

	''' <summary>
	''' Adds node and then, depth first, every node below it.
	''' </summary>
	Private Sub recursivelyPopulateList(ByVal list As ArrayList, ByVal node As GalvaVik.DesignerUI.MarkupTreeNode)
		list.Add(node)
		For Each child As GalvaVik.DesignerUI.MarkupTreeNode In node.Nodes
			recursivelyPopulateList(list, child)
		Next
	End Sub

End Class
