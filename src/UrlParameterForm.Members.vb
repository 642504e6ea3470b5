Partial Class UrlParameterForm

    ''' <summary>
    ''' Adds node and then, depth first, every markup node below it.
    ''' </summary>
    Private Sub recursivelyPopulateList(ByVal list As ArrayList, ByVal node As GalvaVik.DesignerUI.MarkupTreeNode)
        list.Add(node)
        For Each child As TreeNode In node.Nodes
            Dim markupChild As GalvaVik.DesignerUI.MarkupTreeNode = TryCast(child, GalvaVik.DesignerUI.MarkupTreeNode)
            If markupChild IsNot Nothing Then recursivelyPopulateList(list, markupChild)
        Next
    End Sub

End Class
