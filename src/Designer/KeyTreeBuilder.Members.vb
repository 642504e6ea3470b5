Imports System.Runtime.InteropServices

Namespace Designer
    Partial Friend Class KeyTreeBuilder

        Private Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef lParam As TreeViewItemData) As IntPtr

        ''' <summary>
        ''' Target of AddNodeToTreeDelegate: clears the node's state image (TVM_SETITEM with the
        ''' state-image mask), so the inserted node shows no check box.
        ''' </summary>
        Private Sub disableTree(ByVal treeview As TreeView, ByVal node As TreeNode)
            Dim item As New TreeViewItemData
            item.Mask = FlagBit8
            item.ItemHandle = node.Handle
            item.StateMask = StyleMask
            item.State = 0
            SendMessage(treeview.Handle, TvmSetItem, IntPtr.Zero, item)
        End Sub

    End Class
End Namespace
