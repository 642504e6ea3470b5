Imports System.IO

Namespace DesignerUI
    ''' <summary>
    ''' The tree base of the application explorer. It loads a folder (the path in a node's Tag)
    ''' into typed nodes and refreshes them against the disk in passes: every node is first
    ''' registered for deletion (its mark set), the folders are loaded again (a node found again
    ''' loses its mark), the children of a node still marked are marked too, and at last every
    ''' marked node whose check state is 0 (checked in) is removed.
    ''' </summary>
    Friend Class BaseTreeView
        Inherits TreeView

        Private ReadOnly _checkStates As New Hashtable()

        Friend Sub SetCheckState(ByVal node As TreeNode, ByVal state As Integer)
            _checkStates(node) = state
        End Sub

        Friend Function GetCheckState(ByVal node As TreeNode) As Integer
            If _checkStates.ContainsKey(node) Then Return CInt(_checkStates(node))
            Return 0
        End Function

        Friend Sub SelectTreeNode(ByVal node As TreeNode, ByVal expand As Boolean)
            SelectedNode = node
            If Not node Is Nothing Then
                If expand Then node.Expand()
                node.EnsureVisible()
            End If
        End Sub

        ''' <summary>Marks the node and everything below it; Nothing marks the whole tree.</summary>
        Friend Sub RegisterAllNodesForDeletionRecursively(ByVal node As TreeNode)
            For Each child As TreeNode In ChildrenOf(node)
                RegisterAllNodesForDeletionRecursively(child)
            Next
            If TypeOf node Is KeyedTreeNode Then CType(node, KeyedTreeNode).MarkedFlag = True
        End Sub

        ''' <summary>Loads again each folder node at or below the node (Nothing: the whole tree).</summary>
        Friend Sub AddNodesRecursively(ByVal node As TreeNode)
            If TypeOf node Is TypedTreeNode AndAlso TypeOf node.Tag Is String AndAlso Directory.Exists(CStr(node.Tag)) Then
                CType(node, KeyedTreeNode).MarkedFlag = False
                AddFolderNodes(CType(node, TypedTreeNode))
                Return
            End If
            If TypeOf node Is KeyedTreeNode Then CType(node, KeyedTreeNode).MarkedFlag = False
            For Each child As TreeNode In ChildrenOf(node)
                AddNodesRecursively(child)
            Next
        End Sub

        ''' <summary>Marks every node below a node that is still marked (a folder that is gone).</summary>
        Friend Sub RegisterSubNodesForDeletionRecursively(ByVal node As TreeNode)
            Dim marked As Boolean = TypeOf node Is KeyedTreeNode AndAlso CType(node, KeyedTreeNode).MarkedFlag
            For Each child As TreeNode In ChildrenOf(node)
                If marked AndAlso TypeOf child Is KeyedTreeNode Then CType(child, KeyedTreeNode).MarkedFlag = True
                RegisterSubNodesForDeletionRecursively(child)
            Next
        End Sub

        ''' <summary>Removes every node still marked whose check state is 0.</summary>
        Friend Sub RemoveUnregisteredCheckedInNodesRecursively()
            RemoveUnregisteredCheckedInNodes(Nodes)
        End Sub

        Private Sub RemoveUnregisteredCheckedInNodes(ByVal list As TreeNodeCollection)
            For Each child As TreeNode In New ArrayList(list)
                Dim keyed As KeyedTreeNode = TryCast(child, KeyedTreeNode)
                If Not keyed Is Nothing AndAlso keyed.MarkedFlag AndAlso GetCheckState(keyed) = 0 Then
                    _checkStates.Remove(keyed)
                    keyed.DetachFromParent()
                Else
                    RemoveUnregisteredCheckedInNodes(child.Nodes)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds a node for each visible folder (loaded in turn) and each file of the folder in the
        ''' node's Tag. A node already there is kept (and loses its mark).
        ''' </summary>
        Friend Sub AddFolderNodes(ByVal node As TypedTreeNode)
            Dim folder As New DirectoryInfo(CStr(node.Tag))
            If Not folder.Exists Then Return
            For Each subFolder As DirectoryInfo In folder.GetDirectories()
                If (subFolder.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) <> 0 OrElse Not ShowsFolder(subFolder) Then Continue For
                Dim folderNode As TypedTreeNode = node.CreateChildNode(subFolder.Name, ProjectTreeView.TreeImage.folder_gif, ProjectTreeView.TreeImage.folder_gif, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active, True)
                folderNode.Tag = subFolder.FullName
                SetCheckState(folderNode, GetCheckState(folderNode))
                AddFolderNodes(folderNode)
            Next
            For Each file As FileInfo In folder.GetFiles()
                If (file.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) <> 0 OrElse Not ShowsFile(file) Then Continue For
                Dim image As Integer
                Dim nodeType As TypedTreeNode.TreeNodeType = FileNodeType(file.Name, image)
                Dim fileNode As TypedTreeNode = node.CreateChildNode(file.Name, image, image, nodeType, TypedTreeNode.TreeNodeStatusType.Active, True)
                fileNode.Tag = file.FullName
                fileNode.LayoutFile = LayoutFileOf(file.FullName, nodeType)
                SetCheckState(fileNode, GetCheckState(fileNode))
            Next
        End Sub

        ''' <summary>
        ''' The node type and image of a file, by its extension. The images are indexes of the
        ''' application explorer's ImageList (ProjectTreeView.TreeImage: 1 html, 11 aspx, 14 ascx,
        ''' 16 vb, 17 cs, 18 sql, 19 image, 20 config, 21 css, 22 blank, 29 word, 30 sitemap).
        ''' </summary>
        Friend Shared Function FileNodeType(ByVal fileName As String, ByRef image As Integer) As TypedTreeNode.TreeNodeType
            Select Case Path.GetExtension(fileName).ToLowerInvariant()
                Case ".aspx" : image = ProjectTreeView.TreeImage.aspx_gif : Return TypedTreeNode.TreeNodeType.Aspx
                Case ".ascx" : image = ProjectTreeView.TreeImage.AscxIcon : Return TypedTreeNode.TreeNodeType.Ascx
                Case ".html", ".htm" : image = ProjectTreeView.TreeImage.HtmlIcon : Return TypedTreeNode.TreeNodeType.Html
                Case ".vb" : image = ProjectTreeView.TreeImage.VbIcon : Return TypedTreeNode.TreeNodeType.VisualBasicClass
                Case ".cs" : image = ProjectTreeView.TreeImage.CsIcon : Return TypedTreeNode.TreeNodeType.CSharpClass
                Case ".sql" : image = ProjectTreeView.TreeImage.sql_gif : Return TypedTreeNode.TreeNodeType.Sql
                Case ".gif", ".jpg", ".jpeg", ".png", ".bmp", ".ico" : image = ProjectTreeView.TreeImage.image_gif : Return TypedTreeNode.TreeNodeType.Image
                Case ".config" : image = ProjectTreeView.TreeImage.config_gif : Return TypedTreeNode.TreeNodeType.Config
                Case ".css" : image = ProjectTreeView.TreeImage.css_gif : Return TypedTreeNode.TreeNodeType.StyleSheet
                Case ".doc", ".docx" : image = ProjectTreeView.TreeImage.word_gif : Return TypedTreeNode.TreeNodeType.Word
                Case ".sitemap" : image = ProjectTreeView.TreeImage.sitemap_gif : Return TypedTreeNode.TreeNodeType.Sitemap
                Case Else : image = ProjectTreeView.TreeImage.blank_gif : Return TypedTreeNode.TreeNodeType.Generic
            End Select
        End Function

        ''' <summary>
        ''' The layout (.html) a page or control is generated from, when it exists beside it; an
        ''' .html file is its own layout. Other files have none.
        ''' </summary>
        Friend Shared Function LayoutFileOf(ByVal filePath As String, ByVal nodeType As TypedTreeNode.TreeNodeType) As String
            Select Case nodeType
                Case TypedTreeNode.TreeNodeType.Html
                    Return filePath
                Case TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeType.Ascx
                    Dim layout As String = Path.ChangeExtension(filePath, ".html")
                    If File.Exists(layout) Then Return layout
            End Select
            Return Nothing
        End Function

        ''' <summary>Whether a folder is loaded into the tree; every visible one is.</summary>
        Friend Overridable Function ShowsFolder(ByVal folder As DirectoryInfo) As Boolean
            Return True
        End Function

        ''' <summary>Whether a file is loaded into the tree; every visible one is.</summary>
        Friend Overridable Function ShowsFile(ByVal file As FileInfo) As Boolean
            Return True
        End Function

        ''' <summary>Called when a node is added to the tree by a change the tree must save.</summary>
        Friend Overridable Sub OnNodesChanged()
        End Sub

        Private Function ChildrenOf(ByVal node As TreeNode) As ArrayList
            If node Is Nothing Then Return New ArrayList(Nodes)
            Return New ArrayList(node.Nodes)
        End Function
    End Class
End Namespace
