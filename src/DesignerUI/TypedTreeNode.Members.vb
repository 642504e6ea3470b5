Namespace DesignerUI
    Partial Class TypedTreeNode

        ''' <summary>
        ''' The layout file (.html) of the page the node stands for; Nothing for a node that is not
        ''' a page. The code-behind under a page shares the page's layout.
        ''' </summary>
        Friend LayoutFile As String

        ''' <summary>
        ''' The child with this name, made (in text order) when there is none yet. A child found
        ''' again is unmarked, so a refresh keeps it. Unless dontSaveTree is set, the tree is
        ''' flagged as changed.
        ''' </summary>
        Friend Function CreateChildNode(ByVal name As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer, ByVal typeOfNode As TreeNodeType, ByVal nodeStatus As TreeNodeStatusType, ByVal dontSaveTree As Boolean) As TypedTreeNode
            Dim child As TypedTreeNode = TryCast(FindNodeByKey(name, False), TypedTreeNode)
            If child Is Nothing Then
                child = New TypedTreeNode(name, imageIndex, selectedImageIndex, typeOfNode, nodeStatus)
                AddNode(child)
                If typeOfNode = TreeNodeType.VisualBasicCodeBehind OrElse typeOfNode = TreeNodeType.CSharpCodeBehind Then
                    child.LayoutFile = LayoutFile
                End If
                If Not dontSaveTree AndAlso TypeOf TreeView Is BaseTreeView Then
                    CType(TreeView, BaseTreeView).OnNodesChanged()
                End If
            Else
                child.MarkedFlag = False
                child.NodeStatus = nodeStatus
            End If
            Return child
        End Function
    End Class
End Namespace
