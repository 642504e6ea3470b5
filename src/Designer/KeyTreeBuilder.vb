' Carries what is needed to fill a primary-key tree and a foreign-key tree for a selected table,
' and inserts nodes into those trees in text order. Node changes go through the tree's Invoke, so
' they run on the thread that owns the control even when the caller is another thread. The caller
' reads the current root nodes and works out the position, then the insert, the disableTree call
' and the expansion run in that order.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Imports GalvaVik.DesignerUtility

Namespace Designer
    <System.Runtime.Remoting.Contexts.Synchronization()> _
    Partial Friend Class KeyTreeBuilder

        Inherits ProcessingThreadBase

        Friend _isInitialized As Boolean = False
        Friend SelectedTable As Schema.TableDefinition2
        Friend SelectedTableToSuggest As Hashtable
        Friend TableDefinitionMap As Hashtable
        Friend AppWizard As GalvaVik.DesignerUI.AppWizard
        Friend PrimaryKeyTree As TreeView
        Friend ForeignKeyTree As TreeView

        Friend ShowCheckBoxes As Boolean
        Friend HasPrimaryKey As Boolean

        Friend Const TvmFirst As Integer = 4352
        Friend Const TvmGetItem As Integer = 4361
        Friend Const TvmGetItemRect As Integer = 4364
        Friend Const TvmSetItem As Integer = 4365
        Friend Const TvmSetItemHeight As Integer = 4369
        Friend Const FlagBit2 As Integer = 2
        Friend Const FlagBit8 As Integer = 8
        Friend Const FlagBit16 As Integer = 16
        Friend Const StyleMask As Integer = 61440
        Friend Const FlagBit64 As Integer = 64

        ''' <summary>
        ''' Note the argument order: the fifth argument, vfktree, becomes ForeignKeyTree and the
        ''' sixth, vpktree, becomes PrimaryKeyTree; the fields keep the references passed in rather
        ''' than copies.
        ''' </summary>
        Friend Sub New(ByRef selectedTableToSuggest As Hashtable, ByRef tabledefinition As Schema.TableDefinition2, _
        ByRef tableDefinitionMap As Hashtable, ByRef appwizard As GalvaVik.DesignerUI.AppWizard, ByRef vfktree As TreeView, ByRef vpktree As TreeView)
            Me.SelectedTableToSuggest = selectedTableToSuggest
            Me.TableDefinitionMap = tableDefinitionMap
            Me.AppWizard = appwizard
            Me.SelectedTable = tabledefinition
            Me.ForeignKeyTree = vfktree
            Me.PrimaryKeyTree = vpktree
        End Sub

        Friend Delegate Sub InsertNodeDelegate(ByVal nodes As TreeNodeCollection, ByVal index As Integer, ByVal nodeToBeInserted As TreeNode)

        Friend Sub InsertNode(ByVal nodes As TreeNodeCollection, ByVal index As Integer, ByVal nodeToBeInserted As TreeNode)
            nodes.Insert(index, nodeToBeInserted)
        End Sub

        Private Delegate Sub InsertSortedNodeDelegate(ByVal node As TreeNode, ByVal tree As TreeView, ByVal hideCheckBox As Boolean)

        Friend Delegate Sub AddNodeToTreeDelegate(ByVal treeview As TreeView, ByVal node As TreeNode)

        ''' <summary>
        ''' Finds the position with a binary search over the root nodes, so it assumes they are
        ''' already in TreeNodeTextComparer order; inserting only through this method keeps that
        ''' true.
        ''' </summary>
        Private Sub InsertNode(ByVal node As TreeNode, ByVal tree As TreeView, ByVal hideCheckBox As Boolean)
            Dim nodes As ArrayList = New ArrayList()
            nodes.AddRange(tree.Nodes)
            Dim k As Integer = nodes.BinarySearch(node, New GalvaVik.DesignerUI.TreeNodeTextComparer)
            ' A negative result is the complement of the place where the node belongs, so Not
            ' restores it; with roots A and C, inserting B gives -2, and Not -2 is 1, between
            ' them. A node equal to an existing one goes at that node's index, ahead of it.
            If k < 0 Then
                k = Not (k)
            End If
            tree.Invoke(New InsertNodeDelegate(AddressOf Me.InsertNode), New Object() {tree.Nodes, k, node})
            tree.Invoke(New AddNodeToTreeDelegate(AddressOf Me.disableTree), New Object() {tree, node})
            tree.Invoke(New MethodInvoker(AddressOf node.ExpandAll))
        End Sub

        Private Structure TreeViewItemData
            Friend Mask As Integer
            Friend ItemHandle As IntPtr
            Friend State As Integer
            Friend StateMask As Integer
            Friend TextSize As Integer
            Friend ImageIndex As Integer
            Friend SelectedImageIndex As Integer
            Friend ChildCount As Integer
            Friend Parameter As Integer
            Friend Extra As Integer
        End Structure

        Private Structure TreeItemPosition
            Friend Row As Integer
            Friend Column As Integer
        End Structure

        Private Structure TreeItemEntry
            Private Position As TreeItemPosition
            Friend Level As Integer
            Friend Handle As IntPtr
        End Structure

#Region " Windows Designer Code "
        Friend WithEvents Context As TextBox
        Friend WithEvents SecondTextBox As TextBox


#End Region

    End Class

End Namespace
