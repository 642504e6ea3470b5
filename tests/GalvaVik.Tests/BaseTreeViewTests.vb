Imports System.IO
Imports GalvaVik.DesignerUI

Public Class BaseTreeViewTests

    ''' <summary>
    ''' The folder holds a page with a layout (Show.aspx beside Show.html), a page without one
    ''' (List.aspx), and two root files. The GUID in the name keeps parallel runs apart.
    ''' </summary>
    Private Shared Function NewAppFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ui2-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Orders"))
        File.WriteAllText(Path.Combine(dir, "Orders", "Show.aspx"), "")
        File.WriteAllText(Path.Combine(dir, "Orders", "Show.html"), "")
        File.WriteAllText(Path.Combine(dir, "Orders", "List.aspx"), "")
        File.WriteAllText(Path.Combine(dir, "Styles.css"), "")
        File.WriteAllText(Path.Combine(dir, "Old.sql"), "")
        Return dir
    End Function

    ''' <summary>
    ''' AddFolderNodes reads the disk from the path stored in the root's Tag. The root comes back
    ''' ByRef so that callers can reach it as well as the tree.
    ''' </summary>
    Private Shared Function LoadTree(ByVal dir As String, ByRef root As TypedTreeNode) As BaseTreeView
        Dim tree As New BaseTreeView()
        root = New TypedTreeNode("App", 0, 0, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active)
        root.Tag = dir
        tree.Nodes.Add(root)
        tree.AddFolderNodes(root)
        Return tree
    End Function

    ''' <summary>A page's node knows its layout (.html beside it); its code-behind shares it; a page without one has none.</summary>
    <Fact>
    Public Sub LoadedPageNodesCarryTheirLayoutFile()
        Dim dir As String = NewAppFolder()
        Try
            Dim root As TypedTreeNode = Nothing
            LoadTree(dir, root)
            ' FindNodeByKey finds a direct child by its file or folder name.
            Dim orders As TypedTreeNode = CType(root.FindNodeByKey("Orders"), TypedTreeNode)
            Dim show As TypedTreeNode = CType(orders.FindNodeByKey("Show.aspx"), TypedTreeNode)
            Dim list As TypedTreeNode = CType(orders.FindNodeByKey("List.aspx"), TypedTreeNode)
            Assert.Equal(TypedTreeNode.TreeNodeType.Folder, orders.NodeType)
            Assert.Equal(TypedTreeNode.TreeNodeType.Aspx, show.NodeType)
            Assert.Equal(Path.Combine(dir, "Orders", "Show.html"), show.LayoutFile)
            Assert.Null(list.LayoutFile)
            ' A code-behind created as a child of the page inherits the page's LayoutFile rather
            ' than looking for its own.
            Dim codeBehind As TypedTreeNode = show.CreateChildNode("Show.Controls.vb", 16, 16, TypedTreeNode.TreeNodeType.VisualBasicCodeBehind, TypedTreeNode.TreeNodeStatusType.Active, False)
            Assert.Equal(show.LayoutFile, codeBehind.LayoutFile)
            ' Children are kept in text order.
            Assert.Equal("List.aspx", orders.Nodes(0).Text)
        Finally
            ' The delete is recursive and sits in Finally, so a failed assert still removes the
            ' temporary folder.
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' A refresh drops the nodes of files and folders gone from disk, keeps the rest (the same
    ''' node objects) and adds new files; a gone node whose check state is not 0 stays.
    ''' </summary>
    <Fact>
    Public Sub RefreshDropsGoneFilesButKeepsCheckedOutOnes()
        Dim dir As String = NewAppFolder()
        Try
            Dim root As TypedTreeNode = Nothing
            Dim tree As BaseTreeView = LoadTree(dir, root)
            Dim styles As Object = root.FindNodeByKey("Styles.css")
            ' Check state 1 puts Old.sql in the non-zero case, which must outlive the deletion of
            ' its file below.
            tree.SetCheckState(root.FindNodeByKey("Old.sql"), 1)
            Directory.Delete(Path.Combine(dir, "Orders"), True)
            File.Delete(Path.Combine(dir, "Old.sql"))
            File.WriteAllText(Path.Combine(dir, "New.config"), "")

            ' The refresh runs in this order: mark every node, read the disk again, mark the
            ' sub-nodes, then remove. The asserts check the outcome of the whole sequence.
            tree.RegisterAllNodesForDeletionRecursively(root)
            tree.AddNodesRecursively(root)
            tree.RegisterSubNodesForDeletionRecursively(root)
            tree.RemoveUnregisteredCheckedInNodesRecursively()

            ' The Orders folder was deleted from disk, so its node and its children are gone.
            Assert.Null(root.FindNodeByKey("Orders"))
            ' Assert.Same shows that a file still on disk keeps its original node object instead
            ' of getting a rebuilt one.
            Assert.Same(styles, root.FindNodeByKey("Styles.css"))
            Assert.NotNull(root.FindNodeByKey("Old.sql"))
            ' The new file's node type comes from its .config extension.
            Assert.Equal(TypedTreeNode.TreeNodeType.Config, CType(root.FindNodeByKey("New.config"), TypedTreeNode).NodeType)
            Assert.Same(root, tree.Nodes(0))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
