' A tree node that keeps a case-insensitive index of its direct children by text, plus a subclass
' that tags each node with a kind, a status and a description. AddNode places a child in the node
' collection and registers it in the parent's Hashtable under its lowercased text. FindNodeByKey
' reads that index, optionally searching down through descendants. UnregisterNode and
' DetachFromParent take entries out of it again, so the index and the Nodes collection stay in
' step only when nodes are added and removed through these methods.
Namespace DesignerUI

Class KeyedTreeNode
    Inherits TreeNode

    Friend Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer)
        Me.Text = text
        Me.ImageIndex = imageIndex
        Me.SelectedImageIndex = selectedImageIndex
        ' Each node owns its own table, so a single lookup covers only direct children.
        NodesByKey = New Hashtable()
    End Sub

    ''' <summary>
    ''' AddNode clears this flag on every node it adds. TypedTreeNode hides it with an enum property
    ''' of the same name, so the declared type of the reference decides which one is read.
    ''' </summary>
    Friend Property NodeType() As Boolean
        Get
            Return MarkedFlag
        End Get
        Set(ByVal Value As Boolean)
            MarkedFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' Return a reference to the deeply nested KeyedTreeNode child node
    ''' midst all the children.
    ''' </summary>
    Friend Function FindNodeByKey(ByVal fileName As String, _
                                  Optional ByVal checkChildrenRecursively As Boolean = False) _
                                  As KeyedTreeNode
        Dim childNode As KeyedTreeNode
        Dim grandChildNode As KeyedTreeNode

        ' Lowercasing both the stored key and the searched name makes the match ignore case.
        If NodesByKey.ContainsKey(BaseClasses.Utils.StringUtils.InvariantLCase(fileName)) Then
            Return CType(NodesByKey.Item(BaseClasses.Utils.StringUtils.InvariantLCase(fileName)), KeyedTreeNode)
        End If

        If checkChildrenRecursively Then
            ' The search is depth-first: each child checks its own table before its children, so a
            ' match under an earlier child wins over a shallower match under a later one. The loop
            ' variable casts each child, so every child must be a KeyedTreeNode.
            For Each childNode In Me.Nodes
                grandChildNode = childNode.FindNodeByKey(fileName, True)
                If Not IsNothing(grandChildNode) Then
                    FindNodeByKey = grandChildNode
                    Exit Function
                End If
            Next
        End If

        FindNodeByKey = Nothing
    End Function

    Friend Function FindNodeByText(ByVal fileName As String) As KeyedTreeNode
        Dim childNode As KeyedTreeNode
        For Each childNode In Me.Nodes
            ' This scans only direct children and reads their current Text, so it still finds a
            ' node renamed after it was added, unlike FindNodeByKey.
            If BaseClasses.Utils.StringUtils.InvariantUCase(childNode.Text).CompareTo(BaseClasses.Utils.StringUtils.InvariantUCase(fileName)) = 0 Then
                Return childNode
            End If
        Next
        Return Nothing
    End Function

    Friend Function AddNode(ByVal node As KeyedTreeNode, Optional ByVal sortByText As Boolean = True) As KeyedTreeNode
        Dim oldNode As KeyedTreeNode

        ' A node already among the children keeps its position and is only re-registered.
        If (Nodes.IndexOf(node) < 0) Then
            If sortByText Then
                Dim insertIndex As Integer = 0
                Dim childNode As TreeNode
                For Each childNode In Nodes
                    ' Insertion stops before the first child that sorts after the new text, and
                    ' ties go after existing ones. For example, with "Alpha" and "Gamma", "beta"
                    ' passes "ALPHA", stops at "GAMMA" and goes in at index 1.
                    If BaseClasses.Utils.StringUtils.InvariantUCase(childNode.Text).CompareTo(BaseClasses.Utils.StringUtils.InvariantUCase(node.Text)) = 1 Then
                        Exit For
                    End If
                    insertIndex += 1
                Next
                Nodes.Insert(insertIndex, node)
            Else
                Nodes.Add(node)
            End If
        End If

        ' Hashtable.Add throws if another child with the same text, ignoring case, is already
        ' registered; the same node is registered once. The key is the text at the time of adding, and a later change of Text does
        ' not update it.
        Dim key As String = BaseClasses.Utils.StringUtils.InvariantLCase(node.Text)
        ' Hashtable.Item returns Nothing for a missing key, so a new key reaches Add.
        If Not NodesByKey.Item(key) Is node Then
            NodesByKey.Add(key, node)
        End If
        ' The call binds through the KeyedTreeNode type, so on a TypedTreeNode it clears
        ' MarkedFlag and leaves the enum NodeType unchanged.
        node.NodeType = False
        Return oldNode
    End Function

    Friend Sub UnregisterNode(ByVal node As KeyedTreeNode)
        Dim dictNode As Object

        If IsNothing(node) Then
            Exit Sub
        End If

        ' Only this node's own table is checked. The removal is by key, so whichever node was
        ' registered under that text is dropped.
        dictNode = FindNodeByKey(node.Text, False)
        If IsNothing(dictNode) Then
            Exit Sub
        End If

        NodesByKey.Remove(BaseClasses.Utils.StringUtils.InvariantLCase(node.Text))
    End Sub

    Friend Sub DetachFromParent()
        Dim parentNode As KeyedTreeNode

        ' Parent is read before Remove because Remove clears it, which would leave the key behind
        ' in the old parent's table. A top-level node has no parent and is only removed.
        parentNode = CType(Parent, KeyedTreeNode)
        If Not IsNothing(parentNode) Then
            parentNode.UnregisterNode(Me)
        End If
        Remove()
    End Sub

#Region "data members"
    Friend NodesByKey As Hashtable
    Friend MarkedFlag As Boolean
#End Region

End Class

Class TypedTreeNode
    Inherits KeyedTreeNode

    Friend Enum TreeNodeType
        ApplicationDocumentation = 0
        Ascx = 1
        Aspx = 2
        BaseClassesDocumentation = 3
        Config = 4
        CSharpClass = 5
        CSharpCodeBehind = 6
        DatabaseConnection = 7
        DatabaseQuery = 8
        DatabaseTable = 9
        DatabaseView = 10
        Folder = 11
        Generic = 12
        Html = 13
        Image = 14
        Sql = 15
        StyleSheet = 16
        VisualBasicClass = 17
        VisualBasicCodeBehind = 18
        Report = 19
        Word = 20
        Sitemap = 21
    End Enum

    Friend Enum TreeNodeStatusType
        Active = 0
        Inactive = 1
        Outdated = 2
    End Enum

    Friend Sub New(ByVal text As String, _
                   ByVal imageIndex As Integer, _
                   ByVal selectedImageIndex As Integer, _
                   ByVal typeOfNode As TypedTreeNode.TreeNodeType, _
                   ByVal nodeStatus As TreeNodeStatusType)
        ' NodeDesc is not set here and stays Nothing until assigned.
        MyBase.New(text, imageIndex, selectedImageIndex)
        NodeTypeValue = typeOfNode
        StatusValue = nodeStatus
    End Sub

    Friend Shadows Property NodeType() As TreeNodeType
        Get
            Return NodeTypeValue
        End Get
        Set(ByVal Value As TreeNodeType)
            NodeTypeValue = Value
        End Set
    End Property

    Friend Property NodeStatus() As TreeNodeStatusType
        Get
            Return StatusValue
        End Get
        Set(ByVal Value As TreeNodeStatusType)
            StatusValue = Value
        End Set
    End Property

    Friend Property NodeDesc() As String
        Get
            Return SourceValue
        End Get
        Set(ByVal Value As String)
            SourceValue = Value
        End Set
    End Property

#Region "data members"
    Friend NodeTypeValue As TreeNodeType
    Friend StatusValue As TreeNodeStatusType
    Friend SourceValue As String
#End Region

End Class

End Namespace
