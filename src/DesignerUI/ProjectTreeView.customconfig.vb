Namespace DesignerUI
    Partial Friend Class ProjectTreeView

        ''' <summary>
        ''' The node at a path of node texts separated by "\" (e.g. "Pages\Orders"), compared
        ''' without regard to case: the first part names a node anywhere in the tree, the next parts
        ''' its children in turn. Nothing when there is no such node.
        ''' </summary>
        Friend Function FindNodeByNodePath(ByVal nodePath As String) As TypedTreeNode
            Dim parts() As String = nodePath.Split("\"c)
            Dim node As TreeNode = FindNodeByText(Nodes, parts(0))
            For index As Integer = 1 To parts.Length - 1
                If node Is Nothing Then Exit For
                node = FindChildByText(node.Nodes, parts(index))
            Next
            Return TryCast(node, TypedTreeNode)
        End Function

        ''' <summary>The first node of that text in the collection or below it, depth first.</summary>
        Private Shared Function FindNodeByText(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
            Dim found As TreeNode = FindChildByText(nodes, text)
            If Not found Is Nothing Then Return found
            For Each child As TreeNode In nodes
                found = FindNodeByText(child.Nodes, text)
                If Not found Is Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>The node of that text among the collection's own nodes.</summary>
        Private Shared Function FindChildByText(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
            For Each child As TreeNode In nodes
                If String.Compare(child.Text, text, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                    Return child
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Loads the node's folder again from disk, so new code files show up below it.</summary>
        Friend Sub RefreshNode(ByVal node As TypedTreeNode)
            RefreshNodeTree(node)
        End Sub

        ''' <summary>
        ''' Loads the database node again, so tables linked since show up; the node becomes the
        ''' selected one only with selectNode, else the selection stays where it was.
        ''' </summary>
        Friend Sub RefreshDatabaseNode(ByVal selectNode As Boolean)
            If DatabaseNodeField Is Nothing Then Return
            Dim selected As TreeNode = SelectedNode
            RefreshNodeTree(DatabaseNodeField)
            If Not selectNode AndAlso Not selected Is Nothing AndAlso selected.TreeView Is Me Then
                SelectedNode = selected
            End If
        End Sub

    End Class
End Namespace
