Namespace CSharpUtilities.CustomControls

    ''' <summary>
    ''' A tree view in which several nodes can be selected: a click selects one node, Ctrl+click
    ''' adds or removes a node, Shift+click selects the visible nodes between the last clicked node
    ''' and this one. The selected nodes are drawn highlighted and listed in SelectedNodes.
    ''' </summary>
    Public Class MultiSelectTreeView
        Inherits System.Windows.Forms.TreeView

        Private _selectedNodes As New ArrayList()
        Private _lastNode As TreeNode

        ''' <summary>
        ''' The selected nodes. Assigning a list makes exactly those nodes the selection.
        ''' </summary>
        Friend Property SelectedNodes() As ArrayList
            Get
                Return _selectedNodes
            End Get
            Set(ByVal value As ArrayList)
                RemoveHighlight(_selectedNodes)
                _selectedNodes = If(value, New ArrayList())
                Highlight(_selectedNodes)
            End Set
        End Property

        Protected Overrides Sub OnBeforeSelect(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            MyBase.OnBeforeSelect(e)
            Dim node As TreeNode = e.Node
            If e.Cancel OrElse node Is Nothing Then Return
            Dim modifiers As Keys = Control.ModifierKeys
            If (modifiers And Keys.Control) = Keys.Control Then
                If _selectedNodes.Contains(node) Then
                    _selectedNodes.Remove(node)
                    RemoveHighlight(New ArrayList(New TreeNode() {node}))
                    e.Cancel = True
                Else
                    _selectedNodes.Add(node)
                End If
            ElseIf (modifiers And Keys.Shift) = Keys.Shift AndAlso _lastNode IsNot Nothing Then
                Dim range As New ArrayList()
                Dim first As TreeNode = If(_lastNode.Bounds.Y <= node.Bounds.Y, _lastNode, node)
                Dim last As TreeNode = If(first Is node, _lastNode, node)
                Dim current As TreeNode = first
                While current IsNot Nothing
                    range.Add(current)
                    If current Is last Then Exit While
                    current = current.NextVisibleNode
                End While
                Me.SelectedNodes = range
            Else
                Dim only As New ArrayList()
                only.Add(node)
                Me.SelectedNodes = only
            End If
            If Not e.Cancel Then _lastNode = node
        End Sub

        Protected Overrides Sub OnAfterSelect(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            Highlight(_selectedNodes)
        End Sub

        Private Sub Highlight(ByVal nodes As ArrayList)
            For Each node As TreeNode In nodes
                node.BackColor = SystemColors.Highlight
                node.ForeColor = SystemColors.HighlightText
            Next
        End Sub

        Private Sub RemoveHighlight(ByVal nodes As ArrayList)
            For Each node As TreeNode In nodes
                node.BackColor = Me.BackColor
                node.ForeColor = Me.ForeColor
            Next
        End Sub

    End Class

    ''' <summary>
    ''' A tree view whose nodes carry check boxes, the checked nodes being the selection; checking
    ''' a node checks or clears its child nodes with it.
    ''' </summary>
    Friend Class TreeViewMultiSelectVer2
        Inherits System.Windows.Forms.TreeView

        Private _checkingChildren As Boolean

        Friend Sub New()
            Me.CheckBoxes = True
        End Sub

        Protected Overrides Sub OnAfterCheck(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If _checkingChildren Then Return
            _checkingChildren = True
            Try
                CheckChildren(e.Node, e.Node.Checked)
            Finally
                _checkingChildren = False
            End Try
        End Sub

        Private Shared Sub CheckChildren(ByVal node As TreeNode, ByVal value As Boolean)
            For Each child As TreeNode In node.Nodes
                child.Checked = value
                CheckChildren(child, value)
            Next
        End Sub

    End Class

End Namespace
