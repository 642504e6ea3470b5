Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI

   Partial Friend Class TableSortOptionsDialog

      ''' <summary>
      ''' A new table offers its columns as sort fields; the sort choices start empty again.
      ''' </summary>
      Private Sub OnQueryPanelTableChanged(ByVal sender As Object, ByVal e As System.EventArgs)
         Dim columns As New ArrayList()
         columns.Add("")
         Dim tableName As String = _queryPanelTableCombo.Text
         If tableName <> "" Then
            Dim table As SchemaManagement.XmlTableDefinition = SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
            If table IsNot Nothing Then
               For Each column As SchemaManagement.ColumnDefinition In table.GetColumns()
                  columns.Add(column.FieldName)
               Next
            End If
         End If
         For Each combo As ComboBox In New ComboBox() {_sortOrderCombo, _secondarySortOrderCombo}
            combo.Items.Clear()
            combo.Items.AddRange(columns.ToArray())
            combo.SelectedIndex = 0
         Next
         UpdateSortControls()
      End Sub

      Private Sub OnSecondarySortOrderChanged(ByVal sender As Object, ByVal e As System.EventArgs)
         UpdateSortControls()
      End Sub

      ''' <summary>
      ''' The direction of a sort is chosen only once its field is; the second sort needs the first.
      ''' </summary>
      Private Sub UpdateSortControls()
         Dim hasPrimary As Boolean = _sortOrderCombo.Text <> ""
         _sortByOrderPanel.Enabled = hasPrimary
         _secondarySortOrderCombo.Enabled = hasPrimary
         _alwaysSortByOrderPanel.Enabled = hasPrimary AndAlso _secondarySortOrderCombo.Text <> ""
         If hasPrimary AndAlso Not _sortByAscendingRadio.Checked AndAlso Not _sortByDescendingRadio.Checked Then
            _sortByAscendingRadio.Checked = True
         End If
         If _alwaysSortByOrderPanel.Enabled AndAlso Not _alwaysSortByAscendingRadio.Checked AndAlso Not _alwaysSortByDescendingRadio.Checked Then
            _alwaysSortByAscendingRadio.Checked = True
         End If
      End Sub

   End Class


   Partial Friend MustInherit Class NodeTreeBase

      ''' <summary>Fills the tree; the base clears it and fills it again (ClearAndFillTree).</summary>
      Friend Overridable Function PopulateTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToPreselect As String = Nothing, Optional ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes = DesignerCatalog.NodeTypes.Invalid) As Boolean
         Return ClearAndFillTree(tree)
      End Function

      ''' <summary>Describes the tree's selection in the browser; the base shows the placeholder page.</summary>
      Friend Overridable Sub ShowPlaceholderPage2(ByVal browser As AxSHDocVw.AxWebBrowser)
         ShowPlaceholderPage(browser)
      End Sub

      Friend Overridable Sub ShowInBrowser(ByVal browser As AxSHDocVw.AxWebBrowser)
         ShowPlaceholderPage2(browser)
      End Sub

      ''' <summary>The items of the tree; the base shows the N-tier overview, one node for each layer.</summary>
      Protected Overridable Sub populateTreeNodeWithTreeItems(ByVal tree As System.Windows.Forms.TreeView)
         _settings.PopulateNTierLevel(tree)
      End Sub

      ''' <summary>
      ''' Loads the icons the trees share, once: one image for each IconIndices member, read from the
      ''' image file of that name in [designer]\DesignerUI\CodeTelescope\Images (an empty image when
      ''' there is none, so the indices stay in step), and the table of their indices by name.
      ''' </summary>
      Private Sub Initialize()
         If _iconImageList IsNot Nothing Then Return
         Dim images As New ImageList()
         Dim indices As New Hashtable(StringComparer.OrdinalIgnoreCase)
         Dim folder As String = SharedUtils.GetDesignerPath("", "") & ImagesPath
         For Each name As String In [Enum].GetNames(GetType(IconIndices))
            Dim files As String() = If(Directory.Exists(folder), Directory.GetFiles(folder, name & ".*"), New String() {})
            If files.Length > 0 Then
               images.Images.Add(Image.FromFile(files(0)))
            Else
               images.Images.Add(New Bitmap(16, 16))
            End If
            indices(name) = CInt([Enum].Parse(GetType(IconIndices), name))
         Next
         _nodeImageTable = indices
         _iconImageList = images
      End Sub

      ''' <summary>The first node under node (itself included) with the text, ignoring case, and of the type unless it is Invalid.</summary>
      Private Shared Function FindByText(ByVal node As DesignerCatalog.DesignerTreeNode, ByVal text As String, ByVal type As DesignerCatalog.NodeTypes) As DesignerCatalog.DesignerTreeNode
         If IsNothing(node) Then Return Nothing
         If String.Equals(node.Text, text, StringComparison.OrdinalIgnoreCase) AndAlso (type = DesignerCatalog.NodeTypes.Invalid OrElse node.Type = type) Then
            Return node
         End If
         For Each child As TreeNode In node.Nodes
            Dim found As DesignerCatalog.DesignerTreeNode = FindByText(TryCast(child, DesignerCatalog.DesignerTreeNode), text, type)
            If Not IsNothing(found) Then Return found
         Next
         Return Nothing
      End Function

      ''' <summary>
      ''' The node with the text nodeText inside the node with the text nodeName (a member inside
      ''' its class, say), both ignoring case; Nothing when either is missing.
      ''' </summary>
      Friend Shared Function TraverseTreeAndSelectTextAndNodeType(ByVal node As DesignerCatalog.DesignerTreeNode, ByVal nodeName As String, ByVal nodeText As String) As DesignerCatalog.DesignerTreeNode
         Return FindByText(FindByText(node, nodeName, DesignerCatalog.NodeTypes.Invalid), nodeText, DesignerCatalog.NodeTypes.Invalid)
      End Function

      ''' <summary>As TraverseTreeAndSelectTextAndNodeType, where the inner node must be of nodeType too.</summary>
      Friend Shared Function TraverseTreeAndSelectTextAndNodeTypes(ByVal node As DesignerCatalog.DesignerTreeNode, ByVal nodeName As String, ByVal nodeText As String, ByVal nodeType As DesignerCatalog.NodeTypes) As DesignerCatalog.DesignerTreeNode
         Return FindByText(FindByText(node, nodeName, DesignerCatalog.NodeTypes.Invalid), nodeText, nodeType)
      End Function

   End Class


   Partial Friend Class ValueSourceDialog

      ''' <summary>Typed text: the text box is used and the resource list is not.</summary>
      Private Sub OnUseTextClick(ByVal sender As Object, ByVal e As System.EventArgs)
         _valueTextBox.Enabled = True
         _resourcePicker.Enabled = False
         _valueTextBox.Focus()
      End Sub

      Private Sub OnUseResourceClick(ByVal sender As Object, ByVal e As System.EventArgs)
         _valueTextBox.Enabled = False
         _resourcePicker.Enabled = True
         _resourcePicker.Focus()
      End Sub

   End Class


   Partial Friend Class DataSourceTreeSelector

      ''' <summary>
      ''' Adds under the table's node a node for each class of the data access file (table,
      ''' record or SQL class, by ccftype for the folder), selecting the class named
      ''' nodeTextToPreselect or of nodeTypeToSelect. A missing file adds nothing.
      ''' </summary>
      Private Sub setupCommonlyCustomizedFunctionsNode(ByVal nodeName As DesignerCatalog.DesignerTreeNode, ByVal filePath As String, ByVal folderName As String, ByVal pk As Boolean, ByVal nodeTextToPreselect As String, ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes)
         If Not File.Exists(filePath) Then Return
         Dim parsed As CodeParser = CodeManager.GetParsedFile(filePath, True)
         If parsed Is Nothing Then Return
         For Each info As CodeParser.ClassInfo In parsed.Classes("")
            Dim classType As DesignerCatalog.NodeTypes = ccftype(folderName, info.Type, pk)
            If classType = DesignerCatalog.NodeTypes.Invalid Then Continue For
            Dim classNode As New DesignerCatalog.DesignerTreeNode(info.Name, classType, filePath, Nothing)
            classNode.ImageIndex = IconIndices.classesIcon
            classNode.SelectedImageIndex = IconIndices.classesIcon
            nodeName.Nodes.Add(classNode)
            If (Not IsNothing(nodeTextToPreselect) AndAlso String.Equals(info.Name, nodeTextToPreselect, StringComparison.OrdinalIgnoreCase)) _
                  OrElse (nodeTypeToSelect <> DesignerCatalog.NodeTypes.Invalid AndAlso classType = nodeTypeToSelect) Then
               If Not IsNothing(classNode.TreeView) Then classNode.TreeView.SelectedNode = classNode
            End If
         Next
      End Sub

      ''' <summary>
      ''' Fills the tree with the application's data sources: the Tables, Views and Custom Queries
      ''' folders, each with the tables whose data access classes are generated, and those
      ''' classes. False when the application has none.
      ''' </summary>
      Private Function FillTreeAndSelect(ByVal tree As System.Windows.Forms.TreeView, ByVal nodeTextToPreselect As String, ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes) As Boolean
         tree.Nodes.Clear()
         Dim root As New DesignerCatalog.DesignerTreeNode(DesignerCatalog.DataAccessLayerName, DesignerCatalog.NodeTypes.DataAccessLayer, Nothing, Nothing)
         root.ImageIndex = IconIndices.dataAccessLayerIcon
         root.SelectedImageIndex = IconIndices.dataAccessLayerIcon
         tree.Nodes.Add(root)
         Dim folders As New Hashtable()
         Dim folderTypes As New Hashtable()
         folderTypes("Tables") = DesignerCatalog.NodeTypes.DATable
         folderTypes("Views") = DesignerCatalog.NodeTypes.Views
         folderTypes("Custom Queries") = DesignerCatalog.NodeTypes.Queries
         Dim icons As New Hashtable()
         icons("Tables") = IconIndices.tablesIcon
         icons("Views") = IconIndices.viewsIcon
         icons("Custom Queries") = IconIndices.customQueriesIcon
         For Each folderName As String In New String() {"Tables", "Views", "Custom Queries"}
            Dim folder As New DesignerCatalog.DesignerTreeNode(folderName, DesignerCatalog.NodeTypes.GeneralGroupings, Nothing, Nothing)
            folder.ImageIndex = CInt(icons(folderName))
            folder.SelectedImageIndex = folder.ImageIndex
            root.Nodes.Add(folder)
            folders(folderName) = folder
         Next

         Dim tables As New ArrayList()
         tables.AddRange(ApplicationFunctions.GetLinkedTables(True))
         tables.AddRange(ApplicationFunctions.GetVirtualTableList(True))
         Dim found As Boolean = False
         For Each table As SchemaManagement.XmlTableDefinition In tables
            Dim folderName As String = mapTableTypeToFolderName(table.GetTableType().ToString())
            If IsNothing(folderName) Then Continue For
            Dim folder As DesignerCatalog.DesignerTreeNode = CType(folders(folderName), DesignerCatalog.DesignerTreeNode)
            Dim tableType As DesignerCatalog.NodeTypes = CType(folderTypes(folderName), DesignerCatalog.NodeTypes)
            Dim tableNode As New DesignerCatalog.DesignerTreeNode(table.TableName, tableType, table.TableName, Nothing)
            tableNode.ImageIndex = folder.ImageIndex
            tableNode.SelectedImageIndex = folder.ImageIndex
            folder.Nodes.Add(tableNode)
            If ExpandNodeFiles(tableNode, tableType, ApplicationFunctions.HasPrimaryKey(table.TableName), nodeTextToPreselect, nodeTypeToSelect) Then
               found = True
            Else
               folder.Nodes.Remove(tableNode)
            End If
         Next
         root.Expand()
         Return found
      End Function

   End Class

End Namespace
