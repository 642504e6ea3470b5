' Builds the page-kind tree for a new-page wizard step and tracks which page file the user picks.
' The constructor hooks the tree's AfterSelect handler and then calls LoadPageDefinitions, which
' reads PageDefinitions.xml and walks it with DeployAllFrom60GetNodes. Group elements become tree
' nodes, and each XMLPath element becomes a node for one page-definition file. A selection, made
' by click or by matching SelectedPageName while the tree is built, lands in SelectedNode, and
' OnValidateStep refuses to advance unless that node carries a FileInfo tag.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports BaseClasses.Utils


Namespace DesignerUI
  Friend Partial Class PageCreationForm
#Region "Constructor"
    Friend Sub New()
      MyBase.New()
      InitializeComponent()
      AddHandler PageCreationTree.AfterSelect, AddressOf PageCreationTree_AfterSelect
      LoadPageDefinitions()
    End Sub
#End Region

#Region "Member Variables"
    Friend FileImageIndex As Integer
    Friend ShowTableOption As Boolean = False
    Friend FolderImageIndex As Integer
    Friend Const ShowTableLabel As String = "Show Table"
    ''' <summary>
    ''' Holds the last chosen tree node, whatever its kind; OnValidateStep accepts it only when its
    ''' Tag is a FileInfo.
    ''' </summary>
    Friend SelectedNode As TreeNode = Nothing
    Friend Const PageDefinitionsLabel As String = "Page Definitions"

    ''' <summary>
    ''' A page name without its extension. It is set by clicking a file node and compared with each
    ''' file node's text while the tree is built.
    ''' </summary>
    Friend SelectedPageName As String

#End Region

#Region "Single Page Generation"

    Private Sub DeployAllFrom60GetNodes(ByVal p_nd As XmlNode, ByVal p_ndParent As TreeNode)
      ' The element name picks the case. The PageDefinition root adds no node of its own, so its
      ' children hang from the same parent. Any other element, and any text or whitespace node,
      ' adds nothing.
      If p_nd.Name = "PageDefinition" Then
        For Each ndChild As XmlNode In p_nd.ChildNodes
          DeployAllFrom60GetNodes(ndChild, p_ndParent)
        Next
      ElseIf p_nd.Name = "Group" Then
        Dim tnGrp As New TreeNode
        ' Group nodes keep no Tag, so selecting one fails the OnValidateStep check.
        tnGrp.Text = p_nd.Attributes("Name").Value
        p_ndParent.Nodes.Add(tnGrp)
        For Each ndChild As XmlNode In p_nd.ChildNodes
          DeployAllFrom60GetNodes(ndChild, tnGrp)
        Next
      ElseIf p_nd.Name = "XMLPath" Then
        ' The path always ends in .xml, so the FileInfo overload below builds a node for it; that
        ' node's text is then replaced by the XMLPath text.
        Dim fiTree As New IO.FileInfo(GalvaVik.Designer.DesignerUtilities.GetPageDefinitionsPath("", p_nd.InnerText & ".xml"))
        Dim tnTree As TreeNode = Me.DeployAllFrom60TraverseFSInfo(fiTree)
        tnTree.Text = p_nd.InnerText
        p_ndParent.Nodes.Add(tnTree)
      End If
    End Sub

    ''' <summary>
    ''' Adds the subfolders first, recursing into each, and then the folder's files. Only .xml files
    ''' yield nodes, so other files are left out. A folder node is tagged with its DirectoryInfo.
    ''' </summary>
    Private Function DeployAllFrom60TraverseFSInfo(ByVal dirInfo As DirectoryInfo) As TreeNode
      'get the names of all subdirectories to the current dir.
      Dim treeNod As New TreeNode(dirInfo.Name)
      treeNod.ImageIndex = FolderImageIndex
      treeNod.Tag = dirInfo
      Dim arrDirectories As DirectoryInfo() = dirInfo.GetDirectories()
      'call TraverseTree recursively to dir.
      Dim di As DirectoryInfo
      '
      'this code populates the treeview by directories
      '

      For Each di In arrDirectories
        Dim tmpNod As TreeNode
        tmpNod = DeployAllFrom60TraverseFSInfo(di)
        If Not IsNothing(tmpNod) Then
          treeNod.Nodes.Add(tmpNod)
        End If
      Next

      Dim arrFiles As FileInfo() = dirInfo.GetFiles()
      Dim fi As FileInfo
      For Each fi In arrFiles
        Dim tnPg As TreeNode = Me.DeployAllFrom60TraverseFSInfo(fi)
        If Not IsNothing(tnPg) Then
          treeNod.Nodes.Add(tnPg)
        End If
      Next
      Return treeNod
    End Function

    Private Function DeployAllFrom60TraverseFSInfo(ByVal fileinfo As FileInfo) As TreeNode
      Dim treeNod As TreeNode = Nothing
      If StringUtils.InvariantLCase(fileinfo.Extension) = StringUtils.InvariantLCase(".xml") Then
        Try
          ' Cuts the name at the first occurrence of the extension, e.g. "Orders.xml" gives
          ' IndexOf 6 and so "Orders".
          Dim sPgName As String = fileinfo.Name.Substring(0, fileinfo.Name.IndexOf(fileinfo.Extension))
          treeNod = New TreeNode(sPgName)
          ' Pages the edition does not allow are greyed out but still get a FileInfo tag, so they
          ' stay selectable.
          If Not GalvaVik.Designer.EditionManager.IsPageAllowed(sPgName) Then
            treeNod.ForeColor = Color.Gray
          End If
          treeNod.Tag = fileinfo
          treeNod.ImageIndex = FileImageIndex
          treeNod.SelectedImageIndex = treeNod.ImageIndex
          ' Preselects the node matching SelectedPageName, so validation passes without a fresh
          ' click.
          If treeNod.Text = SelectedPageName Then
            SelectedNode = treeNod
          End If

        Catch ex As Exception
          Dim str As String = ex.Message
        End Try
      End If
      Return treeNod
    End Function

    Private Sub ToggleTreeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToggleTreeButton.Click
      Me.ToggleTreePanel()
    End Sub

    ''' <summary>Shows or hides the tree together with its splitter.</summary>
    Private Sub ToggleTreePanel()
      TreePanel.Visible = Not TreePanel.Visible
      TreeSplitter.Visible = TreePanel.Visible
    End Sub

    ''' <summary>The kinds of page the designer ships (PageDefinitions.xml), under their groups.</summary>
    Private Sub LoadPageDefinitions()
      Dim dom As New XmlDocument()
      dom.Load(GalvaVik.Designer.SharedUtils.GetDesignerPath("", "PageDefinitions.xml"))
      Dim root As New TreeNode(PageDefinitionsLabel)
      root.ImageIndex = FolderImageIndex
      PageCreationTree.Nodes.Add(root)
      DeployAllFrom60GetNodes(dom.DocumentElement, root)
      PageCreationTree.ExpandAll()
    End Sub

    ''' <summary>The wizard goes on only with a kind of page chosen.</summary>
    Public Overrides Sub OnValidateStep(ByVal e As CancelEventArgs)
      MyBase.OnValidateStep(e)
      ' The root and group nodes have no Tag and folder nodes hold a DirectoryInfo, so only
      ' page-file nodes pass.
      If IsNothing(SelectedNode) OrElse Not TypeOf SelectedNode.Tag Is FileInfo Then
        GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "New Page", "Please select the kind of page to create.")
        e.Cancel = True
      End If
    End Sub

    ''' <summary>
    ''' The chosen node becomes SelectedNode; a page file (not a folder or group) also names the
    ''' selected page.
    ''' </summary>
    Private Sub PageCreationTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
      SelectedNode = e.Node
      ' Clicking a group or folder still moves SelectedNode but leaves SelectedPageName as it was.
      If TypeOf e.Node.Tag Is FileInfo Then
        SelectedPageName = e.Node.Text
      End If
    End Sub
#End Region

  End Class
End Namespace
