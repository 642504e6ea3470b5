Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class ProjectTreeView

        Friend Sub New()
            MyBase.New()
            InitializeImageList()
            TreeMenu = New ContextMenu()
            ScanChangesMenuItem = New Genghis.Windows.Forms.CoolMenuItem("&Scan for Changes")
            AcceptChangesMenuItem = New Genghis.Windows.Forms.CoolMenuItem("&Accept Changes")
            IncludeTableMenuItem = New Genghis.Windows.Forms.CoolMenuItem("&Include Table")
            miAllowEditing = New Genghis.Windows.Forms.CoolMenuItem("Allow &Editing")
            CodeCustomizationsItem = New Genghis.Windows.Forms.CoolMenuItem("Code &Customizations")
            CodeTelescopeMenuItem = New Genghis.Windows.Forms.CoolMenuItem("Code &Telescope")
            TreeMenu.MenuItems.AddRange(New MenuItem() {ScanChangesMenuItem, AcceptChangesMenuItem, IncludeTableMenuItem, miAllowEditing, CodeCustomizationsItem, CodeTelescopeMenuItem})
            ContextMenu = TreeMenu
            HideSelection = False
            AddHandler MouseDown, AddressOf OnTreeMouseDown
            AddHandler Click, AddressOf OnTreeClick
        End Sub

        ''' <summary>A node added by a change to save makes the tree dirty.</summary>
        Friend Overrides Sub OnNodesChanged()
            IsDirty = True
        End Sub

        ''' <summary>The edits of the file shown are saved before another node is shown; a failed save keeps the selection.</summary>
        Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
            If Not FileMenuHandler.Save() Then e.Cancel = True
            MyBase.OnBeforeSelect(e)
        End Sub

        ''' <summary>A newly selected node is remembered and sets the menus of the main window.</summary>
        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            Dim node As TypedTreeNode = TryCast(e.Node, TypedTreeNode)
            If node Is Nothing Then Return
            LastSelectedNodeField = node
            ContextManager.SetDesignerTreeNodeSelected(node)
        End Sub

        ''' <summary>The menu items that depend on the node under the pointer.</summary>
        Private Sub UpdateContextMenuItems()
            UpdateCodeCustomizationsMenu()
            CodeTelescopeMenuItem.Enabled = ApplicationFolderHelper.IsApplicationLoaded()
        End Sub

        ''' <summary>Code customizations apply to a node of a loaded application.</summary>
        Friend Function CanShowCodeCustomizations() As Boolean
            Return ApplicationFolderHelper.IsApplicationLoaded() AndAlso Not FindSelectedNode() Is Nothing
        End Function

        Friend Function CanCCMenuBeEnabled() As Boolean
            Return CanShowCodeCustomizations()
        End Function

        ''' <summary>
        ''' A folder may be deleted when it is below the root and is not one of the application's
        ''' standard folders.
        ''' </summary>
        Friend Function CanDeleteFolder(ByVal node As TypedTreeNode) As Boolean
            Return Not node Is Nothing AndAlso node.NodeType = TypedTreeNode.TreeNodeType.Folder AndAlso _
                Not node.Parent Is Nothing AndAlso Not DesignerContext.IsStandardFolder(node.Text, False)
        End Function

        ''' <summary>
        ''' Loads the tree again from the application: an empty tree gets its layers first (the
        ''' pages of the application folder, the business and data access code, the databases with
        ''' their tables). A tree of another application (opened or made since) is cleared first, with
        ''' the file of it that the work area showed.
        ''' The selected node stays selected when it is still there.
        ''' </summary>
        Friend Sub RefreshTree()
            If RefreshSuspended OrElse Not ApplicationFolderHelper.IsApplicationLoaded() Then Return
            If String.Compare(CurrentPath, SharedUtils.GetApplicationDirectory(), True) <> 0 Then
                ClearTree()
                WorkAreaManager.ClearWorkArea()
            End If
            CurrentPath = SharedUtils.GetApplicationDirectory()
            Dim selected As TypedTreeNode = FindSelectedNode()
            If Nodes.Count = 0 Then
                PagesNodeField = AddNode(Nothing, PresentationLayerName, TreeImage.folder_aspx_gif, TreeImage.folder_aspx_gif, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active)
                RefreshFromApplicationFolder(PagesNodeField)
                BusinessNodeField = AddCodeLayerNode(BusinessLayerName, DesignerUtilities.GetBusinessLayerPath("", ""))
                DataAccessNodeField = AddCodeLayerNode(DataAccessLayerName, DesignerUtilities.GetDataAccessPath("", ""))
                DatabaseNodeField = AddNode(Nothing, HtmlControls.DatabasesCaption, TreeImage.database_gif, TreeImage.database_gif, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active)
                PagesNodeField.Expand()
            Else
                RefreshNodeTree(Nothing)
            End If
            LoadDatabaseNodes()
            If Not selected Is Nothing AndAlso Not selected.TreeView Is Nothing Then SelectTreeNode(selected, False)
        End Sub

        ''' <summary>A top node for a layer's code folder, with its code files.</summary>
        Private Function AddCodeLayerNode(ByVal name As String, ByVal folderPath As String) As TypedTreeNode
            Dim node As TypedTreeNode = AddNode(Nothing, name, TreeImage.folder_vb_gif, TreeImage.folder_vb_gif, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active)
            node.Tag = folderPath.TrimEnd("\"c)
            AddFolderNodes(node)
            Return node
        End Function

        ''' <summary>
        ''' One node per database connection of the application, and under it its tables, views
        ''' and custom queries (grouped as GetGroupLabel names them): those the application has a
        ''' definition file of in its data access folder, and those linked since.
        ''' </summary>
        Private Sub LoadDatabaseNodes()
            ' Nodes found again are kept; the others go at the end.
            For Each child As TreeNode In DatabaseNodeField.Nodes
                RegisterAllNodesForDeletionRecursively(child)
            Next
            Dim definitions As New ArrayList(SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinitions())
            Dim dataAccessFolder As String = DesignerUtilities.GetDataAccessPath("", "").TrimEnd("\"c)
            If System.IO.Directory.Exists(dataAccessFolder) Then
                For Each file As String In System.IO.Directory.GetFiles(dataAccessFolder, "*.xml")
                    Try
                        Dim definition As New SchemaManagement.XmlTableDefinition(file)
                        If definition.TableName <> "" Then definitions.Add(definition)
                    Catch ex As Exception
                        ' Not a table definition.
                    End Try
                Next
            End If
            For Each connection As BaseClasses.Configuration.DatabaseConnection In DesignerUtilities2.CreateDataAccess().GetConnections()
                Dim label As String = GetDatabaseLabel(connection)
                If label Is Nothing Then label = connection.ConnectionName
                Dim connectionNode As TypedTreeNode = AddNode(DatabaseNodeField, label, TreeImage.database_gif, TreeImage.database_gif, TypedTreeNode.TreeNodeType.DatabaseConnection, TypedTreeNode.TreeNodeStatusType.Active, True)
                connectionNode.Tag = connection.ConnectionName
                For Each definition As SchemaManagement.XmlTableDefinition In definitions
                    If String.Compare(definition.ConnectionName, connection.ConnectionName, True) <> 0 Then Continue For
                    Dim group As String = GetGroupLabel(definition.Type.ToString())
                    If group Is Nothing Then group = "Tables"
                    Dim groupNode As TypedTreeNode = AddNode(connectionNode, group, TreeImage.folder_gif, TreeImage.folder_gif, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active, True)
                    Dim nodeType As TypedTreeNode.TreeNodeType = TypedTreeNode.TreeNodeType.DatabaseTable
                    Dim image As TreeImage = TreeImage.table_normal_gif
                    If group = "Views" Then
                        nodeType = TypedTreeNode.TreeNodeType.DatabaseView
                        image = TreeImage.view_normal_gif
                    ElseIf group = "Custom Queries" Then
                        nodeType = TypedTreeNode.TreeNodeType.DatabaseQuery
                        image = TreeImage.queries_gif
                    End If
                    AddNode(groupNode, definition.TableName, image, image, nodeType, TypedTreeNode.TreeNodeStatusType.Active, True).Tag = definition.TableName
                Next
            Next
            RemoveUnregisteredCheckedInNodesRecursively()
            DatabaseNodeField.Expand()
        End Sub

        ''' <summary>
        ''' With View > Safe Source Files Only, a generated base class beside the class the user
        ''' may change (BaseCustomersRecord.vb beside CustomersRecord.vb) is left out.
        ''' </summary>
        Friend Overrides Function ShowsFile(ByVal file As System.IO.FileInfo) As Boolean
            If Main.MainForm.Instance Is Nothing OrElse Main.MainForm.Instance.miView_AllCodeFiles.Checked Then Return True
            Return Not (file.Name.StartsWith(NamingPolicy.BasePrefix) AndAlso _
                System.IO.File.Exists(System.IO.Path.Combine(file.DirectoryName, file.Name.Substring(NamingPolicy.BasePrefix.Length))))
        End Function

        ''' <summary>
        ''' The pages' tree leaves out the folders the application keeps for itself (bin, the code
        ''' layers in App_Code, ...); the code layers show under their own nodes.
        ''' </summary>
        Friend Overrides Function ShowsFolder(ByVal folder As System.IO.DirectoryInfo) As Boolean
            Return Not DesignerContext.IsReservedFolder(folder.Name) AndAlso String.Compare(folder.Name, "App_Code", True) <> 0
        End Function

        ''' <summary>
        ''' Refreshes the tree when asked, then selects the node of the file at filePath (when one
        ''' is given and found).
        ''' </summary>
        Friend Sub RefreshAndSelect(ByVal filePath As String, ByVal refresh As Boolean)
            If refresh Then RefreshTree()
            If Not String.IsNullOrEmpty(filePath) Then
                Dim node As TypedTreeNode = FindNodeByPath(filePath)
                If Not node Is Nothing Then SelectTreeNode(node, True)
            End If
        End Sub

        Friend Sub RefreshRoot(ByVal filePath As String)
            RefreshAndSelect(filePath, True)
        End Sub

        ''' <summary>After the application wizard, the tree shows the generated application.</summary>
        Friend Sub RefreshGeneratedApplicationNode()
            RefreshTree()
        End Sub

        Friend Sub SelectStartPageNode()
            If Not StartPageNodeField Is Nothing AndAlso StartPageNodeField.TreeView Is Me Then SelectTreeNode(StartPageNodeField, True)
        End Sub

        ''' <summary>The node of the application folder, under which the pages are.</summary>
        Friend ReadOnly Property PresentationLayerNode() As TypedTreeNode
            Get
                Return PagesNodeField
            End Get
        End Property

        ''' <summary>A page name needs a name before its extension and only characters a file name may hold.</summary>
        Friend Function ValidatePageName(ByVal pageName As String) As Boolean
            If String.IsNullOrEmpty(pageName) OrElse System.IO.Path.GetFileNameWithoutExtension(pageName).Trim() = "" Then Return False
            Return pageName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
        End Function

        ''' <summary>A plain folder: its name holds no ',' and it is visible.</summary>
        Friend Function IsValidDirectory(ByVal folderPath As String) As Boolean
            Return Not folderPath Is Nothing AndAlso folderPath.IndexOf(","c) < 0 AndAlso IsVisibleDirectory(folderPath)
        End Function

        Friend Function FindSelectedNode() As TypedTreeNode
            Dim node As TypedTreeNode = TryCast(SelectedNode, TypedTreeNode)
            If node Is Nothing Then Return FindActiveNode()
            Return node
        End Function

        ''' <summary>The node last selected, while it is still in the tree.</summary>
        Friend Function FindActiveNode() As TypedTreeNode
            If Not LastSelectedNodeField Is Nothing AndAlso LastSelectedNodeField.TreeView Is Me Then Return LastSelectedNodeField
            Return Nothing
        End Function

        ''' <summary>The default node, else the start page, else the root.</summary>
        Friend Function FindDefaultNode() As TypedTreeNode
            Dim node As TypedTreeNode = TryCast(DefaultTreeNode, TypedTreeNode)
            If node Is Nothing Then node = StartPageNodeField
            If node Is Nothing AndAlso Nodes.Count > 0 Then node = TryCast(Nodes(0), TypedTreeNode)
            Return node
        End Function

        Private Sub ResetSelection()
            LastSelectedNodeField = Nothing
        End Sub
    End Class
End Namespace
